' Handles the main form's commands: playback button states, drawing the selected file's waveform,
' a live spectrum display from BASS FFT data, choosing the conversion mode, and starting
' conversions. Each list view row is looked up in AppSettings.FileList by its row index, so the
' two collections must stay in the same order. Methods that can be called off the UI thread
' re-invoke themselves through Invoke with a matching delegate before touching controls. Mode
' choice is kept in step across the format combo, six menu items and the convert button text.
' Batch conversion starts one checked file per call, and OnNextConversionTick calls it again to
' continue. A settings class at the end registers a save-on-shutdown handler the first time its
' Default instance is read.
Imports Un4seen.Bass
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "en / disable during convert"
    ''' <summary>
    ''' Any thread may call this; off the UI thread it passes itself and the mode to Invoke, which
    ''' blocks until the UI thread has run the same method with the same argument.
    ''' </summary>
    Public Sub ActivePlaying(ByVal mode As Integer)
        If InvokeRequired Then
            Dim d As New PlayModeHandler(AddressOf ActivePlaying)
            Me.Invoke(d, New Object() {mode})
        Else
            ' Mode 1 is playing: Play is off, and Stop, Stop all and the menus are on. Mode 2 turns
            ' Play and Stop all on and Stop off. Mode 3 is stopped: only Play stays on. Any other
            ' value changes nothing.
            Select Case mode
                Case 1 'play
                    PlayButton().Enabled = False
                    GetStopButton().Enabled = True
                    GetStopAllButton().Enabled = True
                    GetSetStartButton().Enabled = True
                    GetSetEndButton().Enabled = True
                    GetSetStartMenuItem().Enabled = True
                    GetSetEndMenuItem().Enabled = True
                ' Mode 2 does not touch the set start and set end buttons or menu items, so they
                ' keep whatever state the last mode 1 or mode 3 gave them.
                Case 2
                    PlayButton().Enabled = True
                    GetStopButton().Enabled = False
                    GetStopAllButton().Enabled = True
                Case 3 'stop
                    PlayButton().Enabled = True
                    GetStopButton().Enabled = False
                    GetStopAllButton().Enabled = False
                    GetSetStartButton().Enabled = False
                    GetSetEndButton().Enabled = False
                    GetSetStartMenuItem().Enabled = False
                    GetSetEndMenuItem().Enabled = False
            End Select
        End If
    End Sub
#End Region

#Region "selection"
    ''' <summary>
    ''' Uses only the first selected row. It clears the strip, sizes the content panel to the layout
    ''' width, renders a message, gives TabDraw the same width, then has the file draw into TabDraw
    ''' and corrects the strip's position; with nothing selected it returns before clearing
    ''' anything.
    ''' </summary>
    Private Sub DrawSelectedFile()
        Try
            If GetFileListView().SelectedItems.Count = 0 Then
                Exit Sub
            End If
            ' The row's Index is used directly as the FileList index, which relies on both lists
            ' having the same order.
            Dim sel As soundfiles = AppSettings.FileList(GetFileListView().SelectedItems.Item(0).Index)
            SelectedFileLabel().Text = sel.FileName


            ClearDraw()
            ContentPanel().Width = MainLayout().Width
            DirectCast(TabDraw, WaveformView).RenderMessage(UiText.Lines(55), ContentPanel().Width)
            TabDraw.Width = ContentPanel().Width


            ' The file draws at the same width that TabDraw and the message were just given.
            sel.draw(TabDraw, ContentPanel().Width)
            Me.AdjustDrawPosition()
        Catch ex As Exception
            ' The error takes the place of the waveform, so the strip does not stay cleared.
            DirectCast(TabDraw, WaveformView).RenderMessage(ex.Message, ContentPanel().Width)
        End Try
    End Sub

    ''' <summary>
    ''' If the strip has scrolled wholly off to the left, it is moved back so its right edge meets
    ''' the panel's right edge. Example: Width 2000, panel 800, Left -2500 gives a right edge of
    ''' -500, so Left becomes -2000 + 800 = -1200 and the right edge sits at 800.
    ''' </summary>
    Private Sub AdjustDrawPosition()
        If TabDraw.Left + TabDraw.Width < 0 Then
            TabDraw.Left = TabDraw.Width * -1 + ContentPanel().Width
        End If

        ' Only a Maximum of exactly 100 is collapsed to 0 together with Value; any other range is
        ' kept.
        If ScrollBar().Maximum = 100 Then
            ScrollBar().Maximum = 0
            ScrollBar().Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Every form resize collapses the scroll range to 0 and moves Value back to 0.
    ''' </summary>
    Private Sub ResetScrollRange() Handles Me.Resize
        ScrollBar().Maximum = 0
        ScrollBar().Value = 0
    End Sub

    ''' <summary>
    ''' DrawSelectedFile already reports its own errors in the strip; this catch also drops anything
    ''' thrown while rendering that error text, so a selection change never raises.
    ''' </summary>
    Private Sub OnSelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            DrawSelectedFile()
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Draw"
    ''' <summary>
    ''' Marshals to the UI thread like ActivePlaying. Exceptions, including ones from Invoke, are
    ''' dropped.
    ''' </summary>
    Public Sub activateToolBarDraw(ByVal inVal As Boolean)

        Try

            If Me.InvokeRequired Then
                Dim d As New ToolBarDrawHandler(AddressOf activateToolBarDraw)
                Me.Invoke(d, New Object() {inVal})
            Else
                ' The tool strip is enabled only when inVal is True and no conversion is running.
                ' Example: inVal True while mIsConverting is True leaves it disabled.
                MainToolStrip().Enabled = inVal And (mIsConverting = False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' str is a BASS channel handle. Each call builds a new frame as large as the visualizer and
    ''' swaps it in, unless the channel is no longer active, in which case the current image stays.
    ''' </summary>
    Public Sub showvisu(ByVal str As Long)
        Try
            If InvokeRequired Then
                Try
                    Dim d As New VisualizeHandler(AddressOf showvisu)
                    Me.Invoke(d, New Object() {str})
                Catch ex As Exception

                End Try

                ' The marshalled call has already drawn the frame, so the calling thread stops
                ' here.
                Exit Sub
            End If

            ' _isDirty is True only while a frame is being built; both Finally blocks put it back
            ' to False, including on the early exit below.
            _isDirty = True

            Dim i_Bitmap As New Bitmap(GetVisualizer().Width, GetVisualizer().Height)
            Dim g_Image As Graphics = Graphics.FromImage(i_Bitmap)
            Dim log As Integer
            Dim Pen1 As New Pen(Color.Chocolate, 2)
            Dim Level() As Single
            ' BASS_DATA_FFT2048 fills 1024 values, which is the size given here.
            ReDim Level(0 To 1024 - 1)
            Dim I_height As Long

            Dim ePosX As Integer

            g_Image.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            'is music playing?
            log = Bass.BASS_ChannelIsActive(str)
            ' BASS_ChannelIsActive returns 0 for a stopped channel. The new bitmap, graphics and
            ' pen are disposed because they will not be shown.
            If log = 0 Then
                Pen1.Dispose()
                g_Image.Dispose()
                i_Bitmap.Dispose()
                Exit Sub
            End If

            'on récupère les infos
            Bass.BASS_ChannelGetData(str, Level, BASSData.BASS_DATA_FFT2048)

            ' One bar is drawn every 4 pixels, using the FFT bin just after the x position.
            For ePosX = 0 To GetVisualizer().Width Step 4
                ' The square root lifts small levels before scaling by 3 times the height.
                ' Example: height 60 and level 0.01 give sqrt 0.1 times 3 times 60 = 18 pixels. A
                ' level of 0.25 gives 90, which is clamped to 60. The result is rounded when
                ' stored in the Long.
                I_height = Math.Sqrt(Level(ePosX + 1)) * 3 * GetVisualizer().Height
                If I_height > GetVisualizer().Height Then
                    I_height = GetVisualizer().Height
                End If
                If I_height < 0 Then I_height = 0
                ' Each bar is 2 pixels wide and drawn from the bottom edge upward, centred 2
                ' pixels to the right of ePosX.
                g_Image.DrawLine(Pen1, ePosX + 2, GetVisualizer().Height, ePosX + 2, GetVisualizer().Height - I_height)
            Next

            ' The previous frame is disposed once replaced; the idle image StopAllAndReset puts
            ' back is the idle image label's own and stays.
            Dim oldFrame As Image = GetVisualizer().Image
            GetVisualizer().Image = i_Bitmap
            If oldFrame IsNot Nothing AndAlso oldFrame IsNot GetIdleImageLabel().Image Then oldFrame.Dispose()

            ' The pen and graphics are disposed here, but the bitmap is not, because it is now the
            ' visualizer's image.
            Try
                Erase Level
                Pen1.Dispose()
                g_Image.Dispose()

            Catch ex As Exception
            Finally
                Pen1 = Nothing
                i_Bitmap = Nothing
                g_Image = Nothing
                _isDirty = False
            End Try

        Catch ex As Exception

        Finally
            _isDirty = False
        End Try

    End Sub
#End Region

#Region "zoom"
    ''' <summary>
    ''' Unlike DrawSelectedFile, the zoom path neither resizes the panel nor corrects the strip's
    ''' position afterwards.
    ''' </summary>
    Private Sub OnZoomMaxClick(ByVal e As System.Object, ByVal s As System.EventArgs)
        Try
            If GetFileListView().SelectedItems.Count = 0 Then
                Exit Sub
            End If
            Dim sel As soundfiles
            sel = AppSettings.FileList(GetFileListView().SelectedItems.Item(0).Index)
            Me.ClearDraw()
            sel.zoomMax(TabDraw)
        Catch ex As Exception
            ' As in DrawSelectedFile, the error takes the place of the waveform.
            DirectCast(TabDraw, WaveformView).RenderMessage(ex.Message, ContentPanel().Width)
        End Try
    End Sub

#End Region

#Region "start/stop"
    ''' <summary>
    ''' Tells every file to stop and go back to its start, restores the idle image and sets mode 3.
    ''' When no row is selected, it also waits for playback to end and shows a message in the strip.
    ''' Any exception ends the method silently, so the steps after the failing one are skipped.
    ''' </summary>
    Private Sub StopAllAndReset()

        Try
            Dim tit As Long = 0

            Dim i As Integer
            ' The loop runs over the list view rows but reads FileList, so both must have the same
            ' count.
            For i = 0 To GetFileListView().Items.Count - 1
                Dim sel As soundfiles
                sel = AppSettings.FileList(i)
                sel.sTopGoStart()
            Next

            ' The idle label's own image object is assigned, not a copy; showvisu compares against
            ' that object so it does not dispose it.
            Me.GetVisualizer().Image = Me.GetIdleImageLabel().Image

            ' Mode 3 disables Stop, Stop all and the menus until playback starts again.
            ActivePlaying(3)

            If Not (GetFileListView().SelectedItems.Count > 0) Then


                ' The wait polls every 100 ms and gives up once tit passes 5, so it blocks the
                ' calling thread for at most about 600 ms. Example: six sleeps raise tit to 6,
                ' which ends the loop.
                While AppSettings.MainInstance.isPlaying()
                    System.Threading.Thread.Sleep(100)
                    tit += 1
                    If tit > 5 Then
                        Exit While
                    End If
                End While

                Me.resetPlayingAll()
                DirectCast(TabDraw, WaveformView).RenderMessage(UiText.Lines(56), ContentPanel().Width)
            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "bit"
    Private Sub SelectMode1Click(ByVal e As System.Object, ByVal s As System.EventArgs)
        AppSettings.ConversionMode = 1
        ' Set on the inner combo: Mono's ToolStripComboBox re-selects the item by its text after
        ' the handler reset it, which would ask twice. The handler refuses MP3 without an accepted
        ' encoder and falls back to mode 0.
        GetComboFormat().ComboBox.SelectedIndex = AppSettings.ConversionMode
        ' If the handler fell back to mode 0, it has already set the menu and button for mode 0,
        ' so nothing more is changed.
        If AppSettings.ConversionMode <> 1 Then Exit Sub

        GetMenuMode1().Checked = True
        GetMenuMode3().Checked = False
        GetMenuMode2().Checked = False
        GetMenuMode4().Checked = False
        GetMenuMode0().Checked = False
        GetMenuMode5().Checked = False

        GetButtonConvert().Text = UiText.Lines(57)
    End Sub
    ''' <summary>
    ''' Modes 2, 3, 4 and 5 set the combo's SelectedIndex to their mode number, then check their own
    ''' menu item and set the same button text that OnModeSelectionChanged uses for that index.
    ''' </summary>
    Private Sub SelectMode3Click(ByVal e As System.Object, ByVal s As System.EventArgs)
        AppSettings.ConversionMode = 3
        GetComboFormat().SelectedIndex = AppSettings.ConversionMode

        GetMenuMode1().Checked = False
        GetMenuMode3().Checked = True
        GetMenuMode2().Checked = False
        GetMenuMode4().Checked = False
        GetMenuMode0().Checked = False
        GetMenuMode5().Checked = False

        GetButtonConvert().Text = UiText.Lines(58)
    End Sub
    Private Sub SelectMode2Click(ByVal e As System.Object, ByVal s As System.EventArgs)
        AppSettings.ConversionMode = 2
        GetComboFormat().SelectedIndex = AppSettings.ConversionMode

        GetMenuMode1().Checked = False
        GetMenuMode3().Checked = False
        GetMenuMode2().Checked = True
        GetMenuMode4().Checked = False
        GetMenuMode0().Checked = False
        GetMenuMode5().Checked = False

        GetButtonConvert().Text = UiText.Lines(59)
    End Sub
    Private Sub SelectMode4Click(ByVal e As System.Object, ByVal s As System.EventArgs)
        AppSettings.ConversionMode = 4
        GetComboFormat().SelectedIndex = AppSettings.ConversionMode

        GetMenuMode1().Checked = False
        GetMenuMode3().Checked = False
        GetMenuMode2().Checked = False
        GetMenuMode4().Checked = True
        GetMenuMode0().Checked = False
        GetMenuMode5().Checked = False

        GetButtonConvert().Text = UiText.Lines(60)
    End Sub
    ''' <summary>
    ''' Mode 0 sets the combo before ConversionMode, the reverse of the other mode handlers, and
    ''' needs no encoder check.
    ''' </summary>
    Private Sub SelectMode0Click(ByVal e As System.Object, ByVal s As System.EventArgs)
        GetComboFormat().SelectedIndex = 0
        AppSettings.ConversionMode = 0
        GetMenuMode1().Checked = False
        GetMenuMode3().Checked = False
        GetMenuMode2().Checked = False
        GetMenuMode4().Checked = False
        GetMenuMode0().Checked = True
        GetMenuMode5().Checked = False

        GetButtonConvert().Text = UiText.Lines(61)
    End Sub

    ''' <summary>
    ''' The options dialog is modal, so the main form waits until it closes.
    ''' </summary>
    Private Sub ShowOptionsDialog(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Parameters.ShowDialog()
    End Sub
#End Region

#Region "conversion"

    ''' <summary>
    ''' Counts the list rows whose file has mCONVERTING set. It returns 0 for an empty list.
    ''' </summary>
    Private Function CountConvertingFiles() As Integer

        Dim i As Integer
        Dim nbC As Long = 0
        Dim mFile As soundfiles
        For i = 0 To GetFileListView().Items.Count - 1
            mFile = AppSettings.FileList(i)
            If mFile.mCONVERTING = True Then nbC += 1
        Next
        mFile = Nothing
        Return nbC
    End Function
    Private Sub StartBatchConversion()
        Dim i As Integer
        Dim mFile As soundfiles
        Dim mBitChoice As Integer
        ' Each menu item GetMenuModeN stands for mode N. Later
        ' checks win if several are checked, and mode 0 is used when none is.
        If GetMenuMode2().Checked Then mBitChoice = 2
        If GetMenuMode0().Checked Then mBitChoice = 0
        If GetMenuMode3().Checked Then mBitChoice = 3
        If GetMenuMode4().Checked Then mBitChoice = 4
        If GetMenuMode1().Checked Then mBitChoice = 1
        If GetMenuMode5().Checked Then mBitChoice = 5
        ' At most one file converts at a time. The count check runs before each item, so the loop
        ' stops right after the first start, and it starts nothing if a file is already
        ' converting. OnNextConversionTick calls this again to move on to the next checked file.
        For i = 0 To GetFileListView().Items.Count - 1
            mFile = AppSettings.FileList(i)
            ' The count runs before each row. Example: with rows 0 to 3, where rows 1 and 3 are
            ' checked and none is converting, row 0 is passed over, row 1 is started, and at row 2
            ' the count is 1, so the loop ends.
            If CountConvertingFiles() = 1 Then
                Exit For
            End If
            If GetFileListView().Items(i).Checked = True Then
                If mFile.mCONVERTING = False Then
                    ' Controls are switched off before each start.
                    Me.disableDuringConversion(False)
                    ' _currentIndex records which row is now converting.
                    _currentIndex = i
                    ' The flag is set before convert is called, so the next pass of the loop
                    ' counts this file.
                    mFile.mCONVERTING = True
                    mFile.convert(mBitChoice)
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Refuses an empty list or a list with no checked rows, each with its own message. It then
    ''' stops all playback, clears the cancel and single-file flags, and lets StartBatchConversion
    ''' pick the first checked row.
    ''' </summary>
    Private Sub OnConvertAllClick(ByVal e As System.Object, ByVal s As System.EventArgs)

        If GetFileListView().Items.Count = 0 Then
            MsgBox(UiText.Lines(62) & StringTable.GetString(-116410505) & AppSettings.ProductName, MsgBoxStyle.Information, Application.ProductName)
            Exit Sub
        End If

        'ajout du test selection
        'rien a convertir ?
        If Not HasCheckedItems() Then
            MsgBox(UiText.Lines(63) & StringTable.GetString(-116410505) & AppSettings.ProductName, MsgBoxStyle.Information, Application.ProductName)
            Exit Sub
        End If

        Me.StopAllAndReset()

        _cancelRequested = False

        _isSingleConversion = False
        ' This is only a starting value; StartBatchConversion overwrites it with the row it
        ' starts.
        _currentIndex = 0

        'launch conversion for each checked soundfile in the listview
        StartBatchConversion()
    End Sub

    ''' <summary>
    ''' Stops at the first checked row. An empty list gives False.
    ''' </summary>
    Private Function HasCheckedItems() As Boolean
        Dim bOutput As Boolean = False
        Dim j As Integer
        For j = 0 To GetFileListView().Items.Count - 1
            If GetFileListView().Items(j).Checked Then
                bOutput = True
                Exit For
            End If
        Next
        Return bOutput

    End Function

    ''' <summary>
    ''' setCancel goes to every file, not only the one converting. Because the flag is set inside
    ''' the loop, an empty list leaves _cancelRequested unchanged.
    ''' </summary>
    Private Sub OnCancelClick(ByVal e As System.Object, ByVal s As System.EventArgs)
        Dim j As Integer
        For j = 0 To GetFileListView().Items.Count - 1
            Dim ss As soundfiles
            ss = AppSettings.FileList(j)
            ss.setCancel()
            _cancelRequested = True
        Next

    End Sub

    ''' <summary>
    ''' Clears all six menu checks, then checks the item matching the combo index and sets the
    ''' button text. An index outside 0 to 5, such as -1 with nothing selected, leaves every item
    ''' unchecked and the button text as it was.
    ''' </summary>
    Private Sub OnModeSelectionChanged(ByVal e As System.Object, ByVal s As System.EventArgs)
        AppSettings.ConversionMode = GetComboFormat().SelectedIndex
        GetMenuMode0().Checked = False
        GetMenuMode1().Checked = False
        GetMenuMode2().Checked = False
        GetMenuMode3().Checked = False
        GetMenuMode4().Checked = False
        GetMenuMode5().Checked = False
        Select Case AppSettings.ConversionMode
            Case 0
                GetButtonConvert().Text = UiText.Lines(61)
                GetMenuMode0().Checked = True
            Case 1
                ' Mode 1 is only accepted while AppSettings.EncoderFound is True. Otherwise
                ' ConversionMode falls back to 0, the mode 0 item is checked, a warning is shown and the
                ' combo goes back to index 0.
                If AppSettings.ConversionMode = 1 And AppSettings.EncoderFound = False Then
                    AppSettings.ConversionMode = 0
                    GetButtonConvert().Text = UiText.Lines(61)
                    GetMenuMode0().Checked = True
                    MsgBox(UiText.Lines(64), MsgBoxStyle.Exclamation, Application.ProductName)
                    ' Moving the combo back to index 0 makes the combo, the menu and
                    ' ConversionMode all show mode 0.
                    GetComboFormat().SelectedIndex = 0
                Else
                    GetButtonConvert().Text = UiText.Lines(57)
                    GetMenuMode1().Checked = True

                End If
            Case 2
                GetButtonConvert().Text = UiText.Lines(59)
                GetMenuMode2().Checked = True
            Case 3
                GetButtonConvert().Text = UiText.Lines(58)
                GetMenuMode3().Checked = True
            Case 4
                GetButtonConvert().Text = UiText.Lines(60)
                GetMenuMode4().Checked = True
            Case 5
                GetButtonConvert().Text = UiText.Lines(124)
                GetMenuMode5().Checked = True
        End Select

    End Sub

    ''' <summary>
    ''' The output folder is passed to IniFile.RunShellCommand as both of its first two arguments.
    ''' </summary>
    Private Sub OnOpenOutputFolderClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IniFile.RunShellCommand(AppSettings.OutputFolder, AppSettings.OutputFolder, "")
    End Sub

#End Region

#Region "command events btconvertselected"
    Private Sub OnResetClick(ByVal e As System.Object, ByVal s As System.EventArgs)
        ResetAll()
    End Sub
    Private Sub OnStopAllClick(ByVal e As System.Object, ByVal s As System.EventArgs)
        StopAllAndReset()
    End Sub

    Private Sub OnPlayClick(ByVal e As System.Object, ByVal s As System.EventArgs)
        ' PlayButton is disabled only in mode 1, so Play is ignored while already playing.
        If PlayButton().Enabled = False Then Exit Sub
        PlaySelectedFile(e, s)
    End Sub
    ''' <summary>
    ''' Only the first selected row plays, and nothing happens when no row is selected. The file's
    ''' play parameters are set before PlayMusic, and the buttons switch to mode 1 afterwards.
    ''' </summary>
    Private Sub PlaySelectedFile(ByVal e As System.Object, ByVal s As System.EventArgs)

        If GetFileListView().SelectedItems.Count = 0 Then Exit Sub
        Dim sel As soundfiles = AppSettings.FileList(GetFileListView().SelectedItems.Item(0).Index)
        sel.PLayMusicParameter(0, 0, False)
        sel.PlayMusic()
        ActivePlaying(1)
    End Sub
#End Region

#Region "other"

    Private Sub StopPlayback(ByVal e As System.Object, ByVal s As System.EventArgs)
        StopPlayAll()
    End Sub
    Private Sub OnStopClick(ByVal e As System.Object, ByVal s As System.EventArgs)
        ' GetStopButton is enabled only in mode 1, so Stop acts only during playback.
        If GetStopButton().Enabled = False Then Exit Sub
        StopPlayback(e, s)
    End Sub
    ''' <summary>
    ''' Uses the same guard as OnPlayClick, so this alternate Play is ignored during playback.
    ''' </summary>
    Private Sub OnPlayAltClick(ByVal e As System.Object, ByVal s As System.EventArgs)
        If PlayButton().Enabled = False Then Exit Sub
        PlaySelectedFile(e, s)
    End Sub
    Private Sub OnStopAllButtonClick(ByVal e As System.Object, ByVal s As System.EventArgs)
        ' Stop all is enabled in modes 1 and 2, and this path stops everything.
        If GetStopAllButton().Enabled = False Then Exit Sub
        OnStopAllClick(e, s)
    End Sub
    Private Sub OnSetStartClick(ByVal e As System.Object, ByVal s As System.EventArgs)
        SetStartToCurrentPos(e, s)
    End Sub
    Private Sub OnSetEndClick(ByVal e As System.Object, ByVal s As System.EventArgs)
        SetEndToCurrentPos(e, s)
    End Sub
    ''' <summary>
    ''' Converts every checked row, like Convert All, not only the selected one.
    ''' </summary>
    Private Sub OnConvertClick(ByVal e As System.Object, ByVal s As System.EventArgs)
        OnConvertAllClick(e, s)
    End Sub

    ''' <summary>
    ''' Checks every row; UncheckAllItems below clears them the same way.
    ''' </summary>
    Private Sub CheckAllItems(ByVal e As System.Object, ByVal s As System.EventArgs)
        Dim i As Integer
        For i = 0 To GetFileListView().Items.Count - 1
            GetFileListView().Items.Item(i).Checked = True
        Next
    End Sub
    Private Sub UncheckAllItems(ByVal e As System.Object, ByVal s As System.EventArgs)
        Dim i As Integer
        For i = 0 To GetFileListView().Items.Count - 1
            GetFileListView().Items.Item(i).Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Acts on the first selected file. With no selection it shows the same text that
    ''' StopAllAndReset renders when nothing is selected; SetEndToCurrentPos below does the same for
    ''' the end point.
    ''' </summary>
    Private Sub SetStartToCurrentPos(ByVal e As System.Object, ByVal s As System.EventArgs)
        If GetFileListView().SelectedItems.Count > 0 Then
            Dim file As soundfiles = AppSettings.FileList(GetFileListView().SelectedItems.Item(0).Index)
            file.setStartToCurrentPos()
        Else
            MsgBox(UiText.Lines(56), MsgBoxStyle.Information, Application.ProductName)
        End If
    End Sub
    Private Sub SetEndToCurrentPos(ByVal e As System.Object, ByVal s As System.EventArgs)
        If GetFileListView().SelectedItems.Count > 0 Then
            Dim file As soundfiles = AppSettings.FileList(GetFileListView().SelectedItems.Item(0).Index)
            file.setEndToCurrentPos()
        Else
            MsgBox(UiText.Lines(56), MsgBoxStyle.Information, Application.ProductName)
        End If

    End Sub

    Private Sub OnCheckAllClick(ByVal e As System.Object, ByVal s As System.EventArgs)
        CheckAllItems(e, s)
    End Sub
    ''' <summary>
    ''' The handler is empty, so a click on whatever it is attached to does nothing.
    ''' </summary>
    Private Sub OnNoOpClick(ByVal e As System.Object, ByVal s As System.EventArgs)
    End Sub
    ''' <summary>
    ''' The timer is disabled first, so each time it is enabled it starts at most one conversion.
    ''' StartBatchConversion then starts the first checked row whose mCONVERTING is False, if no
    ''' file is converting.
    ''' </summary>
    Private Sub OnNextConversionTick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GetNextConversionTimer().Enabled = False
        StartBatchConversion()
    End Sub


    ''' <summary>
    ''' Converts only the first selected row, whether or not it is checked, and sets
    ''' _isSingleConversion. Nothing happens while mIsConverting is True. An empty list shows a
    ''' message, and no selection ends the method silently. The mode comes from the menu checks in
    ''' the same order as in StartBatchConversion, so later checks win and mode 0 is used when none
    ''' is checked.
    ''' </summary>
    Private Sub ConvertSelectedFile(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If mIsConverting = True Then Exit Sub
        If GetFileListView().Items.Count = 0 Then
            MsgBox(UiText.Lines(62) & StringTable.GetString(-116410505) & AppSettings.ProductName, MsgBoxStyle.Information, Application.ProductName)
            Exit Sub
        End If
        If GetFileListView().SelectedItems.Count = 0 Then Exit Sub
        StopAllAndReset()

        _cancelRequested = False
        _isSingleConversion = True
        _currentIndex = GetFileListView().SelectedItems.Item(0).Index
        Dim mSoundFile As soundfiles = AppSettings.FileList(GetFileListView().SelectedItems.Item(0).Index)


        Dim mBitChoice As Integer
        If GetMenuMode2().Checked Then mBitChoice = 2
        If GetMenuMode0().Checked Then mBitChoice = 0
        If GetMenuMode3().Checked Then mBitChoice = 3
        If GetMenuMode4().Checked Then mBitChoice = 4
        If GetMenuMode1().Checked Then mBitChoice = 1
        If GetMenuMode5().Checked Then mBitChoice = 5
        disableDuringConversion(False)
        mSoundFile.mCONVERTING = True
        mSoundFile.convert(mBitChoice)
    End Sub
#End Region

    ''' <summary>
    ''' The file is handed to tagfrm and its tag is read before the modal dialog opens. Reading
    ''' myFile back afterwards only reassigns the local variable.
    ''' </summary>
    Private Sub EditSelectedTag(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GetFileListView().Items.Count = 0 Then
            MsgBox(UiText.Lines(62) & StringTable.GetString(-116410505) & AppSettings.ProductName, MsgBoxStyle.Information, Application.ProductName)
            Exit Sub
        End If
        If GetFileListView().SelectedItems.Count = 0 Then Exit Sub
        Dim sel As soundfiles = AppSettings.FileList(GetFileListView().SelectedItems.Item(0).Index)
        tagfrm.myFile = sel
        sel.retrieveTag()
        tagfrm.ShowDialog()
        sel = tagfrm.myFile
    End Sub
    Private Sub OnEditTagClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EditSelectedTag(sender, e)
    End Sub

    Private Sub OnAboutClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        About.ShowDialog()
    End Sub

    Private Sub OnExitClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Mode 5 follows the same pattern as modes 2 to 4, using button text 124 as
    ''' OnModeSelectionChanged does.
    ''' </summary>
    Private Sub SelectMode5Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AppSettings.ConversionMode = 5
        GetComboFormat().SelectedIndex = AppSettings.ConversionMode

        GetMenuMode1().Checked = False
        GetMenuMode3().Checked = False
        GetMenuMode2().Checked = False
        GetMenuMode4().Checked = False
        GetMenuMode5().Checked = True
        GetMenuMode0().Checked = False

        GetButtonConvert().Text = UiText.Lines(124)
    End Sub

    ''' <summary>
    ''' Delegate signatures passed to Control.Invoke; each matches the method it wraps, such as
    ''' PlayModeHandler for ActivePlaying(Integer) and VisualizeHandler for showvisu(Long).
    ''' </summary>
    Private Delegate Sub SimpleHandler()
    Private Delegate Sub BoolHandler(ByVal p0 As Boolean)
    Private Delegate Sub VisualizeHandler(ByVal p0 As Long)
    Private Delegate Sub PlayModeHandler(ByVal p0 As Integer)
    Private Delegate Sub ToolBarDrawHandler(ByVal p0 As Boolean)

    ''' <summary>
    ''' A value type, so assigning it copies all five Long fields.
    ''' </summary>
    Private Structure ConversionJob
        Public FirstValue As Long
        Public SecondValue As Long
        Public ThirdValue As Long
        Public FourthValue As Long
        Public FifthValue As Long
    End Structure

End Class

Namespace My
    <System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' ApplicationSettingsBase.Synchronized wraps the single shared instance in a thread-safe
        ''' wrapper.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        ''' <summary>
        ''' Becomes True once the shutdown handler is attached, so it is attached only once.
        ''' </summary>
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            ' Settings are saved at shutdown only when the application's SaveMySettingsOnExit is
            ' True.
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                ' The outer check skips the lock on later reads. The inner check stops a second
                ' thread that was waiting on the lock from attaching the handler again.
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace
