<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Parameters
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents button1 As System.Windows.Forms.Button
    Friend WithEvents tabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents pictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents label11 As System.Windows.Forms.Label
    Friend WithEvents comboFlac As System.Windows.Forms.ComboBox
    Friend WithEvents tabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents tabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents comboMp3Frequency As System.Windows.Forms.ComboBox
    Friend WithEvents comboMp3VbrQuality As System.Windows.Forms.ComboBox
    Friend WithEvents comboMp3Quality As System.Windows.Forms.ComboBox
    Friend WithEvents comboMp3MaxBitrate As System.Windows.Forms.ComboBox
    Friend WithEvents comboMp3Method As System.Windows.Forms.ComboBox
    Friend WithEvents chkWriteVbrHeader As System.Windows.Forms.CheckBox
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents label9 As System.Windows.Forms.Label
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents chkMp3Vbr As System.Windows.Forms.CheckBox
    Friend WithEvents comboMp3Channel As System.Windows.Forms.ComboBox
    Friend WithEvents comboMp3Bitrate As System.Windows.Forms.ComboBox
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents lamePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents tabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents checkBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents comboFormat As System.Windows.Forms.ComboBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents button3 As System.Windows.Forms.Button
    Friend WithEvents textBox1 As System.Windows.Forms.TextBox
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents tabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents pictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents groupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents comboOggBitrate As System.Windows.Forms.ComboBox
    Friend WithEvents label14 As System.Windows.Forms.Label
    Friend WithEvents comboOggChannel As System.Windows.Forms.ComboBox
    Friend WithEvents label13 As System.Windows.Forms.Label
    Friend WithEvents comboOggFrequency As System.Windows.Forms.ComboBox
    Friend WithEvents label12 As System.Windows.Forms.Label
    Friend WithEvents chkQualityOgg As System.Windows.Forms.CheckBox
    Friend WithEvents comboOggMaxVbr As System.Windows.Forms.ComboBox
    Friend WithEvents label16 As System.Windows.Forms.Label
    Friend WithEvents comboOggMinVbr As System.Windows.Forms.ComboBox
    Friend WithEvents label15 As System.Windows.Forms.Label
    Friend WithEvents chkVbrOgg As System.Windows.Forms.CheckBox
    Friend WithEvents comboOggQuality As System.Windows.Forms.ComboBox
    Friend WithEvents label17 As System.Windows.Forms.Label
    Friend WithEvents checkBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents checkBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents checkBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents checkBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents folderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents tabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents comboBox16 As System.Windows.Forms.ComboBox
    Friend WithEvents label38 As System.Windows.Forms.Label
    Friend WithEvents comboBox17 As System.Windows.Forms.ComboBox
    Friend WithEvents label39 As System.Windows.Forms.Label
    Friend WithEvents comboBox18 As System.Windows.Forms.ComboBox
    Friend WithEvents label40 As System.Windows.Forms.Label
    Friend WithEvents tabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents checkBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents comboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents label18 As System.Windows.Forms.Label
    Friend WithEvents button2 As System.Windows.Forms.Button
    Friend WithEvents textBox2 As System.Windows.Forms.TextBox
    Friend WithEvents label19 As System.Windows.Forms.Label
    Friend WithEvents tabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents checkBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents checkBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents checkBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents checkBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents comboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents comboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents comboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents comboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents comboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents checkBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents label20 As System.Windows.Forms.Label
    Friend WithEvents label21 As System.Windows.Forms.Label
    Friend WithEvents label22 As System.Windows.Forms.Label
    Friend WithEvents label23 As System.Windows.Forms.Label
    Friend WithEvents label24 As System.Windows.Forms.Label
    Friend WithEvents checkBox12 As System.Windows.Forms.CheckBox
    Friend WithEvents comboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents comboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents label25 As System.Windows.Forms.Label
    Friend WithEvents label26 As System.Windows.Forms.Label
    Friend WithEvents textBox3 As System.Windows.Forms.TextBox
    Friend WithEvents label27 As System.Windows.Forms.Label
    Friend WithEvents tabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents comboBitrateWma As System.Windows.Forms.ComboBox
    Friend WithEvents label28 As System.Windows.Forms.Label
    Friend WithEvents comboChanWma As System.Windows.Forms.ComboBox
    Friend WithEvents label29 As System.Windows.Forms.Label
    Friend WithEvents comboFreqWma As System.Windows.Forms.ComboBox
    Friend WithEvents label30 As System.Windows.Forms.Label
    Friend WithEvents tabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents groupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents comboBox9 As System.Windows.Forms.ComboBox
    Friend WithEvents label31 As System.Windows.Forms.Label
    Friend WithEvents checkBox13 As System.Windows.Forms.CheckBox
    Friend WithEvents groupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents comboBox10 As System.Windows.Forms.ComboBox
    Friend WithEvents label32 As System.Windows.Forms.Label
    Friend WithEvents comboBox11 As System.Windows.Forms.ComboBox
    Friend WithEvents label33 As System.Windows.Forms.Label
    Friend WithEvents checkBox14 As System.Windows.Forms.CheckBox
    Friend WithEvents comboBox12 As System.Windows.Forms.ComboBox
    Friend WithEvents label34 As System.Windows.Forms.Label
    Friend WithEvents comboBox13 As System.Windows.Forms.ComboBox
    Friend WithEvents label35 As System.Windows.Forms.Label
    Friend WithEvents comboBox14 As System.Windows.Forms.ComboBox
    Friend WithEvents label36 As System.Windows.Forms.Label
    Friend WithEvents pictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents optionsTab As System.Windows.Forms.TabPage
    Friend WithEvents logoBox As System.Windows.Forms.PictureBox
    Friend WithEvents folderLabel As System.Windows.Forms.Label
    Friend WithEvents comboBox15 As System.Windows.Forms.ComboBox
End Class
