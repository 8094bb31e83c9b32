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

    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents GeneralTab As System.Windows.Forms.TabPage
    Friend WithEvents LogoPicture As System.Windows.Forms.PictureBox
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents comboFlac As System.Windows.Forms.ComboBox
    Friend WithEvents BitrateTab As System.Windows.Forms.TabPage
    Friend WithEvents ChannelsTab As System.Windows.Forms.TabPage
    Friend WithEvents BitrateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SampleRateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ChannelsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents QualityComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents comboMp3Method As System.Windows.Forms.ComboBox
    Friend WithEvents chkWriteVbrHeader As System.Windows.Forms.CheckBox
    Friend WithEvents BitrateLabel As System.Windows.Forms.Label
    Friend WithEvents SampleRateLabel As System.Windows.Forms.Label
    Friend WithEvents ChannelsLabel As System.Windows.Forms.Label
    Friend WithEvents QualityLabel As System.Windows.Forms.Label
    Friend WithEvents CodecLabel As System.Windows.Forms.Label
    Friend WithEvents chkMp3Vbr As System.Windows.Forms.CheckBox
    Friend WithEvents comboMp3Channel As System.Windows.Forms.ComboBox
    Friend WithEvents comboMp3Bitrate As System.Windows.Forms.ComboBox
    Friend WithEvents VbrModeLabel As System.Windows.Forms.Label
    Friend WithEvents ThreadCountLabel As System.Windows.Forms.Label
    Friend WithEvents lamePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OutputPathLabel As System.Windows.Forms.Label
    Friend WithEvents AdvancedTab As System.Windows.Forms.TabPage
    Friend WithEvents chkSourceFolder As System.Windows.Forms.CheckBox
    Friend WithEvents comboFormat As System.Windows.Forms.ComboBox
    Friend WithEvents DitherLabel As System.Windows.Forms.Label
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents outputFolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label
    Friend WithEvents SettingsTabControl As System.Windows.Forms.TabControl
    Friend WithEvents PreviewPicture As System.Windows.Forms.PictureBox
    Friend WithEvents OutputGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents EncoderGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ProfileComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ProfileLabel As System.Windows.Forms.Label
    Friend WithEvents ChannelMapComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ChannelMapLabel As System.Windows.Forms.Label
    Friend WithEvents GainComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents GainLabel As System.Windows.Forms.Label
    Friend WithEvents MonoMixCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ResamplerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ResamplerLabel As System.Windows.Forms.Label
    Friend WithEvents DepthComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DepthLabel As System.Windows.Forms.Label
    Friend WithEvents chkVbrOgg As System.Windows.Forms.CheckBox
    Friend WithEvents ContainerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ContainerLabel As System.Windows.Forms.Label
    Friend WithEvents chkOriginal As System.Windows.Forms.CheckBox
    Friend WithEvents chkCopyright As System.Windows.Forms.CheckBox
    Friend WithEvents chkCrc As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrivate As System.Windows.Forms.CheckBox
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
    Friend WithEvents labelQuality As System.Windows.Forms.Label
    Friend WithEvents comboQuality As System.Windows.Forms.ComboBox
End Class
