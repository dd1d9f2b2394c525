' The rules that GpCopiasSvc's copy rests on, run in this process on its own code.
<Collection("Programas")>
Public Class ServicioReglasTests
    ''' <summary>
    ''' Each test instance gets its own folder from CarpetaTemporal, and every test in this class
    ''' deletes it at its end.
    ''' </summary>
    Private ReadOnly cRuta As String = CarpetaTemporal()

    ''' <summary>
    ''' Creates the service type by reflection from the installer's assembly. It points both the
    ''' backup path and the event file at cRuta, so everything the service writes lands in the
    ''' folder the tests inspect.
    ''' </summary>
    Private Function Servicio() As Object
        Dim svc As Object = Activator.CreateInstance(GetType(GpCopiasSvc.InstallerGpCopiasSvc).Assembly.GetType("GpCopiasSvc.GpCopiasSvc"))
        PonCampo(svc, "cRutaCopiaSeguridad", cRuta)
        PonCampo(svc, "cRutaConfiguracionError", Path.Combine(cRuta, "aviso.ini"))
        Return svc
    End Function

    ''' <summary>
    ''' The order follows DayOfWeek numbering, Sunday = 0 to Saturday = 6, so
    ''' Dias(Date.Now.DayOfWeek) names today's field.
    ''' </summary>
    Private Shared ReadOnly Dias() As String = {"cDomingo", "cLunes", "cMartes", "cMiercoles", "cJueves", "cViernes", "cSabado"}

    <Fact>
    Public Sub UnDiaQueNoEsNiElDeLaSemanaNiElDelMesNoCopiaNada()
        Dim svc As Object = Servicio()
        For d As Integer = 0 To 6
            ' Every day except today is set to "S", so today is the only day not enabled.
            PonCampo(svc, Dias(d), If(d = Date.Now.DayOfWeek, "N", "S"))
        Next
        ' Day Mod 28 + 1 always gives a day from 1 to 28 that is never today. For example, day 28
        ' gives 1, day 31 gives 4 and day 5 gives 6.
        PonCampo(svc, "cDiaDecopia", (Date.Now.Day Mod 28 + 1).ToString())
        svc.CreaCopiaBasededatos()
        ' An empty folder means nothing was written, not even aviso.ini.
        Assert.Empty(Directory.GetFileSystemEntries(cRuta))
        Directory.Delete(cRuta, True)
    End Sub

    <Fact>
    Public Sub ElEventoDiceQueNoSeEnvioElCorreoCuandoNoHayServidor()
        Dim svc As Object = Servicio()
        PonCampo(svc, "lEnviaMail", True)
        PonCampo(svc, "cSmtp", "127.0.0.1")
        ' The test relies on nothing listening on this loopback port, so the send fails.
        PonCampo(svc, "npuerto", 2526)
        PonCampo(svc, "cRemitente", "copias@example.com")
        PonCampo(svc, "cDestinatario", "admin@example.com")
        Llama(svc, "AlmacenaEvento", "16/12/2026", "23:59", cRuta, "CORRECTO", "0", "Copia hecha")
        ' Each event is one line of six fields joined by ■. Single also checks that exactly one
        ' line was written.
        Dim aviso() As String = File.ReadAllLines(Path.Combine(cRuta, "aviso.ini")).Single().Split("■"c)
        Assert.Equal({"16/12/2026", "23:59", cRuta, "CORRECTO", "0"}, aviso.Take(5))
        Assert.StartsWith("Copia hecha. No se envío el E-mail ocurrio el siguiente el error: ", aviso(5))
        Assert.EndsWith("intentado enviar el e-mail al correo: admin@example.com", aviso(5))

        ' Without a sender the mail can't be made: the event is still written.
        PonCampo(svc, "cRemitente", "")
        ' This second event adds a line after the first, so Last reads the new one.
        Llama(svc, "AlmacenaEvento", "16/12/2026", "23:59", cRuta, "ERROR", "911", "Sin copia")
        Assert.StartsWith("Sin copia. No se envío el E-mail", File.ReadAllLines(Path.Combine(cRuta, "aviso.ini")).Last().Split("■"c)(5))
        Directory.Delete(cRuta, True)
    End Sub

    <Fact>
    Public Sub LoQueNoSeCopiaNoSeDaPorCopiado()
        Dim datos As String = Path.Combine(cRuta, "DATOS")
        ' Two 120-character folders push the full path of largo.txt past the length the zip step
        ' accepts, while corto.txt stays short.
        Dim largo As String = Path.Combine(datos, New String("a"c, 120), New String("b"c, 120), "largo.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(largo))
        File.WriteAllText(largo, "largo")
        File.WriteAllText(Path.Combine(datos, "corto.txt"), "corto")
        Dim svc As Object = Servicio()
        PonCampo(svc, Dias(Date.Now.DayOfWeek), "S")
        PonCampo(svc, "cClave", "SQL_PASSWORD_PLACEHOLDER")
        ' Company 02 comes first, so the later success of 01 must not overwrite the earlier
        ' failure.
        PonCampo(svc, "aEmpresas", New String() {"02", "01"})
        PonCampo(svc, "lSeCopiaEnZip", True)
        PonCampo(svc, "cRutaCarpetaDatos", datos)

        ' GpBusiness02 is not on the server: the copy of GpBusiness01 after it does not make the run correct.
        Assert.False(svc.CreaCopiaBasededatos())
        Dim avisos = File.ReadAllLines(Path.Combine(cRuta, "aviso.ini")).Select(Function(l) l.Split("■"c))
        ' Two events are expected: ERROR for the missing company, then INCIDENCIA listing the
        ' files left out of the zip.
        Assert.Equal({"ERROR", "INCIDENCIA"}, avisos.Select(Function(c) c(3)))
        Assert.Equal("911", avisos(0)(4))
        ' The file whose path is too long for the zip is named, and only it.
        Assert.Equal("Los siguientes ficheros no se traspasaron a la copia por superar el tamaño maximo permitido por el sistema operativo:<b></b>" & largo & "<b></b>", avisos(1)(5))
        Directory.Delete(cRuta, True)
    End Sub
End Class
