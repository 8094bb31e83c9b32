' Reads the common tag fields of a media file through the BASS audio library and its add-ons.
' Registration and initialization run first, then a stream is opened with the add-on that matches
' the demuxer's format string, tags are copied into the caller's ByRef variables, and the stream
' is freed.
Imports Un4seen.Bass
Imports Un4seen.Bass.AddOn.Mix
Imports Un4seen.Bass.AddOn.Tags
Imports Un4seen.Bass.Misc

Public Class bassTagRet

    ''' <summary>
    ''' FORMATENTRY is read late-bound from MyDemuxer, so any object exposing that member works. The
    ''' outputs are written only when tag reading succeeds; otherwise, or after any exception, they
    ''' keep the caller's values.
    ''' </summary>
    Sub getTag(ByVal MyDemuxer As Object, ByVal filename As String, ByRef album As String, ByRef artist As String, ByRef comment As String, ByRef genre As String, ByRef title As String, ByRef track As String, ByRef year As String)
        Try
            Dim lenght As Long = 0
            Dim stream As Integer
            Dim MyInfo As TAG_INFO

            ' Registration and default-device initialization at 44100 Hz repeat on every call and
            ' must come before any stream is created.
            BassNet.Registration("contact@vendor.example", "REGISTRATION_KEY")
            Bass.BASS_Init(-1, 44100, BASSInit.BASS_DEVICE_DEFAULT, IntPtr.Zero)
            Bass.BASS_Start()

            If MyDemuxer.FORMATENTRY = "AAC" Then
                stream = Un4seen.Bass.AddOn.Aac.BassAac.BASS_AAC_StreamCreateFile(filename, 0, lenght, BASSFlag.BASS_SAMPLE_FLOAT)
            ElseIf MyDemuxer.FORMATENTRY = "AC3" Then
                stream = Un4seen.Bass.AddOn.Ac3.BassAc3.BASS_AC3_StreamCreateFile(filename, 0, lenght, BASSFlag.BASS_SAMPLE_FLOAT)
            ElseIf MyDemuxer.FORMATENTRY = "MP4" Then
                ' MP4 input goes through the AAC add-on's MP4 container reader.
                stream = Un4seen.Bass.AddOn.Aac.BassAac.BASS_MP4_StreamCreateFile(filename, 0, lenght, BASSFlag.BASS_SAMPLE_FLOAT)
            ElseIf Mid(MyDemuxer.FORMATENTRY, 1, 3) = "WMA" Or Mid(MyDemuxer.FORMATENTRY, 1, 3) = "WMV" Then
                stream = Un4seen.Bass.AddOn.Wma.BassWma.BASS_WMA_StreamCreateFile(filename, 0, lenght, BASSFlag.BASS_SAMPLE_FLOAT)
            Else
                stream = Bass.BASS_StreamCreateFile(filename, 0, lenght, BASSFlag.BASS_SAMPLE_FLOAT)
            End If


            MyInfo = New TAG_INFO
            If BassTags.BASS_TAG_GetFromFile(stream, MyInfo) Then

                album = MyInfo.album
                artist = MyInfo.artist
                comment = MyInfo.comment
                genre = MyInfo.genre
                title = MyInfo.title
                track = MyInfo.track
                year = MyInfo.year
            End If


            ' Frees the stream whether or not tags were found; an exception raised earlier skips
            ' this.
            Bass.BASS_StreamFree(stream)

        Catch ex As Exception
        End Try

    End Sub
End Class
