Option Explicit On

Imports System.BitConverter

''' <summary>
''' Extracts the sound track from an atom-structured MP4 file and rewrites its samples as a stream
''' of frames, each prefixed with a 7-byte ADTS header. The same track can instead be checked frame
''' by frame through audioFormat, and tag text can be read from it. Open_File walks the top-level
''' atoms to find mdat and moov. getAudioTrakInfo then picks the first trak inside moov that looks
''' like sound and reads two decoder-configuration bytes from it. fillAudioTrakInfo loads the
''' sample-to-chunk, chunk-offset and sample-size tables from that trak, and convertnow,
''' getAudioStreamSamples and File_Check use those tables to visit every sample by jumping between
''' chunk offsets. Positions and tables live in Shared fields, so all instances share them, and each
''' step depends on the offsets that the step before it stored.
''' </summary>
Public Class Mp4Demuxer
    Inherits DemuxerNames
''' <summary>
''' Each constant is a four-byte atom type, compared with the second big-endian word of an atom
''' header read as an Int32.
''' </summary>
Private Shared FREE_ATOM As Integer = &H66726565
Private Shared JUNK_ATOM As Integer = &H6A756E6B
Private Shared MDAT_ATOM As Integer = &H6D646174
Private Shared MOOV_ATOM As Integer = &H6D6F6F76
Private Shared PNOT_ATOM As Integer = &H706E6F74
Private Shared SKIP_ATOM As Integer = &H736B6970
Private Shared WIDE_ATOM As Integer = &H77696465
Private Shared PICT_ATOM As Integer = &H70696374
Private Shared FTYP_ATOM As Integer = &H66747970
Private Shared CMOV_ATOM As Integer = &H636D6F76
Private Shared STCO_ATOM As Integer = &H7374636F
Private Shared STSZ_ATOM As Integer = &H7374737A
Private Shared CO64_ATOM As Integer = &H434F3634
Private Shared TRAK_ATOM As Integer = &H7472616B
Private Shared MDIA_ATOM As Integer = &H6D646961
Private Shared MINF_ATOM As Integer = &H6D696E66
Private Shared STBL_ATOM As Integer = &H7374626C
Private Shared STSC_ATOM As Integer = &H73747363
Private Shared UDTA_ATOM As Integer = &H75647461
Private Shared META_ATOM As Integer = &H6D657461
''' <summary>
''' Every atom starts with a 4-byte big-endian size, which counts the header itself, followed by the
''' 4-byte type. The code adds or subtracts these 8 bytes to move between an atom's start and its
''' body.
''' </summary>
Private Shared ATOM_PREAMBLE_SIZE As Integer = 8

    Public HASVideo As Boolean = False
    ''' <summary>
    ''' HASAudio and mOutFormat are set together by getAudioTrakInfo once a sound trak is found.
    ''' </summary>
    Public HASAudio As Boolean = False
    Public mOutFormat As String = ""
    ''' <summary>
    ''' These fields are Shared, so every instance reads and writes the same values. convert zeroes
    ''' them, while the other steps only overwrite them. The locations are file offsets of atom
    ''' headers, and the sizes include those headers.
    ''' </summary>
    Friend Shared isMoovFound As Boolean = False
    Friend Shared mdatLocation As Integer = 0
    Friend Shared mdatSize As Integer = 0
    Friend Shared moovLocation As Integer = 0
    Friend Shared moovSize As Integer = 0

    ''' <summary>
    ''' These hold the file offset and total size of the selected trak. getAudioTrakInfo sets them
    ''' and fillAudioTrakInfo starts from them.
    ''' </summary>
    Friend Shared audioTrakLocation As Integer = 0
    Friend Shared audioTrakSize As Integer = 0

    ''' <summary>
    ''' These tables come from the stsz, stco and stsc atoms. listSampleSize, listFirstChunk and
    ''' listChunkSamples are sized one element past their entry count, so their last slot stays
    ''' zero. The stsc lookups stop at GetUpperBound(0) - 1 and File_Check stops at GetLength(0) - 1
    ''' to keep clear of it. listFirstChunk holds 1-based chunk numbers.
    ''' </summary>
    Friend Shared listSampleSize() As Integer
    Friend Shared listChunksAddress() As Integer
    Friend Shared listFirstChunk() As Integer
    Friend Shared listChunkSamples() As Integer

    ''' <summary>
    ''' This is the sample count read from stsz. Four bytes per sample must fit in what remains of
    ''' the file.
    ''' </summary>
    Friend Shared sampleCount As Integer = 0
    Friend Shared samplesPerChunk As Integer = 0
    ''' <summary>
    ''' getAudioStreamSamples adds one here per sample, and File_Check hands the result to
    ''' audioFormat as the total frame count.
    ''' </summary>
    Public mTotalAudioSamples As Long = 0
    Public audioFormat As Object
    Public xStart As Long = -29
    Public xEnd As Long = -9999
    Public xStartSample As Long = 0
    Public xEndSample As Long = -1
    ''' <summary>
    ''' These two bytes come from the track's decoder configuration, with 0x12 and 0x10 used when
    ''' they are not found. writeAACHeader derives the sampling index and channel count from them,
    ''' and File_Check passes them to audioFormat.
    ''' </summary>
    Dim byteSpecificFormat1 As Byte
    Dim byteSpecificFormat2 As Byte
    ''' <summary>
    ''' Counts the frames analysed so far in File_Check and is mirrored to AppSettings.FramesScanned
    ''' for progress.
    ''' </summary>
    Dim counter As Long = 0

    ''' <summary>
    ''' analyzeUDTA fills these while fillAudioTrakInfo reads a udta atom.
    ''' </summary>
    Public m_album As String
    Public m_artist As String
    Public m_comment As String
    Public m_genre As String
    Public m_title As String
    Public m_track As String
    Public m_year As String

    Public FORMATENTRY As String = "MP4"

    ''' <summary>
    ''' VB's &amp; treats Nothing as an empty string and binds tighter than &lt;&gt;. The result is
    ''' therefore True when at least one tag field holds text.
    ''' </summary>
    Public Overrides Function containsID3Tag() As Boolean
        Return m_album & m_artist & m_comment & m_genre & m_title & m_track & m_year <> ""
    End Function

    Public Function getalbum() As String
        Return m_album
    End Function

    Public Function getArtist() As String
        Return m_artist
    End Function

    Public Function getComment() As String
        Return m_comment
    End Function

    Public Function getGenre() As String
        Return m_genre
    End Function

    Public Function getTitle() As String
        Return m_title
    End Function

    Public Function getTrack() As String
        Return m_track
    End Function

    Public Function getYear() As String
        Return m_year
    End Function

    ''' <summary>
    ''' This needs audioFormat, which only Open_File creates. If called before that, the late-bound
    ''' call is made on Nothing and throws.
    ''' </summary>
    Public Sub release()
        audioFormat.setTotalFrames(0)
    End Sub

    ''' <summary>
    ''' The Shared positions and tables would otherwise carry over from an earlier file or instance.
    ''' They are zeroed, and the tables shrunk to one slot, before the conversion runs.
    ''' </summary>
    Public Overridable Function convert(ByVal input As String, ByVal output As String, Optional ByVal fake As String = "") As Integer
        isMoovFound = False
        mdatLocation = 0
        mdatSize = 0
        moovLocation = 0
        moovSize = 0

        audioTrakLocation = 0
        audioTrakSize = 0

        sampleCount = 0
        samplesPerChunk = 0

        ReDim listSampleSize(0)
        ReDim listChunksAddress(0)
        ReDim listFirstChunk(0)
        ReDim listChunkSamples(0)

        Return convertnow(input, output)
    End Function

    ''' <summary>
    ''' Returns True only when the scan reaches the end of the file, meeting only accepted top-level
    ''' types, and an ftyp or moov atom was seen. Any other type or a read error gives False.
    ''' </summary>
    Public Function Open_File(ByVal input As String) As Boolean
        ' layer is inherited from DemuxerNames. It receives the lowercased extension including its
        ' dot, such as ".mp4".
        layer = LCase(IO.Path.GetExtension(input))
        Dim readData As Integer = 4096
        Dim word() As Byte
        Dim sourceAAC As System.IO.FileStream = Nothing
        Dim dis As System.IO.BinaryReader = Nothing
        Dim chunksize As Integer = 0
        Dim ftyp As Boolean = False
        word = New Byte(3) {}
        Try
            ' A FileStream opened with only a FileMode asks for read/write access. A read-only
            ' input therefore throws here, and the Catch returns False.
            sourceAAC = New System.IO.FileStream(input, System.IO.FileMode.Open)
            dis = New System.IO.BinaryReader(sourceAAC)

            Dim chunkID As Integer
            Dim size As Integer
            chunksize = 0
            ' After each atom, chunksize equals the file offset of the next header, so the
            ' recorded locations point at atom starts.
            While (sourceAAC.Position < sourceAAC.Length)
                word = dis.ReadBytes(4)
                ' Atom words are big-endian. On little-endian machines the four bytes are reversed
                ' before BitConverter reads them.
                If (BitConverter.IsLittleEndian) Then Array.Reverse(word)
                size = BitConverter.ToInt32(word, 0)

                word = dis.ReadBytes(4)
                If (BitConverter.IsLittleEndian) Then Array.Reverse(word)
                chunkID = BitConverter.ToInt32(word, 0)

                chunksize += ATOM_PREAMBLE_SIZE
                ' Any type outside this list stops the scan and rejects the file, even if moov was
                ' already found.
                If (chunkID <> FREE_ATOM) And (chunkID <> JUNK_ATOM) And _
                (chunkID <> MDAT_ATOM) And (chunkID <> MOOV_ATOM) And _
                (chunkID <> PNOT_ATOM) And (chunkID <> SKIP_ATOM) And _
                (chunkID <> WIDE_ATOM) And (chunkID <> PICT_ATOM) And _
                (chunkID <> STSZ_ATOM) And (chunkID <> STCO_ATOM) And _
                (chunkID <> FTYP_ATOM) Then
                    dis.Close()
                    sourceAAC.Close()
                    Return False
                End If

                If chunkID = FTYP_ATOM Then
                    ftyp = True
                End If

                If chunkID = MDAT_ATOM Then
                    ' Worked example: an ftyp of size 24 leaves chunksize at 24. The next header
                    ' adds 8 to make 32, so an mdat there is recorded at 32 - 8 = 24.
                    mdatLocation = chunksize - ATOM_PREAMBLE_SIZE
                    mdatSize = size
                End If
                If chunkID = MOOV_ATOM Then
                    ' A moov atom alone also marks the file as valid, so inputs without ftyp are
                    ' still accepted.
                    ftyp = True
                    moovLocation = chunksize - ATOM_PREAMBLE_SIZE
                    moovSize = size
                    isMoovFound = True
                End If

                ' The body is skipped relative to the current position. A size of zero or less
                ' moves nothing past the 8 header bytes, so the next pass reads the following 8
                ' bytes as a new header.
                If size > 0 Then
                    chunksize += size - ATOM_PREAMBLE_SIZE
                    sourceAAC.Seek(size - ATOM_PREAMBLE_SIZE, IO.SeekOrigin.Current)
                Else
                    chunksize += 0
                    sourceAAC.Seek(0, IO.SeekOrigin.Current)
                End If
            End While
            dis.Close()
            sourceAAC.Close()
        Catch ex As Exception
            If dis IsNot Nothing Then dis.Close()
            If sourceAAC IsNot Nothing Then sourceAAC.Close()
            Return False
        End Try
        ' Each successful scan replaces audioFormat with a fresh aac instance. The result of
        ' getAudioTrakInfo is ignored here; convertnow calls it again and checks it.
        audioFormat = New aac()
        audioFormat.mDemuxF = "MP4"
        getAudioTrakInfo(input)
        Return ftyp
    End Function

    ''' <summary>
    ''' Walks moov's direct children, starting from the moovLocation that Open_File found, and stops
    ''' at the first trak judged to hold sound. It records that trak's position, its size and the
    ''' two configuration bytes. It returns False when no trak qualifies or a read fails.
    ''' </summary>
    Public Function getAudioTrakInfo(ByVal input As String) As Boolean
        Dim readData As Integer = 4096
        Dim word() As Byte
        Dim sourceAAC As System.IO.FileStream = Nothing
        Dim dis As System.IO.BinaryReader = Nothing
        Dim chunksize As Integer = 0
        word = New Byte(3) {}
        Try
            sourceAAC = New System.IO.FileStream(input, System.IO.FileMode.Open)
            dis = New System.IO.BinaryReader(sourceAAC)

            Dim chunkID As Integer
            Dim size As Integer
            chunksize = 0
            ' chunksize starts at 8 to cover moov's own header, so it counts the bytes of moov
            ' consumed, and moovLocation + chunksize is the offset of the current child's header.
            sourceAAC.Seek(moovLocation, IO.SeekOrigin.Begin)

            chunksize = 0
            chunksize += ATOM_PREAMBLE_SIZE
            sourceAAC.Seek(ATOM_PREAMBLE_SIZE, IO.SeekOrigin.Current)

            While chunksize < moovSize
                word = dis.ReadBytes(4)
                If (BitConverter.IsLittleEndian) Then Array.Reverse(word)
                size = BitConverter.ToInt32(word, 0)

                word = dis.ReadBytes(4)
                If (BitConverter.IsLittleEndian) Then Array.Reverse(word)
                chunkID = BitConverter.ToInt32(word, 0)
                If chunkID = TRAK_ATOM Then


                    Dim audioTrak() As Byte
                    ' The trak body is read whole, capped at the bytes left in the file. This also
                    ' moves the stream past it, so a trak that is not sound needs no seek
                    ' afterwards.
                    audioTrak = dis.ReadBytes(CInt(Math.Min(CLng(size) - ATOM_PREAMBLE_SIZE, sourceAAC.Length - sourceAAC.Position)))

                    ' A trak counts as sound when fixed bytes sit at body offsets 148–151 or
                    ' 168–171. It also counts when the handler pattern appears in the body after
                    ' its first byte, since IndexOf must be greater than 0.
                    If (((audioTrak(148) = &H73) And (audioTrak(149) = &H6F) And (audioTrak(150) = &H75) And (audioTrak(151) = &H6E)) Or _
                        ((audioTrak(168) = &H73) And (audioTrak(169) = &H6F) And (audioTrak(170) = &H75) And (audioTrak(171) = &H6E)) Or _
                        System.Text.Encoding.ASCII.GetString(audioTrak).IndexOf("hdlr" & New String(Chr(0), 8) & "soun") > 0) Then
                        HASAudio = True
                        mOutFormat = "AAC"
                        ' chunksize has not yet counted this trak, so this is its header offset.
                        ' For example, moov at 5000 with one earlier 108-byte child gives
                        ' chunksize 116 and a trak at 5116.
                        audioTrakLocation = moovLocation + chunksize
                        audioTrakSize = size

                        ' These defaults stay in place if the four-byte marker below never appears
                        ' in the body.
                        byteSpecificFormat1 = &H12
                        byteSpecificFormat2 = &H10
                        Dim Xa As Integer = 0
                        For Xa = 0 To size - ATOM_PREAMBLE_SIZE - 1

                            If ((audioTrak(Xa) = &H65) And (audioTrak(Xa + 1) = &H73) And _
                            (audioTrak(Xa + 2) = &H64) And (audioTrak(Xa + 3) = &H73)) Then
                                ' The descriptors (3, 4, then 5 holding the two bytes) may
                                ' carry 1 to 4 length bytes each.
                                Dim asc As Integer = afterDescriptorHeader(audioTrak, afterDescriptorHeader(audioTrak, afterDescriptorHeader(audioTrak, Xa + 8) + 3) + 13)
                                ' With a single length byte, each afterDescriptorHeader call adds
                                ' 2: Xa+8 becomes Xa+10, then +3 and +2 give Xa+15, then +13 and
                                ' +2 give Xa+30. The bytes are then read at Xa+30 and Xa+31. With
                                ' four length bytes on each descriptor, the same steps land at
                                ' Xa+39.
                                byteSpecificFormat1 = audioTrak(asc)
                                byteSpecificFormat2 = audioTrak(asc + 1)
                                Exit For
                            End If
                        Next

                        ' The method returns after the first sound trak, so later traks are not
                        ' examined. Closing the reader also closes sourceAAC.
                        dis.Close()
                        Return True
                    End If
                Else
                    ' Children other than trak are skipped by their size.
                    sourceAAC.Seek(CLng(size - ATOM_PREAMBLE_SIZE), IO.SeekOrigin.Current)
                End If
                chunksize += size
            End While
            dis.Close()
            sourceAAC.Close()
        Catch ex As Exception
            If dis IsNot Nothing Then dis.Close()
            If sourceAAC IsNot Nothing Then sourceAAC.Close()
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The index after the tag byte at p and its length bytes (each but the last has bit 7 set).
    ''' </summary>
    Private Function afterDescriptorHeader(ByVal data() As Byte, ByVal p As Integer) As Integer
        ' Moves past the tag byte, so p now points at the first length byte.
        p += 1
        ' Worked example: a tag at 10 followed by 0x80 0x80 0x80 0x22 advances p through 11, 12,
        ' 13 and 14 and returns 15. A single length byte at 11 returns 12.
        Do While (data(p) And &H80) <> 0
            p += 1
        Loop
        Return p + 1
    End Function

    ''' <summary>
    ''' The whole buffer is reversed first. On a little-endian machine, ToInt32 at index X then
    ''' reads big-endian the four original bytes that end at original index n - 1 - X, where n is
    ''' the buffer length. Increasing X therefore walks the original data from its end back toward
    ''' its start. Any exception, including a read running off either end of the buffer, lands in
    ''' the empty Catch, and fields already set keep their values.
    ''' </summary>
    Private Sub analyzeUDTA(ByVal xbdata() As Byte, ByVal length As Long)
        Try
            ' After this reversal, indexes below X hold original bytes that come after the matched
            ' tag. That is why the value reads below use X minus an offset.
            If (BitConverter.IsLittleEndian) Then Array.Reverse(xbdata)

            Dim chunkLength As Long = 0
            Dim value As Long
            Dim X As Integer
            For X = 0 To length - 1
                value = BitConverter.ToInt32(xbdata, X)
                Select Case value
                    ' Tag words whose first byte has bit 7 set read as negative Int32 values,
                    ' hence the negative cases.
                    Case -1452383891 ' Title
                        ' a9 6e 61 6d
                        chunkLength = BitConverter.ToInt32(xbdata, X - 4)
                        ' An L below 16 or above X would give a negative count or source index.
                        ' Instead the whole scan stops there, and earlier fields remain.
                        If chunkLength < 16 OrElse chunkLength > X Then Exit Try
                        Dim temps(0 To chunkLength - 16 - 1) As Byte
                        Array.Copy(xbdata, X - 16 - (chunkLength - 16), temps, 0, chunkLength - 16)
                        If (BitConverter.IsLittleEndian) Then Array.Reverse(temps)
                        m_title = System.Text.Encoding.UTF8.GetString(temps)
                    Case -1455336876 ' Artist
                        ' a9 41 52 54
                        chunkLength = BitConverter.ToInt32(xbdata, X - 4)
                        ' Uses the same length rule and copy as the title case, with the result
                        ' stored in m_artist.
                        If chunkLength < 16 OrElse chunkLength > X Then Exit Try
                        Dim temps(0 To chunkLength - 16 - 1) As Byte
                        Array.Copy(xbdata, X - 16 - (chunkLength - 16), temps, 0, chunkLength - 16)
                        If (BitConverter.IsLittleEndian) Then Array.Reverse(temps)
                        m_artist = System.Text.Encoding.UTF8.GetString(temps)
                    Case -1451789708
                        ' a9 77 72 74
                    Case -1453233054 ' Album
                        ' a9 61 6c 62
                        chunkLength = BitConverter.ToInt32(xbdata, X - 4)
                        ' Uses the same length rule and copy, with the result stored in m_album.
                        If chunkLength < 16 OrElse chunkLength > X Then Exit Try
                        Dim temps(0 To chunkLength - 16 - 1) As Byte
                        Array.Copy(xbdata, X - 16 - (chunkLength - 16), temps, 0, chunkLength - 16)
                        If (BitConverter.IsLittleEndian) Then Array.Reverse(temps)
                        m_album = System.Text.Encoding.UTF8.GetString(temps)
                    Case -1452841618 ' Genre
                        ' a9 67 65 6e
                        chunkLength = BitConverter.ToInt32(xbdata, X - 4)
                        If chunkLength < 16 OrElse chunkLength > X Then Exit Try
                        Dim temps(0 To chunkLength - 16 - 1) As Byte
                        Array.Copy(xbdata, X - 16 - (chunkLength - 16), temps, 0, chunkLength - 16)
                        If (BitConverter.IsLittleEndian) Then Array.Reverse(temps)
                        m_genre = System.Text.Encoding.UTF8.GetString(temps)
                    Case 1735291493 ' Genre
                        ' 67 6e 72 65
                        m_genre = xbdata(X - 18).ToString
                    Case 1953655662 ' Track number
                        ' 74 72 6b 6e
                        m_track = xbdata(X - 20).ToString
                    Case -1453039239 ' Year
                        ' a9 64 61 79
                        chunkLength = BitConverter.ToInt32(xbdata, X - 4)
                        If chunkLength < 16 OrElse chunkLength > X Then Exit Try
                        Dim temps(0 To chunkLength - 16 - 1) As Byte
                        Array.Copy(xbdata, X - 16 - (chunkLength - 16), temps, 0, chunkLength - 16)
                        If (BitConverter.IsLittleEndian) Then Array.Reverse(temps)
                        m_year = System.Text.Encoding.UTF8.GetString(temps)
                End Select
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Walks the children of the trak that getAudioTrakInfo found, descending into mdia, minf and
    ''' stbl by counting only their headers. It fills the stsc, stco and stsz tables and the tag
    ''' fields, and skips other atoms by their size. It returns True only when both stsz and stco
    ''' were read.
    ''' </summary>
    Public Function fillAudioTrakInfo(ByVal input As String) As Boolean
        Dim readData As Integer = 4096
        Dim word() As Byte
        Dim sourceAAC As System.IO.FileStream = Nothing
        Dim dis As System.IO.BinaryReader = Nothing
        Dim chunksize As Integer = 0
        word = New Byte(3) {}
        Dim hasChunksOff As Boolean = False
        Dim hasSamples As Boolean = False
        Try
            sourceAAC = New System.IO.FileStream(input, System.IO.FileMode.Open)
            dis = New System.IO.BinaryReader(sourceAAC)

            Dim chunkID As Integer
            Dim size As Integer
            chunksize = 0
            ' Starts at the first child, just past the trak's own 8-byte header.
            sourceAAC.Seek(audioTrakLocation + ATOM_PREAMBLE_SIZE, IO.SeekOrigin.Begin)

            While chunksize < audioTrakSize
                word = dis.ReadBytes(4)
                ' ReadBytes returns an empty array at end of file, which ends the walk here
                ' instead of failing in ToInt32.
                If word.Length = 0 Then Exit While
                If (BitConverter.IsLittleEndian) Then Array.Reverse(word)
                size = BitConverter.ToInt32(word, 0)

                word = dis.ReadBytes(4)
                If (BitConverter.IsLittleEndian) Then Array.Reverse(word)
                chunkID = BitConverter.ToInt32(word, 0)

                ' For these container atoms only the header is counted, so the next pass reads
                ' their first child.
                If chunkID = MDIA_ATOM Then
                    chunksize += ATOM_PREAMBLE_SIZE
                ElseIf chunkID = MINF_ATOM Then
                    chunksize += ATOM_PREAMBLE_SIZE
                ElseIf chunkID = STBL_ATOM Then
                    chunksize += ATOM_PREAMBLE_SIZE
                ElseIf chunkID = STSC_ATOM Then
                    ' Each stsc entry is 12 bytes: a 1-based first chunk, a samples-per-chunk
                    ' count, and a third word that is read and dropped. The word held in padding
                    ' is not used further.
                    Dim scsize As Integer = 0
                    chunksize += ATOM_PREAMBLE_SIZE
                    scsize += ATOM_PREAMBLE_SIZE
                    word = dis.ReadBytes(4)
                    If (BitConverter.IsLittleEndian) Then Array.Reverse(word)
                    Dim padding As Integer = BitConverter.ToInt32(word, 0)

                    ' Then the number of entries:
                    word = dis.ReadBytes(4)
                    If (BitConverter.IsLittleEndian) Then Array.Reverse(word)
                    Dim num As Integer = BitConverter.ToInt32(word, 0)

                    ' This rejects counts whose entries could not fit in the rest of the file,
                    ' before any arrays are allocated. The InvalidDataException lands in the
                    ' Catch, and the method returns False.
                    If num > (sourceAAC.Length - sourceAAC.Position) \ 12 Then
                        Throw New IO.InvalidDataException("Invalid stsc entry count")
                    End If
                    ' ReDim with upper bound num gives num + 1 slots, and the spare last slot
                    ' stays zero.
                    ReDim listFirstChunk(num)
                    ReDim listChunkSamples(num)
                    Dim X As Integer = 0
                    For X = 0 To num - 1
                        word = dis.ReadBytes(4)
                        If (BitConverter.IsLittleEndian) Then Array.Reverse(word)
                        listFirstChunk(X) = BitConverter.ToInt32(word, 0)

                        word = dis.ReadBytes(4)
                        If (BitConverter.IsLittleEndian) Then Array.Reverse(word)
                        listChunkSamples(X) = BitConverter.ToInt32(word, 0)

                        word = dis.ReadBytes(4)

                        chunksize += 12
                        scsize += 12
                    Next
                ElseIf chunkID = STCO_ATOM Then
                    Dim stcoSize As Integer = 0
                    chunksize += ATOM_PREAMBLE_SIZE

                    ' Skip padding bytes
                    word = dis.ReadBytes(4)
                    ' Skip chunk count
                    word = dis.ReadBytes(4)
                    chunksize += ATOM_PREAMBLE_SIZE
                    stcoSize += ATOM_PREAMBLE_SIZE * 2
                    ' The entry area is size - 16 bytes and must fit in the rest of the file.
                    ' Entries are 32-bit, so a 40-byte atom gives (40 - 16) \ 4 = 6 chunk offsets,
                    ' at indexes 0 to 5.
                    If CLng(size) - ATOM_PREAMBLE_SIZE * 2 > sourceAAC.Length - sourceAAC.Position Then
                        Throw New IO.InvalidDataException("Invalid stco size")
                    End If
                    ReDim listChunksAddress((size - ATOM_PREAMBLE_SIZE * 2) \ 4 - 1)
                    Dim X As Integer = 0
                    While stcoSize < size
                        word = dis.ReadBytes(4)
                        If (BitConverter.IsLittleEndian) Then Array.Reverse(word)
                        ' Each entry is the absolute file position of a chunk's first sample.
                        listChunksAddress(X) = BitConverter.ToInt32(word, 0)
                        chunksize += 4
                        stcoSize += 4
                        X += 1
                    End While
                    hasChunksOff = True
                ElseIf chunkID = UDTA_ATOM Then
                    Dim udtaBYTES() As Byte
                    ' The udta body is read whole, capped at the bytes left in the file, and
                    ' analyzeUDTA then parses it.
                    udtaBYTES = dis.ReadBytes(CInt(Math.Min(CLng(size) - ATOM_PREAMBLE_SIZE, sourceAAC.Length - sourceAAC.Position)))
                    chunksize += size
                    Me.analyzeUDTA(udtaBYTES, size - ATOM_PREAMBLE_SIZE)
                ElseIf chunkID = STSZ_ATOM Then
                    ' The two skipped words and the count precede one 4-byte size per sample. Each
                    ' size is also checked against the file length.
                    chunksize += ATOM_PREAMBLE_SIZE
                    ' Skip padding bytes
                    word = dis.ReadBytes(4)
                    ' Skip sample size
                    word = dis.ReadBytes(4)
                    chunksize += ATOM_PREAMBLE_SIZE

                    ' Then the number of samples:
                    word = dis.ReadBytes(4)
                    If (BitConverter.IsLittleEndian) Then Array.Reverse(word)
                    sampleCount = BitConverter.ToInt32(word, 0)
                    If sampleCount > (sourceAAC.Length - sourceAAC.Position) \ 4 Then
                        Throw New IO.InvalidDataException("Invalid stsz sample count")
                    End If
                    ' With upper bound sampleCount, one zero slot follows the last real size.
                    ReDim listSampleSize(sampleCount)
                    Dim X As Integer = 0
                    chunksize += 4
                    While X < sampleCount
                        word = dis.ReadBytes(4)
                        If (BitConverter.IsLittleEndian) Then Array.Reverse(word)
                        listSampleSize(X) = BitConverter.ToInt32(word, 0)
                        If listSampleSize(X) > sourceAAC.Length Then
                            Throw New IO.InvalidDataException("Invalid sample size")
                        End If
                        chunksize += 4
                        X += 1
                    End While
                    hasSamples = True
                Else
                    sourceAAC.Seek(CLng(size - ATOM_PREAMBLE_SIZE), IO.SeekOrigin.Current)
                    chunksize += size
                End If
            End While
            dis.Close()
            sourceAAC.Close()
            ' Both tables are required, because the sample walkers take sizes from stsz and chunk
            ' positions from stco.
            If hasSamples And hasChunksOff Then
                Return True
            End If
        Catch ex As Exception
            If dis IsNot Nothing Then dis.Close()
            If sourceAAC IsNot Nothing Then sourceAAC.Close()
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Counts the sound track's samples into mTotalAudioSamples by walking the chunks and seeking
    ''' over each sample without reading it. It re-runs both table readers first and does nothing
    ''' when either one fails.
    ''' </summary>
    Private Sub getAudioStreamSamples(ByVal input As String)
        Dim readData As Integer = 4096
        Dim word() As Byte
        Dim sourceAAC As System.IO.FileStream = Nothing
        Dim dis As System.IO.BinaryReader = Nothing
        word = New Byte(3) {}
        If getAudioTrakInfo(input) = True Then
            If fillAudioTrakInfo(input) = True Then
                Try
                    sourceAAC = New System.IO.FileStream(input, System.IO.FileMode.Open)
                    dis = New System.IO.BinaryReader(sourceAAC)
                    ' Seek to the first chunk
                    sourceAAC.Seek(listChunksAddress(0), IO.SeekOrigin.Begin)

                    Dim addy As Integer = 0
                    Dim X As Integer = 0
                    Dim samplesCount As Integer = listChunkSamples(0)
                    Dim currentSample As Integer = 0
                    For X = 0 To listChunksAddress.GetUpperBound(0)
                        addy = listChunksAddress(X)
                        Dim xSamplesCount As Integer = samplesCount
                        ' Chunk X matches an entry whose 1-based first chunk is X + 1, and
                        ' otherwise keeps the previous count. For example, entries (1,10) and
                        ' (3,5) give 10 samples to chunks 1 and 2 and 5 samples to chunk 3 onward.
                        For Xa = 0 To listFirstChunk.GetUpperBound(0) - 1
                            If listFirstChunk(Xa) = X + 1 Then
                                xSamplesCount = listChunkSamples(Xa)
                                samplesCount = xSamplesCount
                                Exit For
                            End If
                        Next
                        For Xx = 0 To xSamplesCount - 1
                            sourceAAC.Seek(listSampleSize(currentSample), IO.SeekOrigin.Current)
                            mTotalAudioSamples += 1
                            addy += listSampleSize(currentSample)
                            currentSample += 1
                        Next

                        If X < listChunksAddress.GetUpperBound(0) Then
                            ' For example, a chunk at 1000 with samples of 100 and 200 bytes
                            ' leaves addy at 1300. A next chunk at 1500 then gives a forward seek
                            ' of 200.
                            sourceAAC.Seek(listChunksAddress(X + 1) - addy, IO.SeekOrigin.Current)
                        End If
                    Next X

                    dis.Close()
                    sourceAAC.Close()
                Catch ex As Exception
                    If dis IsNot Nothing Then dis.Close()
                    If sourceAAC IsNot Nothing Then sourceAAC.Close()
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Counts the frames first so that audioFormat knows the total, then passes every frame through
    ''' audioFormat.AnalyzeFrame. It returns True when the walk ends. It returns False on a table
    ''' failure, a failed frame, a cancel request or an I/O error.
    ''' </summary>
    Public Function File_Check(ByVal input As String) As Boolean
        getAudioStreamSamples(input)
        audioFormat.setTotalFrames(mTotalAudioSamples)
        counter = 0
        Dim readData As Integer = 4096
        Dim word() As Byte
        Dim sourceAAC As System.IO.FileStream = Nothing
        Dim dis As System.IO.BinaryReader = Nothing
        word = New Byte(3) {}
        If getAudioTrakInfo(input) = True Then
            If fillAudioTrakInfo(input) = True Then
                Try
                    sourceAAC = New System.IO.FileStream(input, System.IO.FileMode.Open)
                    dis = New System.IO.BinaryReader(sourceAAC)
                    ' Seek to the first chunk
                    sourceAAC.Seek(listChunksAddress(0), IO.SeekOrigin.Begin)

                    Dim addy As Integer = 0
                    Dim X As Integer = 0
                    Dim samplesCount As Integer = listChunkSamples(0)
                    Dim currentSample As Integer = 0
                    ' A zero first byte is treated as unset and falls back to the defaults that
                    ' getAudioTrakInfo uses.
                    If byteSpecificFormat1 = &H0 Then
                        byteSpecificFormat1 = &H12
                        byteSpecificFormat2 = &H10
                    End If
                    audioFormat.getSpecificFromData(byteSpecificFormat1, byteSpecificFormat2)
                    For X = 0 To listChunksAddress.GetUpperBound(0)
                        addy = listChunksAddress(X)
                        Dim xSamplesCount As Integer = samplesCount
                        For Xa = 0 To listFirstChunk.GetUpperBound(0) - 1
                            If listFirstChunk(Xa) = X + 1 Then
                                xSamplesCount = listChunkSamples(Xa)
                                samplesCount = xSamplesCount
                                Exit For
                            End If
                        Next
                        For Xx = 0 To xSamplesCount - 1
                            ' This stops before the spare zero slot at the end of listSampleSize,
                            ' so at most sampleCount samples are read.
                            If currentSample < (listSampleSize.GetLength(0) - 1) Then
                                Dim posSeeked As Long
                                Dim byteStream() As Byte
                                posSeeked = sourceAAC.Position
                                ReDim byteStream(listSampleSize(currentSample) - 1)
                                byteStream = dis.ReadBytes(listSampleSize(currentSample))
                                ' Each frame is passed with its length plus one and the file
                                ' offset it was read from.
                                If audioFormat.AnalyzeFrame(byteStream, listSampleSize(currentSample) + 1, posSeeked) = False Then
                                    Throw New Exception("Failed Analyze Frame")
                                End If
                                ' Cancellation is raised as an exception so that the Catch closes
                                ' both streams and returns False.
                                If AppSettings.CancelRequested Then
                                    Throw New Exception("cancelled")
                                End If
                                counter += 1
                                AppSettings.FramesScanned = counter
                                addy += listSampleSize(currentSample)
                                currentSample += 1
                            Else
                                Exit For
                            End If
                        Next

                        If X < listChunksAddress.GetUpperBound(0) Then
                            ' If the next chunk lies before the current position, the walk ends
                            ' early and the method still returns True.
                            If listChunksAddress(X + 1) - addy < 0 Then
                                Exit For
                            End If
                            sourceAAC.Seek(listChunksAddress(X + 1) - addy, IO.SeekOrigin.Current)
                        End If
                    Next X

                    dis.Close()
                    sourceAAC.Close()
                    Return True
                Catch ex As Exception
                    If dis IsNot Nothing Then dis.Close()
                    If sourceAAC IsNot Nothing Then sourceAAC.Close()
                    Return False
                End Try
            Else
                Return False
            End If
        End If
        ' Nothing converts to False for a Boolean return, so a failed getAudioTrakInfo reports
        ' False.
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs the three parsing steps in order, returning -1 if any of them fails. It then copies
    ''' every sample into the output behind an ADTS header. It returns 0 on success and -1 on any
    ''' exception.
    ''' </summary>
    Public Function convertnow(ByVal input As String, ByVal output As String) As Integer

        If Open_File(input) = False Then

            Return -1
        End If

        If getAudioTrakInfo(input) = False Then

            Return -1
        End If


        If fillAudioTrakInfo(input) = False Then

            Return -1
        End If


        Dim readData As Integer = 4096
        Dim datatoEncode() As Byte
        Dim word() As Byte
        Dim adtsFile As System.IO.FileStream = Nothing
        Dim dos As System.IO.BinaryWriter = Nothing
        Dim sourceAAC As System.IO.FileStream = Nothing
        Dim dis As System.IO.BinaryReader = Nothing
        word = New Byte(3) {}
        Try
            ' The output is created, truncating any existing file, before the input is opened. A
            ' failure after this point can therefore leave a partial or empty output file.
            adtsFile = New System.IO.FileStream(output, System.IO.FileMode.Create)
            dos = New System.IO.BinaryWriter(adtsFile)
            sourceAAC = New System.IO.FileStream(input, System.IO.FileMode.Open)
            dis = New System.IO.BinaryReader(sourceAAC)
            ' Seek to the first chunk
            sourceAAC.Seek(listChunksAddress(0), IO.SeekOrigin.Begin)

            Dim addy As Integer = 0
            Dim X As Integer = 0
            Dim samplesCount As Integer = listChunkSamples(0)
            Dim currentSample As Integer = 0
            For X = 0 To listChunksAddress.GetUpperBound(0)
                addy = listChunksAddress(X)
                Dim xSamplesCount As Integer = samplesCount
                For Xa = 0 To listFirstChunk.GetUpperBound(0) - 1
                    If listFirstChunk(Xa) = X + 1 Then
                        xSamplesCount = listChunkSamples(Xa)
                        samplesCount = xSamplesCount
                        Exit For
                    End If
                Next
                For Xx = 0 To xSamplesCount - 1
                    ' Within a chunk, samples are read back to back. The stsc lookup above decides
                    ' how many belong to each chunk.
                    ReDim datatoEncode(0 To listSampleSize(currentSample) - 1)
                    datatoEncode = dis.ReadBytes(listSampleSize(currentSample))
                    ' Each sample becomes one ADTS frame in the output, with the header written
                    ' first.
                    writeAACHeader(datatoEncode, dos)
                    addy += listSampleSize(currentSample)
                    currentSample += 1
                Next

                If X < listChunksAddress.GetUpperBound(0) Then
                    ' Uses the same relative jump to the next chunk as getAudioStreamSamples.
                    sourceAAC.Seek(listChunksAddress(X + 1) - addy, IO.SeekOrigin.Current)
                End If
            Next X

            dos.Close()
            adtsFile.Close()
            dis.Close()
            sourceAAC.Close()
        Catch ex As Exception
            If dos IsNot Nothing Then dos.Close()
            If adtsFile IsNot Nothing Then adtsFile.Close()
            If dis IsNot Nothing Then dis.Close()
            If sourceAAC IsNot Nothing Then sourceAAC.Close()
            Return -1
        End Try
        Return 0
    End Function

    ' Writes a 7-byte ADTS header followed by the
    ' raw AAC frame to the output stream.
    Private Sub writeAACHeader(ByVal chunk() As Byte, ByVal inDos As System.IO.BinaryWriter)
        ' This relies on byteSpecificFormat1 and byteSpecificFormat2 having been set by
        ' getAudioTrakInfo. The profile field is fixed and not taken from them.
        Dim lengthLen As Integer = chunk.Length
        ' An empty sample produces neither a header nor any bytes in the output.
        If chunk.Length < 1 Then Exit Sub

        ' The fields add up to 56 bits (12+1+2+1+2+4+1+3+1+1+1+1+13+11+2). With the default bytes
        ' 0x12 and 0x10, the sampling index is ((0x12 And 7) << 1) Or (0x10 >> 7) = 4 and the
        ' channel configuration is (0x10 >> 3) And 7 = 2. A 300-byte frame gets the length field
        ' 307.
        Dim data As Long = 0
        '12-bit sync word
        data = AppSettings.AppendBits(data, 12, 4095)
        '1-bit ID, 0 = MPEG-4, 1 = MPEG-2
        data = AppSettings.AppendBits(data, 1, 0)
        '2-bit layer, always 0
        data = AppSettings.AppendBits(data, 2, 0)
        'protection absence bit, 1 = no CRC present
        data = AppSettings.AppendBits(data, 1, 1)
        '2-bit profile, 1 is Low Complexity
        data = AppSettings.AppendBits(data, 2, 1)
        '4-bit sampling frequency index
        data = AppSettings.AppendBits(data, 4, ((byteSpecificFormat1 And 7) << 1) Or (byteSpecificFormat2 >> 7))
        'private bit, always 0
        data = AppSettings.AppendBits(data, 1, 0)
        '3-bit channel configuration
        data = AppSettings.AppendBits(data, 3, (byteSpecificFormat2 >> 3) And 7)
        'original/copy, always zero
        data = AppSettings.AppendBits(data, 1, 0)
        'home, always zero
        data = AppSettings.AppendBits(data, 1, 0)
        'copyright id bit, always zero
        data = AppSettings.AppendBits(data, 1, 0)
        'copyright id start, always zero
        data = AppSettings.AppendBits(data, 1, 0)
        '13-bit length of the whole frame including the header
        data = AppSettings.AppendBits(data, 13, 7 + lengthLen)
        '11-bit buffer fullness
        data = AppSettings.AppendBits(data, 11, 2047)
        '2-bit number of raw data blocks minus one
        data = AppSettings.AppendBits(data, 2, 0)
        Try
            ' Only the lowest 56 bits of the value
            ' are written, most significant byte first
            Dim dataArray(7) As Byte
            ' GetBytes returns eight bytes in machine order. Reversing them on little-endian puts
            ' the unused top byte at index 0, which the write below skips.
            dataArray = BitConverter.GetBytes(data)
            If (BitConverter.IsLittleEndian) Then Array.Reverse(dataArray)
            inDos.Write(dataArray, 1, 7)
            inDos.Write(chunk, 0, lengthLen)
        Catch e As IO.IOException
            ' I/O failures propagate to the caller, where convertnow's Catch closes the streams
            ' and returns -1.
            Throw
        End Try
    End Sub
End Class
