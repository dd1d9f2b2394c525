''' <summary>
''' Waiting form whose timer repaints it on each tick and, once lCierraVentana is true, closes it
''' and optionally shows a message box built from the public text, title, button and icon fields.
''' </summary>
Public Class FrmEspera
    Public lCierraVentana As Boolean = False
    Public cTextoMensaje As String = "Proceso finalizado correctamente"
    Public cNombreVentana As String = My.Forms.FrmConfigurar.Text
    Public lMuestraVentana As Boolean = True
    Public oBoton As MessageBoxButtons = MessageBoxButtons.OK
    Public oIcono As MessageBoxIcon = MessageBoxIcon.Information

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Refresh()
        ' Stopped so that no tick re-enters while the modal message box is open.
        Timer1.Enabled = False
        If lCierraVentana Then
            lCierraVentana = False
            Me.Close()
            If lMuestraVentana Then
                MessageBox.Show(cTextoMensaje, cNombreVentana, oBoton, oIcono)
            End If
        End If

        ' A closed form is disposed: its timer stays stopped.
        Timer1.Enabled = Not Me.IsDisposed
        ' Lets pending window messages run so the form keeps painting.
        Application.DoEvents()
        Me.Refresh()
    End Sub
End Class
