Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Windows.Forms

#Region "StringLocalizationClass"
''' <summary>
''' Loads an interface text file into Lines and copies fixed lines onto the main form's controls.
''' </summary>
Module UiText
    ''' <summary>
    ''' Lines holds the loaded file one line per slot, counted from zero in file order. ApplyLabels
    ''' reads fixed slots, so LoadLines must run first, and the line order in the file decides which
    ''' control gets which text.
    ''' </summary>
    Public Lines() As String

    ''' <summary>
    ''' The parts of a unique output name: the dot before the extension, and the text around the
    ''' counter of a numbered variant.
    ''' </summary>
    Public Class OutputNameParts
        Public destPrefix As String = "."
        ''' <summary>
        ''' With these defaults, a counter of 2 placed between destEnd and destSuffix gives " (2)".
        ''' </summary>
        Public destEnd As String = " ("
        Public destSuffix As String = ")"
    End Class
    ''' <summary>
    ''' There is one shared instance with public fields, so a change made through OutputName is seen
    ''' by every reader.
    ''' </summary>
    Public OutputName As New OutputNameParts

    ''' <summary>
    ''' The path is joined by plain concatenation, and LoadLines appends the file name and a suffix
    ''' directly after it, so any separator has to come from the StringTable.rt text.
    ''' </summary>
    Friend LanguageDir As String = Application.StartupPath & StringTable.rt(-116411320)

    Public Sub LoadLines(ByVal fileName As String)
        Dim j As Integer
        ' fileName is passed without the suffix that StringTable.rt appends here.
        Dim str As String = LanguageDir & fileName & StringTable.rt(-116399545)
        ' Lines has 151 slots, so a file longer than 151 lines throws. Slots past the end of a
        ' shorter file stay Nothing.
        ReDim Lines(150)
        Dim fs1 As StreamReader = File.OpenText(str)
        ' The ReDim above clears every earlier entry, so a second call replaces all text. j
        ' restarts at slot zero.
        j = 0
        ' An empty file leaves every slot Nothing.
        While Not fs1.EndOfStream
            Lines(j) = fs1.ReadLine
            j = j + 1
        End While
        fs1.Close()
    End Sub

    ''' <summary>
    ''' Several slots are reused. For example, slot 10 labels both EditMenuItem and BrowseButton,
    ''' and slot 17 labels both MenuRecent and MenuClearRecent. Slots 0 to 8, 30 and 52 to 120 are
    ''' not read here.
    ''' </summary>
    Public Sub ApplyLabels()
        AppSettings.MainInstance.FileMenuItem.Text = Lines(9)
        AppSettings.MainInstance.EditMenuItem.Text = Lines(10)
        AppSettings.MainInstance.MenuLicense.Text = Lines(11)
        AppSettings.MainInstance.HelpMenuItem.Text = Lines(12)
        AppSettings.MainInstance.ExitMenuItem.Text = Lines(13)
        AppSettings.MainInstance.ViewMenuItem.Text = Lines(14)
        AppSettings.MainInstance.EditOptionsMenuItem.Text = Lines(15)
        AppSettings.MainInstance.MenuFormat4.Text = Lines(16)
        AppSettings.MainInstance.MenuRecent.Text = Lines(17)
        AppSettings.MainInstance.MenuPreferences.Text = Lines(18)
        AppSettings.MainInstance.MenuWebsite.Text = Lines(19)
        AppSettings.MainInstance.MenuDonate.Text = Lines(20)
        AppSettings.MainInstance.MenuHelp.Text = Lines(21)
        AppSettings.MainInstance.MenuUpdate.Text = Lines(22)
        AppSettings.MainInstance.MenuLanguage.Text = Lines(23)
        AppSettings.MainInstance.MenuContents.Text = Lines(24)
        AppSettings.MainInstance.MenuSupport.Text = Lines(25)
        AppSettings.MainInstance.LanguageItem.Text = Lines(26)
        AppSettings.MainInstance.OptionsItem.Text = Lines(27)
        AppSettings.MainInstance.BrowseButton.Text = Lines(10)
        AppSettings.MainInstance.OpenMenuItem.Text = Lines(12)
        AppSettings.MainInstance.ExportItem.Text = Lines(28)
        AppSettings.MainInstance.AboutMenuItem.Text = Lines(29)
        AppSettings.MainInstance.MenuFile.Text = Lines(31)
        AppSettings.MainInstance.MenuOpen.Text = Lines(32)
        AppSettings.MainInstance.MenuSaveAs.Text = Lines(33)
        AppSettings.MainInstance.SettingsMenuItem.Text = Lines(11)
        AppSettings.MainInstance.MenuFormat3.Text = Lines(34)
        AppSettings.MainInstance.LicenseItem.Text = Lines(35)
        AppSettings.MainInstance.MenuClearRecent.Text = Lines(17)
        AppSettings.MainInstance.MenuFormat5.Text = Lines(36)
        AppSettings.MainInstance.ClearListButton.Text = Lines(37)
        ' FileList must have at least five columns, or Columns(4) throws.
        AppSettings.MainInstance.FileList.Columns(0).Text = Lines(38)
        AppSettings.MainInstance.FileList.Columns(1).Text = Lines(39)
        AppSettings.MainInstance.FileList.Columns(2).Text = Lines(40)
        AppSettings.MainInstance.FileList.Columns(3).Text = Lines(41)
        AppSettings.MainInstance.FileList.Columns(4).Text = Lines(42)

        ' Slots 43 to 51 set tooltips rather than captions.
        AppSettings.MainInstance.ZoomMaxButton.ToolTipText = Lines(43)
        AppSettings.MainInstance.CheckAllButton.ToolTipText = Lines(44)
        AppSettings.MainInstance.UncheckAllButton.ToolTipText = Lines(45)
        AppSettings.MainInstance.EditTagButton.ToolTipText = Lines(46)
        AppSettings.MainInstance.SetStartButton.ToolTipText = Lines(47)
        AppSettings.MainInstance.SetEndButton.ToolTipText = Lines(48)
        AppSettings.MainInstance.PlayButton.ToolTipText = Lines(49)
        AppSettings.MainInstance.StopButton.ToolTipText = Lines(50)
        AppSettings.MainInstance.StopAllButton.ToolTipText = Lines(51)

        ' If the file has fewer than 123 lines, slots 121 and 122 are Nothing, and & treats them
        ' as empty strings, so only the joining text remains.
        AppSettings.ProductName = Lines(121) & StringTable.rt(-116410532) & Lines(122)
    End Sub
End Module
#End Region
