Imports System.Data.SqlClient
Imports System.Net.Mail
Imports Ionic.Zip

''' <summary>
''' Windows service that, once a day at a configured time, backs up the SQL Server databases named
''' GpBusiness plus a company suffix to .bak files and can pack them, and a data folder, into zip
''' archives. OnStart reads the config path and the event log path from the registry, decodes the
''' config file into fields, and starts a short timer. Each tick compares the clock with the start
''' time and, on the first match of a day, rereads the config and runs CreaCopiaBasededatos. That
''' method picks a weekday or month subfolder, runs the backups, zips, and reports outcomes through
''' AlmacenaEvento, which may send mail and appends one line per event.
''' </summary>
Public Class GpCopiasSvc

    Private WithEvents temporizador As System.Timers.Timer

    ''' <summary>
    ''' Timer period in milliseconds, used when the timer is created and re-applied on each tick if
    ''' the interval differs, so the clock is polled about ten times a second.
    ''' </summary>
    Private intervalo As Integer = 100
    ' Indica que estamos comprobando los archivos. 
    Private comprobar As Boolean
    Private EsLaprimeraVezQueEntra As Boolean = True

    Private cRutaConfiguracion As String = ""
    ''' <summary>
    ''' Raw config fields after decoding and splitting on ";", read by position in
    ''' LeerDatosConfiguracion.
    ''' </summary>
    Private aDatosConfiguracion As Array
    Private cRutaConfiguracionError As String = ""
    ''' <summary>
    ''' Gate that lets only one copy start while the clock stays inside the matching minute; it is
    ''' set back to True only outside that minute on a date other than the last successful copy.
    ''' </summary>
    Private lEsLaPrimeraVez As Boolean = True
    ''' <summary>
    ''' Short date string of the last copy that returned True; it stays unchanged after a failed
    ''' copy.
    ''' </summary>
    Private dFechaUltimaCopia As String = ""

    Private cTipoServidor As String = "0"
    Private cServidor As String = ".\GpBusiness"
    Private cUsuario As String = "sa"
    Private cClave As String = "<clave_sql>"
    ''' <summary>
    ''' Either the single marker "TODAS" (back up every GpBusiness database) or the company suffixes
    ''' appended to "GpBusiness" to form database names.
    ''' </summary>
    Private aEmpresas() As String = {"TODAS"}
    Private lTodasLasEmpresas As Boolean = True

    ''' <summary>
    ''' Default backup root under the process's current directory; CreaCopiaBasededatos temporarily
    ''' appends a weekday or month folder to it and restores it on exit.
    ''' </summary>
    Private cRutaCopiaSeguridad As String = CurDir() & "\gpcopia"
    Private choraInicio As String = "23:59"
    ''' <summary>
    ''' Day of the month for the monthly copy; "0" turns the monthly schedule off.
    ''' </summary>
    Private cDiaDecopia As String = "0"
    Private cLunes As String = "N"
    Private cMartes As String = "N"
    Private cMiercoles As String = "N"
    Private cJueves As String = "N"
    Private cViernes As String = "N"
    Private cSabado As String = "N"
    Private cDomingo As String = "N"
    Private lAlmacenaPorDias As Boolean = False
    ''' <summary>
    ''' Seconds given to SqlCommand.CommandTimeout for each BACKUP statement.
    ''' </summary>
    Private nTiempoDeEspera As String = "60"
    Private cRutaCarpetaDatos As String = "C:\GPBUSINESS\DATOS"

    Private lEnviaMail As Boolean = False
    Private cSmtp As String = ""
    Private npuerto As Integer = 25
    Private cUsuMail As String = ""
    Private cClaMail As String = ""
    Private cDestinatario As String = ""
    Private cRemitente As String = ""
    Private cAsunto As String = "GpCopias"
    Private cContenido As String = ""

    Private lSeCopiaEnZip As Boolean = False
    Private lSeCopiaBdEnZip As Boolean = False
    Private cClaveZip As String = ""

    ''' <summary>
    ''' Splits a dash-separated list of company suffixes such as "01-02" into aEmpresas.
    ''' </summary>
    Private Function DevuelveEmpresasMarcadas(ByVal cEmpresas As String) As Boolean

        aEmpresas = Split(cEmpresas, "-")


    End Function
    ''' <summary>
    ''' Optionally mails the event, then appends it to the event log as one line of six fields
    ''' joined by "■": date, time, file or path, type, error id and text. Mail success or failure is
    ''' appended to the text, so the log records whether the notice went out. Example record:
    ''' date■time■C:\copia\LUNES■ERROR■99■message.
    ''' </summary>
    Private Function AlmacenaEvento(ByVal cFechaCopia As String, ByVal cHoraCopia As String, ByVal cFicheroGenerado As String, Optional ByVal cTipo As String = "CORRECTO", Optional ByVal cIdError As String = "0", Optional ByVal cTextoAviso As String = "Copia finalizada correctamente") As Boolean

        Dim cRegistro = ""

        ' A mail failure is caught and only noted in the text, so the log line is still written.
        If lEnviaMail Then

            Dim mCliente As SmtpClient = New SmtpClient()
            Dim mMensaje As MailMessage = New MailMessage()

            Try
                With mCliente
                    .Port = npuerto
                    .Host = cSmtp
                    .Credentials = New System.Net.NetworkCredential(cUsuMail, cClaMail)
                    .EnableSsl = False
                End With

                With mMensaje
                    .From = New MailAddress(cRemitente)
                    .To.Add(cDestinatario)
                    .Subject = "Aviso de GpCopias -" & cAsunto
                    .Body = cContenido & vbCrLf & cTipo & vbCrLf & cTextoAviso
                    .IsBodyHtml = False
                    .Priority = System.Net.Mail.MailPriority.Normal
                End With

                mCliente.Send(mMensaje)
                cTextoAviso = cTextoAviso & ". Se envío un e-mail a: " & cDestinatario
            Catch ex As Exception
                cTextoAviso = cTextoAviso & ". No se envío el E-mail ocurrio el siguiente el error: " & ex.Message & " intentado enviar el e-mail al correo: " & cDestinatario & ""
            End Try
            mMensaje = Nothing

        End If


        cRegistro = cRegistro + cFechaCopia + "■"
        cRegistro = cRegistro + cHoraCopia + "■"
        cRegistro = cRegistro + cFicheroGenerado + "■"
        cRegistro = cRegistro + cTipo + "■"
        cRegistro = cRegistro + cIdError + "■"
        ' Line breaks are removed from the text so that each event stays on one log line; the
        ' line-break separators inserted by the zip incidence list are removed here too.
        cRegistro = cRegistro + cTextoAviso.Replace(vbCrLf, "").Replace(vbLf, "")

        ' AppendText creates the log file if it does not exist; an empty or invalid
        ' cRutaConfiguracionError makes this throw to the caller.
        Dim file As System.IO.StreamWriter = System.IO.File.AppendText(cRutaConfiguracionError)
        file.WriteLine(cRegistro)

        file.Flush()

        file.Close()

    End Function
    ''' <summary>
    ''' Reads the config file path and the event log path from the service's key under HKLM, opened
    ''' with write access. OpenSubKey returns Nothing when the key is absent, so GetValue then
    ''' throws; OnStart catches that and the service keeps its field defaults.
    ''' </summary>
    Private Function LeeRutaDelRegistro() As Boolean
        Dim regKey As Microsoft.Win32.RegistryKey
        regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("system\CurrentControlSet\Services\gpcopiasSvc", True)
        cRutaConfiguracion = regKey.GetValue("RutaConfiguracion", "").ToString()
        cRutaConfiguracionError = regKey.GetValue("RutaConfiguracionError", "").ToString()
    End Function
    ''' <summary>
    ''' Runs one backup cycle and returns True when the folder could be created and every database
    ''' backup and the database zip succeeded. A copy runs only if today is a ticked weekday or the
    ''' configured day of the month; the month folder wins when both apply. The field
    ''' cRutaCopiaSeguridad is extended with the chosen subfolder for the run and restored at the
    ''' end, so zipping and logging all use that subfolder.
    ''' </summary>
    Public Function CreaCopiaBasededatos() As Boolean
        Dim lSeGenerolaCopia As Boolean = True
        Dim cDia As String = ""
        Dim cMes As String = ""
        Dim cRutaOriginal As String = cRutaCopiaSeguridad
        Dim lSeContinua As Boolean = False

        ' Connects to the GpBusiness00 catalog; the target database of each BACKUP is set by
        ' parameter, so one connection string serves every company.
        Dim cCadenaConexion As String = "Data Source=" & cServidor & ";Initial Catalog=GpBusiness00;User ID=" & cUsuario & ";Password=" & cClave

        parametrosGlobales.Almacenalog("Comienzo de la copia ", "log.txt")

        Dim cTextoAviso As String = "LA COPIA SE REALIZO CORRECTAMENTE. SE HAN COPIADO LAS BASES DE DATOS: "
        ' Only one branch can match because today has a single DayOfWeek; the flag character must
        ' be exactly "S" for that day to count.
        If cLunes = "S" And Date.Now.DayOfWeek = DayOfWeek.Monday Then
            cRutaCopiaSeguridad = cRutaCopiaSeguridad & "\LUNES"
            lSeContinua = True
        Else
            If cMartes = "S" And Date.Now.DayOfWeek = DayOfWeek.Tuesday Then
                cRutaCopiaSeguridad = cRutaCopiaSeguridad & "\MARTES"
                lSeContinua = True
            Else
                If cMiercoles = "S" And Date.Now.DayOfWeek = DayOfWeek.Wednesday Then
                    cRutaCopiaSeguridad = cRutaCopiaSeguridad & "\MIERCOLES"
                    lSeContinua = True
                Else
                    If cJueves = "S" And Date.Now.DayOfWeek = DayOfWeek.Thursday Then
                        cRutaCopiaSeguridad = cRutaCopiaSeguridad & "\JUEVES"
                        lSeContinua = True
                    Else
                        If cViernes = "S" And Date.Now.DayOfWeek = DayOfWeek.Friday Then
                            cRutaCopiaSeguridad = cRutaCopiaSeguridad & "\VIERNES"
                            lSeContinua = True
                        Else
                            If cSabado = "S" And Date.Now.DayOfWeek = DayOfWeek.Saturday Then
                                cRutaCopiaSeguridad = cRutaCopiaSeguridad & "\SABADO"
                                lSeContinua = True
                            Else
                                If cDomingo = "S" And Date.Now.DayOfWeek = DayOfWeek.Sunday Then
                                    cRutaCopiaSeguridad = cRutaCopiaSeguridad & "\DOMINGO"
                                    lSeContinua = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Example: cDiaDecopia "31" in a 30-day month gives DaysInMonth 30; "30" sorts below "31",
        ' so the day becomes "30" and the copy runs on the last day. Only "30" and "31" are
        ' clamped. The changed value lasts until LeerDatosConfiguracion reloads it before the next
        ' copy.
        If cDiaDecopia <> "0" Then
            If cDiaDecopia = "30" Then
                Dim cDiasDelMes As String = DateTime.DaysInMonth(DateTime.Now.Year, DateTime.Now.Month)
                If cDiasDelMes < cDiaDecopia Then
                    cDiaDecopia = cDiasDelMes
                End If
            ElseIf cDiaDecopia = "31" Then
                Dim cDiasDelMes As String = DateTime.DaysInMonth(DateTime.Now.Year, DateTime.Now.Month)
                If cDiasDelMes < cDiaDecopia Then
                    cDiaDecopia = cDiasDelMes
                End If
            End If

            ' Comparing with Day.ToString works because the config holds the day without a leading
            ' zero, such as "5".
            If (Date.Now.Day.ToString = cDiaDecopia) Then
                lSeContinua = True
                Select Case DateAndTime.Now.Month
                    Case 1
                        cMes = "ENERO"
                    Case 2
                        cMes = "FEBRERO"
                    Case 3
                        cMes = "MARZO"
                    Case 4
                        cMes = "ABRIL"
                    Case 5
                        cMes = "MAYO"
                    Case 6
                        cMes = "JUNIO"
                    Case 7
                        cMes = "JULIO"
                    Case 8
                        cMes = "AGOSTO"
                    Case 9
                        cMes = "SEPTIEMBRE"
                    Case 10
                        cMes = "OCTUBRE"
                    Case 11
                        cMes = "NOVIEMBRE"
                    Case 12
                        cMes = "DICIEMBRE"

                End Select
                ' The month folder is built from cRutaOriginal, not from the current path, so it
                ' replaces any weekday folder chosen above instead of nesting under it.
                cRutaCopiaSeguridad = cRutaOriginal & "\" & cMes
            End If
        End If

        parametrosGlobales.Almacenalog("Ruta de la copia actualizada según los parametros: " & cRutaCopiaSeguridad, "log.txt")

        ' With neither schedule matching, nothing is done and the method returns True.
        If lSeContinua Then
            Try
                ' Dir returns an empty string when the folder does not exist; MkDir creates only
                ' the last level, so a missing parent makes it throw and the run stops with error
                ' id "99".
                If Dir(cRutaCopiaSeguridad, FileAttribute.Directory) = "" Then
                    MkDir(cRutaCopiaSeguridad)
                End If
            Catch ex As Exception
                AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, cRutaCopiaSeguridad, "ERROR", "99", ex.Message)
                lSeGenerolaCopia = False
            End Try
            If lSeGenerolaCopia Then

                If lAlmacenaPorDias Then
                    ' With per-day storage each file name gets the short date with slashes
                    ' removed, e.g. dd/mm/yyyy becomes ddmmyyyy, so earlier copies are kept;
                    ' otherwise the same names are overwritten each time.
                    cDia = "-" & Date.Now.ToShortDateString.Replace("/", "")
                Else
                    cDia = ""
                End If


                ' Example: the server lists GpBusiness00 and GpBusiness01, so DevuelveBasedatos
                ' returns "00-01" and aEmpresas becomes {"TODAS","00","01"}; the loop then starts
                ' at index 1 to skip the marker.
                If aEmpresas(0).ToUpper().Trim() = "TODAS" Then
                    Dim cEmpresasMarcadas = "TODAS-" & DevuelveBasedatos()
                    aEmpresas = cEmpresasMarcadas.Trim().Split("-")
                End If

                parametrosGlobales.Almacenalog("Comienza la copia de la base de datos", "log.txt")

                For Pasada As Integer = IIf(aEmpresas(0).ToUpper().Trim() = "TODAS", 1, 0) To aEmpresas.Length - 1
                    ' COPY_ONLY keeps these backups out of SQL Server's regular backup sequence,
                    ' and INIT overwrites any backup set already in the target file.
                    Dim cConsulta = "BACKUP DATABASE @cBaseDatos TO DISK = @cFicheroCopia WITH  COPY_ONLY, NOFORMAT, INIT,NAME = N'-Copia de seguridad-',NOSKIP, NOREWIND, NOUNLOAD, STATS=10"

                    ' Each database gets its own connection, so a SqlException on one company is
                    ' logged and the loop continues with the next.
                    Using connection As New SqlConnection(cCadenaConexion)
                        Try
                            connection.Open()

                            Dim comando As New SqlCommand(cConsulta, connection)
                            comando.Parameters.AddWithValue("@cBaseDatos", "GpBusiness" & aEmpresas(Pasada).Trim)
                            comando.Parameters.AddWithValue("@cFicheroCopia", cRutaCopiaSeguridad & "\GpBusiness" & aEmpresas(Pasada).Trim & cDia & ".bak")
                            comando.CommandTimeout = nTiempoDeEspera
                            comando.ExecuteNonQuery()
                            connection.Close()
                            cTextoAviso = cTextoAviso & "GpBusiness" & aEmpresas(Pasada).Trim & ";"
                        Catch ex As SqlException
                            AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, cRutaCopiaSeguridad, "ERROR", ex.Number, ex.Message)
                            lSeGenerolaCopia = False
                        End Try
                    End Using
                Next


                '*************************************************************************************************************************************
                ' Si se quiere almacenar las bases de datos en disco y comprimidas en zip
                '*************************************************************************************************************************************
                If lSeCopiaBdEnZip And lSeGenerolaCopia Then
                    Dim cMsgZip = ""
                    parametrosGlobales.Almacenalog("Comienza la copia en zip de la base de datos", "log.txt")
                    If My.Computer.FileSystem.FileExists(cRutaCopiaSeguridad & "\base_de_datos" & cDia & ".zip.cop") Then
                        My.Computer.FileSystem.DeleteFile(cRutaCopiaSeguridad & "\base_de_datos" & cDia & ".zip.cop")
                    End If
                    If My.Computer.FileSystem.FileExists(cRutaCopiaSeguridad & "\base_de_datos" & cDia & ".zip") Then
                        My.Computer.FileSystem.MoveFile(cRutaCopiaSeguridad & "\base_de_datos" & cDia & ".zip", cRutaCopiaSeguridad & "\base_de_datos" & cDia & ".zip.cop")
                    End If
                    Dim oZipBasesDeDatos As New ZipFile(cRutaCopiaSeguridad & "\base_de_datos" & cDia & ".zip")
                    Try
                        If cClaveZip <> "" Then
                            oZipBasesDeDatos.Password = cClaveZip
                        End If

                        ' Every .bak in the folder is included, not only those written in this
                        ' run, and each goes under the Bases_de_datos folder inside the archive.
                        For Each sFichero In My.Computer.FileSystem.GetFiles(cRutaCopiaSeguridad, FileIO.SearchOption.SearchTopLevelOnly, "*.bak")
                            oZipBasesDeDatos.AddFile(sFichero, "Bases_de_datos")
                        Next
                        oZipBasesDeDatos.Save()
                        cTextoAviso = cTextoAviso & ". Se creo la copia de las bases datos en el fichero base_de_datos" & cDia & ".zip"
                        If My.Computer.FileSystem.FileExists(cRutaCopiaSeguridad & "\base_de_datos" & cDia & ".zip.cop") Then
                            My.Computer.FileSystem.DeleteFile(cRutaCopiaSeguridad & "\base_de_datos" & cDia & ".zip.cop")
                        End If
                        For Each sFichero In My.Computer.FileSystem.GetFiles(cRutaCopiaSeguridad, FileIO.SearchOption.SearchTopLevelOnly, "*.bak")
                            My.Computer.FileSystem.DeleteFile(sFichero)
                        Next
                    Catch ex As Exception
                        ' A failure here leaves lSeGenerolaCopia unchanged; the previous archive
                        ' is put back and an ERROR event is written.
                        If My.Computer.FileSystem.FileExists(cRutaCopiaSeguridad & "\base_de_datos" & cDia & ".zip.cop") Then
                            My.Computer.FileSystem.MoveFile(cRutaCopiaSeguridad & "\base_de_datos" & cDia & ".zip.cop", cRutaCopiaSeguridad & "\base_de_datos" & cDia & ".zip")
                            cMsgZip = ". Se restauro el ultimo fichero base_de_datos" & cDia & ".zip correcto"
                        End If
                        AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, cRutaCopiaSeguridad, "ERROR", "ZIP Base de datos", ex.Message & cMsgZip)
                    Finally
                        oZipBasesDeDatos.Dispose()
                    End Try
                End If


                '*************************************************************************************************************************************
                ' Si se quiere guardar la copia en formato zip.
                '*************************************************************************************************************************************
                If lSeCopiaEnZip Then
                    Dim lIncidencia As Boolean = False
                    Dim cIncidencia = ""
                    Dim cMsgZip = ""
                    parametrosGlobales.Almacenalog("Comienza la copia de la carpeta datos", "log.txt")
                    If My.Computer.FileSystem.FileExists(cRutaCopiaSeguridad & "\Datos" & cDia & ".zip.cop") Then
                        My.Computer.FileSystem.DeleteFile(cRutaCopiaSeguridad & "\Datos" & cDia & ".zip.cop")
                    End If
                    If My.Computer.FileSystem.FileExists(cRutaCopiaSeguridad & "\Datos" & cDia & ".zip") Then
                        My.Computer.FileSystem.MoveFile(cRutaCopiaSeguridad & "\Datos" & cDia & ".zip", cRutaCopiaSeguridad & "\Datos" & cDia & ".zip.cop")
                    End If
                    Dim oZip As New ZipFile(cRutaCopiaSeguridad & "\Datos" & cDia & ".zip")
                    Try
                        If cClaveZip <> "" Then
                            oZip.Password = cClaveZip
                        End If
                        ' Zip64 is forced so that archives or entries above the classic zip size
                        ' limits can be saved.
                        oZip.UseZip64WhenSaving = Zip64Option.Always
                        parametrosGlobales.aFicherosCopia = New ArrayList
                        parametrosGlobales.aFicherosCopia.Clear()
                        ' aFicherosCopia is recreated and then filled by
                        ' parametrosGlobales.Recursive from the data folder; the loop below reads
                        ' whatever that call left in the list.
                        parametrosGlobales.Recursive(cRutaCarpetaDatos, True)
                        If Not parametrosGlobales.aFicherosCopia Is Nothing Then
                            Dim cargar As Boolean = False
                            Dim cFicheroaEnviar As String
                            Dim i As Integer
                            For i = 0 To (parametrosGlobales.aFicherosCopia.Count - 1)
                                cFicheroaEnviar = parametrosGlobales.aFicherosCopia(i)

                                ' Paths of 250 characters or more are not added; they are gathered
                                ' into cIncidencia and reported after the zip is saved.
                                If cFicheroaEnviar.Length < 250 Then

                                    If i < parametrosGlobales.aFicherosCopia.Count - 1 Then

                                        ' A path is skipped when the same path appears later in
                                        ' the list, so only its last occurrence is zipped.
                                        ' Example: [a, b, a] skips a at index 0 and adds b and the
                                        ' final a.
                                        If (parametrosGlobales.aFicherosCopia.IndexOf(parametrosGlobales.aFicherosCopia(i), (i + 1)) = -1) Then 'Devolvera -1 si no encuentra nada
                                            cargar = True
                                        Else
                                            parametrosGlobales.Almacenalog(cFicheroaEnviar, "DUPLICADOS.TXT")
                                            cargar = False

                                        End If
                                    Else
                                        cargar = True
                                    End If
                                    If cargar Then
                                        parametrosGlobales.Almacenalog(cFicheroaEnviar, "FICHEROS-servicio.TXT")
                                        oZip.AddFile(cFicheroaEnviar)
                                    End If
                                Else
                                    lIncidencia = True
                                    cIncidencia = cIncidencia & cFicheroaEnviar & "<b></b>" & vbCrLf
                                End If
                            Next
                        End If
                        parametrosGlobales.Almacenalog("Comienza la grabacion del Zip", "log.txt")
                        oZip.Save()
                        parametrosGlobales.Almacenalog("Finaliza la grabacion del zip", "log.txt")
                        cTextoAviso = cTextoAviso & ". Se creo la copia de datos en el fichero Datos" & cDia & ".zip"

                        If My.Computer.FileSystem.FileExists(cRutaCopiaSeguridad & "\Datos" & cDia & ".zip.cop") Then
                            My.Computer.FileSystem.DeleteFile(cRutaCopiaSeguridad & "\Datos" & cDia & ".zip.cop")
                        End If

                    Catch ex As Exception
                        If My.Computer.FileSystem.FileExists(cRutaCopiaSeguridad & "\Datos" & cDia & ".zip.cop") Then
                            My.Computer.FileSystem.MoveFile(cRutaCopiaSeguridad & "\Datos" & cDia & ".zip.cop", cRutaCopiaSeguridad & "\Datos" & cDia & ".zip")
                            cMsgZip = ". Se restauro el último fichero Datos.zip, no se ha podido realizar la copia de la carpeta datos "
                        End If
                        AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, cRutaCopiaSeguridad, "ERROR", "ZIP", ex.Message & cMsgZip)
                        parametrosGlobales.Almacenalog("Error en la grabacion del zip: " & ex.Message, "log.txt")
                    Finally
                        oZip.Dispose()
                    End Try

                    ' Reported as a separate INCIDENCIA event, even when the zip itself was saved.
                    If lIncidencia Then
                        parametrosGlobales.Almacenalog("Incidencia en directorios: " & cIncidencia, "log.txt")
                        AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, cRutaCopiaSeguridad, "INCIDENCIA", "ZIP", "Los siguientes ficheros no se traspasaron a la copia por superar el tamaño maximo permitido por el sistema operativo:<b></b>" & vbCrLf & cIncidencia)
                        lIncidencia = False
                        cIncidencia = ""
                    End If


                End If

                ' A single CORRECTO event lists every database backed up and every archive
                ' created.
                If lSeGenerolaCopia Then
                    AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, cRutaCopiaSeguridad, "CORRECTO", "0", cTextoAviso)
                End If
            End If
        End If
        ' Restores the root path so that the next run does not nest a new weekday or month folder
        ' inside this one.
        cRutaCopiaSeguridad = cRutaOriginal
        Return lSeGenerolaCopia
    End Function
    'Devuelve las empresas almacenadas en el servidor
    Private Function DevuelveBasedatos() As String
        Dim cBases As String = ""
        Dim cCadenaConexion As String = "Data Source=" & cServidor & ";Initial Catalog=GpBusiness00;User ID=" & cUsuario & ";Password=" & cClave


        Dim connection As New SqlConnection(cCadenaConexion)
        Try

            connection.Open()
            Dim ds As New DataSet
            Dim adaptador As New SqlDataAdapter("select * from master.dbo.sysdatabases order by name", _
                                connection)

            adaptador.Fill(ds, "TablaMaster")
            For bucle = 0 To ds.Tables("TablaMaster").Rows.Count - 1
                If ds.Tables("Tablamaster").Rows(bucle).Item("name").ToString.ToUpper.IndexOf("GPBUSINESS") > -1 Then

                    cBases = cBases & _
                                Right(ds.Tables("tablamaster").Rows(bucle).Item("name").ToString, 2) & _
                                "-"
                End If
            Next
            connection.Close()
        Catch ex As SqlException
            AlmacenaEvento(Date.Now.ToShortDateString, Date.Now.ToShortTimeString, "", "ERROR", ex.Number, ex.Message)
        Finally
            connection.Dispose()
        End Try
        If cBases <> "" Then
            ' Drops the trailing "-" left by the loop.
            cBases = Mid(cBases, 1, Len(cBases) - 1)
        End If
        DevuelveBasedatos = cBases
    End Function
    Protected Overrides Sub OnStart(ByVal args() As String)
        ' Añada código aquí para iniciar su servicio. Se debe poner aquí lo que 
        ' sea necesario para que el servicio funcione correctamente.
        Try
            ' Errors while reading the registry or config are swallowed so the service still
            ' starts, using the field defaults.
            LeeRutaDelRegistro()
            LeerDatosConfiguracion()
        Catch ex As Exception

        End Try
        comprobar = True
        temporizador = New System.Timers.Timer(intervalo)
        temporizador.Start()

    End Sub
    ''' <summary>
    ''' Stopping the timer ends polling; comprobar also makes any tick already queued do nothing.
    ''' </summary>
    Protected Overrides Sub OnStop()
        ' Añada código aquí para ejecutar el cierre y la limpieza del servicio
        comprobar = False
        temporizador.Stop()
    End Sub

    Protected Overrides Sub OnContinue()
        comprobar = True
        temporizador.Start()
    End Sub
    Protected Overrides Sub OnPause()
        ' Aquí también necesitamos control del ciclo del temporizador.
        comprobar = False
        temporizador.Stop()
    End Sub
    ''' <summary>
    ''' Each tick first disables the timer so that ticks cannot overlap while a long copy runs, and
    ''' re-enables it at the end. Example: start time "8:30" is padded to "08:30" and matches when
    ''' the clock reads 08:30. The first match runs the copy; later ticks in that minute find
    ''' lEsLaPrimeraVez False and do nothing.
    ''' </summary>
    Private Sub temporizador_elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles temporizador.Elapsed
        temporizador.Enabled = False

        If intervalo <> temporizador.Interval Then
            temporizador.Interval = intervalo
        End If

        If comprobar Then
            Try
                parametrosGlobales.Almacenalog("Control Comprobar: Hora del Sistema: " & DateAndTime.Now.Hour.ToString.PadLeft(2, "0") & ":" & DateAndTime.Now.Minute.ToString.PadLeft(2, "0") & " Hora inicio: " & choraInicio.Trim.PadLeft(5, "0") & " Fecha Ultima Copia: " & dFechaUltimaCopia, "log.txt")
                ' leemos la configuracion cada vez que pasa por la hora
                If ((DateAndTime.Now.Hour.ToString.PadLeft(2, "0") & ":" & DateAndTime.Now.Minute.ToString.PadLeft(2, "0") = choraInicio.Trim.PadLeft(5, "0"))) Then
                    parametrosGlobales.Almacenalog("Control Comprobar: Hora encontrada ", "log.txt")
                    If lEsLaPrimeraVez Then
                        parametrosGlobales.Almacenalog("Se recuperan los datos de configuracion:", "log.txt")
                        ' The config is reread before every copy, so file changes take effect
                        ' without restarting the service and any day-of-month clamping is undone.
                        LeerDatosConfiguracion()
                        lEsLaPrimeraVez = False
                        parametrosGlobales.Almacenalog("Se inicia la copia: " & Date.Now.ToShortDateString, "log.txt")
                        parametrosGlobales.Almacenalog("Ruta de la copia antes del proceso: " & cRutaCopiaSeguridad, "log.txt")
                        If CreaCopiaBasededatos() Then
                            dFechaUltimaCopia = Date.Now.ToShortDateString
                            parametrosGlobales.Almacenalog("Copia realizada correctamente", "log.txt")
                        Else
                            parametrosGlobales.Almacenalog("Error en la copia", "log.txt")
                        End If
                        parametrosGlobales.Almacenalog("Ruta de la copia despues del proceso: " & cRutaCopiaSeguridad, "log.txt")
                    End If
                Else
                    ' After a successful copy the gate reopens only when the date changes; after a
                    ' failure, dFechaUltimaCopia is not today, so it reopens as soon as the minute
                    ' has passed.
                    If Date.Now.ToShortDateString <> dFechaUltimaCopia Then
                        lEsLaPrimeraVez = True
                    End If

                End If

            Catch ex As Exception
                parametrosGlobales.Almacenalog("Error en el temporizador: " & ex.Message, "log.txt")
            End Try
        End If
        temporizador.Enabled = True
    End Sub
    ''' <summary>
    ''' Reads the whole config file, shifts every character back with DesEncripta2, and splits it on
    ''' ";" into fields read by position, 0 to 23. A file with fewer fields throws
    ''' IndexOutOfRangeException, and fields read before the throw keep their new values.
    ''' </summary>
    Private Sub LeerDatosConfiguracion()
        Dim cCadena As String = System.IO.File.ReadAllText(cRutaConfiguracion)
        cCadena = DesEncripta2(cCadena)
        parametrosGlobales.Almacenalog("Se leyeron los datos de configuracion", "log.txt")
        aDatosConfiguracion = Split(cCadena, ";")
        cTipoServidor = CInt(aDatosConfiguracion(0).ToString.Trim)
        cServidor = aDatosConfiguracion(1).ToString.Trim
        cUsuario = aDatosConfiguracion(2).ToString.Trim
        cClave = aDatosConfiguracion(3).ToString.Trim
        aEmpresas = aDatosConfiguracion(4).ToString.Trim.Split("-")
        cRutaCopiaSeguridad = aDatosConfiguracion(5).ToString.Trim
        ' A leading "0" is removed from the start time, e.g. "08:30" becomes "8:30"; the timer
        ' pads it back to five characters for the comparison.
        choraInicio = If(Left(aDatosConfiguracion(6).ToString.Trim, 1) <> "0", aDatosConfiguracion(6).ToString.Trim, Mid(aDatosConfiguracion(6).ToString.Trim, 2, aDatosConfiguracion(6).ToString.Trim.Length))
        cDiaDecopia = aDatosConfiguracion(7).ToString.Trim
        ' Field 8 is a seven-character S/N string, Monday first; each character turns one weekday
        ' on.
        cLunes = Mid(aDatosConfiguracion(8).ToString, 1, 1)
        cMartes = Mid(aDatosConfiguracion(8).ToString, 2, 1)
        cMiercoles = Mid(aDatosConfiguracion(8).ToString, 3, 1)
        cJueves = Mid(aDatosConfiguracion(8).ToString, 4, 1)
        cViernes = Mid(aDatosConfiguracion(8).ToString, 5, 1)
        cSabado = Mid(aDatosConfiguracion(8).ToString, 6, 1)
        cDomingo = Mid(aDatosConfiguracion(8).ToString, 7, 1)
        lAlmacenaPorDias = IIf(aDatosConfiguracion(9).ToString.Trim = "S", True, False)
        nTiempoDeEspera = aDatosConfiguracion(10).ToString.Trim
        cRutaCarpetaDatos = aDatosConfiguracion(11).ToString.Trim
        ' Fields 12, 21 and 22 enable mail, data-folder zip and database zip only when they equal
        ' "1".
        lEnviaMail = IIf(aDatosConfiguracion(12).ToString.Trim = 1, True, False)
        cSmtp = aDatosConfiguracion(13).ToString.Trim
        npuerto = CInt(aDatosConfiguracion(14).ToString.Trim)
        cUsuMail = aDatosConfiguracion(15).ToString.Trim
        cClaMail = aDatosConfiguracion(16).ToString.Trim
        cDestinatario = aDatosConfiguracion(17).ToString.Trim
        cRemitente = aDatosConfiguracion(18).ToString.Trim
        cAsunto = aDatosConfiguracion(19).ToString.Trim
        cContenido = aDatosConfiguracion(20).ToString.Trim
        lSeCopiaEnZip = IIf(aDatosConfiguracion(21).ToString.Trim = 1, True, False)
        lSeCopiaBdEnZip = IIf(aDatosConfiguracion(22).ToString.Trim = 1, True, False)
        cClaveZip = aDatosConfiguracion(23).ToString.Trim
    End Sub
    ''' <summary>
    ''' Shifts each character code up by 5, e.g. "A" (65) becomes "F" (70); DesEncripta2 reverses
    ''' it.
    ''' </summary>
    Friend Function Encripta2(ByVal cCad As String) As String
        Dim cRetorno As String = ""
        For t = 1 To cCad.Trim.Length
            cRetorno = cRetorno & Chr(Asc(Mid(cCad, t, 1)) + 5)
        Next
        Return cRetorno
    End Function
    ''' <summary>
    ''' Inverse of Encripta2: each character code is lowered by 5, e.g. "F" (70) becomes "A" (65).
    ''' </summary>
    Friend Function DesEncripta2(ByVal cCad As String) As String
        Dim cRetorno As String = ""
        For t = 1 To cCad.Trim.Length
            cRetorno = cRetorno & Chr(Asc(Mid(cCad, t, 1)) - 5)
        Next
        Return cRetorno
    End Function


End Class
