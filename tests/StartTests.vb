''' <summary>
''' Job 1: the main window starts with its captions, and the settings go round through the INI
''' file.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainWindowShowsTheInterfaceTextCaptions()
        Dim form As MainForm = OpenMainForm()
        Try
            Assert.IsType(Of WaveformView)(form.TabDraw)
            ' The waveform view sits inside ContentPanel.
            Assert.Same(form.ContentPanel, form.TabDraw.Parent)
            ' Captions come from UiText.Lines by index: 9 for the File menu, 38 for the first
            ' column, 61 for Convert.
            Assert.Equal(UiText.Lines(9), form.FileMenuItem.Text)
            Assert.Equal(UiText.Lines(38), form.FileList.Columns(0).Text)
            Assert.Equal(UiText.Lines(61), form.ButtonConvert.Text)
        Finally
            CloseMainForm()
        End Try
    End Sub

    <Fact>
    Public Sub SettingsWrittenBySaveSettingsAreReadBackByLoadSettings()
        PrepareSettings()
        AppSettings.OutputFolder = Work
        AppSettings.UseSourceFolder = False
        AppSettings.EncodeOptions.Bitrate = 160
        AppSettings.EncodeOptions.IsVbr = True
        AppSettings.ConversionMode = 4
        AppSettings.SaveSettings()
        ' Changing the values in memory after saving means the assertions pass only if
        ' LoadSettings reads them back from the INI file.
        AppSettings.OutputFolder = ""
        AppSettings.EncodeOptions.Bitrate = 0
        AppSettings.EncodeOptions.IsVbr = False
        AppSettings.ConversionMode = 0
        AppSettings.LoadSettings()
        Assert.Equal(Work, AppSettings.OutputFolder)
        Assert.Equal(160, AppSettings.EncodeOptions.Bitrate)
        Assert.True(AppSettings.EncodeOptions.IsVbr)
        Assert.Equal(4, AppSettings.ConversionMode)
    End Sub

    <Fact>
    Public Sub OutputGoesToTheSourceFolderOrTheChosenFolder()
        AppSettings.UseSourceFolder = True
        ' With the source folder chosen, the result is the file's folder with a backslash
        ' appended, even when the path uses "/".
        Assert.Equal(Work & "\", AppSettings.GetOutputFolder(Path.Combine(Work, "a.mp3")))
        AppSettings.UseSourceFolder = False
        AppSettings.OutputFolder = "/music/out/"
        ' A chosen folder is returned exactly as set, with the file's folder ignored.
        Assert.Equal("/music/out/", AppSettings.GetOutputFolder(Path.Combine(Work, "a.mp3")))
    End Sub
End Class
