''' <summary>
''' Parses a chunked binary container file and, on the "safe" path, walks the frames of its data
''' chunks through a late-bound codec handler. Both entry methods check a 12-byte preamble (a
''' container tag, an unused word and a brand code) and then loop over top-level items. Each item
''' has a 4-byte type and a 4-byte size: list items carry an inner type and recurse through
''' ReadListBody and ReadList, and other chunks go to ReadChunk. A main-header chunk must come
''' first, because it sizes the entries array. Each stream-header chunk then fills the next slot
''' through atomcount, and a format chunk reads that latest slot to choose LateBoundHandler. Data
''' chunks are split into frames, and frameOffset, firstFrame and the split fields carry frame
''' positions from one data chunk to the next.
''' </summary>
Public NotInheritable Class ArchiveReader

    ''' <summary>
    ''' Set by ReadStreamHeader when an entry's Kind equals EntryKindEnd; none of the read methods
    ''' clears it.
    ''' </summary>
    Public HasTerminalEntry As Boolean
    ''' <summary>
    ''' Set by ReadStreamHeader when an entry's Kind equals EntryKindStop; ReadFileStrict stops its
    ''' top-level loop once this is true, while ReadFileSafe ignores it.
    ''' </summary>
    Public StopRequested As Boolean
    Public CurrentKind As String = String.Empty
    Public ReadPosition As Long = 0
    ''' <summary>
    ''' Created in ReadStreamFormat according to the entry's code and then driven only through
    ''' CallByName; it is Nothing until a format chunk has been read.
    ''' </summary>
    Public LateBoundHandler As Object
    Public ProgressMarker As Long = -29
    Public MinimumOffset As Long = -9999
    Public BaseOffset As Long = 0
    Public LastIndex As Long = -1
    ''' <summary>
    ''' Index of the most recently stored entry; each read resets it to -1 and ReadStreamHeader
    ''' increments it before storing, so the first entry lands at index 0.
    ''' </summary>
    Private atomcount As Integer
    ''' <summary>
    ''' True only during ReadFileSafe; it gates format-chunk handling, check-chunk decoding and
    ''' frame scanning in ReadChunk.
    ''' </summary>
    Private scanFrames As Boolean = False
    Private primaryChunkTag As String = StringTable.rt(-116415982)
    ''' <summary>
    ''' ReadChunk compares this text with the four-character form of each chunk type to recognise
    ''' data chunks.
    ''' </summary>
    Private secondaryChunkTag As String = StringTable.rt(-116415985)
    ''' <summary>
    ''' Raised by a stream header and lowered by the next check chunk or list start, so a check
    ''' chunk is decoded only when it directly follows a stream header.
    ''' </summary>
    Private headerPending As Boolean = False
    ''' <summary>
    ''' Distance from the start of the next data chunk to its first frame, needed because a frame
    ''' may run past the end of the chunk it began in.
    ''' </summary>
    Private frameOffset As Long = 0
    ''' <summary>
    ''' Makes the sync search in ReadChunk run once per ReadFileSafe call, on the first data chunk
    ''' only.
    ''' </summary>
    Private firstFrame As Boolean
    Private spareBuffer(12) As Byte
    Private outputStream As System.IO.FileStream = Nothing
    Private outputWriter As System.IO.BinaryWriter = Nothing
    ''' <summary>
    ''' When a frame's 12-byte header is cut off by the chunk end, splitPending is raised,
    ''' splitCount holds how many header bytes are still missing, and splitBuffer holds the bytes
    ''' already seen.
    ''' </summary>
    Private splitPending As Boolean = False
    Private splitCount As Integer = 0
    Private splitBuffer(12) As Byte
    ''' <summary>
    ''' Running frame total published to AppSettings.FramesScanned; neither read method resets it,
    ''' so it accumulates across files.
    ''' </summary>
    Private frameCount As Long = 0
    Public DefaultLabel As String = StringTable.rt(-116415996)
    Private mainHeader As ArchiveHeader
    ''' <summary>
    ''' Sized by ReadMainHeader from the header's Length; a stream header arriving before the main
    ''' header, or beyond Length entries, throws and the read returns False.
    ''' </summary>
    Private entries() As EntryRecord
    Private ReadOnly containerTag As String = StringTable.rt(-116415950)
    Private ReadOnly containerTagAlt As String = StringTable.rt(-116415953)
    Private ReadOnly listTag As String = StringTable.rt(-116415964)
    ''' <summary>
    ''' Each code is a four-character tag packed by TagToInt, so it can be compared directly with
    ''' the little-endian type words read from the file.
    ''' </summary>
    Private ReadOnly brandCode As Integer = TagToInt(StringTable.rt(-116415919))
    Private ReadOnly auxiliaryCodeA As Integer = TagToInt(StringTable.rt(-116415922))
    Private ReadOnly auxiliaryCodeB As Integer = TagToInt(StringTable.rt(-116415877))
    Public ReadOnly EntryKindEnd As Integer = TagToInt(StringTable.rt(-116415888))
    Public ReadOnly EntryKindStop As Integer = TagToInt(StringTable.rt(-116415891))
    Public ReadOnly StartKindCode As Integer = TagToInt(StringTable.rt(-116415846))
    Public ReadOnly EndKindCode As Integer = TagToInt(StringTable.rt(-116415849))
    Public ReadOnly RawKindCode As Integer = TagToInt(StringTable.rt(-116415860))
    Public ReadOnly GroupKindCode As Integer = TagToInt(StringTable.rt(-116415815))
    Public ReadOnly LinkKindCode As Integer = TagToInt(StringTable.rt(-116415818))
    Public ReadOnly MarkKindCode As Integer = TagToInt(StringTable.rt(-116415837))
    Public ReadOnly FillKindCode As Integer = TagToInt(StringTable.rt(-116415784))
    Public ReadOnly BlockKindCode As Integer = TagToInt(StringTable.rt(-116415787))
    Public ReadOnly ExtendKindCode As Integer = TagToInt(StringTable.rt(-116415806))
    Public ReadOnly NoteKindCode As Integer = TagToInt(StringTable.rt(-116415745))
    Public ReadOnly TextKindCode As Integer = TagToInt(StringTable.rt(-116415756))
    Public ReadOnly FrameKindCode As Integer = TagToInt(StringTable.rt(-116415775))
    Public ReadOnly LabelKindCode As Integer = TagToInt(StringTable.rt(-116415714))
    Public ReadOnly CheckKindCode As Integer = TagToInt(StringTable.rt(-116415733))
    Public ReadOnly ScaleCode As Integer = 85
    Public ReadOnly TrailKindCode As Integer = TagToInt(StringTable.rt(-116415744))
    Private valueA As Double
    Private countA As Integer
    Private countB As Integer
    Private countC As Integer
    Private countD As Integer
    Private countE As Integer
    Private textA As String
    Private valueB As Double
    Private textB As String
    Private valueC As Double
    Private textC As String
    Private countF As Integer
    Private countG As Integer
    Private countH As Integer
    Private countI As Integer

    ''' <summary>
    ''' Invokes the same member name that ReadStreamFormat uses to initialise a handler, passing 0;
    ''' it fails while LateBoundHandler is still Nothing.
    ''' </summary>
    Public Sub InvokeHandlerReset()
        CallByName(LateBoundHandler, StringTable.rt(-116415143), CallType.Method, 0)
    End Sub

    ''' <summary>
    ''' Packs four characters with the first in the lowest byte, e.g. "ABCD" gives &amp;H44434241,
    ''' which matches the bytes "ABCD" read back by BitConverter.ToInt32 on a little-endian machine.
    ''' </summary>
    Public Shared Function TagToInt(ByVal s As String) As Integer
        If s.Length <> 4 Then
            Throw New Exception("Chars string of length <> 4:" + s)
        End If
        Dim res As Integer = AscW(s(3)) << 24 Or AscW(s(2)) << 16 Or AscW(s(1)) << 8 Or AscW(s(0))
        Return res
    End Function

    ''' <summary>
    ''' Parses without frame scanning and honours StopRequested; returns True for any file whose
    ''' preamble matches, and False for a wrong preamble or any exception raised while parsing.
    ''' </summary>
    Public Function ReadFileStrict(ByVal strFilename As String) As Boolean
        Dim fs As System.IO.FileStream = Nothing

        Dim br As System.IO.BinaryReader = Nothing

        ' Reset so the first stream header is stored at index 0.
        atomcount = -1

        scanFrames = False

        Try
            'Filestream initialisieren
            fs = New System.IO.FileStream(strFilename, IO.FileMode.Open, IO.FileAccess.Read)

            'BinaryReader initialisieren
            br = New System.IO.BinaryReader(fs)

            Dim fileLength As Long = fs.Length
            Dim remaining As Long = fileLength

            Dim readBuffer(4) As Byte
            ' ReadBytes returns a fresh array, so readBuffer is replaced each time, and it may be
            ' shorter than 4 bytes at the file end, in which case ToInt32 throws and the Catch
            ' returns False.
            readBuffer = br.ReadBytes(4)
            remaining = remaining - 4

            Dim firstBytes As Integer = BitConverter.ToInt32(readBuffer, 0)

            readBuffer = br.ReadBytes(4)
            remaining = remaining - 4

            Dim version As Integer = BitConverter.ToInt32(readBuffer, 0)

            readBuffer = br.ReadBytes(4)
            remaining = remaining - 4

            Dim brand As Integer = BitConverter.ToInt32(readBuffer, 0)

            ' Or and And evaluate all operands here; the first word may match either container
            ' tag, but the brand must always match.
            If (firstBytes = TagToInt(containerTag) Or firstBytes = TagToInt(containerTagAlt)) And brand = brandCode Then
                ' The loop ends when remaining reaches zero, when ReadRootList reports too little
                ' data or a negative size, or once a stop-kind entry has been seen.
                While remaining > 0
                    If Not ReadRootList(remaining, fs, br) Or StopRequested Then
                        Exit While
                    End If
                End While
                br.Close()
                fs.Close()
                Return True
            Else
                br.Close()
                fs.Close()
                Return False
            End If

        Catch ex As Exception
            If br IsNot Nothing Then br.Close()
            If fs IsNot Nothing Then fs.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same preamble and loop as ReadFileStrict, but with frame scanning on and the sync search
    ''' armed; the loop does not stop on StopRequested, and cancellation or handler failure surfaces
    ''' as an exception, giving False.
    ''' </summary>
    Public Function ReadFileSafe(ByVal strFilename As String) As Boolean
        Dim fs As System.IO.FileStream = Nothing

        Dim br As System.IO.BinaryReader = Nothing

        firstFrame = True

        atomcount = -1

        scanFrames = True

        Try
            'Filestream initialisieren
            fs = New System.IO.FileStream(strFilename, IO.FileMode.Open, IO.FileAccess.Read)

            'BinaryReader initialisieren
            br = New System.IO.BinaryReader(fs)

            Dim fileLength As Long = fs.Length
            Dim remaining As Long = fileLength

            Dim readBuffer(4) As Byte
            readBuffer = br.ReadBytes(4)
            remaining = remaining - 4

            Dim firstBytes As Integer = BitConverter.ToInt32(readBuffer, 0)

            readBuffer = br.ReadBytes(4)
            remaining = remaining - 4

            Dim version As Integer = BitConverter.ToInt32(readBuffer, 0)

            readBuffer = br.ReadBytes(4)
            remaining = remaining - 4

            Dim brand As Integer = BitConverter.ToInt32(readBuffer, 0)

            If (firstBytes = TagToInt(containerTag) Or firstBytes = TagToInt(containerTagAlt)) And brand = brandCode Then
                While remaining > 0
                    If Not ReadRootList(remaining, fs, br) Then
                        Exit While
                    End If
                End While
            Else
                br.Close()
                fs.Close()
                Return False
            End If
            br.Close()
            fs.Close()
            Return True

        Catch ex As Exception
            If br IsNot Nothing Then br.Close()
            If fs IsNot Nothing Then fs.Close()
            Return False
        End Try
    End Function

    Private Sub ReadListBody(ByVal listType As Integer, ByRef size As Long, ByVal fs As System.IO.FileStream, ByVal br As System.IO.BinaryReader)
        ' Only four list types are descended into; any other list body is skipped whole, so chunks
        ' inside it are never dispatched.
        If RawKindCode = listType Or FillKindCode = listType Or FrameKindCode = listType Or 1769369453 = listType Then
            ' size is this method's own copy of the body length (the caller passes an expression),
            ' and ReadList decrements it until the body is used up or malformed.
            While size > 0
                If Not ReadList(size, fs, br) Then
                    Exit While
                End If
            End While
        Else
            SkipBytes(size, fs)
        End If
    End Sub

    ''' <summary>
    ''' Consumes one item from an enclosing extent of remaining bytes and subtracts what it used;
    ''' returns False when fewer than 8 bytes remain or the size is negative, after skipping the
    ''' rest of that extent.
    ''' </summary>
    Private Function ReadList(ByRef remaining As Long, ByVal fs As System.IO.FileStream, ByVal br As System.IO.BinaryReader) As Boolean
        If remaining < 8 Then
            SkipBytes(remaining, fs)
            Return False
        End If
        Dim readBuffer(4) As Byte
        readBuffer = br.ReadBytes(4)

        Dim type As Integer = BitConverter.ToInt32(readBuffer, 0)
        remaining = remaining - 4

        readBuffer = br.ReadBytes(4)

        Dim size As Integer = BitConverter.ToInt32(readBuffer, 0)
        remaining = remaining - 4

        If size < 0 Then
            SkipBytes(remaining, fs)
            Return False
        End If

        ' A list's size counts its 4-byte inner type, so the body passed on is size - 4; e.g. size
        ' 100 gives a 96-byte body, and remaining drops by the full 100.
        If TagToInt(StringTable.rt(-116415964)) = type Then
            If size < 4 Then
                SkipBytes(remaining, fs)
                Return False
            End If
            headerPending = False
            readBuffer = br.ReadBytes(4)

            type = BitConverter.ToInt32(readBuffer, 0)

            ReadListBody(type, size - 4, fs, br)
            remaining = remaining - size
        Else
            Dim datasize As Long = size
            ' Chunk data is padded to an even length, so a 7-byte chunk occupies 8 bytes;
            ' ReadChunk receives both figures and must consume datasize.
            If (size And 1) <> 0 Then
                datasize = datasize + 1
            End If
            ReadChunk(type, size, datasize, fs, br)
            remaining = remaining - datasize
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same parsing as ReadList, applied to the file's top level, with remaining being the bytes
    ''' left after the preamble.
    ''' </summary>
    Private Function ReadRootList(ByRef remaining As Long, ByVal fs As System.IO.FileStream, ByVal br As System.IO.BinaryReader) As Boolean
        If remaining < 8 Then
            SkipBytes(remaining, fs)
            Return False
        End If
        Dim readBuffer(4) As Byte
        readBuffer = br.ReadBytes(4)

        Dim type As Integer = BitConverter.ToInt32(readBuffer, 0)
        remaining = remaining - 4

        readBuffer = br.ReadBytes(4)

        Dim size As Integer = BitConverter.ToInt32(readBuffer, 0)
        remaining = remaining - 4

        If size < 0 Then
            SkipBytes(remaining, fs)
            Return False
        End If

        If TagToInt(StringTable.rt(-116415964)) = type Then
            If size < 4 Then
                SkipBytes(remaining, fs)
                Return False
            End If
            headerPending = False
            readBuffer = br.ReadBytes(4)

            type = BitConverter.ToInt32(readBuffer, 0)

            ReadListBody(type, size - 4, fs, br)
            remaining = remaining - size
        Else
            Dim datasize As Long = size
            If (size And 1) <> 0 Then
                datasize = datasize + 1
            End If
            ReadChunk(type, size, datasize, fs, br)
            remaining = remaining - datasize
        End If

        Return True
    End Function

    ''' <summary>
    ''' Marshals the chunk into mainHeader and allocates one entry slot per declared stream.
    ''' </summary>
    Private Sub ReadMainHeader(ByVal size As Long, ByVal datasize As Long, ByVal fs As System.IO.FileStream, ByVal br As System.IO.BinaryReader)
        Dim readBuffer() As Byte = ReadStructureBytes(datasize, GetType(ArchiveHeader), fs, br)

        ' The buffer is pinned so PtrToStructure can read it through a fixed address, and freed at
        ' once after the copy.
        Dim gchandle As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(readBuffer, System.Runtime.InteropServices.GCHandleType.Pinned)
        mainHeader = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(gchandle.AddrOfPinnedObject(), GetType(ArchiveHeader)), ArchiveHeader)
        gchandle.Free()

        ' A count above the file length divided by 8 is rejected, e.g. a 1,000-byte file allows at
        ' most 125 entries; a count of 0 yields an empty array.
        If mainHeader.Length < 0 OrElse mainHeader.Length > fs.Length \ 8 Then
            Throw New System.IO.InvalidDataException("Stream count out of range")
        End If

        ReDim entries(mainHeader.Length - 1)
    End Sub

    ''' <summary>
    ''' Reads up to datasize bytes, never past the file end, then zero-pads to the marshaled size of
    ''' structureType so PtrToStructure never reads beyond the array; e.g. 10 bytes left against a
    ''' 52-byte structure gives 10 read bytes plus 42 zeros.
    ''' </summary>
    Private Shared Function ReadStructureBytes(ByVal datasize As Long, ByVal structureType As Type, ByVal fs As System.IO.FileStream, ByVal br As System.IO.BinaryReader) As Byte()
        Dim buffer() As Byte = br.ReadBytes(CInt(Math.Min(datasize, fs.Length - fs.Position)))
        Dim minimum As Integer = System.Runtime.InteropServices.Marshal.SizeOf(structureType)
        If buffer.Length < minimum Then
            ReDim Preserve buffer(minimum - 1)
        End If
        Return buffer
    End Function

    ''' <summary>
    ''' Stores the next entry, advancing atomcount first, and raises HasTerminalEntry or
    ''' StopRequested by the entry's Kind.
    ''' </summary>
    Private Sub ReadStreamHeader(ByVal size As Long, ByVal datasize As Long, ByVal fs As System.IO.FileStream, ByVal br As System.IO.BinaryReader)
        headerPending = True

        Dim readBuffer() As Byte = ReadStructureBytes(datasize, GetType(EntryRecord), fs, br)

        atomcount = atomcount + 1

        Dim gchandle As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(readBuffer, System.Runtime.InteropServices.GCHandleType.Pinned)
        Dim entry As EntryRecord = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(gchandle.AddrOfPinnedObject(), GetType(EntryRecord)), EntryRecord)
        gchandle.Free()
        entries(atomcount) = entry

        If entries(atomcount).Kind = EntryKindEnd Then
            HasTerminalEntry = True
        ElseIf entries(atomcount).Kind = EntryKindStop Then
            StopRequested = True
        End If
    End Sub

    ''' <summary>
    ''' Joins two bytes into an integer with key1 as the low byte, e.g. key1 85 and key2 0 give 85,
    ''' and key1 1 and key2 1 give 257.
    ''' </summary>
    Private Function ReadLength(ByVal key1 As Byte, ByVal key2 As Byte) As Integer
        Dim passe_array(3) As Byte
        passe_array(0) = key1
        passe_array(1) = key2
        passe_array(2) = 0
        passe_array(3) = 0
        Return (BitConverter.ToInt32(passe_array, 0))
    End Function

    ''' <summary>
    ''' Applies only to the entry stored last, and only when its Kind is EntryKindStop; other kinds
    ''' leave the format bytes read but unused.
    ''' </summary>
    Private Sub ReadStreamFormat(ByVal size As Long, ByVal datasize As Long, ByVal fs As System.IO.FileStream, ByVal br As System.IO.BinaryReader)
        Dim readBuffer() As Byte = ReadStructureBytes(datasize, GetType(ChunkHeader), fs, br)

        Dim gchandle As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(readBuffer, System.Runtime.InteropServices.GCHandleType.Pinned)
        Dim format As ChunkHeader = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(gchandle.AddrOfPinnedObject(), GetType(ChunkHeader)), ChunkHeader)
        gchandle.Free()

        Dim value As Integer
        If entries(atomcount).Kind = EntryKindStop Then
            value = ReadLength(format.Tag0, format.Tag1)
            entries(atomcount).Code = value
            Dim args() As Object
            ' Six codes select the aac handler, which then gets a fixed sequence of late-bound
            ' calls: initialise with the entry's Value (args(0) after the call is written back
            ' into Value), then set properties from the format's Payload and Mode, including one
            ' value fetched and fed back.
            If value = 176 Or value = 255 Or value = 384 Or value = 16707 Or value = 28781 Or value = 41222 Then
                CurrentKind = StringTable.rt(-116414803)
                LateBoundHandler = New aac()
                args = New Object() {entries(atomcount).Value}
                CallByName(LateBoundHandler, StringTable.rt(-116415143), CallType.Method, args)
                entries(atomcount).Value = CInt(args(0))
                CallByName(LateBoundHandler, StringTable.rt(-116415667), CallType.Let, format.Payload)
                CallByName(LateBoundHandler, StringTable.rt(-116415629), CallType.Let, format.Mode)
                args = New Object() {CallByName(LateBoundHandler, StringTable.rt(-116415667), CallType.Get)}
                Dim result As Object = CallByName(LateBoundHandler, StringTable.rt(-116415595), CallType.Get, args)
                CallByName(LateBoundHandler, StringTable.rt(-116415667), CallType.Let, args(0))
                CallByName(LateBoundHandler, StringTable.rt(-116415636), CallType.Let, result)
                CallByName(LateBoundHandler, StringTable.rt(-116415568), CallType.Let, format.Mode)
            ElseIf entries(atomcount).Code = 85 Or entries(atomcount).Code = 80 Then
                CurrentKind = StringTable.rt(-116414684)
                LateBoundHandler = New mp3()
                args = New Object() {entries(atomcount).Value}
                CallByName(LateBoundHandler, StringTable.rt(-116415143), CallType.Method, args)
                entries(atomcount).Value = CInt(args(0))
            ElseIf entries(atomcount).Code = 1 Then
                CurrentKind = StringTable.rt(-116414743)
                LateBoundHandler = New wav()
                ' The wav handler is initialised with a fixed argument rather than the entry's
                ' Value.
                CallByName(LateBoundHandler, StringTable.rt(-116415143), CallType.Method, 2000000)
            Else
                ' Any other code throws, which ends the read with False.
                Throw New Exception(StringTable.rt(-116415525))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dispatches one non-list chunk by type; every branch must leave the stream positioned
    ''' datasize bytes further on, or the enclosing size bookkeeping goes out of step with the file.
    ''' </summary>
    Private Sub ReadChunk(ByVal type As Long, ByRef size As Long, ByRef datasize As Long, ByVal fs As System.IO.FileStream, ByVal br As System.IO.BinaryReader)
        If GroupKindCode = type Then
            ReadMainHeader(size, datasize, fs, br)
        ElseIf BlockKindCode = type Then
            ReadStreamHeader(size, datasize, fs, br)
        ElseIf ExtendKindCode = type Then
            If scanFrames Then
                ReadStreamFormat(size, datasize, fs, br)
            Else
                SkipBytes(datasize, fs)
            End If
        ElseIf NoteKindCode = type Then
            SkipBytes(datasize, fs)
        ElseIf TextKindCode = type Then
            SkipBytes(datasize, fs)
        ElseIf LabelKindCode = type Then
            SkipBytes(datasize, fs)
        ElseIf CheckKindCode = type Then
            ' Decoding needs at least 12 bytes, since the code is taken from bytes 8 to 11 as a
            ' little-endian integer.
            If scanFrames And headerPending Then
                Dim readBuffer() As Byte = br.ReadBytes(CInt(Math.Min(datasize, fs.Length - fs.Position)))
                Dim codeBuffer(3) As Byte
                codeBuffer(0) = readBuffer(8)
                codeBuffer(1) = readBuffer(9)
                codeBuffer(2) = readBuffer(10)
                codeBuffer(3) = readBuffer(11)
                Dim code As Integer = BitConverter.ToInt32(codeBuffer, 0)
                ' For code 0 or 1, restores the tag for the entry's kind to the same table entry
                ' it starts with.
                If entries(atomcount).Kind = EntryKindEnd Then
                    If code = 0 Or code = 1 Then
                        primaryChunkTag = StringTable.rt(-116415982)
                    End If
                ElseIf entries(atomcount).Kind = EntryKindStop Then
                    If code = 0 Or code = 1 Then
                        secondaryChunkTag = StringTable.rt(-116415985)
                    End If
                End If
                headerPending = False
            Else
                SkipBytes(datasize, fs)
            End If
        ElseIf secondaryChunkTag = IntToTag(CInt(type)) Then
            If scanFrames Then
                Dim searchPos, frameLength As Long
                Dim frameInfo As Integer
                Dim reserved, lastPos As Long
                Dim startPosition As Long = fs.Position
                Dim offset As Long
                Dim frameBuffer() As Byte
                ' Only size bytes are read here; the pad byte, if any, is skipped at the end.
                Dim chunkBuffer() As Byte = br.ReadBytes(CInt(Math.Min(size, fs.Length - fs.Position)))
                reserved = 0
                offset = 0
                frameLength = 0
                frameInfo = 0
                searchPos = 0
                frameBuffer = New Byte(12) {}
                lastPos = 0
                Dim args() As Object

                ' Sync search: from each candidate position, five frames in a row must parse
                ' through mp3.getFrameLen, each frame advancing the probe by its reported length;
                ' any failure moves the candidate on by one byte. The search gives up once the
                ' candidate passes 100000 or fewer than 12 bytes remain for a probe, leaving
                ' frameOffset at the last candidate.
                If firstFrame Then
                    firstFrame = False
                    Dim found As Boolean
                    Dim probeOffset As Long
                    Dim frameSize As Long = 0
                    Dim probeBuffer() As Byte
                    Dim headerValue As Long = 0
                    found = False
                    probeOffset = 0
                    probeBuffer = New Byte(12) {}
                    Dim count As Integer
                    Dim valid As Boolean
                    Dim parser As mp3
                    While Not found
                        If lastPos > 100000 Then
                            Exit While
                        End If
                        lastPos = searchPos
                        probeOffset = 0
                        For count = 0 To 4
                            If searchPos + probeOffset + 12 > size Then
                                Exit While
                            End If
                            Array.Copy(chunkBuffer, searchPos + probeOffset, probeBuffer, 0, 12)
                            parser = New mp3()
                            frameSize = 0
                            headerValue = 0
                            valid = parser.getFrameLen(probeBuffer, frameSize, headerValue)
                            probeOffset = probeOffset + frameSize
                            If Not valid Then
                                searchPos = searchPos + 1
                                Continue While
                            End If
                        Next
                        found = True
                    End While
                    ' E.g. if positions 0 and 1 fail and five frames parse from position 2,
                    ' frameOffset becomes 2.
                    frameOffset = lastPos
                End If

                ' offset is measured from frameOffset, so offset + frameOffset is the current
                ' frame's position within this chunk.
                Do While offset + frameOffset < size
                    frameCount = frameCount + 1
                    AppSettings.FramesScanned = frameCount
                    ' Completes a header split across chunks: e.g. with 5 bytes seen (splitCount
                    ' 7), the first 7 bytes here fill the rest of splitBuffer, and the next frame
                    ' then starts frameLength - 5 bytes into this chunk.
                    If splitPending Then
                        splitPending = False
                        Array.Copy(chunkBuffer, 0, splitBuffer, 12 - splitCount, splitCount)
                        args = New Object() {splitBuffer, frameLength, frameInfo}
                        CallByName(LateBoundHandler, StringTable.rt(-116416487), CallType.Method, args)
                        splitBuffer = CType(args(0), Byte())
                        frameLength = CLng(args(1))
                        frameInfo = CInt(args(2))
                        frameOffset = frameLength - (12 - splitCount)
                        Array.Copy(chunkBuffer, offset + frameOffset, frameBuffer, 0, 12)
                    Else
                        ' Fewer than 12 bytes left: the tail is stored for the next chunk and
                        ' frameOffset is reset, because that chunk resumes from its start.
                        If offset + frameOffset + 12 > size Then
                            splitPending = True
                            splitCount = CInt(12 - (size - (offset + frameOffset)))
                            Array.Copy(chunkBuffer, offset + frameOffset, splitBuffer, 0, size - (offset + frameOffset))
                            frameOffset = 0
                            Exit Do
                        End If
                        Array.Copy(chunkBuffer, offset + frameOffset, frameBuffer, 0, 12)
                        ' A frame is expected to begin with byte 255; otherwise the scan resyncs
                        ' to the next position that passes FindFrameSync, and the chunk ends if
                        ' none is found.
                        If frameBuffer(0) <> 255 Then
                            offset = FindFrameSync(chunkBuffer, size, offset + frameOffset) - frameOffset
                            If offset + frameOffset >= size Then
                                frameOffset = 0
                                Exit Do
                            End If
                            Array.Copy(chunkBuffer, offset + frameOffset, frameBuffer, 0, 12)
                        End If
                    End If

                    ' The second byte must be one of six accepted values; any other byte throws,
                    ' aborting the whole read.
                    If chunkBuffer(offset + frameOffset + 1) = 250 Or chunkBuffer(offset + frameOffset + 1) = 251 Or chunkBuffer(offset + frameOffset + 1) = 253 Or chunkBuffer(offset + frameOffset + 1) = 242 Or chunkBuffer(offset + frameOffset + 1) = 243 Or chunkBuffer(offset + frameOffset + 1) = 245 Then
                        args = New Object() {frameBuffer, frameLength, frameInfo}
                        CallByName(LateBoundHandler, StringTable.rt(-116416487), CallType.Method, args)
                        frameBuffer = CType(args(0), Byte())
                        frameLength = CLng(args(1))
                        frameInfo = CInt(args(2))
                        ' A zero length ends the chunk here, since offset would otherwise never
                        ' advance.
                        If frameLength = 0 Then
                            frameOffset = 0
                            Exit Do
                        End If
                        offset = offset + frameLength
                        ' Overshoot carries into the next chunk, e.g. size 1000 with the next
                        ' frame due at 1010 sets frameOffset to 10.
                        If offset + frameOffset >= size Then
                            frameOffset = offset + frameOffset - size
                            Exit Do
                        End If
                    Else
                        Throw New Exception("Read Chapter Error")
                    End If
                Loop

                ' Hands the frame buffer, chunk size and start position to the handler once per
                ' chunk; a False result or a pending cancellation throws and ends the read.
                args = New Object() {frameBuffer, size, startPosition}
                Dim written As Object = CallByName(LateBoundHandler, StringTable.rt(-116415032), CallType.Get, args)
                frameBuffer = CType(args(0), Byte())
                size = CLng(args(1))
                startPosition = CLng(args(2))
                If written = False Then
                    Throw New Exception(StringTable.rt(-116416419))
                End If
                If AppSettings.CancelRequested Then
                    Throw New Exception(StringTable.rt(-116414979))
                End If
                ' datasize exceeds size only by the pad byte, which is skipped so the next item
                ' starts on an even boundary.
                If datasize > size Then
                    SkipBytes(datasize - size, fs)
                End If
            Else
                SkipBytes(datasize, fs)
            End If
        Else
            SkipBytes(datasize, fs)
        End If
    End Sub

    ''' <summary>
    ''' Returns the first index from start on holding 255 followed by one of the six accepted bytes,
    ''' or size if none; the loop stops at size - 2 so index + 1 stays inside the data.
    ''' </summary>
    Private Function FindFrameSync(ByRef buffer() As Byte, ByVal size As Long, ByVal start As Long) As Long
        Dim syncIndex As Long = size
        For index As Integer = CInt(start) To CInt(size) - 2
            If buffer(0 + index) = 255 Then
                If buffer(1 + index) = 250 Or buffer(1 + index) = 251 Or buffer(1 + index) = 253 Or buffer(1 + index) = 242 Or buffer(1 + index) = 243 Or buffer(1 + index) = 245 Then
                    syncIndex = index
                    Exit For
                End If
            End If
        Next
        Return syncIndex
    End Function

    ''' <summary>
    ''' Reverses TagToInt for byte-sized characters, e.g. &amp;H44434241 gives "ABCD"; masking each
    ''' byte with 255 also handles negative values.
    ''' </summary>
    Private Function IntToTag(ByVal value As Integer) As String
        Dim tag(3) As Char
        tag(0) = ChrW(value And 255)
        tag(1) = ChrW((value >> 8) And 255)
        tag(2) = ChrW((value >> 16) And 255)
        tag(3) = ChrW((value >> 24) And 255)
        Return New String(tag)
    End Function

    ''' <summary>
    ''' Moves relative to the current position; a FileStream allows seeking past its end, after
    ''' which reads return fewer bytes than asked for.
    ''' </summary>
    Private Sub SkipBytes(ByRef count As Long, ByVal fs As System.IO.FileStream)
        fs.Seek(count, IO.SeekOrigin.Current)
    End Sub

#Region "structur"

    ''' <summary>
    ''' Fourteen integers marshaled in order, 56 bytes; ReadMainHeader uses only Length.
    ''' </summary>
    Private Structure ArchiveHeader
        Public Magic As Integer
        Public Version As Integer
        Public Size As Integer
        Public Flags As Integer
        Public Count As Integer
        Public Reserved As Integer
        Public Length As Integer
        Public Offset As Integer
        Public Checksum As Integer
        Public Width As Integer
        Public Height As Integer
        Public Depth As Integer
        Public Layers As Integer
        Public Index As Integer
    End Structure

    Private Structure ColorQuad
        Public Channel0 As Byte
        Public Channel1 As Byte
        Public Channel2 As Byte
        Public Channel3 As Byte
    End Structure

    ''' <summary>
    ''' With default sequential marshaling, Left is aligned to offset 16, so the two bytes after
    ''' SmallFlagsB are not mapped to any field and the record occupies 52 bytes.
    ''' </summary>
    Private Structure EntryRecord
        Public Kind As Integer
        Public Code As Integer
        Public Options As Integer
        Public SmallFlags As Byte
        Public SmallFlagsB As Byte
        Public Left As Integer
        Public Top As Integer
        Public Span As Integer
        Public Extent As Integer
        Public Value As Integer
        Public Tint As Integer
        Public Alpha As Integer
        Public Extra As Integer
        Public Color As ColorQuad
    End Structure

    ''' <summary>
    ''' Marshaled as 16 bytes: Tag0 and Tag1 form the code read by ReadLength, Mode and Payload feed
    ''' the handler, and the remaining fields are not read here.
    ''' </summary>
    Private Structure ChunkHeader
        Public Tag0 As Byte
        Public Tag1 As Byte
        Public Mode As Byte
        Public Padding As Byte
        Public Payload As Integer
        Public Stamp As Integer
        Public Opacity As Byte
        Public Hue As Byte
        Public Saturation As Byte
        Public Brightness As Byte
    End Structure

#End Region
End Class
