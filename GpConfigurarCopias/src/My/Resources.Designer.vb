Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("GpConfigurarCopias.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property f1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("f1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property F1over() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("F1over"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
