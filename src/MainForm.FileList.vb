' Main window: it builds a checked list of sound files and runs a one-file-at-a-time conversion
' queue over it, while also handling playback and the waveform view. Files come in through the
' open dialog or drag and drop, and AddFiles appends each one to AppSettings.FileList and to the
' ListView at the same time. Other methods rely on each row's index matching its position in
' AppSettings.FileList. disableDuringConversion is called on each conversion end, possibly from a
' worker thread, and either starts NextConversionTimer for the next checked row or unlocks the
' controls. MainForm_Load must run first, because it creates TabDraw and wires most handlers.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents mode2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Public Sub disableDuringConversion(ByVal value As Boolean)
        Dim e As Integer
        If Me.InvokeRequired Then
            ' Off the UI thread, the call is marshalled back onto it with the same value, and the
            ' Else branch then runs there.
            Me.Invoke(New BoolHandler(AddressOf disableDuringConversion), New Object() {value})
        Else
            ' True means a conversion has ended. Unless a single file or a cancel was asked for, the
            ' finished file is unchecked and the timer starts the next checked file.
            If Not _isSingleConversion AndAlso (value And Not _cancelRequested) Then
                ' Unchecking the finished item stops the scan below from picking it again.
                ' _currentIndex must be a valid index into FileList.Items here.
                FileList.Items(_currentIndex).Checked = False
                ' The loop only checks whether any checked row remains; the timer handler is left
                ' to pick which file converts next.
                For e = 0 To FileList.Items.Count - 1
                    If FileList.Items(e).Checked Then
                        NextConversionTimer.Enabled = True
                        ' Returning here keeps the controls locked while the next conversion is
                        ' pending. They come back only once no checked file is left, on cancel, or
                        ' after a single file.
                        Return
                    End If
                Next
            End If
            ' value True means idle, so the converting flag is its inverse and each control below
            ' is enabled while idle.
            mIsConverting = Not value
            BrowseButton.Enabled = value
            ClearListButton.Enabled = value
            ' Convert and Cancel swap visibility, so exactly one of them shows at a time.
            ButtonConvert.Visible = value
            ButtonCancel.Visible = Not value
            OptionsButton.Enabled = value
            EditMenuItem.Enabled = value
            MainToolStrip.Enabled = value
            MenuLicense.Enabled = value
            ' File > Cancel the conversion goes with the cancel button.
            ViewMenuItem.Enabled = Not value
            MenuHelp.Enabled = value
            MenuUpdate.Enabled = value
            MenuLanguage.Enabled = value
        End If
    End Sub

    ''' <summary>
    ''' This 100×20 picture box gets into the tool strip only through the ToolStripControlHost added
    ''' in MainForm_Load.
    ''' </summary>
    Friend WithEvents Visualizer As New PictureBox With {.Size = New Size(100, 20)}

    ''' <summary>
    ''' Reads the settings, creates the waveform view in the content panel and binds the commands
    ''' to the controls that carry them.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Set before anything else in the load runs.
        AppSettings.MainInstance = Me
        IniFile.GetAppDataFolder()
        AppSettings.LoadSettings()
        ' TabDraw is created here, so ScrollBar_Scroll and ClearDraw must not run before the form
        ' has loaded.
        TabDraw = New WaveformView
        ContentPanel.Controls.Add(TabDraw)
        MainToolStrip.Items.Add(New ToolStripControlHost(Visualizer))
        ' Menu items share handlers with their buttons: EditMenuItem adds files like BrowseButton,
        ' and ViewMenuItem cancels like ButtonCancel, which matches their enabled states in
        ' disableDuringConversion.
        AddHandler FileList.SelectedIndexChanged, AddressOf OnSelectedIndexChanged
        AddHandler ZoomMaxButton.Click, AddressOf OnZoomMaxClick
        AddHandler CheckAllButton.Click, AddressOf OnCheckAllClick
        AddHandler UncheckAllButton.Click, AddressOf UncheckAllItems
        AddHandler EditTagButton.Click, AddressOf OnEditTagClick
        AddHandler SetStartButton.Click, AddressOf OnSetStartClick
        AddHandler SetEndButton.Click, AddressOf OnSetEndClick
        AddHandler PlayButton.Click, AddressOf OnPlayClick
        AddHandler StopButton.Click, AddressOf OnStopClick
        AddHandler StopAllButton.Click, AddressOf OnStopAllButtonClick
        AddHandler ComboFormat.SelectedIndexChanged, AddressOf OnModeSelectionChanged
        AddHandler BrowseButton.Click, AddressOf OnAddFilesClick
        AddHandler ButtonConvert.ButtonClick, AddressOf OnConvertClick
        ' The six mode entries map in order to SelectMode0Click through SelectMode5Click, the same
        ' items that GetMenuMode0 to GetMenuMode5 return.
        AddHandler MenuFile.Click, AddressOf SelectMode0Click
        AddHandler MenuOpen.Click, AddressOf SelectMode1Click
        AddHandler MenuSaveAs.Click, AddressOf SelectMode2Click
        AddHandler MenuFormat3.Click, AddressOf SelectMode3Click
        AddHandler MenuFormat4.Click, AddressOf SelectMode4Click
        AddHandler MenuFormat5.Click, AddressOf SelectMode5Click
        AddHandler ClearListButton.Click, AddressOf OnResetClick
        AddHandler OptionsButton.Click, AddressOf ShowOptionsDialog
        AddHandler ButtonCancel.Click, AddressOf OnCancelClick
        AddHandler ConvertSelectedButton.Click, AddressOf ConvertSelectedFile
        AddHandler ExitButton.Click, AddressOf OnExitClick
        AddHandler NextConversionTimer.Tick, AddressOf OnNextConversionTick
        AddHandler EditMenuItem.Click, AddressOf OnAddFilesClick
        AddHandler ViewMenuItem.Click, AddressOf OnCancelClick
        AddHandler MenuLicense.Click, AddressOf ConvertSelectedFile
        AddHandler HelpMenuItem.Click, AddressOf OnOpenOutputFolderClick
        AddHandler ExitMenuItem.Click, AddressOf OnExitClick
        AddHandler LicenseItem.Click, AddressOf ShowOptionsDialog
        AddHandler MenuRecent.Click, AddressOf OnEditTagClick
        AddHandler MenuWebsite.Click, AddressOf OnCheckAllClick
        AddHandler MenuDonate.Click, AddressOf UncheckAllItems
        AddHandler MenuHelp.Click, AddressOf OnPlayAltClick
        AddHandler MenuUpdate.Click, AddressOf OnStopAllClick
        AddHandler MenuLanguage.Click, AddressOf StopPlayback
        AddHandler MenuContents.Click, AddressOf OnSetStartClick
        AddHandler MenuSupport.Click, AddressOf OnSetEndClick
        AddHandler OptionsItem.Click, AddressOf OnNoOpClick
        AddHandler ExportItem.Click, AddressOf OnNoOpClick
        AddHandler AboutMenuItem.Click, AddressOf OnAboutClick
        AddHandler SettingsMenuItem.Click, AddressOf ConvertSelectedFile
        AddHandler OpenMenuItem.Click, AddressOf OnOpenOutputFolderClick
        AddHandler MenuClearRecent.Click, AddressOf OnEditTagClick
        OptionsButton.Text = UiText.Lines(35)
        ButtonCancel.Text = UiText.Lines(14)
        ConvertSelectedButton.Text = UiText.Lines(11)
        ExitButton.Text = UiText.Lines(13)
        ' formatLines maps combo entry i to a text line; entry 4, for example, gets
        ' UiText.Lines(16). ComboFormat must already hold six items, because assigning Items(i)
        ' replaces an entry rather than adding one.
        Dim formatLines() As Integer = {31, 32, 33, 34, 16, 36}
        For i As Integer = 0 To 5
            ComboFormat.Items(i) = UiText.Lines(formatLines(i))
        Next
        MenuOpen.Enabled = True
        ' The form opens idle, so only Convert shows, as disableDuringConversion(True) would leave
        ' it.
        ButtonCancel.Visible = False
        ' This must come after the handler is added above, so that restoring the saved mode also
        ' raises OnModeSelectionChanged. A stored value outside -1 to 5 makes this assignment
        ' throw.
        ComboFormat.SelectedIndex = AppSettings.ConversionMode
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        AppSettings.SaveSettings()
    End Sub

    Private Sub OnAddFilesClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Multiselect lets FileNames return several paths, and AddFiles handles them one by one.
        OpenDialog.Multiselect = True
        If OpenDialog.ShowDialog() = DialogResult.OK Then AddFiles(OpenDialog.FileNames)
    End Sub

    Private Sub FileList_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles FileList.DragEnter
        ' Only file drops get the Copy effect; any other data keeps the effect at None, and
        ' DragDrop is then not raised.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub FileList_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles FileList.DragDrop
        AddFiles(CType(e.Data.GetData(DataFormats.FileDrop), String()))
    End Sub

    ''' <summary>
    ''' Scans each file and adds it to AppSettings.FileList and to the list at the same index. A
    ''' file that cannot be read is refused with a message and adds no row.
    ''' </summary>
    Public Sub AddFiles(ByVal paths() As String)
        For Each path As String In paths
            ' A new instance is made and given the form for each path, before it is scanned.
            Dim sf As New soundfiles
            sf.init(Me)
            ' Only a result of 1 is accepted; any other value refuses the file.
            If sf.scanInfo(path) = 1 Then
                AppSettings.FileList.Add(sf)
                ' The row is added right after the list entry, keeping both indexes equal;
                ' updateProgress and UpdateListviewStartEnd index AppSettings.FileList by row
                ' index.
                Dim row As ListViewItem = FileList.Items.Add(IO.Path.GetFileName(path))
                ' The size is bytes divided by 1048576 with two decimals, so a 5,242,880-byte file
                ' shows "5.00 MB".
                row.SubItems.AddRange(New String() {sf.xEndTime, sf.BitRate.ToString(), sf.Filetype, Format(New IO.FileInfo(path).Length / 1048576, "0.00") & " MB"})
                ' New rows start checked, so they join the conversion queue.
                row.Checked = True
            Else
                MsgBox(UiText.Lines(52) & " " & path, MsgBoxStyle.Exclamation, Application.ProductName)
            End If
        Next
    End Sub

    Private Sub ScrollBar_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles ScrollBar.Scroll
        ' The waveform panel moves left by the scroll value; NewValue 300 puts TabDraw.Left at
        ' -300.
        TabDraw.Left = -e.NewValue
    End Sub

    Public Sub updateProgress()
        If InvokeRequired Then
            Me.Invoke(New SimpleHandler(AddressOf updateProgress))
        Else
            ' Shows the progress of the file at _currentIndex, so that index must be valid in
            ' AppSettings.FileList while a conversion runs.
            ProgressLabel.Text = CType(AppSettings.FileList(_currentIndex), soundfiles).ConverterCurValue & "%"
        End If
    End Sub

    ''' <summary>
    ''' Shows the start and end markers of the selected file in its row, in the duration column
    ''' widened to the text. A start not set yet is the beginning of the file.
    ''' </summary>
    Public Sub UpdateListviewStartEnd()
        If FileList.SelectedItems.Count = 0 Then Exit Sub
        Dim sel As soundfiles = AppSettings.FileList(FileList.SelectedItems(0).Index)
        ' The two-argument If returns the formatted zero duration only when xStartTime is Nothing.
        FileList.SelectedItems(0).SubItems(1).Text = If(sel.xStartTime, AppSettings.FormatDuration(0)) & " - " & sel.xEndTime
        ' The column is widened to fit the longest text, so the longer "start - end" text is not
        ' cut off.
        FileList.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.ColumnContent)
    End Sub

    Public Function isPlaying() As Boolean
        For Each sf As soundfiles In AppSettings.FileList
            ' Returns on the first file found playing; an empty list gives False.
            If sf.mPlaying Then Return True
        Next
        Return False
    End Function

    Private Sub ClearDraw()
        For Each sf As soundfiles In AppSettings.FileList
            sf.abortDraw()
        Next
        ' The panel offset and scroll value are reset together, so the scroll position again
        ' matches the view.
        TabDraw.Left = 0
        ScrollBar.Value = 0
    End Sub

    Private Sub resetPlayingAll()
        For Each sf As soundfiles In AppSettings.FileList
            sf.mPlaying = False
        Next
    End Sub

    Private Sub StopPlayAll()
        For Each sf As soundfiles In AppSettings.FileList
            sf.sTopGoStart()
        Next
    End Sub

    ''' <summary>
    ''' Releases every file and empties AppSettings.FileList and the list together.
    ''' </summary>
    Private Sub ResetAll()
        ' This first call runs while every file is still listed and before any is released.
        StopAllAndReset()
        For Each sf As soundfiles In AppSettings.FileList
            sf.release()
        Next
        ' Both collections are cleared together, keeping rows and files aligned at zero length.
        AppSettings.FileList.Clear()
        FileList.Items.Clear()
        ' With no row left, this also blanks the waveform panel of the file last shown.
        StopAllAndReset()
    End Sub

    Public Sub trySetDefaultMp3()
        ' Without an encoder the current mode is kept; otherwise the mode-1 handler runs as if its
        ' menu item was clicked.
        If AppSettings.EncoderFound Then SelectMode1Click(Me, EventArgs.Empty)
    End Sub

    Public ReadOnly Property myListBox() As ListView
        Get
            Return FileList
        End Get
    End Property

    ''' <summary>
    ''' Returns the horizontal scroll bar whose value sets TabDraw.Left.
    ''' </summary>
    Public ReadOnly Property myvScrollbar() As HScrollBar
        Get
            Return ScrollBar
        End Get
    End Property

    ''' <summary>
    ''' These getters return controls and menu items unchanged; GetSetStartMenuItem and
    ''' GetSetEndMenuItem return MenuContents and MenuSupport, which are wired to OnSetStartClick
    ''' and OnSetEndClick.
    ''' </summary>
    Private Function GetFileListView() As ListView
        Return FileList
    End Function
    Private Function GetButtonConvert() As ToolStripSplitButton
        Return ButtonConvert
    End Function
    Private Function GetComboFormat() As ToolStripComboBox
        Return ComboFormat
    End Function
    Private Function GetMenuMode0() As ToolStripMenuItem
        Return MenuFile
    End Function
    Private Function GetMenuMode1() As ToolStripMenuItem
        Return MenuOpen
    End Function
    Private Function GetMenuMode2() As ToolStripMenuItem
        Return MenuSaveAs
    End Function
    Private Function GetMenuMode3() As ToolStripMenuItem
        Return MenuFormat3
    End Function
    Private Function GetMenuMode4() As ToolStripMenuItem
        Return MenuFormat4
    End Function
    Private Function GetMenuMode5() As ToolStripMenuItem
        Return MenuFormat5
    End Function
    Private Function GetNextConversionTimer() As System.Windows.Forms.Timer
        Return NextConversionTimer
    End Function
    Private Function GetVisualizer() As PictureBox
        Return Visualizer
    End Function
    Private Function GetIdleImageLabel() As ToolStripLabel
        Return IdleImageLabel
    End Function
    Private Function GetStopButton() As ToolStripButton
        Return StopButton
    End Function
    Private Function GetStopAllButton() As ToolStripButton
        Return StopAllButton
    End Function
    Private Function GetSetStartButton() As ToolStripButton
        Return SetStartButton
    End Function
    Private Function GetSetEndButton() As ToolStripButton
        Return SetEndButton
    End Function
    Private Function GetSetStartMenuItem() As ToolStripMenuItem
        Return MenuContents
    End Function
    Private Function GetSetEndMenuItem() As ToolStripMenuItem
        Return MenuSupport
    End Function
End Class
