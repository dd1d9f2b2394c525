' FrmConfigurar opened as the program opens it (its default instance, shown), on a new gpcopia.ini unless told
' otherwise, with its message boxes and dialogs answered as a person would and the message boxes' texts kept.
Public Class Herramienta
    Implements IDisposable
    Public Shared ReadOnly CarpetaConfiguracion As String = Application.StartupPath.ToUpper & "\gpcopia"
    Public ReadOnly Form As FrmConfigurar
    Public ReadOnly Mensajes As New List(Of String)
    Public Respuesta As DialogResult = DialogResult.OK
    Private WithEvents oReloj As New Timer

    Public Shared ReadOnly Ini As String = CarpetaConfiguracion & "\gpcopia.ini"
    Public Shared ReadOnly Avisos As String = CarpetaConfiguracion & "\aviso.ini"

    Public Sub New(Optional ByVal configuracionNueva As Boolean = True)
        If configuracionNueva AndAlso File.Exists(Ini) Then File.Delete(Ini)
        oReloj.Interval = 100
        oReloj.Start()
        Form = Global.GpConfigurarCopias.My.MyProject.Forms.FrmConfigurar
        Form.Show()
        Espera(Function() Not Global.GpConfigurarCopias.My.MyProject.Forms.FrmEspera.Visible)
    End Sub

    Private Sub oReloj_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles oReloj.Tick
        For Each caja As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If caja.Modal AndAlso caja.Visible Then
                If caja.GetType().Name = "MessageBoxForm" Then Mensajes.Add(CStr(LeeCampo(caja, "msgbox_text")))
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
        ' Closing starts the service: let it come up before the next test looks at it.
        Dim servicio As Object = LeeCampo(Form, "servicio")
        If servicio IsNot Nothing Then
            Espera(Function()
                       servicio.Refresh()
                       Return servicio.Status <> 2
                   End Function, 35)
        End If
        oReloj.Dispose()
    End Sub
End Class
