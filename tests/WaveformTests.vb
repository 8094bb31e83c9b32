Imports System.Linq
''' <summary>
''' Jobs 3 and 5: the selected file's waveform, zoom and scrolling, and the start and end markers.
''' </summary>
Public Class WaveformTests
    <Fact>
    Public Sub SelectingDrawsEachWaveformAndTheRowShowsTheMarkersSetFromThePosition()
        Dim form As MainForm = OpenMainForm()
        Try
            form.AddFiles(New String() {Sample("rise.mp3", "-f lavfi -i ""sine=f=440:d=10,volume='8*t/10':eval=frame"""), Tone("long.m4a", 60)})
            Assert.Equal(2, form.FileList.Items.Count)
            Dim mp3 As soundfiles = AppSettings.FileList(0)
            Dim m4a As soundfiles = AppSettings.FileList(1)
            SelectRow(form, 1, m4a)
            SelectRow(form, 0, mp3)
            Assert.NotNull(DirectCast(form.TabDraw, WaveformView).picContain.Image)

            ' Set start and end are enabled while playing; the position is the player's.
            form.ActivePlaying(1)
            mp3.mCurrentPosPlayer = 2
            form.MenuContents.PerformClick()
            mp3.mCurrentPosPlayer = 4
            form.MenuSupport.PerformClick()
            Assert.Equal("00:00:02 - 00:00:04", form.FileList.Items(0).SubItems(1).Text)
            Assert.Equal(mp3.xStartSample - 29, mp3.myDemuxer.eInitHead)

            ' The markers stay with the file: selecting it again draws its handles from them.
            SelectRow(form, 1, m4a)
            mp3.myDemuxer.eInitHead = -29
            SelectRow(form, 0, mp3)
            Assert.True(WaitFor(Function() mp3.myDemuxer.eInitHead = mp3.xStartSample - 29))
            Assert.Equal("00:00:02 - 00:00:04", form.FileList.Items(0).SubItems(1).Text)

            ' Zoom to the maximum: one column per frame, and the scroll bar moves along it.
            SelectRow(form, 1, m4a)
            form.ZoomMaxButton.PerformClick()
            Dim columns As Integer = m4a.myDemuxer.demuxer.frameOffsets.Length - 1
            Assert.True(WaitFor(Function() form.TabDraw.Width = columns))
            Assert.Equal(columns - form.ContentPanel.Width + 100, form.ScrollBar.Maximum)
            CallHandler(form, "ScrollBar_Scroll", form.ScrollBar, New ScrollEventArgs(ScrollEventType.ThumbTrack, 500))
            Assert.Equal(-500, form.TabDraw.Left)
        Finally
            CloseMainForm()
        End Try
    End Sub

    <Fact>
    Public Sub MarkersFromThePositionTakeTheFirstFrameAtOrAfterIt()
        Dim form As MainForm = OpenMainForm()
        Try
            Dim sf As soundfiles = KnownFile(form)
            sf.mCurrentPosPlayer = 1
            sf.setStartToCurrentPos()
            Assert.Equal(19, sf.xStartSample)
            Assert.Equal(19, sf.myDemuxer.startsample)
            Assert.Equal(19 - 29, sf.myDemuxer.eInitHead)
            ' A position past the last frame leaves the marker where it was.
            sf.mCurrentPosPlayer = 20
            sf.setStartToCurrentPos()
            Assert.Equal(19, sf.xStartSample)
            sf.mCurrentPosPlayer = 3.98
            sf.setEndToCurrentPos()
            Assert.Equal(79, sf.xEndSample)
            Assert.Equal(79 - 29, sf.myDemuxer.eMaxHead)
            Assert.Equal("00:00:01 - 00:00:04", form.FileList.Items(0).SubItems(1).Text)
        Finally
            CloseMainForm()
        End Try
    End Sub

    <Fact>
    Public Sub DraggingTheHandlesKeepsTheMarkersInsideTheFrameTable()
        Dim form As MainForm = OpenMainForm()
        Try
            Dim sf As soundfiles = KnownFile(form)
            Dim view As WaveformView = form.TabDraw
            ' The start handle (top) dragged to column 100 of the 200.
            Drag(view, 0, 20, 100)
            Assert.Equal(100, sf.xStartSample)
            Assert.Equal("00:00:05 - 00:00:10", form.FileList.Items(0).SubItems(1).Text)
            ' Dragged off the left edge it stops at the first frame.
            Drag(view, 80, 20, -10)
            Assert.Equal(0, sf.xStartSample)
            ' The end handle (bottom) dragged past the right edge stops three frames before the
            ' table's end, and shows the time two frames before that.
            Drag(view, 190, view.Height - 28, 250)
            Assert.Equal(198, sf.xEndSample)
            Assert.Equal(AppSettings.FormatDuration(CInt(9850 / 1000)), sf.xEndTime)
            Drag(view, 190, view.Height - 28, 150)
            Assert.Equal(150, sf.xEndSample)
            Assert.Equal("00:00:00 - 00:00:07", form.FileList.Items(0).SubItems(1).Text)
        Finally
            CloseMainForm()
        End Try
    End Sub

    <Fact>
    Public Sub MpegFrameLevelsFollowTheLoudness()
        ' One channel, MPEG-1 layer III: the level is the global gain of each frame. A steady tone
        ' keeps a steady level (no frames dropping out); a tone rising to full scale rises.
        Dim steady() As Integer = FrameLevels(Tone("steady.mp3"))
        Dim mean As Double = steady.Average()
        Assert.True(Math.Sqrt(steady.Average(Function(v) (v - mean) * (v - mean))) < 10)
        Dim rising() As Integer = FrameLevels(Sample("rise.mp3", "-f lavfi -i ""sine=f=440:d=10,volume='8*t/10':eval=frame"""))
        Assert.True(rising.Skip(rising.Length - 38).Average() > rising.Take(38).Average() + 8)
    End Sub

    ''' <summary>
    ''' The levels of the frame table Mp3Demuxer builds, without the leading info frame and the
    ''' last frame.
    ''' </summary>
    Private Function FrameLevels(ByVal file As String) As Integer()
        Dim reader As New Mp3Demuxer
        Assert.True(reader.Open_File(file) AndAlso reader.File_Check(file))
        Dim levels() As Integer = reader.audioFormat.Levels
        Return levels.Skip(1).Take(levels.Length - 3).ToArray()
    End Function

    ''' <summary>
    ''' Selects one row as a click does and waits until the waveform of its file is loaded.
    ''' </summary>
    Private Sub SelectRow(ByVal form As MainForm, ByVal index As Integer, ByVal sf As soundfiles)
        form.FileList.SelectedItems.Clear()
        sf.myDemuxer.eMaxHead = -9999
        form.FileList.Items(index).Selected = True
        Assert.True(WaitFor(Function() sf.myDemuxer.eMaxHead > 0))
    End Sub

    ''' <summary>
    ''' 200 frames of 50 ms (frame i ends at (i + 1) * 50 ms), put in the list as AddFiles puts a
    ''' scanned file, and selected.
    ''' </summary>
    Private Function KnownFile(ByVal form As MainForm) As soundfiles
        Dim table As New mp3
        table.setTotalFrames(200)
        For i As Integer = 0 To 199
            table.Times(i) = (i + 1) * 50
            table.Levels(i) = 100 + i Mod 20
        Next
        table.DurationMs = 10
        Dim sf As New soundfiles With {.myDemuxer = New Mp3Demuxer With {.audioFormat = table}, .xEndTime = AppSettings.FormatDuration(10)}
        AppSettings.FileList.Add(sf)
        form.FileList.Items.Add("known").SubItems.Add(sf.xEndTime)
        SelectRow(form, 0, sf)
        Assert.True(WaitFor(Function() form.TabDraw.Width = 200))
        Return sf
    End Function

    ''' <summary>
    ''' Presses at (x, y) on the waveform, moves to (toX, y) and lets go, through the view's own
    ''' mouse handlers.
    ''' </summary>
    Private Sub Drag(ByVal view As WaveformView, ByVal x As Integer, ByVal y As Integer, ByVal toX As Integer)
        CallHandler(view, "picContain_MouseDown", view.picContain, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        CallHandler(view, "picContain_MouseMove", view.picContain, New MouseEventArgs(MouseButtons.Left, 0, toX, y, 0))
        CallHandler(view, "picContain_MouseUp", view.picContain, New MouseEventArgs(MouseButtons.Left, 1, toX, y, 0))
    End Sub

    Private Sub CallHandler(ByVal target As Object, ByVal handler As String, ByVal sender As Object, ByVal e As EventArgs)
        target.GetType().GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, New Object() {sender, e})
    End Sub
End Class
