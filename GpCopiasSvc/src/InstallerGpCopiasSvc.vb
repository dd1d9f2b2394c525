Imports System.ComponentModel
Imports System.Configuration.Install

''' <summary>
''' RunInstaller(True) lets InstallUtil find this class. It registers GpCopiasSvc as LocalSystem
''' with automatic start, so no credentials are prompted.
''' </summary>
<RunInstaller(True)> Public Class InstallerGpCopiasSvc
    Inherits System.Configuration.Install.Installer

    Public Sub New()
        MyBase.New()
        'Llamada necesaria para el Diseñador de componentes.
        InitializeComponent()
    End Sub

    'Installer reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Kept in Finally so the base installer is disposed even if disposing components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de componentes
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de componentes necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de componentes.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GpCopiasServiceProcessInstaller1 = New System.ServiceProcess.ServiceProcessInstaller
        Me.GpCopiasServiceInstaller1 = New System.ServiceProcess.ServiceInstaller
        '
        'GpCopiasServiceProcessInstaller1
        '
        Me.GpCopiasServiceProcessInstaller1.Account = System.ServiceProcess.ServiceAccount.LocalSystem
        Me.GpCopiasServiceProcessInstaller1.Password = Nothing
        Me.GpCopiasServiceProcessInstaller1.Username = Nothing
        '
        'GpCopiasServiceInstaller1
        '
        Me.GpCopiasServiceInstaller1.Description = "Copias de seguridad GpBusiness v7.0"
        Me.GpCopiasServiceInstaller1.ServiceName = "GpCopiasSvc"
        Me.GpCopiasServiceInstaller1.StartType = System.ServiceProcess.ServiceStartMode.Automatic
        '
        'InstallerGpCopiasSvc
        '
        Me.Installers.AddRange(New System.Configuration.Install.Installer() {Me.GpCopiasServiceProcessInstaller1, Me.GpCopiasServiceInstaller1})

    End Sub
    ''' <summary>
    ''' WithEvents is required by the Handles clauses below.
    ''' </summary>
    Friend WithEvents GpCopiasServiceProcessInstaller1 As System.ServiceProcess.ServiceProcessInstaller
    Friend WithEvents GpCopiasServiceInstaller1 As System.ServiceProcess.ServiceInstaller

    Private Sub GpCopiasServiceInstaller1_AfterInstall(ByVal sender As System.Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles GpCopiasServiceInstaller1.AfterInstall

    End Sub

    Private Sub GpCopiasServiceProcessInstaller1_AfterInstall(ByVal sender As System.Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles GpCopiasServiceProcessInstaller1.AfterInstall

    End Sub
End Class
