Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.StatusBar = New System.Windows.Forms.StatusStrip
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.ProgressLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.SelectedFileLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.FileListMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.SettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuClearRecent = New System.Windows.Forms.ToolStripMenuItem
        Me.MainSplitter = New System.Windows.Forms.SplitContainer
        Me.FileList = New xListView.listViewx
        Me.ColumnName = New System.Windows.Forms.ColumnHeader
        Me.ColumnDuration = New System.Windows.Forms.ColumnHeader
        Me.ColumnBitrate = New System.Windows.Forms.ColumnHeader
        Me.ColumnFormat = New System.Windows.Forms.ColumnHeader
        Me.ColumnSize = New System.Windows.Forms.ColumnHeader
        Me.MainLayout = New System.Windows.Forms.TableLayoutPanel
        Me.ContentPanel = New System.Windows.Forms.Panel
        Me.ScrollBar = New System.Windows.Forms.HScrollBar
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip
        Me.ZoomMaxButton = New System.Windows.Forms.ToolStripButton
        Me.CheckAllButton = New System.Windows.Forms.ToolStripButton
        Me.UncheckAllButton = New System.Windows.Forms.ToolStripButton
        Me.EditTagButton = New System.Windows.Forms.ToolStripButton
        Me.ToolbarSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.SetStartButton = New System.Windows.Forms.ToolStripButton
        Me.SetEndButton = New System.Windows.Forms.ToolStripButton
        Me.SeparatorOptions = New System.Windows.Forms.ToolStripSeparator
        Me.PlayButton = New System.Windows.Forms.ToolStripButton
        Me.StopButton = New System.Windows.Forms.ToolStripButton
        Me.StopAllButton = New System.Windows.Forms.ToolStripButton
        Me.ImportSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.InfoLabel = New System.Windows.Forms.ToolStripLabel
        Me.LabelProgress = New System.Windows.Forms.ToolStripLabel
        Me.IdleImageLabel = New System.Windows.Forms.ToolStripLabel
        Me.ComboFormat = New System.Windows.Forms.ToolStripComboBox
        Me.CoverMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.RecentMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FirstSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.AddImageMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ChangeImageMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SecondSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.AdvancedEditsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.OpenDialog = New System.Windows.Forms.OpenFileDialog
        Me.ButtonStrip = New System.Windows.Forms.ToolStrip
        Me.BrowseButton = New System.Windows.Forms.ToolStripButton
        Me.ButtonConvert = New System.Windows.Forms.ToolStripSplitButton
        Me.MenuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.SeparatorFile = New System.Windows.Forms.ToolStripSeparator
        Me.MenuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormat3 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormat4 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuFormat5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ButtonStop = New System.Windows.Forms.ToolStripButton
        Me.ClearListButton = New System.Windows.Forms.ToolStripButton
        Me.ThirdSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.OptionsButton = New System.Windows.Forms.ToolStripButton
        Me.ButtonCancel = New System.Windows.Forms.ToolStripButton
        Me.FourthSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.ConvertSelectedButton = New System.Windows.Forms.ToolStripButton
        Me.FifthSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.ExitButton = New System.Windows.Forms.ToolStripButton
        Me.NextConversionTimer = New System.Windows.Forms.Timer(Me._components)
        Me.ImageListIcons = New System.Windows.Forms.ImageList(Me._components)
        Me.MainMenu = New System.Windows.Forms.MenuStrip
        Me.FileMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuLicense = New System.Windows.Forms.ToolStripMenuItem
        Me.FileSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.HelpMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.ExitMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditOptionsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LicenseItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LicenseSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.MenuPreferences = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuRecent = New System.Windows.Forms.ToolStripMenuItem
        Me.SeparatorRecent = New System.Windows.Forms.ToolStripSeparator
        Me.MenuWebsite = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuDonate = New System.Windows.Forms.ToolStripMenuItem
        Me.SeparatorDonate = New System.Windows.Forms.ToolStripSeparator
        Me.MenuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuLanguage = New System.Windows.Forms.ToolStripMenuItem
        Me.SeparatorLanguage = New System.Windows.Forms.ToolStripSeparator
        Me.MenuContents = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSupport = New System.Windows.Forms.ToolStripMenuItem
        Me.LanguageItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.ExportItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusBar.SuspendLayout()
        Me.FileListMenu.SuspendLayout()
        Me.MainSplitter.Panel1.SuspendLayout()
        Me.MainSplitter.Panel2.SuspendLayout()
        Me.MainSplitter.SuspendLayout()
        Me.MainLayout.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.MainToolStrip.SuspendLayout()
        Me.CoverMenu.SuspendLayout()
        Me.ButtonStrip.SuspendLayout()
        Me.MainMenu.SuspendLayout()
        Me.SuspendLayout()
        'StatusBar
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.ProgressLabel, Me.SelectedFileLabel})
        Me.StatusBar.Location = New System.Drawing.Point(0, 386)
        Me.StatusBar.Name = "StatusStrip1"
        Me.StatusBar.Size = New System.Drawing.Size(631, 22)
        Me.StatusBar.TabIndex = 0
        Me.StatusBar.Text = "StatusStrip1"
        'StatusLabel
        Me.StatusLabel.Name = "ToolStripStatusLabel1"
        Me.StatusLabel.Size = New System.Drawing.Size(243, 17)
        Me.StatusLabel.Text = "Drag one or more audio files and drop here"
        'ProgressLabel
        Me.ProgressLabel.Name = "ToolStripStatusLabel2"
        Me.ProgressLabel.Size = New System.Drawing.Size(10, 17)
        Me.ProgressLabel.Text = " "
        'SelectedFileLabel
        Me.SelectedFileLabel.Name = "lblcurrentwins"
        Me.SelectedFileLabel.Size = New System.Drawing.Size(332, 17)
        Me.SelectedFileLabel.Spring = True
        Me.SelectedFileLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'FileListMenu
        Me.FileListMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsMenuItem, Me.OpenMenuItem, Me.MenuClearRecent})
        Me.FileListMenu.Name = "ContextMenuStrip2"
        Me.FileListMenu.Size = New System.Drawing.Size(202, 70)
        'SettingsMenuItem
        Me.SettingsMenuItem.Image = CType(resources.GetObject("timeelap.Image"), System.Drawing.Image)
        Me.SettingsMenuItem.Name = "timeelap"
        Me.SettingsMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.SettingsMenuItem.Text = "Setup video_Preview capture"
        'OpenMenuItem
        Me.OpenMenuItem.Image = CType(resources.GetObject("ToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.OpenMenuItem.Name = "ToolStripMenuItem1"
        Me.OpenMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.OpenMenuItem.Text = "FFMpegConverter"
        'MenuClearRecent
        Me.MenuClearRecent.Name = "ToolStripMenuItem2"
        Me.MenuClearRecent.Size = New System.Drawing.Size(201, 22)
        Me.MenuClearRecent.Text = "Fast Encoder"
        'MainSplitter
        Me.MainSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainSplitter.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.MainSplitter.IsSplitterFixed = True
        Me.MainSplitter.Location = New System.Drawing.Point(0, 78)
        Me.MainSplitter.Name = "SplitContainer1"
        Me.MainSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        'MainSplitter.Panel1
        Me.MainSplitter.Panel1.Controls.Add(Me.FileList)
        'MainSplitter.Panel2
        Me.MainSplitter.Panel2.Controls.Add(Me.MainLayout)
        Me.MainSplitter.Panel2MinSize = 150
        Me.MainSplitter.Size = New System.Drawing.Size(631, 308)
        Me.MainSplitter.SplitterDistance = 154
        Me.MainSplitter.TabIndex = 8
        'FileList
        Me.FileList.AllowDrop = True
        Me.FileList.CheckBoxes = True
        Me.FileList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnName, Me.ColumnDuration, Me.ColumnBitrate, Me.ColumnFormat, Me.ColumnSize})
        Me.FileList.ContextMenuStrip = Me.FileListMenu
        Me.FileList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileList.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileList.FullRowSelect = True
        Me.FileList.GridLines = True
        Me.FileList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.FileList.HideSelection = False
        Me.FileList.Location = New System.Drawing.Point(0, 0)
        Me.FileList.MultiSelect = False
        Me.FileList.Name = "ListView1"
        Me.FileList.Size = New System.Drawing.Size(631, 154)
        Me.FileList.TabIndex = 2
        Me.FileList.UseCompatibleStateImageBehavior = False
        Me.FileList.View = System.Windows.Forms.View.Details
        'ColumnName
        Me.ColumnName.Text = "Title"
        Me.ColumnName.Width = 221
        'ColumnDuration
        Me.ColumnDuration.Text = "Duration"
        Me.ColumnDuration.Width = 58
        'ColumnBitrate
        Me.ColumnBitrate.Text = "Bitrate"
        'ColumnFormat
        Me.ColumnFormat.Text = "Format"
        Me.ColumnFormat.Width = 163
        'ColumnSize
        Me.ColumnSize.Text = "Size"
        Me.ColumnSize.Width = 98
        'MainLayout
        Me.MainLayout.ColumnCount = 1
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainLayout.Controls.Add(Me.ContentPanel, 0, 1)
        Me.MainLayout.Controls.Add(Me.MainToolStrip, 0, 0)
        Me.MainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayout.Location = New System.Drawing.Point(0, 0)
        Me.MainLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.MainLayout.Name = "MainTableLayout"
        Me.MainLayout.RowCount = 2
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 15.89404!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 84.10596!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainLayout.Size = New System.Drawing.Size(631, 150)
        Me.MainLayout.TabIndex = 0
        'ContentPanel
        Me.ContentPanel.BackColor = System.Drawing.Color.White
        Me.ContentPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ContentPanel.Controls.Add(Me.ScrollBar)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 23)
        Me.ContentPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.ContentPanel.Name = "PictureboxPanel"
        Me.ContentPanel.Size = New System.Drawing.Size(631, 127)
        Me.ContentPanel.TabIndex = 2
        'ScrollBar
        Me.ScrollBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ScrollBar.LargeChange = 101
        Me.ScrollBar.Location = New System.Drawing.Point(0, 109)
        Me.ScrollBar.Name = "PictureboxHscroll"
        Me.ScrollBar.Size = New System.Drawing.Size(631, 18)
        Me.ScrollBar.SmallChange = 100
        Me.ScrollBar.TabIndex = 0
        'MainToolStrip
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZoomMaxButton, Me.CheckAllButton, Me.UncheckAllButton, Me.EditTagButton, Me.ToolbarSeparator, Me.SetStartButton, Me.SetEndButton, Me.SeparatorOptions, Me.PlayButton, Me.StopButton, Me.StopAllButton, Me.ImportSeparator, Me.InfoLabel, Me.LabelProgress, Me.IdleImageLabel, Me.ComboFormat})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "ToolStrip1"
        Me.MainToolStrip.Size = New System.Drawing.Size(631, 23)
        Me.MainToolStrip.TabIndex = 0
        Me.MainToolStrip.Text = "ToolStrip1"
        'ZoomMaxButton
        Me.ZoomMaxButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomMaxButton.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ZoomMaxButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZoomMaxButton.Name = "ToolStripButton1"
        Me.ZoomMaxButton.Size = New System.Drawing.Size(23, 20)
        Me.ZoomMaxButton.ToolTipText = "Gray scale"
        'CheckAllButton
        Me.CheckAllButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CheckAllButton.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.CheckAllButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CheckAllButton.Name = "ToolStripButton2"
        Me.CheckAllButton.Size = New System.Drawing.Size(23, 20)
        Me.CheckAllButton.ToolTipText = "Ambercolor"
        'UncheckAllButton
        Me.UncheckAllButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.UncheckAllButton.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.UncheckAllButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.UncheckAllButton.Name = "ToolStripButton3"
        Me.UncheckAllButton.Size = New System.Drawing.Size(23, 20)
        Me.UncheckAllButton.ToolTipText = "Blue scale"
        'EditTagButton
        Me.EditTagButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.EditTagButton.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.EditTagButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EditTagButton.Name = "ToolStripButton4"
        Me.EditTagButton.Size = New System.Drawing.Size(23, 20)
        Me.EditTagButton.ToolTipText = "Purple scale"
        'ToolbarSeparator
        Me.ToolbarSeparator.Name = "ToolStripSeparator3"
        Me.ToolbarSeparator.Size = New System.Drawing.Size(6, 23)
        'SetStartButton
        Me.SetStartButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SetStartButton.Enabled = False
        Me.SetStartButton.Image = CType(resources.GetObject("btn_play.Image"), System.Drawing.Image)
        Me.SetStartButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SetStartButton.Name = "btn_play"
        Me.SetStartButton.Size = New System.Drawing.Size(23, 20)
        Me.SetStartButton.Text = "Play"
        'SetEndButton
        Me.SetEndButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SetEndButton.Enabled = False
        Me.SetEndButton.Image = CType(resources.GetObject("btn_pause.Image"), System.Drawing.Image)
        Me.SetEndButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SetEndButton.Name = "btn_pause"
        Me.SetEndButton.Size = New System.Drawing.Size(23, 20)
        Me.SetEndButton.Text = "Pause"
        'SeparatorOptions
        Me.SeparatorOptions.Name = "ToolStripSeparator2"
        Me.SeparatorOptions.Size = New System.Drawing.Size(6, 23)
        'PlayButton
        Me.PlayButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PlayButton.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.PlayButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PlayButton.Name = "ToolStripButton5"
        Me.PlayButton.Size = New System.Drawing.Size(23, 20)
        Me.PlayButton.ToolTipText = "Add array"
        'StopButton
        Me.StopButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StopButton.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.StopButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.StopButton.Name = "ToolStripButton6"
        Me.StopButton.Size = New System.Drawing.Size(23, 20)
        Me.StopButton.ToolTipText = "Remove array"
        'StopAllButton
        Me.StopAllButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StopAllButton.Image = CType(resources.GetObject("ToolStripButton7.Image"), System.Drawing.Image)
        Me.StopAllButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.StopAllButton.Name = "ToolStripButton7"
        Me.StopAllButton.Size = New System.Drawing.Size(23, 20)
        Me.StopAllButton.Text = "More"
        'ImportSeparator
        Me.ImportSeparator.Name = "ToolStripSeparator1"
        Me.ImportSeparator.Size = New System.Drawing.Size(6, 23)
        'InfoLabel
        Me.InfoLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.InfoLabel.Name = "ToolStripLabel1"
        Me.InfoLabel.Size = New System.Drawing.Size(0, 20)
        'LabelProgress
        Me.LabelProgress.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.LabelProgress.Image = CType(resources.GetObject("ToolStripLabel2.Image"), System.Drawing.Image)
        Me.LabelProgress.Name = "ToolStripLabel2"
        Me.LabelProgress.Size = New System.Drawing.Size(16, 20)
        Me.LabelProgress.Visible = False
        'IdleImageLabel
        Me.IdleImageLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.IdleImageLabel.Image = CType(resources.GetObject("ToolStripLabel4.Image"), System.Drawing.Image)
        Me.IdleImageLabel.Name = "ToolStripLabel4"
        Me.IdleImageLabel.Size = New System.Drawing.Size(16, 20)
        Me.IdleImageLabel.Visible = False
        'ComboFormat
        Me.ComboFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFormat.Items.AddRange(New Object() {"Gray scale", "Ambercolor", "Blue scale", "Purple scale", "Fliped cover", "Remove cover"})
        Me.ComboFormat.Margin = New System.Windows.Forms.Padding(1, 1, 1, 2)
        Me.ComboFormat.Name = "cmbdirs"
        Me.ComboFormat.Padding = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.ComboFormat.Size = New System.Drawing.Size(75, 20)
        'CoverMenu
        Me.CoverMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RecentMenuItem, Me.FirstSeparator, Me.AddImageMenuItem, Me.ChangeImageMenuItem, Me.SecondSeparator, Me.AdvancedEditsMenuItem})
        Me.CoverMenu.Name = "ContextMenuForCover"
        Me.CoverMenu.Size = New System.Drawing.Size(181, 104)
        'RecentMenuItem
        Me.RecentMenuItem.Name = "ToolStripMenuItem3"
        Me.RecentMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.RecentMenuItem.Text = "Remove cover"
        'FirstSeparator
        Me.FirstSeparator.Name = "ToolStripSeparator4"
        Me.FirstSeparator.Size = New System.Drawing.Size(177, 6)
        'AddImageMenuItem
        Me.AddImageMenuItem.Image = CType(resources.GetObject("ToolStripMenuItem5.Image"), System.Drawing.Image)
        Me.AddImageMenuItem.Name = "ToolStripMenuItem5"
        Me.AddImageMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F10
        Me.AddImageMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.AddImageMenuItem.Text = "Add image"
        'ChangeImageMenuItem
        Me.ChangeImageMenuItem.Image = CType(resources.GetObject("ToolStripMenuItem4.Image"), System.Drawing.Image)
        Me.ChangeImageMenuItem.Name = "ToolStripMenuItem4"
        Me.ChangeImageMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F11
        Me.ChangeImageMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ChangeImageMenuItem.Text = "Change image"
        'SecondSeparator
        Me.SecondSeparator.Name = "ToolStripSeparator5"
        Me.SecondSeparator.Size = New System.Drawing.Size(177, 6)
        'AdvancedEditsMenuItem
        Me.AdvancedEditsMenuItem.Name = "ToolStripMenuItem6"
        Me.AdvancedEditsMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.AdvancedEditsMenuItem.Text = "Advanced edits"
        'OpenDialog
        Me.OpenDialog.FileName = "OpenFileDialog1"
        'ButtonStrip
        Me.ButtonStrip.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonStrip.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ButtonStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BrowseButton, Me.ButtonConvert, Me.ButtonStop, Me.ClearListButton, Me.ThirdSeparator, Me.OptionsButton, Me.ButtonCancel, Me.FourthSeparator, Me.ConvertSelectedButton, Me.FifthSeparator, Me.ExitButton})
        Me.ButtonStrip.Location = New System.Drawing.Point(0, 24)
        Me.ButtonStrip.Name = "ToolStrip2"
        Me.ButtonStrip.Size = New System.Drawing.Size(631, 54)
        Me.ButtonStrip.TabIndex = 5
        Me.ButtonStrip.Text = "ToolStrip2"
        'BrowseButton
        Me.BrowseButton.CheckOnClick = True
        Me.BrowseButton.Image = CType(resources.GetObject("btn_add.Image"), System.Drawing.Image)
        Me.BrowseButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BrowseButton.Name = "btn_add"
        Me.BrowseButton.Size = New System.Drawing.Size(54, 51)
        Me.BrowseButton.Text = "&Add"
        Me.BrowseButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BrowseButton.ToolTipText = "Add files"
        'ButtonConvert
        Me.ButtonConvert.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuFile, Me.SeparatorFile, Me.MenuOpen, Me.MenuSaveAs, Me.MenuFormat3, Me.MenuFormat4, Me.MenuFormat5})
        Me.ButtonConvert.Image = CType(resources.GetObject("btnremove.Image"), System.Drawing.Image)
        Me.ButtonConvert.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonConvert.Name = "btnremove"
        Me.ButtonConvert.Size = New System.Drawing.Size(48, 51)
        Me.ButtonConvert.Tag = "&Remove"
        Me.ButtonConvert.Text = "&Remove"
        Me.ButtonConvert.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        'MenuFile
        Me.MenuFile.Name = "removeall"
        Me.MenuFile.Size = New System.Drawing.Size(340, 22)
        Me.MenuFile.Text = "Remove all files"
        'SeparatorFile
        Me.SeparatorFile.Name = "ToolStripSeparator8"
        Me.SeparatorFile.Size = New System.Drawing.Size(337, 6)
        'MenuOpen
        Me.MenuOpen.Enabled = False
        Me.MenuOpen.Name = "removebornencds"
        Me.MenuOpen.Size = New System.Drawing.Size(340, 22)
        Me.MenuOpen.Text = "Remove all files which are born encoded from an audio CD"
        'MenuSaveAs
        Me.MenuSaveAs.Name = "removebornebks"
        Me.MenuSaveAs.Size = New System.Drawing.Size(340, 22)
        Me.MenuSaveAs.Text = "Blue scale"
        'MenuFormat3
        Me.MenuFormat3.Name = "removeallduration"
        Me.MenuFormat3.Size = New System.Drawing.Size(340, 22)
        Me.MenuFormat3.Text = "Purple scale"
        'MenuFormat4
        Me.MenuFormat4.Name = "removelongerthan"
        Me.MenuFormat4.Size = New System.Drawing.Size(340, 22)
        Me.MenuFormat4.Text = "Fliped cover"
        'MenuFormat5
        Me.MenuFormat5.Name = "removeshorterthan"
        Me.MenuFormat5.Size = New System.Drawing.Size(340, 22)
        Me.MenuFormat5.Text = "Remove cover"
        'ButtonStop
        Me.ButtonStop.Image = CType(resources.GetObject("ToolStripSeparator7.Image"), System.Drawing.Image)
        Me.ButtonStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonStop.Name = "ToolStripSeparator7"
        Me.ButtonStop.Size = New System.Drawing.Size(47, 51)
        Me.ButtonStop.Text = "&Open"
        Me.ButtonStop.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonStop.Visible = False
        'ClearListButton
        Me.ClearListButton.Image = CType(resources.GetObject("btnopenfile.Image"), System.Drawing.Image)
        Me.ClearListButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ClearListButton.Name = "btnopenfile"
        Me.ClearListButton.Size = New System.Drawing.Size(55, 51)
        Me.ClearListButton.Text = "&Open file"
        Me.ClearListButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        'ThirdSeparator
        Me.ThirdSeparator.Name = "ToolStripSeparator6"
        Me.ThirdSeparator.Size = New System.Drawing.Size(6, 54)
        'OptionsButton
        Me.OptionsButton.Image = CType(resources.GetObject("btn_moveup.Image"), System.Drawing.Image)
        Me.OptionsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OptionsButton.Name = "btn_moveup"
        Me.OptionsButton.Size = New System.Drawing.Size(70, 51)
        Me.OptionsButton.Text = "Move up"
        Me.OptionsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        'ButtonCancel
        Me.ButtonCancel.Image = CType(resources.GetObject("btn_movedow.Image"), System.Drawing.Image)
        Me.ButtonCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonCancel.Name = "btn_movedow"
        Me.ButtonCancel.Size = New System.Drawing.Size(59, 51)
        Me.ButtonCancel.Text = "Mve down"
        Me.ButtonCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonCancel.ToolTipText = "Move down"
        'FourthSeparator
        Me.FourthSeparator.Name = "ToolStripButton8"
        Me.FourthSeparator.Size = New System.Drawing.Size(6, 54)
        'ConvertSelectedButton
        Me.ConvertSelectedButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ConvertSelectedButton.Image = CType(resources.GetObject("ToolStripButton9.Image"), System.Drawing.Image)
        Me.ConvertSelectedButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ConvertSelectedButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ConvertSelectedButton.Name = "ToolStripButton9"
        Me.ConvertSelectedButton.Size = New System.Drawing.Size(86, 51)
        Me.ConvertSelectedButton.Text = "Remove"
        Me.ConvertSelectedButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ConvertSelectedButton.ToolTipText = "Remove selected files"
        'FifthSeparator
        Me.FifthSeparator.Name = "ToolStripButton10"
        Me.FifthSeparator.Size = New System.Drawing.Size(6, 54)
        'ExitButton
        Me.ExitButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExitButton.Image = CType(resources.GetObject("ToolStripButton11.Image"), System.Drawing.Image)
        Me.ExitButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ExitButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExitButton.Name = "ToolStripButton11"
        Me.ExitButton.Size = New System.Drawing.Size(44, 51)
        Me.ExitButton.Text = "Clear"
        Me.ExitButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        'ImageListIcons
        Me.ImageListIcons.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListIcons.Images.SetKeyName(0, "imageres_75.ico")
        'MainMenu
        Me.MainMenu.BackgroundImage = AppResources.GetMenuBackground()
        Me.MainMenu.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenuItem, Me.EditOptionsMenuItem, Me.MenuPreferences, Me.LanguageItem})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MenuStrip1"
        Me.MainMenu.Size = New System.Drawing.Size(631, 24)
        Me.MainMenu.TabIndex = 7
        Me.MainMenu.Text = "MenuStrip1"
        'FileMenuItem
        Me.FileMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditMenuItem, Me.ViewMenuItem, Me.MenuLicense, Me.FileSeparator, Me.HelpMenuItem, Me.HelpSeparator, Me.ExitMenuItem})
        Me.FileMenuItem.Name = "openFiles"
        Me.FileMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileMenuItem.Text = "File"
        'EditMenuItem
        Me.EditMenuItem.Image = CType(resources.GetObject("FILE.Image"), System.Drawing.Image)
        Me.EditMenuItem.Name = "FILE"
        Me.EditMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.EditMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.EditMenuItem.Text = "New"
        'ViewMenuItem
        Me.ViewMenuItem.Enabled = False
        Me.ViewMenuItem.Image = CType(resources.GetObject("ToolStripMenuItem7.Image"), System.Drawing.Image)
        Me.ViewMenuItem.Name = "ToolStripMenuItem7"
        Me.ViewMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.ViewMenuItem.Text = "&Open"
        'MenuLicense
        Me.MenuLicense.Image = CType(resources.GetObject("ToolStripMenuItem8.Image"), System.Drawing.Image)
        Me.MenuLicense.Name = "ToolStripMenuItem8"
        Me.MenuLicense.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.MenuLicense.Size = New System.Drawing.Size(237, 22)
        Me.MenuLicense.Text = "&Remove"
        'FileSeparator
        Me.FileSeparator.Name = "xc"
        Me.FileSeparator.Size = New System.Drawing.Size(234, 6)
        'HelpMenuItem
        Me.HelpMenuItem.Image = CType(resources.GetObject("ToolStripMenuItem9.Image"), System.Drawing.Image)
        Me.HelpMenuItem.Name = "ToolStripMenuItem9"
        Me.HelpMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.HelpMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.HelpMenuItem.Text = "Add File or Music"
        'HelpSeparator
        Me.HelpSeparator.Name = "viewconsole"
        Me.HelpSeparator.Size = New System.Drawing.Size(234, 6)
        'ExitMenuItem
        Me.ExitMenuItem.Name = "ViewToolStripMenuItem"
        Me.ExitMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.ExitMenuItem.Text = "View"
        'EditOptionsMenuItem
        Me.EditOptionsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LicenseItem, Me.LicenseSeparator})
        Me.EditOptionsMenuItem.Name = "EditToolStripMenuItem"
        Me.EditOptionsMenuItem.Size = New System.Drawing.Size(71, 20)
        Me.EditOptionsMenuItem.Text = "Edit options"
        'LicenseItem
        Me.LicenseItem.Name = "ToolStripMenuItem42"
        Me.LicenseItem.Size = New System.Drawing.Size(176, 22)
        Me.LicenseItem.Text = "Batch edits parameters"
        'LicenseSeparator
        Me.LicenseSeparator.Name = "ToolStripMenuItem45"
        Me.LicenseSeparator.Size = New System.Drawing.Size(173, 6)
        'MenuPreferences
        Me.MenuPreferences.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuRecent, Me.SeparatorRecent, Me.MenuWebsite, Me.MenuDonate, Me.SeparatorDonate, Me.MenuHelp, Me.MenuUpdate, Me.MenuLanguage, Me.SeparatorLanguage, Me.MenuContents, Me.MenuSupport})
        Me.MenuPreferences.Name = "ToolStripMenuItem46"
        Me.MenuPreferences.Size = New System.Drawing.Size(54, 20)
        Me.MenuPreferences.Text = "Search"
        'MenuRecent
        Me.MenuRecent.Name = "a"
        Me.MenuRecent.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.MenuRecent.Size = New System.Drawing.Size(251, 22)
        Me.MenuRecent.Text = "Tag"
        'SeparatorRecent
        Me.SeparatorRecent.Name = "s"
        Me.SeparatorRecent.Size = New System.Drawing.Size(248, 6)
        'MenuWebsite
        Me.MenuWebsite.Name = "ToolStripMenuItem12"
        Me.MenuWebsite.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.MenuWebsite.Size = New System.Drawing.Size(251, 22)
        Me.MenuWebsite.Text = "Mve down"
        'MenuDonate
        Me.MenuDonate.Name = "ToolStripMenuItem13"
        Me.MenuDonate.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.MenuDonate.Size = New System.Drawing.Size(251, 22)
        Me.MenuDonate.Text = "Undo"
        'SeparatorDonate
        Me.SeparatorDonate.Name = "ToolStripMenuItem14"
        Me.SeparatorDonate.Size = New System.Drawing.Size(248, 6)
        'MenuHelp
        Me.MenuHelp.Image = CType(resources.GetObject("escape.Image"), System.Drawing.Image)
        Me.MenuHelp.Name = "escape"
        Me.MenuHelp.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.MenuHelp.Size = New System.Drawing.Size(251, 22)
        Me.MenuHelp.Text = "Pause"
        'MenuUpdate
        Me.MenuUpdate.Image = CType(resources.GetObject("ToolStripMenuItem15.Image"), System.Drawing.Image)
        Me.MenuUpdate.Name = "ToolStripMenuItem15"
        Me.MenuUpdate.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Space), System.Windows.Forms.Keys)
        Me.MenuUpdate.Size = New System.Drawing.Size(251, 22)
        Me.MenuUpdate.Text = "Stare"
        'MenuLanguage
        Me.MenuLanguage.Image = CType(resources.GetObject("ToolStripMenuItem16.Image"), System.Drawing.Image)
        Me.MenuLanguage.Name = "ToolStripMenuItem16"
        Me.MenuLanguage.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.MenuLanguage.Size = New System.Drawing.Size(251, 22)
        Me.MenuLanguage.Text = "Stope"
        'SeparatorLanguage
        Me.SeparatorLanguage.Name = "ToolStripSeparator11"
        Me.SeparatorLanguage.Size = New System.Drawing.Size(248, 6)
        'MenuContents
        Me.MenuContents.Enabled = False
        Me.MenuContents.Image = CType(resources.GetObject("ToolStripMenuItem21.Image"), System.Drawing.Image)
        Me.MenuContents.Name = "ToolStripMenuItem21"
        Me.MenuContents.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.MenuContents.Size = New System.Drawing.Size(251, 22)
        Me.MenuContents.Text = "New Window"
        'MenuSupport
        Me.MenuSupport.Enabled = False
        Me.MenuSupport.Image = CType(resources.GetObject("ToolStripMenuItem22.Image"), System.Drawing.Image)
        Me.MenuSupport.Name = "ToolStripMenuItem22"
        Me.MenuSupport.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.MenuSupport.Size = New System.Drawing.Size(251, 22)
        Me.MenuSupport.Text = "Empty windows"
        'LanguageItem
        Me.LanguageItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsItem, Me.OptionsSeparator, Me.ExportItem, Me.AboutMenuItem})
        Me.LanguageItem.Name = "Q"
        Me.LanguageItem.Size = New System.Drawing.Size(82, 20)
        Me.LanguageItem.Text = "Help"
        'OptionsItem
        Me.OptionsItem.Image = CType(resources.GetObject("ToolStripMenuItem26.Image"), System.Drawing.Image)
        Me.OptionsItem.Name = "ToolStripMenuItem26"
        Me.OptionsItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.OptionsItem.Size = New System.Drawing.Size(176, 22)
        Me.OptionsItem.Text = "Help me!"
        'OptionsSeparator
        Me.OptionsSeparator.Name = "OptionsSeparator"
        Me.OptionsSeparator.Size = New System.Drawing.Size(173, 6)
        'ExportItem
        Me.ExportItem.Name = "ToolStripMenuItem10"
        Me.ExportItem.Size = New System.Drawing.Size(176, 22)
        Me.ExportItem.Text = "CODEC"
        'AboutMenuItem
        Me.AboutMenuItem.Image = CType(resources.GetObject("Search_Return.Image"), System.Drawing.Image)
        Me.AboutMenuItem.Name = "Search_Return"
        Me.AboutMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.AboutMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.AboutMenuItem.Text = "Clear"
        'MainForm
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(631, 408)
        Me.Controls.Add(Me.MainSplitter)
        Me.Controls.Add(Me.ButtonStrip)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.MainMenu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MainMenu
        Me.MinimumSize = New System.Drawing.Size(647, 300)
        Me.Name = "main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Convert audio Free M4A files"
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.FileListMenu.ResumeLayout(False)
        Me.MainSplitter.Panel1.ResumeLayout(False)
        Me.MainSplitter.Panel2.ResumeLayout(False)
        Me.MainSplitter.ResumeLayout(False)
        Me.MainLayout.ResumeLayout(False)
        Me.MainLayout.PerformLayout()
        Me.ContentPanel.ResumeLayout(False)
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.CoverMenu.ResumeLayout(False)
        Me.ButtonStrip.ResumeLayout(False)
        Me.ButtonStrip.PerformLayout()
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
