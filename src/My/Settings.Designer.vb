Namespace My
    <HideModuleName()>
    Friend Module MySettingsProperty
        ''' <summary>
        ''' Returns the shared default instance, so every caller sees the same changes.
        ''' </summary>
        Friend ReadOnly Property Settings() As My.MySettings
            Get
                Return My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
