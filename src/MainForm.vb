Imports System.ComponentModel

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This is declared without WithEvents, so no Handles clause can bind to its events. Handlers
    ''' for it must be attached with AddHandler.
    ''' </summary>
    Public TabDraw As UserControl
#Region " Members "
    ''' <summary>
    ''' Private container that Dispose releases. It is the only field the code in Dispose touches,
    ''' so a component held only in some other field is not disposed by this method.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' These are WithEvents fields. Assigning a new instance moves every Handles-clause handler
    ''' from the old object to the new one. Assigning Nothing detaches those handlers.
    ''' </summary>
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' ContextMenuStrip1 and ContextTray are both ContextMenuStrip fields. A ContextMenuStrip
    ''' appears only when a control's ContextMenuStrip property points at it or when Show is called
    ''' on it.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LaunchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents RenameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextTray As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShowWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Despite its name, this field is typed ToolStripSeparator, as are ToolStripMenuItem1 to 4 and
    ''' 6 to 9. It only draws a dividing line and takes no checked state or displayed text the way a
    ''' menu item does.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseFreeDownloaderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' FolderBrowserDialog and the OpenFileDialog below return a DialogResult from ShowDialog.
    ''' SelectedPath or FileName holds a usable choice only when that result is OK, and FileNames
    ''' lists each chosen file when Multiselect is True.
    ''' </summary>
    Friend WithEvents FB As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' For an HScrollBar, scrolling by the user stops at Maximum minus LargeChange plus 1. With
    ''' Maximum 100 and LargeChange 10, dragging reaches at most 91, while code can still set Value
    ''' up to 100.
    ''' </summary>
    Friend WithEvents scrolldraw As System.Windows.Forms.HScrollBar
    Friend WithEvents ToolStripDraw As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbPlay As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents addFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents clearBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' ToolStrip1 and ToolStripDraw are both plain ToolStrip fields. A button's Click reaches its
    ''' Handles handler whichever strip holds it, because the event comes from the item, not the
    ''' strip.
    ''' </summary>
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopCaptureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenOutputDirectoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpusToTranslateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HomepageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' ToolStripDescription, ToolStripImage and ToolStripImageSave are ToolStripLabel fields.
    ''' Labels cannot be selected, so keyboard navigation through the strip skips them.
    ''' </summary>
    Friend WithEvents ToolStripDescription As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripImage As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbPause As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripImageSave As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbStop As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Its type comes from the xListView namespace, not System.Windows.Forms, so the events a
    ''' Handles clause can name on it are the ones that type declares.
    ''' </summary>
    Friend WithEvents ListViewFile As xListView.listViewx
    ''' <summary>
    ''' A ColumnHeader's place comes from its index in the owning list's Columns collection and from
    ''' its DisplayIndex, not from the number in the field name. ColumnHeader1 need not be the first
    ''' column.
    ''' </summary>
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' On a ToolStripSplitButton, clicking the main face raises ButtonClick while the arrow opens
    ''' DropDownItems. Menu items placed in that drop-down report a choice through their own Click
    ''' events.
    ''' </summary>
    Friend WithEvents SaveBtn As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents SameFormatAsOriginalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Mp3RecompressToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WavToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FlacToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OggToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents paramBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents CancelBtn As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' A ToolStripComboBox reports SelectedIndex -1 when no entry is selected, so code reading the
    ''' choice has to handle that case before indexing Items.
    ''' </summary>
    Friend WithEvents ToolStripComboFormat As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripStartMark As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripEndMark As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ActionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PauseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SetStartToCurrentCursorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetEndToCurrentCursorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectAllToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnSelectAllToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A System.Windows.Forms.Timer raises Tick on the UI thread through the message loop, so its
    ''' handler can update controls directly. Ticks begin only after Enabled is set True or Start is
    ''' called, and they are delayed while that thread is busy.
    ''' </summary>
    Friend WithEvents TmrNextConversion As System.Windows.Forms.Timer
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' An ImageList keeps every image at one ImageSize and color depth, so each image is scaled to
    ''' that size when it is added.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents SetModifyTagToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SetModifyTagToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WmaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This array is Nothing until one is assigned, so it must not be indexed before then.
    ''' </summary>
    Public ProgressBars() As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' The controls here belong to the thread that created the form. Code running on this thread
    ''' has to reach them through Invoke or BeginInvoke rather than touching them directly.
    ''' </summary>
    Private _workerThread As System.Threading.Thread
    ''' <summary>
    ''' Boolean fields start False without an initializer, so _isWorking and _isStopping begin False
    ''' just as the explicitly initialized flags below do.
    ''' </summary>
    Private _isWorking As Boolean

    ''' <summary>
    ''' Stays Nothing until an instance is assigned, so its members cannot be used before then.
    ''' </summary>
    Private _conversionJob As ConversionJob
    Private _isStopping As Boolean
    ''' <summary>
    ''' This flag is Public, unlike the other state flags, so code outside this class can read or
    ''' change it. The explicit False matches the default.
    ''' </summary>
    Public mIsConverting As Boolean = False
    Private _cancelRequested As Boolean = False

    ''' <summary>
    ''' Starts at 0. Integer arithmetic in Visual Basic is overflow-checked by default, so adding 1
    ''' at Integer.MaxValue, 2147483647, throws OverflowException instead of wrapping.
    ''' </summary>
    Private _currentIndex As Integer = 0
    Private _isSingleConversion As Boolean = False
    Private _isDirty As Boolean = False

#End Region
    ''' <summary>
    ''' InitializeComponent must run before any control field is used. Until it runs, every
    ''' WithEvents control field here is Nothing.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Die Bereinigungen ausführen, die für das Objekt erforderlich sind.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally ensures MyBase.Dispose runs even if disposing the component container
        ' throws, so the form's window handle and child controls are always released.
        Try
            ' When disposing is False, the call comes from the finalizer. Other managed objects
            ' may already be finalized then, so only the base class cleanup runs.
            If disposing Then
                ' The container may be Nothing, so it is checked first. Disposing it disposes
                ' every component that was added to it, such as the timer and image list.
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            ' Passing disposing through unchanged lets the base class make the same
            ' managed-or-finalizer-only choice as the check above.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
