' Stand-in for what InstallUtil and sc do on Windows:
'   ServiceManager.exe install <path of the service's .exe>   registers the service from its RunInstaller(True) class
'   ServiceManager.exe start|stop|query NAME                   through ServiceController
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.ServiceProcess
Imports Microsoft.Win32

Public Class Programa

    Public Shared Function Main(ByVal args() As String) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("Uso: ServiceManager.exe install RUTA.exe | start NOMBRE | stop NOMBRE | query NOMBRE")
            Return 2
        End If
        If args(0) = "install" Then Return Instala(Path.GetFullPath(args(1)))

        Dim servicio As ServiceController = ServiceController.GetServices(".").FirstOrDefault(Function(s) String.Equals(s.ServiceName, args(1), StringComparison.OrdinalIgnoreCase))
        If servicio Is Nothing Then
            Console.Error.WriteLine("El servicio " & args(1) & " no esta instalado.")
            Return 1
        End If
        Try
            Select Case args(0)
                Case "start" : servicio.Start()
                Case "stop" : servicio.Stop()
                Case "query"
                Case Else
                    Console.Error.WriteLine("Orden desconocida: " & args(0))
                    Return 2
            End Select
        Catch ex As InvalidOperationException
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
        ' As sc does, wait while the service is starting or stopping, then tell its state.
        Dim limite As Date = Date.Now.AddSeconds(35)
        Do While (servicio.Status = ServiceControllerStatus.StartPending OrElse servicio.Status = ServiceControllerStatus.StopPending) AndAlso Date.Now < limite
            Threading.Thread.Sleep(250)
            servicio.Refresh()
        Loop
        Console.WriteLine(servicio.ServiceName & ": " & servicio.Status.ToString())
        Return 0
    End Function

    ' Late binding keeps this stand-in clear of the real System.ServiceProcess types that the installer uses.
    Private Shared Function Instala(ByVal ruta As String) As Integer
        For Each tipo As Type In Assembly.LoadFrom(ruta).GetTypes()
            Dim atributo As RunInstallerAttribute = CType(Attribute.GetCustomAttribute(tipo, GetType(RunInstallerAttribute)), RunInstallerAttribute)
            If atributo Is Nothing OrElse Not atributo.RunInstaller Then Continue For
            Dim cuenta As String = ""
            Dim parte As Object = Nothing
            For Each instalador As Object In CType(Activator.CreateInstance(tipo), Object).Installers
                Select Case instalador.GetType().Name
                    Case "ServiceProcessInstaller" : cuenta = instalador.Account.ToString()
                    Case "ServiceInstaller" : parte = instalador
                End Select
            Next
            If parte Is Nothing Then Continue For
            Using clave As RegistryKey = Registry.LocalMachine.CreateSubKey(ServiceController.ClaveServicios & "\" & parte.ServiceName)
                clave.SetValue("ImagePath", ruta)
                clave.SetValue("Description", parte.Description)
                clave.SetValue("Start", CInt(parte.StartType))
                clave.SetValue("ObjectName", cuenta)
            End Using
            Console.WriteLine("Servicio " & parte.ServiceName & " instalado: " & ruta)
            Return 0
        Next
        Console.Error.WriteLine("No hay ningun instalador de servicios en " & ruta)
        Return 1
    End Function
End Class
