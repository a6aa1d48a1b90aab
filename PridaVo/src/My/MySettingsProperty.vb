Namespace My

    ''' <summary>
    ''' My.Settings.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.PridaVo.My.MySettings
            Get
                Return Global.PridaVo.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
