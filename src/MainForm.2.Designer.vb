Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents StatusBar As StatusStrip
    Friend WithEvents StatusLabel As ToolStripStatusLabel
    Friend WithEvents ProgressLabel As ToolStripStatusLabel
    Friend WithEvents TimeLabel As ToolStripStatusLabel
    Friend WithEvents TrayMenu As ContextMenuStrip
    Friend WithEvents OpenMenuItem As ToolStripMenuItem
    Friend WithEvents MainSplitter As SplitContainer
    Friend WithEvents SettingsMenuItem As ToolStripMenuItem
    Friend WithEvents ListMenu As ContextMenuStrip
    Friend WithEvents RecentMenuItem As ToolStripMenuItem
    Friend WithEvents FirstSeparator As ToolStripSeparator
    Friend WithEvents ConvertMenuItem As ToolStripMenuItem
    Friend WithEvents RemoveMenuItem As ToolStripMenuItem
    Friend WithEvents SecondSeparator As ToolStripSeparator
    Friend WithEvents ClearMenuItem As ToolStripMenuItem
    Friend WithEvents FolderDialog As FolderBrowserDialog
    Friend WithEvents OpenDialog As OpenFileDialog
    Friend WithEvents MainLayout As TableLayoutPanel
    Friend WithEvents ContentPanel As Panel
    Friend WithEvents ScrollBar As HScrollBar
    Friend WithEvents MainToolStrip As ToolStrip
    Friend WithEvents PlayButton As ToolStripButton
    Friend WithEvents StopButton As ToolStripButton
    Friend WithEvents ToolbarSeparator As ToolStripSeparator
    Friend WithEvents AddButton As ToolStripButton
    Friend WithEvents DeleteButton As ToolStripButton
    Friend WithEvents NameColumn As ColumnHeader
    Friend WithEvents SizeColumn As ColumnHeader
    Friend WithEvents DurationColumn As ColumnHeader
    Friend WithEvents FormatColumn As ColumnHeader
    Friend WithEvents PathColumn As ColumnHeader
    Friend WithEvents BrowseButton As ToolStripButton
    Friend WithEvents ThirdSeparator As ToolStripSeparator
    Friend WithEvents ConvertButton As ToolStripButton
    Friend WithEvents FourthSeparator As ToolStripSeparator
    Friend WithEvents CancelButton As ToolStripButton
    Friend WithEvents FifthSeparator As ToolStripSeparator
    Friend WithEvents ExitButton As ToolStripButton
    Friend WithEvents ButtonStrip As ToolStrip
    Friend WithEvents MainMenu As MenuStrip
    Friend WithEvents FileMenuItem As ToolStripMenuItem
    Friend WithEvents EditMenuItem As ToolStripMenuItem
    Friend WithEvents ViewMenuItem As ToolStripMenuItem
    Friend WithEvents FileSeparator As ToolStripSeparator
    Friend WithEvents HelpMenuItem As ToolStripMenuItem
    Friend WithEvents HelpSeparator As ToolStripSeparator
    Friend WithEvents AboutItem As ToolStripMenuItem
    Friend WithEvents UpdateItem As ToolStripMenuItem
    Friend WithEvents LicenseItem As ToolStripMenuItem
    Friend WithEvents LicenseSeparator As ToolStripSeparator
    Friend WithEvents LanguageItem As ToolStripMenuItem
    Friend WithEvents OptionsItem As ToolStripMenuItem
    Friend WithEvents OptionsSeparator As ToolStripSeparator
    Friend WithEvents ExportItem As ToolStripMenuItem
    Friend WithEvents ImportItem As ToolStripMenuItem
    Friend WithEvents ImportSeparator As ToolStripSeparator
    Friend WithEvents InfoLabel As ToolStripLabel


End Class
