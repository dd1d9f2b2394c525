' FrmConfigurar opened as the program opens it (its default instance, shown), with its message boxes answered
' as a person would and their texts kept.
Public Class Herramienta
    Implements IDisposable
    Public Shared ReadOnly CarpetaConfiguracion As String = Application.StartupPath.ToUpper & "\gpcopia"
    Public ReadOnly Form As FrmConfigurar
    Public ReadOnly Mensajes As New List(Of String)
    Public Respuesta As DialogResult = DialogResult.OK
    Private WithEvents oReloj As New Timer

    Public Sub New()
        oReloj.Interval = 100
        oReloj.Start()
        Form = Global.GpConfigurarCopias.My.MyProject.Forms.FrmConfigurar
        Form.Show()
        Espera(Function() Not Global.GpConfigurarCopias.My.MyProject.Forms.FrmEspera.Visible)
    End Sub

    Private Sub oReloj_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles oReloj.Tick
        For Each caja As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If caja.GetType().Name = "MessageBoxForm" AndAlso caja.Visible Then
                Mensajes.Add(CStr(LeeCampo(caja, "msgbox_text")))
                caja.DialogResult = Respuesta
            End If
        Next
    End Sub

    ' Runs the forms' messages until the condition holds or the time is out.
    Public Shared Function Espera(ByVal condicion As Func(Of Boolean), Optional ByVal segundos As Integer = 30) As Boolean
        Dim limite As Date = Date.Now.AddSeconds(segundos)
        Do Until condicion() OrElse Date.Now > limite
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condicion()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then Form.Close()
        Espera(Function() Application.OpenForms.Count = 0, 5)
        oReloj.Dispose()
    End Sub
End Class
