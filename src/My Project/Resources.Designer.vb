'------------------------------------------------------------------------------
' The project's resources: the three images that Form1.Designer.vb reads, kept in
' Resources.resx beside this file (blank placeholders in src/Resources).
'------------------------------------------------------------------------------

Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("WindowsApplication1.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property beldalia_logo3D() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("beldalia_logo3D"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ppdon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ppdon"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
