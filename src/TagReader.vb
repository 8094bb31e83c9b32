' Reads FLV-style containers tag by tag to find, count and extract audio data. TryLoadFile checks
' the big-endian signature and the header flags, then maps the codec byte of the first audio tag
' through GetProfile into FrameKind and stores an aac or mp3 object in _handler. ExtractFrames and
' TranscodeFile must run after that, since they call into _handler: ExtractFrames feeds each audio
' body to AddFrame, and TranscodeFile writes the bodies to a new file, passing AAC bodies through
' writeAACHeader. Each file-walking method opens its own FileStream on the path it is given, while
' HasVideo, HasAudio, FrameKind and _handler persist between calls.
Imports System.IO
Public NotInheritable Class TagReader

    ''' <summary>
    ''' Set from the header flags only by TryLoadFile and TranscodeFile, and False until one of them
    ''' has run.
    ''' </summary>
    Public HasVideo As Boolean
    Public HasAudio As Boolean
    Public FrameKind As String = String.Empty

    ''' <summary>
    ''' These are masks for the flags byte: 1 sets HasVideo and 4 sets HasAudio. Only
    ''' FLV_TAG_TYPE_AUDIO tags are parsed, and other tag types are skipped.
    ''' </summary>
    Private Shared FLV_HEADER_FLAG_HASVIDEO As Integer = 1
    Private Shared FLV_HEADER_FLAG_HASAUDIO As Integer = 4
    Private Shared FLV_TAG_TYPE_META As Integer = 18
    Private Shared FLV_TAG_TYPE_AUDIO As Integer = 8
    Private Shared FLV_TAG_TYPE_VIDEO As Integer = 9


    ''' <summary>
    ''' Declared as Object, so SetOffset, AddFrame, Profile and FirstPass are resolved at run time;
    ''' TryLoadFile clears it and sets it only for the two codec kinds that get a handler, leaving
    ''' it Nothing otherwise.
    ''' </summary>
    Public _handler As Object
    Public TagCount As Long = 0

    Public PeakFloor As Long = -29
    Public SentinelValue As Long = -9999


    Public ProcessedCount As Long = 0
    Public LastIndex As Long = -1

    ''' <summary>
    ''' Counts audio tags fed to the handler in one ExtractFrames run, which zeroes it first; while
    ''' it is 0 an AAC body goes to AddFrame whole, and from 1 on its first byte is dropped.
    ''' </summary>
    Private FrameCounter As Long = 0

    Public DefaultTitle As String = StringTable.rt(-116416390)

    ''' <summary>
    ''' Sets the handler's offset to 0, where ExtractFrames starts it at 600000; _handler must
    ''' already be set by TryLoadFile, or the late-bound call has no object to act on.
    ''' </summary>
    Public Sub ResetDecoder()
        Call Me._handler.SetOffset(0)
    End Sub

    ''' <summary>
    ''' Returns True only when the codec byte of an audio tag maps to a profile that gets a
    ''' handler. A read past the end is caught and returns False.
    ''' </summary>
    Public Function TryLoadFile(ByVal filePath As String) As Boolean
        Dim headerType As Integer
        Me._handler = Nothing
        Dim fsAACFile As FileStream = Nothing
        ' The stream is opened before the Try, so a missing or locked file raises from this call
        ' instead of returning False.
        fsAACFile = New FileStream(filePath, FileMode.Open)
        Dim br As New BinaryReader(fsAACFile)
        Dim ReadBytes(3) As Byte

        Try

            ReadBytes = br.ReadBytes(4)
            ' Reversing on little-endian machines makes ToInt32 read the four signature bytes in
            ' big-endian order, as the file stores them.
            If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)

            Dim type As Int32 = BitConverter.ToInt32(ReadBytes, 0)

            If type = 1179407873 Then

                Dim items As Integer = br.ReadByte

                HasVideo = False
                HasAudio = False

                If (items And FLV_HEADER_FLAG_HASVIDEO) > 0 Then
                    HasVideo = True
                End If

                If (items And FLV_HEADER_FLAG_HASAUDIO) > 0 Then
                    HasAudio = True
                End If

                ' These two four-byte reads are discarded, leaving the reader at byte 13 (4
                ' signature, 1 flags, 4 + 4), where the first tag header starts.
                ReadBytes = br.ReadBytes(4)

                ReadBytes = br.ReadBytes(4)

                ' Stops at the first audio tag, so only that tag picks the handler. If its
                ' size is zero, no handler is made here.
                Do Until headerType = FLV_TAG_TYPE_AUDIO

                    ' headerType starts at 0, so the body runs at least once; a non-audio tag is
                    ' skipped and the loop moves on to the next header.
                    headerType = br.ReadByte
                    Dim frameSize As Integer = AppSettings.ReadInt24(br)

                    ReadBytes = br.ReadBytes(4)


                    AppSettings.ReadInt24(br)

                    If (frameSize > 0) Then
                        Dim chunk As Int32 = br.ReadByte And &HFF

                        ' The codec byte is already read, so seeking frameSize - 1 lands on the
                        ' four-byte trailer, which the next Seek passes; for a size of 5 the next
                        ' header starts 9 bytes after the body's start.
                        fsAACFile.Seek(frameSize - 1, SeekOrigin.Current)

                        If headerType = FLV_TAG_TYPE_AUDIO Then
                            Call GetProfile(chunk)

                            ' Any other FrameKind, including the kind GetProfile gives codes 0 and
                            ' 3, leaves _handler Nothing, so the function returns False after the
                            ' loop.
                            If FrameKind = StringTable.rt(-116414803) Then
                                Me._handler = New aac
                            ElseIf FrameKind = StringTable.rt(-116414684) Then
                                Me._handler = New mp3
                            End If
                        End If

                    End If

                    Try
                        fsAACFile.Seek(&H4, SeekOrigin.Current)
                    Catch ex As Exception
                        br.Close()
                        fsAACFile.Close()
                        Return False
                    End Try

                Loop

                br.Close()
                fsAACFile.Close()
                If Me._handler Is Nothing Then Return False Else Return True

            Else
                br.Close()
                fsAACFile.Close()
                Return False
            End If

        Catch ex As Exception
            br.Close()
            fsAACFile.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Adds audio tags to TagCount without resetting it, and a zero-size tag ends the count.
    ''' </summary>
    Private Sub ReadAACFileFrameCount(ByVal filepath As String)
        Dim fsAACFile As FileStream = Nothing
        fsAACFile = New FileStream(filepath, FileMode.Open)
        Dim br As New BinaryReader(fsAACFile)
        Dim BytesPerKB As Integer = 1024 * 4
        Dim HeaderSize As Integer = 0
        Dim ReadBytes(3) As Byte

        Try

            ReadBytes = br.ReadBytes(4)
            If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)

            Dim type As Int32 = BitConverter.ToInt32(ReadBytes, 0)

            HeaderSize = 4

            If type = 1179407873 Then

                Dim items As Integer = br.ReadByte

                ReadBytes = br.ReadBytes(4)
                If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)
                Dim tlen As Integer = BitConverter.ToInt32(ReadBytes, 0)

                ReadBytes = br.ReadBytes(4)
                If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)
                Dim vlen As Integer = BitConverter.ToInt32(ReadBytes, 0)

                Dim headerType As Integer = 0

                ' Walks the tags the same way as TryLoadFile but through the whole file, skipping
                ' each body by seeking instead of reading it.
                Do While fsAACFile.Position < fsAACFile.Length

                    headerType = br.ReadByte
                    Dim frameSize As Integer = AppSettings.ReadInt24(br)

                    ReadBytes = br.ReadBytes(4)

                    AppSettings.ReadInt24(br)

                    If frameSize <= 0 Then Exit Do

                    Dim chunk As Int32 = br.ReadByte And &HFF

                    fsAACFile.Seek(frameSize - 1, SeekOrigin.Current)

                    If headerType = FLV_TAG_TYPE_AUDIO Then
                        TagCount += 1
                    End If

                    Try
                        fsAACFile.Seek(&H4, SeekOrigin.Current)
                    Catch ex As Exception
                        br.Close()
                        fsAACFile.Close()
                    End Try

                Loop

                br.Close()
                fsAACFile.Close()
            Else
                br.Close()
                fsAACFile.Close()
            End If
        Catch ex As Exception
            br.Close()
            fsAACFile.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Only the top four bits choose FrameKind, and a code other than 0, 2, 3, 10 or 14 leaves
    ''' FrameKind at its earlier value. Shift binds tighter than And, so chunk &gt;&gt; 2 And 3 is
    ''' (chunk &gt;&gt; 2) And 3. For 0xAF (175): 175 &gt;&gt; 4 = 10, the kind TryLoadFile pairs
    ''' with aac; codeRate = 43 And 3 = 3, stereo = 1, Bit8or16 = 1.
    ''' </summary>
    Private Sub GetProfile(ByVal chunk As Int32)
        Dim codeSound As Long = chunk >> 4
        Dim codeRate As Long = chunk >> 2 And 3
        Dim stereo As Long = chunk >> 1 And 1
        Dim Bit8or16 As Long = chunk And 1
        If codeSound = 2 OrElse codeSound = 14 Then
            FrameKind = StringTable.rt(-116414684)
        ElseIf codeSound = 0 OrElse codeSound = 3 Then
            FrameKind = StringTable.rt(-116414743)
        ElseIf codeSound = 10 Then
            FrameKind = StringTable.rt(-116414803)
        End If
    End Sub

    ''' <summary>
    ''' _handler must be set by TryLoadFile first. Each audio tag body, minus its codec byte, goes
    ''' to AddFrame with its file offset, and FirstPass runs only after every frame was accepted.
    ''' Cancellation through AppSettings.CancelRequested and read errors return False.
    ''' </summary>
    Public Function ExtractFrames(ByVal filepath As String) As Boolean
        ' Zeroing FrameCounter below makes the whole-first-frame rule apply again on every run.
        Call Me._handler.SetOffset(600000)
        FrameCounter = 0

        Dim BytesPerKB As Integer = 1024 * 4

        Dim fsAACFile As FileStream = Nothing
        fsAACFile = New FileStream(filepath, FileMode.Open)
        Dim br As New BinaryReader(fsAACFile)
        Dim HeaderSize As Integer = 0
        Dim ReadBytes(3) As Byte

        Try

            ReadBytes = br.ReadBytes(4)
            If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)

            Dim type As Int32 = BitConverter.ToInt32(ReadBytes, 0)

            HeaderSize = 4

            If type = 1179407873 Then

                Dim items As Integer = br.ReadByte

                ReadBytes = br.ReadBytes(4)
                If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)
                Dim tlen As Integer = BitConverter.ToInt32(ReadBytes, 0)

                ReadBytes = br.ReadBytes(4)
                If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)
                Dim vlen As Integer = BitConverter.ToInt32(ReadBytes, 0)

                Dim headerType As Integer = 0

                ' Each tag is read as a type byte, a size from ReadInt24, four bytes taken
                ' big-endian as the timestamp, a second ReadInt24 value that is dropped, a body
                ' whose first byte is the codec byte, and a four-byte trailer.
                Do While fsAACFile.Position < fsAACFile.Length

                    ' Both guards end the walk quietly when four or fewer bytes remain, so a short
                    ' tail still leads to FirstPass and True.
                    If fsAACFile.Position + 4 >= fsAACFile.Length Then Exit Do

                    headerType = br.ReadByte
                    Dim frameSize As Integer = AppSettings.ReadInt24(br)

                    If fsAACFile.Position + 4 >= fsAACFile.Length Then Exit Do

                    ReadBytes = br.ReadBytes(4)
                    If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)
                    Dim timestamp As Integer = BitConverter.ToInt32(ReadBytes, 0)


                    AppSettings.ReadInt24(br)

                    If frameSize <= 0 Then Exit Do

                    Dim chunk As Int32 = br.ReadByte And &HFF

                    Dim currentAACFrameSizeOffset As Long = fsAACFile.Position
                    ' After this, frameSize excludes the codec byte, and a body that would reach
                    ' the file's last byte ends the walk unread. For a size of 300, data2 gets 299
                    ' bytes and the offset points just past the codec byte.
                    frameSize -= 1
                    If fsAACFile.Position + frameSize >= fsAACFile.Length Then Exit Do
                    Dim data2() As Byte = New Byte(frameSize - 1) {}
                    br.Read(data2, 0, frameSize)

                    If headerType = FLV_TAG_TYPE_AUDIO Then
                        GetProfile(chunk)

                        ' When the first three characters of the handler's Profile equal the
                        ' string GetProfile sets for code 10 and a frame was already fed, the
                        ' first body byte is dropped and the offset moves past it: 299 bytes
                        ' become 298 in data3, copied from data2(1). Otherwise the body goes to
                        ' AddFrame whole.
                        If Left(CStr(Me._handler.Profile), 3) = StringTable.rt(-116414803) And FrameCounter > 0 Then
                            currentAACFrameSizeOffset += 1
                            Dim data3() As Byte = New Byte(frameSize - 2) {}
                            Array.Copy(data2, 1, data3, 0, frameSize - 1)
                            If Me._handler.AddFrame(data3, frameSize - 1, currentAACFrameSizeOffset) = False Then
                                br.Close()
                                fsAACFile.Close()
                                Return False
                            End If
                        ElseIf Me._handler.AddFrame(data2, frameSize, currentAACFrameSizeOffset) = False Then
                            br.Close()
                            fsAACFile.Close()
                            Return False
                        End If

                        ' The Throw reaches the outer Catch, which closes both streams and returns
                        ' False; the frame just added stays in the handler, and FramesScanned does
                        ' not count it.
                        If AppSettings.CancelRequested Then
                            Throw New Exception("User Cancelled")
                        End If
                        FrameCounter += 1
                        ' FramesScanned counts frames fed so far.
                        AppSettings.FramesScanned = FrameCounter
                    End If

                    ' A trailer shorter than four bytes makes ToInt32 throw, so the call returns
                    ' False without FirstPass.
                    Try
                        ReadBytes = br.ReadBytes(4)
                        If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)
                        vlen = BitConverter.ToInt32(ReadBytes, 0)
                    Catch ex As Exception

                        br.Close()
                        fsAACFile.Close()
                        Return False
                    End Try

                Loop

                br.Close()
                fsAACFile.Close()
                ' FirstPass runs once, after both streams are closed and the walk has ended
                ' through a guard or the end of the file.
                Call Me._handler.FirstPass()
                Return True
            Else
                br.Close()
                fsAACFile.Close()
                Return False
            End If
        Catch ex As Exception

            br.Close()
            fsAACFile.Close()
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Returns 0 when the walk ends, -1 when flag bit 4 is clear or an error occurs, and -2 for a
    ''' wrong signature. profileName gets the profile of the last audio tag. The output file is
    ''' created before the signature is checked, so a failed call can leave it empty.
    ''' </summary>
    Public Function TranscodeFile(ByVal filepath As String, ByVal outputPath As String, ByRef profileName As String) As Integer

        Dim BytesPerKB As Integer = 1024 * 4

        Dim fsAACFile As FileStream = Nothing
        fsAACFile = New FileStream(filepath, FileMode.Open)
        Dim br As New BinaryReader(fsAACFile)
        Dim HeaderSize As Integer = 0
        Dim ReadBytes(3) As Byte
        Dim fsRawAAC As FileStream = Nothing
        Dim bwRawAAC As BinaryWriter = Nothing

        Try

            fsRawAAC = New FileStream(outputPath, FileMode.Create)
            bwRawAAC = New BinaryWriter(fsRawAAC)

            ReadBytes = br.ReadBytes(4)
            If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)

            Dim type As Int32 = BitConverter.ToInt32(ReadBytes, 0)

            HeaderSize = 4

            If type = 1179407873 Then

                Dim items As Integer = br.ReadByte
                HasVideo = False
                HasAudio = False
                If (items And FLV_HEADER_FLAG_HASVIDEO) > 0 Then HasVideo = True
                If (items And FLV_HEADER_FLAG_HASAUDIO) > 0 Then HasAudio = True

                If Not HasAudio Then
                    bwRawAAC.Close()
                    fsRawAAC.Close()
                    br.Close()
                    fsAACFile.Close()
                    Return -1
                End If

                ' dataOffset and tlen are read only to move past the header, leaving the reader at
                ' the first tag header.
                ReadBytes = br.ReadBytes(4)
                If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)
                Dim dataOffset As Integer = BitConverter.ToInt32(ReadBytes, 0)

                ReadBytes = br.ReadBytes(4)
                If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)
                Dim tlen As Integer = BitConverter.ToInt32(ReadBytes, 0)

                Dim headerType As Integer = 0

                Do While fsAACFile.Position < fsAACFile.Length

                    ' Unlike ExtractFrames, this walk has no guards near the end of the file; a
                    ' header cut off mid-field throws into the outer Catch and returns -1.
                    headerType = br.ReadByte
                    Dim frameSize As Integer = AppSettings.ReadInt24(br)

                    ReadBytes = br.ReadBytes(4)
                    ' For the bytes 00 00 03 E8 the reversal gives a timestamp of 1000, which only
                    ' the AAC branch uses.
                    If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)
                    Dim timestamp As Integer = BitConverter.ToInt32(ReadBytes, 0)


                    AppSettings.ReadInt24(br)

                    If frameSize <= 0 Then Exit Do

                    Dim chunk As Int32 = br.ReadByte And &HFF

                    ' data2 holds frameSize - 1 bytes, the body without its codec byte; for a size
                    ' of 1 it is empty.
                    Dim data2() As Byte = New Byte(frameSize - 2) {}
                    br.Read(data2, 0, frameSize - 1)


                    If headerType = FLV_TAG_TYPE_AUDIO Then
                        GetProfile(chunk)
                        profileName = FrameKind
                        ' For this kind, _handler must hold the aac object that TryLoadFile made;
                        ' every other audio body, including codes 0 and 3, is copied unchanged to
                        ' the output.
                        If FrameKind = StringTable.rt(-116414803) Then
                            CType(Me._handler, aac).writeAACHeader(data2, timestamp, bwRawAAC)
                        Else
                            bwRawAAC.Write(data2, 0, frameSize - 1)
                        End If
                    End If

                    ' A short trailer here returns 0, the same as reaching the end of the file, so
                    ' input that stops inside the last trailer still counts as a finished walk.
                    Try
                        ReadBytes = br.ReadBytes(4)
                        If BitConverter.IsLittleEndian Then Array.Reverse(ReadBytes)
                        tlen = BitConverter.ToInt32(ReadBytes, 0)
                    Catch ex As Exception
                        bwRawAAC.Close()
                        fsRawAAC.Close()
                        br.Close()
                        fsAACFile.Close()
                        Return 0
                    End Try
                Loop

                bwRawAAC.Close()
                fsRawAAC.Close()

                br.Close()
                fsAACFile.Close()

                Return 0

            Else
                bwRawAAC.Close()
                fsRawAAC.Close()
                br.Close()
                fsAACFile.Close()
                Return -2
            End If

        Catch ex As Exception
            ' The writer and its stream are checked for Nothing because FileMode.Create can fail
            ' before they exist; the reader was made before the Try.
            If bwRawAAC IsNot Nothing Then bwRawAAC.Close()
            If fsRawAAC IsNot Nothing Then fsRawAAC.Close()

            br.Close()
            fsAACFile.Close()
            Return -1
        End Try
    End Function

End Class
