Namespace My
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Free_M4A_Audio_Converter.My.MySettings
            Get
                Return Global.Free_M4A_Audio_Converter.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
