<HideModuleName()>
Friend Module SettingsAccess
    ''' <summary>
    ''' Returns the shared default instance, so every caller sees the same changes.
    ''' </summary>
    Friend Function GetSettings() As My.MySettings
        Return My.MySettings.Default
    End Function
End Module
