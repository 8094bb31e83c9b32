''' <summary>
''' Job 4: play and stop the selected file through the stand-in for the audio library.
''' </summary>
Public Class PlaybackTests
    <Fact>
    Public Sub PlayFromTheMenuRunsThePositionAndStopRewinds()
        Dim form As MainForm = OpenMainForm()
        Try
            form.AddFiles(New String() {Tone("play10.mp3")})
            form.FileList.Items(0).Selected = True
            Assert.True(WaitFor(Function() form.AddButton.Enabled, 15))
            Dim sel As soundfiles = AppSettings.FileList(0)
            form.MenuHelp.PerformClick()
            Assert.True(WaitFor(Function() sel.mCurrentPosPlayer > 1, 15))
            Assert.True(sel.isPLaying(), "playing")
            Assert.False(form.AddButton.Enabled, "play off")
            form.MenuLanguage.PerformClick()
            Assert.True(WaitFor(Function() Not sel.isPLaying(), 5), "still playing")
            Assert.True(sel.mCurrentPosPlayer = 0, "pos " & sel.mCurrentPosPlayer)
            Assert.True(WaitFor(Function() form.AddButton.Enabled, 5), "play button")
        Finally
            CloseMainForm()
        End Try
    End Sub
End Class
