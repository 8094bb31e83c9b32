''' <summary>
''' Jobs 10 and 11: the options dialog and its encoder check, then check all, uncheck all, clear
''' the list and About from the main window.
''' </summary>
Public Class OptionsTests
    ''' <summary>
    ''' Runs check against the modal dialog from a timer inside its message loop, then closes it.
    ''' </summary>
    Private Shared Sub WhileShown(ByVal dialog As Func(Of Form), ByVal check As Action)
        ' The timer polls every 100 ms and must be started before the caller's click opens the
        ' modal dialog, because ShowDialog blocks that click and the Tick then runs inside the
        ' dialog's own message loop.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' Ticks that come before the dialog is visible do nothing, and the
                               ' timer keeps running until it is. The dialog is read through the
                               ' function on each tick, so the current default form instance is
                               ' used.
                               If Not dialog().Visible Then Exit Sub
                               ' Stopping the timer first means check runs only once, even if it
                               ' takes longer than the interval or pumps messages itself.
                               t.Stop()
                               Try
                                   check()
                               Finally
                                   ' The dialog is closed even when check throws, so ShowDialog
                                   ' returns and the test fails instead of hanging. Check may
                                   ' already have closed it, as StartButton does, hence the
                                   ' Visible test.
                                   If dialog().Visible Then dialog().Close()
                               End Try
                           End Sub
        t.Start()
    End Sub

    <Fact>
    Public Sub OptionsDialogShowsTheSettingsAndAcceptsLame()
        Dim form As MainForm = OpenMainForm()
        Try
            ' An empty path and EncoderFound set to False mean only the dialog's own probe can
            ' make the later assertions pass.
            AppSettings.LamePath = ""
            AppSettings.EncoderFound = False
            AppSettings.UseSourceFolder = True
            Dim shown As String = Nothing
            WhileShown(Function() Free_M4A_Audio_Converter.My.Forms.Parameters, Sub()
                                                                                     Dim p As Parameters = Free_M4A_Audio_Converter.My.Forms.Parameters
                                                                                     ' Three readings are packed into one string so a
                                                                                     ' single assertion can compare them after the modal
                                                                                     ' call returns: "|True|False" is an empty path,
                                                                                     ' source folder checked and the folder box disabled.
                                                                                     shown = p.lamePathTextBox.Text & "|" & p.chkSourceFolder.Checked & "|" & p.outputFolderTextBox.Enabled
                                                                                     p.lamePathTextBox.Text = "/usr/bin/lame"
                                                                                     ' Pressing Start with the typed path runs the
                                                                                     ' encoder check that sets EncoderFound and stores
                                                                                     ' the path, and it closes the dialog.
                                                                                     p.StartButton.PerformClick()
                                                                                 End Sub)
            ' PerformClick returns only after the dialog has closed, so the assertions below see
            ' what the timer set.
            form.OptionsButton.PerformClick()
            Assert.Equal("|True|False", shown)
            Assert.True(AppSettings.EncoderFound)
            Assert.Equal("/usr/bin/lame", AppSettings.LamePath)
            ' The dialog is opened again and shows the settings as they are now.
            AppSettings.LamePath = "/usr/bin/lame-other"
            ' A second opening shows the setting as changed in memory since the last close, not a
            ' cached text.
            WhileShown(Function() Free_M4A_Audio_Converter.My.Forms.Parameters, Sub() shown = Free_M4A_Audio_Converter.My.Forms.Parameters.lamePathTextBox.Text)
            form.OptionsButton.PerformClick()
            Assert.Equal("/usr/bin/lame-other", shown)
        Finally
            CloseMainForm()
        End Try
    End Sub

    <Fact>
    Public Sub EncoderProbeAcceptsLameAndRefusesATextFile()
        Dim textFile As String = Path.Combine(Work, "encoder.txt")
        File.WriteAllText(textFile, "not an encoder")
        Dim configurator As New DefaultMp3Configurator
        ' CheckEncoder keeps the flag and the path together: an accepted file sets both, and a
        ' refused one sets the flag False and empties the path.
        configurator.CheckEncoder("/usr/bin/lame")
        Assert.True(AppSettings.EncoderFound)
        Assert.Equal("/usr/bin/lame", AppSettings.LamePath)
        configurator.CheckEncoder(textFile)
        Assert.False(AppSettings.EncoderFound)
        Assert.Equal("", AppSettings.LamePath)
    End Sub

    <Fact>
    Public Sub MonoAndVbrExcludeEachOtherAndSourceFolderDisablesTheFolderChoice()
        PrepareSettings()
        Using p As New Parameters
            p.Show()
            ' Pending messages are processed after Show, so the form is fully shown before its
            ' checkboxes are changed.
            Application.DoEvents()
            p.MonoMixCheckBox.Checked = True
            ' The two boxes exclude each other: checking VBR unchecks mono, and each change is
            ' written straight to EncodeOptions.
            p.chkVbrOgg.Checked = True
            Assert.False(p.MonoMixCheckBox.Checked)
            Assert.True(AppSettings.EncodeOptions.IsVbr)
            Assert.False(AppSettings.EncodeOptions.IsMono)
            p.MonoMixCheckBox.Checked = True
            Assert.False(p.chkVbrOgg.Checked)
            Assert.True(AppSettings.EncodeOptions.IsMono)
            ' The source folder box switches the output folder box and the Browse button together,
            ' enabled when unchecked and disabled when checked.
            p.chkSourceFolder.Checked = False
            Assert.True(p.outputFolderTextBox.Enabled And p.BrowseButton.Enabled)
            p.chkSourceFolder.Checked = True
            Assert.False(p.outputFolderTextBox.Enabled Or p.BrowseButton.Enabled)
            Assert.True(AppSettings.UseSourceFolder)
        End Using
    End Sub

    <Fact>
    Public Sub CheckAllUncheckAllAndClearTheList()
        Dim form As MainForm = OpenMainForm()
        Try
            form.AddFiles(New String() {Tone("list1.mp3", 2, "-c:a libmp3lame"), Tone("list2.mp3", 2, "-c:a libmp3lame")})
            ' As the counts show, MenuDonate unchecks every row here and MenuWebsite checks every
            ' row again.
            form.MenuDonate.PerformClick()
            Assert.Equal(0, form.FileList.CheckedItems.Count)
            form.MenuWebsite.PerformClick()
            Assert.Equal(2, form.FileList.CheckedItems.Count)
            ' Clear empties both the rows and AppSettings.FileList, whose entries share the rows'
            ' indices.
            form.ClearListButton.PerformClick()
            Assert.Equal(0, form.FileList.Items.Count)
            Assert.Equal(0, AppSettings.FileList.Count)
        Finally
            CloseMainForm()
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsTheAssemblyVersion()
        Dim form As MainForm = OpenMainForm()
        Try
            Dim version As String = Nothing
            WhileShown(Function() Free_M4A_Audio_Converter.My.Forms.About, Sub() version = Free_M4A_Audio_Converter.My.Forms.About.Label6.Text)
            form.AboutMenuItem.PerformClick()
            Assert.Equal("Version " & GetType(MainForm).Assembly.GetName().Version.ToString(3), version)
        Finally
            CloseMainForm()
        End Try
    End Sub

    <Fact>
    Public Sub ReadIniValueReadsTheKeyAndKeepsIt()
        PrepareSettings()
        IniFile.WriteIniString("ReadTest", "Key", "Value")
        ' ReadIniValue must leave the key in the file, since ReadIniString still finds the same
        ' value after it.
        Assert.Equal("Value", IniFile.ReadIniValue("ReadTest", "Key"))
        Assert.Equal("Value", IniFile.ReadIniString("ReadTest", "Key"))
    End Sub

    <Fact>
    Public Sub PinnedAddressIsTheWholeAddress()
        Dim data As Byte() = {7, 8}
        ' Pinning fixes the array's address for as long as the handle lives. ToInt64 compares the
        ' full 64-bit value.
        Dim handle As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(data, Runtime.InteropServices.GCHandleType.Pinned)
        Try
            Assert.Equal(handle.AddrOfPinnedObject().ToInt64(), AppSettings.GetPinnedAddress(data))
        Finally
            ' Freeing the handle unpins the array.
            handle.Free()
        End Try
    End Sub

    <Fact>
    Public Sub SupportLinkGivesTheMailClientOneMailScheme()
        ' A stand-in xdg-open first on the path writes down the address it is given.
        Dim bin As String = Directory.CreateDirectory(Path.Combine(Work, "bin")).FullName
        Dim opened As String = Path.Combine(Work, "opened.txt")
        ' The script writes its first argument to the opened file. The quotes keep a path with
        ' spaces as one word.
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & opened & """" & vbLf)
        ' The script must be executable before PATH lookup will run it.
        Process.Start("chmod", "+x """ & Path.Combine(bin, "xdg-open") & """").WaitForExit()
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        ' Putting bin first on PATH makes this script win over any other xdg-open.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        Try
            Using about As New About
                about.Show()
                Application.DoEvents()
                ' The private click handler is called through reflection with LinkLabel2's first
                ' link, just as a real click would.
                GetType(About).GetMethod("LinkLabel2_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(about, New Object() {about.LinkLabel2, New LinkLabelLinkClickedEventArgs(about.LinkLabel2.Links(0))})
            End Using
            ' The launch may finish after the handler returns, so the file is polled. Waiting for
            ' "?" means the query part has been written, not just the start.
            Assert.True(WaitFor(Function() File.Exists(opened) AndAlso File.ReadAllText(opened).Contains("?"), 10))
            ' The argument must begin with a single mailto: scheme directly before the address and
            ' its query.
            Assert.StartsWith("mailto:support@audiotools.example?", File.ReadAllText(opened))
        Finally
            ' Restoring PATH in Finally keeps later tests from running the script.
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try
    End Sub
End Class
