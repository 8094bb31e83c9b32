Imports System.IO

''' <summary>
''' Reads a big-endian, atom-structured file in stages that hand results to each other through
''' Shared fields. CheckContainer finds the top-level moov atom, FindSoundTrack finds the selected
''' trak inside it, and ReadSampleTables fills the frame tables from that trak. CountFrames, Decode
''' and ExportAdts then walk those tables. Because the state is Shared, every instance reads and
''' overwrites the same values, so the stages must run in this order for one file at a time.
''' </summary>
Public NotInheritable Class ContainerReader

    ''' <summary>
    ''' BlockSizes, MapKeys and MapValues are sized from an entry count with ReDim X(n), which
    ''' allocates n + 1 elements. Each therefore keeps one zero slot past the last entry read, and
    ''' the frame loops stop at GetUpperBound(0) - 1 or GetLength(0) - 1 because of that extra slot.
    ''' </summary>
    Friend Shared BlockSizes() As Integer
    ''' <summary>
    ''' Absolute file offsets of each chunk of frames, filled from the stco atom; the walkers seek
    ''' to element 0 first and then jump from chunk to chunk.
    ''' </summary>
    Friend Shared SegmentOffsets() As Integer
    ''' <summary>
    ''' Run table from the stsc atom: MapKeys holds 1-based chunk numbers where a new
    ''' frames-per-chunk count starts, and MapValues holds that count.
    ''' </summary>
    Friend Shared MapKeys() As Integer
    Friend Shared MapValues() As Integer

    Public IsReady As Boolean = False
    ''' <summary>
    ''' Set to True by FindSoundTrack when it finds the trak it selects.
    ''' </summary>
    Public HasSound As Boolean = False
    Public Codec As String = String.Empty
    Public ItemCount As Long = 0
    ''' <summary>
    ''' Late-bound object created by CheckContainer. Every call on it goes through CallByName with
    ''' member names taken from StringTable, so ResetSession and Decode need CheckContainer to have
    ''' run on this instance first.
    ''' </summary>
    Public Session As Object
    Public OffsetBase As Long = -29
    Public SentinelValue As Long = -9999
    Public Checkpoint As Long = 0
    Public LastIndex As Long = -1

    Private ConfigByte1 As Byte   'Esds audio config
    ''' <summary>
    ''' Both bytes default to 18 and 16 when FindSoundTrack or Decode finds no value. WriteAdtsFrame
    ''' builds two header fields from their bits.
    ''' </summary>
    Private ConfigByte2 As Byte
    ''' <summary>
    ''' Counts the frames handed to the session in the current Decode; each increment is copied to
    ''' AppSettings.FramesScanned for progress.
    ''' </summary>
    Private FramesRead As Long = 0

    ''' <summary>
    ''' CheckContainer writes this same StringTable entry to a property of the new Session.
    ''' </summary>
    Public Version As String = StringTable.rt(-116414767)
    Public Author As String
    Public Description As String
    Public Comment As String
    Public Name As String
    Public Copyright As String
    Public Notes As String
    Public Category As String

    ''' <summary>
    ''' Each atom constant is the four name bytes read as a big-endian Int32, the same way every
    ''' loop builds atomType. For example, 'free' is bytes 102,114,101,101, which is 0x66726565, or
    ''' 1718773093.
    ''' </summary>
    Private Shared FreeAtom As Integer = 1718773093  'free
    Private Shared JunkAtom As Integer = 1786080875  'junk
    Private Shared MvhdAtom As Integer = 1835295092  'mvhd
    Private Shared MoovAtom As Integer = 1836019574  'moov
    Private Shared PnotAtom As Integer = 1886285684  'pnot
    Private Shared SkipAtom As Integer = 1936419184  'skip
    Private Shared WideAtom As Integer = 2003395685  'wide
    Private Shared PictAtom As Integer = 1885954932  'pict
    Private Shared FtypAtom As Integer = 1718909296  'ftyp
    Private Shared CmovAtom As Integer = 1668116342  'cmov
    Private Shared StcoAtom As Integer = 1937007471  'stco
    Private Shared StszAtom As Integer = 1937011578  'stsz
    Private Shared Co64Atom As Integer = 1129264692  'CO64
    Private Shared TrakAtom As Integer = 1953653099  'trak
    Private Shared MdiaAtom As Integer = 1835297121  'mdia
    Private Shared MinfAtom As Integer = 1835626086  'minf
    Private Shared StblAtom As Integer = 1937007212  'stbl
    Private Shared StscAtom As Integer = 1937011555  'stsc
    Private Shared UdtaAtom As Integer = 1969517665  'udta
    Private Shared MetaAtom As Integer = 1835365473  'meta
    ''' <summary>
    ''' Every atom starts with a 4-byte big-endian size, which includes these 8 bytes, followed by a
    ''' 4-byte type.
    ''' </summary>
    Private Shared AtomHeaderSize As Integer = 8

    ''' <summary>
    ''' Shared positions found by the scanners. ChunkStart/ChunkSize hold the mvhd atom's offset and
    ''' size, DataOffset/DataEnd hold moov's, DataBase/DataLength hold the selected trak's, and
    ''' BlockCount is the number of frame sizes read.
    ''' </summary>
    Friend Shared HasLoopRegion As Boolean = False
    Friend Shared ChunkStart As Integer = 0
    Friend Shared ChunkSize As Integer = 0
    Friend Shared DataOffset As Integer = 0
    Friend Shared DataEnd As Integer = 0
    Friend Shared DataBase As Integer = 0
    Friend Shared DataLength As Integer = 0
    Friend Shared BlockCount As Integer = 0
    Friend Shared AuxCount As Integer = 0

    ''' <summary>
    ''' Calls a session member with 0. Decode calls the member with the same name, passing the
    ''' counted frame total instead.
    ''' </summary>
    Public Sub ResetSession()
        CallByName(Session, StringTable.rt(-116415143), CallType.Method, 0)
    End Sub

    ''' <summary>
    ''' Returns 0 when the ADTS file was written and -1 otherwise.
    ''' </summary>
    Public Function ConvertFile(ByVal SourcePath As String, ByVal TargetPath As String, ByVal Options As String) As Integer
        HasLoopRegion = False
        ChunkStart = 0
        ChunkSize = 0
        DataOffset = 0
        DataEnd = 0
        DataBase = 0
        DataLength = 0
        BlockCount = 0
        AuxCount = 0
        ' Every Shared field is cleared and each table is cut back to one element, so values left
        ' by an earlier file cannot steer the scans of this one.
        ReDim BlockSizes(0)
        ReDim SegmentOffsets(0)
        ReDim MapKeys(0)
        ReDim MapValues(0)
        Return ExportAdts(SourcePath, TargetPath)
    End Function

    ''' <summary>
    ''' Walks the top-level atoms from the start to the end of the file. It returns False as soon as
    ''' it meets a type outside the accepted list or any read error occurs. Otherwise it records
    ''' where mvhd and moov sit, creates the Session, runs FindSoundTrack, and returns True only if
    ''' an ftyp or moov atom was seen. The FindSoundTrack result does not change the return value.
    ''' </summary>
    Public Function CheckContainer(ByVal FilePath As String) As Boolean
        Dim readSize As Integer
        Dim buffer() As Byte
        Dim reader As BinaryReader
        Dim stream As FileStream = Nothing                'ファイルストリームを格納するための変数
        reader = Nothing
        readSize = 4096
        Dim position As Integer = 0
        Dim isValid As Boolean = False
        buffer = New Byte(3) {}
        Dim atomSize As Integer
        Dim atomType As Integer

        Try
            stream = New FileStream(FilePath, FileMode.Open)
            reader = New BinaryReader(stream)
            position = 0

            Do While stream.Position < stream.Length                'ファイルの終わりまでデータを読み込む
                buffer = reader.ReadBytes(4)
                ' BitConverter reads in machine order, so the big-endian bytes are reversed first
                ' on little-endian hardware. Every 4-byte read in this class follows the same
                ' pattern.
                If BitConverter.IsLittleEndian Then                 'リトルエンディアンの場合
                    Array.Reverse(buffer)                          'チャンクサイズをビックエンディアンに変換
                End If
                atomSize = BitConverter.ToInt32(buffer, 0)
                buffer = reader.ReadBytes(4)
                If BitConverter.IsLittleEndian Then
                    Array.Reverse(buffer)
                End If
                atomType = BitConverter.ToInt32(buffer, 0)
                ' position tracks the absolute file offset of the byte after the header just read,
                ' so position - 8 is that atom's start.
                position = position + AtomHeaderSize

                ' Any top-level type outside this list makes the whole file rejected. The reader
                ' and stream are closed here because this Return leaves before the shared Close
                ' calls below.
                If atomType <> FreeAtom AndAlso atomType <> JunkAtom AndAlso atomType <> MvhdAtom AndAlso atomType <> MoovAtom AndAlso atomType <> PnotAtom AndAlso atomType <> SkipAtom AndAlso atomType <> WideAtom AndAlso atomType <> PictAtom AndAlso atomType <> StszAtom AndAlso atomType <> StcoAtom AndAlso atomType <> FtypAtom Then
                    reader.Close()
                    stream.Close()
                    Return False
                End If

                If atomType = FtypAtom Then
                    isValid = True
                End If
                If atomType = MvhdAtom Then
                    ChunkStart = position - AtomHeaderSize
                    ChunkSize = atomSize
                End If
                ' A moov atom at offset 32 with size 5000 sets DataOffset = 32 and DataEnd = 5000,
                ' which FindSoundTrack then uses as the bounds of its search.
                If atomType = MoovAtom Then
                    isValid = True
                    DataOffset = position - AtomHeaderSize
                    DataEnd = atomSize
                    HasLoopRegion = True
                End If

                ' A size of zero or less is handled as header-only, so the next header is read
                ' directly after these 8 bytes.
                If atomSize > 0 Then
                    position = position + (atomSize - AtomHeaderSize)
                    stream.Seek(atomSize - AtomHeaderSize, SeekOrigin.Current)
                Else
                    position = position + 0
                    stream.Seek(0, SeekOrigin.Current)
                End If
            Loop

            reader.Close()
            stream.Close()
        Catch ex As Exception
            If reader IsNot Nothing Then reader.Close()
            If stream IsNot Nothing Then stream.Close()
            Return False
        End Try

        ' The session is created only on the paths that reach this point; the early Return False
        ' paths leave Session as it was.
        Session = New aac()
        CallByName(Session, StringTable.rt(-116416324), CallType.Let, StringTable.rt(-116414767))
        FindSoundTrack(FilePath)
        Return isValid
    End Function

    ''' <summary>
    ''' Searches the children of the moov atom found by CheckContainer for a trak whose body carries
    ''' a four-byte marker at offset 148 or 168. It records that trak's absolute offset and size for
    ''' ReadSampleTables and captures two configuration bytes. It returns False when no trak
    ''' matches, when DataEnd is 0, or on any error.
    ''' </summary>
    Public Function FindSoundTrack(ByVal FilePath As String) As Boolean
        Dim readSize As Integer
        Dim buffer() As Byte
        Dim reader As BinaryReader
        Dim stream As FileStream = Nothing
        reader = Nothing
        readSize = 4096
        Dim startPosition As Integer = 0
        buffer = New Byte(3) {}
        Dim position As Integer
        Dim atomSize As Integer
        Dim atomType As Integer
        Dim index As Integer

        Try
            stream = New FileStream(FilePath, FileMode.Open)
            reader = New BinaryReader(stream)
            startPosition = 0
            ' The seek skips the moov header. position counts bytes from the start of moov, so it
            ' starts at 8 and the loop ends once the child sizes add up to moov's size.
            stream.Seek(DataOffset, SeekOrigin.Begin)
            position = 0
            position = position + AtomHeaderSize
            stream.Seek(AtomHeaderSize, SeekOrigin.Current)

            Do While position < DataEnd
                buffer = reader.ReadBytes(4)
                If BitConverter.IsLittleEndian Then
                    Array.Reverse(buffer)
                End If
                atomSize = BitConverter.ToInt32(buffer, 0)
                buffer = reader.ReadBytes(4)
                If BitConverter.IsLittleEndian Then
                    Array.Reverse(buffer)
                End If
                atomType = BitConverter.ToInt32(buffer, 0)

                If atomType = TrakAtom Then
                    ' This check rejects a size smaller than its own header, or larger than the
                    ' bytes left, before the body buffer is allocated.
                    If atomSize < AtomHeaderSize OrElse atomSize - AtomHeaderSize > stream.Length - stream.Position Then
                        Throw New InvalidDataException()
                    End If
                    Dim trakData(atomSize - AtomHeaderSize - 1) As Byte
                    ' ReadBytes consumes the whole trak body, so a non-matching trak needs no
                    ' extra seek before the next header.
                    trakData = reader.ReadBytes(atomSize - AtomHeaderSize)
                    ' In VB, And binds tighter than Or, so this tests the first group of four
                    ' bytes or the second group. The Length > 171 guard, joined with AndAlso,
                    ' keeps every index in range.
                    If trakData.Length > 171 AndAlso (trakData(148) = 115 And trakData(149) = 111 And trakData(150) = 117 And trakData(151) = 110 Or trakData(168) = 115 And trakData(169) = 111 And trakData(170) = 117 And trakData(171) = 110) Then
                        HasSound = True
                        Codec = StringTable.rt(-116414803)
                        ' position still points at this trak's header relative to moov, so adding
                        ' DataOffset gives the trak's absolute file offset.
                        DataBase = DataOffset + position
                        DataLength = atomSize
                        ConfigByte1 = 18
                        ConfigByte2 = 16
                        index = 0
                        ' The loop ends at Length - 32 so that index + 31 stays inside the body.
                        ' The first match wins, and if none is found the defaults set above stay
                        ' in place.
                        For index = 0 To trakData.Length - 32
                            If trakData(index) = 101 And trakData(index + 1) = 115 And trakData(index + 2) = 100 And trakData(index + 3) = 115 Then
                                ConfigByte1 = trakData(index + 30)
                                ConfigByte2 = trakData(index + 31)
                                Exit For
                            End If
                        Next
                        ' Closing the BinaryReader also closes the FileStream under it.
                        reader.Close()
                        Return True
                    End If
                Else
                    stream.Seek(atomSize - AtomHeaderSize, SeekOrigin.Current)
                End If
                ' For both branches the read position now sits at the next child, so position
                ' advances by the full atom size.
                position = position + atomSize
            Loop

            reader.Close()
            stream.Close()
        Catch ex As Exception
            If reader IsNot Nothing Then reader.Close()
            If stream IsNot Nothing Then stream.Close()
            Return False
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Scans a udta body for several four-byte tag values and copies the text or byte found near
    ''' each match into the metadata fields. Any exception, including an offset running past either
    ''' end of the buffer, ends the scan silently, and fields assigned before it stay set.
    ''' </summary>
    Private Sub ParseMetadata(ByVal data() As Byte, ByVal length As Long)
        Dim index As Integer
        Dim tagSize As Long
        Dim tagValue As Long

        Try
            If BitConverter.IsLittleEndian Then
                ' The whole buffer is reversed once, so ToInt32 at each offset reads the bytes as
                ' a big-endian value. All nearby fields are therefore found at mirrored positions:
                ' a size word at index - 4 and the text ending 16 bytes before the match.
                Array.Reverse(data)
            End If
            tagSize = 0

            For index = 0 To CInt(length - 1)
                tagValue = BitConverter.ToInt32(data, index)
                Select Case tagValue
                    Case -1452383891
                        tagSize = BitConverter.ToInt32(data, index - 4)
                        Dim copyrightBytes(CInt(tagSize - 16 - 1)) As Byte
                        ' The copy starts at index - tagSize. For example, a match at index 100
                        ' with tagSize 24 copies the 8 bytes at 76..83, which are reversed back
                        ' into reading order before UTF-8 decoding.
                        Array.Copy(data, index - 16 - (tagSize - 16), copyrightBytes, 0, tagSize - 16)
                        If BitConverter.IsLittleEndian Then
                            Array.Reverse(copyrightBytes)
                        End If
                        Copyright = System.Text.Encoding.UTF8.GetString(copyrightBytes)
                    Case -1455336876
                        tagSize = BitConverter.ToInt32(data, index - 4)
                        Dim descriptionBytes(CInt(tagSize - 16 - 1)) As Byte
                        Array.Copy(data, index - 16 - (tagSize - 16), descriptionBytes, 0, tagSize - 16)
                        If BitConverter.IsLittleEndian Then
                            Array.Reverse(descriptionBytes)
                        End If
                        Description = System.Text.Encoding.UTF8.GetString(descriptionBytes)
                    Case -1453233054
                        tagSize = BitConverter.ToInt32(data, index - 4)
                        Dim authorBytes(CInt(tagSize - 16 - 1)) As Byte
                        Array.Copy(data, index - 16 - (tagSize - 16), authorBytes, 0, tagSize - 16)
                        If BitConverter.IsLittleEndian Then
                            Array.Reverse(authorBytes)
                        End If
                        Author = System.Text.Encoding.UTF8.GetString(authorBytes)
                    Case -1452841618
                        tagSize = BitConverter.ToInt32(data, index - 4)
                        Dim nameBytes(CInt(tagSize - 16 - 1)) As Byte
                        Array.Copy(data, index - 16 - (tagSize - 16), nameBytes, 0, tagSize - 16)
                        If BitConverter.IsLittleEndian Then
                            Array.Reverse(nameBytes)
                        End If
                        Name = System.Text.Encoding.UTF8.GetString(nameBytes)
                    ' These two tags store a single byte, and the field receives its decimal
                    ' digits rather than decoded text.
                    Case 1735291493
                        Name = data(index - 18).ToString()
                    Case 1953655662
                        Notes = data(index - 20).ToString()
                    Case -1453039239
                        tagSize = BitConverter.ToInt32(data, index - 4)
                        Dim categoryBytes(CInt(tagSize - 16 - 1)) As Byte
                        Array.Copy(data, index - 16 - (tagSize - 16), categoryBytes, 0, tagSize - 16)
                        If BitConverter.IsLittleEndian Then
                            Array.Reverse(categoryBytes)
                        End If
                        Category = System.Text.Encoding.UTF8.GetString(categoryBytes)
                End Select
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Walks the selected trak found by FindSoundTrack. It steps into mdia, minf and stbl, and
    ''' loads the stsc run table, the stco chunk offsets, the stsz frame sizes and the udta metadata
    ''' into the Shared arrays and fields. It returns True only when both the stsz and stco atoms
    ''' were read.
    ''' </summary>
    Public Function ReadSampleTables(ByVal FilePath As String) As Boolean
        Dim readSize As Integer
        Dim buffer() As Byte
        Dim reader As BinaryReader
        Dim stream As FileStream = Nothing
        reader = Nothing
        readSize = 4096
        Dim position As Integer = 0
        buffer = New Byte(3) {}
        Dim hasOffsets As Boolean = False
        Dim hasSizes As Boolean = False
        Dim atomType As Integer
        Dim atomSize As Integer
        Dim versionFlags As Integer
        Dim entryCount As Integer
        Dim stscRead As Integer
        Dim entryIndex As Integer
        Dim offsetIndex As Integer
        Dim stcoRead As Integer
        Dim sizeIndex As Integer

        Try
            stream = New FileStream(FilePath, FileMode.Open)
            reader = New BinaryReader(stream)
            position = 0
            ' The read starts just past the trak header. position counts bytes of the trak body
            ' and is compared against DataLength, the full trak size.
            stream.Seek(DataBase + AtomHeaderSize, SeekOrigin.Begin)

            Do While position < DataLength
                buffer = reader.ReadBytes(4)
                ' An empty read means the end of the file, which ends the walk without an error.
                If buffer.Length = 0 Then
                    Exit Do
                End If
                If BitConverter.IsLittleEndian Then
                    Array.Reverse(buffer)
                End If
                atomSize = BitConverter.ToInt32(buffer, 0)
                buffer = reader.ReadBytes(4)
                If BitConverter.IsLittleEndian Then
                    Array.Reverse(buffer)
                End If
                atomType = BitConverter.ToInt32(buffer, 0)

                ' For these container atoms only the header is consumed, so the next read lands on
                ' their first child and the walk descends into them.
                If atomType = MdiaAtom Then
                    position = position + AtomHeaderSize
                ElseIf atomType = MinfAtom Then
                    position = position + AtomHeaderSize
                ElseIf atomType = StblAtom Then
                    position = position + AtomHeaderSize
                ElseIf atomType = StscAtom Then
                    stscRead = 0
                    position = position + AtomHeaderSize
                    stscRead = stscRead + AtomHeaderSize
                    ' The version/flags word is read and then not used.
                    buffer = reader.ReadBytes(4)
                    If BitConverter.IsLittleEndian Then
                        Array.Reverse(buffer)
                    End If
                    versionFlags = BitConverter.ToInt32(buffer, 0)
                    buffer = reader.ReadBytes(4)
                    If BitConverter.IsLittleEndian Then
                        Array.Reverse(buffer)
                    End If
                    entryCount = BitConverter.ToInt32(buffer, 0)
                    ' Each entry takes 12 bytes, so a count larger than the remaining bytes
                    ' divided by 12 is rejected before the arrays are allocated.
                    If entryCount > (stream.Length - stream.Position) \ 12 Then
                        Throw New InvalidDataException()
                    End If
                    ReDim MapKeys(entryCount)
                    ReDim MapValues(entryCount)
                    For entryIndex = 0 To entryCount - 1
                        buffer = reader.ReadBytes(4)
                        If BitConverter.IsLittleEndian Then
                            Array.Reverse(buffer)
                        End If
                        MapKeys(entryIndex) = BitConverter.ToInt32(buffer, 0)
                        buffer = reader.ReadBytes(4)
                        If BitConverter.IsLittleEndian Then
                            Array.Reverse(buffer)
                        End If
                        MapValues(entryIndex) = BitConverter.ToInt32(buffer, 0)
                        ' The third word of each 12-byte entry is read only to move past it.
                        buffer = reader.ReadBytes(4)
                        position = position + 12
                        stscRead = stscRead + 12
                    Next
                ElseIf atomType = StcoAtom Then
                    stcoRead = 0
                    position = position + AtomHeaderSize
                    buffer = reader.ReadBytes(4)
                    buffer = reader.ReadBytes(4)
                    position = position + AtomHeaderSize
                    ' stcoRead now counts the 8-byte header, the version/flags word and the
                    ' entry-count word. The offsets that follow fill the rest of atomSize.
                    stcoRead = stcoRead + AtomHeaderSize * 2
                    If atomSize - stcoRead > stream.Length - stream.Position Then
                        Throw New InvalidDataException()
                    End If
                    ' An stco of size 16 + 4n gives n offsets in an array with n + 1 elements.
                    ReDim SegmentOffsets((atomSize - stcoRead) \ 4)
                    offsetIndex = 0
                    Do While stcoRead < atomSize
                        buffer = reader.ReadBytes(4)
                        If BitConverter.IsLittleEndian Then
                            Array.Reverse(buffer)
                        End If
                        SegmentOffsets(offsetIndex) = BitConverter.ToInt32(buffer, 0)
                        position = position + 4
                        stcoRead = stcoRead + 4
                        offsetIndex = offsetIndex + 1
                    Loop
                    hasOffsets = True
                ElseIf atomType = UdtaAtom Then
                    If atomSize - AtomHeaderSize > stream.Length - stream.Position Then
                        Throw New InvalidDataException()
                    End If
                    Dim userData(atomSize) As Byte
                    userData = reader.ReadBytes(atomSize - AtomHeaderSize)
                    position = position + atomSize
                    ' Only the body is passed, without the 8-byte header, and the length passed
                    ' equals the number of bytes read.
                    ParseMetadata(userData, atomSize - AtomHeaderSize)
                ElseIf atomType = StszAtom Then
                    position = position + AtomHeaderSize
                    ' Two 4-byte words are skipped before the frame count.
                    buffer = reader.ReadBytes(4)
                    buffer = reader.ReadBytes(4)
                    position = position + AtomHeaderSize
                    buffer = reader.ReadBytes(4)
                    If BitConverter.IsLittleEndian Then
                        Array.Reverse(buffer)
                    End If
                    BlockCount = BitConverter.ToInt32(buffer, 0)
                    ' Each size takes 4 bytes, so this check bounds the allocation by the file
                    ' bytes that remain.
                    If BlockCount > (stream.Length - stream.Position) \ 4 Then
                        Throw New InvalidDataException()
                    End If
                    ReDim BlockSizes(BlockCount)
                    sizeIndex = 0
                    position = position + 4
                    Do While sizeIndex < BlockCount
                        buffer = reader.ReadBytes(4)
                        If BitConverter.IsLittleEndian Then
                            Array.Reverse(buffer)
                        End If
                        BlockSizes(sizeIndex) = BitConverter.ToInt32(buffer, 0)
                        ' A single frame larger than the whole file is rejected, because later
                        ' loops allocate and read exactly this many bytes.
                        If BlockSizes(sizeIndex) > stream.Length Then
                            Throw New InvalidDataException()
                        End If
                        position = position + 4
                        sizeIndex = sizeIndex + 1
                    Loop
                    hasSizes = True
                Else
                    stream.Seek(atomSize - AtomHeaderSize, SeekOrigin.Current)
                    position = position + atomSize
                End If
            Loop

            reader.Close()
            stream.Close()
            If hasSizes And hasOffsets Then
                Return True
            End If
        Catch ex As Exception
            If reader IsNot Nothing Then reader.Close()
            If stream IsNot Nothing Then stream.Close()
            Return False
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Adds one to ItemCount for each frame the chunk tables describe. It seeks through the file in
    ''' the same pattern as Decode but reads no frame data. Any error stops the count silently, and
    ''' ItemCount keeps the partial total.
    ''' </summary>
    Private Sub CountFrames(ByVal FilePath As String)
        Dim readSize As Integer
        Dim buffer() As Byte
        Dim reader As BinaryReader
        Dim stream As FileStream = Nothing
        reader = Nothing
        readSize = 4096
        buffer = New Byte(3) {}

        ' Both calls refill the Shared tables, so the count always uses the current file's layout.
        If FindSoundTrack(FilePath) AndAlso ReadSampleTables(FilePath) Then
            Dim samplesPerChunk As Integer
            Dim consumed As Integer
            Dim sizeIndex As Integer
            Dim currentCount As Integer
            Dim chunkIndex As Integer
            Dim mapIndex As Integer
            Dim sampleIndex As Integer
            Try
                stream = New FileStream(FilePath, FileMode.Open)
                reader = New BinaryReader(stream)
                stream.Seek(SegmentOffsets(0), SeekOrigin.Begin)
                consumed = 0
                ' The first run's count applies until a MapKeys entry matches a later 1-based
                ' chunk number. With MapKeys {1,3} and MapValues {4,2}, chunks 1 and 2 hold 4
                ' frames each and chunk 3 onward hold 2 each.
                samplesPerChunk = MapValues(0)
                sizeIndex = 0

                For chunkIndex = 0 To SegmentOffsets.GetUpperBound(0) - 1
                    consumed = SegmentOffsets(chunkIndex)
                    currentCount = samplesPerChunk
                    ' The search ends one short of the upper bound because the last slot of the
                    ' map is the unused one left by ReDim.
                    For mapIndex = 0 To MapKeys.GetUpperBound(0) - 1
                        If MapKeys(mapIndex) = chunkIndex + 1 Then
                            currentCount = MapValues(mapIndex)
                            samplesPerChunk = currentCount
                            Exit For
                        End If
                    Next
                    For sampleIndex = 0 To currentCount - 1
                        stream.Seek(BlockSizes(sizeIndex), SeekOrigin.Current)
                        ItemCount = ItemCount + 1
                        consumed = consumed + BlockSizes(sizeIndex)
                        sizeIndex = sizeIndex + 1
                    Next
                    If chunkIndex < SegmentOffsets.GetUpperBound(0) Then
                        ' consumed tracks the absolute offset after the last frame. A chunk at
                        ' 1000 with frames of 100 and 120 bytes leaves consumed at 1220, so a next
                        ' chunk at 1300 means a forward seek of 80 bytes.
                        stream.Seek(SegmentOffsets(chunkIndex + 1) - consumed, SeekOrigin.Current)
                    End If
                Next

                reader.Close()
                stream.Close()
            Catch ex As Exception
                If reader IsNot Nothing Then reader.Close()
                If stream IsNot Nothing Then stream.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Counts the frames, tells the session the total, sends it the two configuration bytes, and
    ''' then passes each frame with its size and file offset to the session in chunk order. It
    ''' returns False when no track or tables are found, when the session rejects a frame, when a
    ''' cancel is requested, or on any I/O error.
    ''' </summary>
    Public Function Decode(ByVal FilePath As String) As Boolean
        ItemCount = 0
        CountFrames(FilePath)
        ' This is the member ResetSession calls with 0; here it receives the frame total counted
        ' above.
        CallByName(Session, StringTable.rt(-116415143), CallType.Method, ItemCount)
        FramesRead = 0

        Dim readSize As Integer
        Dim buffer() As Byte
        Dim reader As BinaryReader
        Dim stream As FileStream
        Dim result As Boolean
        stream = Nothing
        reader = Nothing
        readSize = 4096
        buffer = New Byte(3) {}

        ' The tables are read again here. CountFrames already read them, so this call reloads the
        ' same values and keeps this walk from depending on that earlier call's success.
        If FindSoundTrack(FilePath) AndAlso ReadSampleTables(FilePath) Then
            Dim samplesPerChunk As Integer
            Dim consumed As Integer
            Dim sizeIndex As Integer
            Dim currentCount As Integer
            Dim chunkIndex As Integer
            Dim mapIndex As Integer
            Dim sampleIndex As Integer
            Dim framePosition As Long
            Try
                stream = New FileStream(FilePath, FileMode.Open)
                reader = New BinaryReader(stream)
                stream.Seek(SegmentOffsets(0), SeekOrigin.Begin)
                consumed = 0
                samplesPerChunk = MapValues(0)
                sizeIndex = 0

                ' A zero first byte means no usable value was captured, so the same defaults
                ' FindSoundTrack uses are applied.
                If ConfigByte1 = 0 Then
                    ConfigByte1 = 18
                    ConfigByte2 = 16
                End If
                CallByName(Session, StringTable.rt(-116416338), CallType.Method, ConfigByte1, ConfigByte2)

                For chunkIndex = 0 To SegmentOffsets.GetUpperBound(0)
                    consumed = SegmentOffsets(chunkIndex)
                    currentCount = samplesPerChunk
                    For mapIndex = 0 To MapKeys.GetUpperBound(0) - 1
                        If MapKeys(mapIndex) = chunkIndex + 1 Then
                            currentCount = MapValues(mapIndex)
                            samplesPerChunk = currentCount
                            Exit For
                        End If
                    Next
                    For sampleIndex = 0 To currentCount - 1
                        ' BlockSizes has BlockCount + 1 elements, so this guard stops at the last
                        ' real size. Once the sizes run out, the remaining loop passes do nothing.
                        If sizeIndex < BlockSizes.GetLength(0) - 1 Then
                            framePosition = stream.Position
                            Dim frame(BlockSizes(sizeIndex) - 1) As Byte
                            frame = reader.ReadBytes(BlockSizes(sizeIndex))
                            ' The session receives the frame bytes, the size plus one, and the
                            ' offset where the frame started. A False reply aborts the walk
                            ' through the Catch, which sets the result to False.
                            If CallByName(Session, StringTable.rt(-116415032), CallType.Get, frame, BlockSizes(sizeIndex) + 1, framePosition) = False Then
                                Throw New Exception(StringTable.rt(-116416419))
                            End If
                            ' The cancel flag is checked after every frame, so a cancel takes
                            ' effect within one frame and also makes the result False.
                            If AppSettings.CancelRequested Then
                                Throw New Exception(StringTable.rt(-116414979))
                            End If
                            FramesRead = FramesRead + 1
                            AppSettings.FramesScanned = FramesRead
                            consumed = consumed + BlockSizes(sizeIndex)
                            sizeIndex = sizeIndex + 1
                        End If
                    Next
                    If chunkIndex < SegmentOffsets.GetUpperBound(0) Then
                        ' A next chunk that starts before the current read position ends the walk
                        ' early, and the result stays True.
                        If SegmentOffsets(chunkIndex + 1) - consumed < 0 Then
                            Exit For
                        End If
                        stream.Seek(SegmentOffsets(chunkIndex + 1) - consumed, SeekOrigin.Current)
                    End If
                Next

                reader.Close()
                stream.Close()
                result = True
            Catch ex As Exception
                If reader IsNot Nothing Then reader.Close()
                If stream IsNot Nothing Then stream.Close()
                result = False
            End Try
        Else
            Return False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Copies each frame of the selected track into a new file, putting a 7-byte ADTS header in
    ''' front of each one. It returns 0 on success and -1 when any check fails or any I/O error
    ''' occurs.
    ''' </summary>
    Public Function ExportAdts(ByVal SourcePath As String, ByVal TargetPath As String) As Integer
        Dim readSize As Integer
        Dim buffer() As Byte
        Dim result As Integer
        Dim reader As BinaryReader
        Dim writer As BinaryWriter
        Dim sourceStream As FileStream
        Dim targetStream As FileStream = Nothing
        writer = Nothing
        sourceStream = Nothing
        reader = Nothing
        readSize = 4096
        buffer = New Byte(3) {}

        ' CheckContainer already calls FindSoundTrack, so that search runs twice; ReadSampleTables
        ' depends on the trak offset it leaves behind.
        If CheckContainer(SourcePath) AndAlso FindSoundTrack(SourcePath) AndAlso ReadSampleTables(SourcePath) Then
            Dim samplesPerChunk As Integer
            Dim consumed As Integer
            Dim sizeIndex As Integer
            Dim currentCount As Integer
            Dim chunkIndex As Integer
            Dim mapIndex As Integer
            Dim sampleIndex As Integer
            Try
                ' The target is created before the source is opened, so any failure after this
                ' point leaves a partial or empty output file.
                targetStream = New FileStream(TargetPath, FileMode.Create)
                writer = New BinaryWriter(targetStream)
                sourceStream = New FileStream(SourcePath, FileMode.Open)
                reader = New BinaryReader(sourceStream)
                sourceStream.Seek(SegmentOffsets(0), SeekOrigin.Begin)
                consumed = 0
                samplesPerChunk = MapValues(0)
                sizeIndex = 0

                For chunkIndex = 0 To SegmentOffsets.GetUpperBound(0) - 1
                    consumed = SegmentOffsets(chunkIndex)
                    currentCount = samplesPerChunk
                    For mapIndex = 0 To MapKeys.GetUpperBound(0) - 1
                        If MapKeys(mapIndex) = chunkIndex + 1 Then
                            currentCount = MapValues(mapIndex)
                            samplesPerChunk = currentCount
                            Exit For
                        End If
                    Next
                    For sampleIndex = 0 To currentCount - 1
                        Dim frame(BlockSizes(sizeIndex) - 1) As Byte
                        frame = reader.ReadBytes(BlockSizes(sizeIndex))
                        ' Empty frames are skipped inside WriteAdtsFrame, but their size still
                        ' advances consumed.
                        WriteAdtsFrame(frame, writer)
                        consumed = consumed + BlockSizes(sizeIndex)
                        sizeIndex = sizeIndex + 1
                    Next
                    If chunkIndex < SegmentOffsets.GetUpperBound(0) Then
                        sourceStream.Seek(SegmentOffsets(chunkIndex + 1) - consumed, SeekOrigin.Current)
                    End If
                Next

                writer.Close()
                targetStream.Close()
                reader.Close()
                sourceStream.Close()
                result = 0
            Catch ex As Exception
                If writer IsNot Nothing Then writer.Close()
                If targetStream IsNot Nothing Then targetStream.Close()
                If reader IsNot Nothing Then reader.Close()
                If sourceStream IsNot Nothing Then sourceStream.Close()
                Return -1
            End Try
            Return result
        End If

        Return -1
    End Function

    ''' <summary>
    ''' Writes a 56-bit header followed by the frame bytes. Nothing is written for an empty frame,
    ''' and I/O errors during the write are ignored.
    ''' </summary>
    Private Sub WriteAdtsFrame(ByVal frame() As Byte, ByVal writer As BinaryWriter)
        If frame.Length < 1 Then
            Exit Sub
        End If

        Dim header As Long
        Dim frameLength As Integer = frame.Length
        header = 0
        ' The field widths add up to 56 bits: 12+1+2+1+2+4+1+3+1+1+1+1+13+11+2. The header
        ' therefore fits in the low 7 bytes of the Long.
        header = AppSettings.AppendBits(header, 12, 4095)
        header = AppSettings.AppendBits(header, 1, 0)
        header = AppSettings.AppendBits(header, 2, 0)
        header = AppSettings.AppendBits(header, 1, 1)
        header = AppSettings.AppendBits(header, 2, 1)
        ' With the default bytes 18 and 16, this field is ((18 And 7) << 1) Or (16 >> 7), which is
        ' 4 Or 0, giving 4. The 3-bit field below is (16 >> 3) And 7, which is 2.
        header = AppSettings.AppendBits(header, 4, ((ConfigByte1 And 7) << 1) Or (ConfigByte2 >> 7))
        header = AppSettings.AppendBits(header, 1, 0)
        header = AppSettings.AppendBits(header, 3, (ConfigByte2 >> 3) And 7)
        header = AppSettings.AppendBits(header, 1, 0)
        header = AppSettings.AppendBits(header, 1, 0)
        header = AppSettings.AppendBits(header, 1, 0)
        header = AppSettings.AppendBits(header, 1, 0)
        ' The length field counts the 7 header bytes plus the payload, so a 300-byte frame writes
        ' 307.
        header = AppSettings.AppendBits(header, 13, 7 + frameLength)
        header = AppSettings.AppendBits(header, 11, 2047)
        header = AppSettings.AppendBits(header, 2, 0)

        Try
            Dim headerBytes(7) As Byte
            headerBytes = BitConverter.GetBytes(header)
            If BitConverter.IsLittleEndian Then
                Array.Reverse(headerBytes)
            End If
            ' After the reversal the Long's most significant byte is at index 0 and is always
            ' zero, so writing from index 1 emits exactly the 7 header bytes.
            writer.Write(headerBytes, 1, 7)
            writer.Write(frame, 0, frameLength)
        Catch ex As IOException
        End Try
    End Sub

End Class
