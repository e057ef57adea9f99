Option Strict On
Option Explicit On

Namespace My.Resources

    'Strongly typed access to My/Resources.resx.
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("WeldeRix.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property WeldeRix_by_ZENSANOR() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WeldeRix_by_ZENSANOR"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
