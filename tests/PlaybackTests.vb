''' <summary>
''' Job 4: play and stop the selected file through the stand-in for the audio library, within the
''' start and end markers.
''' </summary>
Public Class PlaybackTests
    <Fact>
    Public Sub PlayFromTheMenuRunsThePositionAndStopRewinds()
        Dim form As MainForm = OpenMainForm()
        Try
            form.AddFiles(New String() {Tone("play10.mp3")})
            form.FileList.Items(0).Selected = True
            ' The toolbar, and with it Play, stays off while the waveform loads.
            Assert.True(WaitFor(Function() form.PlayButton.Enabled, 15))
            Dim sel As soundfiles = AppSettings.FileList(0)
            ' As the assertions show, MenuHelp starts playback here and MenuLanguage stops it.
            form.MenuHelp.PerformClick()
            ' mCurrentPosPlayer is in seconds, so passing 1 shows the player position advancing.
            Assert.True(WaitFor(Function() sel.mCurrentPosPlayer > 1, 15), "position")
            Assert.True(sel.isPLaying())
            Assert.True(form.isPlaying())
            ' While playing, Play and Stop are enabled the opposite way round, and they swap back
            ' once stopped.
            Assert.False(form.PlayButton.Enabled)
            Assert.True(form.StopButton.Enabled)
            form.MenuLanguage.PerformClick()
            Assert.True(WaitFor(Function() form.PlayButton.Enabled AndAlso Not sel.isPLaying(), 5), "stopped")
            ' After this stop the position rewinds to the start marker: the marker frame's seek
            ' time in ms, divided by 1000.
            Assert.Equal(sel.myDemuxer.demuxer.seekMSecFrames(sel.xStartSample) / 1000, sel.mCurrentPosPlayer)
            Assert.False(form.StopButton.Enabled)
        Finally
            CloseMainForm()
        End Try
    End Sub

    ''' <summary>
    ''' The first frame whose seek time reaches the given second.
    ''' </summary>
    Private Function FrameAt(ByVal sf As soundfiles, ByVal seconds As Double) As Long
        ' Seek times are in ms per frame. For 2 seconds the scan returns the first index whose
        ' time is at least 2000, or -1 if no frame reaches it.
        Dim times = sf.myDemuxer.demuxer.seekMSecFrames
        For i As Integer = 0 To times.Length - 1
            If times(i) >= seconds * 1000 Then Return i
        Next
        Return -1
    End Function

    <Theory>
    <InlineData("window.mp3")>
    <InlineData("window.m4a")>
    <InlineData("window.ac3")>
    Public Sub PlaybackStartsWithinTheMarkers(ByVal name As String)
        Dim sf As New soundfiles
        ' scanInfo returns 1 when the file is accepted.
        Assert.Equal(1L, sf.scanInfo(Tone(name)))
        sf.xStartSample = FrameAt(sf, 2)
        sf.xEndSample = FrameAt(sf, 4)
        Dim startTime As Double = sf.myDemuxer.demuxer.seekMSecFrames(sf.xStartSample) / 1000
        ' Before the start marker, past the end marker, or from zero: the start marker.
        sf.PLayMusicParameter(0, 0, False)
        Assert.Equal(startTime, sf.mCurrentPosPlayer)
        sf.PLayMusicParameter(7, 0, False)
        Assert.Equal(startTime, sf.mCurrentPosPlayer)
        sf.PLayMusicParameter(3, 0, True)
        Assert.Equal(startTime, sf.mCurrentPosPlayer)
        ' Between the markers: where it was asked.
        sf.PLayMusicParameter(3, 0, False)
        ' Position 3 lies inside the 2–4 s window, so it is kept exactly, and the file is not
        ' marked stopped.
        Assert.Equal(3.0, sf.mCurrentPosPlayer)
        Assert.False(sf._mStopped)
    End Sub

    <Fact>
    Public Sub PlaybackEndsAtTheEndMarkerAndStopPlayKeepsThePosition()
        Dim form As MainForm = OpenMainForm()
        Try
            form.AddFiles(New String() {Tone("marked10.mp3")})
            form.FileList.Items(0).Selected = True
            Assert.True(WaitFor(Function() form.PlayButton.Enabled, 15))
            Dim sf As soundfiles = AppSettings.FileList(0)
            sf.xStartSample = FrameAt(sf, 2)
            sf.xEndSample = FrameAt(sf, 4)
            sf.PLayMusicParameter(0, 0, False)
            sf.PlayMusic()
            Assert.True(WaitFor(Function() sf.isPLaying(), 5))
            Assert.True(WaitFor(Function() form.PlayButton.Enabled AndAlso Not sf.isPLaying(), 10), "end marker")
            ' Playback halts at the 4 s end marker, so the position settles between 3.9 and 4.3
            ' seconds.
            Assert.InRange(sf.mCurrentPosPlayer, 3.9, 4.3)

            ' stopPlay halts without rewinding, and the next play resumes there.
            sf.PLayMusicParameter(0, 0, False)
            sf.PlayMusic()
            Assert.True(WaitFor(Function() sf.mCurrentPosPlayer > 2.8, 10), "second play")
            sf.stopPlay()
            Assert.True(WaitFor(Function() form.PlayButton.Enabled AndAlso Not sf.isPLaying(), 5), "stopPlay")
            Dim stoppedAt As Double = sf.mCurrentPosPlayer
            Assert.InRange(stoppedAt, 2.8, 3.3)
            Assert.True(sf._mStopped)
            ' Unlike a fresh file, where position 0 goes to the start marker, here 0 resumes at
            ' stoppedAt, since stopPlay has set _mStopped.
            sf.PLayMusicParameter(0, 0, False)
            sf.PlayMusic()
            Assert.True(WaitFor(Function() sf.isPLaying(), 5), "resume")
            Assert.InRange(sf.mCurrentPosPlayer, stoppedAt, stoppedAt + 0.5)
            ' sTopGoStart stops like stopPlay but also rewinds to the start marker.
            sf.sTopGoStart()
            Assert.True(WaitFor(Function() form.PlayButton.Enabled AndAlso Not sf.isPLaying(), 5), "sTopGoStart")
            Assert.Equal(sf.myDemuxer.demuxer.seekMSecFrames(sf.xStartSample) / 1000, sf.mCurrentPosPlayer)
        Finally
            CloseMainForm()
        End Try
    End Sub
End Class
