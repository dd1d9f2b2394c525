' The rules that GpCopiasSvc's copy rests on, run in this process on its own code.
<Collection("Programas")>
Public Class ServicioReglasTests
    Private ReadOnly cRuta As String = CarpetaTemporal()

    Private Function Servicio() As Object
        Dim svc As Object = Activator.CreateInstance(GetType(GpCopiasSvc.InstallerGpCopiasSvc).Assembly.GetType("GpCopiasSvc.GpCopiasSvc"))
        PonCampo(svc, "cRutaCopiaSeguridad", cRuta)
        PonCampo(svc, "cRutaConfiguracionError", Path.Combine(cRuta, "aviso.ini"))
        Return svc
    End Function

    <Fact>
    Public Sub UnDiaQueNoEsNiElDeLaSemanaNiElDelMesNoCopiaNada()
        Dim svc As Object = Servicio()
        Dim dias() As String = {"cDomingo", "cLunes", "cMartes", "cMiercoles", "cJueves", "cViernes", "cSabado"}
        For d As Integer = 0 To 6
            PonCampo(svc, dias(d), If(d = Date.Now.DayOfWeek, "N", "S"))
        Next
        PonCampo(svc, "cDiaDecopia", (Date.Now.Day Mod 28 + 1).ToString())
        svc.CreaCopiaBasededatos()
        Assert.Empty(Directory.GetFileSystemEntries(cRuta))
        Directory.Delete(cRuta, True)
    End Sub

    <Fact>
    Public Sub ElEventoDiceQueNoSeEnvioElCorreoCuandoNoHayServidor()
        Dim svc As Object = Servicio()
        PonCampo(svc, "lEnviaMail", True)
        PonCampo(svc, "cSmtp", "127.0.0.1")
        PonCampo(svc, "npuerto", 2526)
        PonCampo(svc, "cRemitente", "copias@example.com")
        PonCampo(svc, "cDestinatario", "admin@example.com")
        Llama(svc, "AlmacenaEvento", "16/12/2026", "23:59", cRuta, "CORRECTO", "0", "Copia hecha")
        Dim aviso() As String = File.ReadAllLines(Path.Combine(cRuta, "aviso.ini")).Single().Split("■"c)
        Assert.Equal({"16/12/2026", "23:59", cRuta, "CORRECTO", "0"}, aviso.Take(5))
        Assert.StartsWith("Copia hecha. No se envío el E-mail ocurrio el siguiente el error: ", aviso(5))
        Assert.EndsWith("intentado enviar el e-mail al correo: admin@example.com", aviso(5))
        Directory.Delete(cRuta, True)
    End Sub
End Class
