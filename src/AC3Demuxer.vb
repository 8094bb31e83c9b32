' Finds AC3 frames by the two marker bytes 11 and 119 and walks the file through them. Open_File
' locates the first frame within the first 2048 bytes, creates the ac3 object and estimates the
' frame total. File_Check needs that object; it hops from frame to frame and rescans up to 2048
' bytes whenever the marker is not where the previous frame ended.
Imports System.IO
Public Class AC3Demuxer
    Inherits DemuxerNames

    Public HASVideo As Boolean
    Public HASAudio As Boolean
    Public mOutFormat As String = "AC3"
    Public mTotalAudioSamples As Long = 0

    Public audioFormat
    Public xStart As Long = -29
    Public xEnd As Long = -9999
    Public xStartSample As Long = 0
    Public xEndSample As Long = -1
    Private CurrentStream As Integer
    Private videoTitle As String
    Private audioTitle As String
    Private headerposition As Long = 1
    Private mPadding As Long = 0

    Public FORMATENTRY As String = "AC3"


    Sub release()
        audioFormat.setTotalFrames(0)
    End Sub

    Public Function Open_File(ByVal input As String) As Boolean
        layer = LCase(IO.Path.GetExtension(input))
        Dim inFile As FileStream = Nothing
        inFile = New FileStream(input, FileMode.Open, FileAccess.Read)
        Dim myReader As BinaryReader = New BinaryReader(inFile)
        Dim header(4) As Byte

        Try
            header = myReader.ReadBytes(8) 'read the header
            ' When the file does not start with the marker, the stream goes back to 0. Each pass
            ' seeks i forward, reads 8 bytes and seeks i + 8 back, so offsets 1 to 2048 are tested
            ' in turn; a match leaves the position just after those 8 bytes.
            If header(0) <> 11 Or header(1) <> 119 Then
                Dim offset As Long = 0
                inFile.Seek(-offset - 8, SeekOrigin.Current)
                For i = 1 To 2048
                    offset = i
                    inFile.Seek(offset, SeekOrigin.Current)
                    header = myReader.ReadBytes(8)
                    If header(0) = 11 And header(1) = 119 Then
                        Exit For
                    Else
                        inFile.Seek(-offset - 8, SeekOrigin.Current)
                    End If
                Next

            End If


            If header(0) = 11 And header(1) = 119 Then

                audioFormat = New ac3

                Dim frameSize = audioFormat.getFrameSize(header)
                ' The total is an estimate based on the first frame's size: a 153600-byte file
                ' with 1536-byte frames gives 100. The division yields a Double, which is rounded
                ' into the Long.
                mTotalAudioSamples = inFile.Length / frameSize
                audioFormat.setTotalFrames(mTotalAudioSamples)
                HASAudio = True
                myReader.Close()
                inFile.Close()
                Return True
            End If


            ' If no marker appears at any of the first 2049 offsets, the file is not accepted as
            ' AC3.
            myReader.Close()
            inFile.Close()
            Return False
        Catch ex As Exception
            myReader.Close()
            inFile.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Needs audioFormat from Open_File. Each frame's 5-byte header goes to AnalyzeFrame together
    ''' with its file offset.
    ''' </summary>
    Public Function File_Check(ByVal input As String) As Boolean


        Dim successful As Boolean = True
        Dim inFile As FileStream = Nothing
        inFile = New FileStream(input, FileMode.Open, FileAccess.Read)
        Dim myReader As BinaryReader = New BinaryReader(inFile)
        Dim header(4) As Byte
        Try

            Dim frameCount As Long = 0
            Dim xTemp As Long = 0
            inFile.Seek(0, SeekOrigin.Begin)
            While inFile.Position < inFile.Length And successful = True
                header = myReader.ReadBytes(5) 'read the header
                ' A missing marker is searched for up to 2048 bytes past the current position, in
                ' the same way as in Open_File.
                If header(0) <> 11 Or header(1) <> 119 Then
                    inFile.Seek(-5, SeekOrigin.Current)

                    For i = 1 To 2048
                        xTemp = i
                        inFile.Seek(xTemp, SeekOrigin.Current)
                        header = myReader.ReadBytes(5)
                        If header(0) = 11 And header(1) = 119 Then
                            Exit For
                        Else
                            inFile.Seek(-xTemp - 5, SeekOrigin.Current)
                        End If
                    Next

                End If


                If header(0) = 11 And header(1) = 119 Then
                    ' The size read from this header drives both the estimate and the skip: after
                    ' the 5 header bytes the stream moves frameSize - 5 ahead, to where the next
                    ' frame should begin.
                    xTemp = audioFormat.getFrameSize(header)
                    mTotalAudioSamples = inFile.Length / xTemp
                    audioFormat.AnalyzeFrame(header, xTemp, inFile.Position - 5)
                    inFile.Seek(xTemp - 5, SeekOrigin.Current)
                    frameCount += 1
                Else
                    ' If no marker turns up, the loop ends but the function still returns True.
                    ' Only an exception gives False, such as a read near the end too short to
                    ' index.
                    inFile.Seek(xTemp - 5, SeekOrigin.Current)
                    successful = False

                End If
            End While
            inFile.Close()
            myReader.Close()


            Return True
        Catch ex As Exception
            inFile.Close()
            myReader.Close()
            Return False
        End Try
    End Function

End Class
