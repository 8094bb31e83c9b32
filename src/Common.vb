' Finds a run of frame headers in a file and walks it, and separately copies sector-based streams
' out of a larger file into a temporary file. StreamAnalyzer works in order: ScanForMarker finds
' where five chained headers parse and stores that offset in startPoint. CountFrames then counts
' frames from there into FrameCount, and ProcessFile hands each frame to the late-bound Decoder
' while publishing progress and checking for cancellation through AppSettings. ItemExtractor reads
' fixed 2048-byte sectors: ScanFile records each distinct pair of stream id and sub id in entries,
' SelectAndExport picks one pair, and ExtractStream copies the matching sector payloads out.
' DemuxerNames maps a set of public names onto the reader's own members through late binding.
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports System.Windows.Forms

#Region "Common"
Public NotInheritable Class StreamAnalyzer
    Public IsLoaded As Boolean
    Public Complete As Boolean
    Public Title As String = StringTable.rt(-116414684)
    Public FrameCount As Long = 0
    Public Decoder As Object
    Public Offset As Long = -29
    Public Sentinel As Long = -9999
    Public LastIndex As Long = 0
    Public LastFrame As Long = -1
    Private headerSize As Integer
    Private sourceName As String
    Private targetName As String
    ''' <summary>
    ''' CountFrames and ProcessFile start reading here. ScanForMarker sets it to the first offset
    ''' where five chained headers parse; until it runs the default is byte 1, not 0.
    ''' </summary>
    Private startPoint As Long = 1
    Private endPoint As Long = 0
    Public Label As String = StringTable.rt(-116414684)

    ''' <summary>
    ''' Decoder is late-bound and only ProcessFile assigns it, so this needs a prior ProcessFile
    ''' call; setTotalFrames(0) clears the total ProcessFile set.
    ''' </summary>
    Public Sub ResetDecoder()
        Decoder.setTotalFrames(0)
    End Sub

    ''' <summary>
    ''' Returns True when the name's last three characters, lowercased, match one of two StringTable
    ''' values and a frame run starting with byte 255 is found near the file's start. Returns False
    ''' otherwise or on any exception. Sets startPoint and Complete as side effects.
    ''' </summary>
    Public Function ScanForMarker(ByVal infilename As String) As Boolean
        If Not (Mid(infilename, infilename.Length - 2, 3).ToLower() = StringTable.rt(-116416376)) And Not (Mid(infilename, infilename.Length - 2, 3).ToLower() = StringTable.rt(-116416378)) Then
            Return False
        End If
        Dim x As Byte()
        Dim br As BinaryReader
        Dim fs As FileStream
        Dim pos As Long = 0
        fs = Nothing
        fs = New FileStream(infilename, FileMode.Open, FileAccess.Read)
        br = New BinaryReader(fs)
        ReDim x(3)
        Dim retries As Long = 0
        Dim bFound As Boolean
        Dim probeOffset, frameLength, padding As Long
        Dim fldNr As Integer
        Dim bl As Byte()
        Dim bValid As Boolean
        Dim parser As mp3
        Try
            frameLength = 0
            padding = 0
            bFound = False
            probeOffset = 0
            ' A candidate offset counts only if five headers chain: each probe reads 12 bytes at
            ' pos + probeOffset and adds the parsed frame length. With 417-byte frames from offset
            ' 0, probes fall at 0, 417, 834, 1251 and 1668. Any failed parse moves pos on by one
            ' byte and starts again at the label.
            Do While Not bFound
NextPosition:
                fs.Seek(pos, SeekOrigin.Begin)
                x = br.ReadBytes(1)
                ' Past 100,000 bytes the search stops with bFound False, and the byte at the last
                ' startPoint set is still checked below.
                If pos > 100000 Then Exit Do
                startPoint = pos
                probeOffset = 0
                For fldNr = 0 To 4
                    fs.Seek(pos + probeOffset, SeekOrigin.Begin)
                    bl = New Byte(11) {}
                    bl = br.ReadBytes(12)
                    parser = New mp3
                    frameLength = 0
                    padding = 0
                    bValid = parser.getFrameLen(bl, frameLength, padding)
                    ' The next header is read where this frame ends.
                    probeOffset = probeOffset + frameLength
                    If Not bValid Then
                        pos = pos + 1
                        GoTo NextPosition
                    End If
                Next
                bFound = True
            Loop
            fs.Seek(startPoint, SeekOrigin.Begin)
            x = br.ReadBytes(1)
            ' A run that parses but does not begin with byte 255 is not accepted; up to 20 times
            ' the search resumes one byte past pos.
            If x(0) = 255 Then
                Complete = True
                fs.Close()
                br.Close()
                Return True
            End If
            If retries < 20 Then
                retries = retries + 1
                pos = pos + 1
                GoTo NextPosition
            End If
            fs.Close()
            br.Close()
            Return False
        Catch dar As Exception
            fs.Close()
            br.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Counts frames from startPoint into FrameCount, so ScanForMarker should run first. Counting
    ''' stops at end of file or at the first 12-byte block whose first byte is not 255, and that
    ''' block is not counted. On an exception FrameCount keeps its previous value, which ProcessFile
    ''' then passes to the decoder.
    ''' </summary>
    Private Sub CountFrames(ByVal infilename As String)
        If Not (Mid(infilename, infilename.Length - 2, 3).ToLower() = StringTable.rt(-116416376)) And Not (Mid(infilename, infilename.Length - 2, 3).ToLower() = StringTable.rt(-116416378)) Then
            Return
        End If
        Dim x As Byte()
        Dim br As BinaryReader
        Dim fs As FileStream
        Dim count As Long
        Dim pos As Long = 0
        count = 0
        fs = Nothing
        fs = New FileStream(infilename, FileMode.Open, FileAccess.Read)
        br = New BinaryReader(fs)
        ReDim x(3)
        Dim parser As mp3
        Dim bl As Byte()
        Dim frameLength, padding As Long
        Try
            pos = startPoint
            fs.Seek(pos, SeekOrigin.Begin)
            parser = New mp3
            While fs.Position < fs.Length
                bl = New Byte(11) {}
                bl = br.ReadBytes(12)
                frameLength = 0
                padding = 0
                parser.getFrameLen(bl, frameLength, padding)
                ' A header that yields no length is treated as 12 bytes long. The seek below then
                ' moves 0, so the next read starts straight after it instead of rereading the same
                ' spot.
                If frameLength = 0 Then
                    frameLength = 12
                End If
                ' The net advance is one frame: after reading 12 bytes, seeking frameLength - 12
                ' lands on the next header. For a 417-byte frame that is 12 + 405.
                fs.Seek(frameLength - 12, SeekOrigin.Current)
                If bl(0) <> 255 Then Exit While
                pos = fs.Position - 1
                count = count + 1
            End While
            FrameCount = count
            fs.Close()
            br.Close()
        Catch dar As Exception
            fs.Close()
            br.Close()
        End Try
    End Sub

    ''' <summary>
    ''' CountFrames runs first so Decoder.setTotalFrames gets the frame total before any frame is
    ''' recorded. Decoder is a late-bound Object, so setTotalFrames and AnalyzeFrame are resolved at run
    ''' time. Returns False on a bad extension, on a header that fails to parse, or on any
    ''' exception.
    ''' </summary>
    Public Function ProcessFile(ByVal infilename As String) As Boolean
        CountFrames(infilename)
        ' Each call analyzes into a new mp3 instance rather than the decoder from an earlier call.
        Decoder = New mp3
        Dim x As Byte()
        Dim br As BinaryReader
        Dim fs As FileStream
        Dim count, pos As Long
        Dim fldNr As Integer
        Dim bl As Byte()
        Dim frameLength As Long
        Dim parser As mp3
        Dim padding As Long
        Decoder.setTotalFrames(FrameCount)
        ' The extension test comes after CountFrames and setTotalFrames, so a rejected file still
        ' sets the decoder's total from FrameCount before False is returned.
        If Not (Mid(infilename, infilename.Length - 2, 3).ToLower() = StringTable.rt(-116416376)) And Not (Mid(infilename, infilename.Length - 2, 3).ToLower() = StringTable.rt(-116416378)) Then
            Return False
        End If
        pos = 0
        count = 0
        fs = Nothing
        fs = New FileStream(infilename, FileMode.Open, FileAccess.Read)
        br = New BinaryReader(fs)
        ReDim x(3)
        Try
            pos = startPoint
            fs.Seek(pos, SeekOrigin.Begin)
            fldNr = 1
            While fs.Position < fs.Length
                bl = New Byte(11) {}
                bl = br.ReadBytes(12)
                ' A first byte other than 255 is taken as the end of the run and the call still
                ' returns True. A header that fails to parse returns False, even after earlier
                ' frames were analyzed.
                If bl(0) <> 255 Then Exit While
                parser = New mp3
                frameLength = 0
                padding = 0
                If Not parser.getFrameLen(bl, frameLength, padding) Then
                    fs.Close()
                    br.Close()
                    Return False
                End If
                fs.Seek(frameLength - 12, SeekOrigin.Current)
                ' After the seek the stream sits one frame past the header, so fs.Position -
                ' frameLength is the frame's own offset: a 417-byte frame at 1000 leaves the
                ' stream at 1417 and passes 1000.
                Decoder.AnalyzeFrame(bl, frameLength, fs.Position - frameLength)
                ' Setting AppSettings.CancelRequested during a run stops it; the throw is caught below
                ' and the call returns False.
                If AppSettings.CancelRequested Then Throw New Exception(StringTable.rt(-116414979))
                ' FramesScanned is the number of frames handed to the decoder so far, starting at
                ' 1.
                AppSettings.FramesScanned = fldNr
                fldNr = fldNr + 1
            End While
            fs.Close()
            br.Close()
            Return True
        Catch dar As Exception
            fs.Close()
            br.Close()
            Return False
        End Try
    End Function
End Class

Public NotInheritable Class ItemExtractor
    Public HasTarget As Boolean
    Public Matched As Boolean
    Public OutputPath As String = String.Empty
    Public OutputLength As Long = 0
    Public Device As Object
    Public MinValue As Long = -29
    Public MaxValue As Long = -9999
    Public Counter As Long = 0
    Public LastIndex As Long = -1
    Private PrivateStreamId As Integer = 445
    Private AudioStreamId As Integer = 448
    Private VideoStreamId As Integer = 480
    Private SubstreamBase As Integer = 128
    Private streamIndex As Integer
    Private hasHeader As Boolean = False
    Private sourceName As String
    Private targetName As String
    Private isOpen As Boolean = False
    Public Caption As String = StringTable.rt(-116416300)
    ''' <summary>
    ''' After ScanFile, entries keeps one unused slot at the end: AddEntry fills the last slot and
    ''' then grows the array by one. Its length is therefore the number of distinct pairs plus one.
    ''' </summary>
    Private entries() As SearchEntry

    ''' <summary>
    ''' Device is late-bound and is not assigned in this class; the caller must set it before this
    ''' call.
    ''' </summary>
    Public Sub ResetDevice()
        Device.Allocate(0)
    End Sub

    ''' <summary>
    ''' Adds the pair (marker, flag) only if no existing element already holds it, so repeated
    ''' sectors of the same stream give one entry.
    ''' </summary>
    Private Sub AddEntry(ByVal marker As Integer, ByVal flag As Integer)
        Dim exists As Boolean
        Dim i As Integer = 0
        exists = False
        For i = 0 To entries.GetLength(0) - 1
            If entries(i).Marker = marker And entries(i).Flag = flag Then
                exists = True
                Exit For
            End If
        Next
        If Not exists Then
            entries(entries.GetLength(0) - 1).Marker = marker
            entries(entries.GetLength(0) - 1).Flag = flag
            ' ReDim Preserve to the current length adds one element, restoring the spare slot:
            ' length 2 becomes 3.
            ReDim Preserve entries(entries.GetLength(0))
        End If
    End Sub

    ''' <summary>
    ''' Resets entries and reads the file in blocks of 2500 sectors of 2048 bytes (5,120,000 bytes),
    ''' collecting each distinct matching pair of stream id and sub id. Returns whether any pair was
    ''' recorded, also when an exception ends the scan.
    ''' </summary>
    Public Function ScanFile(ByVal fileName As String) As Boolean
        entries = New SearchEntry(0) {}
        Dim br As BinaryReader
        Dim fs As FileStream
        Dim kiloBytes As Long
        Dim sectorSize, sectorCount, blockIndex As Long
        Dim found As Boolean = False
        fs = Nothing
        fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
        br = New BinaryReader(fs)
        Dim blockSize As Long = 0
        sectorSize = 2048
        sectorCount = 2500
        kiloBytes = 0
        blockIndex = 0
        blockSize = sectorSize * sectorCount
        Try
            Dim buffer As Byte() = New Byte(CInt(blockSize)) {}
            Dim sectorsRead As Long = 0
            While fs.Position < fs.Length
                ' sectorsRead grows by 2500 per block and is tested once per block, so at most 20
                ' blocks, 102,400,000 bytes, are scanned.
                If sectorsRead >= 50000 Then Exit While
                buffer = br.ReadBytes(CInt(blockSize))
                kiloBytes = CLng(kiloBytes + blockIndex * sectorSize / 1024)
                Dim j As Integer = 0
                While j < sectorCount
                    sectorsRead = sectorsRead + 1
                    Dim header As Byte() = New Byte(3) {}
                    ' Bytes 14 to 17 of each sector are read as a big-endian 32-bit id. On a
                    ' little-endian machine they are reversed before BitConverter.ToInt32, so
                    ' bytes 00 00 01 C0 give 448.
                    header(0) = buffer(14 + j * 2048)
                    header(1) = buffer(15 + j * 2048)
                    header(2) = buffer(16 + j * 2048)
                    header(3) = buffer(17 + j * 2048)
                    If BitConverter.IsLittleEndian Then
                        Array.Reverse(header)
                    End If
                    Dim streamId As Integer = BitConverter.ToInt32(header, 0)
                    If streamId = PrivateStreamId Or streamId = AudioStreamId Then
                        Matched = True
                        Dim k As Integer
                        ' The sub id is byte 28 of the sector; only 255 or SubstreamBase to
                        ' SubstreamBase + 10 (128 to 138) is recorded.
                        Dim subId As Integer = buffer(28 + j * 2048)
                        If subId = 255 Then
                            found = True
                            AddEntry(streamId, subId)
                        End If
                        For k = 0 To 10
                            If subId = SubstreamBase + k Then
                                found = True
                                AddEntry(streamId, subId)
                            End If
                        Next
                    End If
                    j = j + 1
                End While
            End While
            br.Close()
            fs.Close()
            Return found
        Catch dar As Exception
            br.Close()
            fs.Close()
            Return found
        End Try
    End Function

    ''' <summary>
    ''' Copies the payload of each sector whose id matches entries(index).Marker and whose sub id
    ''' matches its Flag or equals 30 into a new file under the temp directory. Returns that file's
    ''' path, also when an exception stops the copy partway.
    ''' </summary>
    Private Function ExtractStream(ByVal fileName As String, ByVal index As Integer) As String
        OutputLength = 0
        Dim br As BinaryReader
        Dim bw As BinaryWriter
        Dim inStream, outStream As FileStream
        Dim skip As Long
        Dim outFile As String = Path.GetTempPath()
        ' One of two StringTable values is appended, chosen by the temp path's last character, and
        ' the resulting subdirectory is created if missing.
        If Right(outFile, 1) <> StringTable.rt(-116416320) Then
            outFile &= StringTable.rt(-116416264)
        Else
            outFile &= StringTable.rt(-116416280)
        End If
        If Not Directory.Exists(outFile) Then
            Directory.CreateDirectory(outFile)
        End If
        outFile &= Guid.NewGuid().ToString()
        skip = 0
        ' skip is the number of leading bytes dropped from each copied sector: 36 for
        ' PrivateStreamId leaves 2012 payload bytes per sector, and 29 for AudioStreamId leaves
        ' 2019. Any other marker keeps skip at 0 and adds no extension.
        If entries(index).Marker = PrivateStreamId Then
            outFile &= StringTable.rt(-116416231)
            skip = 36
        ElseIf entries(index).Marker = AudioStreamId Then
            outFile &= StringTable.rt(-116416234)
            skip = 29
        End If
        outStream = Nothing
        bw = Nothing
        outStream = New FileStream(outFile, FileMode.Create)
        bw = New BinaryWriter(outStream)
        inStream = Nothing
        inStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
        br = New BinaryReader(inStream)
        Dim sectorSize, sectorCount, kiloBytes As Long
        Dim blockSize As Long = 0
        sectorSize = 2048
        sectorCount = 2500
        kiloBytes = 0
        blockSize = sectorSize * sectorCount
        Dim buffer As Byte()
        Dim written, sectorsRead As Long
        Dim j As Integer
        Dim remaining As Double
        Dim header As Byte()
        Dim streamId, subId As Integer
        Try
            buffer = New Byte(CInt(blockSize)) {}
            sectorsRead = 0
            written = 0
            ' sectorCount drops to 0 once less than one whole sector remains, which ends the loop.
            While inStream.Position < inStream.Length And sectorCount > 0
                If inStream.Position + blockSize > inStream.Length Then
                    ' Only whole sectors are read at the tail. With 3,000,000 bytes left, 1464.84
                    ' rounds down to 1464 sectors and the last 1,728 bytes are not read.
                    remaining = (inStream.Length - inStream.Position) / sectorSize
                    sectorCount = CLng(Math.Floor(remaining))
                    blockSize = sectorSize * sectorCount
                    buffer = br.ReadBytes(CInt(blockSize))
                Else
                    sectorCount = 2500
                    blockSize = sectorSize * sectorCount
                    buffer = br.ReadBytes(CInt(blockSize))
                End If
                j = 0
                While j < sectorCount
                    sectorsRead = sectorsRead + 1
                    header = New Byte(3) {}
                    header(0) = buffer(14 + j * 2048)
                    header(1) = buffer(15 + j * 2048)
                    header(2) = buffer(16 + j * 2048)
                    header(3) = buffer(17 + j * 2048)
                    If BitConverter.IsLittleEndian Then
                        Array.Reverse(header)
                    End If
                    streamId = BitConverter.ToInt32(header, 0)
                    If streamId = entries(index).Marker Then
                        subId = buffer(28 + j * 2048)
                        ' Once a sector with sub id 30 is written, skip becomes 32 for every later
                        ' matching sector, so from then on each copies 2016 bytes.
                        If subId = entries(index).Flag Or subId = 30 Then
                            written = written + (2048 - skip)
                            bw.Write(buffer, CInt(j * 2048 + skip), CInt(2048 - skip))
                            If subId = 30 Then
                                skip = 32
                            End If
                        End If
                    End If
                    j = j + 1
                End While
            End While
            br.Close()
            inStream.Close()
            bw.Close()
            outStream.Close()
            Return outFile
        Catch dar As Exception
            br.Close()
            inStream.Close()
            bw.Close()
            outStream.Close()
            Return outFile
        End Try
    End Function

    ''' <summary>
    ''' With two or more distinct pairs (entries length above 2, counting the spare slot), the track
    ''' dialog is shown and the index left in AppSettings.SelectedTrack is extracted. With one pair
    ''' or none, index 0 is used. ScanFile must have run first so that entries exists.
    ''' </summary>
    Public Function SelectAndExport(ByVal fileName As String) As String
        Dim found As Boolean = False
        Dim selected As Integer = 0
        If entries.GetLength(0) - 1 > 1 Then
            For i As Integer = 0 To entries.GetLength(0) - 1
                ' Each item is a StringTable label plus the entries index; the spare last slot has
                ' marker 0, so no item is added for it.
                If entries(i).Marker = PrivateStreamId Then
                    selectTracks.TrackCombo.Items.Add(StringTable.rt(-116416253) & i.ToString())
                ElseIf entries(i).Marker = AudioStreamId Then
                    selectTracks.TrackCombo.Items.Add(StringTable.rt(-116416208) & i.ToString())
                End If
            Next
            selectTracks.TrackCombo.SelectedIndex = 0
            selectTracks.ShowDialog()
            selected = AppSettings.SelectedTrack
        Else
            selected = 0
        End If
        Return ExtractStream(fileName, selected)
    End Function

    Private Structure SearchEntry
        Public Marker As Integer
        Public Flag As Integer
    End Structure
End Class
''' <summary>
''' The names that soundfiles and WaveformView call, late-bound, on a reader (Mp3Demuxer, Mp4Demuxer,
''' AC3Demuxer): each one reads or sets the reader's older member of the same meaning (audioFormat,
''' HASAudio, mTotalAudioSamples, mOutFormat, xStart, xEnd, xStartSample, xEndSample). Open_File
''' and File_Check are each reader's own; Open_File sets layer to the file's extension.
''' </summary>
Public Class DemuxerNames
    Public layer As String = String.Empty

    ''' <summary>
    ''' CObj(Me) makes each member access late-bound, so audioFormat and the other members are
    ''' looked up on the runtime type. An instance lacking the member throws MissingMemberException
    ''' at run time.
    ''' </summary>
    Public Property demuxer() As Object
        Get
            Return CObj(Me).audioFormat
        End Get
        Set(ByVal value As Object)
            CObj(Me).audioFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the same audioFormat value as the demuxer property.
    ''' </summary>
    Public Function myWaveform() As Object
        Return CObj(Me).audioFormat
    End Function

    Public Function File_Test() As Boolean
        Return CObj(Me).HASAudio
    End Function

    Public Function numFrames() As Long
        Return CObj(Me).mTotalAudioSamples
    End Function

    ''' <summary>
    ''' The extension of the audio stream as it is copied out: mOutFormat "AAC" gives ".aac".
    ''' </summary>
    Public Function SupportedFormats() As String
        Return "." & LCase(CObj(Me).mOutFormat)
    End Function

    ''' <summary>
    ''' Returns the same mOutFormat that SupportedFormats lowercases, unchanged and without the dot.
    ''' </summary>
    Public Function TimeFormat() As String
        Return CObj(Me).mOutFormat
    End Function

    ''' <summary>
    ''' True when the reader read the file's own tags (getalbum .. getYear).
    ''' </summary>
    Public Overridable Function containsID3Tag() As Boolean
        ' The base answers False, so only a reader that overrides this reports tags.
        Return False
    End Function

    Public Property startsample() As Long
        Get
            Return CObj(Me).xStartSample
        End Get
        Set(ByVal value As Long)
            CObj(Me).xStartSample = value
        End Set
    End Property

    Public Property endsample() As Long
        Get
            Return CObj(Me).xEndSample
        End Get
        Set(ByVal value As Long)
            CObj(Me).xEndSample = value
        End Set
    End Property

    Public Property eInitHead() As Long
        Get
            Return CObj(Me).xStart
        End Get
        Set(ByVal value As Long)
            CObj(Me).xStart = value
        End Set
    End Property

    Public Property eMaxHead() As Long
        Get
            Return CObj(Me).xEnd
        End Get
        Set(ByVal value As Long)
            CObj(Me).xEnd = value
        End Set
    End Property
End Class
#End Region
