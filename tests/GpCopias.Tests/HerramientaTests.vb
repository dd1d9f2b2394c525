Imports Ionic.Zip

<Collection("Programas")>
Public Class HerramientaTests
    ' Each field of the form with a value other than its default, as Configurar lets a person set it. A ';' (the
    ' separator of gpcopia.ini) in the subject or the body comes back as ','.
    Private Shared ReadOnly Campos() As Tuple(Of String, Object) = {
        Tuple.Create("cServidor", CObj("127.0.0.1,14330")), Tuple.Create("cRutaCopia", CObj("/tmp/copias")),
        Tuple.Create("cHora", CObj("07:30")), Tuple.Create("cDiaCopia", CObj("15")), Tuple.Create("nTiempoEspera", CObj("90")),
        Tuple.Create("cRutaCarpetaDatos", CObj("/tmp/datos")), Tuple.Create("cSmtp", CObj("127.0.0.1")), Tuple.Create("nPuerto", CObj("2525")),
        Tuple.Create("cUsuMail", CObj("usuario")), Tuple.Create("cClaMail", CObj("claveCorreo")), Tuple.Create("cDestinatario", CObj("a@example.com,b@example.com")),
        Tuple.Create("cRemitente", CObj("copias@example.com")), Tuple.Create("cAsunto", CObj("Copias;diarias")), Tuple.Create("cContenido", CObj("Informe;semanal")),
        Tuple.Create("cClaveZip", CObj("secreta")), Tuple.Create("oChMartes", CObj(True)), Tuple.Create("oChViernes", CObj(True)),
        Tuple.Create("oChPordia", CObj(True)), Tuple.Create("oChEmail", CObj(True)), Tuple.Create("ochZip", CObj(True)), Tuple.Create("oChZipBasesDeDatos", CObj(True))}

    ''' <summary>
    ''' Returns Checked for a CheckBox and Text for any other control, so each result compares
    ''' directly with the Boolean or String stored in Campos. Both properties are read through late
    ''' binding on Object.
    ''' </summary>
    Private Shared Function Valor(ByVal frm As FrmConfigurar, ByVal campo As String) As Object
        Dim control As Object = LeeCampo(frm, campo)
        Return If(TypeOf control Is CheckBox, control.Checked, control.Text)
    End Function

    ''' <summary>
    ''' Returns the last row of aviso.ini split into its '■' columns. The file must already exist.
    ''' </summary>
    Private Shared Function UltimoAviso() As String()
        Return File.ReadAllLines(Herramienta.Avisos).Last().Split("■"c)
    End Function

    <Fact>
    Public Sub PrimerArranqueCargaLosValoresPorDefectoYAceptarGuardaCadaCampoParaElSiguiente()
        Using herramienta As New Herramienta
            Assert.True(File.Exists(Herramienta.Ini))
            ' These are the defaults loaded on first start, because the constructor deleted
            ' gpcopia.ini.
            Assert.Equal({".\GpBusiness", "sa", "23:59", "60"}, {herramienta.Form.cServidor.Text, herramienta.Form.cUsuario.Text, herramienta.Form.cHora.Text, herramienta.Form.nTiempoEspera.Text})
            Assert.True(herramienta.Form.oChtodas.Checked AndAlso herramienta.Form.ochTodosLosDias.Checked)

            herramienta.Form.BtnConfigurar.PerformClick()
            ' The server type is not among Campos and is checked on its own after reopening.
            herramienta.Form.oCbTipoServidor.SelectedIndex = 1
            herramienta.Form.olBaseDatos.SetItemChecked(1, True)
            For Each campo As Tuple(Of String, Object) In Campos
                ' Boolean values go to Checked and everything else goes to Text, both set by late
                ' binding on the control LeeCampo returns.
                If TypeOf campo.Item2 Is Boolean Then LeeCampo(herramienta.Form, campo.Item1).Checked = campo.Item2 Else LeeCampo(herramienta.Form, campo.Item1).Text = campo.Item2
            Next
            herramienta.Form.BtnAceptar.PerformClick()
        End Using

        ' configuracionNueva:=False keeps gpcopia.ini, so every value below must come from the
        ' file that Aceptar wrote.
        Using herramienta As New Herramienta(configuracionNueva:=False)
            Assert.Equal(1, herramienta.Form.oCbTipoServidor.SelectedIndex)
            Assert.Equal({"GpBusiness01"}, herramienta.Form.olBaseDatos.CheckedItems.Cast(Of String)())
            ' Checking GpBusiness01 must have cleared oChtodas, and checking single days must have
            ' cleared ochTodosLosDias. oChLunes was never set.
            Assert.False(herramienta.Form.oChtodas.Checked OrElse herramienta.Form.ochTodosLosDias.Checked OrElse herramienta.Form.oChLunes.Checked)
            For Each campo As Tuple(Of String, Object) In Campos
                Assert.Equal(If(TypeOf campo.Item2 Is String, campo.Item2.Replace(";", ","), campo.Item2), Valor(herramienta.Form, campo.Item1))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UnIniConOtroNumeroDeCamposSeGuardaComoCopYSeEscribeDeNuevoConSusDatos()
        ' These are 23 plain fields. Field 5 is "01", which must come back as GpBusiness01
        ' checked.
        Dim anterior As String = "0;127.0.0.1,14330;sa;SQL_PASSWORD_PLACEHOLDER;01;/tmp/anterior;08:15;3;SNSNSNN;S;45;/tmp/datos;0; ;25; ; ; ; ;Anterior; ;1;0"
        Directory.CreateDirectory(Herramienta.CarpetaConfiguracion)
        File.WriteAllText(Herramienta.Ini, anterior)
        Using herramienta As New Herramienta(configuracionNueva:=False)
            ' The file is kept unchanged as gpcopia.ini.cop before it is rewritten.
            Assert.Equal(anterior, File.ReadAllText(Herramienta.Ini & ".cop"))
            ' The rewritten, encoded file decodes to the old 23 fields plus an empty 24th, which
            ' is why a ';' is appended before splitting.
            Assert.Equal((anterior & ";").Split(";"c), herramienta.Form.DesEncripta2(File.ReadAllText(Herramienta.Ini)).Split(";"c))
            Assert.Equal({"/tmp/anterior", "08:15", "3", "Anterior"}, {herramienta.Form.cRutaCopia.Text, herramienta.Form.cHora.Text, herramienta.Form.cDiaCopia.Text, herramienta.Form.cAsunto.Text})
            Assert.Equal({"GpBusiness01"}, herramienta.Form.olBaseDatos.CheckedItems.Cast(Of String)())
        End Using

        ' An encoded file of an older version, two fields short, is decoded and completed.
        Dim corto As String = anterior.Substring(0, anterior.LastIndexOf(";"c))
        ' corto drops the last field, leaving 22, and is stored encoded the same way the program
        ' writes it.
        File.WriteAllText(Herramienta.Ini, Desplaza(corto, 5))
        Using herramienta As New Herramienta(configuracionNueva:=False)
            ' The two missing fields are filled as "0" and an empty last field: ...;1;0; gives 24
            ' entries.
            Assert.Equal((corto & ";0;").Split(";"c), herramienta.Form.DesEncripta2(File.ReadAllText(Herramienta.Ini)).Split(";"c))
            Assert.Equal({"/tmp/anterior", "08:15", "3", "Anterior"}, {herramienta.Form.cRutaCopia.Text, herramienta.Form.cHora.Text, herramienta.Form.cDiaCopia.Text, herramienta.Form.cAsunto.Text})
        End Using
        ' The .cop from the first run is not overwritten by the second load and is removed here so
        ' later tests do not see it.
        File.Delete(Herramienta.Ini & ".cop")
    End Sub

    <Fact>
    Public Sub CancelarDeshaceLosCambiosYSinEdicionArrancaElServicioYCierra()
        ' The service is stopped first, so the final query shows that closing the form is what
        ' started it.
        Entorno.Servicio("stop")
        Using herramienta As New Herramienta
            herramienta.Form.BtnConfigurar.PerformClick()
            herramienta.Form.cServidor.Text = "otro"
            ' Yes answers the undo question, because the Herramienta timer gives every visible
            ' modal box this result.
            herramienta.Respuesta = DialogResult.Yes
            herramienta.Form.BtnCancelar.PerformClick()
            Assert.Contains("¿Desea deshacer los cambios realizados?", herramienta.Mensajes)
            Assert.Equal(".\GpBusiness", herramienta.Form.cServidor.Text)
            ' A disabled Aceptar shows the form has left editing. That is why the second Cancelar
            ' closes the form instead of asking again.
            Assert.False(herramienta.Form.BtnAceptar.Enabled)

            herramienta.Form.BtnCancelar.PerformClick()
            Assert.True(herramienta.Form.IsDisposed)
        End Using
        ' Herramienta's Dispose waits for the service to come up, so the query already sees it
        ' running.
        Assert.Contains("Running", Entorno.Servicio("query"))
    End Sub

    <Fact>
    Public Sub ElBotonDeRefrescoYUnServidorNuevoCarganSusBasesDeDatos()
        Using herramienta As New Herramienta
            herramienta.Form.BtnConfigurar.PerformClick()
            ' The list is emptied first, so its items can only come from the refresh.
            herramienta.Form.olBaseDatos.Items.Clear()
            herramienta.Form.btnRefresBases.PerformClick()
            Assert.Equal({"GpBusiness00", "GpBusiness01"}, herramienta.Form.olBaseDatos.Items.Cast(Of String)())
            Assert.True(herramienta.Form.oChtodas.Checked)

            herramienta.Form.olBaseDatos.Items.Clear()
            herramienta.Form.cServidor.Text = "127.0.0.1,14330"
            ' The Validated handler is called directly, because changing Text raises no
            ' validation. This address must list the same two bases with no message box.
            Llama(herramienta.Form, "cServidor_Validated", herramienta.Form.cServidor, EventArgs.Empty)
            Assert.Equal({"GpBusiness00", "GpBusiness01"}, herramienta.Form.olBaseDatos.Items.Cast(Of String)())
            Assert.Empty(herramienta.Mensajes)
        End Using
    End Sub

    <Fact>
    Public Sub LaCopiaRapidaConTodasLasOpcionesComprimeBasesYDatosConClave()
        Dim ruta As String = CarpetaTemporal()
        Dim datos As String = Path.Combine(ruta, "DATOS")
        ' TEMP and EMP are created alongside SUB to show that Datos.zip leaves them out while SUB
        ' is kept.
        For Each fichero As String In {"a.txt", "SUB/b.txt", "TEMP/c.txt", "EMP/d.txt"}
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(datos, fichero)))
            File.WriteAllText(Path.Combine(datos, fichero), fichero)
        Next
        ' This suffix is today's short date without slashes, added to the zip and entry names
        ' because oChPordia is checked.
        Dim dia As String = "-" & Date.Now.ToShortDateString.Replace("/", "")
        Using herramienta As New Herramienta
            herramienta.Form.cRutaCopia.Text = ruta
            herramienta.Form.cRutaCarpetaDatos.Text = datos
            herramienta.Form.oChPordia.Checked = True
            herramienta.Form.oChZipBasesDeDatos.Checked = True
            herramienta.Form.ochZip.Checked = True
            herramienta.Form.cClaveZip.Text = "secreta"
            herramienta.Form.BtnCrearCopia.PerformClick()
            Assert.True(Herramienta.Espera(Function() herramienta.Mensajes.Contains("Proceso finalizado correctamente")))
        End Using

        Dim copia As String = Path.Combine(ruta, "CopiaRapida")
        ' Zipping the bases leaves no loose .bak in CopiaRapida.
        Assert.Empty(Directory.GetFiles(copia, "*.bak"))
        Using zip As ZipFile = ZipFile.Read(Path.Combine(copia, "base_de_datos" & dia & ".zip"))
            Assert.Equal({"Bases_de_datos/GpBusiness00" & dia & ".bak", "Bases_de_datos/GpBusiness01" & dia & ".bak"}, zip.EntryFileNames.OrderBy(Function(n) n))
            Dim contenido As New MemoryStream
            zip("Bases_de_datos/GpBusiness01" & dia & ".bak").ExtractWithPassword(contenido, "secreta")
            Assert.Equal(File.ReadAllBytes(Path.Combine(Entorno.Datos, "GpBusiness01.mdf")), contenido.ToArray())
            ' A wrong password throws BadPasswordException, which shows this entry also needs the
            ' key.
            Assert.Throws(Of BadPasswordException)(Sub() zip("Bases_de_datos/GpBusiness00" & dia & ".bak").ExtractWithPassword(New MemoryStream, "otra"))
        End Using
        Using zip As ZipFile = ZipFile.Read(Path.Combine(copia, "Datos.zip"))
            ' Each name is cut after "DATOS/" (6 characters) to drop the path above the data
            ' folder. Only a.txt and SUB/b.txt remain, so TEMP/c.txt and EMP/d.txt were not
            ' archived.
            Assert.Equal({"a.txt", "SUB/b.txt"}, zip.Entries.Where(Function(e) Not e.IsDirectory).Select(Function(e) e.FileName.Substring(e.FileName.IndexOf("DATOS/") + 6)).OrderBy(Function(n) n))
            ' Every file entry must be encrypted. Directory entries are exempt.
            Assert.True(zip.Entries.All(Function(e) e.Encryption <> EncryptionAlgorithm.None OrElse e.IsDirectory))
        End Using
        Dim aviso() As String = UltimoAviso()
        ' Columns 3, 4 and 5 of the last event hold the type, the code and a description that
        ' lists each copied base followed by ';'.
        Assert.Equal({"CORRECTO", "0"}, {aviso(3), aviso(4)})
        Assert.Contains("GpBusiness00;GpBusiness01;", aviso(5))
        Directory.Delete(ruta, True)
    End Sub

    <Fact>
    Public Sub UnaBaseQueFaltaEnElServidorDejaElError911YElMensajeDeError()
        Dim ruta As String = CarpetaTemporal()
        Dim fichero As String = Path.Combine(Entorno.Datos, "GpBusiness01.mdf")
        Using herramienta As New Herramienta
            herramienta.Form.cRutaCopia.Text = ruta
            ' The file is moved after the form has listed the bases, so GpBusiness01 is still
            ' offered and its copy fails on the server.
            File.Move(fichero, fichero & ".fuera")
            Try
                herramienta.Form.BtnCrearCopia.PerformClick()
                Herramienta.Espera(Function() herramienta.Mensajes.Contains("Ocurrio un error al realizar la copia"))
                Assert.Contains("Ocurrio un error al realizar la copia", herramienta.Mensajes)
            Finally
                ' Restoring in Finally keeps GpBusiness01 available for the tests that follow,
                ' even when the assertion fails.
                File.Move(fichero & ".fuera", fichero)
            End Try

            ' With no database listed (the server could not be reached) the copy fails and the form comes back.
            herramienta.Mensajes.Clear()
            ' Emptying the list gives the copy nothing to work on. The form must then be enabled
            ' again after the error message.
            herramienta.Form.olBaseDatos.Items.Clear()
            herramienta.Form.BtnCrearCopia.PerformClick()
            Assert.True(Herramienta.Espera(Function() herramienta.Mensajes.Contains("Ocurrio un error al realizar la copia")))
            Assert.True(herramienta.Form.Enabled)
        End Using
        ' aviso.ini is not cleared in this test, so the rows are filtered to GpBusiness01 errors
        ' and the last one belongs to this run.
        Dim errores = File.ReadAllLines(Herramienta.Avisos).Select(Function(l) l.Split("■"c)).Where(Function(c) c(2).EndsWith("GpBusiness01") AndAlso c(3) = "ERROR")
        Assert.Equal("911", errores.Last()(4))
        Directory.Delete(ruta, True)
    End Sub

    <Fact>
    Public Sub EnviarMandaElCorreoDePruebaYAnotaSiLlegoONo()
        Using herramienta As New Herramienta
            herramienta.Form.BtnConfigurar.PerformClick()
            herramienta.Form.oChEmail.Checked = True
            herramienta.Form.TabPrincipal.SelectedIndex = 1
            herramienta.Form.cSmtp.Text = "127.0.0.1"
            herramienta.Form.nPuerto.Text = "2525"
            herramienta.Form.cRemitente.Text = "copias@example.com"
            herramienta.Form.cDestinatario.Text = "admin@example.com"
            herramienta.Form.cAsunto.Text = "Prueba " & Guid.NewGuid().ToString("N")
            herramienta.Form.btnEnviar.PerformClick()
            ' Mensajes holds the message box texts collected by the Herramienta timer.
            Assert.Contains("Se envío el E-mail de forma correcta", herramienta.Mensajes)
            Assert.Contains(Entorno.Correos(), Function(c) c.Contains("Subject: " & herramienta.Form.cAsunto.Text) AndAlso c.Contains("admin@example.com"))
            ' Columns 2 and 3 of the newest event hold the description and the type.
            Assert.Equal({"SE ENVIO UN E-MAIL", "CORRECTO"}, UltimoAviso().Skip(2).Take(2))

            ' Nothing listens on 2526, so this send fails.
            herramienta.Form.nPuerto.Text = "2526"
            herramienta.Form.btnEnviar.PerformClick()
            Assert.Contains("No se envío el E-mail, compruebe el registro de eventos", herramienta.Mensajes)
            Assert.Equal({"NO SE ENVIO EL E-MAIL", "ERROR"}, UltimoAviso().Skip(2).Take(2))

            ' The sender left empty, as it starts, fails the same way.
            herramienta.Mensajes.Clear()
            ' The line count before sending lets the check below confirm that exactly one event is
            ' added for the empty sender.
            Dim avisos As Integer = File.ReadAllLines(Herramienta.Avisos).Length
            herramienta.Form.cRemitente.Text = ""
            herramienta.Form.btnEnviar.PerformClick()
            Assert.Contains("No se envío el E-mail, compruebe el registro de eventos", herramienta.Mensajes)
            Assert.Equal(avisos + 1, File.ReadAllLines(Herramienta.Avisos).Length)
            Assert.Equal({"NO SE ENVIO EL E-MAIL", "ERROR"}, UltimoAviso().Skip(2).Take(2))
        End Using
    End Sub

    <Fact>
    Public Sub ElRegistroListaLosEventosMuestraSuDescripcionRecargaYSeBorra()
        ' Deleting aviso.ini ensures the log tab starts with no events.
        If File.Exists(Herramienta.Avisos) Then File.Delete(Herramienta.Avisos)
        Using herramienta As New Herramienta
            herramienta.Form.TabPrincipal.SelectedIndex = 2
            ' Opening the log tab shows FrmEspera while it loads, and the test allows it 3 seconds
            ' to close.
            Assert.True(Herramienta.Espera(Function() Not Global.GpConfigurarCopias.My.MyProject.Forms.FrmEspera.Visible, 3))
            Assert.Empty(herramienta.Form.olEventos.Items)

            ' Each line's '■' columns are date, hour, folder, type, code and description.
            File.WriteAllLines(Herramienta.Avisos, {"01/02/2026■23:59■/copias/LUNES■CORRECTO■0■Copia hecha", "02/02/2026■23:59■/copias/MARTES■ERROR■911■Primera<b></b>Segunda"})
            herramienta.Form.BtnReload.PerformClick()
            ' The list item reorders the columns as type, code, date, hour and folder, so item 1
            ' is the second line of the file.
            Assert.Equal({"ERROR", "911", "02/02/2026", "23:59", "/copias/MARTES"}, herramienta.Form.olEventos.Items(1).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Take(5).Select(Function(s) s.Text))
            herramienta.Form.olEventos.Items(1).Selected = True
            ' The description's "<b></b>" is shown as a line break.
            Assert.Equal("Primera" & vbCrLf & "Segunda", herramienta.Form.lblDescripcion.Text)

            ' Deleting the history removes aviso.ini and empties the list.
            herramienta.Form.BtnEliminarHistorial.PerformClick()
            Assert.False(File.Exists(Herramienta.Avisos))
            Assert.Empty(herramienta.Form.olEventos.Items)
        End Using
    End Sub
End Class
