Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        ''' <summary>
        ''' Each read returns MySettings.Default, so every My.Settings caller reaches that one
        ''' settings object.
        ''' </summary>
        Friend ReadOnly Property Settings() As Global.OECUSTSMRY.My.MySettings
            Get
                Return Global.OECUSTSMRY.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
