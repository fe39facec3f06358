Namespace My.Resources

    ''' <summary>
    ''' The images of Resources.resx (blank placeholders).
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("teszt_vb.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Actions_document_preview_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Actions_document_preview_icon"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property xsd() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("xsd"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
