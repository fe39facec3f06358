Namespace My

    ''' <summary>
    ''' My.Settings: the MySettings instance of MySettings.Designer.vb.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        ''' <summary>
        ''' HideModuleName on the module lets callers write My.Settings directly, and the help
        ''' keyword links this property to the My.Settings topic.
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.teszt_vb.My.MySettings
            Get
                ' Returns the shared Default instance, so every caller reads and changes the same
                ' settings object.
                Return Global.teszt_vb.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
