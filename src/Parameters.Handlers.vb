' Keeps the shared AppSettings store in step with the controls of a tabbed settings form. The Load
' handler sets captions from UiText.Lines and copies each stored value into its control. After
' that, each value handler writes its control's value straight back, so edits take effect at once
' and nothing is applied on close. Several toggle handlers also enable or disable dependent
' controls, and the mono and VBR boxes that feed EncodeOptions clear each other. The start button
' checks the encoder path before closing, and a format change is also passed on to MainForm.
Partial Public Class Parameters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because the handlers are wired with Handles, assigning Checked, Text or SelectedIndex here
    ''' can fire their change handlers. Those handlers write the value back to AppSettings and may
    ''' change other controls, so the order of these assignments matters.
    ''' </summary>
    Private Sub LoadLocalizedText(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = UiText.Lines(35)
        SettingsTabControl.TabPages(0).Text = UiText.Lines(90)
        SettingsTabControl.TabPages(1).Text = UiText.Lines(91)
        SettingsTabControl.TabPages(2).Text = UiText.Lines(123)
        SettingsTabControl.TabPages(3).Text = UiText.Lines(92)
        SettingsTabControl.TabPages(4).Text = UiText.Lines(93)
        chkSourceFolder.Text = UiText.Lines(94)
        FileNameLabel.Text = UiText.Lines(95)
        DitherLabel.Text = UiText.Lines(96)
        OutputPathLabel.Text = UiText.Lines(97)
        ThreadCountLabel.Text = UiText.Lines(98)
        VbrModeLabel.Text = UiText.Lines(99)
        chkPrivate.Text = UiText.Lines(100)
        chkCrc.Text = UiText.Lines(101)
        chkCopyright.Text = UiText.Lines(102)
        chkOriginal.Text = UiText.Lines(103)
        chkMp3Vbr.Text = UiText.Lines(104)
        CodecLabel.Text = UiText.Lines(105)
        QualityLabel.Text = UiText.Lines(106)
        ChannelsLabel.Text = UiText.Lines(107)
        SampleRateLabel.Text = UiText.Lines(108)
        BitrateLabel.Text = UiText.Lines(109)
        chkWriteVbrHeader.Text = UiText.Lines(110)
        GainLabel.Text = UiText.Lines(111)
        ChannelMapLabel.Text = UiText.Lines(112)
        CaptionLabel4.Text = UiText.Lines(113)
        OutputGroupBox.Text = UiText.Lines(114)
        MonoMixCheckBox.Text = UiText.Lines(115)
        ContainerLabel.Text = UiText.Lines(116)
        EncoderGroupBox.Text = UiText.Lines(117)
        chkVbrOgg.Text = UiText.Lines(118)
        DepthLabel.Text = UiText.Lines(119)
        ResamplerLabel.Text = UiText.Lines(120)
        CaptionLabel5.Text = UiText.Lines(116)
        StartButton.Text = UiText.Lines(89)
        CaptionLabel3.Text = UiText.Lines(111)
        CaptionLabel2.Text = UiText.Lines(112)
        CaptionLabel1.Text = UiText.Lines(113)
        lamePathTextBox.Text = AppSettings.LamePath
        chkSourceFolder.Checked = AppSettings.UseSourceFolder
        ' CheckedChanged fires only when the value changes, so OnUseSourceFolderChanged doesn't
        ' run when the stored flag matches the box's initial state. This block sets the enabled
        ' state in either case.
        If AppSettings.UseSourceFolder Then
            outputFolderTextBox.Enabled = False
            BrowseButton.Enabled = False
        Else
            outputFolderTextBox.Enabled = True
            BrowseButton.Enabled = True
        End If
        outputFolderTextBox.Text = AppSettings.OutputFolder
        ' SelectedIndex accepts only -1 through the item count minus one. Any other stored value
        ' throws ArgumentOutOfRangeException, and the assignments after it are skipped.
        comboFlac.SelectedIndex = CInt(AppSettings.FlacQuality)
        ' Assigning Text can select a matching list item, and the SelectedIndexChanged that
        ' follows parses the text and stores the same number back into the field.
        ChannelMapComboBox.Text = AppSettings.EncodeOptions.Channels.ToString
        GainComboBox.Text = AppSettings.EncodeOptions.SampleRate.ToString
        ProfileComboBox.Text = AppSettings.EncodeOptions.Bitrate.ToString
        ' Mono is restored before VBR. If both flags are stored True and chkVbrOgg starts
        ' unchecked, mono's handler changes nothing on chkVbrOgg, so IsVbr stays True. The next
        ' line then checks VBR, and its handler unchecks mono and stores IsMono False, leaving VBR
        ' on and mono off.
        MonoMixCheckBox.Checked = AppSettings.EncodeOptions.IsMono
        chkVbrOgg.Checked = AppSettings.EncodeOptions.IsVbr
        ContainerComboBox.Text = AppSettings.EncodeOptions.Level.ToString
        DepthComboBox.Text = AppSettings.EncodeOptions.MinBitrate.ToString
        ResamplerComboBox.Text = AppSettings.EncodeOptions.MaxBitrate.ToString
        ChoiceBox2.Text = CStr(AppSettings.StreamOptions.Channels)
        ChoiceBox1.Text = CStr(AppSettings.StreamOptions.Bitrate)
        ChoiceBox3.Text = CStr(AppSettings.StreamOptions.SampleRate)
        comboMp3Bitrate.Text = AppSettings.OutputOptions.OutBitrate.ToString
        comboMp3Channel.Text = AppSettings.OutputOptions.OutFormat.ToString
        ' These options are stored as integers, and any nonzero value counts as checked. The
        ' checkbox handlers store CInt(Boolean), which is -1 for True, while OnMp3VbrToggled
        ' stores 1. Both read back as checked.
        chkPrivate.Checked = AppSettings.OutputOptions.OutChannels <> 0
        chkCrc.Checked = AppSettings.OutputOptions.OutQuality <> 0
        chkCopyright.Checked = AppSettings.OutputOptions.OutGain <> 0
        chkOriginal.Checked = AppSettings.OutputOptions.OutStartTime <> 0
        chkMp3Vbr.Checked = AppSettings.OutputOptions.OutEndTime <> 0
        comboMp3Method.Text = AppSettings.OutputOptions.OutExtension
        QualityComboBox.Text = AppSettings.OutputOptions.FallbackBitrate.ToString
        ChannelsComboBox.Text = AppSettings.OutputOptions.OutNamePattern
        SampleRateComboBox.Text = AppSettings.OutputOptions.OutFolderPattern
        BitrateComboBox.Text = AppSettings.OutputOptions.OutSampleRate.ToString
        chkWriteVbrHeader.Checked = AppSettings.OutputOptions.OutDelay <> 0
        ' The same range rule as the FLAC quality index applies here. OnOutputFormatChanged also passes
        ' this value on to MainForm.ComboFormat.
        comboFormat.SelectedIndex = AppSettings.ConversionMode
    End Sub

    ''' <summary>
    ''' The index is stored as is, so -1 is saved when the selection is cleared, and Load feeds it
    ''' back into the same control.
    ''' </summary>
    Private Sub OnFlacQualityChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboFlac.SelectedIndexChanged
        AppSettings.FlacQuality = comboFlac.SelectedIndex
    End Sub

    ''' <summary>
    ''' Checking mono unchecks chkVbrOgg, whose handler stores IsVbr False. Of the four
    ''' EncodeOptions boxes, only ContainerComboBox (Level) stays editable. Unchecking disables that
    ''' box and re-enables ProfileComboBox only when VBR is also off.
    ''' </summary>
    Private Sub OnOggMonoToggled(ByVal sender As Object, ByVal e As System.EventArgs) Handles MonoMixCheckBox.CheckedChanged
        AppSettings.EncodeOptions.IsMono = MonoMixCheckBox.Checked
        If MonoMixCheckBox.Checked Then
            chkVbrOgg.Checked = False
            DepthComboBox.Enabled = False
            ResamplerComboBox.Enabled = False
            ContainerComboBox.Enabled = True
            ProfileComboBox.Enabled = False
        Else
            ContainerComboBox.Enabled = False
            If Not MonoMixCheckBox.Checked And Not chkVbrOgg.Checked Then
                ProfileComboBox.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' With VBR on, the minimum and maximum bitrate boxes are editable and the level and fixed
    ''' bitrate boxes are not.
    ''' </summary>
    Private Sub OnOggVbrToggled(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVbrOgg.CheckedChanged
        AppSettings.EncodeOptions.IsVbr = chkVbrOgg.Checked
        If chkVbrOgg.Checked Then
            ' IsVbr is stored before mono is cleared, so the mono handler triggered here already
            ' sees chkVbrOgg checked and doesn't re-enable ProfileComboBox.
            MonoMixCheckBox.Checked = False
            DepthComboBox.Enabled = True
            ResamplerComboBox.Enabled = True
            ContainerComboBox.Enabled = False
            ProfileComboBox.Enabled = False
        Else
            DepthComboBox.Enabled = False
            ResamplerComboBox.Enabled = False
            ' ProfileComboBox comes back only when mono is off, because mono keeps it disabled.
            If Not MonoMixCheckBox.Checked Then
                ProfileComboBox.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' EncoderFound is read after CheckEncoder runs on the encoder path. When it is False, the user is
    ''' warned and a path read from the INI file replaces the path, which is then tried once more.
    ''' An empty INI value skips the retry. The form closes in every case, whatever the second
    ''' attempt leaves in EncoderFound.
    ''' </summary>
    Private Sub OnSaveAndClose(ByVal sender As Object, ByVal e As EventArgs) Handles StartButton.Click
        Dim configurator As New DefaultMp3Configurator
        ' The result comes back only through AppSettings.EncoderFound, not as a return value.
        configurator.CheckEncoder(lamePathTextBox.Text)
        If Not AppSettings.EncoderFound Then
            MsgBox(UiText.Lines(39), MsgBoxStyle.Exclamation, Application.ProductName)
            Dim strEncoderPath As String
            ' Both arguments to ReadIniString come from UiText.Lines rather than from literals.
            strEncoderPath = IniFile.ReadIniString(UiText.Lines(40), UiText.Lines(41))
            If strEncoderPath <> String.Empty Then
                lamePathTextBox.Text = strEncoderPath
                ' The fallback path goes into both the text box and LamePath, so the second check
                ' and later reads of LamePath use it.
                AppSettings.LamePath = strEncoderPath
                configurator.CheckEncoder(lamePathTextBox.Text)
            End If
        End If
        configurator = Nothing
        Close()
    End Sub

    ''' <summary>
    ''' CInt throws InvalidCastException on non-numeric text. This handler runs on each selection
    ''' change and when Load assigns Text, so every list item must parse as an integer. The same
    ''' holds for the other CInt-based handlers below.
    ''' </summary>
    Private Sub OnOggSampleRateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles GainComboBox.SelectedIndexChanged
        AppSettings.EncodeOptions.SampleRate = CInt(GainComboBox.Text)
    End Sub

    Private Sub OnOggChannelsChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChannelMapComboBox.SelectedIndexChanged
        AppSettings.EncodeOptions.Channels = CInt(ChannelMapComboBox.Text)
    End Sub

    Private Sub OnOggBitrateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileComboBox.SelectedIndexChanged
        AppSettings.EncodeOptions.Bitrate = CInt(ProfileComboBox.Text)
    End Sub

    Private Sub OnOggQualityChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ContainerComboBox.SelectedIndexChanged
        AppSettings.EncodeOptions.Level = CInt(ContainerComboBox.Text)
    End Sub

    Private Sub OnOggMinBitrateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DepthComboBox.SelectedIndexChanged
        AppSettings.EncodeOptions.MinBitrate = CInt(DepthComboBox.Text)
    End Sub

    Private Sub OnOggMaxBitrateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ResamplerComboBox.SelectedIndexChanged
        AppSettings.EncodeOptions.MaxBitrate = CInt(ResamplerComboBox.Text)
    End Sub

    ''' <summary>
    ''' Checking enables the six controls that feed the other VBR-related OutputOptions fields.
    ''' Unchecking disables them but leaves their stored values in AppSettings as they were.
    ''' </summary>
    Private Sub OnMp3VbrToggled(ByVal sender As Object, ByVal e As EventArgs) Handles chkMp3Vbr.CheckedChanged
        If chkMp3Vbr.Checked Then
            AppSettings.OutputOptions.OutEndTime = 1
            comboMp3Method.Enabled = True
            QualityComboBox.Enabled = True
            ChannelsComboBox.Enabled = True
            SampleRateComboBox.Enabled = True
            BitrateComboBox.Enabled = True
            chkWriteVbrHeader.Enabled = True
        Else
            AppSettings.OutputOptions.OutEndTime = 0
            comboMp3Method.Enabled = False
            QualityComboBox.Enabled = False
            ChannelsComboBox.Enabled = False
            SampleRateComboBox.Enabled = False
            BitrateComboBox.Enabled = False
            chkWriteVbrHeader.Enabled = False
        End If
    End Sub

    Private Sub OnMp3BitrateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles comboMp3Bitrate.SelectedIndexChanged
        AppSettings.OutputOptions.OutBitrate = CInt(comboMp3Bitrate.Text)
    End Sub

    Private Sub OnChannelModeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles comboMp3Channel.SelectedIndexChanged
        AppSettings.OutputOptions.OutFormat = comboMp3Channel.Text
    End Sub

    Private Sub OnPrivateFlagChecked(ByVal sender As Object, ByVal e As EventArgs) Handles chkPrivate.CheckedChanged
        AppSettings.OutputOptions.OutChannels = CInt(chkPrivate.Checked)
    End Sub

    Private Sub OnCrcChecked(ByVal sender As Object, ByVal e As EventArgs) Handles chkCrc.CheckedChanged
        AppSettings.OutputOptions.OutQuality = CInt(chkCrc.Checked)
    End Sub

    Private Sub OnCopyrightFlagChecked(ByVal sender As Object, ByVal e As EventArgs) Handles chkCopyright.CheckedChanged
        AppSettings.OutputOptions.OutGain = CInt(chkCopyright.Checked)
    End Sub

    Private Sub OnOriginalFlagChecked(ByVal sender As Object, ByVal e As EventArgs) Handles chkOriginal.CheckedChanged
        AppSettings.OutputOptions.OutStartTime = CInt(chkOriginal.Checked)
    End Sub

    Private Sub OnVbrMethodChanged(ByVal sender As Object, ByVal e As EventArgs) Handles comboMp3Method.SelectedIndexChanged
        AppSettings.OutputOptions.OutExtension = comboMp3Method.Text
    End Sub

    Private Sub OnMp3MaxBitrateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles QualityComboBox.SelectedIndexChanged
        AppSettings.OutputOptions.FallbackBitrate = CInt(QualityComboBox.Text)
    End Sub

    Private Sub OnMp3QualityChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChannelsComboBox.SelectedIndexChanged
        ' This field and OutFolderPattern are stored as raw strings, so any text is accepted,
        ' unlike the fields parsed with CInt.
        AppSettings.OutputOptions.OutNamePattern = ChannelsComboBox.Text
    End Sub

    Private Sub OnVbrQualityChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SampleRateComboBox.SelectedIndexChanged
        AppSettings.OutputOptions.OutFolderPattern = SampleRateComboBox.Text
    End Sub

    Private Sub OnMp3SampleRateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BitrateComboBox.SelectedIndexChanged
        AppSettings.OutputOptions.OutSampleRate = CInt(BitrateComboBox.Text)
    End Sub

    Private Sub OnVbrHeaderChecked(ByVal sender As Object, ByVal e As EventArgs) Handles chkWriteVbrHeader.CheckedChanged
        AppSettings.OutputOptions.OutDelay = CInt(chkWriteVbrHeader.Checked)
    End Sub

    ''' <summary>
    ''' The same index also selects the format in MainForm.ComboFormat, so it must be valid for both
    ''' controls.
    ''' </summary>
    Private Sub OnOutputFormatChanged(ByVal sender As Object, ByVal e As EventArgs) Handles comboFormat.SelectedIndexChanged
        AppSettings.ConversionMode = comboFormat.SelectedIndex
        ' My.Forms.MainForm is the default instance, which My.Forms creates on first access if it
        ' doesn't exist yet. Setting its SelectedIndex also raises that control's
        ' SelectedIndexChanged.
        My.Forms.MainForm.ComboFormat.SelectedIndex = AppSettings.ConversionMode
    End Sub

    Private Sub OnBrowseFolderClicked(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseButton.Click
        ' Any exception from the dialog or the settings calls is caught and ignored, so whatever
        ' was stored before the failing step stays in place.
        Try
            ' The dialog result isn't checked, and Cancel leaves SelectedPath as it was. After an
            ' earlier choice, that same folder is therefore applied again, and only an empty path
            ' skips the update.
            FolderDialog.ShowDialog()
            If FolderDialog.SelectedPath <> String.Empty Then
                AppSettings.OutputFolder = FolderDialog.SelectedPath
                AppSettings.AppendBackslash(AppSettings.OutputFolder)
                ' The text box is filled after AppendBackslash, so it shows OutputFolder as that
                ' call leaves it.
                outputFolderTextBox.Text = AppSettings.OutputFolder
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnUseSourceFolderChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSourceFolder.CheckedChanged
        AppSettings.UseSourceFolder = chkSourceFolder.Checked
        ' This is the same rule as in Load: while the source folder is used, the output folder
        ' can't be typed in or browsed to.
        If AppSettings.UseSourceFolder Then
            outputFolderTextBox.Enabled = False
            BrowseButton.Enabled = False
        Else
            outputFolderTextBox.Enabled = True
            BrowseButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' These are the same steps as OnBrowseFolderClicked, and both handlers update OutputFolder
    ''' and outputFolderTextBox.
    ''' </summary>
    Private Sub OnBrowseOutputFolderClicked(ByVal sender As Object, ByVal e As EventArgs) Handles ActionButton.Click
        Try
            FolderDialog.ShowDialog()
            If FolderDialog.SelectedPath <> String.Empty Then
                AppSettings.OutputFolder = FolderDialog.SelectedPath
                AppSettings.AppendBackslash(AppSettings.OutputFolder)
                outputFolderTextBox.Text = AppSettings.OutputFolder
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnWmaSampleRateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChoiceBox3.SelectedIndexChanged
        ' Load fills these boxes with CStr, and the values come back here through CInt, so a
        ' non-numeric item throws InvalidCastException.
        AppSettings.StreamOptions.SampleRate = CInt(ChoiceBox3.Text)
    End Sub

    Private Sub OnWmaChannelsChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChoiceBox2.SelectedIndexChanged
        AppSettings.StreamOptions.Channels = CInt(ChoiceBox2.Text)
    End Sub

    Private Sub OnWmaBitrateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChoiceBox1.SelectedIndexChanged
        AppSettings.StreamOptions.Bitrate = CInt(ChoiceBox1.Text)
    End Sub

End Class
