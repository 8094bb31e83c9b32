' Stand-in for the avLib COM conversion library, which cannot be had here.
Namespace avLib
    Public Class converter
        Public Event Progress(ByVal percent As Integer)

        Public Sub init(ByVal encoderPath As String, ByRef sampleRate As Long, ByRef frameSize As Long)
            Throw New NotImplementedException()
        End Sub
        Public Sub unloadBass()
            Throw New NotImplementedException()
        End Sub
        Public Sub cancel()
            Throw New NotImplementedException()
        End Sub
        Public Sub setMp3Parameters(ByVal bitrate As Object, ByVal format As Object, ByVal channels As Object, ByVal quality As Object, ByVal gain As Object, ByVal startTime As Object, ByVal endTime As Object, ByVal extension As Object, ByVal fallbackBitrate As Object, ByVal namePattern As Object, ByVal folderPattern As Object, ByVal sampleRate As Object, ByVal delay As Object)
            Throw New NotImplementedException()
        End Sub
        Public Sub setOggParameter(ByVal channels As Object, ByVal bitrate As Object, ByVal sampleRate As Object, ByVal level As Object, ByVal vbr As Byte, ByVal mono As Byte, ByVal minBitrate As Object, ByVal maxBitrate As Object)
            Throw New NotImplementedException()
        End Sub
        Public Sub setWmaParameters(ByVal bitrate As Integer, ByVal sampleRate As Integer, ByVal channels As Integer)
            Throw New NotImplementedException()
        End Sub
        Public Sub setFLACQuality(ByVal quality As Integer)
            Throw New NotImplementedException()
        End Sub
        Public Sub setTaginfo(ByVal album As String, ByVal artist As String, ByVal comment As String, ByVal genre As String, ByVal title As String, ByVal track As String, ByVal year As String)
            Throw New NotImplementedException()
        End Sub
        Public Sub toWAV(ByVal source As String, ByVal target As String)
            Throw New NotImplementedException()
        End Sub
        Public Sub toMP3(ByVal source As String, ByVal target As String, ByVal mode As Integer)
            Throw New NotImplementedException()
        End Sub
        Public Sub toOgg(ByVal source As String, ByVal target As String, ByVal mode As Integer)
            Throw New NotImplementedException()
        End Sub
        Public Sub toFLAC(ByVal source As String, ByVal target As String, ByVal mode As Integer)
            Throw New NotImplementedException()
        End Sub
        Public Sub toWMA(ByVal source As String, ByVal target As String)
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class converterClass
        Inherits converter
    End Class
End Namespace
