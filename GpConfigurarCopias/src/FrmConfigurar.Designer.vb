<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmConfigurar
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmConfigurar))
        Me.BtnConfigurar = New System.Windows.Forms.Button
        Me.BtnAceptar = New System.Windows.Forms.Button
        Me.BtnCancelar = New System.Windows.Forms.Button
        Me.Temporizador = New System.Windows.Forms.Timer(Me.components)
        Me.TabPrincipal = New System.Windows.Forms.TabControl
        Me.TabConfiguracio = New System.Windows.Forms.TabPage
        Me.BtnCrearCopia = New System.Windows.Forms.Button
        Me.oGbAcceso = New System.Windows.Forms.GroupBox
        Me.ochZip = New System.Windows.Forms.CheckBox
        Me.btnF2Datos = New System.Windows.Forms.Button
        Me.cRutaCarpetaDatos = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.nTiempoEspera = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.cClave = New System.Windows.Forms.TextBox
        Me.cUsuario = New System.Windows.Forms.TextBox
        Me.cServidor = New System.Windows.Forms.TextBox
        Me.oCbTipoServidor = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.oGbConfiguracion = New System.Windows.Forms.GroupBox
        Me.cClaveZip = New System.Windows.Forms.TextBox
        Me.oChZipBasesDeDatos = New System.Windows.Forms.CheckBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.oChEmail = New System.Windows.Forms.CheckBox
        Me.oChPordia = New System.Windows.Forms.CheckBox
        Me.btnRefresBases = New System.Windows.Forms.Button
        Me.oChtodas = New System.Windows.Forms.CheckBox
        Me.btnF2 = New System.Windows.Forms.Button
        Me.olBaseDatos = New System.Windows.Forms.CheckedListBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ochTodosLosDias = New System.Windows.Forms.CheckBox
        Me.oChDomingo = New System.Windows.Forms.CheckBox
        Me.oChSabado = New System.Windows.Forms.CheckBox
        Me.oChViernes = New System.Windows.Forms.CheckBox
        Me.oChJueves = New System.Windows.Forms.CheckBox
        Me.oChMiercoles = New System.Windows.Forms.CheckBox
        Me.oChMartes = New System.Windows.Forms.CheckBox
        Me.oChLunes = New System.Windows.Forms.CheckBox
        Me.cDiaCopia = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.cRutaCopia = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cHora = New System.Windows.Forms.MaskedTextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabEmail = New System.Windows.Forms.TabPage
        Me.oGbEmail = New System.Windows.Forms.GroupBox
        Me.nPuerto = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.cContenido = New System.Windows.Forms.TextBox
        Me.cAsunto = New System.Windows.Forms.TextBox
        Me.cRemitente = New System.Windows.Forms.TextBox
        Me.cDestinatario = New System.Windows.Forms.TextBox
        Me.cClaMail = New System.Windows.Forms.TextBox
        Me.cUsuMail = New System.Windows.Forms.TextBox
        Me.cSmtp = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.btnEnviar = New System.Windows.Forms.Button
        Me.TabRegistro = New System.Windows.Forms.TabPage
        Me.lblDescripcion = New System.Windows.Forms.TextBox
        Me.BtnEliminarHistorial = New System.Windows.Forms.Button
        Me.BtnReload = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.olEventos = New System.Windows.Forms.ListView
        Me.ColTipo = New System.Windows.Forms.ColumnHeader
        Me.ColId = New System.Windows.Forms.ColumnHeader
        Me.ColFecha = New System.Windows.Forms.ColumnHeader
        Me.ColHora = New System.Windows.Forms.ColumnHeader
        Me.ColFicheroGenerado = New System.Windows.Forms.ColumnHeader
        Me.ColAviso = New System.Windows.Forms.ColumnHeader
        Me.oF2Carpeta = New System.Windows.Forms.FolderBrowserDialog
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.oGpServicio = New System.Windows.Forms.GroupBox
        Me.cEstServicio = New System.Windows.Forms.Label
        Me.cNomservicio = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BtnF1 = New System.Windows.Forms.PictureBox
        Me.TabPrincipal.SuspendLayout()
        Me.TabConfiguracio.SuspendLayout()
        Me.oGbAcceso.SuspendLayout()
        Me.oGbConfiguracion.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabEmail.SuspendLayout()
        Me.oGbEmail.SuspendLayout()
        Me.TabRegistro.SuspendLayout()
        Me.oGpServicio.SuspendLayout()
        CType(Me.BtnF1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnConfigurar
        '
        Me.BtnConfigurar.Location = New System.Drawing.Point(360, 30)
        Me.BtnConfigurar.Name = "BtnConfigurar"
        Me.BtnConfigurar.Size = New System.Drawing.Size(73, 29)
        Me.BtnConfigurar.TabIndex = 16
        Me.BtnConfigurar.Text = "Configurar"
        Me.BtnConfigurar.UseVisualStyleBackColor = True
        '
        'BtnAceptar
        '
        Me.BtnAceptar.Enabled = False
        Me.BtnAceptar.Location = New System.Drawing.Point(439, 30)
        Me.BtnAceptar.Name = "BtnAceptar"
        Me.BtnAceptar.Size = New System.Drawing.Size(74, 29)
        Me.BtnAceptar.TabIndex = 17
        Me.BtnAceptar.Text = "Aceptar"
        Me.BtnAceptar.UseVisualStyleBackColor = True
        '
        'BtnCancelar
        '
        Me.BtnCancelar.Location = New System.Drawing.Point(519, 30)
        Me.BtnCancelar.Name = "BtnCancelar"
        Me.BtnCancelar.Size = New System.Drawing.Size(72, 29)
        Me.BtnCancelar.TabIndex = 18
        Me.BtnCancelar.Text = "Cancelar"
        Me.BtnCancelar.UseVisualStyleBackColor = True
        '
        'Temporizador
        '
        Me.Temporizador.Enabled = True
        Me.Temporizador.Interval = 10000
        '
        'TabPrincipal
        '
        Me.TabPrincipal.Controls.Add(Me.TabConfiguracio)
        Me.TabPrincipal.Controls.Add(Me.TabEmail)
        Me.TabPrincipal.Controls.Add(Me.TabRegistro)
        Me.TabPrincipal.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TabPrincipal.Location = New System.Drawing.Point(27, 82)
        Me.TabPrincipal.Name = "TabPrincipal"
        Me.TabPrincipal.SelectedIndex = 0
        Me.TabPrincipal.Size = New System.Drawing.Size(565, 483)
        Me.TabPrincipal.TabIndex = 16
        '
        'TabConfiguracio
        '
        Me.TabConfiguracio.Controls.Add(Me.BtnCrearCopia)
        Me.TabConfiguracio.Controls.Add(Me.oGbAcceso)
        Me.TabConfiguracio.Controls.Add(Me.oGbConfiguracion)
        Me.TabConfiguracio.Location = New System.Drawing.Point(4, 22)
        Me.TabConfiguracio.Name = "TabConfiguracio"
        Me.TabConfiguracio.Size = New System.Drawing.Size(557, 457)
        Me.TabConfiguracio.TabIndex = 0
        Me.TabConfiguracio.Text = "Configuración"
        Me.TabConfiguracio.UseVisualStyleBackColor = True
        '
        'BtnCrearCopia
        '
        Me.BtnCrearCopia.Location = New System.Drawing.Point(213, 423)
        Me.BtnCrearCopia.Name = "BtnCrearCopia"
        Me.BtnCrearCopia.Size = New System.Drawing.Size(130, 29)
        Me.BtnCrearCopia.TabIndex = 23
        Me.BtnCrearCopia.Text = "Comenzar copia ahora"
        Me.BtnCrearCopia.UseVisualStyleBackColor = True
        '
        'oGbAcceso
        '
        Me.oGbAcceso.Controls.Add(Me.ochZip)
        Me.oGbAcceso.Controls.Add(Me.btnF2Datos)
        Me.oGbAcceso.Controls.Add(Me.cRutaCarpetaDatos)
        Me.oGbAcceso.Controls.Add(Me.Label13)
        Me.oGbAcceso.Controls.Add(Me.nTiempoEspera)
        Me.oGbAcceso.Controls.Add(Me.Label12)
        Me.oGbAcceso.Controls.Add(Me.cClave)
        Me.oGbAcceso.Controls.Add(Me.cUsuario)
        Me.oGbAcceso.Controls.Add(Me.cServidor)
        Me.oGbAcceso.Controls.Add(Me.oCbTipoServidor)
        Me.oGbAcceso.Controls.Add(Me.Label7)
        Me.oGbAcceso.Controls.Add(Me.Label6)
        Me.oGbAcceso.Controls.Add(Me.Label4)
        Me.oGbAcceso.Controls.Add(Me.Label3)
        Me.oGbAcceso.Enabled = False
        Me.oGbAcceso.Location = New System.Drawing.Point(18, 22)
        Me.oGbAcceso.Name = "oGbAcceso"
        Me.oGbAcceso.Size = New System.Drawing.Size(521, 171)
        Me.oGbAcceso.TabIndex = 6
        Me.oGbAcceso.TabStop = False
        Me.oGbAcceso.Text = "Datos de acceso"
        '
        'ochZip
        '
        Me.ochZip.AutoSize = True
        Me.ochZip.Location = New System.Drawing.Point(110, 147)
        Me.ochZip.Name = "ochZip"
        Me.ochZip.Size = New System.Drawing.Size(362, 17)
        Me.ochZip.TabIndex = 24
        Me.ochZip.Text = "Marque esta casilla para que se realicen copias de la carpeta de datos."
        Me.ToolTip1.SetToolTip(Me.ochZip, "Es necesario marcar este campo para que se realice la copia de la carpeta datos e" & _
                "n Zip.")
        Me.ochZip.UseVisualStyleBackColor = True
        '
        'btnF2Datos
        '
        Me.btnF2Datos.Image = CType(resources.GetObject("btnF2Datos.Image"), System.Drawing.Image)
        Me.btnF2Datos.Location = New System.Drawing.Point(476, 115)
        Me.btnF2Datos.Name = "btnF2Datos"
        Me.btnF2Datos.Size = New System.Drawing.Size(31, 26)
        Me.btnF2Datos.TabIndex = 23
        Me.btnF2Datos.TabStop = False
        Me.btnF2Datos.UseVisualStyleBackColor = True
        '
        'cRutaCarpetaDatos
        '
        Me.cRutaCarpetaDatos.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cRutaCarpetaDatos.Location = New System.Drawing.Point(110, 118)
        Me.cRutaCarpetaDatos.Name = "cRutaCarpetaDatos"
        Me.cRutaCarpetaDatos.Size = New System.Drawing.Size(360, 20)
        Me.cRutaCarpetaDatos.TabIndex = 8
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 122)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(98, 13)
        Me.Label13.TabIndex = 9
        Me.Label13.Text = "Ruta carpeta datos"
        '
        'nTiempoEspera
        '
        Me.nTiempoEspera.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nTiempoEspera.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nTiempoEspera.Location = New System.Drawing.Point(481, 81)
        Me.nTiempoEspera.Name = "nTiempoEspera"
        Me.nTiempoEspera.Size = New System.Drawing.Size(26, 20)
        Me.nTiempoEspera.TabIndex = 7
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(319, 85)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(156, 13)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Tiempo de espera en segundos"
        '
        'cClave
        '
        Me.cClave.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cClave.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cClave.Location = New System.Drawing.Point(359, 46)
        Me.cClave.Name = "cClave"
        Me.cClave.Size = New System.Drawing.Size(148, 21)
        Me.cClave.TabIndex = 3
        Me.cClave.UseSystemPasswordChar = True
        '
        'cUsuario
        '
        Me.cUsuario.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cUsuario.Location = New System.Drawing.Point(110, 46)
        Me.cUsuario.Name = "cUsuario"
        Me.cUsuario.Size = New System.Drawing.Size(203, 20)
        Me.cUsuario.TabIndex = 2
        '
        'cServidor
        '
        Me.cServidor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cServidor.Location = New System.Drawing.Point(110, 19)
        Me.cServidor.Name = "cServidor"
        Me.cServidor.Size = New System.Drawing.Size(397, 20)
        Me.cServidor.TabIndex = 1
        '
        'oCbTipoServidor
        '
        Me.oCbTipoServidor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.oCbTipoServidor.FormattingEnabled = True
        Me.oCbTipoServidor.Location = New System.Drawing.Point(110, 80)
        Me.oCbTipoServidor.Name = "oCbTipoServidor"
        Me.oCbTipoServidor.Size = New System.Drawing.Size(203, 21)
        Me.oCbTipoServidor.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 83)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(83, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Tipo de servidor"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 50)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(43, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Usuario"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(319, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Clave"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Servidor"
        '
        'oGbConfiguracion
        '
        Me.oGbConfiguracion.Controls.Add(Me.cClaveZip)
        Me.oGbConfiguracion.Controls.Add(Me.oChZipBasesDeDatos)
        Me.oGbConfiguracion.Controls.Add(Me.Label22)
        Me.oGbConfiguracion.Controls.Add(Me.oChEmail)
        Me.oGbConfiguracion.Controls.Add(Me.oChPordia)
        Me.oGbConfiguracion.Controls.Add(Me.btnRefresBases)
        Me.oGbConfiguracion.Controls.Add(Me.oChtodas)
        Me.oGbConfiguracion.Controls.Add(Me.btnF2)
        Me.oGbConfiguracion.Controls.Add(Me.olBaseDatos)
        Me.oGbConfiguracion.Controls.Add(Me.Label5)
        Me.oGbConfiguracion.Controls.Add(Me.GroupBox2)
        Me.oGbConfiguracion.Controls.Add(Me.cDiaCopia)
        Me.oGbConfiguracion.Controls.Add(Me.Label9)
        Me.oGbConfiguracion.Controls.Add(Me.cRutaCopia)
        Me.oGbConfiguracion.Controls.Add(Me.Label8)
        Me.oGbConfiguracion.Controls.Add(Me.cHora)
        Me.oGbConfiguracion.Controls.Add(Me.Label1)
        Me.oGbConfiguracion.Enabled = False
        Me.oGbConfiguracion.Location = New System.Drawing.Point(17, 198)
        Me.oGbConfiguracion.Name = "oGbConfiguracion"
        Me.oGbConfiguracion.Size = New System.Drawing.Size(522, 219)
        Me.oGbConfiguracion.TabIndex = 7
        Me.oGbConfiguracion.TabStop = False
        Me.oGbConfiguracion.Text = "Configuración de las copias"
        '
        'cClaveZip
        '
        Me.cClaveZip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cClaveZip.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cClaveZip.Location = New System.Drawing.Point(166, 192)
        Me.cClaveZip.MaxLength = 23
        Me.cClaveZip.Name = "cClaveZip"
        Me.cClaveZip.Size = New System.Drawing.Size(174, 21)
        Me.cClaveZip.TabIndex = 8
        Me.cClaveZip.UseSystemPasswordChar = True
        '
        'oChZipBasesDeDatos
        '
        Me.oChZipBasesDeDatos.AutoSize = True
        Me.oChZipBasesDeDatos.Location = New System.Drawing.Point(360, 166)
        Me.oChZipBasesDeDatos.Name = "oChZipBasesDeDatos"
        Me.oChZipBasesDeDatos.Size = New System.Drawing.Size(146, 17)
        Me.oChZipBasesDeDatos.TabIndex = 26
        Me.oChZipBasesDeDatos.Text = "Comprimir bases de datos"
        Me.oChZipBasesDeDatos.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(17, 197)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(143, 13)
        Me.Label22.TabIndex = 25
        Me.Label22.Text = "Clave para las copias en ZIP"
        '
        'oChEmail
        '
        Me.oChEmail.AutoSize = True
        Me.oChEmail.Location = New System.Drawing.Point(164, 45)
        Me.oChEmail.Name = "oChEmail"
        Me.oChEmail.Size = New System.Drawing.Size(132, 17)
        Me.oChEmail.TabIndex = 25
        Me.oChEmail.Text = "E-mail de confirmación"
        Me.oChEmail.UseVisualStyleBackColor = True
        '
        'oChPordia
        '
        Me.oChPordia.AutoSize = True
        Me.oChPordia.Location = New System.Drawing.Point(164, 73)
        Me.oChPordia.Name = "oChPordia"
        Me.oChPordia.Size = New System.Drawing.Size(165, 17)
        Me.oChPordia.TabIndex = 8
        Me.oChPordia.Text = "Crear un fichero por cada día"
        Me.oChPordia.UseVisualStyleBackColor = True
        '
        'btnRefresBases
        '
        Me.btnRefresBases.BackgroundImage = CType(resources.GetObject("btnRefresBases.BackgroundImage"), System.Drawing.Image)
        Me.btnRefresBases.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnRefresBases.FlatAppearance.BorderSize = 0
        Me.btnRefresBases.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresBases.Location = New System.Drawing.Point(341, 52)
        Me.btnRefresBases.Name = "btnRefresBases"
        Me.btnRefresBases.Size = New System.Drawing.Size(20, 20)
        Me.btnRefresBases.TabIndex = 24
        Me.btnRefresBases.TabStop = False
        Me.ToolTip1.SetToolTip(Me.btnRefresBases, "Recargar el listado de bases de datos")
        Me.btnRefresBases.UseVisualStyleBackColor = True
        '
        'oChtodas
        '
        Me.oChtodas.AutoSize = True
        Me.oChtodas.Location = New System.Drawing.Point(448, 55)
        Me.oChtodas.Name = "oChtodas"
        Me.oChtodas.Size = New System.Drawing.Size(56, 17)
        Me.oChtodas.TabIndex = 9
        Me.oChtodas.Text = "Todas"
        Me.oChtodas.UseVisualStyleBackColor = True
        '
        'btnF2
        '
        Me.btnF2.Image = CType(resources.GetObject("btnF2.Image"), System.Drawing.Image)
        Me.btnF2.Location = New System.Drawing.Point(477, 16)
        Me.btnF2.Name = "btnF2"
        Me.btnF2.Size = New System.Drawing.Size(31, 26)
        Me.btnF2.TabIndex = 22
        Me.btnF2.TabStop = False
        Me.btnF2.UseVisualStyleBackColor = True
        '
        'olBaseDatos
        '
        Me.olBaseDatos.FormattingEnabled = True
        Me.olBaseDatos.Location = New System.Drawing.Point(360, 89)
        Me.olBaseDatos.Name = "olBaseDatos"
        Me.olBaseDatos.Size = New System.Drawing.Size(146, 64)
        Me.olBaseDatos.TabIndex = 17
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(367, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 13)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Base de datos"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ochTodosLosDias)
        Me.GroupBox2.Controls.Add(Me.oChDomingo)
        Me.GroupBox2.Controls.Add(Me.oChSabado)
        Me.GroupBox2.Controls.Add(Me.oChViernes)
        Me.GroupBox2.Controls.Add(Me.oChJueves)
        Me.GroupBox2.Controls.Add(Me.oChMiercoles)
        Me.GroupBox2.Controls.Add(Me.oChMartes)
        Me.GroupBox2.Controls.Add(Me.oChLunes)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 96)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(328, 87)
        Me.GroupBox2.TabIndex = 18
        Me.GroupBox2.TabStop = False
        '
        'ochTodosLosDias
        '
        Me.ochTodosLosDias.AutoSize = True
        Me.ochTodosLosDias.ForeColor = System.Drawing.Color.Crimson
        Me.ochTodosLosDias.Location = New System.Drawing.Point(221, 51)
        Me.ochTodosLosDias.Name = "ochTodosLosDias"
        Me.ochTodosLosDias.Size = New System.Drawing.Size(96, 17)
        Me.ochTodosLosDias.TabIndex = 17
        Me.ochTodosLosDias.Text = "Todos los días"
        Me.ochTodosLosDias.UseVisualStyleBackColor = True
        '
        'oChDomingo
        '
        Me.oChDomingo.AutoSize = True
        Me.oChDomingo.Location = New System.Drawing.Point(153, 51)
        Me.oChDomingo.Name = "oChDomingo"
        Me.oChDomingo.Size = New System.Drawing.Size(68, 17)
        Me.oChDomingo.TabIndex = 16
        Me.oChDomingo.Text = "Domingo"
        Me.oChDomingo.UseVisualStyleBackColor = True
        '
        'oChSabado
        '
        Me.oChSabado.AutoSize = True
        Me.oChSabado.Location = New System.Drawing.Point(89, 51)
        Me.oChSabado.Name = "oChSabado"
        Me.oChSabado.Size = New System.Drawing.Size(63, 17)
        Me.oChSabado.TabIndex = 15
        Me.oChSabado.Text = "Sábado"
        Me.oChSabado.UseVisualStyleBackColor = True
        '
        'oChViernes
        '
        Me.oChViernes.AutoSize = True
        Me.oChViernes.Location = New System.Drawing.Point(25, 51)
        Me.oChViernes.Name = "oChViernes"
        Me.oChViernes.Size = New System.Drawing.Size(61, 17)
        Me.oChViernes.TabIndex = 14
        Me.oChViernes.Text = "Viernes"
        Me.oChViernes.UseVisualStyleBackColor = True
        '
        'oChJueves
        '
        Me.oChJueves.AutoSize = True
        Me.oChJueves.Location = New System.Drawing.Point(221, 19)
        Me.oChJueves.Name = "oChJueves"
        Me.oChJueves.Size = New System.Drawing.Size(60, 17)
        Me.oChJueves.TabIndex = 13
        Me.oChJueves.Text = "Jueves"
        Me.oChJueves.UseVisualStyleBackColor = True
        '
        'oChMiercoles
        '
        Me.oChMiercoles.AutoSize = True
        Me.oChMiercoles.Location = New System.Drawing.Point(153, 19)
        Me.oChMiercoles.Name = "oChMiercoles"
        Me.oChMiercoles.Size = New System.Drawing.Size(71, 17)
        Me.oChMiercoles.TabIndex = 12
        Me.oChMiercoles.Text = "Miércoles"
        Me.oChMiercoles.UseVisualStyleBackColor = True
        '
        'oChMartes
        '
        Me.oChMartes.AutoSize = True
        Me.oChMartes.Location = New System.Drawing.Point(89, 19)
        Me.oChMartes.Name = "oChMartes"
        Me.oChMartes.Size = New System.Drawing.Size(58, 17)
        Me.oChMartes.TabIndex = 11
        Me.oChMartes.Text = "Martes"
        Me.oChMartes.UseVisualStyleBackColor = True
        '
        'oChLunes
        '
        Me.oChLunes.AutoSize = True
        Me.oChLunes.Location = New System.Drawing.Point(25, 19)
        Me.oChLunes.Name = "oChLunes"
        Me.oChLunes.Size = New System.Drawing.Size(55, 17)
        Me.oChLunes.TabIndex = 10
        Me.oChLunes.Text = "Lunes"
        Me.oChLunes.UseVisualStyleBackColor = True
        '
        'cDiaCopia
        '
        Me.cDiaCopia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cDiaCopia.Location = New System.Drawing.Point(101, 45)
        Me.cDiaCopia.Name = "cDiaCopia"
        Me.cDiaCopia.Size = New System.Drawing.Size(29, 20)
        Me.cDiaCopia.TabIndex = 6
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 49)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 13)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Día del mes"
        '
        'cRutaCopia
        '
        Me.cRutaCopia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cRutaCopia.Location = New System.Drawing.Point(101, 19)
        Me.cRutaCopia.Name = "cRutaCopia"
        Me.cRutaCopia.Size = New System.Drawing.Size(370, 20)
        Me.cRutaCopia.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.cRutaCopia, "La ruta tiene que ser una carpeta local donde este instalada la instancia GpBusin" & _
                "ess")
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 23)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(85, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Ruta de la copia"
        '
        'cHora
        '
        Me.cHora.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cHora.Location = New System.Drawing.Point(101, 70)
        Me.cHora.Name = "cHora"
        Me.cHora.Size = New System.Drawing.Size(35, 20)
        Me.cHora.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 74)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Hora de la copia"
        '
        'TabEmail
        '
        Me.TabEmail.Controls.Add(Me.oGbEmail)
        Me.TabEmail.Location = New System.Drawing.Point(4, 22)
        Me.TabEmail.Name = "TabEmail"
        Me.TabEmail.Padding = New System.Windows.Forms.Padding(3)
        Me.TabEmail.Size = New System.Drawing.Size(557, 457)
        Me.TabEmail.TabIndex = 2
        Me.TabEmail.Text = "Configuración E-Mail"
        Me.TabEmail.UseVisualStyleBackColor = True
        '
        'oGbEmail
        '
        Me.oGbEmail.Controls.Add(Me.nPuerto)
        Me.oGbEmail.Controls.Add(Me.Label21)
        Me.oGbEmail.Controls.Add(Me.cContenido)
        Me.oGbEmail.Controls.Add(Me.cAsunto)
        Me.oGbEmail.Controls.Add(Me.cRemitente)
        Me.oGbEmail.Controls.Add(Me.cDestinatario)
        Me.oGbEmail.Controls.Add(Me.cClaMail)
        Me.oGbEmail.Controls.Add(Me.cUsuMail)
        Me.oGbEmail.Controls.Add(Me.cSmtp)
        Me.oGbEmail.Controls.Add(Me.Label14)
        Me.oGbEmail.Controls.Add(Me.Label15)
        Me.oGbEmail.Controls.Add(Me.Label16)
        Me.oGbEmail.Controls.Add(Me.Label17)
        Me.oGbEmail.Controls.Add(Me.Label18)
        Me.oGbEmail.Controls.Add(Me.Label19)
        Me.oGbEmail.Controls.Add(Me.Label20)
        Me.oGbEmail.Controls.Add(Me.btnEnviar)
        Me.oGbEmail.Enabled = False
        Me.oGbEmail.Location = New System.Drawing.Point(18, 22)
        Me.oGbEmail.Name = "oGbEmail"
        Me.oGbEmail.Size = New System.Drawing.Size(517, 323)
        Me.oGbEmail.TabIndex = 0
        Me.oGbEmail.TabStop = False
        Me.oGbEmail.Text = "Configuración E-mail"
        '
        'nPuerto
        '
        Me.nPuerto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nPuerto.Location = New System.Drawing.Point(405, 28)
        Me.nPuerto.Name = "nPuerto"
        Me.nPuerto.Size = New System.Drawing.Size(44, 20)
        Me.nPuerto.TabIndex = 25
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(361, 31)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(38, 13)
        Me.Label21.TabIndex = 31
        Me.Label21.Text = "Puerto"
        '
        'cContenido
        '
        Me.cContenido.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cContenido.Location = New System.Drawing.Point(70, 184)
        Me.cContenido.Multiline = True
        Me.cContenido.Name = "cContenido"
        Me.cContenido.Size = New System.Drawing.Size(379, 73)
        Me.cContenido.TabIndex = 31
        '
        'cAsunto
        '
        Me.cAsunto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cAsunto.Location = New System.Drawing.Point(134, 136)
        Me.cAsunto.Name = "cAsunto"
        Me.cAsunto.Size = New System.Drawing.Size(315, 20)
        Me.cAsunto.TabIndex = 30
        '
        'cRemitente
        '
        Me.cRemitente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cRemitente.Location = New System.Drawing.Point(135, 84)
        Me.cRemitente.Name = "cRemitente"
        Me.cRemitente.Size = New System.Drawing.Size(314, 20)
        Me.cRemitente.TabIndex = 28
        '
        'cDestinatario
        '
        Me.cDestinatario.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cDestinatario.Location = New System.Drawing.Point(134, 110)
        Me.cDestinatario.Name = "cDestinatario"
        Me.cDestinatario.Size = New System.Drawing.Size(315, 20)
        Me.cDestinatario.TabIndex = 29
        '
        'cClaMail
        '
        Me.cClaMail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cClaMail.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cClaMail.Location = New System.Drawing.Point(328, 58)
        Me.cClaMail.Name = "cClaMail"
        Me.cClaMail.PasswordChar = Global.Microsoft.VisualBasic.ChrW(8226)
        Me.cClaMail.Size = New System.Drawing.Size(121, 21)
        Me.cClaMail.TabIndex = 27
        '
        'cUsuMail
        '
        Me.cUsuMail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cUsuMail.Location = New System.Drawing.Point(135, 58)
        Me.cUsuMail.Name = "cUsuMail"
        Me.cUsuMail.Size = New System.Drawing.Size(125, 20)
        Me.cUsuMail.TabIndex = 26
        '
        'cSmtp
        '
        Me.cSmtp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cSmtp.Location = New System.Drawing.Point(134, 31)
        Me.cSmtp.Name = "cSmtp"
        Me.cSmtp.Size = New System.Drawing.Size(214, 20)
        Me.cSmtp.TabIndex = 24
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(67, 168)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(55, 13)
        Me.Label14.TabIndex = 23
        Me.Label14.Text = "Contenido"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(67, 140)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(40, 13)
        Me.Label15.TabIndex = 22
        Me.Label15.Text = "Asunto"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(271, 62)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(34, 13)
        Me.Label16.TabIndex = 21
        Me.Label16.Text = "Clave"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(67, 62)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(43, 13)
        Me.Label17.TabIndex = 20
        Me.Label17.Text = "Usuario"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(67, 35)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(31, 13)
        Me.Label18.TabIndex = 19
        Me.Label18.Text = "Smtp"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(67, 114)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(63, 13)
        Me.Label19.TabIndex = 18
        Me.Label19.Text = "Destinatario"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(67, 88)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(55, 13)
        Me.Label20.TabIndex = 17
        Me.Label20.Text = "Remitente"
        '
        'btnEnviar
        '
        Me.btnEnviar.Location = New System.Drawing.Point(190, 273)
        Me.btnEnviar.Name = "btnEnviar"
        Me.btnEnviar.Size = New System.Drawing.Size(137, 32)
        Me.btnEnviar.TabIndex = 16
        Me.btnEnviar.Text = "Comprobar envio"
        Me.btnEnviar.UseVisualStyleBackColor = True
        '
        'TabRegistro
        '
        Me.TabRegistro.Controls.Add(Me.lblDescripcion)
        Me.TabRegistro.Controls.Add(Me.BtnEliminarHistorial)
        Me.TabRegistro.Controls.Add(Me.BtnReload)
        Me.TabRegistro.Controls.Add(Me.Label2)
        Me.TabRegistro.Controls.Add(Me.olEventos)
        Me.TabRegistro.Location = New System.Drawing.Point(4, 22)
        Me.TabRegistro.Name = "TabRegistro"
        Me.TabRegistro.Padding = New System.Windows.Forms.Padding(3)
        Me.TabRegistro.Size = New System.Drawing.Size(557, 457)
        Me.TabRegistro.TabIndex = 1
        Me.TabRegistro.Text = "Registro de Eventos"
        Me.TabRegistro.UseVisualStyleBackColor = True
        '
        'lblDescripcion
        '
        Me.lblDescripcion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDescripcion.Location = New System.Drawing.Point(6, 303)
        Me.lblDescripcion.Multiline = True
        Me.lblDescripcion.Name = "lblDescripcion"
        Me.lblDescripcion.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.lblDescripcion.Size = New System.Drawing.Size(545, 132)
        Me.lblDescripcion.TabIndex = 5
        Me.lblDescripcion.WordWrap = False
        '
        'BtnEliminarHistorial
        '
        Me.BtnEliminarHistorial.BackgroundImage = CType(resources.GetObject("BtnEliminarHistorial.BackgroundImage"), System.Drawing.Image)
        Me.BtnEliminarHistorial.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BtnEliminarHistorial.FlatAppearance.BorderSize = 0
        Me.BtnEliminarHistorial.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnEliminarHistorial.Location = New System.Drawing.Point(35, 6)
        Me.BtnEliminarHistorial.Name = "BtnEliminarHistorial"
        Me.BtnEliminarHistorial.Size = New System.Drawing.Size(20, 20)
        Me.BtnEliminarHistorial.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.BtnEliminarHistorial, "Borra el historial de eventos")
        Me.BtnEliminarHistorial.UseVisualStyleBackColor = True
        '
        'BtnReload
        '
        Me.BtnReload.BackgroundImage = CType(resources.GetObject("BtnReload.BackgroundImage"), System.Drawing.Image)
        Me.BtnReload.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BtnReload.FlatAppearance.BorderSize = 0
        Me.BtnReload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnReload.Location = New System.Drawing.Point(9, 6)
        Me.BtnReload.Name = "BtnReload"
        Me.BtnReload.Size = New System.Drawing.Size(20, 20)
        Me.BtnReload.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.BtnReload, "Recargar el historiar de eventos")
        Me.BtnReload.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 285)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Descripción"
        '
        'olEventos
        '
        Me.olEventos.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColTipo, Me.ColId, Me.ColFecha, Me.ColHora, Me.ColFicheroGenerado, Me.ColAviso})
        Me.olEventos.Location = New System.Drawing.Point(6, 41)
        Me.olEventos.Name = "olEventos"
        Me.olEventos.Size = New System.Drawing.Size(545, 232)
        Me.olEventos.TabIndex = 0
        Me.olEventos.UseCompatibleStateImageBehavior = False
        Me.olEventos.View = System.Windows.Forms.View.Details
        '
        'ColTipo
        '
        Me.ColTipo.Text = "Tipo"
        Me.ColTipo.Width = 62
        '
        'ColId
        '
        Me.ColId.Text = "ID"
        Me.ColId.Width = 57
        '
        'ColFecha
        '
        Me.ColFecha.Text = "Fecha"
        '
        'ColHora
        '
        Me.ColHora.Text = "Hora"
        '
        'ColFicheroGenerado
        '
        Me.ColFicheroGenerado.Text = "Fichero generado"
        Me.ColFicheroGenerado.Width = 293
        '
        'ColAviso
        '
        Me.ColAviso.Text = "Aviso"
        Me.ColAviso.Width = 4
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(19, 22)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(45, 13)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Servicio"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(19, 39)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(40, 13)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Estado"
        '
        'oGpServicio
        '
        Me.oGpServicio.Controls.Add(Me.cEstServicio)
        Me.oGpServicio.Controls.Add(Me.cNomservicio)
        Me.oGpServicio.Controls.Add(Me.Label10)
        Me.oGpServicio.Controls.Add(Me.Label11)
        Me.oGpServicio.Location = New System.Drawing.Point(27, 12)
        Me.oGpServicio.Name = "oGpServicio"
        Me.oGpServicio.Size = New System.Drawing.Size(269, 64)
        Me.oGpServicio.TabIndex = 23
        Me.oGpServicio.TabStop = False
        '
        'cEstServicio
        '
        Me.cEstServicio.BackColor = System.Drawing.Color.White
        Me.cEstServicio.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cEstServicio.Location = New System.Drawing.Point(71, 35)
        Me.cEstServicio.Name = "cEstServicio"
        Me.cEstServicio.Size = New System.Drawing.Size(175, 17)
        Me.cEstServicio.TabIndex = 24
        Me.cEstServicio.Text = "Estado"
        Me.cEstServicio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cNomservicio
        '
        Me.cNomservicio.AutoEllipsis = True
        Me.cNomservicio.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cNomservicio.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cNomservicio.CausesValidation = False
        Me.cNomservicio.Location = New System.Drawing.Point(71, 18)
        Me.cNomservicio.Name = "cNomservicio"
        Me.cNomservicio.Size = New System.Drawing.Size(175, 17)
        Me.cNomservicio.TabIndex = 23
        Me.cNomservicio.Text = "GpCopias"
        Me.cNomservicio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnF1
        '
        Me.BtnF1.Image = Global.GpConfigurarCopias.My.Resources.Resources.f1
        Me.BtnF1.Location = New System.Drawing.Point(312, 28)
        Me.BtnF1.Name = "BtnF1"
        Me.BtnF1.Size = New System.Drawing.Size(32, 32)
        Me.BtnF1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.BtnF1.TabIndex = 24
        Me.BtnF1.TabStop = False
        '
        'FrmConfigurar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(619, 577)
        Me.Controls.Add(Me.BtnF1)
        Me.Controls.Add(Me.oGpServicio)
        Me.Controls.Add(Me.TabPrincipal)
        Me.Controls.Add(Me.BtnCancelar)
        Me.Controls.Add(Me.BtnAceptar)
        Me.Controls.Add(Me.BtnConfigurar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmConfigurar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configurar GpCopias"
        Me.TabPrincipal.ResumeLayout(False)
        Me.TabConfiguracio.ResumeLayout(False)
        Me.oGbAcceso.ResumeLayout(False)
        Me.oGbAcceso.PerformLayout()
        Me.oGbConfiguracion.ResumeLayout(False)
        Me.oGbConfiguracion.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabEmail.ResumeLayout(False)
        Me.oGbEmail.ResumeLayout(False)
        Me.oGbEmail.PerformLayout()
        Me.TabRegistro.ResumeLayout(False)
        Me.TabRegistro.PerformLayout()
        Me.oGpServicio.ResumeLayout(False)
        Me.oGpServicio.PerformLayout()
        CType(Me.BtnF1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnConfigurar As System.Windows.Forms.Button
    Friend WithEvents BtnAceptar As System.Windows.Forms.Button
    Friend WithEvents BtnCancelar As System.Windows.Forms.Button
    Friend WithEvents Temporizador As System.Windows.Forms.Timer
    Friend WithEvents TabPrincipal As System.Windows.Forms.TabControl
    Friend WithEvents TabConfiguracio As System.Windows.Forms.TabPage
    Friend WithEvents TabRegistro As System.Windows.Forms.TabPage
    Friend WithEvents oGbConfiguracion As System.Windows.Forms.GroupBox
    Friend WithEvents cHora As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents olEventos As System.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ColTipo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColId As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColFecha As System.Windows.Forms.ColumnHeader
    Friend WithEvents oGbAcceso As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents oCbTipoServidor As System.Windows.Forms.ComboBox
    Friend WithEvents cClave As System.Windows.Forms.TextBox
    Friend WithEvents cUsuario As System.Windows.Forms.TextBox
    Friend WithEvents cServidor As System.Windows.Forms.TextBox
    Friend WithEvents cRutaCopia As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cDiaCopia As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents oChDomingo As System.Windows.Forms.CheckBox
    Friend WithEvents oChSabado As System.Windows.Forms.CheckBox
    Friend WithEvents oChViernes As System.Windows.Forms.CheckBox
    Friend WithEvents oChJueves As System.Windows.Forms.CheckBox
    Friend WithEvents oChMiercoles As System.Windows.Forms.CheckBox
    Friend WithEvents oChMartes As System.Windows.Forms.CheckBox
    Friend WithEvents oChLunes As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents olBaseDatos As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnF2 As System.Windows.Forms.Button
    Friend WithEvents oF2Carpeta As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents BtnCrearCopia As System.Windows.Forms.Button
    Friend WithEvents oChtodas As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents oGpServicio As System.Windows.Forms.GroupBox
    Friend WithEvents ColHora As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColFicheroGenerado As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColAviso As System.Windows.Forms.ColumnHeader
    Friend WithEvents BtnReload As System.Windows.Forms.Button
    Friend WithEvents BtnEliminarHistorial As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnRefresBases As System.Windows.Forms.Button
    Friend WithEvents oChPordia As System.Windows.Forms.CheckBox
    Friend WithEvents cNomservicio As System.Windows.Forms.Label
    Friend WithEvents cEstServicio As System.Windows.Forms.Label
    Friend WithEvents ochTodosLosDias As System.Windows.Forms.CheckBox
    Friend WithEvents BtnF1 As System.Windows.Forms.PictureBox
    Friend WithEvents nTiempoEspera As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents oChEmail As System.Windows.Forms.CheckBox
    Friend WithEvents TabEmail As System.Windows.Forms.TabPage
    Friend WithEvents cRutaCarpetaDatos As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btnF2Datos As System.Windows.Forms.Button
    Friend WithEvents oGbEmail As System.Windows.Forms.GroupBox
    Friend WithEvents cContenido As System.Windows.Forms.TextBox
    Friend WithEvents cAsunto As System.Windows.Forms.TextBox
    Friend WithEvents cRemitente As System.Windows.Forms.TextBox
    Friend WithEvents cDestinatario As System.Windows.Forms.TextBox
    Friend WithEvents cClaMail As System.Windows.Forms.TextBox
    Friend WithEvents cUsuMail As System.Windows.Forms.TextBox
    Friend WithEvents cSmtp As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents btnEnviar As System.Windows.Forms.Button
    Friend WithEvents nPuerto As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents ochZip As System.Windows.Forms.CheckBox
    Friend WithEvents oChZipBasesDeDatos As System.Windows.Forms.CheckBox
    Friend WithEvents cClaveZip As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents lblDescripcion As System.Windows.Forms.TextBox

End Class
