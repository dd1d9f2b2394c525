Imports System.ServiceProcess
Imports Microsoft.Win32
Imports System.IO
Imports System.Security.AccessControl
Imports Ionic.Zip
Imports System.Security
Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Mail

''' <summary>
''' Windows Forms screen that edits, stores and tests the settings of the GPCOPIASSVC backup
''' service, and can also run a backup on demand. Settings live in one line of gpcopia.ini under the
''' startup folder: 24 fields joined by ";" and shifted character by character
''' (Encripta2/DesEncripta2). LeerDatosConfiguracion fills the controls from that line and
''' BtnAceptar_Click writes them back in the same field order. BtnConfigurar_Click must stop the
''' service before the settings can be edited, and saving, cancelling or closing starts it again.
''' Every backup, zip and e-mail result is appended to aviso.ini, which the events tab reads back.
''' </summary>
Public Class FrmConfigurar

    ''' <summary>
    ''' Filled by ServiceController.GetServices in mostrarServicios; only the GPCOPIASSVC entry
    ''' found there is kept, in cNomservicio.Tag.
    ''' </summary>
    Dim servicios() As ServiceController
    ''' <summary>
    ''' Controller that comprobarEstado last acted on. Temporizador_Tick reuses it to keep polling
    ''' while the service is starting or stopping.
    ''' </summary>
    Dim servicio As ServiceController
    ''' <summary>
    ''' Label whose Tag holds the service controller. comprobarEstado only refreshes the status
    ''' label while this is not Nothing, and BtnConfigurar_Click clears it after a failure to skip
    ''' that refresh.
    ''' </summary>
    Dim iTemactual As Label

    ''' <summary>
    ''' Fields of the configuration line after splitting on ";"; a well-formed file gives exactly
    ''' nCampos entries.
    ''' </summary>
    Dim aDatosConfiguracion As Array
    Dim aDatosEncriptados As Array
    ''' <summary>
    ''' Full paths of the encrypted settings file and the event log. Form_Load sets them, and
    ''' GuardaRutaEnElRegistro copies them to the registry.
    ''' </summary>
    Dim cRutaConfiguracion As String = ""
    Dim cRutaConfiguracionError As String = ""
    ''' <summary>
    ''' Server name last used to load the database list. cServidor_Validated compares against it so
    ''' the list is only reloaded when the server really changes.
    ''' </summary>
    Dim cServidorActual As String = ""
    ''' <summary>
    ''' Two-character company codes of every GPBUSINESS database found, each followed by "-", e.g.
    ''' "01-02-". It is stored after "TODAS-" when all databases are selected.
    ''' </summary>
    Dim cTodasLasBases As String = ""
    ''' <summary>
    ''' Number of ";" fields the settings line must have. A different count makes
    ''' LeerDatosConfiguracion rebuild the file with defaults for the missing fields.
    ''' </summary>
    Dim nCampos As Integer = 24
    ''' <summary>
    ''' Appended to the window title in Form_Load.
    ''' </summary>
    Dim cEdicionGpcopias = " v7.0"     'Versión de la aplicación
    'Buscar los datos
    Private Function ASCAN(ByVal aArray() As String, ByVal aBusca As String) As Integer
        ' Returns the index of the first element whose upper-cased text occurs inside aBusca, or
        ' -1 when none does. The match is a substring test, not equality: searching "03" in
        ' {"01","03"} gives InStr("03","01") = 0, then InStr("03","03") = 1, so it returns 1.
        Dim nPosicion As Integer = -1
        For i As Integer = 0 To aArray.Length - 1
            If InStr(aBusca, aArray(i).ToUpper, CompareMethod.Text) > 0 Then
                nPosicion = i
                Exit For
            End If
        Next
        Return nPosicion
    End Function

    ''' <summary>
    ''' Appends one event record to aviso.ini, creating the file if needed. The record has six
    ''' "■"-separated fields: date, time, path, type, id and text. Line breaks are removed from the
    ''' text so each record stays on one line, which is what RecargarListEventos relies on when it
    ''' splits by line. Markers such as "&lt;b&gt;&lt;/b&gt;" are kept in the text and become line
    ''' breaks again when a record is shown.
    ''' </summary>
    Private Function AlmacenaEvento(ByVal cFechaCopia As String, ByVal cHoraCopia As String, ByVal cFicheroGenerado As String, Optional ByVal cTipo As String = "CORRECTO", Optional ByVal cIdError As String = "0", Optional ByVal cTextoAviso As String = "Copia finalizada correctamente") As Boolean
        Dim cTextoLog As String = ""
        cTextoLog &= cFechaCopia & "■"
        cTextoLog &= cHoraCopia & "■"
        cTextoLog &= cFicheroGenerado & "■"
        cTextoLog &= cTipo & "■"
        cTextoLog &= cIdError & "■"
        cTextoLog &= cTextoAviso.Replace(vbCrLf, "").Replace(vbLf, "")
        ' File.AppendText creates the file when it is missing, so the first event needs no
        ' existence check.
        Dim oFicheroGpCopiaError As IO.StreamWriter = File.AppendText(cRutaConfiguracionError)
        oFicheroGpCopiaError.WriteLine(cTextoLog)
        ' Cerramos el fichero
        oFicheroGpCopiaError.Flush()
        oFicheroGpCopiaError.Close()
    End Function

    ''' <summary>
    ''' Rebuilds the events list from aviso.ini. Each line becomes one row: type, id, date, time and
    ''' path are shown as columns, and the text goes into the zero-width Descripcion column for
    ''' olEventos_ItemSelectionChanged to show. If the file is missing, the list is left as it was.
    ''' </summary>
    Private Function RecargarListEventos() As Boolean
        IniciaEspera("Espere un momento ...")
        If File.Exists(cRutaConfiguracionError) Then
            ' Abrimos el fichero
            Dim oStreamReader As New StreamReader(cRutaConfiguracionError)
            Dim cContenidoFichero As String
            cContenidoFichero = oStreamReader.ReadToEnd
            oStreamReader.Close()
            oStreamReader = Nothing

            ' CR is removed first so that splitting on LF alone works for CRLF line endings as
            ' well.
            cContenidoFichero = cContenidoFichero.Replace(vbCr, "")

            Dim aRegistros() As String = cContenidoFichero.Split(vbLf)
            Dim aCampos() As String
            Dim oListViewItem As ListViewItem
            Dim nItem As Integer

            olEventos.Items.Clear()
            ' The last element after the split is the empty text following the final line break,
            ' so the loop stops one element early. For two records, "a\nb\n" splits into three
            ' parts and only indexes 0 and 1 are read.
            For nItem = 0 To (aRegistros.Length - 2)
                ' Each record needs all six fields. A line with fewer "■" separators would make
                ' the aCampos(5) lookup throw.
                aCampos = aRegistros(nItem).Split("■")
                oListViewItem = olEventos.Items.Add(aCampos(3))
                oListViewItem.SubItems.Add(aCampos(4))
                oListViewItem.SubItems.Add(aCampos(0))
                oListViewItem.SubItems.Add(aCampos(1))
                oListViewItem.SubItems.Add(aCampos(2))
                oListViewItem.SubItems.Add(aCampos(5))
            Next
        End If
        FinEspera(False)
        FinEspera()
    End Function

    ''' <summary>
    ''' Stores both file paths under the gpcopiassvc service key in HKLM, the same service this form
    ''' stops and starts. The key is opened writable, so the process needs write access to that part
    ''' of the registry.
    ''' </summary>
    Private Function GuardaRutaEnElRegistro() As Boolean
        Dim clave As Microsoft.Win32.RegistryKey
        clave = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("system\CurrentControlSet\Services\gpcopiassvc", True)
        clave.SetValue("RutaConfiguracion", cRutaConfiguracion)
        clave.SetValue("RutaConfiguracionError", cRutaConfiguracionError)
        clave.Close()

    End Function

    ''' <summary>
    ''' Sets the status text on FrmEspera and shows it. DoEvents and Refresh let the window paint
    ''' before the long-running caller blocks the UI thread.
    ''' </summary>
    Public Function IniciaEspera(Optional ByVal cTexto As String = "Espere un momento ...") As Boolean
        FrmEspera.lblStatus.Text = cTexto
        FrmEspera.Show()
        Application.DoEvents()
        FrmEspera.Refresh()
    End Function
    ''' <summary>
    ''' Does not close FrmEspera itself. It only leaves the close flag, message text, icon and
    ''' whether to show the message on FrmEspera's fields.
    ''' </summary>
    Public Function FinEspera(Optional ByVal lPintaVentanaMsg As Boolean = False, Optional ByVal cTexto As String = "Proceso finalizado correctamente", Optional ByVal oIcono As MessageBoxIcon = MessageBoxIcon.Information) As Boolean
        FrmEspera.lMuestraVentana = lPintaVentanaMsg
        FrmEspera.cTextoMensaje = cTexto
        FrmEspera.oIcono = oIcono
        FrmEspera.lCierraVentana = True
    End Function
    ''' <summary>
    ''' Called between blocking steps, such as opening each backup connection, so the wait window
    ''' keeps repainting.
    ''' </summary>
    Public Function RefrescaEspera() As Boolean
        Application.DoEvents()
        FrmEspera.Refresh()
    End Function
    ''' <summary>
    ''' Moves focus forward through the form's tab order to the next control that can take focus and
    ''' has TabStop set. e.Handled is set so the key that triggered the move is not processed
    ''' further.
    ''' </summary>
    Public Sub SendKeyTab(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByVal frm As System.Windows.Forms.Form)
        Dim ctl As Control = frm.ActiveControl
        Do
            ctl = frm.GetNextControl(ctl, True)
            If (Not TypeOf ctl Is Button Or Not TypeOf ctl Is TabControl) AndAlso ctl IsNot Nothing AndAlso ctl.CanFocus AndAlso ctl.TabStop Then
                ctl.Focus()
                e.Handled = True
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Closing the form always asks the service to start. This means leaving while in edit mode,
    ''' which stopped it, does not leave backups disabled.
    ''' </summary>
    Private Sub FrmConfigurar_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Las copias de seguridad arrancan si la configuracion no esta modificada.

        iTemactual = cNomservicio
        ' The Tag was set to the GPCOPIASSVC controller by mostrarServicios.
        servicio = iTemactual.Tag
        Try
            comprobarEstado(servicio, "START")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al iniciar el servicio")
        End Try
    End Sub

    ''' <summary>
    ''' With KeyPreview enabled in Form_Load, the form sees Enter before the focused control and
    ''' turns it into a Tab-like move.
    ''' </summary>
    Private Sub FrmConfigurar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeyTab(sender, e, Me)
        End If
    End Sub

    Private Sub FrmConfigurar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' The matching KeyPress for Enter is swallowed so the Return character is not also
        ' delivered to the focused control.
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
        End If
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IniciaEspera("Cargando configuración. Espere un momento ...")
        Me.Text = Me.Text & cEdicionGpcopias
        Me.KeyPreview = True

        ' Fichero de configuracion
        cRutaConfiguracion = Application.StartupPath.ToUpper.Trim & "\gpcopia\gpcopia.ini"
        ' Both files sit in a gpcopia subfolder of the startup folder. On a first run the folder
        ' is created and a default settings file is written; MkDir errors are ignored, for example
        ' when the folder already exists.
        cRutaConfiguracionError = Application.StartupPath.ToUpper.Trim & "\gpcopia\aviso.ini"

        If Not File.Exists(cRutaConfiguracion) Then
            ' Crear el fichero
            Try
                MkDir(Application.StartupPath.ToUpper.Trim & "\gpcopia")
            Catch ex As Exception

            End Try
            Call CreaFicheroConDatosPorDefecto()
        End If

        ' Tipo de servidor
        oCbTipoServidor.Items.Add("Microsoft SQL Server 2005")
        oCbTipoServidor.Items.Add("Microsoft SQL Server 2008")
        ' The two server types must already be in the combo, because the reader sets SelectedIndex
        ' from field 0. LeerDatosConfiguracion runs twice: if the first pass finds a wrong field
        ' count, it only rewrites the file with defaults for the missing fields, and the second
        ' pass loads that padded file into the controls.
        LeerDatosConfiguracion()
        InicializarDatos()
        ' If the service is not installed, mostrarServicios closes the form here.
        mostrarServicios()
        LeerDatosConfiguracion()
        ' cargar el log de eventos
        With olEventos
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True
            .LabelEdit = False
            .HideSelection = True
            ' Preparamos las cabeceras de columna 
            .Columns.Clear()
            .Columns.Add("Tipo", 80, HorizontalAlignment.Left)
            .Columns.Add("ID.Num", 50, HorizontalAlignment.Right)
            .Columns.Add("Fecha", 70, HorizontalAlignment.Right)
            .Columns.Add("Hora", 50, HorizontalAlignment.Right)
            .Columns.Add("Ruta copia", 300, HorizontalAlignment.Left)
            ' Descripcion has zero width; its text is shown in lblDescripcion when a row is
            ' selected.
            .Columns.Add("Descripcion", 0, HorizontalAlignment.Left)

        End With
        FinEspera(False)
    End Sub
    ''' <summary>
    ''' Fills olBaseDatos with every database on the server whose upper-cased name contains
    ''' GPBUSINESS, using the server, user and password currently typed in the form. At the same
    ''' time it rebuilds cTodasLasBases from the last two characters of each name. For example,
    ''' GpBusiness01 and GpBusiness02 give "01-02-".
    ''' </summary>
    Private Sub RellenaBasedatos(Optional ByVal lNoMostrarError As Boolean = False)
        ' Buscamos las bases de datos del servidor seleccionado. 
        ' Visualizamos el codigo de todas las bases datos adicionalmente, desde Master.Dbo.Sysdatabases, 
        ' por regla general todas las empresas comienzan por las siglas de nuestro producto "GPBUSINESS*.*", el resto de bases de 
        ' datos no tienen codigos de empresa por ejemplo GPCARTERAS_AAAA no se visualizara.

        Dim conn As SqlConnection = New SqlConnection("Data Source=" & cServidor.Text.Trim() & ";Initial Catalog=master;User ID=" & cUsuario.Text.Trim() & ";Password=" & cClave.Text.Trim())

        Try
            conn.Open()
            Dim ds As DataSet = New DataSet
            Dim Da As SqlDataAdapter = New SqlDataAdapter("select * from master.dbo.sysdatabases order by name", conn)

            Dim i As Integer

            Da.Fill(ds, "TablaMaster")
            olBaseDatos.Items.Clear()
            cTodasLasBases = ""
            For i = 0 To ds.Tables("TablaMaster").Rows.Count - 1
                ' The test is a substring match on the upper-cased name, so the prefix can appear
                ' anywhere in it.
                If ds.Tables("Tablamaster").Rows(i)("name").ToString.ToUpper.IndexOf("GPBUSINESS") > -1 Then
                    olBaseDatos.Items.Add(ds.Tables("tablamaster").Rows(i)("name").ToString)
                    cTodasLasBases &= Microsoft.VisualBasic.Right(ds.Tables("tablamaster").Rows(i)("name").ToString, 2) & "-"
                End If
            Next
            conn.Close()
        Catch oSqlException As SqlException
            ' SQL error numbers -1 and 2 are both raised when the server cannot be reached. They
            ' are silenced only when lNoMostrarError is set, which is what the startup load
            ' passes, so a missing server does not interrupt opening the form. Any other error, or
            ' any error during a manual refresh, is shown.
            If ((oSqlException.Number = -1) Or (oSqlException.Number = 2)) And lNoMostrarError Then
                ' Sin mensaje. Ha fallado el servidor dejamos que ponga la conexion a mano sin molestarle :-)
            Else
                MessageBox.Show(oSqlException.Number & "-" & oSqlException.Message, MyBase.Text & "ERROR AL CARGAR LAS BASES DE DATOS", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' On failure the list is emptied, so no stale database from a previous server stays
            ' selectable.
            olBaseDatos.Items.Clear()

        Finally
            conn.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the settings file, appending default values for every field that cCadena does not
    ''' already have, then encrypts the line. With an empty cCadena, nCampo is 0 and all 24 defaults
    ''' are written, the first without a leading ";". With k fields already present, nCampo is k+1,
    ''' so appending starts at field k+1. For example, 22 existing fields give nCampo 23, so the
    ''' last two defaults are added and the line ends with 24 fields.
    ''' </summary>
    Public Function CreaFicheroConDatosPorDefecto(Optional ByVal cCadena As String = "") As Boolean
        ' Crea el fichero de configuracion con los datos por defecto
        Dim nCampo As Integer = IIf(cCadena = "", 0, Split(cCadena, ";").Length + 1)

        ' Campos por defecto
        If (nCampo <= 1) Then
            cCadena &= "0"       'Sql Server 2005
        End If
        If (nCampo <= 2) Then
            cCadena &= ";.\GpBusiness"       'Nombre del servidor
        End If
        If (nCampo <= 3) Then
            cCadena &= ";sa"       'Usuario
        End If
        If (nCampo <= 4) Then
            cCadena &= ";SQL_PASSWORD_PLACEHOLDER"    'Password
        End If
        If (nCampo <= 5) Then
            cCadena &= ";TODAS"     'Empresa
        End If
        If (nCampo <= 6) Then
            cCadena &= ";" & Application.StartupPath       'Ruta de la copia
        End If
        If (nCampo <= 7) Then
            cCadena &= ";23:59"     'Hora de la copia
        End If
        If (nCampo <= 8) Then
            cCadena &= ";0"     'Dia del mes
        End If
        If (nCampo <= 9) Then
            cCadena &= ";SSSSSSS"     'Dias de la semana
        End If
        If (nCampo <= 10) Then
            cCadena &= ";N"         'Un fichero por dia
        End If
        If (nCampo <= 11) Then
            cCadena &= ";60"        ' Tiempo de espera
        End If
        If (nCampo <= 12) Then
            cCadena &= ";C:\GPBUSINESS\DATOS"        ' Ruta carpeta datos
        End If
        If (nCampo <= 13) Then
            cCadena &= ";0"        ' Envio de correo
        End If
        If (nCampo <= 14) Then
            cCadena &= "; "        ' Smtp
        End If
        If (nCampo <= 15) Then
            cCadena &= ";25"        ' Puerto
        End If
        If (nCampo <= 16) Then
            cCadena &= "; "        ' Usuario
        End If
        If (nCampo <= 17) Then
            cCadena &= "; "        ' Password
        End If
        If (nCampo <= 18) Then
            cCadena &= "; "        ' Destinatario
        End If
        If (nCampo <= 19) Then
            cCadena &= "; "        ' Remitente
        End If
        If (nCampo <= 20) Then
            cCadena &= ";GpCopias"        ' Asunto
        End If
        If (nCampo <= 21) Then
            cCadena &= "; "        ' Contenido
        End If
        If (nCampo <= 22) Then
            cCadena &= ";0"        ' Zip
        End If
        If (nCampo <= 23) Then
            cCadena &= ";0"        ' Zip
        End If
        If (nCampo <= 24) Then
            cCadena &= "; "        ' Clave Zip
        End If

        ' Encriptar la cadena
        cCadena = Encripta2(cCadena)

        ' File.CreateText replaces any existing settings file. The WriteLine adds a trailing line
        ' break, which the reader's Trim calls discard.
        Dim oFicheroGpCopia As IO.StreamWriter = File.CreateText(cRutaConfiguracion)
        oFicheroGpCopia.WriteLine(cCadena)
        ' Cerramos el fichero
        oFicheroGpCopia.Flush()
        oFicheroGpCopia.Close()
        Return True
    End Function

    ''' <summary>
    ''' Reads gpcopia.ini and, when it has exactly nCampos fields, copies each field into its
    ''' control in the order BtnAceptar_Click writes them. The order matters: the server and
    ''' credentials are set before RellenaBasedatos so the database list exists before
    ''' MarcarBasesDeDatos checks items in it. A wrong field count takes the else branch instead,
    ''' which rebuilds the file and fills no controls.
    ''' </summary>
    Private Sub LeerDatosConfiguracion()
        Dim cDatosConfiguracion As String
        cDatosConfiguracion = File.ReadAllText(cRutaConfiguracion)

        ' Desincriptamos la cadena
        aDatosConfiguracion = Split(cDatosConfiguracion, "@")
        ' Encrypted text is recognised by its separators. Encripta2 adds 5 to every character
        ' code, which turns ";" (59) into "@" (64). A line with more "@" pieces than ";" pieces is
        ' therefore taken as encrypted and decoded, and a plain line is used as it is.
        If aDatosConfiguracion.Length > Split(cDatosConfiguracion, ";").Length Then
            cDatosConfiguracion = DesEncripta2(cDatosConfiguracion)
        End If

        aDatosConfiguracion = Split(cDatosConfiguracion, ";")
        If aDatosConfiguracion.Length = nCampos Then
            ' The text field is implicitly converted to an Integer index: "0" selects the 2005
            ' entry and "1" the 2008 entry.
            oCbTipoServidor.SelectedIndex = aDatosConfiguracion(0).ToString.Trim
            cServidor.Text = aDatosConfiguracion(1).ToString.Trim
            ' Recording the loaded server here stops cServidor_Validated from reloading the
            ' database list when focus first leaves that box.
            cServidorActual = cServidor.Text.Trim
            cUsuario.Text = aDatosConfiguracion(2).ToString.Trim
            cClave.Text = aDatosConfiguracion(3).ToString.Trim
            ' Errors are silenced here so an unreachable server at startup does not raise a
            ' message box.
            RellenaBasedatos(True)
            ' Field 4 is either "TODAS-" followed by codes, or a list of codes such as "01-03".
            If aDatosConfiguracion(4).ToString.Trim.ToUpper.IndexOf("TODAS") > -1 Then
                oChtodas.Checked = True
            Else
                MarcarBasesDeDatos(aDatosConfiguracion(4).ToString.Trim)
            End If
            cRutaCopia.Text = aDatosConfiguracion(5).ToString.Trim
            cHora.Text = aDatosConfiguracion(6).ToString.Trim
            ' "0" in the day-of-month field stands for "no fixed day" and is shown as an empty
            ' box; BtnAceptar_Click turns an empty box back into "0".
            cDiaCopia.Text = IIf(aDatosConfiguracion(7).ToString.Trim = "0", "", aDatosConfiguracion(7).ToString.Trim)

            ' Field 8 holds seven S/N flags from Monday to Sunday, read with 1-based Mid
            ' positions. Monday is set before the all-days test. When all seven are "S", checking
            ' ochTodosLosDias clears every single-day box through its own CheckedChanged handler,
            ' so the other days are skipped.
            If Mid(aDatosConfiguracion(8).ToString, 1, 1) = "S" Then
                oChLunes.Checked = True
            Else
                oChLunes.Checked = False
            End If

            If aDatosConfiguracion(8).ToString = "SSSSSSS" Then
                ochTodosLosDias.Checked = True
            Else

                If Mid(aDatosConfiguracion(8).ToString, 2, 1) = "S" Then
                    oChMartes.Checked = True
                Else
                    oChMartes.Checked = False
                End If

                If Mid(aDatosConfiguracion(8).ToString, 3, 1) = "S" Then
                    oChMiercoles.Checked = True
                Else
                    oChMiercoles.Checked = False
                End If

                If Mid(aDatosConfiguracion(8).ToString, 4, 1) = "S" Then
                    oChJueves.Checked = True
                Else
                    oChJueves.Checked = False
                End If

                If Mid(aDatosConfiguracion(8).ToString, 5, 1) = "S" Then
                    oChViernes.Checked = True
                Else
                    oChViernes.Checked = False
                End If

                If Mid(aDatosConfiguracion(8).ToString, 6, 1) = "S" Then
                    oChSabado.Checked = True
                Else
                    oChSabado.Checked = False
                End If

                If Mid(aDatosConfiguracion(8).ToString, 7, 1) = "S" Then
                    oChDomingo.Checked = True
                Else
                    oChDomingo.Checked = False
                End If
            End If

            oChPordia.Checked = IIf(aDatosConfiguracion(9).ToString.Trim = "S", True, False)
            nTiempoEspera.Text = aDatosConfiguracion(10).ToString.Trim
            cRutaCarpetaDatos.Text = aDatosConfiguracion(11).ToString.Trim
            ' The text is compared with the number 1 through implicit conversion, so "1" means
            ' checked. A non-numeric value would throw.
            oChEmail.Checked = IIf(aDatosConfiguracion(12).ToString.Trim = 1, True, False)
            cSmtp.Text = aDatosConfiguracion(13).ToString.Trim
            nPuerto.Text = aDatosConfiguracion(14).ToString.Trim
            cUsuMail.Text = aDatosConfiguracion(15).ToString.Trim
            cClaMail.Text = aDatosConfiguracion(16).ToString.Trim
            cDestinatario.Text = aDatosConfiguracion(17).ToString.Trim
            cRemitente.Text = aDatosConfiguracion(18).ToString.Trim
            cAsunto.Text = aDatosConfiguracion(19).ToString.Trim
            cContenido.Text = aDatosConfiguracion(20).ToString.Trim
            ochZip.Checked = IIf(aDatosConfiguracion(21).ToString.Trim = 1, True, False)
            oChZipBasesDeDatos.Checked = IIf(aDatosConfiguracion(22).ToString.Trim = 1, True, False)
            cClaveZip.Text = aDatosConfiguracion(23).ToString.Trim
        Else

            ' Tenemos un error en el fichero INI, porque hemos anadido campos nuevos o lo han manipulado a mano. 
            Dim cNuevoFicheroConfiguracion = ""
            ' The current file is kept as gpcopia.ini.cop, overwriting any older copy, before it
            ' is rebuilt.
            If My.Computer.FileSystem.FileExists(cRutaConfiguracion) Then
                My.Computer.FileSystem.MoveFile(cRutaConfiguracion, cRutaConfiguracion & ".cop", True)
            End If

            ' Recuperamos los ultimos datos almacenados.
            For i As Integer = 0 To aDatosConfiguracion.Length - 1
                ' The fields are joined back with ";" and the trailing separator is removed.
                ' CreaFicheroConDatosPorDefecto then appends defaults for any fields that are
                ' missing and rewrites the file.
                cNuevoFicheroConfiguracion &= aDatosConfiguracion(i) & ";"
            Next
            cNuevoFicheroConfiguracion = Trim(cNuevoFicheroConfiguracion.Substring(0, cNuevoFicheroConfiguracion.Length - 1))
            'Creamos un nuevo fichero INI con los nuevos datos almacenados actualizando la nueva carga de datos con los ultimos datos grabados
            Call CreaFicheroConDatosPorDefecto(cNuevoFicheroConfiguracion)
        End If
    End Sub

    ''' <summary>
    ''' Checks the list items whose company code is among the stored codes. For each item, the
    ''' upper-cased name with "GPBUSINESS" removed, such as "03" for GpBusiness03, is passed to
    ''' ASCAN against the codes split from a text like "01-03".
    ''' </summary>
    Private Sub MarcarBasesDeDatos(ByVal cEmpresas As String)
        Dim aEmpresas() As String = cEmpresas.Split("-")
        Dim i As Integer

        For i = 0 To olBaseDatos.Items.Count - 1
            If ASCAN(aEmpresas, Replace(olBaseDatos.Items.Item(i).ToString.ToUpper, "GPBUSINESS", "")) > -1 Then
                olBaseDatos.SetItemChecked(i, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Limits the time box to an "00:00" mask, the day box to two characters and the timeout to
    ''' three digits.
    ''' </summary>
    Private Sub InicializarDatos()
        cHora.MaxLength = 5
        cHora.Mask = "00:00"
        cDiaCopia.MaxLength = 2
        nTiempoEspera.MaxLength = 3
    End Sub

    Private Sub mostrarServicios()
        ' An empty machine name means the local computer, which the overload turns into ".".
        mostrarServicios("")
    End Sub

    ''' <summary>
    ''' Finds the GPCOPIASSVC service on the given machine, shows its name and state, and stores its
    ''' controller in cNomservicio.Tag. Every start, stop and poll later reads the controller from
    ''' that Tag. When the service is absent, polling is switched off, the user is told, and the
    ''' form closes. FrmEspera's flags are set directly because FinEspera is not reached on this
    ''' path.
    ''' </summary>
    Private Sub mostrarServicios(ByVal equipo As String)
        Dim i As Integer
        Dim lElServicioExiste As Boolean = False

        If equipo = "" Then equipo = "."
        servicios = ServiceController.GetServices(equipo)

        'Recorremos la colección de servicios y sacamos los datos
        For i = 0 To servicios.Length - 1

            If servicios(i).ServiceName.ToUpper = "GPCOPIASSVC" Then
                cNomservicio.Text = servicios(i).ServiceName.ToUpper
                cEstServicio.Text = DimeElNombreDelEstado(servicios(i).Status.ToString)
                cNomservicio.Tag = servicios(i)
                lElServicioExiste = True
            End If
        Next
        If Not lElServicioExiste Then
            Temporizador.Enabled = False
            MessageBox.Show("El servicio GpCopia no esta instalado." & vbCrLf & "Las copias de seguridad no estan activadas." & vbCrLf & "Consulte con su distribuidor", MyBase.Text)
            FrmEspera.lMuestraVentana = False
            FrmEspera.lCierraVentana = True
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Entering edit mode first stops the service, then unlocks the configuration and access
    ''' groups. It disables the save-free actions until BtnAceptar_Click or BtnCancelar_Click
    ''' restores them. The e-mail group is only unlocked when e-mail sending is switched on.
    ''' </summary>
    Private Sub BtnConfigurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnConfigurar.Click
        Try
            iTemactual = cNomservicio
            servicio = iTemactual.Tag
            comprobarEstado(servicio, "STOP")

            oGbConfiguracion.Enabled = True
            oGbAcceso.Enabled = True
            BtnAceptar.Enabled = True
            BtnConfigurar.Enabled = False
            BtnCrearCopia.Enabled = False
            If oChEmail.Checked Then
                oGbEmail.Enabled = True
            End If

            cServidor.Focus()

        Catch
            iTemactual = Nothing
            comprobarEstado(servicio, "CONSULTAR")
        End Try
    End Sub


    ''' <summary>
    ''' Runs one service action, CONSULTAR, STOP or START, on the given controller and keeps it in
    ''' servicio. Stop is only attempted when the service reports CanStop. Errors from the service
    ''' calls are swallowed, so a failed start or stop shows up only through the status that is
    ''' displayed afterwards. The displayed status comes from DimeElNombreDelEstado, which also
    ''' turns Temporizador on for pending states, so Temporizador_Tick keeps calling CONSULTAR until
    ''' the service settles.
    ''' </summary>
    Private Sub comprobarEstado(ByVal elServicio As ServiceController, Optional ByVal Accion As String = "CONSULTAR")

        Try
            servicio = elServicio
            Dim Estado As ServiceControllerStatus
            If Accion = "CONSULTAR" Then
                servicio.Refresh()
                Estado = servicio.Status
            End If
            If servicio.CanStop Then
                Estado = ServiceControllerStatus.Running
                If Accion = "STOP" Then
                    servicio.Stop()
                    Estado = servicio.Status
                    servicio.Refresh()
                End If
            End If

            Estado = ServiceControllerStatus.Stopped
            If Accion = "START" Then
                servicio.Start()
                Estado = servicio.Status
                servicio.Refresh()
            End If

        Catch
        End Try


        ' The label and Temporizador are only updated while iTemactual is set.
        If iTemactual IsNot Nothing Then
            Try
                Me.cEstServicio.Text = DimeElNombreDelEstado(servicio.Status.ToString)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error al comprobar el estado del servicio")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' After confirmation, saves the registry paths and then writes the 24-field settings line in
    ''' the same order LeerDatosConfiguracion reads it. The form is put back in view mode and the
    ''' service is started.
    ''' </summary>
    Private Sub BtnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAceptar.Click
        If MessageBox.Show("¿Estan correctos los datos?", MyBase.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
            Dim cCadena As String = ""

            ' Guardamos las rutas en el registro de windows.
            Call GuardaRutaEnElRegistro()

            ' Realizamos la copia
            cCadena = oCbTipoServidor.SelectedIndex & ";"
            ' Field order: server type, server, user, password, companies, copy path, time, month
            ' day, weekday flags, one file per day, timeout, data folder, e-mail flag, SMTP, port,
            ' mail user, mail password, recipient, sender, subject, body, data zip, database zip,
            ' zip password.
            cCadena &= cServidor.Text.Trim & ";"
            cCadena &= cUsuario.Text.Trim & ";"
            cCadena &= cClave.Text.Trim & ";"
            cCadena &= DevuelveEmpresasMarcadas() & ";"
            cCadena &= cRutaCopia.Text.Trim & ";"
            cCadena &= cHora.Text & ";"
            ' An empty day box is stored as "0", which the reader shows as empty again.
            cCadena &= IIf(cDiaCopia.Text.Trim = "", "0", cDiaCopia.Text.Trim) & ";"
            cCadena &= DevuelveDiasMarcados() & ";"
            cCadena &= Trim(IIf(oChPordia.Checked, "S", "N")) & ";"
            cCadena &= nTiempoEspera.Text & ";"
            cCadena &= cRutaCarpetaDatos.Text & ";"
            cCadena &= IIf(oChEmail.Checked, "1;", "0;")
            cCadena &= cSmtp.Text & ";"
            cCadena &= nPuerto.Text & ";"
            cCadena &= cUsuMail.Text & ";"
            cCadena &= cClaMail.Text & ";"
            cCadena &= cDestinatario.Text & ";"
            cCadena &= cRemitente.Text & ";"
            ' Semicolons in subject and body become commas so free text cannot add fields and
            ' break the 24-field count on the next load.
            cCadena &= cAsunto.Text.Replace(";", ",") & ";"
            cCadena &= cContenido.Text.Replace(";", ",") & ";"
            cCadena &= Trim(IIf(ochZip.Checked, "1", "0")) & ";"
            cCadena &= Trim(IIf(oChZipBasesDeDatos.Checked, "1", "0")) & ";"
            cCadena &= cClaveZip.Text.Trim

            ' Encriptar la cadena
            cCadena = Encripta2(cCadena)

            ' The encrypted line replaces the whole file.
            Dim oFicheroGpCopia As IO.StreamWriter = File.CreateText(cRutaConfiguracion)
            oFicheroGpCopia.WriteLine(cCadena)
            ' Cerramos el fichero
            oFicheroGpCopia.Flush()
            oFicheroGpCopia.Close()
            ' Activamos de nuevo el estado inicial de los botones.
            Call ActivaEstadoInicialDeLosBotones()

            ' Las copias de seguridad arrancan si la configuracion no esta modificada.
            Try
                comprobarEstado(servicio, "START")
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error al iniciar el servicio")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' View mode: every editing group and Aceptar are locked, while Configurar and the on-demand
    ''' backup are available again.
    ''' </summary>
    Public Sub ActivaEstadoInicialDeLosBotones()
        oGbConfiguracion.Enabled = False
        oGbAcceso.Enabled = False
        oGbEmail.Enabled = False
        BtnAceptar.Enabled = False
        BtnConfigurar.Enabled = True
        BtnCrearCopia.Enabled = True
    End Sub
    ''' <summary>
    ''' Builds the companies field from the list. With oChtodas checked, it gives "TODAS-" plus
    ''' every known code; otherwise it gives the last two characters of each checked database name.
    ''' The trailing "-" is then removed, so checked GpBusiness01 and GpBusiness03 give "01-03".
    ''' When nothing is selected, the user is told and it falls back to TODAS.
    ''' </summary>
    Private Function DevuelveEmpresasMarcadas() As String
        Dim cEmpresasSeleccionadas As String = ""

        If oChtodas.Checked Then
            cEmpresasSeleccionadas = "TODAS-" & cTodasLasBases
        Else
            For Each nIndex As Integer In olBaseDatos.CheckedIndices
                cEmpresasSeleccionadas &= Microsoft.VisualBasic.Right(olBaseDatos.Items.Item(nIndex).ToString, 2) & "-"
            Next
        End If

        If cEmpresasSeleccionadas = "" Then
            MessageBox.Show("No ha seleccionado ninguna base de datos, " & vbCrLf & "por defecto se marcaran todas", "GpCopias", MessageBoxButtons.OK, MessageBoxIcon.Information)
            cEmpresasSeleccionadas = "TODAS-" & cTodasLasBases
            oChtodas.Checked = True
        End If

        ' Every branch leaves a trailing "-", so at least one character is always present to
        ' remove. For example, "TODAS-" with no known bases becomes "TODAS".
        cEmpresasSeleccionadas = Mid(cEmpresasSeleccionadas, 1, Len(cEmpresasSeleccionadas) - 1)

        Return cEmpresasSeleccionadas
    End Function


    ''' <summary>
    ''' Returns seven characters from Monday to Sunday, "S" for a selected day and "N" otherwise.
    ''' Monday and Friday alone give "SNNNSNN", and the all-days box gives "SSSSSSS".
    ''' </summary>
    Private Function DevuelveDiasMarcados() As String
        Dim cDiasDeLaSemana As String = ""

        If ochTodosLosDias.Checked Then
            cDiasDeLaSemana = "SSSSSSS"
        Else
            If oChLunes.Checked Then
                cDiasDeLaSemana &= "S"
            Else
                cDiasDeLaSemana &= "N"
            End If
            If oChMartes.Checked Then
                cDiasDeLaSemana &= "S"
            Else
                cDiasDeLaSemana &= "N"
            End If
            If oChMiercoles.Checked Then
                cDiasDeLaSemana &= "S"
            Else
                cDiasDeLaSemana &= "N"
            End If
            If oChJueves.Checked Then
                cDiasDeLaSemana &= "S"
            Else
                cDiasDeLaSemana &= "N"
            End If
            If oChViernes.Checked Then
                cDiasDeLaSemana &= "S"
            Else
                cDiasDeLaSemana &= "N"
            End If
            If oChSabado.Checked Then
                cDiasDeLaSemana &= "S"
            Else
                cDiasDeLaSemana &= "N"
            End If
            If oChDomingo.Checked Then
                cDiasDeLaSemana &= "S"
            Else
                cDiasDeLaSemana &= "N"
            End If
        End If

        Return cDiasDeLaSemana
    End Function


    ''' <summary>
    ''' Only enabled by DimeElNombreDelEstado while the service is starting or stopping, and
    ''' switched off again once it reports Running or Stopped.
    ''' </summary>
    Private Sub Temporizador_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Temporizador.Tick

        comprobarEstado(servicio, "CONSULTAR")

    End Sub

    Private Sub btnF2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnF2.Click
        oF2Carpeta.ShowDialog()
        If oF2Carpeta.SelectedPath.Trim <> "" Then
            cRutaCopia.Text = oF2Carpeta.SelectedPath.Trim
        End If

    End Sub


    ''' <summary>
    ''' Always restarts the service first. In edit mode, after confirmation, it reloads the saved
    ''' settings over any unsaved edits and returns to view mode; outside edit mode it closes the
    ''' form.
    ''' </summary>
    Private Sub BtnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancelar.Click
        iTemactual = cNomservicio
        servicio = iTemactual.Tag

        Try
            Call comprobarEstado(servicio, "START")
            If Not BtnConfigurar.Enabled Then
                If MessageBox.Show("¿Desea deshacer los cambios realizados?", MyBase.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    Call ActivaEstadoInicialDeLosBotones()
                    ' Llamamos al boton configurar para recuperar los datos almacenados en el fichero INI
                    Call LeerDatosConfiguracion()
                End If
            Else
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al iniciar el servicio")
        End Try

    End Sub

    ''' <summary>
    ''' Checking "all" unchecks every list item. The checked indices are copied to an array first
    ''' because unchecking changes the collection being looped over. Each uncheck fires
    ''' olBaseDatos_ItemCheck, which clears oChtodas, so it is checked again at the end.
    ''' </summary>
    Private Sub oChtodas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oChtodas.CheckedChanged
        Dim nIndex As Integer

        If oChtodas.Checked Then
            For Each nIndex In olBaseDatos.CheckedIndices.Cast(Of Integer)().ToArray()
                olBaseDatos.SetItemChecked(nIndex, False)
            Next
            oChtodas.Checked = True
        End If
    End Sub

    Private Sub olBaseDatos_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles olBaseDatos.ItemCheck
        ' A count is never below zero, so any item being checked or unchecked clears the "all"
        ' box.
        If olBaseDatos.CheckedItems.Count > -1 Then
            oChtodas.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Turns a ServiceControllerStatus name into the Spanish label and colours the status box
    ''' green, red or yellow. It switches Temporizador on only for the two pending states and off
    ''' for Running and Stopped, which drives the polling loop in Temporizador_Tick. Other states
    ''' give an empty text and leave the colour and Temporizador as they were.
    ''' </summary>
    Public Function DimeElNombreDelEstado(ByVal cEstado As String) As String
        Dim cEstadoNombre As String = ""

        ' Dime el nombre del Estado del servicio 

        If cEstado.ToUpper = "RUNNING" Then
            cEstadoNombre = "INICIADO"
            cEstServicio.BackColor = Color.FromArgb(152, 255, 84)
            Temporizador.Enabled = False
        ElseIf cEstado.ToUpper = "STOPPED" Then
            cEstadoNombre = "DETENIDO"
            cEstServicio.BackColor = Color.FromArgb(255, 115, 94)
            Temporizador.Enabled = False
        ElseIf cEstado.ToUpper = "STOPPENDING" Then
            cEstadoNombre = "DETENIENDO EL SERVICIO"
            cEstServicio.BackColor = Color.FromArgb(255, 224, 102)
            Temporizador.Enabled = True
        ElseIf cEstado.ToUpper = "STARTPENDING" Then
            cEstadoNombre = "INICIANDO EL SERVICIO"
            cEstServicio.BackColor = Color.FromArgb(255, 224, 102)
            Temporizador.Enabled = True
        End If

        Return cEstadoNombre
    End Function 'DimeElNombreDelEstado

    ''' <summary>
    ''' Runs a backup on demand into a CopiaRapida subfolder of the copy path. It backs up each
    ''' chosen database to a .bak file, optionally zips the .bak files, and optionally zips the data
    ''' folder. Each failure is logged to aviso.ini as it happens, and a summary record is written
    ''' at the end. The form is disabled for the whole run so settings cannot change midway.
    ''' </summary>
    Private Sub BtnCrearCopia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCrearCopia.Click
        Dim lErrorCopia As Boolean = False
        Dim lErrorZip As Boolean = False
        Dim cFicheroGenerado As String = ""
        Dim lZipExcedido As Boolean = False
        Dim cFicherosZip As String = ""
        ' The list is reset before parametrosGlobales.Recursive is called further down, and the
        ' data-zip loop then reads parametrosGlobales.aFicherosCopia.
        parametrosGlobales.aFicherosCopia = New ArrayList

        IniciaEspera("Realizando la copia SQL. Espere un momento")
        ' No permitimos realizar un cambio mientras se esta ejecutando. 
        Me.Enabled = False

        ' The stored companies text is only used to see whether "TODAS" is selected. The full
        ' database names are then taken from the list: every item for TODAS, otherwise the checked
        ' ones. For example, this gives "GpBusiness01-GpBusiness03".
        Dim aEmpresasSeleccionadas() As String = Split(DevuelveEmpresasMarcadas, "-", -1)
        Dim cListaBases As String = ""

        If aEmpresasSeleccionadas(0).Trim = "TODAS" Then
            For i As Integer = 0 To olBaseDatos.Items.Count - 1
                cListaBases &= olBaseDatos.Items(i) & "-"
            Next
        Else
            'si el usuario ha elegido backupear expresamente una base de datos, obtengo los datos de los items chequeados
            For Each nIndex As Integer In olBaseDatos.CheckedIndices
                cListaBases &= olBaseDatos.Items(nIndex) & "-"
            Next
        End If
        If cListaBases <> "" Then cListaBases = Mid(cListaBases, 1, cListaBases.Length - 1)
        aEmpresasSeleccionadas = Split(cListaBases, "-", -1)

        Dim cCadenaConexion As String = "Data Source=" & cServidor.Text.Trim & ";Initial Catalog=GpBusiness00;User ID=" & cUsuario.Text.Trim & ";Password=" & cClave.Text.Trim
        ' A trailing backslash is removed from the copy path so the "\CopiaRapida" joins below do
        ' not produce a double separator.
        If Mid(cRutaCopia.Text.Trim, Len(cRutaCopia.Text.Trim), 1) = "\" Then cRutaCopia.Text = Mid(cRutaCopia.Text, 1, Len(cRutaCopia.Text) - 1)
        If Dir(cRutaCopia.Text & "\CopiaRapida", vbDirectory) = "" Then
            Try
                MkDir(cRutaCopia.Text & "\CopiaRapida")

            Catch ex As Exception
                MessageBox.Show("NO SE HA PODIDO CREAR LA CARPETA PARA LAS COPIAS DE SEGURIDAD", MyBase.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                lErrorZip = True
                lErrorCopia = True
                FinEspera(False)
                ' If the folder cannot be created, both error flags are set and the backup and zip
                ' steps are skipped.
                Call AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, cFicheroGenerado, "ERROR", "99", ex.Message)
            End Try
        End If

        If lErrorCopia = False Then
            Dim cDia As String
            If oChPordia.Checked Then
                ' With one file per day, the short date with its slashes removed is added to every
                ' file name after a "-", so each day keeps its own files; otherwise each run
                ' overwrites the same names.
                cDia = "-" & Date.Now.ToShortDateString.Replace("/", "")
            Else
                cDia = ""
            End If
            cFicheroGenerado = cFicheroGenerado & cFicheroGenerado & "\Copia Rapida"

            Dim cMensajeCorrecto As String = "LA COPIA SE REALIZO CORRECTAMENTE. SE HAN COPIADO LAS BASES DE DATOS: "
            For i As Integer = 0 To aEmpresasSeleccionadas.Length - 1
                cFicheroGenerado = cRutaCopia.Text.Trim & "\CopiaRapida\" & aEmpresasSeleccionadas(i).Trim
                Dim cSql As String
                ' COPY_ONLY takes the backup without affecting the database's regular backup
                ' sequence, and INIT overwrites any backup set already in the target file. The
                ' database name and file path are passed as parameters.
                cSql = "BACKUP DATABASE @BaseDatos TO DISK = @Fichero WITH  COPY_ONLY, NOFORMAT, INIT,NAME = N'GESTIN00-Copia de seguridad',NOSKIP, NOREWIND, NOUNLOAD, STATS=10"

                Using conn As New SqlConnection(cCadenaConexion)
                    Try
                        conn.Open()
                        RefrescaEspera()
                        Dim comando As New SqlCommand(cSql, conn)
                        comando.Parameters.AddWithValue("@BaseDatos", aEmpresasSeleccionadas(i).Trim)
                        comando.Parameters.AddWithValue("@Fichero", cFicheroGenerado & cDia & ".bak")
                        ' The timeout box is in seconds. Val of an empty box is 0, which for
                        ' CommandTimeout means no limit.
                        comando.CommandTimeout = Val(nTiempoEspera.Text)
                        comando.ExecuteNonQuery()
                        conn.Close()

                    Catch ex As SqlException
                        Call AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, cFicheroGenerado, "ERROR", ex.Number, ex.Message)
                        lErrorCopia = True
                        cMensajeCorrecto = "LA COPIA NO SE REALIZO CORRECTAMENTE. NO SE HAN COPIADO LAS BASES DE DATOS "
                        ' The first failing database ends the loop, so later databases are not
                        ' backed up. Its failure message replaces the success text, and the
                        ' name-append below is skipped for it.
                        Exit For
                    End Try
                End Using
                cMensajeCorrecto &= aEmpresasSeleccionadas(i).Trim & ";"
            Next

            'COMPRIMO LAS BBDD SI ASI LO INDICA EL PARAMETRO OCHZIPBASESDEDATOS
            If (oChZipBasesDeDatos.Checked) And (lErrorCopia = False) Then
                IniciaEspera("Comprimiendo la bases de datos. Espere un momento ...")
                ' Zipping the .bak files only runs after every backup succeeded. The previous zip
                ' is kept as .zip.cop, replacing any older .cop, so it can be put back if this zip
                ' fails.
                If My.Computer.FileSystem.FileExists(cRutaCopia.Text.Trim & "\CopiaRapida\base_de_datos" & cDia & ".zip.cop") Then
                    My.Computer.FileSystem.DeleteFile(cRutaCopia.Text.Trim & "\CopiaRapida\base_de_datos" & cDia & ".zip.cop")
                End If
                If My.Computer.FileSystem.FileExists(cRutaCopia.Text.Trim & "\CopiaRapida\base_de_datos" & cDia & ".zip") Then
                    My.Computer.FileSystem.MoveFile(cRutaCopia.Text.Trim & "\CopiaRapida\base_de_datos" & cDia & ".zip", cRutaCopia.Text.Trim & "\CopiaRapida\base_de_datos" & cDia & ".zip.cop")
                End If
                Dim cTexto As String = ""
                Dim oZipBasesDeDatos As New ZipFile(cRutaCopia.Text.Trim & "\CopiaRapida\base_de_datos" & cDia & ".zip")
                Try
                    'SI EXISTE UNA CLAVE PARA LAS COPIAS EN ZIP, LO ESTABLEZCO AQUI
                    If cClaveZip.Text <> "" Then
                        ' The password is set before any file is added so that it applies to every
                        ' entry.
                        oZipBasesDeDatos.Password = cClaveZip.Text
                    End If
                    'recojo los ficheros y los añado al zip
                    For Each sFichero As String In My.Computer.FileSystem.GetFiles(cRutaCopia.Text & "\CopiaRapida\", FileIO.SearchOption.SearchTopLevelOnly, "*.bak")
                        ' Every .bak in the top level of CopiaRapida goes into a "Bases_de_datos"
                        ' folder inside the zip.
                        oZipBasesDeDatos.AddFile(sFichero, "Bases_de_datos")
                    Next

                    oZipBasesDeDatos.Save()

                    cMensajeCorrecto = cMensajeCorrecto & ". Se creo la copia de las bases datos en el fichero base_de_datos" & cDia & ".zip"
                    ' Only after a successful save are the old zip copy and the .bak files
                    ' deleted.
                    If My.Computer.FileSystem.FileExists(cRutaCopia.Text.Trim & "\CopiaRapida\base_de_datos" & cDia & ".zip.cop") Then
                        My.Computer.FileSystem.DeleteFile(cRutaCopia.Text.Trim & "\CopiaRapida\base_de_datos" & cDia & ".zip.cop")
                    End If
                    For Each sFichero As String In My.Computer.FileSystem.GetFiles(cRutaCopia.Text & "\CopiaRapida\", FileIO.SearchOption.SearchTopLevelOnly, "*.bak")
                        My.Computer.FileSystem.DeleteFile(sFichero)
                    Next
                Catch ex As Exception
                    ' Error al generar el zip.
                    If My.Computer.FileSystem.FileExists(cRutaCopia.Text.Trim & "\CopiaRapida\base_de_datos" & cDia & ".zip.cop") Then
                        ' On failure the previous zip is restored and the restore is noted in the
                        ' logged error text.
                        My.Computer.FileSystem.MoveFile(cRutaCopia.Text.Trim & "\CopiaRapida\base_de_datos" & cDia & ".zip.cop", cRutaCopia.Text.Trim & "\CopiaRapida\base_de_datos" & cDia & ".zip")
                        cTexto = ". Se restauro el ultimo fichero base_de_datos.zip correcto"
                    End If
                    Call AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, (cRutaCopia.Text.Trim & "\CopiaRapida"), "ERROR", "ZIP Base de datos", ex.Message & cTexto)
                    lErrorZip = True
                Finally
                    oZipBasesDeDatos.Dispose()
                End Try
            End If

            ' The data-folder zip runs whether or not the database backup failed. Like the
            ' database zip, it keeps the previous Datos.zip as .cop until the new archive is
            ' saved.
            If ochZip.Checked Then
                ' Realizamos la copia de la carpeta datos en ZIP
                IniciaEspera("Comprimiendo la carpeta datos. Espere un momento ...")
                If My.Computer.FileSystem.FileExists(cRutaCopia.Text.Trim & "\CopiaRapida\Datos.zip.cop") Then
                    My.Computer.FileSystem.DeleteFile(cRutaCopia.Text.Trim & "\CopiaRapida\Datos.zip.cop")
                End If

                If My.Computer.FileSystem.FileExists(cRutaCopia.Text.Trim & "\CopiaRapida\Datos.zip") Then
                    My.Computer.FileSystem.MoveFile(cRutaCopia.Text.Trim & "\CopiaRapida\Datos.zip", cRutaCopia.Text.Trim & "\CopiaRapida\Datos.zip.cop")
                End If

                Dim cTexto As String = ""                'comprimo
                Dim oZip As New ZipFile(cRutaCopia.Text.Trim & "\CopiaRapida\Datos.zip")
                ' Zip64 is always used, so archives beyond the classic zip size limits can be
                ' written.
                oZip.UseZip64WhenSaving = Zip64Option.Always
                Dim lBuscaArchivo As Boolean
                Dim cFicheroaEnviar As String
                Try
                    'SI EXISTE UNA CLAVE PARA LAS COPIAS EN ZIP, LO ESTABLEZCO AQUI
                    If cClaveZip.Text <> "" Then
                        oZip.Password = cClaveZip.Text
                    End If

                    'obtengo los ficheros a añadir al zip. recorro los directorios que hay dentro del principal y me quedo con todos los ficheros
                    'me recorro los directorios de manera recursiva 
                    Call parametrosGlobales.Recursive(cRutaCarpetaDatos.Text, True)
                    'recojo los ficheros y los añado al zip
                    If Not (parametrosGlobales.aFicherosCopia Is Nothing) Then
                        ' Paths of 250 characters or more are not zipped but collected for an
                        ' INCIDENCIA record. A path is added only if it does not appear again
                        ' later in the list, so a duplicated path is added once, at its last
                        ' occurrence. For example, with the list {A, B, A}, index 0 is skipped
                        ' because A reappears at index 2, B is added, and index 2 adds A.
                        lBuscaArchivo = False
                        For i As Integer = 0 To parametrosGlobales.aFicherosCopia.Count - 1
                            cFicheroaEnviar = parametrosGlobales.aFicherosCopia(i)    'obtengo el fichero
                            If (cFicheroaEnviar.Length < 250) Then
                                If (i < parametrosGlobales.aFicherosCopia.Count - 1) Then
                                    If (parametrosGlobales.aFicherosCopia.IndexOf(parametrosGlobales.aFicherosCopia.Item(i), i + 1) = -1) Then
                                        lBuscaArchivo = True
                                    Else
                                        lBuscaArchivo = False
                                    End If
                                Else
                                    lBuscaArchivo = True
                                End If

                                If (lBuscaArchivo = True) Then
                                    'Almaceno el log de la carpeta seleccionada para el zip
                                    parametrosGlobales.Almacenalog(cFicheroaEnviar, "FICHEROS.TXT")
                                    oZip.AddFile(cFicheroaEnviar)

                                End If
                            Else
                                lZipExcedido = True
                                ' "<b></b>" survives AlmacenaEvento's line-break removal and is
                                ' turned back into a line break when the record is shown in
                                ' lblDescripcion.
                                cFicherosZip &= cFicheroaEnviar & "<b></b>" & vbCrLf
                            End If
                        Next
                    End If

                    oZip.Save()
                    cMensajeCorrecto = cMensajeCorrecto & ". Se creo la copia de datos en el fichero Datos.zip"
                    If My.Computer.FileSystem.FileExists(cRutaCopia.Text.Trim & "\CopiaRapida\Datos.zip.cop") Then
                        My.Computer.FileSystem.DeleteFile(cRutaCopia.Text.Trim & "\CopiaRapida\Datos.zip.cop")
                    End If

                Catch ex As Exception
                    ' Error al generar el zip.
                    If My.Computer.FileSystem.FileExists(cRutaCopia.Text.Trim & "\CopiaRapida\Datos.zip.cop") Then
                        My.Computer.FileSystem.MoveFile(cRutaCopia.Text.Trim & "\CopiaRapida\Datos.zip.cop", cRutaCopia.Text.Trim & "\CopiaRapida\Datos.zip")
                        cTexto = ". Se restauro el ultimo fichero Datos.zip correcto"
                    End If
                    Call AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, (cRutaCopia.Text.Trim & "\CopiaRapida"), "ERROR", "ZIP", ex.Message & cTexto)
                    lErrorZip = True
                Finally
                    oZip.Dispose()
                End Try
                ' Skipped long paths count as a zip error even when the archive itself was saved.
                If lZipExcedido Then
                    Call AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, (cRutaCopia.Text.Trim & "\CopiaRapida"), "INCIDENCIA", "ZIP", "Los siguientes ficheros no se traspasaron a la copia por superar el tamaño maximo permitido por el sistema operativo:" & "<b></b>" & vbCrLf & cFicherosZip)
                    lErrorZip = True
                    lZipExcedido = False
                    cFicherosZip = ""

                End If
            End If

            ' Final summary. With no errors, a CORRECTO record is logged and the default success
            ' message is shown. When only one step failed, a CORRECTO record is still written with
            ' the current message text and the user sees an error. When both failed, only the
            ' error box appears, because each failure was already logged where it happened.
            If lErrorZip = False And lErrorCopia = False Then
                Call AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, (cRutaCopia.Text.Trim & "\CopiaRapida"), "CORRECTO", "0", cMensajeCorrecto)
                FinEspera(True)
            ElseIf lErrorZip = False Then
                Call AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, (cRutaCopia.Text.Trim & "\CopiaRapida"), "CORRECTO", "0", cMensajeCorrecto)
                FinEspera(True, "Ocurrio un error al realizar la copia", MessageBoxIcon.Error)
            ElseIf lErrorCopia = False Then
                Call AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, (cRutaCopia.Text.Trim & "\CopiaRapida"), "CORRECTO", "0", cMensajeCorrecto)
                FinEspera(True, "Ocurrio un error al realizar la copia", MessageBoxIcon.Error)
            Else
                FinEspera(True, "Ocurrio un error al realizar la copia", MessageBoxIcon.Error)
            End If
        End If

        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Only digits and control keys such as Backspace reach the day-of-month box.
    ''' </summary>
    Private Sub cDiaCopia_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cDiaCopia.KeyPress
        If (Char.IsDigit(e.KeyChar)) Then
            e.Handled = False
        ElseIf (Char.IsControl(e.KeyChar)) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub cDiaCopia_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cDiaCopia.LostFocus
        ' 0 and an empty box are accepted, since empty means "no fixed day". Values above 31 keep
        ' focus in the box.
        If (Val(cDiaCopia.Text) < 0 Or Val(cDiaCopia.Text) > 31) Then
            MessageBox.Show("El número de día no es correcto (1/31)", "GpCopia", MessageBoxButtons.OK, MessageBoxIcon.Error)
            cDiaCopia.Focus()
        End If
    End Sub


    Private Sub TabPrincipal_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabPrincipal.Selected
        ' Tab 2 reloads the event log whenever it is opened. Tab 1 enables the e-mail group only
        ' when sending is switched on and the form is in edit mode, which is when oGbAcceso is
        ' enabled.
        If e.TabPageIndex = 2 Then
            Call RecargarListEventos()
        ElseIf e.TabPageIndex = 1 Then
            If oChEmail.Checked And oGbAcceso.Enabled Then
                oGbEmail.Enabled = True
            Else
                oGbEmail.Enabled = False
            End If
        End If
    End Sub

    Private Sub olEventos_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles olEventos.ItemSelectionChanged
        ' The sixth column holds the event text. Its "<b></b>" markers become line breaks.
        lblDescripcion.Text = e.Item.SubItems(5).Text.Replace("<b></b>", vbCrLf)
    End Sub

    Private Sub BtnReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReload.Click
        Call RecargarListEventos()
        olEventos.Focus()
    End Sub

    ''' <summary>
    ''' Deleting aviso.ini clears the whole event history; AlmacenaEvento creates it again on the
    ''' next event.
    ''' </summary>
    Private Sub BtnEliminarHistorial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEliminarHistorial.Click
        olEventos.Focus()
        If MessageBox.Show("¿Esta seguro que desea eliminar el historial?", MyBase.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            If File.Exists(cRutaConfiguracionError) Then
                Try
                    File.Delete(cRutaConfiguracionError)
                    olEventos.Items.Clear()
                    lblDescripcion.Text = ""
                Catch ex As Exception
                    MessageBox.Show("No se ha podido eliminar el historial de eventos", MyBase.Text)
                End Try
            End If
        End If

    End Sub

    'FUNCION QUE RECARGARA TODAS LAS BASES DE DATOS
    Private Sub btnRefresBases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresBases.Click
        ' Unlike the startup load, this reload shows every connection error. It also selects
        ' "all", which unchecks each item.
        IniciaEspera("Conectando con el servidor. Espere un momento ...")
        Call RellenaBasedatos(False)
        oChtodas.Checked = True
        FinEspera(False)
    End Sub

    ''' <summary>
    ''' Reloads the database list only when the server name changed, ignoring case. cServidorActual
    ''' is updated before the reload so a failed connection is not retried on every later
    ''' validation.
    ''' </summary>
    Private Sub cServidor_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cServidor.Validated
        'PARA QUE NO SE REPITA LA RECARGA DE LAS BBDD SÓLO SI EL SERVIDOR ES DIFERENTE AL ACTUAL
        If (cServidor.Text.Trim.ToUpper <> Me.cServidorActual.ToUpper) Then
            IniciaEspera("Conectando con el servidor. Espere un momento ...")
            'REASIGNO EL SERVIDOR ACTUAL
            Me.cServidorActual = cServidor.Text.Trim
            Call RellenaBasedatos(False)
            FinEspera(False)
        End If
    End Sub

    ''' <summary>
    ''' Checking "all days" clears each single day. Each uncheck fires that day's handler, which
    ''' clears "all days", so it is set again at the end.
    ''' </summary>
    Private Sub ochTodosLosDias_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ochTodosLosDias.CheckedChanged
        If (ochTodosLosDias.Checked) Then
            oChLunes.Checked = False
            oChMartes.Checked = False
            oChMiercoles.Checked = False
            oChJueves.Checked = False
            oChViernes.Checked = False
            oChSabado.Checked = False
            oChViernes.Checked = False
            oChSabado.Checked = False
            oChDomingo.Checked = False
            ochTodosLosDias.Checked = True
        End If
    End Sub

    'EVENTOS PARA DESMARCAR LO DE TODOS LOS DIAS SI SE DESMARCA ALGUNO DE LOS DIAS DE LA SEMANA
    Private Sub oChLunes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oChLunes.CheckedChanged
        ' Any change to a single day, checked or unchecked, clears "all days". This is why
        ' ochTodosLosDias_CheckedChanged re-checks itself.
        ochTodosLosDias.Checked = False
    End Sub

    Private Sub oChMartes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oChMartes.CheckedChanged
        ochTodosLosDias.Checked = False
    End Sub

    Private Sub oChMiercoles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oChMiercoles.CheckedChanged
        ochTodosLosDias.Checked = False
    End Sub

    Private Sub oChJueves_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oChJueves.CheckedChanged
        ochTodosLosDias.Checked = False
    End Sub

    Private Sub oChViernes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oChViernes.CheckedChanged
        ochTodosLosDias.Checked = False
    End Sub

    Private Sub oChSabado_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oChSabado.CheckedChanged
        ochTodosLosDias.Checked = False
    End Sub

    Private Sub oChDomingo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oChDomingo.CheckedChanged
        ochTodosLosDias.Checked = False
    End Sub

    Private Sub BtnF1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnF1.Click
        Help.ShowHelp(BtnF1, Application.StartupPath.ToUpper.Trim & "\GpConfigurarcopias.chm")
    End Sub

    Private Sub BtnF1_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnF1.MouseHover
        ' The hover image is swapped back to the normal one by FrmConfigurar_MouseMove once the
        ' pointer moves over the form.
        Me.BtnF1.Image = Global.GpConfigurarCopias.My.Resources.Resources.F1over
    End Sub

    Private Sub FrmConfigurar_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Me.BtnF1.Image = Global.GpConfigurarCopias.My.Resources.Resources.f1
    End Sub

    ''' <summary>
    ''' Only warns when no database is checked in the list; it does not look at the "all" box.
    ''' </summary>
    Private Function ExistenBasesDeDatos() As Boolean
        Dim cEmpresasSeleccionadas As String = ""

        For Each nIndex As Integer In olBaseDatos.CheckedIndices
            cEmpresasSeleccionadas &= Microsoft.VisualBasic.Right(olBaseDatos.Items.Item(nIndex).ToString, 2) & "-"
        Next

        If cEmpresasSeleccionadas = "" Then
            MessageBox.Show("COMPRUEBE LOS DATOS DE CONFIGURACION" & _
                            "NO SE HAN PODIDO CARGAR LAS BASES DE DATOS")
        End If
    End Function

    'solo permito numeros en cTiempoespera.text
    Private Sub nTiempoEspera_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nTiempoEspera.KeyPress
        ' Only digits and control keys are accepted, so Val in BtnCrearCopia_Click reads a whole
        ' number of seconds.
        If (Char.IsDigit(e.KeyChar)) Then
            e.Handled = False
        ElseIf (Char.IsControl(e.KeyChar)) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub btnF2Datos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnF2Datos.Click
        oF2Carpeta.ShowDialog()
        If oF2Carpeta.SelectedPath.Trim <> "" Then
            cRutaCarpetaDatos.Text = oF2Carpeta.SelectedPath.Trim
        End If
    End Sub
    'AÑADIDO 110726
    Private Sub btnEnviar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnviar.Click
        ' Sends a test message using the values currently in the form, not the saved file.
        IniciaEspera("Enviado E-mail, Espere un momento ...")
        Call EnviaMailNuevo()
        FinEspera()
    End Sub

    'NUEVO ENVIO DE MAIL, PARA SER USADO POR GPCOPIAS SERVICE
    Public Function EnviaMailNuevo(Optional ByVal lSemuestraMsg As Boolean = True) As Boolean
        Dim Mensaje As MailMessage
        Dim EnviarMail As New SmtpClient

        Mensaje = New MailMessage
        Try
            With EnviarMail
                ' Val of an empty or non-numeric port is 0.
                .Port = Val(nPuerto.Text)
                .Host = cSmtp.Text
                'si requiere password
                .Credentials = New NetworkCredential(cUsuMail.Text, cClaMail.Text)
                .EnableSsl = False
            End With

            With Mensaje
                .From = New MailAddress(cRemitente.Text)
                ' The To collection accepts several comma-separated addresses, which is why
                ' cDestinatario_Validating turns ";" into ",".
                .To.Add(cDestinatario.Text)
                .Subject = cAsunto.Text
                .Body = cContenido.Text
                .IsBodyHtml = False 'pongo a true si el texto que contiene es html
                .Priority = MailPriority.Normal
            End With
            EnviarMail.Send(Mensaje)
            If (lSemuestraMsg = True) Then
                MessageBox.Show("Se envío el E-mail de forma correcta")
            End If
            Call AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, "SE ENVIO UN E-MAIL", "CORRECTO", "0", "SE HA REALIZADO UNA COMPROBACION DEL CORREO")
        Catch err As Exception
            If (lSemuestraMsg = True) Then
                MessageBox.Show("No se envío el E-mail, compruebe el registro de eventos")
            End If
            Call AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, "NO SE ENVIO EL E-MAIL", "ERROR", "0", err.Message)
        End Try
        Mensaje = Nothing

        Me.Temporizador.Enabled = True
        FrmEspera.Timer1.Enabled = True
    End Function

    'ACTUALIZO EL CORREO DESTINATARIO CON EL DE de origen
    Private Sub cRemitente_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cRemitente.LostFocus
        ' An empty recipient defaults to the sender's address.
        If (cDestinatario.Text.Trim() = "") Then
            cDestinatario.Text = cRemitente.Text
        End If
    End Sub

    ''FUNCIONES DE ENCRIPTACION
    Friend Function Encripta2(ByVal cCad As String) As String
        Dim sCadena As String = ""
        For i As Integer = 1 To (cCad.Trim.Length)
            sCadena &= Chr(Asc(Mid(cCad, i, 1)) + 5)
        Next
        Return sCadena

    End Function

    ''' <summary>
    ''' The loop length comes from the trimmed text. Decoding therefore stops before a trailing line
    ''' break left by WriteLine, as long as the line does not start with whitespace.
    ''' </summary>
    Friend Function DesEncripta2(ByVal cCad As String) As String
        Dim sCadena As String = ""
        For i As Integer = 1 To (cCad.Trim.Length)
            sCadena &= Chr(Asc(Mid(cCad, i, 1)) - 5)
        Next
        Return sCadena

    End Function

    'SUSTITUYO EL PUNTO Y COMA POR COMA
    Private Sub cDestinatario_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cDestinatario.Validating
        ' Commas keep the recipient list valid for MailMessage.To and keep ";" out of the settings
        ' line, where it would add a field.
        cDestinatario.Text = cDestinatario.Text.Replace(";", ",")

    End Sub

End Class
