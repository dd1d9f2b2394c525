' Part of the SQL Server stand-in: the TDS messages that the programs' SqlClient sends and needs back, written from
' the protocol's published specification (MS-TDS): packets, PRELOGIN, LOGINACK, ENVCHANGE, COLMETADATA, ROW,
' ERROR, INFO and DONE.
Imports System.IO
Imports System.Text

Friend Class Tds
    Public Const Lote As Byte = &H1, Rpc As Byte = &H3, Atencion As Byte = &H6, Login7 As Byte = &H10, Prelogin As Byte = &H12
    Public Const Fin As Byte = &HFD, FinProcedimiento As Byte = &HFE
    Public Const HechoError As UShort = &H2, HechoCuenta As UShort = &H10, HechoAtencion As UShort = &H20
    Private Const TamanoPaquete As Integer = 4096
    ' Latin1_General, case-insensitive, accent-sensitive: the collation announced for every string.
    Private Shared ReadOnly Colacion() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    Private ReadOnly oRed As Stream
    Private ReadOnly oRespuesta As New MemoryStream
    Private ReadOnly w As New BinaryWriter(oRespuesta)

    Public Sub New(ByVal red As Stream)
        oRed = red
    End Sub

    ' One whole client message (its packets joined) and its type; Nothing when the client has gone.
    Public Function Lee(ByRef tipo As Byte) As Byte()
        Dim mensaje As New MemoryStream
        Do
            Dim cabecera() As Byte = LeeBytes(8)
            If cabecera Is Nothing Then Return Nothing
            tipo = cabecera(0)
            Dim cuerpo() As Byte = LeeBytes(cabecera(2) * 256 + cabecera(3) - 8)
            If cuerpo Is Nothing Then Return Nothing
            mensaje.Write(cuerpo, 0, cuerpo.Length)
            If (cabecera(1) And 1) = 1 Then Return mensaje.ToArray()
        Loop
    End Function

    Private Function LeeBytes(ByVal n As Integer) As Byte()
        Dim datos(n - 1) As Byte
        Dim leidos As Integer = 0
        Do While leidos < n
            Dim r As Integer = oRed.Read(datos, leidos, n - leidos)
            If r = 0 Then Return Nothing
            leidos += r
        Loop
        Return datos
    End Function

    ' Sends what has been written as packets of the tabular result type.
    Public Sub Envia()
        Dim datos() As Byte = oRespuesta.ToArray()
        Dim numero As Byte = 1
        Dim p As Integer = 0
        Do
            Dim n As Integer = Math.Min(TamanoPaquete - 8, datos.Length - p)
            Dim ultimo As Boolean = p + n >= datos.Length
            Dim cabecera() As Byte = {&H4, CByte(If(ultimo, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, numero, 0}
            oRed.Write(cabecera, 0, 8)
            oRed.Write(datos, p, n)
            p += n
            numero = CByte((numero + 1) And 255)
            If ultimo Then Exit Do
        Loop
        oRed.Flush()
        oRespuesta.SetLength(0)
    End Sub

    ' VERSION, ENCRYPTION (not supported: the connection stays in clear), INSTOPT and MARS (off).
    Public Sub RespondePrelogin()
        w.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                            15, 0, 7, &HD0, 0, 0, 2, 0, 0})
    End Sub

    Public Sub LoginAck()
        Dim nombre As String = "SQL Server stand-in"
        w.Write(CByte(&HAD))
        w.Write(CUShort(1 + 4 + 1 + nombre.Length * 2 + 4))
        w.Write(New Byte() {1, &H74, 0, 0, 4})
        BVarChar(nombre)
        w.Write(New Byte() {15, 0, 7, &HD0})
    End Sub

    Public Sub EnvChange(ByVal tipo As Byte, ByVal nuevo As String, ByVal anterior As String)
        w.Write(CByte(&HE3))
        w.Write(CUShort(3 + (nuevo.Length + anterior.Length) * 2))
        w.Write(tipo)
        BVarChar(nuevo)
        BVarChar(anterior)
    End Sub

    Public Sub EnvChangeColacion()
        w.Write(New Byte() {&HE3, 8, 0, 7, 5})
        w.Write(Colacion)
        w.Write(CByte(0))
    End Sub

    ' An ERROR token (class above 10) or an INFO token.
    Public Sub Mensaje(ByVal numero As Integer, ByVal clase As Byte, ByVal texto As String)
        w.Write(CByte(If(clase > 10, &HAA, &HAB)))
        w.Write(CUShort(4 + 1 + 1 + 2 + texto.Length * 2 + 1 + Environment.MachineName.Length * 2 + 1 + 4))
        w.Write(numero)
        w.Write(CByte(1))
        w.Write(clase)
        w.Write(CUShort(texto.Length))
        w.Write(Encoding.Unicode.GetBytes(texto))
        BVarChar(Environment.MachineName)
        BVarChar("")
        w.Write(1)
    End Sub

    Public Sub Hecho(ByVal token As Byte, ByVal estado As UShort, ByVal orden As UShort, ByVal filas As Long)
        w.Write(token)
        w.Write(estado)
        w.Write(orden)
        w.Write(filas)
    End Sub

    ' A result set whose columns take their type from the first row: String as nvarchar(4000), Short as smallint.
    Public Sub Tabla(ByVal columnas() As String, ByVal filas As List(Of Object()))
        w.Write(CByte(&H81))
        w.Write(CUShort(columnas.Length))
        For c As Integer = 0 To columnas.Length - 1
            w.Write(0)
            w.Write(CUShort(0))
            If TypeOf filas(0)(c) Is String Then
                w.Write(CByte(&HE7))
                w.Write(CUShort(8000))
                w.Write(Colacion)
            Else
                w.Write(CByte(&H34))
            End If
            BVarChar(columnas(c))
        Next
        For Each fila As Object() In filas
            w.Write(CByte(&HD1))
            For Each valor As Object In fila
                If TypeOf valor Is String Then
                    w.Write(CUShort(valor.Length * 2))
                    w.Write(Encoding.Unicode.GetBytes(valor))
                Else
                    w.Write(CShort(valor))
                End If
            Next
        Next
    End Sub

    Private Sub BVarChar(ByVal texto As String)
        w.Write(CByte(texto.Length))
        w.Write(Encoding.Unicode.GetBytes(texto))
    End Sub
End Class
