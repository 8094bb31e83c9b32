' Declares, as Friend WithEvents fields of a Form, the controls of a dialog: five tab pages,
' twenty combo boxes, twenty-two caption labels, nine check boxes, two text boxes, two group
' boxes, a button, a picture box and a folder browser dialog. Being Friend, the fields can be read
' and set by any code in the same assembly. Being WithEvents, they let methods of this class
' handle their events through a Handles clause, and reassigning a field moves those handlers to
' the new control. Each field holds Nothing until it is assigned, so code that reads one must run
' only after the controls are created.
Partial Public Class Parameters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A FolderBrowserDialog is not placed on the form. ShowDialog returns a DialogResult, and
    ''' SelectedPath holds the chosen folder only when that result is OK.
    ''' </summary>
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    ''' <summary>
    ''' The order of these declarations does not decide which tab holds a control. Only adding a
    ''' control to a page's Controls collection does that.
    ''' </summary>
    Friend WithEvents SettingsTab1 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' A ComboBox reports SelectedIndex as -1 and SelectedItem as Nothing while no entry is chosen,
    ''' so readers of any choice box should handle that case.
    ''' </summary>
    Friend WithEvents ChoiceBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel1 As System.Windows.Forms.Label
    Friend WithEvents ChoiceBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel2 As System.Windows.Forms.Label
    Friend WithEvents ChoiceBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel3 As System.Windows.Forms.Label
    Friend WithEvents SettingsTab2 As System.Windows.Forms.TabPage
    Friend WithEvents OptionCheck1 As System.Windows.Forms.CheckBox
    Friend WithEvents ChoiceBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel4 As System.Windows.Forms.Label
    Friend WithEvents ActionButton As System.Windows.Forms.Button
    ''' <summary>
    ''' TextBox.Text is always a string, so any numeric value typed here needs parsing and a check
    ''' for empty or invalid input.
    ''' </summary>
    Friend WithEvents ValueBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CaptionLabel5 As System.Windows.Forms.Label
    Friend WithEvents SettingsTab3 As System.Windows.Forms.TabPage
    Friend WithEvents OptionCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents OptionCheck3 As System.Windows.Forms.CheckBox
    Friend WithEvents OptionCheck4 As System.Windows.Forms.CheckBox
    Friend WithEvents OptionCheck5 As System.Windows.Forms.CheckBox
    Friend WithEvents ChoiceBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ChoiceBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ChoiceBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents ChoiceBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents ChoiceBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents OptionCheck6 As System.Windows.Forms.CheckBox
    Friend WithEvents CaptionLabel6 As System.Windows.Forms.Label
    Friend WithEvents CaptionLabel7 As System.Windows.Forms.Label
    Friend WithEvents CaptionLabel8 As System.Windows.Forms.Label
    Friend WithEvents CaptionLabel9 As System.Windows.Forms.Label
    Friend WithEvents CaptionLabel10 As System.Windows.Forms.Label
    Friend WithEvents OptionCheck7 As System.Windows.Forms.CheckBox
    Friend WithEvents ChoiceBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents ChoiceBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel11 As System.Windows.Forms.Label
    Friend WithEvents CaptionLabel12 As System.Windows.Forms.Label
    Friend WithEvents ValueBox2 As System.Windows.Forms.TextBox
    Friend WithEvents CaptionLabel13 As System.Windows.Forms.Label
    Friend WithEvents SettingsTab4 As System.Windows.Forms.TabPage
    Friend WithEvents ChoiceBox12 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel14 As System.Windows.Forms.Label
    Friend WithEvents ChoiceBox13 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel15 As System.Windows.Forms.Label
    Friend WithEvents ChoiceBox14 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel16 As System.Windows.Forms.Label
    Friend WithEvents SettingsTab5 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Check boxes inside a GroupBox stay independent of one another. Only radio buttons become
    ''' mutually exclusive within a group.
    ''' </summary>
    Friend WithEvents OptionGroup1 As System.Windows.Forms.GroupBox
    Friend WithEvents ChoiceBox15 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel17 As System.Windows.Forms.Label
    Friend WithEvents OptionCheck8 As System.Windows.Forms.CheckBox
    Friend WithEvents OptionGroup2 As System.Windows.Forms.GroupBox
    Friend WithEvents ChoiceBox16 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel18 As System.Windows.Forms.Label
    Friend WithEvents ChoiceBox17 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel19 As System.Windows.Forms.Label
    Friend WithEvents OptionCheck9 As System.Windows.Forms.CheckBox
    Friend WithEvents ChoiceBox18 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel20 As System.Windows.Forms.Label
    Friend WithEvents ChoiceBox19 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel21 As System.Windows.Forms.Label
    Friend WithEvents ChoiceBox20 As System.Windows.Forms.ComboBox
    Friend WithEvents CaptionLabel22 As System.Windows.Forms.Label
    ''' <summary>
    ''' The type uses the short name PictureBox instead of the full System.Windows.Forms name, so it
    ''' must resolve through an imported namespace.
    ''' </summary>
    Friend WithEvents PreviewPicture2 As PictureBox
End Class
