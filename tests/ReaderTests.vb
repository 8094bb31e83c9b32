''' <summary>
''' Job 2: files come into the list with their figures, and what the program cannot read is
''' refused.
''' </summary>
Public Class ReaderTests
    ''' <summary>
    ''' Passes scanInfo's status out by reference and returns the scanned object, so a test can
    ''' check both: 1 is accepted, 0 is refused, and 101 is given for a truncated MP4.
    ''' </summary>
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
            ' Row 1 and FileList entry 1 describe the same file: the list and the rows share
            ' indices.
            Assert.Equal(second, CType(AppSettings.FileList(1), soundfiles).FileName)
            Assert.Equal("add2.m4a", form.FileList.Items(1).Text)
            ' The duration column is hh:mm:ss, so 5 seconds shows as 00:00:05.
            Assert.Equal("00:00:05", form.FileList.Items(0).SubItems(1).Text)
            ' Added rows start checked.
            Assert.True(form.FileList.Items(1).Checked)
        Finally
            CloseMainForm()
        End Try
    End Sub

    <Fact>
    Public Sub MpegAudioGivesTrueFigures()
        Dim status As Long
        ' Each spec is a file name, its encoder options and the expected kbit/s. The MP2 case
        ' shows layer II is read as well as layer III.
        For Each spec As String() In {New String() {"t128.mp3", "-b:a 128k", "128"}, New String() {"t192.mp3", "-b:a 192k -metadata title=T", "192"}, New String() {"t.mp2", "-ac 2 -b:a 192k", "192"}}
            Dim file As String = Tone(spec(0), 5, spec(1))
            Dim sf As soundfiles = Scan(file, status)
            Assert.Equal(1, status)
            Assert.Equal(5, sf.Duration)
            ' The bitrate read may exceed the nominal rate by up to 3 kbit/s.
            Assert.InRange(sf.BitRate, CLng(spec(2)), CLng(spec(2)) + 3)
            Dim packets As Long = CLng(Probe(file, "stream=nb_read_packets -count_packets"))
            ' The frame table may hold at most one frame more than the packets counted.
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
        ' For AAC in MP4 the frame count must match the sample count exactly.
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
        ' Text with an .mp3 extension must still be refused, so acceptance rests on the content
        ' rather than the name.
        File.WriteAllText(text, "this is not audio at all, just some text")
        Scan(text, status)
        Assert.Equal(0, status)
        Scan(Tone("t.wma", 2, "-c:a wmav2"), status)
        Assert.Equal(0, status)
        Dim whole As Byte() = File.ReadAllBytes(Tone("whole.m4a", 5, "-c:a aac"))
        Dim cut As String = Path.Combine(Work, "cut.m4a")
        ' Integer division keeps the first half of the bytes. The cut file gets 101, which differs
        ' from the 0 given for an unreadable file.
        File.WriteAllBytes(cut, whole.Take(whole.Length \ 2).ToArray())
        Scan(cut, status)
        Assert.Equal(101, status)
    End Sub

    <Fact>
    Public Sub FilesHeldOpenByAnotherReaderAreStillRead()
        Dim status As Long
        Dim files() As String = {Tone("held.mp3", 2, "-b:a 128k"), Tone("held.ac3", 2, "-c:a ac3"), Tone("held.aac", 2, "-c:a aac"), Tone("held.flv", 2, "-c:a aac"), Sample("held.avi", "-f lavfi -i testsrc=size=64x48:rate=5 -f lavfi -i sine=duration=2 -t 2 -c:v mjpeg -c:a libmp3lame")}
        For Each file As String In files
            ' The other stream allows only readers, so each reader below has to open the file
            ' read-only and share reading, or the open fails where sharing is enforced.
            Using other As New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read)
                ' MP3 and AC-3 go through soundfiles; AAC, FLV and AVI are checked through their
                ' demuxers directly.
                Select Case Path.GetExtension(file)
                    Case ".mp3", ".ac3"
                        Scan(file, status)
                        Assert.Equal(1, status)
                    Case ".aac"
                        Dim aacReader As New AACDemuxer
                        Assert.True(aacReader.isAACFormat(file))
                        Assert.True(aacReader.scanRaw(file))
                    Case ".flv"
                        Dim flvReader As New FlvDemuxer
                        Assert.True(flvReader.isFLVFormat(file))
                        Assert.True(flvReader.scanRaw(file))
                    Case ".avi"
                        Assert.True(New AviDemuxer().isfileAVI(file))
                        Assert.True(New AviDemuxer().scanRaw(file))
                End Select
            End Using
        Next
    End Sub

    <Fact>
    Public Sub AviWithAacOrPcmAudioIsScanned()
        For Each codec As String In {"aac", "pcm_s16le"}
            Dim file As String = Sample("avi-" & codec & ".avi", "-f lavfi -i testsrc=size=64x48:rate=5 -f lavfi -i sine=duration=3 -t 3 -c:v mjpeg -c:a " & codec)
            Dim reader As New AviDemuxer
            Assert.True(reader.scanRaw(file))
            ' For both AAC and PCM audio, the AVI reader finds the audio stream and reads its
            ' length as 3.
            Assert.Equal(3, CLng(reader.audioFormat.DurationMs))
        Next
    End Sub

    <Fact>
    Public Sub Ac3WithAGapBetweenFramesKeepsItsFullLength()
        Dim status As Long
        Dim source As String = Tone("gapsource.ac3", 5, "-ac 6 -c:a ac3 -b:a 448k")
        ' Probe lists packet byte offsets one per line. Index 80 is the 81st packet, inside the
        ' stream, where the gap is put.
        Dim middle As Integer = CInt(Probe(source, "packet=pos").Split(ControlChars.Lf)(80))
        Dim whole As Byte() = File.ReadAllBytes(source)
        Dim gap As String = Path.Combine(Work, "gap.ac3")
        ' New Byte(99) is 100 zero bytes, since VB gives the upper bound. Keeping 5 s means the
        ' scan skips the junk and goes on to the later frames.
        File.WriteAllBytes(gap, whole.Take(middle).Concat(New Byte(99) {}).Concat(whole.Skip(middle)).ToArray())
        Dim sf As soundfiles = Scan(gap, status)
        Assert.Equal(1, status)
        Assert.Equal(5, sf.Duration)
    End Sub

    <Fact>
    Public Sub FlvAacFramesKeepTheirSizes()
        Dim file As String = Tone("sizes.flv", 2, "-c:a aac")
        Dim reader As New FlvDemuxer
        Assert.True(reader.isFLVFormat(file))
        Assert.True(reader.scanRaw(file))
        Dim sizes() As String = Probe(file, "packet=size").Split(ControlChars.Lf)
        For i As Integer = 0 To 2
            ' Sizes is offset by one from the probe's packet order: Sizes(1) holds packet 0.
            Assert.Equal(CLng(sizes(i)), CLng(reader.audioFormat.Sizes(i + 1)))
        Next
    End Sub

    <Fact>
    Public Sub MissingMp4FileIsRefused()
        Dim missing As String = Path.Combine(Work, "missing.m4a")
        Dim reader As New ContainerReader
        ' Each stage returns False for a missing file rather than throwing.
        Assert.False(reader.CheckContainer(missing))
        Assert.False(reader.FindSoundTrack(missing))
        Assert.False(reader.ReadSampleTables(missing))
        Assert.False(New Mp4Demuxer().getAudioTrakInfo(missing))
        Assert.False(New Mp4Demuxer().fillAudioTrakInfo(missing))
    End Sub

    <Fact>
    Public Sub FlvReaderGivesNoHandlerToAPcmFileAfterAnAacFile()
        Dim reader As New TagReader
        Assert.True(reader.TryLoadFile(Tone("aac.flv", 2, "-c:a aac")))
        ' The same reader is used twice: after an AAC file has loaded, a PCM FLV is still refused.
        Assert.False(reader.TryLoadFile(Tone("pcm.flv", 2, "-c:a pcm_s16le")))
    End Sub

    <Fact>
    Public Sub FlvTranscodeReleasesTheFilesItRefuses()
        Dim profile As String = Nothing
        Dim video As String = Sample("video.flv", "-f lavfi -i testsrc=duration=1:size=64x64 -c:v flv1")
        Dim other As String = Tone("flvsig.mp3", 2)
        ' A video-only FLV gives -1 and an MP3 gives -2.
        Assert.Equal(-1, New TagReader().TranscodeFile(video, video & ".aac", profile))
        Assert.Equal(-2, New TagReader().TranscodeFile(other, other & ".aac", profile))
        For Each file As String In {video, video & ".aac", other, other & ".aac"}
            ' Opening for writing fails while a handle is still open, so every file, the .aac
            ' outputs included, must exist and be released.
            Using stream As New FileStream(file, FileMode.Open, FileAccess.ReadWrite)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub SectorStreamExportReadsAFileInUseToItsLastSector()
        ' 112 kbit/s for one second gives seven 2048-byte sectors, an odd number, the last one audio.
        Dim file As String = Tone("odd.vob", 1, "-ar 48000 -c:a mp2 -b:a 112k -f vob")
        Dim bytes As Byte() = System.IO.File.ReadAllBytes(file)
        Dim audioSectors As Integer = 0
        ' Only whole 2048-byte sectors are read. A sector counts as audio when the bytes at
        ' offsets 17 and 28 match.
        For i As Integer = 0 To bytes.Length \ 2048 - 1
            If bytes(i * 2048 + 17) = &HC0 AndAlso bytes(i * 2048 + 28) = 255 Then audioSectors += 1
        Next
        Dim extractor As New ItemExtractor
        Dim exported As String
        ' Another reader holds the file open and lets only readers in.
        Using inUse As New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read)
            Assert.True(extractor.ScanFile(file))
            exported = extractor.SelectAndExport(file)
        End Using
        ' Each audio sector yields 2048 − 29 = 2019 bytes. For example, 4 audio sectors would give
        ' 8076.
        Assert.Equal(CLng(audioSectors) * (2048 - 29), New FileInfo(exported).Length)
    End Sub

    <Fact>
    Public Sub FrameTimesFollowTheStreamBitrateFromTheSecondFrame()
        ' Two frames of 1152 samples (MP3) last 52 ms at 44.1 kHz, two of 1536 (AC-3) 70 ms.
        Dim status As Long
        Dim mp3 As soundfiles = Scan(Tone("t128.mp3", 5, "-b:a 128k"), status)
        ' The ranges allow 1 ms of rounding on each side.
        Assert.InRange(CLng(mp3.myDemuxer.demuxer.seekMSecFrames(1)), 51, 53)
        Dim ac3 As soundfiles = Scan(Tone("surround.ac3", 5, "-ac 6 -c:a ac3 -b:a 448k"), status)
        Assert.InRange(CLng(ac3.myDemuxer.demuxer.seekMSecFrames(1)), 69, 71)
    End Sub
End Class
