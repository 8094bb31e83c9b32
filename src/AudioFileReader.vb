''' <summary>
''' Checks a file's header and, when it matches, builds a decoder from a length-prefixed block near
''' the start of the file, then streams the rest of the file to that decoder in fixed-size pieces.
''' TryReadHeader must run first, because Reset and ReadPcmData both use Decoder, which only
''' TryReadHeader assigns. Decoder is typed Object, so every call on it is resolved at run time.
''' Progress and cancellation go through shared AppSettings values.
''' </summary>
Public NotInheritable Class AudioFileReader
    Public HasVideo, HasAudio As Boolean
    Public Title As String = ""
    Public StartOffset As Long = 0
    Public Decoder As Object
    Public LowerBoundDb As Long = -29
    Public UnsetLevel As Long = -9999
    Public FrameCount As Long = 0
    Public CurrentIndex As Long = -1
    Dim trackID As Integer
    Dim SourcePath As String
    Dim TargetPath As String
    Public Comment As String = ""
    Dim BufferSize As Long = 131072


    ''' <summary>
    ''' Passes zero to the decoder's WriteChapters, so TryReadHeader must have assigned Decoder
    ''' first.
    ''' </summary>
    Sub Reset()

        Decoder.WriteChapters(0)
    End Sub

    ''' <summary>
    ''' Returns True whenever the first identifier matches, even if the second does not and HasAudio
    ''' stays False, so callers must also check HasAudio; read errors return False, but an error
    ''' opening the file is raised before the Try.
    ''' </summary>
    Public Function TryReadHeader(ByVal FileName As String) As Boolean
        Dim ChunkId, ChunkSize As Integer


        Dim FS As IO.FileStream = Nothing
        FS = New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
        Dim BR As New IO.BinaryReader(FS)
        Dim Bytes(3) As Byte


        Try

            Bytes = BR.ReadBytes(4)
            ' Reversing on little-endian hosts makes ToInt32 read the four bytes in file order, so
            ' they can be compared directly with the hex constant.
            If BitConverter.IsLittleEndian Then Array.Reverse(Bytes)
            ChunkId = BitConverter.ToInt32(Bytes, 0)

            If ChunkId = &H52494646 Then
                ' read a chunk
                Bytes = BR.ReadBytes(4)
                If BitConverter.IsLittleEndian Then Array.Reverse(Bytes)
                ChunkSize = BitConverter.ToInt32(Bytes, 0)
                HasVideo = False
                HasAudio = False

                Bytes = BR.ReadBytes(4)
                If BitConverter.IsLittleEndian Then Array.Reverse(Bytes)
                ChunkId = BitConverter.ToInt32(Bytes, 0)
                If ChunkId = &H57415645 Then
                    HasAudio = True

                    ' set the position to where in the stream of kuki (a bit brittle)
                    FS.Seek(4, IO.SeekOrigin.Begin)

                    ' Rewinds to offset 4 and treats that single byte as the block length, 0 to
                    ' 255; a value of 16 reads bytes 5 through 20.
                    Dim KukiLengthIndex As Integer = BR.ReadByte()
                    Dim kuki(KukiLengthIndex) As Byte


                    kuki = BR.ReadBytes(KukiLengthIndex)  ' parse it so we can get the chunk

                    Decoder = New wav
                    ' HasAudio is replaced by the decoder's verdict on the block, its length and
                    ' the total file length.
                    HasAudio = Decoder.ReadChapterFile(kuki, KukiLengthIndex, FS.Length)

                End If

                BR.Close()
                FS.Close()

                Return True
            Else
                BR.Close()
                FS.Close()
                Return False

            End If

        Catch ex As Exception
            BR.Close()
            FS.Close()
            Return False

        End Try

    End Function


#Region " Information Retrieval "


    Public Function ReadPcmData(ByVal FileName As String) As Boolean

        Dim StartSearching As Boolean = True


        Dim FS As IO.FileStream = Nothing
        FS = New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
        Dim BR As New IO.BinaryReader(FS)
        Dim Bytes(3) As Byte

        Try

            ' Skips the first 44 bytes, then reads GetListCount bytes at a time until the end; the
            ' last piece may be shorter, so Data.Length is passed.
            FS.Seek(44, IO.SeekOrigin.Begin)
            Dim Data(Decoder.GetListCount) As Byte
            Dim ChunkCounter As Integer = 1

            Do While FS.Position < FS.Length

                Data = BR.ReadBytes(Decoder.GetListCount)

                ' Passes each piece's starting offset, taken as the stream position minus the
                ' bytes just read.
                Decoder.AddChunks(Data, Data.Length, FS.Position - Data.Length)

                ' Cancelling throws into the Catch below, so a cancelled scan closes the file and
                ' returns False.
                If AppSettings.CancelRequested Then
                    Throw New Exception("chap: " & ChunkCounter & "   start: " & CLng(Math.Abs(FS.Position - Data.Length)))
                End If

                ' Counts pieces handed over so far: after the third piece this is 3.
                AppSettings.FramesScanned = ChunkCounter
                ChunkCounter += 1

            Loop

            BR.Close()
            FS.Close()

            Return StartSearching

        Catch ex As Exception
            BR.Close()
            FS.Close()
            Return False

        End Try

    End Function
#End Region
End Class
