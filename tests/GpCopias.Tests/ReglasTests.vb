''' <summary>
''' Exercises FrmConfigurar's input rules by calling its handlers through Llama and by setting
''' controls directly. It covers digit-only keys and the 1–31 range for the day, and the exclusion
''' between the "all" boxes and single choices. It also covers the recipient and separator rules of
''' the mail fields, Enter moving focus, and the folder pickers. Every test builds a fresh
''' Herramienta, so message boxes are answered and their texts collected.
''' </summary>
<Collection("Programas")>
Public Class ReglasTests

    ''' <summary>
    ''' Builds a KeyPressEventArgs for the character, hands it to the named handler with no sender,
    ''' and returns Handled. True means the key was rejected.
    ''' </summary>
    Private Shared Function Tecla(ByVal frm As FrmConfigurar, ByVal manejador As String, ByVal caracter As Char) As Boolean
        Dim pulsacion As New KeyPressEventArgs(caracter)
        Llama(frm, manejador, Nothing, pulsacion)
        Return pulsacion.Handled
    End Function

    <Fact>
    Public Sub DiaYTiempoDeEsperaSoloAdmitenDigitosYElDiaNoPasaDe31()
        Using herramienta As New Herramienta
            For Each manejador As String In {"cDiaCopia_KeyPress", "nTiempoEspera_KeyPress"}
                ' A digit and backspace (ChrW(8)) are accepted and a letter is swallowed, in both
                ' the day field and the wait field.
                Assert.Equal({False, False, True}, {Tecla(herramienta.Form, manejador, "7"c), Tecla(herramienta.Form, manejador, ChrW(8)), Tecla(herramienta.Form, manejador, "a"c)})
            Next
            herramienta.Form.cDiaCopia.Text = "31"
            Llama(herramienta.Form, "cDiaCopia_LostFocus", Nothing, EventArgs.Empty)
            Assert.Empty(herramienta.Mensajes)
            herramienta.Form.cDiaCopia.Text = "45"
            ' 31 produced no message, but 45 is outside 1–31, so exactly one message box is
            ' expected.
            Llama(herramienta.Form, "cDiaCopia_LostFocus", Nothing, EventArgs.Empty)
            Assert.Equal({"El número de día no es correcto (1/31)"}, herramienta.Mensajes)
        End Using
    End Sub

    <Fact>
    Public Sub TodosLosDiasYTodasLasBasesExcluyenLaEleccionSueltaYSinNingunaSeMarcanTodas()
        Using herramienta As New Herramienta
            herramienta.Form.BtnConfigurar.PerformClick()
            herramienta.Form.oChLunes.Checked = True
            Assert.False(herramienta.Form.ochTodosLosDias.Checked)
            herramienta.Form.ochTodosLosDias.Checked = True
            ' Checking a single day clears the all-days box, and checking all-days clears the
            ' single day.
            Assert.False(herramienta.Form.oChLunes.Checked)

            herramienta.Form.olBaseDatos.SetItemChecked(0, True)
            Assert.False(herramienta.Form.oChtodas.Checked)
            herramienta.Form.oChtodas.Checked = True
            ' The bases follow the same rule: checking one clears oChtodas, and checking oChtodas
            ' clears every item.
            Assert.Empty(herramienta.Form.olBaseDatos.CheckedItems)

            herramienta.Form.oChtodas.Checked = False
            ' With nothing checked, Aceptar warns the user, checks oChtodas and saves the file
            ' anyway.
            herramienta.Form.BtnAceptar.PerformClick()
            Assert.Contains("No ha seleccionado ninguna base de datos, " & vbCrLf & "por defecto se marcaran todas", herramienta.Mensajes)
            Assert.True(herramienta.Form.oChtodas.Checked)
            ' Field 5 of the decoded ini becomes "TODAS-00-01", the all marker followed by the
            ' suffixes of both listed bases.
            Assert.Equal("TODAS-00-01", herramienta.Form.DesEncripta2(File.ReadAllText(Herramienta.Ini)).Split(";"c)(4))
        End Using
    End Sub

    <Fact>
    Public Sub ElRemitenteLlenaElDestinatarioElPuntoYComaPasaAComaEIntroAvanza()
        Using herramienta As New Herramienta
            herramienta.Form.BtnConfigurar.PerformClick()
            herramienta.Form.cDestinatario.Text = ""
            herramienta.Form.cRemitente.Text = "copias@example.com"
            ' An empty recipient is filled with the sender when the sender field loses focus.
            Llama(herramienta.Form, "cRemitente_LostFocus", Nothing, EventArgs.Empty)
            Assert.Equal("copias@example.com", herramienta.Form.cDestinatario.Text)

            herramienta.Form.cDestinatario.Text = "a@example.com;b@example.com"
            ' Validating the recipient replaces each ';' with ',', since ';' separates the fields
            ' of gpcopia.ini.
            Llama(herramienta.Form, "cDestinatario_Validating", Nothing, New ComponentModel.CancelEventArgs())
            Assert.Equal("a@example.com,b@example.com", herramienta.Form.cDestinatario.Text)

            herramienta.Form.ActiveControl = herramienta.Form.cServidor
            Dim intro As New KeyEventArgs(Keys.Enter)
            Llama(herramienta.Form, "FrmConfigurar_KeyDown", herramienta.Form, intro)
            Assert.True(intro.Handled)
            ' Enter on cServidor is marked handled and moves focus to cUsuario.
            Assert.Same(herramienta.Form.cUsuario, herramienta.Form.ActiveControl)
        End Using
    End Sub

    <Fact>
    Public Sub LosSelectoresDeCarpetaPonenLaCarpetaElegida()
        Using herramienta As New Herramienta
            herramienta.Form.BtnConfigurar.PerformClick()
            ' SelectedPath is set before clicking, and the Herramienta timer answers the dialog
            ' with OK, so each button copies that path into its text box. The trailing '/' is
            ' trimmed so the comparison does not depend on it.
            herramienta.Form.oF2Carpeta.SelectedPath = Path.GetTempPath().TrimEnd("/"c)
            herramienta.Form.btnF2.PerformClick()
            Assert.Equal(herramienta.Form.oF2Carpeta.SelectedPath, herramienta.Form.cRutaCopia.Text)
            herramienta.Form.btnF2Datos.PerformClick()
            Assert.Equal(herramienta.Form.oF2Carpeta.SelectedPath, herramienta.Form.cRutaCarpetaDatos.Text)
        End Using
    End Sub
End Class
