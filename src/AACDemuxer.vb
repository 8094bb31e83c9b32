' Reads a raw AAC file frame by frame. isAACFormat builds the aac object from the first 8 bytes.
' scanRaw then counts the frames and hands each frame's payload and file offset to that object, so
' it needs isAACFormat to run first. Each pass opens its own stream, steps through the file by the
' frame size the aac object reports for each header, and closes the stream on success or error.
Imports System.IO
Public Class AACDemuxer

    Public HASVideo As Boolean
    Public HASAudio As Boolean
    Public mOutFormat As String = "AAC"
    Public mTotalAudioSamples As Long = 0

    ''' <summary>
    ''' Declared without a type, so it holds an Object whose methods are bound at run time; it stays
    ''' Nothing until isAACFormat succeeds.
    ''' </summary>
    Public audioFormat
    Public xStart As Long = -29
    Public xEnd As Long = -9999
    Public xStartSample As Long = 0
    Public xEndSample As Long = -1
    Private CurrentStream As Integer
    Private videoTitle As String
    Private audioTitle As String

    Public FORMATENTRY As String = "AAC"


    Sub release()
        audioFormat.setTotalFrames(0)
    End Sub

    Public Function isAACFormat(ByVal input As String) As Boolean
        Dim inFile As FileStream = Nothing
        inFile = New FileStream(input, FileMode.Open, FileAccess.Read)
        Dim myReader As BinaryReader = New BinaryReader(inFile)
        Dim header(7) As Byte

        ' The file is opened before the Try, so a path that cannot be opened raises to the caller;
        ' only a failure while parsing the header returns False.
        Try
            header = myReader.ReadBytes(8) 'read the header
            audioFormat = New aac
            audioFormat.getSpecificFromDataAAC(header) ' check the header
            HASVideo = False
            HASAudio = True
            myReader.Close()
            inFile.Close()
            Return True
        Catch ex As Exception
            myReader.Close()
            inFile.Close()
            Return False
        End Try
    End Function

    Private Sub getAudioStreamSamples(ByVal input As String)
        Dim inFile As FileStream = Nothing
        inFile = New FileStream(input, FileMode.Open, FileAccess.Read)
        Dim myReader As BinaryReader = New BinaryReader(inFile)
        Dim header(7) As Byte

        Try
            mTotalAudioSamples = 0
            If audioFormat Is Nothing Then Throw New Exception("audioFormat not initialized")
            ' Each pass reads 8 header bytes and then seeks frameSize - 8 ahead, so it advances
            ' exactly one frame; on any error the loop stops and the count so far is kept, without
            ' the extra two.
            While inFile.Position < inFile.Length
                mTotalAudioSamples += 1
                header = myReader.ReadBytes(8) 'read the header
                Dim frameSize As Long = audioFormat.getSpecificFrameSizeFromAAC(header) ' check the header
                If frameSize <= 0 Then Throw New Exception("incorrect frame size")
                inFile.Seek(frameSize - 8, SeekOrigin.Current)

            End While
            ' The total is the frames counted plus two, so ten frames give 12.
            mTotalAudioSamples += 2
            myReader.Close()
            inFile.Close()

        Catch ex As Exception
            myReader.Close()
            inFile.Close()
        End Try
    End Sub

    Public Function scanRaw(ByVal input As String) As Boolean
        getAudioStreamSamples(input)
        audioFormat.setTotalFrames(mTotalAudioSamples)
        Dim inFile As FileStream = Nothing
        inFile = New FileStream(input, FileMode.Open, FileAccess.Read)
        Dim myReader As BinaryReader = New BinaryReader(inFile)
        Dim header(7) As Byte
        Try
            If audioFormat Is Nothing Then Throw New Exception("audioFormat not initialized")
            Dim counter As Integer = 0
            While inFile.Position < inFile.Length
                counter += 1
                ' Stops once 16 or fewer bytes remain, so a short trailing frame is never read.
                If inFile.Position + 16 >= inFile.Length Then Exit While
                header = myReader.ReadBytes(7) 'read the header
                Dim frameSize As Long = audioFormat.getSpecificFrameSizeFromAAC(header) ' check the header
                If frameSize <= 0 Then Throw New Exception("incorrect frame size")
                ' frameSize includes the 7-byte header, so the payload is frameSize - 7 bytes: a
                ' 200-byte frame gives 193 payload bytes.
                Dim frame((frameSize - 7)) As Byte

                frame = myReader.ReadBytes(frameSize - 7)
                If (frameSize - 7) > 3 Then

                    ' Payloads of 3 bytes or less are skipped; the offset passed is where the
                    ' payload starts, one payload length back from the new position.
                    audioFormat.AnalyzeFrame(frame, frameSize - 7, inFile.Position - (frameSize - 7))
                End If
                ' A cancel request is routed through the Catch, so scanRaw returns False.
                If AppSettings.CancelRequested Then Throw New Exception("cancelled")

            End While
            myReader.Close()
            inFile.Close()
            Return True
        Catch ex As Exception
            myReader.Close()
            inFile.Close()
            Return False
        End Try
    End Function

End Class
