Imports Ionic.Zip

' GpCopiasSvc run as its users run it: configured in the tool, whose Aceptar starts it through the service
' manager's stand-in (mono-service), with the current minute as the hour of the copy.
<Collection("Programas")>
Public Class CopiaProgramadaTests
    ''' <summary>
    ''' Date.DayOfWeek counts Sunday as 0, so indexing with it picks the checkbox for today.
    ''' </summary>
    Private Shared ReadOnly Dias() As String = {"oChDomingo", "oChLunes", "oChMartes", "oChMiercoles", "oChJueves", "oChViernes", "oChSabado"}
    ''' <summary>
    ''' These folder names follow the same Sunday-first order as Dias, because a weekly copy is
    ''' written to the folder of the current day.
    ''' </summary>
    Private Shared ReadOnly Carpetas() As String = {"DOMINGO", "LUNES", "MARTES", "MIERCOLES", "JUEVES", "VIERNES", "SABADO"}

    ' Configures the copy for this minute (the next one when this one is nearly gone) and accepts.
    Private Shared Sub ConfiguraYAcepta(ByVal herramienta As Herramienta, ByVal ruta As String, ByVal ajustes As Action(Of FrmConfigurar))
        ' Deleting aviso.ini first means every row Eventos reads later comes from this run alone.
        If File.Exists(Herramienta.Avisos) Then File.Delete(Herramienta.Avisos)
        herramienta.Form.BtnConfigurar.PerformClick()
        ' As a person would, accept once the tool shows the service stopped: it can't be started while stopping.
        Assert.True(Herramienta.Espera(Function() herramienta.Form.cEstServicio.Text = "DETENIDO"))
        ' Installed anew, the service's key holds no paths but those that this Aceptar writes.
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("SYSTEM\CurrentControlSet\Services\GpCopiasSvc")
        ' The service is reinstalled right after its key is deleted, so it exists again before
        ' Aceptar writes its settings.
        Entorno.Instala()
        herramienta.Form.cRutaCopia.Text = ruta
        ajustes(herramienta.Form)
        ' Past second 45 it sleeps into the next minute, so the hour set below is not already
        ' over. For example, at second 50 it sleeps (61-50) = 11 s and lands on second 1.
        If Date.Now.Second > 45 Then Threading.Thread.Sleep((61 - Date.Now.Second) * 1000)
        herramienta.Form.cHora.Text = Date.Now.ToString("HH:mm")
        herramienta.Form.BtnAceptar.PerformClick()
    End Sub

    ''' <summary>
    ''' Splits each line of aviso.ini on '■' and keeps the rows whose fourth column (index 3) equals
    ''' the requested type. A missing file gives no rows.
    ''' </summary>
    Private Shared Function Eventos(ByVal tipo As String) As String()()
        If Not File.Exists(Herramienta.Avisos) Then Return New String()() {}
        Return File.ReadAllLines(Herramienta.Avisos).Select(Function(l) l.Split("■"c)).Where(Function(c) c(3) = tipo).ToArray()
    End Function

    Private Shared Function EsperaCorrecto() As String()
        ' Polls for up to 90 seconds. On timeout, the failure text includes the service's query
        ' output and the whole aviso.ini.
        If Not Herramienta.Espera(Function() Eventos("CORRECTO").Any(), 90) Then
            Assert.Fail("No CORRECTO event. " & Entorno.Servicio("query") & If(File.Exists(Herramienta.Avisos), File.ReadAllText(Herramienta.Avisos), "No aviso.ini"))
        End If
        ' Single fails the test if more than one CORRECTO row was written.
        Return Eventos("CORRECTO").Single()
    End Function

    <Fact>
    Public Sub ElDiaDeLaSemanaMarcadoCopiaTodasLasBasesComprimeDatosAvisaPorCorreoYParaConStop()
        Dim ruta As String = CarpetaTemporal()
        ' Creates DATOS\SUB and uses DATOS as the data folder, so the zip must contain a file one
        ' level down.
        Dim datos As String = Directory.CreateDirectory(Path.Combine(ruta, "DATOS", "SUB")).Parent.FullName
        File.WriteAllText(Path.Combine(datos, "SUB", "b.txt"), "b")
        ' A fresh subject for each run lets the mailbox check find this message among earlier
        ' ones.
        Dim asunto As String = Guid.NewGuid().ToString("N")
        Using herramienta As New Herramienta
            ConfiguraYAcepta(herramienta, ruta, Sub(frm)
                                                    frm.ochTodosLosDias.Checked = False
                                                    LeeCampo(frm, Dias(Date.Now.DayOfWeek)).Checked = True
                                                    frm.oChZipBasesDeDatos.Checked = True
                                                    frm.cClaveZip.Text = "secreta"
                                                    frm.ochZip.Checked = True
                                                    frm.cRutaCarpetaDatos.Text = datos
                                                    frm.oChEmail.Checked = True
                                                    frm.cSmtp.Text = "127.0.0.1"
                                                    frm.nPuerto.Text = "2525"
                                                    frm.cRemitente.Text = "copias@example.com"
                                                    frm.cDestinatario.Text = "admin@example.com"
                                                    frm.cAsunto.Text = asunto
                                                End Sub)
        End Using
        Dim correcto() As String = EsperaCorrecto()

        Dim carpeta As String = Path.Combine(ruta, Carpetas(Date.Now.DayOfWeek))
        ' Column 2 of the event holds the destination: the copy path plus the current day's
        ' folder.
        Assert.Equal(ruta & "\" & Carpetas(Date.Now.DayOfWeek), correcto(2))
        Assert.Contains("GpBusiness00;GpBusiness01;", correcto(5))
        Assert.Contains("Se envío un e-mail a: admin@example.com", correcto(5))
        ' With base zipping on, no loose .bak remains, and the copies exist only inside
        ' base_de_datos.zip.
        Assert.Empty(Directory.GetFiles(carpeta, "*.bak"))
        Using zip As ZipFile = ZipFile.Read(Path.Combine(carpeta, "base_de_datos.zip"))
            Assert.Equal({"Bases_de_datos/GpBusiness00.bak", "Bases_de_datos/GpBusiness01.bak"}, zip.EntryFileNames.OrderBy(Function(n) n))
            Dim contenido As New MemoryStream
            ' The entry opens with the cClaveZip password and holds the exact bytes of the .mdf.
            zip("Bases_de_datos/GpBusiness00.bak").ExtractWithPassword(contenido, "secreta")
            Assert.Equal(File.ReadAllBytes(Path.Combine(Entorno.Datos, "GpBusiness00.mdf")), contenido.ToArray())
        End Using
        Using zip As ZipFile = ZipFile.Read(Path.Combine(carpeta, "Datos.zip"))
            Assert.Contains(zip.EntryFileNames, Function(n) n.EndsWith("DATOS/SUB/b.txt"))
        End Using
        Assert.Contains(Entorno.Correos(), Function(c) c.Contains("Subject: Aviso de GpCopias -" & asunto))

        ' The pid is read before stopping because the lock file is gone afterwards.
        Dim pid As String = File.ReadAllText("/tmp/gpcopiassvc.lock").Trim()
        Assert.Contains("Stopped", Entorno.Servicio("stop"))
        ' mono-service ran OnStop and removed its lock; the process has ended (left unreaped, it stands as Z).
        Assert.False(File.Exists("/tmp/gpcopiassvc.lock"))
        Dim estado As String = "/proc/" & pid & "/stat"
        ' Passes if the process's /proc entry has disappeared or its state field reads Z.
        Assert.True(Not File.Exists(estado) OrElse File.ReadAllText(estado).Contains(") Z "))
        Directory.Delete(ruta, True)
    End Sub

    <Fact>
    Public Sub ElDiaDelMesCopiaLasEmpresasMarcadasEnLaCarpetaDelMesYAnotaEl911DeLaQueFalta()
        Dim ruta As String = CarpetaTemporal()
        Dim fichero As String = Path.Combine(Entorno.Datos, "GpBusiness01.mdf")
        ' This suffix is today's short date with its slashes removed, appended to each .bak name
        ' when oChPordia is checked.
        Dim dia As String = "-" & Date.Now.ToShortDateString.Replace("/", "")
        Try
            Using herramienta As New Herramienta
                ' With GpBusiness01.mdf moved away, that base fails during the copy while
                ' GpBusiness00 still succeeds.
                File.Move(fichero, fichero & ".fuera")
                ConfiguraYAcepta(herramienta, ruta, Sub(frm)
                                                        frm.ochTodosLosDias.Checked = False
                                                        frm.cDiaCopia.Text = Date.Now.Day.ToString()
                                                        frm.olBaseDatos.SetItemChecked(0, True)
                                                        frm.olBaseDatos.SetItemChecked(1, True)
                                                        frm.oChPordia.Checked = True
                                                    End Sub)
            End Using
            ' The wait's result is not asserted, because the Single below fails by itself if no
            ' ERROR row appears.
            Herramienta.Espera(Function() Eventos("ERROR").Any(), 90)
        Finally
            ' Finally restores the .mdf and stops the service even when setup or the wait throws,
            ' so later tests see both bases.
            File.Move(fichero & ".fuera", fichero)
            Entorno.Servicio("stop")
        End Try

        ' Monthly copies go to a folder named after the month, and Date.Month starts at 1, hence
        ' the minus one.
        Dim mes As String = {"ENERO", "FEBRERO", "MARZO", "ABRIL", "MAYO", "JUNIO", "JULIO", "AGOSTO", "SEPTIEMBRE", "OCTUBRE", "NOVIEMBRE", "DICIEMBRE"}(Date.Now.Month - 1)
        Assert.Equal("911", Eventos("ERROR").Single()(4))
        ' Only GpBusiness00 reaches the month folder, carrying the day suffix, because
        ' GpBusiness01's file was missing.
        Assert.Equal({"GpBusiness00" & dia & ".bak"}, Directory.GetFiles(Path.Combine(ruta, mes)).Select(Function(f) Path.GetFileName(f)))
        Directory.Delete(ruta, True)
    End Sub
End Class
