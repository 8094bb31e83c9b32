''' <summary>
''' Jobs 6, 7 and 8: the output choice, conversions started from the main window, and cancel.
''' Outputs land next to the source (UseSourceFolder), each source copied into its own folder.
''' </summary>
Public Class ConversionTests
    Private Shared Function Mp3() As String
        Return Tone("convtag.mp3", 6, "-c:a libmp3lame -write_id3v1 1 -metadata title=Tmp3 -metadata genre=Rock")
    End Function

    Private Shared Function Open() As MainForm
        Dim form As MainForm = OpenMainForm()
        ' Outputs must land in the source's own folder, because ConvertRow finds the new file by
        ' comparing that folder's listing before and after the conversion.
        AppSettings.UseSourceFolder = True
        ' This runs before any test picks an MP3 mode, and converter.toMP3 writes nothing unless
        ' an encoder was accepted; the refusal test turns AppSettings.EncoderFound off by hand
        ' instead.
        Call New DefaultMp3Configurator().CheckEncoder("/usr/bin/lame")
        Return form
    End Function

    ' Closes the window in mode 0, so the next start (other tests) reads the default mode back.
    Private Shared Sub Close(ByVal form As MainForm)
        form.ComboFormat.SelectedIndex = 0
        CloseMainForm()
    End Sub

    ' Copies the sample into a new folder and adds it to the list; returns its row.
    Private Shared Function AddCopy(ByVal form As MainForm, ByVal source As String) As ListViewItem
        ' A new folder for every copy means the folder listing in ConvertRow can show only the
        ' source and this row's outputs, whatever other tests left in Work.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Work, Guid.NewGuid().ToString("N"))).FullName
        Dim copy As String = Path.Combine(folder, Path.GetFileName(source))
        File.Copy(source, copy)
        form.AddFiles({copy})
        ' AddFiles appends, so the newest row is the last item; its Index is then used as the
        ' AppSettings.FileList index for the same file.
        Return form.FileList.Items(form.FileList.Items.Count - 1)
    End Function

    ''' <summary>
    ''' Selects the row (markers from startSec to endSec when given) and starts File > Convert
    ''' selected; returns the output path once the controls are back.
    ''' </summary>
    Private Shared Function ConvertRow(ByVal form As MainForm, ByVal row As ListViewItem, ByVal ext As String, Optional ByVal startSec As Double = -1, Optional ByVal endSec As Double = -1) As String
        Dim folder As String = Path.GetDirectoryName(AppSettings.FileList(row.Index).FileName)
        ' The listing is taken before anything starts, so a file the conversion makes is the only
        ' difference afterwards, even when an earlier output sits in the same folder.
        Dim before() As String = Directory.GetFiles(folder)
        row.Selected = True
        ' Lets the window handle the selection before the markers are set and the conversion
        ' starts.
        Application.DoEvents()
        Dim sf As soundfiles = AppSettings.FileList(row.Index)
        ' The default -1 leaves the markers alone; otherwise the player position is moved to each
        ' time and stored as start, then as end, so 2 and 4 keep two seconds.
        If startSec >= 0 Then
            sf.mCurrentPosPlayer = startSec
            sf.setStartToCurrentPos()
            sf.mCurrentPosPlayer = endSec
            sf.setEndToCurrentPos()
        End If
        form.MenuLicense.PerformClick()
        ' Both must hold: the controls back on screen and this file's converting flag cleared.
        Assert.True(WaitFor(Function() form.ButtonConvert.Visible AndAlso Not sf.mCONVERTING, 60))
        ' converter.run raises Progress(100) only after the .part file has been renamed to the
        ' target, so a failed or cancelled run never shows 100%.
        Assert.Equal("100%", form.ProgressLabel.Text)
        Dim made() As String = Directory.GetFiles(folder).Except(before).ToArray()
        ' The .part file is either renamed or deleted before the call returns, so exactly one new
        ' file means one finished output and no leftover.
        Assert.Single(made)
        ' ext may carry the numbered name, such as " (1).m4a", when the output would clash with
        ' the source.
        Assert.EndsWith(ext, made(0))
        Return made(0)
    End Function

    ' Closes each message box it finds open (MsgBox waits for it) until disposed.
    Private Shared Function AnswerMessages() As Timer
        ' A Windows Forms timer ticks on the UI thread, and the modal loop of a message box still
        ' dispatches its ticks, so the handler can close the box that blocks the click; disposing
        ' it at the end of Using stops it.
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   If Not TypeOf f Is MainForm AndAlso f.Visible AndAlso f.Modal Then f.Close()
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    <Fact>
    Public Sub ModeItemsCheckOneItemSetTheCaptionAndRefuseMp3WithoutEncoder()
        Dim form As MainForm = Open()
        Try
            ' Both arrays are indexed by mode: the menu item that selects it and the UiText line
            ' the convert button shows for it.
            Dim items() As ToolStripMenuItem = {form.MenuFile, form.MenuOpen, form.MenuSaveAs, form.MenuFormat3, form.MenuFormat4, form.MenuFormat5}
            Dim captions() As Integer = {61, 57, 59, 58, 60, 124}
            ' Counting down leaves mode 0 as the last one chosen, and after each click exactly one
            ' item may be checked.
            For mode As Integer = 5 To 0 Step -1
                items(mode).PerformClick()
                Assert.Equal(mode, AppSettings.ConversionMode)
                Assert.Equal(mode, form.ComboFormat.SelectedIndex)
                Assert.Equal(UiText.Lines(captions(mode)), form.ButtonConvert.Text)
                Assert.Equal({mode}, Enumerable.Range(0, 6).Where(Function(i) items(i).Checked))
            Next
            ' The binding also runs the other way: choosing in the combo box checks the matching
            ' menu item.
            form.ComboFormat.SelectedIndex = 2
            Assert.True(form.MenuSaveAs.Checked)
            AppSettings.EncoderFound = False
            ' Without an encoder, choosing mode 1 shows a message box; the assertions below expect
            ' the mode to fall back to 0 with its caption and check mark.
            Using AnswerMessages()
                form.MenuOpen.PerformClick()
            End Using
            Assert.Equal(0, AppSettings.ConversionMode)
            Assert.Equal(0, form.ComboFormat.SelectedIndex)
            Assert.Equal(UiText.Lines(61), form.ButtonConvert.Text)
            Assert.Equal({0}, Enumerable.Range(0, 6).Where(Function(i) items(i).Checked))
        Finally
            Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub EachModeConvertsTheSelectedFileWithItsTags()
        Dim form As MainForm = Open()
        Try
            ' Indexed by mode; modes 0 and 1 both give MP3 here, because mode 0 keeps the format
            ' of this MP3 source.
            Dim exts() As String = {".mp3", ".mp3", ".wav", ".ogg", ".flac", ".wma"}
            Dim codecs() As String = {"mp3", "mp3", "pcm_s16le", "vorbis", "flac", "wmav2"}
            For mode As Integer = 0 To 5
                form.ComboFormat.SelectedIndex = mode
                Dim row As ListViewItem = AddCopy(form, Mp3())
                Dim output As String = ConvertRow(form, row, exts(mode))
                ' With nw=1:nk=1, ffprobe prints each value on its own line, so the codec name and
                ' the unchanged 44100 Hz of the tone come back joined by a line feed.
                Assert.Equal(codecs(mode) & vbLf & "44100", Probe(output, "stream=codec_name,sample_rate"))
                ' The tone is 6 seconds; the range allows for encoder padding.
                Assert.InRange(Val(Probe(output, "format=duration")), 5.8, 6.3)
                ' The program writes tags to MP3 (ID3v1), OGG and WMA; mode 0 copies the frames only.
                If mode = 1 Or mode = 3 Or mode = 5 Then Assert.Contains("Tmp3", Probe(output, "format_tags=title:stream_tags=title"))
            Next
            ' Mode 0 keeps the source format: the whole .m4a is copied, an .ac3 is cut to frames.
            form.ComboFormat.SelectedIndex = 0
            Dim m4a As String = Tone("convwhole.m4a", 4, "-c:a aac")
            ' Equal bytes prove a whole copy; the " (1)" is there because the output lands next to
            ' a source of the same name.
            Assert.Equal(File.ReadAllBytes(m4a), File.ReadAllBytes(ConvertRow(form, AddCopy(form, m4a), " (1).m4a")))
            Dim ac3 As String = ConvertRow(form, AddCopy(form, Tone("frames.ac3", 4, "-c:a ac3")), " (1).ac3")
            Assert.Equal("ac3", Probe(ac3, "stream=codec_name"))
        Finally
            Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub MarkersCutTheOutputAndASecondOutputGetsANumberedName()
        Dim form As MainForm = Open()
        Try
            form.ComboFormat.SelectedIndex = 2
            Dim row As ListViewItem = AddCopy(form, Tone("marked.m4a", 6, "-c:a aac"))
            Dim first As String = ConvertRow(form, row, "marked.wav", 2, 4)
            ' Before the second run, the folder already holds the first output, so the second one
            ' takes the next number and is the only new file.
            Dim second As String = ConvertRow(form, row, "marked (1).wav", 2, 4)
            For Each output As String In {first, second}
                Assert.InRange(Val(Probe(output, "format=duration")), 1.9, 2.2)
            Next
        Finally
            Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub ConvertButtonRunsEveryCheckedRowAndUnchecksEach()
        Dim form As MainForm = Open()
        Try
            ' Mode 4 writes FLAC, as in the extension table of the mode test.
            form.ComboFormat.SelectedIndex = 4
            Dim rows() As ListViewItem = {AddCopy(form, Mp3()), AddCopy(form, Mp3()), AddCopy(form, Mp3())}
            rows(1).Checked = False
            ' This presses the button part of the split button, not its drop-down.
            form.ButtonConvert.PerformButtonClick()
            Assert.False(form.MainToolStrip.Enabled)
            ' The last checked row is unchecked once its turn is done, so this waits for the whole
            ' batch.
            Assert.True(WaitFor(Function() Not rows(2).Checked AndAlso form.ButtonConvert.Visible, 60))
            Assert.True(form.MainToolStrip.Enabled)
            Assert.False(rows(0).Checked)
            For i As Integer = 0 To 2
                ' Only the checked rows 0 and 2 get an output, named like their source with .flac.
                Assert.Equal(i <> 1, File.Exists(Path.ChangeExtension(AppSettings.FileList(rows(i).Index).FileName, ".flac")))
            Next
        Finally
            Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub CancelStopsTheConversionLeavesNoOutputAndGivesTheControlsBack()
        Dim form As MainForm = Open()
        Try
            form.ComboFormat.SelectedIndex = 3
            ' Ten minutes at 64 kbps keeps the conversion running long enough to cancel it in the
            ' middle.
            Dim row As ListViewItem = AddCopy(form, Tone("long.mp3", 600, "-c:a libmp3lame -b:a 64k"))
            Dim sf As soundfiles = AppSettings.FileList(row.Index)
            Dim folder As String = Path.GetDirectoryName(sf.FileName)
            row.Selected = True
            form.MenuLicense.PerformClick()
            Assert.True(form.ButtonCancel.Visible And form.ViewMenuItem.Enabled)
            Assert.False(form.ButtonConvert.Visible Or form.BrowseButton.Enabled Or form.MainToolStrip.Enabled)
            Assert.True(WaitFor(Function() sf.ConverterCurValue >= 60, 60))
            form.ButtonCancel.PerformClick()
            Assert.True(WaitFor(Function() form.ButtonConvert.Visible, 20))
            Assert.False(form.ButtonCancel.Visible Or form.ViewMenuItem.Enabled)
            Assert.True(form.BrowseButton.Enabled And form.MainToolStrip.Enabled)
            ' The cancelled row keeps its check mark.
            Assert.True(row.Checked)
            Threading.Thread.Sleep(500)
            ' After half a second, the folder holds only the source: the cancelled run deleted its
            ' .part file and made no output.
            Assert.Equal({sf.FileName}, Directory.GetFiles(folder))
        Finally
            Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub FlvWithoutAudioLeavesNoFileOpen()
        Dim file As String = Sample("noaudio.flv", "-f lavfi -i testsrc=size=64x48:rate=5 -t 1 -c:v flv1")
        Dim output As String = Path.Combine(Work, "video-out.aac")
        Dim other As String = Tone("notflv.mp3", 1)
        Dim otherOutput As String = Path.Combine(Work, "notflv-out.aac")
        Assert.Equal(-1, New FlvDemuxer().convert(file, output, ""))
        Assert.Equal(-2, New FlvDemuxer().convert(other, otherOutput, ""))
        For Each used As String In {file, output, other, otherOutput}
            ' Opening with FileShare.None throws while any handle on the file is still open,
            ' including after the -1 (no audio) and -2 (not FLV) results.
            IO.File.Open(used, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
        Next
    End Sub

    <Fact>
    Public Sub Mp4ToAdtsKeepsEveryFrameAndTheStreamRateAndChannels()
        ' A 48 kHz mono tone differs from the 44100 Hz default, so the ADTS output shows whether
        ' it takes its rate and channels from the stream.
        Dim m4a As String = Tone("adts48.m4a", 5, "-ar 48000 -ac 1 -c:a aac")
        Dim output As String = Path.Combine(Work, "adts48.aac")
        Assert.Equal(0, New Mp4Demuxer().convert(m4a, output))
        Assert.Equal("48000" & vbLf & "1", Probe(output, "stream=sample_rate,channels"))
        ' The count of source frames must equal the packets counted in the output: every frame
        ' kept.
        Assert.Equal(Probe(m4a, "stream=nb_frames"), Probe(output, "stream=nb_read_packets -count_packets"))
    End Sub

    <Fact>
    Public Sub MarkersOnOneFrameConvertThatFrame()
        Dim form As MainForm = Open()
        Try
            form.ComboFormat.SelectedIndex = 0
            Dim row As ListViewItem = AddCopy(form, Tone("oneframe.m4a", 4, "-c:a aac"))
            ' Start and end on the same position select one frame; with markers, mode 0 writes
            ' ADTS .aac instead of copying the .m4a.
            Dim output As String = ConvertRow(form, row, ".aac", 2, 2)
            ' One ADTS header and the frame (its table size counts one byte more).
            Dim sf As soundfiles = AppSettings.FileList(row.Index)
            ' For example, a table size of 300 gives 306 bytes: the 7-byte ADTS header plus a
            ' 299-byte frame.
            Assert.Equal(6 + sf.myDemuxer.demuxer.GetSample(sf.xStartSample), New FileInfo(output).Length)
        Finally
            Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub PlayingDuringAConversionLeavesItsSourceStreamAlone()
        Dim form As MainForm = Open()
        Try
            form.ComboFormat.SelectedIndex = 2
            ' Markers from 1 to 299 keep about 298 seconds, the range checked at the end.
            Dim row As ListViewItem = AddCopy(form, Tone("playconv.m4a", 300, "-c:a aac"))
            Dim sf As soundfiles = AppSettings.FileList(row.Index)
            row.Selected = True
            Assert.True(WaitFor(Function() form.PlayButton.Enabled, 30))
            sf.mCurrentPosPlayer = 1
            sf.setStartToCurrentPos()
            sf.mCurrentPosPlayer = 299
            sf.setEndToCurrentPos()
            form.MenuLicense.PerformClick()
            Assert.True(WaitFor(Function() sf.ConverterCurValue >= 1))
            sf.PLayMusicParameter(0, 0, False)
            sf.PlayMusic()
            Assert.True(WaitFor(Function() sf.isPLaying(), 10))
            ' Still converting while the player runs, so playback and conversion did overlap.
            Assert.True(sf.mCONVERTING)
            Assert.True(WaitFor(Function() form.ButtonConvert.Visible AndAlso Not sf.mCONVERTING, 120))
            sf.stopPlay()
            Assert.True(WaitFor(Function() form.PlayButton.Enabled AndAlso Not sf.isPLaying(), 5))
            ' A full-length output shows that playing from the same file did not disturb the
            ' conversion's reading.
            Assert.InRange(Val(Probe(Path.ChangeExtension(sf.FileName, ".wav"), "format=duration")), 297, 299)
        Finally
            Close(form)
        End Try
    End Sub
End Class
