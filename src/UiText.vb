Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Windows.Forms

#Region "StringLocalizationClass"
''' <summary>
''' Loads an interface text file into Lines and copies fixed lines onto the main form's controls.
''' </summary>
Module UiText
    Public Lines() As String

    Private LanguageDir As String = Application.StartupPath & StringTable.rt(-116411320)

    Public Sub LoadLines(ByVal fileName As String)
        Dim j As Integer
        Dim str As String = LanguageDir & fileName & StringTable.rt(-116399545)
        ' Lines has 151 slots, so a file longer than 151 lines throws. Slots past the end of a
        ' shorter file stay Nothing.
        ReDim Lines(150)
        Dim fs1 As StreamReader = File.OpenText(str)
        j = 0
        While Not fs1.EndOfStream
            Lines(j) = fs1.ReadLine
            j = j + 1
        End While
    End Sub

    Public Sub ApplyLabels()
        Form1.TextItem1.Text = Lines(9)
        Form1.TextItem2.Text = Lines(10)
        Form1.TextItem3.Text = Lines(11)
        Form1.TextItem4.Text = Lines(12)
        Form1.TextItem5.Text = Lines(13)
        Form1.TextItem6.Text = Lines(14)
        Form1.TextItem7.Text = Lines(15)
        Form1.TextItem8.Text = Lines(16)
        Form1.TextItem9.Text = Lines(17)
        Form1.TextItem10.Text = Lines(18)
        Form1.TextItem11.Text = Lines(19)
        Form1.TextItem12.Text = Lines(20)
        Form1.TextItem13.Text = Lines(21)
        Form1.TextItem14.Text = Lines(22)
        Form1.TextItem15.Text = Lines(23)
        Form1.TextItem16.Text = Lines(24)
        Form1.TextItem17.Text = Lines(25)
        Form1.TextItem18.Text = Lines(26)
        Form1.TextItem19.Text = Lines(27)
        Form1.TextItem20.Text = Lines(10)
        Form1.TextItem21.Text = Lines(12)
        Form1.TextItem22.Text = Lines(28)
        Form1.TextItem23.Text = Lines(29)
        Form1.TextItem24.Text = Lines(31)
        Form1.TextItem25.Text = Lines(32)
        Form1.TextItem26.Text = Lines(33)
        Form1.TextItem27.Text = Lines(11)
        Form1.TextItem28.Text = Lines(34)
        Form1.TextItem29.Text = Lines(35)
        Form1.TextItem30.Text = Lines(17)
        Form1.TextItem31.Text = Lines(36)
        Form1.TextItem32.Text = Lines(37)
        DirectCast(Form1.lvQueueStatus, ListView).Columns(0).Text = Lines(38)
        DirectCast(Form1.lvQueueStatus, ListView).Columns(1).Text = Lines(39)
        DirectCast(Form1.lvQueueStatus, ListView).Columns(2).Text = Lines(40)
        DirectCast(Form1.lvQueueStatus, ListView).Columns(3).Text = Lines(41)
        DirectCast(Form1.lvQueueStatus, ListView).Columns(4).Text = Lines(42)

        Form1.ToolButton1.ToolTipText = Lines(43)
        Form1.ToolButton2.ToolTipText = Lines(44)
        Form1.ToolButton3.ToolTipText = Lines(45)
        Form1.ToolButton4.ToolTipText = Lines(46)
        Form1.ToolButton5.ToolTipText = Lines(47)
        Form1.ToolButton6.ToolTipText = Lines(48)
        Form1.ToolButton7.ToolTipText = Lines(49)
        Form1.ToolButton8.ToolTipText = Lines(50)
        Form1.ToolButton9.ToolTipText = Lines(51)

        AppSettings.ProductName = Lines(121) & StringTable.rt(-116410532) & Lines(122)
    End Sub
End Module
#End Region
