<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GpCopiasSvc
    Inherits System.ServiceProcess.ServiceBase

    'Descartar los reemplazos del método Dispose para limpiar la lista de componentes.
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

    ' El punto de entrada principal del proceso
    <System.Diagnostics.DebuggerNonUserCode()> _
    <System.MTAThread()> _
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ServicesToRun = New System.ServiceProcess.ServiceBase() {New GpCopiasSvc}

        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    'Requerido por el Diseñador de componentes
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de componentes requiere el siguiente procedimiento.
    'Se puede modificar mediante el Diseñador de componentes.
    'No lo modifique mediante el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ServiceName = "GpCopiasSvc"
    End Sub

End Class
