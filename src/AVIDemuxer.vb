''' <summary>
''' Walks a RIFF AVI file chunk by chunk: it decodes the main header and the stream headers and,
''' when scanning, the audio stream format, then passes each audio data chunk to a format object.
''' isfileAVI checks the signature and reads headers until an audio stream has been seen. scanRaw
''' walks the whole file with scanRawboolean set, so strf chunks and audio chunks are decoded
''' instead of skipped. readElement and readSubElement check each chunk size, go into LIST contents
''' through ProcessAVIList, and send plain chunks to ProcessAVIChunk, keeping the remaining-byte
''' counters in step with chunk padding. State carries across calls: CurrentStream and MYSTREAMS
''' hold the stream being described, so a strh must come before its strf and JUNK, and for MP3,
''' headerOffset and the HeaderTransFrame buffer carry frame boundaries from one audio chunk into
''' the next.
''' </summary>
Public Class AviDemuxer

    ''' <summary>
    ''' Set by DecodeAVIStream when a stream header of the video or audio type is read; neither
    ''' entry point clears them, so they stay set across calls on the same instance.
    ''' </summary>
    Public HASVideo As Boolean
    Public HASAudio As Boolean
    ''' <summary>
    ''' Holds "AAC", "MP3" or "WAV" once DecodeAVIStreamFormat has picked an audio parser;
    ''' ProcessAVIChunk uses it to choose between frame walking and whole-chunk analysis.
    ''' </summary>
    Public mOutFormat As String = ""
    Public mTotalAudioSamples As Long = 0

    ''' <summary>
    ''' Declared without a type, so it is an Object and every call on it is late bound; it holds the
    ''' aac, mp3 or wav instance made by DecodeAVIStreamFormat.
    ''' </summary>
    Public audioFormat
    Public xStart As Long = -29
    Public xEnd As Long = -9999
    Public xStartSample As Long = 0
    Public xEndSample As Long = -1

    ''' <summary>
    ''' Filled by marshalling the raw avih bytes in field order, so the field order must match the
    ''' on-disk layout.
    ''' </summary>
    Private Structure AVIMAINHEADER      ' the avih chunk starts here
        Dim dwMicroSecPerFrame As Integer
        Dim dwMaxBytesPerSec As Integer
        Dim dwPaddingGranularity As Integer
        Dim dwFlags As Integer
        Dim dwTotalFrames As Integer
        Dim dwInitialFrames As Integer
        Dim dwStreams As Integer
        Dim dwSuggestedBufferSize As Integer
        Dim dwWidth As Integer
        Dim dwHeight As Integer
        Dim dwReserved0 As Integer
        Dim dwReserved1 As Integer
        Dim dwReserved2 As Integer
        Dim dwReserved3 As Integer
    End Structure

    ''' <summary>
    ''' Filled from whatever bytes trail the stream header fields; none of the code here reads it.
    ''' </summary>
    Private Structure RECT
        Dim left As Byte
        Dim top As Byte
        Dim right As Byte
        Dim bottom As Byte
    End Structure

    Private Structure AVISTREAMHEADER
        Dim fccType As Integer
        Dim fccHandler As Integer
        Dim dwFlags As Integer
        Dim wPriority As Byte
        Dim wLanguage As Byte
        Dim dwInitialFrames As Integer
        Dim dwScale As Integer
        Dim dwRate As Integer
        Dim dwStart As Integer
        Dim dwLength As Integer
        Dim dwSuggestedBufferSize As Integer
        Dim dwQuality As Integer
        Dim dwSampleSize As Integer
        Dim rcFrame As RECT
    End Structure

    ''' <summary>
    ''' Each 16-bit field is split into two Byte fields, low byte first; getIntFrom2Byte joins a
    ''' pair back into a number.
    ''' </summary>
    Private Structure STREAMFORMAT
        Dim wFormatTag01 As Byte
        Dim wFormatTag02 As Byte
        Dim wChannels01 As Byte
        Dim wChannels02 As Byte
        Dim dwSamplesPerSec As Integer
        Dim dwAvgBytesPerSec As Integer
        Dim wBlockAlign01 As Byte
        Dim wBlockAlign02 As Byte
        Dim wBitsPerSample01 As Byte
        Dim wBitsPerSample02 As Byte
    End Structure

    Private AVIHEADER As AVIMAINHEADER
    ''' <summary>
    ''' Reset to an empty array by each avih chunk and grown by one entry per strh, indexed by
    ''' CurrentStream.
    ''' </summary>
    Private MYSTREAMS() As AVISTREAMHEADER
    ''' <summary>
    ''' Set to -1 by both entry points and raised by one in DecodeAVIStream, so the first stream
    ''' header goes in slot 0.
    ''' </summary>
    Private CurrentStream As Integer = -1
    Const DWORDSIZE As Integer = 4
    Const TWODWORDSSIZE As Integer = 8
    ''' <summary>
    ''' True only during scanRaw; it decides whether strf, JUNK and audio data chunks are decoded or
    ''' skipped.
    ''' </summary>
    Dim scanRawboolean As Boolean = False

    Dim videoTitle As String = "00dc"
    ''' <summary>
    ''' Each chunk id outside the known set is turned back into text and compared with this value to
    ''' recognise audio data chunks.
    ''' </summary>
    Dim audioTitle As String = "01wb"

    ''' <summary>
    ''' Set after a strh and cleared at each LIST start or by a decoded JUNK chunk, so only a JUNK
    ''' chunk that follows a stream header inside its list is examined.
    ''' </summary>
    Private inStreamDecodeHeader As Boolean = False
    ''' <summary>
    ''' Offset into the current or next audio chunk where the next MP3 frame header is expected; it
    ''' outlives the chunk so frames can cross chunk boundaries.
    ''' </summary>
    Private headerOffset As Long = 0
    Private mFirstFrame As Boolean

    Private memoryHeader(12) As Byte
    Private fos As IO.FileStream = Nothing
    Private dos As IO.BinaryWriter = Nothing

    Private ReadOnly RIFF4CC As String = "RIFF"
    Private ReadOnly RIFX4CC As String = "RIFX"

    Private ReadOnly LIST4CC As String = "LIST"

    Private ReadOnly ckidAVI As Integer = ToFourCC("AVI ")
    Private ReadOnly ckidWAV As Integer = ToFourCC("WAVE")
    Private ReadOnly ckidRMID As Integer = ToFourCC("RMID")

    Public ReadOnly streamtypeVIDEO As Integer = ToFourCC("vids")
    Public ReadOnly streamtypeAUDIO As Integer = ToFourCC("auds")
    Public ReadOnly streamtypeMIDI As Integer = ToFourCC("mids")
    Public ReadOnly streamtypeTEXT As Integer = ToFourCC("txts")

    Public ReadOnly ckidAVIHeaderList As Integer = ToFourCC("hdrl")
    Public ReadOnly ckidMainAVIHeader As Integer = ToFourCC("avih")
    Public ReadOnly ckidODML As Integer = ToFourCC("odml")
    Public ReadOnly ckidAVIExtHeader As Integer = ToFourCC("dmlh")
    Public ReadOnly ckidAVIStreamList As Integer = ToFourCC("strl")
    Public ReadOnly ckidAVIStreamHeader As Integer = ToFourCC("strh")
    Public ReadOnly ckidStreamFormat As Integer = ToFourCC("strf")
    Public ReadOnly ckidAVIOldIndex As Integer = ToFourCC("idx1")
    Public ReadOnly ckidAVIIndex As Integer = ToFourCC("indx")

    Public ReadOnly ckidINFOList As Integer = ToFourCC("INFO")
    Public ReadOnly ckidAVIISFT As Integer = ToFourCC("ISFT")
    Public ReadOnly ckidAVIJUNK As Integer = ToFourCC("JUNK")

    ''' <summary>
    ''' Packs four characters low byte first, so the result equals BitConverter.ToInt32 over the
    ''' same four bytes in the file; for example "AVI " gives &amp;H20495641.
    ''' </summary>
    Public Shared Function ToFourCC(ByVal FourCC As String) As Integer
        If FourCC.Length <> 4 Then
            Throw New Exception("FourCC strings must be 4 characters long " & FourCC)
        End If
        Return (AscW(FourCC.Chars(3))) << 24 Or _
                                    (AscW(FourCC.Chars(2))) << 16 Or _
                                    (AscW(FourCC.Chars(1))) << 8 Or _
                                    (AscW(FourCC.Chars(0)))
    End Function

    ''' <summary>
    ''' Compared with the two-byte audio format tag that DecodeAVIStreamFormat stores in fccHandler,
    ''' not with a four-character code.
    ''' </summary>
    Public ReadOnly ckidMP3 As Integer = 85
    Public ReadOnly ckidWaveFMT As Integer = ToFourCC("fmt ")

    ''' <summary>
    ''' Needs audioFormat to have been set by an earlier scanRaw, because the call is made on that
    ''' object.
    ''' </summary>
    Public Sub release()
        audioFormat.setTotalFrames(0)
    End Sub

    Public Function isfileAVI(ByVal input As String) As Boolean
        Dim bin As IO.BinaryReader = Nothing
        Dim len, toRead As Long
        Dim fis As IO.FileStream = Nothing
        ' Both entry points reset the stream index and the mode flag, so one instance can be
        ' reused across files.
        CurrentStream = -1
        scanRawboolean = False
        Try
            fis = New IO.FileStream(input, IO.FileMode.Open, IO.FileAccess.Read)
            bin = New IO.BinaryReader(fis)
            ' The remaining count starts from the file length rather than the RIFF size field; the
            ' size read below is not used.
            toRead = fis.Length
            len = toRead

            Dim data(4) As Byte
            data = bin.ReadBytes(4)
            Dim fourcc As Integer = BitConverter.ToInt32(data, 0)
            toRead = toRead - DWORDSIZE
            data = bin.ReadBytes(4)
            Dim size As Integer = BitConverter.ToInt32(data, 0)
            toRead = toRead - DWORDSIZE
            data = bin.ReadBytes(4)
            Dim type As Integer = BitConverter.ToInt32(data, 0)
            toRead = toRead - DWORDSIZE
            ' Only a RIFF or RIFX signature followed by the AVI form type is accepted; the type
            ' words are compared as little-endian integers in either case.
            If ((fourcc = ToFourCC(RIFF4CC)) Or (fourcc = ToFourCC(RIFX4CC))) And (type = ckidAVI) Then
                While toRead > 0
                    ' Stops as soon as an audio stream header has been decoded, so a file with
                    ' audio is only read as far as its header list.
                    If (readElement(toRead, fis, bin) = False) Or HASAudio = True Then
                        Exit While
                    End If
                End While
                bin.Close()
                fis.Close()
                ' True means only that the signature matched; a walk that stopped early still
                ' returns True, while an exception thrown during the walk lands in the Catch and
                ' yields False.
                Return True
            End If
            bin.Close()
            fis.Close()
            Return False
        Catch ex As Exception
            If bin IsNot Nothing Then bin.Close()
            If fis IsNot Nothing Then fis.Close()
        End Try
        Return False
    End Function

    Public Function scanRaw(ByVal input As String) As Boolean
        Dim bin As IO.BinaryReader = Nothing
        Dim len, toRead As Long
        Dim fis As IO.FileStream = Nothing
        ' Makes the first audio chunk run the MP3 start search, which fixes the initial
        ' headerOffset.
        mFirstFrame = True
        CurrentStream = -1
        scanRawboolean = True
        Try
            fis = New IO.FileStream(input, IO.FileMode.Open, IO.FileAccess.Read)
            bin = New IO.BinaryReader(fis)
            toRead = fis.Length
            len = toRead

            Dim data(4) As Byte
            data = bin.ReadBytes(4)
            Dim fourcc As Integer = BitConverter.ToInt32(data, 0)
            toRead = toRead - DWORDSIZE
            data = bin.ReadBytes(4)
            Dim size As Integer = BitConverter.ToInt32(data, 0)
            toRead = toRead - DWORDSIZE
            data = bin.ReadBytes(4)
            Dim type As Integer = BitConverter.ToInt32(data, 0)
            toRead = toRead - DWORDSIZE
            If ((fourcc = ToFourCC(RIFF4CC)) Or (fourcc = ToFourCC(RIFX4CC))) And (type = ckidAVI) Then
                While toRead > 0
                    ' Runs until fewer than eight bytes are left; an invalid size, an unsupported
                    ' audio format or a cancel request throws instead and ends in False through
                    ' the Catch.
                    If (readElement(toRead, fis, bin) = False) Then
                        Exit While
                    End If
                End While
            Else
                bin.Close()
                fis.Close()
                Return False
            End If
            bin.Close()
            fis.Close()
            Return True
        Catch ex As Exception
            If bin IsNot Nothing Then bin.Close()
            If fis IsNot Nothing Then fis.Close()
        End Try
        Return False
    End Function

    Private Sub ProcessAVIList(ByVal FourCC As Integer, ByRef size As Long, ByVal fis As IO.FileStream, ByVal dis As IO.BinaryReader)
        ' Only the header list, stream lists, INFO and one further literal list type are entered;
        ' any other list is skipped whole.
        If ((ckidAVIHeaderList = FourCC) Or (ckidAVIStreamList = FourCC) Or (ckidINFOList = FourCC) Or (FourCC = 1769369453)) Then
            While (size > 0)
                ' size counts down inside readSubElement as child chunks are used up; a remainder
                ' under eight bytes is skipped, keeping the stream at the end of the list.
                If (readSubElement(size, fis, dis) = False) Then
                    Exit While
                End If
            End While
        Else
            skipData(size, fis)
        End If
    End Sub

    Private Function readSubElement(ByRef left As Long, ByVal fis As IO.FileStream, ByVal dis As IO.BinaryReader) As Boolean
        ' Fewer than eight bytes cannot hold an id and a size, so they are treated as trailing
        ' filler and skipped.
        If (left < TWODWORDSSIZE) Then
            skipData(left, fis)
            Return (False)
        End If
        Dim data(4) As Byte
        data = dis.ReadBytes(4)
        Dim fourcc As Integer = BitConverter.ToInt32(data, 0)
        left = left - DWORDSIZE
        data = dis.ReadBytes(4)
        Dim size As Integer = BitConverter.ToInt32(data, 0)
        left = left - DWORDSIZE
        ' Rejects sizes that are negative or larger than what is left in the parent, and LIST
        ' sizes too small to hold a list type.
        If size < 0 OrElse size > left OrElse (ToFourCC(LIST4CC) = fourcc AndAlso size < DWORDSIZE) Then
            Throw New IO.InvalidDataException("Invalid chunk size " & size)
        End If
        Dim paddedLen As Long
        If (ToFourCC(LIST4CC) = fourcc) Then
            inStreamDecodeHeader = False
            data = dis.ReadBytes(4)
            fourcc = BitConverter.ToInt32(data, 0)
            ' The list type word is already read, so the list body passed on is four bytes
            ' shorter; subtracting the full size afterwards accounts for it.
            ProcessAVIList(fourcc, size - DWORDSIZE, fis, dis)
            left = left - size
        Else
            ' Plain chunks are padded to an even length on disk; a 5-byte chunk uses 6 bytes, so
            ' the parent count drops by the padded length.
            paddedLen = size
            If ((size And 1) <> 0) Then
                paddedLen = paddedLen + 1
            End If
            ProcessAVIChunk(fourcc, size, paddedLen, fis, dis)
            left = left - paddedLen
        End If
        Return True
    End Function

    Private Function readElement(ByRef left As Long, ByVal fis As IO.FileStream, ByVal dis As IO.BinaryReader) As Boolean
        ' Same layout rules as readSubElement, applied to top-level chunks with the file remainder
        ' as the limit.
        If (left < TWODWORDSSIZE) Then
            skipData(left, fis)
            Return (False)
        End If
        Dim data(4) As Byte
        data = dis.ReadBytes(4)
        Dim fourcc As Integer = BitConverter.ToInt32(data, 0)
        left = left - DWORDSIZE
        data = dis.ReadBytes(4)
        Dim size As Integer = BitConverter.ToInt32(data, 0)
        left = left - DWORDSIZE
        ' A chunk claiming more bytes than remain in the file is an error, which scanRaw and
        ' isfileAVI turn into a False result.
        If size < 0 OrElse size > left OrElse (ToFourCC(LIST4CC) = fourcc AndAlso size < DWORDSIZE) Then
            Throw New IO.InvalidDataException("Invalid chunk size " & size)
        End If
        Dim paddedLen As Long
        If (ToFourCC(LIST4CC) = fourcc) Then
            inStreamDecodeHeader = False
            data = dis.ReadBytes(4)
            fourcc = BitConverter.ToInt32(data, 0)
            ProcessAVIList(fourcc, size - DWORDSIZE, fis, dis)
            left = left - size
        Else
            paddedLen = size
            If ((size And 1) <> 0) Then
                paddedLen = paddedLen + 1
            End If
            ProcessAVIChunk(fourcc, size, paddedLen, fis, dis)
            left = left - paddedLen
        End If
        Return True
    End Function

    Private Sub DecodeAVIHeader(ByVal size As Long, ByVal paddedLength As Long, ByVal fis As IO.FileStream, ByVal dis As IO.BinaryReader)
        ' Reads the whole padded chunk so the stream stays aligned, then marshals the start of it
        ' through a pinned handle into AVIHEADER.
        Dim binImg() As Byte = ReadStructureBytes(dis, paddedLength, System.Runtime.InteropServices.Marshal.SizeOf(GetType(AVIMAINHEADER)))
        Dim m As AVIMAINHEADER
        Dim dataHandle As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(binImg, System.Runtime.InteropServices.GCHandleType.Pinned)
        AVIHEADER = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(dataHandle.AddrOfPinnedObject(), m.GetType()), AVIMAINHEADER)
        ' A new main header starts a fresh stream table; CurrentStream is not reset here, only by
        ' the entry points.
        ReDim MYSTREAMS(-1)
        dataHandle.Free()
    End Sub

    ''' <summary>
    ''' Extra bytes beyond the structure are left in the array and ignored; a short chunk is
    ''' zero-filled up to structSize so marshalling never reads past the array.
    ''' </summary>
    Private Function ReadStructureBytes(ByVal dis As IO.BinaryReader, ByVal paddedLength As Long, ByVal structSize As Integer) As Byte()
        Dim data As Byte() = dis.ReadBytes(CInt(paddedLength))
        If data.Length < structSize Then
            Array.Resize(data, structSize)
        End If
        Return data
    End Function

    Private Sub DecodeAVIStream(ByVal size As Long, ByVal paddedLength As Long, ByVal fis As IO.FileStream, ByVal dis As IO.BinaryReader)
        ' Marks that the next JUNK chunk belongs to this stream header.
        inStreamDecodeHeader = True
        Dim binImg() As Byte = ReadStructureBytes(dis, paddedLength, System.Runtime.InteropServices.Marshal.SizeOf(GetType(AVISTREAMHEADER)))
        CurrentStream += 1
        ' Grows the table one slot at a time while keeping the earlier stream headers.
        If MYSTREAMS Is Nothing OrElse CurrentStream >= MYSTREAMS.Length Then
            ReDim Preserve MYSTREAMS(CurrentStream)
        End If
        Dim m As AVISTREAMHEADER
        Dim dataHandle As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(binImg, System.Runtime.InteropServices.GCHandleType.Pinned)
        MYSTREAMS(CurrentStream) = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(dataHandle.AddrOfPinnedObject, m.GetType), AVISTREAMHEADER)

        If MYSTREAMS(CurrentStream).fccType = streamtypeVIDEO Then
            HASVideo = True
        ElseIf MYSTREAMS(CurrentStream).fccType = streamtypeAUDIO Then
            HASAudio = True
        End If
    End Sub
    ''' <summary>
    ''' Joins two bytes as a little-endian 16-bit value; bytes 85 and 0 give 85, bytes 1 and 0 give
    ''' 1.
    ''' </summary>
    Private Function getIntFrom2Byte(ByVal byte1 As Byte, ByVal byte2 As Byte) As Integer
        Dim binImg(3) As Byte
        binImg(0) = byte1
        binImg(1) = byte2
        binImg(2) = 0
        binImg(3) = 0
        Return BitConverter.ToInt32(binImg, 0)

    End Function

    ''' <summary>
    ''' Called only while scanning; for a non-audio stream the bytes are read and dropped, which
    ''' still keeps the reader aligned.
    ''' </summary>
    Private Sub DecodeAVIStreamFormat(ByVal size As Long, ByVal paddedLength As Long, ByVal fis As IO.FileStream, ByVal dis As IO.BinaryReader)
        Dim binImg() As Byte = ReadStructureBytes(dis, paddedLength, System.Runtime.InteropServices.Marshal.SizeOf(GetType(STREAMFORMAT)))
        Dim m As STREAMFORMAT
        Dim dataHandle As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(binImg, System.Runtime.InteropServices.GCHandleType.Pinned)
        Dim infom As STREAMFORMAT = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(dataHandle.AddrOfPinnedObject(), m.GetType()), STREAMFORMAT)
        ' Uses the header stored for the same CurrentStream, so this needs a preceding strh in the
        ' same stream list.
        If MYSTREAMS(CurrentStream).fccType = streamtypeAUDIO Then
            Dim audioType As Integer = getIntFrom2Byte(infom.wFormatTag01, infom.wFormatTag02)
            ' The format tag replaces the handler code in fccHandler, and the two branches below
            ' test fccHandler.
            MYSTREAMS(CurrentStream).fccHandler = audioType
            If audioType = 176 Or audioType = 255 Or audioType = 384 Or audioType = 16707 Or audioType = 28781 Then 'aac extension rawaacplus
                mOutFormat = "AAC"
                audioFormat = New aac
                ' The stream length from the stream header is passed as the frame total; sample
                ' rate and channel count come from the format chunk, using only the low byte of
                ' the channel field.
                audioFormat.setTotalFrames(MYSTREAMS(CurrentStream).dwLength)
                audioFormat.mSampleRate = infom.dwSamplesPerSec
                audioFormat.mChannel = infom.wChannels01
                audioFormat._sampleRateIndex = audioFormat.getIndexFromSampleRate(audioFormat.mSampleRate)
                audioFormat._channelConfig = infom.wChannels01
            ElseIf MYSTREAMS(CurrentStream).fccHandler = ckidMP3 Or MYSTREAMS(CurrentStream).fccHandler = 80 Then 'mp3 extension
                mOutFormat = "MP3"
                audioFormat = New mp3
                audioFormat.setTotalFrames(MYSTREAMS(CurrentStream).dwLength)

            ElseIf MYSTREAMS(CurrentStream).fccHandler = 1 Then 'Wav  PCM
                mOutFormat = "WAV"
                audioFormat = New wav
                ' For PCM the parser gets a fixed allocation and the rate, channel count and bit
                ' depth; no frame total is set.
                audioFormat.Allocate(2000000)
                audioFormat.SampleRate = infom.dwSamplesPerSec
                audioFormat.ChannelCount = infom.wChannels01
                audioFormat.BitsPerSample = infom.wBitsPerSample01

            Else
                ' Any other tag ends the scan, because scanRaw catches the exception and returns
                ' False.
                Throw New Exception("Unssuported Audio format. Only MP3 in AVI file is supported")
            End If

        End If

    End Sub

    Dim m_frameRate As Double
    Dim m_maxBitRate As Integer
    Dim m_totalFrames As Integer
    Dim m_numStreams As Integer
    Dim m_width As Integer
    Dim m_height As Integer
    Dim m_isft As String
    Dim m_vidDataRate As Double
    Dim m_vidHandler As String

    Dim m_audDataRate As Double
    Dim m_audHandler As String
    Dim m_numChannels As Integer
    Dim m_samplesPerSec As Integer
    Dim m_bitsPerSec As Integer
    Dim m_bitsPerSample As Integer

    ''' <summary>
    ''' Dispatches a plain chunk by id; every branch either reads or seeks past paddedLength bytes
    ''' so the caller's count matches the stream position, except the audio data branch while not
    ''' scanning, which reads nothing.
    ''' </summary>
    Private Sub ProcessAVIChunk(ByVal FourCC As Long, ByRef size As Long, ByRef paddedLength As Long, ByVal fis As IO.FileStream, ByVal dis As IO.BinaryReader)
        If (ckidMainAVIHeader = FourCC) Then
            DecodeAVIHeader(size, paddedLength, fis, dis)
        ElseIf (ckidAVIStreamHeader = FourCC) Then
            DecodeAVIStream(size, paddedLength, fis, dis)
        ElseIf (ckidStreamFormat = FourCC) Then
            If scanRawboolean Then
                DecodeAVIStreamFormat(size, paddedLength, fis, dis)
            Else
                ' Outside scanRaw the format chunk is skipped, so isfileAVI never builds a parser.
                skipData(paddedLength, fis)
            End If
        ElseIf (ckidAVIOldIndex = FourCC) Then
            skipData(paddedLength, fis)
        ElseIf (ckidAVIIndex = FourCC) Then
            skipData(paddedLength, fis)
        ElseIf (ckidAVIISFT = FourCC) Then
            skipData(paddedLength, fis)
        ElseIf (ckidAVIJUNK = FourCC) Then
            If scanRawboolean And inStreamDecodeHeader Then
                ' The padded chunk is read whole, so no separate skip is needed afterwards.
                Dim binImg() As Byte = dis.ReadBytes(CInt(paddedLength))

                If binImg.Length >= 12 Then
                    Dim binTest(3) As Byte
                    ' Bytes 8 to 11 of the JUNK chunk are read as a little-endian integer; 0 or 1
                    ' sets the chunk id of the matching stream type back to its default.
                    binTest(0) = binImg(8)
                    binTest(1) = binImg(9)
                    binTest(2) = binImg(10)
                    binTest(3) = binImg(11)
                    Dim testResult As Integer = BitConverter.ToInt32(binTest, 0)

                    If MYSTREAMS(CurrentStream).fccType = streamtypeVIDEO Then
                        If testResult = 0 Or testResult = 1 Then
                            videoTitle = "00dc"
                        End If
                    ElseIf MYSTREAMS(CurrentStream).fccType = streamtypeAUDIO Then
                        If testResult = 0 Or testResult = 1 Then
                            audioTitle = "01wb"
                        End If
                    End If
                End If
                ' Clears the flag so later JUNK chunks in the same list are skipped.
                inStreamDecodeHeader = False
            Else
                skipData(paddedLength, fis)
            End If

        ElseIf audioTitle = FromFourCC(FourCC) Then
            If scanRawboolean Then
                ' Do Scan
                Dim frameStart As Long
                Dim frameLen As Long
                Dim framePadding As Integer
                Dim pos As Long
                Dim oldSeek As Long
                ' The file position of the chunk's data start, before any bytes are read; it is
                ' passed to the analyzer with the chunk.
                Dim originalFilePos As Long = fis.Position
                Dim seekPos As Long
                ' Only size bytes are read, without the pad byte; the pad is skipped at the end of
                ' this branch.
                Dim recievedData(size - 1) As Byte

                recievedData = dis.ReadBytes(size)
                pos = 0
                seekPos = 0
                frameLen = 0
                framePadding = 0
                frameStart = 0
                Dim tester(0 To 12) As Byte
                oldSeek = 0
                ' Only MP3 chunks are walked frame by frame; an AAC or PCM chunk is analysed whole.
                If mOutFormat <> "MP3" Then
                    ' The whole chunk array replaces tester, so the analyzer below receives every
                    ' byte rather than one 12-byte header.
                    tester = recievedData
                    GoTo AnalyzeTest
                End If
                ' On the first MP3 chunk only, looks for a start offset where five frames in a row
                ' parse.
                If mFirstFrame Then
                    mFirstFrame = False
                    Dim foundFrame As Boolean = False
                    Dim frameLen1 As Long = 0
                    Dim thisFrameLen As Long = 0
                    Dim tester1(0 To 12) As Byte
                    Dim framePadding1 As Long = 0
                    Dim cntFrame As Integer
                    Dim tempParser1 As mp3
                    ' Each pass tries one start byte; a failed frame moves the start by one, and
                    ' the search gives up after start offsets above 100000 or when twelve header
                    ' bytes no longer fit in the chunk.
                    Do Until foundFrame
                        If oldSeek > 1000 * 100 Then
                            Exit Do
                        End If
                        oldSeek = frameStart
                        frameLen1 = 0
                        cntFrame = 0
                        Do

                            If frameStart + frameLen1 + 12 > size Then
                                GoTo ExitSeek
                            End If
                            ' Copies the 12 bytes at the candidate frame position into a fresh mp3
                            ' parser's input; frameLen1 adds up the lengths of the frames parsed
                            ' so far from this start.
                            Array.Copy(recievedData, frameStart + frameLen1, tester1, 0, 12)

                            tempParser1 = New mp3
                            Dim hasFrameBool As Boolean
                            thisFrameLen = 0
                            framePadding1 = 0
                            hasFrameBool = tempParser1.getFrameLen(tester1, thisFrameLen, framePadding1)
                            frameLen1 += thisFrameLen
                            If hasFrameBool = False Then
                                frameStart += 1
                                GoTo NextSeek
                            End If
                            cntFrame = cntFrame + 1


                        Loop While (cntFrame <= 4)
                        ' Reached only after five frame headers parsed back to back from
                        ' frameStart.
                        foundFrame = True
NextSeek:
                    Loop
ExitSeek:
                    ' oldSeek holds the last start tried, which is the found start on success and
                    ' the last candidate when the data ran out.
                    headerOffset = oldSeek
                End If
                GoTo EndTest

NextFrame:
                ' Counts every frame header visited and publishes the count through
                ' AppSettings.FramesScanned.
                counter = counter + 1
                AppSettings.FramesScanned = counter
                ' A header split across the previous chunk boundary is finished here: its first 12
                ' minus HeaderLeft bytes were saved, and the rest come from the start of this
                ' chunk.
                If HeaderInProgress Then
                    HeaderInProgress = False
                    Array.Copy(recievedData, 0, HeaderTransFrame, 12 - HeaderLeft, HeaderLeft)
                    audioFormat.getFrameLen(HeaderTransFrame, frameLen, framePadding)
                    ' The frame began in the previous chunk, so only its remaining length lies in
                    ' this one; with 5 bytes saved (HeaderLeft 7) and a 418-byte frame, the next
                    ' header is at offset 413.
                    headerOffset = frameLen - (12 - HeaderLeft)
                    Array.Copy(recievedData, seekPos + headerOffset, tester, 0, 12)
                Else
                    ' Fewer than 12 bytes remain, so they are saved and the next chunk completes
                    ' the header.
                    If seekPos + headerOffset + 12 > size Then
                        HeaderInProgress = True
                        ' With a 1000-byte chunk and the header at 995, 5 bytes are saved and
                        ' HeaderLeft becomes 7.
                        HeaderLeft = 12 - (size - (seekPos + headerOffset))
                        Array.Copy(recievedData, seekPos + headerOffset, HeaderTransFrame, 0, size - (seekPos + headerOffset))
                        headerOffset = 0
                        GoTo AnalyzeTest
                    Else
                        Array.Copy(recievedData, seekPos + headerOffset, tester, 0, 12)
                        ' If the expected position has no sync byte, FindSync moves to the next
                        ' sync pattern and seekPos is adjusted so seekPos plus headerOffset points
                        ' at it.
                        If tester(0) <> &HFF Then
                            seekPos = FindSync(recievedData, size, seekPos + headerOffset) - headerOffset
                            ' No sync found (-1) ends frame walking for this chunk and sends the
                            ' chunk to analysis.
                            If seekPos + headerOffset < 0 Then
                                headerOffset = 0
                                GoTo AnalyzeTest
                            End If
                            Array.Copy(recievedData, seekPos + headerOffset, tester, 0, 12)
                        End If
                    End If
                End If


                ' The byte after the sync byte must be one of the six values FindSync accepts; any
                ' other value ends the scan with an exception.
                If recievedData(seekPos + headerOffset + 1) = 250 Or _
                   recievedData(seekPos + headerOffset + 1) = 251 Or _
                   recievedData(seekPos + headerOffset + 1) = 253 Or _
                   recievedData(seekPos + headerOffset + 1) = 242 Or _
                   recievedData(seekPos + headerOffset + 1) = 243 Or _
                   recievedData(seekPos + headerOffset + 1) = 245 Then


                    audioFormat.getFrameLen(tester, frameLen, framePadding)
                    ' A zero length would never advance seekPos, so walking stops for this chunk.
                    If frameLen = 0 Then
                        headerOffset = 0
                        GoTo AnalyzeTest
                    End If
                    seekPos = seekPos + frameLen
                    If seekPos + headerOffset < size Then
                        GoTo EndTest
                    Else
                        ' The overshoot past the chunk end becomes the start offset in the next
                        ' chunk; a frame at 800 of length 418 in a 1000-byte chunk leaves
                        ' headerOffset 218.
                        headerOffset = seekPos + headerOffset - size
                        GoTo AnalyzeTest
                    End If
                Else
                    Throw New Exception("Failed Analyze Frame - reported bits failed")
                End If
EndTest:
                If seekPos + headerOffset < size Then
                    GoTo NextFrame
                End If
AnalyzeTest:
                ' Called once per chunk, after any frame walking, with the chunk size and its file
                ' position; a False result aborts the scan.
                If mOutFormat = "WAV" Then
                    If audioFormat.RecordBlock(tester, size, originalFilePos) = False Then
                        Throw New Exception("Failed Analyze Frame")
                    End If
                ElseIf audioFormat.AnalyzeFrame(tester, size, originalFilePos) = False Then

                    Throw New Exception("Failed Analyze Frame")
                End If
                ' The cancel flag is checked once per audio chunk, and the exception makes scanRaw
                ' return False.
                If AppSettings.CancelRequested Then
                    Throw New Exception("cancelled")
                End If
                ' Skips the pad byte of an odd-sized chunk that was read without it, keeping the
                ' next chunk header aligned.
                If paddedLength > size Then
                    skipData(paddedLength - size, fis)

                End If

            End If

        Else
            ' Every chunk id not handled above, including video data, is skipped at its padded
            ' length.
            skipData(paddedLength, fis)
        End If

    End Sub

    ' Start Mp3 Header Test

    Private Function FindSync(ByRef xbdata() As Byte, ByVal length As Long, ByVal start As Long) As Long
        ' Scans from start up to length minus 2 so the following byte can always be read; returns
        ' the first matching index or -1.
        Dim syncIndex As Long = -1
        Dim i As Integer
        For i = start To length - 2
            If ((xbdata(0 + i) = &HFF) AndAlso ((xbdata(1 + i) = 250) Or (xbdata(1 + i) = 251) Or (xbdata(1 + i) = 253) Or (xbdata(1 + i) = 242) Or (xbdata(1 + i) = 243) Or (xbdata(1 + i) = 245))) Then
                ' Synch word found
                syncIndex = i
                Exit For
            End If
        Next i
        Return syncIndex ' Not found
    End Function

    ' End MP3 Header Test

    Public FORMATENTRY As String = "AVI"

    ''' <summary>
    ''' These three fields carry a frame header split across two audio chunks: the bytes seen so far
    ''' and how many are still missing.
    ''' </summary>
    Private HeaderInProgress As Boolean = False
    Private HeaderLeft As Integer = 0
    Private HeaderTransFrame(12) As Byte

    ''' <summary>
    ''' A running count of MP3 frame headers, not reset by either entry point.
    ''' </summary>
    Dim counter As Long = 0
    ''' <summary>
    ''' The reverse of ToFourCC, low byte first; &amp;H62773130 gives "01wb".
    ''' </summary>
    Private Function FromFourCC(ByVal FourCC As Integer) As String
        Dim fourChar(0 To 3) As Char
        fourChar(0) = ChrW(FourCC And &HFF)
        fourChar(1) = ChrW(FourCC >> 8 And &HFF)
        fourChar(2) = ChrW(FourCC >> 16 And &HFF)
        fourChar(3) = ChrW(FourCC >> 24 And &HFF)
        Return New String(fourChar)
    End Function

    ''' <summary>
    ''' Seeks forward from the current position by size bytes; size is not changed even though it is
    ''' passed by reference.
    ''' </summary>
    Private Sub skipData(ByRef size As Long, ByVal fis As IO.FileStream)
        fis.Seek(size, IO.SeekOrigin.Current)
    End Sub

End Class
