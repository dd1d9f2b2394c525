Imports System.Reflection

' Reaches the private members of the programs' classes, as the tests drive them.
Module Ayuda
    Private Const Miembros As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    ' A field, or the property that a WithEvents field is compiled to.
    Function LeeCampo(ByVal obj As Object, ByVal nombre As String) As Object
        Dim campo As FieldInfo = obj.GetType().GetField(nombre, Miembros)
        Return If(campo IsNot Nothing, campo.GetValue(obj), obj.GetType().GetProperty(nombre, Miembros).GetValue(obj))
    End Function

    Sub PonCampo(ByVal obj As Object, ByVal nombre As String, ByVal valor As Object)
        obj.GetType().GetField(nombre, Miembros).SetValue(obj, valor)
    End Sub

    Function Llama(ByVal obj As Object, ByVal nombre As String, ByVal ParamArray args() As Object) As Object
        Return obj.GetType().GetMethod(nombre, Miembros).Invoke(obj, args)
    End Function

    ' A new empty folder under the temporary folder.
    Function CarpetaTemporal() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
    End Function

    ' The +5 shift of gpcopia.ini, written here apart from the programs' own Encripta2.
    Function Desplaza(ByVal texto As String, ByVal n As Integer) As String
        Return New String(texto.Select(Function(c) ChrW(AscW(c) + n)).ToArray())
    End Function
End Module
