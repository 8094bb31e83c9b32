''' <summary>
''' Finds MP3 frames by header sync. headerposition, set by Open_File and 1 until then, is where
''' the counting and scanning passes start.
''' </summary>
Public Class Mp3Demuxer
    Inherits DemuxerNames
    Public HASVideo As Boolean
    Public HASAudio As Boolean

    Public mOutFormat As String = "MP3"
    Public mTotalAudioSamples As Long = 0

    ''' <summary>
    ''' Object-typed and late bound; File_Check replaces it with a new mp3 object on every call.
    ''' </summary>
    Public audioFormat
    Public xStart As Long = -29
    Public xEnd As Long = -9999
    Public xStartSample As Long = 0
    Public xEndSample As Long = -1

    Private CurrentStream As Integer
    Private videoTitle As String
    Private audioTitle As String
    Dim headerposition As Long = 1 'header detection

    Dim mPadding As Long = 0

    Public FORMATENTRY As String = "MP3"

    ''' <summary>
    ''' Requires audioFormat to be set, as File_Check does; before that it is Nothing.
    ''' </summary>
    Public Sub release()
        'For garbage collector
        audioFormat.setTotalFrames(0)

    End Sub

    ''' <summary>
    ''' Searches from offset 0 for the first offset at which five frames in a row pass getFrameLen,
    ''' each frame found by adding the previous frame's length, and whose byte there is also
    ''' &amp;HFF. On success it leaves that offset in headerposition, sets HASAudio and returns
    ''' True.
    ''' </summary>
    Public Function Open_File(ByVal input As String) As Boolean
        layer = LCase(IO.Path.GetExtension(input))
        ' Mid is one-based, so starting at Length - 2 takes the last three characters: "a.MP3"
        ' gives "MP3", which passes after ToLower.
        If Mid(input, input.Length - 2, 3).ToLower() <> "mp3" And Mid(input, input.Length - 2, 3).ToLower() <> "mp2" Then Return False
        Dim file_stream As System.IO.FileStream = Nothing
        Dim StartChecking As Long = 0
        file_stream = New System.IO.FileStream(input, System.IO.FileMode.Open, System.IO.FileAccess.Read)

        Dim breader As New System.IO.BinaryReader(file_stream)

        Dim buf(3) As Byte


        Dim MoreCheckCounter As Long = 0

        Try
            Dim scanPadding As Long = 0


            Dim scanButes As Long = 0
            Dim ScanDone As Boolean = False
            Dim scanstep As Long = 0

            Do
                While ScanDone = False

                    file_stream.Seek(StartChecking, IO.SeekOrigin.Begin)
                    buf = breader.ReadBytes(1)


                    If StartChecking > 100000 Then Exit While 'stop scanning after 100 Kbytes, give up then
                    headerposition = StartChecking
                    scanstep = 0
                    ' If any of the five frames fails, the candidate offset moves on by one byte
                    ' and the five-frame test restarts there.
                    For i As Integer = 0 To 4
                        file_stream.Seek(StartChecking + scanstep, IO.SeekOrigin.Begin)
                        Dim testbuf(11) As Byte
                        testbuf = breader.ReadBytes(12)
                        Dim mp3 As New mp3
                        scanButes = 0
                        scanPadding = 0
                        Dim syncOk As Boolean = mp3.getFrameLen(testbuf, scanButes, scanPadding)
                        scanstep += scanButes
                        If syncOk = False Then
                            StartChecking += 1
                            Continue While
                        End If
                    Next
                    ScanDone = True
                End While


                file_stream.Seek(headerposition, IO.SeekOrigin.Begin)
                buf = breader.ReadBytes(1)

                ' A five-frame match whose first byte is not &HFF is retried from the next offset
                ' at most 20 times before the search gives up with False.
                If buf(0) = &HFF Then
                    HASAudio = True
                    file_stream.Close()
                    breader.Close()
                    Return True
                Else
                    If MoreCheckCounter < 20 Then
                        MoreCheckCounter += 1
                        StartChecking += 1
                        ScanDone = False
                        Continue Do
                    End If

                End If
                Exit Do
            Loop

            file_stream.Close()
            breader.Close()


            Return False


        Catch ex As Exception
            file_stream.Close()
            breader.Close()

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Counts frames from headerposition by hopping from one frame length to the next, and stops at
    ''' the first header whose first byte is not &amp;HFF or at the end of the file. The count
    ''' replaces mTotalAudioSamples, and an exception leaves the old value. A 417-byte frame at
    ''' offset 1000 reads bytes 1000 to 1011, and the Seek of 405 then lands on 1417.
    ''' </summary>
    Private Sub getAudioStreamSamples(ByVal input As String)
        If Mid(input, input.Length - 2, 3).ToLower() <> "mp3" And Mid(input, input.Length - 2, 3).ToLower() <> "mp2" Then Exit Sub

        'read  samples

        Dim file_stream As System.IO.FileStream = Nothing
        Dim totalsamples As Long = 0

        file_stream = New System.IO.FileStream(input, System.IO.FileMode.Open, System.IO.FileAccess.Read)

        Dim breader As New System.IO.BinaryReader(file_stream)

        Dim buf2(3) As Byte

        Dim i As Long = 0

        Try

            'Stream1
            i = headerposition
            file_stream.Seek(i, IO.SeekOrigin.Begin)

            Dim mp3 As New mp3
            While file_stream.Position < file_stream.Length


                Dim buf3(11) As Byte
                buf3 = breader.ReadBytes(12)
                Dim len As Long = 0
                Dim padd As Long = 0
                mp3.getFrameLen(buf3, len, padd)
                If (len = 0) Then len = 12 'VBR zou skippen als len==0

                file_stream.Seek(len - 12, IO.SeekOrigin.Current)
                ' The check comes after the Seek, so the header that fails it is not counted.
                If buf3(0) <> &HFF Then
                    Exit While

                End If
                i = file_stream.Position - 1 'remember current header-pos so we could retry in case of error
                totalsamples += 1
            End While
            mTotalAudioSamples = totalsamples

            file_stream.Close()
            breader.Close()

        Catch ex As Exception
            file_stream.Close()
            breader.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Counts frames first so that setTotalFrames gets the total, then walks the same frames again,
    ''' passing each frame's first 12 bytes, its length and its start offset to AnalyzeFrame. It
    ''' depends on Open_File having set headerposition. Returns True when the walk reaches the end
    ''' of the file or a byte that is not &amp;HFF, and False when getFrameLen rejects a header, on
    ''' a read error or on cancellation.
    ''' </summary>
    Public Function File_Check(ByVal input As String) As Boolean

        'step 1 count total samples in file
        getAudioStreamSamples(input)
        audioFormat = New free_m4a_audio_converter.mp3
        audioFormat.setTotalFrames(mTotalAudioSamples)

        ' This check comes after the count and the new audioFormat, so a wrong name still replaces
        ' audioFormat before False is returned; getAudioStreamSamples exits early for such names,
        ' leaving the count unchanged.
        If Mid(input, input.Length - 2, 3).ToLower() <> "mp3" And Mid(input, input.Length - 2, 3).ToLower() <> "mp2" Then Return False


        Dim file_stream As System.IO.FileStream = Nothing
        Dim i As Long = 0
        Dim counter As Long = 0

        file_stream = New System.IO.FileStream(input, System.IO.FileMode.Open, System.IO.FileAccess.Read)

        Dim breader As New System.IO.BinaryReader(file_stream)

        Dim buf2(3) As Byte

        Try

            'Stream 1
            i = headerposition
            file_stream.Seek(i, IO.SeekOrigin.Begin)
            Dim f As Integer = 1
            While file_stream.Position < file_stream.Length

                Dim buf3(11) As Byte
                buf3 = breader.ReadBytes(12)
                If buf3(0) <> &HFF Then
                    Exit While
                End If

                Dim fr As mp3 = New mp3
                Dim len As Long = 0
                Dim padd As Long = 0
                If (fr.getFrameLen(buf3, len, padd) = False) Then
                    file_stream.Close()
                    breader.Close()
                    Return False
                End If

                file_stream.Seek(len - 12, IO.SeekOrigin.Current)
                ' After the Seek the stream is at the next frame, so Position - len is this
                ' frame's start: for a 417-byte frame at 1000, 1417 - 417 = 1000.
                audioFormat.AnalyzeFrame(buf3, len, file_stream.Position - len)

                If AppSettings.CancelRequested Then
                    Throw New Exception("cancelled")
                End If
                ' FramesScanned gets the one-based number of the frame just analysed.
                AppSettings.FramesScanned = f

                f += 1
            End While

            file_stream.Close()
            breader.Close()
            Return True

        Catch ex As Exception
            file_stream.Close()
            breader.Close()

        End Try

        Return False
    End Function

End Class
