Imports System.Diagnostics

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' What the programs talk to, made once for all the tests: the SQL Server stand-in on a data folder of its own
' (GpBusiness00, GpBusiness01 and Other) and GpCopiasSvc installed through the service manager's stand-in.
Public Class Entorno
    Implements IDisposable
    Public Shared ReadOnly Carpeta As String = AppDomain.CurrentDomain.BaseDirectory
    Public Shared ReadOnly Datos As String = Path.Combine(Path.GetTempPath(), "gpcopias-datos-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly oSql As Process

    Public Sub New()
        Directory.CreateDirectory(Datos)
        For Each nombre As String In {"GpBusiness00", "GpBusiness01", "Other"}
            File.WriteAllText(Path.Combine(Datos, nombre & ".mdf"), "Contenido de " & nombre)
        Next
        oSql = Lanza("SqlServer.exe", """" & Datos & """")
        oSql.StandardOutput.ReadLine()
        Servicio("install", """" & Path.Combine(Carpeta, "GpCopiasSvc.exe") & """")
    End Sub

    Public Shared Function Lanza(ByVal programa As String, ByVal argumentos As String) As Process
        Dim inicio As New ProcessStartInfo("mono", """" & Path.Combine(Carpeta, programa) & """ " & argumentos)
        inicio.UseShellExecute = False
        inicio.RedirectStandardOutput = True
        Return Process.Start(inicio)
    End Function

    ' The service manager's stand-in as a command: install, start, stop or query.
    Public Shared Function Servicio(ByVal orden As String, Optional ByVal argumento As String = "GpCopiasSvc") As String
        Using proceso As Process = Lanza("ServiceManager.exe", orden & " " & argumento)
            Dim salida As String = proceso.StandardOutput.ReadToEnd()
            proceso.WaitForExit()
            Return salida
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Servicio("stop")
        oSql.Kill()
        Directory.Delete(Datos, True)
    End Sub
End Class

<CollectionDefinition("Programas")>
Public Class Programas
    Implements ICollectionFixture(Of Entorno)
End Class
