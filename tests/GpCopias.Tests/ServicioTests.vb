Imports Microsoft.Win32

''' <summary>
''' xUnit runs tests in one collection one after another. Both classes share it because they touch
''' the same service and registry key.
''' </summary>
<Collection("Programas")>
Public Class ServicioTests
    ''' <summary>
    ''' This is the registry key under which Windows keeps the service's settings.
    ''' </summary>
    Private Const ClaveServicio As String = "SYSTEM\CurrentControlSet\Services\GpCopiasSvc"

    <Fact>
    Public Sub InstallRegistraElServicioConLosValoresDeSuInstalador()
        ' Passing False means no error is raised if the key is absent, so the test starts without
        ' the key either way.
        Registry.LocalMachine.DeleteSubKeyTree(ClaveServicio, False)
        Entorno.Instala()

        Dim instalador As New GpCopiasSvc.InstallerGpCopiasSvc()
        ' The installer's fields are read by reflection, so the expected values come from the
        ' installer itself rather than being repeated here.
        Dim servicio As Object = LeeCampo(instalador, "GpCopiasServiceInstaller1")
        Using clave As RegistryKey = Registry.LocalMachine.OpenSubKey(ClaveServicio)
            Assert.Equal(Path.Combine(Entorno.Carpeta, "GpCopiasSvc.exe"), clave.GetValue("ImagePath"))
            Assert.Equal(servicio.Description, clave.GetValue("Description"))
            ' StartType is compared as its integer, the form in which the Start value is stored.
            Assert.Equal(CInt(servicio.StartType), clave.GetValue("Start"))
            Assert.Equal(LeeCampo(instalador, "GpCopiasServiceProcessInstaller1").Account.ToString(), clave.GetValue("ObjectName"))
        End Using
    End Sub

    <Fact>
    Public Sub ConfigurarDetieneElServicioYLoMuestraDetenido()
        ' The service is started first so the tool opens on a running service.
        Entorno.Servicio("start")
        Using herramienta As New Herramienta
            Assert.Equal("GPCOPIASSVC", herramienta.Form.cNomservicio.Text)
            Assert.Equal("INICIADO", herramienta.Form.cEstServicio.Text)

            herramienta.Form.BtnConfigurar.PerformClick()
            ' The stop is awaited through the state label instead of being assumed right after the
            ' click.
            Assert.True(Herramienta.Espera(Function() herramienta.Form.cEstServicio.Text = "DETENIDO"))
            Assert.Contains("Stopped", Entorno.Servicio("query"))
            Assert.True(herramienta.Form.BtnAceptar.Enabled)
        End Using
        ' Closing the tool starts the service again.
        Assert.Contains("Running", Entorno.Servicio("query"))
    End Sub

    <Fact>
    Public Sub AceptarGuardaLasRutasEnLaClaveYArrancaElServicio()
        Entorno.Servicio("start")
        Using herramienta As New Herramienta
            herramienta.Form.BtnConfigurar.PerformClick()
            Assert.True(Herramienta.Espera(Function() herramienta.Form.cEstServicio.Text = "DETENIDO"))
            ' The confirmation question is checked among the messages that Herramienta collects.
            herramienta.Form.BtnAceptar.PerformClick()

            Assert.Contains("¿Estan correctos los datos?", herramienta.Mensajes)
            Using clave As RegistryKey = Registry.LocalMachine.OpenSubKey(ClaveServicio)
                Assert.Equal(Herramienta.CarpetaConfiguracion & "\gpcopia.ini", clave.GetValue("RutaConfiguracion"))
                Assert.Equal(Herramienta.CarpetaConfiguracion & "\aviso.ini", clave.GetValue("RutaConfiguracionError"))
            End Using
            Assert.True(Herramienta.Espera(Function() herramienta.Form.cEstServicio.Text = "INICIADO"))
        End Using
        Assert.Contains("Running", Entorno.Servicio("query"))
    End Sub

    <Fact>
    Public Sub SinElServicioInstaladoAvisaYSeCierra()
        ' The service is stopped and its key removed, so the tool opens against a service that is
        ' not installed.
        Entorno.Servicio("stop")
        Registry.LocalMachine.DeleteSubKeyTree(ClaveServicio, False)
        Try
            Using herramienta As New Herramienta
                Assert.StartsWith("El servicio GpCopia no esta instalado.", herramienta.Mensajes.First())
                Assert.True(herramienta.Form.IsDisposed)
            End Using
        Finally
            ' Reinstalling in Finally restores the service for later tests even when an assertion
            ' fails.
            Entorno.Instala()
        End Try
    End Sub
End Class
