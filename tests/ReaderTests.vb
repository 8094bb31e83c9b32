''' <summary>
''' Job 2: files come into the list with their figures, and what the program cannot read is
''' refused.
''' </summary>
Public Class ReaderTests
    Private Function Scan(ByVal file As String, ByRef status As Long) As soundfiles
        Dim sf As New soundfiles
        status = sf.scanInfo(file)
        Return sf
    End Function

    <Fact>
    Public Sub AddedFilesGetOneRowEachAtTheirFileListIndex()
        Dim form As MainForm = OpenMainForm()
        Try
            Dim first As String = Tone("add1.mp3", 5, "-b:a 128k")
            Dim second As String = Tone("add2.m4a", 5, "-c:a aac -b:a 128k")
            form.AddFiles(New String() {first, second})
            Assert.Equal(2, form.FileList.Items.Count)
            Assert.Equal(2, AppSettings.FileList.Count)
            Assert.Equal(second, CType(AppSettings.FileList(1), soundfiles).FileName)
            Assert.Equal("add2.m4a", form.FileList.Items(1).Text)
            Assert.Equal("00:00:05", form.FileList.Items(0).SubItems(1).Text)
            Assert.True(form.FileList.Items(1).Checked)
        Finally
            CloseMainForm()
        End Try
    End Sub

    <Fact>
    Public Sub MpegAudioGivesTrueFigures()
        Dim status As Long
        For Each spec As String() In {New String() {"t128.mp3", "-b:a 128k", "128"}, New String() {"t192.mp3", "-b:a 192k -metadata title=T", "192"}, New String() {"t.mp2", "-ac 2 -b:a 192k", "192"}}
            Dim file As String = Tone(spec(0), 5, spec(1))
            Dim sf As soundfiles = Scan(file, status)
            Assert.Equal(1, status)
            Assert.Equal(5, sf.Duration)
            Assert.InRange(sf.BitRate, CLng(spec(2)), CLng(spec(2)) + 3)
            Dim packets As Long = CLng(Probe(file, "stream=nb_read_packets -count_packets"))
            Assert.InRange(CLng(sf.myDemuxer.numFrames), packets, packets + 1)
        Next
    End Sub

    <Fact>
    Public Sub AacInMp4GivesTrueFiguresAndItsTags()
        Dim status As Long
        Dim file As String = Tone("tag48.m4a", 5, "-ar 48000 -ac 1 -c:a aac -b:a 96k -metadata title=""M4A Title"" -metadata artist=""M4A Artist""")
        Dim sf As soundfiles = Scan(file, status)
        Assert.Equal(1, status)
        Assert.Equal(5, sf.Duration)
        Assert.Equal(48000, sf.SampleRate)
        Assert.Equal(1, sf.Channels)
        Assert.Equal(CLng(Probe(file, "stream=nb_frames")), CLng(sf.myDemuxer.demuxer.numFrames))
        Assert.Equal("M4A Title", sf.m_title)
        Assert.Equal("M4A Artist", sf.m_artist)
    End Sub

    <Fact>
    Public Sub Ac3GivesTrueFigures()
        Dim status As Long
        Dim file As String = Tone("surround.ac3", 5, "-ac 6 -c:a ac3 -b:a 448k")
        Dim sf As soundfiles = Scan(file, status)
        Assert.Equal(1, status)
        Assert.Equal(5, sf.Duration)
        Assert.Equal(6, sf.Channels)
        Assert.InRange(sf.BitRate, 448, 452)
    End Sub

    <Fact>
    Public Sub UnreadableFilesAreRefused()
        Dim status As Long
        Dim text As String = Path.Combine(Work, "text.mp3")
        File.WriteAllText(text, "this is not audio at all, just some text")
        Scan(text, status)
        Assert.Equal(0, status)
        Scan(Tone("t.wma", 2, "-c:a wmav2"), status)
        Assert.Equal(0, status)
        Dim whole As Byte() = File.ReadAllBytes(Tone("whole.m4a", 5, "-c:a aac"))
        Dim cut As String = Path.Combine(Work, "cut.m4a")
        File.WriteAllBytes(cut, whole.Take(whole.Length \ 2).ToArray())
        Scan(cut, status)
        Assert.Equal(101, status)
    End Sub

    <Fact>
    Public Sub FrameTimesFollowTheStreamBitrateFromTheSecondFrame()
        ' Two frames of 1152 samples (MP3) last 52 ms at 44.1 kHz, two of 1536 (AC-3) 70 ms.
        Dim status As Long
        Dim mp3 As soundfiles = Scan(Tone("t128.mp3", 5, "-b:a 128k"), status)
        Assert.InRange(CLng(mp3.myDemuxer.demuxer.seekMSecFrames(1)), 51, 53)
        Dim ac3 As soundfiles = Scan(Tone("surround.ac3", 5, "-ac 6 -c:a ac3 -b:a 448k"), status)
        Assert.InRange(CLng(ac3.myDemuxer.demuxer.seekMSecFrames(1)), 69, 71)
    End Sub

    <Fact>
    Public Sub Mp4TrackReadersAnswerFalseForAMissingFile()
        Dim missing As String = Path.Combine(Work, "missing.m4a")
        Assert.False(New Mp4Demuxer().getAudioTrakInfo(missing))
        Assert.False(New Mp4Demuxer().fillAudioTrakInfo(missing))
    End Sub
End Class
