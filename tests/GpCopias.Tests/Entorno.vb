Imports System.Diagnostics

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' What the programs talk to, made once for all the tests: the SQL Server stand-in on a data folder of its own
' (GpBusiness00, GpBusiness01 and Other), the mail server on 127.0.0.1:2525 keeping each message in a mailbox
' folder, and GpCopiasSvc installed through the service manager's stand-in.
Public Class Entorno
    Implements IDisposable
    Public Shared ReadOnly Carpeta As String = AppDomain.CurrentDomain.BaseDirectory
    Public Shared ReadOnly Datos As String = Path.Combine(Path.GetTempPath(), "gpcopias-datos-" & Guid.NewGuid().ToString("N"))
    Public Shared ReadOnly Buzon As String = Path.Combine(Path.GetTempPath(), "gpcopias-buzon-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly oSql As Process
    Private ReadOnly oCorreo As Process

    Public Sub New()
        Directory.CreateDirectory(Datos)
        For Each nombre As String In {"GpBusiness00", "GpBusiness01", "Other"}
            File.WriteAllText(Path.Combine(Datos, nombre & ".mdf"), "Contenido de " & nombre)
        Next
        oSql = Lanza("SqlServer.exe", """" & Datos & """")
        If oSql.StandardOutput.ReadLine() Is Nothing Then Throw New InvalidOperationException("The SQL Server stand-in did not start: is its port taken?")
        Dim correo As New ProcessStartInfo("/usr/bin/python3", "-m aiosmtpd -n -l 127.0.0.1:2525 -c aiosmtpd.handlers.Mailbox """ & Buzon & """")
        correo.UseShellExecute = False
        oCorreo = Process.Start(correo)
        Instala()
    End Sub

    Public Shared Function Lanza(ByVal programa As String, ByVal argumentos As String) As Process
        Dim inicio As New ProcessStartInfo("mono", """" & Path.Combine(Carpeta, programa) & """ " & argumentos)
        inicio.UseShellExecute = False
        inicio.RedirectStandardOutput = True
        Return Process.Start(inicio)
    End Function

    ' Registers the tests' GpCopiasSvc.exe with the service manager's stand-in.
    Public Shared Sub Instala()
        Servicio("install", """" & Path.Combine(Carpeta, "GpCopiasSvc.exe") & """")
    End Sub

    ' The service manager's stand-in as a command: install, start, stop or query.
    Public Shared Function Servicio(ByVal orden As String, Optional ByVal argumento As String = "GpCopiasSvc") As String
        Using proceso As Process = Lanza("ServiceManager.exe", orden & " " & argumento)
            Dim salida As String = proceso.StandardOutput.ReadToEnd()
            proceso.WaitForExit()
            Return salida
        End Using
    End Function

    ' The messages that have reached the mail server.
    Public Shared Function Correos() As String()
        Dim nuevos As String = Path.Combine(Buzon, "new")
        Return If(Directory.Exists(nuevos), Directory.GetFiles(nuevos).Select(Function(f) File.ReadAllText(f)).ToArray(), New String() {})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Servicio("stop")
        oSql.Kill()
        oCorreo.Kill()
        Directory.Delete(Datos, True)
        If Directory.Exists(Buzon) Then Directory.Delete(Buzon, True)
    End Sub
End Class

<CollectionDefinition("Programas")>
Public Class Programas
    Implements ICollectionFixture(Of Entorno)
End Class
