' Stand-in for the Windows service control manager as System.ServiceProcess.ServiceController sees it,
' over Mono's service host mono-service; only what FrmConfigurar calls.
' An installed service is a key under HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services with an ImagePath;
' a running one is the live process named by its mono-service lock file.
Imports System.IO
Imports Microsoft.Win32

Namespace Global.System.ServiceProcess

    Public Enum ServiceControllerStatus
        Stopped = 1
        StartPending = 2
        StopPending = 3
        Running = 4
    End Enum

    Public Class ServiceController
        Friend Const ClaveServicios As String = "SYSTEM\CurrentControlSet\Services"
        ' As the Windows service manager, a start that has not come up in this time has failed.
        Private Const SegundosArranque As Integer = 30

        Private ReadOnly cNombre As String
        Private ReadOnly cImagen As String
        Private oEstado As ServiceControllerStatus
        Private nPid As Integer
        Private dArranque As Date

        Private Sub New(ByVal nombre As String, ByVal imagen As String)
            cNombre = nombre
            cImagen = imagen
            Refresh()
        End Sub

        Public Shared Function GetServices(ByVal machineName As String) As ServiceController()
            Dim servicios As New List(Of ServiceController)
            Using clave As RegistryKey = Registry.LocalMachine.OpenSubKey(ClaveServicios)
                If clave IsNot Nothing Then
                    For Each nombre As String In clave.GetSubKeyNames()
                        Using servicio As RegistryKey = clave.OpenSubKey(nombre)
                            Dim imagen As Object = servicio.GetValue("ImagePath")
                            If imagen IsNot Nothing Then servicios.Add(New ServiceController(nombre, imagen.ToString()))
                        End Using
                    Next
                End If
            End Using
            Return servicios.ToArray()
        End Function

        Public ReadOnly Property ServiceName As String
            Get
                Return cNombre
            End Get
        End Property

        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                Return oEstado
            End Get
        End Property

        Public ReadOnly Property CanStop As Boolean
            Get
                Return oEstado = ServiceControllerStatus.Running
            End Get
        End Property

        Private ReadOnly Property FicheroBloqueo As String
            Get
                Return Path.Combine(Path.GetTempPath(), cNombre.ToLowerInvariant() & ".lock")
            End Get
        End Property

        Public Sub Start()
            Refresh()
            If oEstado <> ServiceControllerStatus.Stopped Then Throw New InvalidOperationException("El servicio " & cNombre & " no esta detenido.")
            ' A lock file left by a service process that was killed would keep mono-service from starting.
            File.Delete(FicheroBloqueo)
            Dim inicio As New ProcessStartInfo("mono-service", "-l:""" & FicheroBloqueo & """ """ & cImagen & """")
            inicio.UseShellExecute = False
            inicio.WorkingDirectory = Path.GetDirectoryName(cImagen)
            Process.Start(inicio).WaitForExit()
            oEstado = ServiceControllerStatus.StartPending
            dArranque = Date.Now
        End Sub

        Public Sub [Stop]()
            Refresh()
            If oEstado <> ServiceControllerStatus.Running Then Throw New InvalidOperationException("El servicio " & cNombre & " no esta iniciado.")
            Process.Start("kill", "-TERM " & nPid).WaitForExit()
            oEstado = ServiceControllerStatus.StopPending
        End Sub

        Public Sub Refresh()
            If oEstado = ServiceControllerStatus.StopPending Then
                If Not Vivo(nPid) Then oEstado = ServiceControllerStatus.Stopped
                Return
            End If
            Dim pid As Integer
            If File.Exists(FicheroBloqueo) AndAlso Integer.TryParse(File.ReadAllText(FicheroBloqueo).Trim(), pid) AndAlso Vivo(pid) Then
                nPid = pid
                oEstado = ServiceControllerStatus.Running
            ElseIf oEstado <> ServiceControllerStatus.StartPending OrElse Date.Now > dArranque.AddSeconds(SegundosArranque) Then
                oEstado = ServiceControllerStatus.Stopped
            End If
        End Sub

        ' A process that has ended but not been reaped stands in /proc as a zombie (state Z).
        Private Shared Function Vivo(ByVal pid As Integer) As Boolean
            Dim estado As String = "/proc/" & pid & "/stat"
            Return File.Exists(estado) AndAlso Not File.ReadAllText(estado).Split(")"c).Last().TrimStart().StartsWith("Z")
        End Function
    End Class
End Namespace
