Partial Class Parameters
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Parameters))
        Me.StartButton = New System.Windows.Forms.Button()
        Me.GeneralTab = New System.Windows.Forms.TabPage()
        Me.LogoPicture = New System.Windows.Forms.PictureBox()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.comboFlac = New System.Windows.Forms.ComboBox()
        Me.BitrateTab = New System.Windows.Forms.TabPage()
        Me.OutputGroupBox = New System.Windows.Forms.GroupBox()
        Me.ContainerComboBox = New System.Windows.Forms.ComboBox()
        Me.ContainerLabel = New System.Windows.Forms.Label()
        Me.MonoMixCheckBox = New System.Windows.Forms.CheckBox()
        Me.EncoderGroupBox = New System.Windows.Forms.GroupBox()
        Me.ResamplerComboBox = New System.Windows.Forms.ComboBox()
        Me.ResamplerLabel = New System.Windows.Forms.Label()
        Me.DepthComboBox = New System.Windows.Forms.ComboBox()
        Me.DepthLabel = New System.Windows.Forms.Label()
        Me.chkVbrOgg = New System.Windows.Forms.CheckBox()
        Me.ProfileComboBox = New System.Windows.Forms.ComboBox()
        Me.ProfileLabel = New System.Windows.Forms.Label()
        Me.ChannelMapComboBox = New System.Windows.Forms.ComboBox()
        Me.ChannelMapLabel = New System.Windows.Forms.Label()
        Me.GainComboBox = New System.Windows.Forms.ComboBox()
        Me.GainLabel = New System.Windows.Forms.Label()
        Me.PreviewPicture = New System.Windows.Forms.PictureBox()
        Me.ChannelsTab = New System.Windows.Forms.TabPage()
        Me.chkOriginal = New System.Windows.Forms.CheckBox()
        Me.chkCopyright = New System.Windows.Forms.CheckBox()
        Me.chkCrc = New System.Windows.Forms.CheckBox()
        Me.chkPrivate = New System.Windows.Forms.CheckBox()
        Me.BitrateComboBox = New System.Windows.Forms.ComboBox()
        Me.SampleRateComboBox = New System.Windows.Forms.ComboBox()
        Me.ChannelsComboBox = New System.Windows.Forms.ComboBox()
        Me.QualityComboBox = New System.Windows.Forms.ComboBox()
        Me.comboMp3Method = New System.Windows.Forms.ComboBox()
        Me.chkWriteVbrHeader = New System.Windows.Forms.CheckBox()
        Me.BitrateLabel = New System.Windows.Forms.Label()
        Me.SampleRateLabel = New System.Windows.Forms.Label()
        Me.ChannelsLabel = New System.Windows.Forms.Label()
        Me.QualityLabel = New System.Windows.Forms.Label()
        Me.CodecLabel = New System.Windows.Forms.Label()
        Me.chkMp3Vbr = New System.Windows.Forms.CheckBox()
        Me.comboMp3Channel = New System.Windows.Forms.ComboBox()
        Me.comboMp3Bitrate = New System.Windows.Forms.ComboBox()
        Me.VbrModeLabel = New System.Windows.Forms.Label()
        Me.ThreadCountLabel = New System.Windows.Forms.Label()
        Me.lamePathTextBox = New System.Windows.Forms.TextBox()
        Me.OutputPathLabel = New System.Windows.Forms.Label()
        Me.AdvancedTab = New System.Windows.Forms.TabPage()
        Me.chkSourceFolder = New System.Windows.Forms.CheckBox()
        Me.comboFormat = New System.Windows.Forms.ComboBox()
        Me.DitherLabel = New System.Windows.Forms.Label()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.outputFolderTextBox = New System.Windows.Forms.TextBox()
        Me.FileNameLabel = New System.Windows.Forms.Label()
        Me.SettingsTabControl = New System.Windows.Forms.TabControl()
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.SettingsTab2 = New System.Windows.Forms.TabPage()
        Me.OptionCheck1 = New System.Windows.Forms.CheckBox()
        Me.ChoiceBox4 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel4 = New System.Windows.Forms.Label()
        Me.ActionButton = New System.Windows.Forms.Button()
        Me.ValueBox1 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel5 = New System.Windows.Forms.Label()
        Me.SettingsTab3 = New System.Windows.Forms.TabPage()
        Me.OptionCheck2 = New System.Windows.Forms.CheckBox()
        Me.OptionCheck3 = New System.Windows.Forms.CheckBox()
        Me.OptionCheck4 = New System.Windows.Forms.CheckBox()
        Me.OptionCheck5 = New System.Windows.Forms.CheckBox()
        Me.ChoiceBox5 = New System.Windows.Forms.ComboBox()
        Me.ChoiceBox6 = New System.Windows.Forms.ComboBox()
        Me.ChoiceBox7 = New System.Windows.Forms.ComboBox()
        Me.ChoiceBox8 = New System.Windows.Forms.ComboBox()
        Me.ChoiceBox9 = New System.Windows.Forms.ComboBox()
        Me.OptionCheck6 = New System.Windows.Forms.CheckBox()
        Me.CaptionLabel6 = New System.Windows.Forms.Label()
        Me.CaptionLabel7 = New System.Windows.Forms.Label()
        Me.CaptionLabel8 = New System.Windows.Forms.Label()
        Me.CaptionLabel9 = New System.Windows.Forms.Label()
        Me.CaptionLabel10 = New System.Windows.Forms.Label()
        Me.OptionCheck7 = New System.Windows.Forms.CheckBox()
        Me.ChoiceBox10 = New System.Windows.Forms.ComboBox()
        Me.ChoiceBox11 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel11 = New System.Windows.Forms.Label()
        Me.CaptionLabel12 = New System.Windows.Forms.Label()
        Me.ValueBox2 = New System.Windows.Forms.TextBox()
        Me.CaptionLabel13 = New System.Windows.Forms.Label()
        Me.SettingsTab4 = New System.Windows.Forms.TabPage()
        Me.ChoiceBox12 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel14 = New System.Windows.Forms.Label()
        Me.ChoiceBox13 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel15 = New System.Windows.Forms.Label()
        Me.ChoiceBox14 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel16 = New System.Windows.Forms.Label()
        Me.SettingsTab5 = New System.Windows.Forms.TabPage()
        Me.OptionGroup1 = New System.Windows.Forms.GroupBox()
        Me.ChoiceBox15 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel17 = New System.Windows.Forms.Label()
        Me.OptionCheck8 = New System.Windows.Forms.CheckBox()
        Me.OptionGroup2 = New System.Windows.Forms.GroupBox()
        Me.ChoiceBox16 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel18 = New System.Windows.Forms.Label()
        Me.ChoiceBox17 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel19 = New System.Windows.Forms.Label()
        Me.OptionCheck9 = New System.Windows.Forms.CheckBox()
        Me.ChoiceBox18 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel20 = New System.Windows.Forms.Label()
        Me.ChoiceBox19 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel21 = New System.Windows.Forms.Label()
        Me.ChoiceBox20 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel22 = New System.Windows.Forms.Label()
        Me.PreviewPicture2 = New System.Windows.Forms.PictureBox()
        Me.optionsTab = New System.Windows.Forms.TabPage()
        Me.logoBox = New System.Windows.Forms.PictureBox()
        Me.labelQuality = New System.Windows.Forms.Label()
        Me.comboQuality = New System.Windows.Forms.ComboBox()
        Me.SettingsTab1 = New System.Windows.Forms.TabPage()
        Me.ChoiceBox1 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel1 = New System.Windows.Forms.Label()
        Me.ChoiceBox2 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel2 = New System.Windows.Forms.Label()
        Me.ChoiceBox3 = New System.Windows.Forms.ComboBox()
        Me.CaptionLabel3 = New System.Windows.Forms.Label()
        Me.GeneralTab.SuspendLayout()
        CType(Me.LogoPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BitrateTab.SuspendLayout()
        Me.OutputGroupBox.SuspendLayout()
        Me.EncoderGroupBox.SuspendLayout()
        CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChannelsTab.SuspendLayout()
        Me.AdvancedTab.SuspendLayout()
        Me.SettingsTabControl.SuspendLayout()
        Me.SettingsTab2.SuspendLayout()
        Me.SettingsTab3.SuspendLayout()
        Me.SettingsTab4.SuspendLayout()
        Me.SettingsTab5.SuspendLayout()
        Me.OptionGroup1.SuspendLayout()
        Me.OptionGroup2.SuspendLayout()
        CType(Me.PreviewPicture2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.optionsTab.SuspendLayout()
        CType(Me.logoBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SettingsTab1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StartButton
        '
        Me.StartButton.Location = New System.Drawing.Point(246, 300)
        Me.StartButton.Name = StringTable.rt(-116414013)
        Me.StartButton.Size = New System.Drawing.Size(146, 32)
        Me.StartButton.TabIndex = 1
        Me.StartButton.Text = StringTable.rt(-116420802)
        Me.StartButton.UseVisualStyleBackColor = True
        '
        'GeneralTab
        '
        Me.GeneralTab.Controls.Add(Me.LogoPicture)
        Me.GeneralTab.Controls.Add(Me.TitleLabel)
        Me.GeneralTab.Controls.Add(Me.comboFlac)
        Me.GeneralTab.Location = New System.Drawing.Point(4, 22)
        Me.GeneralTab.Name = StringTable.rt(-116420811)
        Me.GeneralTab.Size = New System.Drawing.Size(371, 256)
        Me.GeneralTab.TabIndex = 4
        Me.GeneralTab.Text = StringTable.rt(-116408480)
        Me.GeneralTab.UseVisualStyleBackColor = True
        '
        'LogoPicture
        '
        Me.LogoPicture.Image = CType(resources.GetObject(StringTable.rt(-116410792)), System.Drawing.Image)
        Me.LogoPicture.Location = New System.Drawing.Point(27, 19)
        Me.LogoPicture.Name = StringTable.rt(-116410816)
        Me.LogoPicture.Size = New System.Drawing.Size(312, 166)
        Me.LogoPicture.TabIndex = 11
        Me.LogoPicture.TabStop = False
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Location = New System.Drawing.Point(24, 209)
        Me.TitleLabel.Name = StringTable.rt(-116414348)
        Me.TitleLabel.Size = New System.Drawing.Size(42, 13)
        Me.TitleLabel.TabIndex = 10
        Me.TitleLabel.Text = StringTable.rt(-116420826)
        '
        'comboFlac
        '
        Me.comboFlac.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboFlac.FormattingEnabled = True
        Me.comboFlac.Items.AddRange(New Object() {StringTable.rt(-116420777), StringTable.rt(-116420742), StringTable.rt(-116420748), StringTable.rt(-116420762), StringTable.rt(-116420720), StringTable.rt(-116420734), StringTable.rt(-116420690), StringTable.rt(-116420648), StringTable.rt(-116420662)})
        Me.comboFlac.Location = New System.Drawing.Point(86, 206)
        Me.comboFlac.Name = StringTable.rt(-116420611)
        Me.comboFlac.Size = New System.Drawing.Size(253, 21)
        Me.comboFlac.TabIndex = 9
        '
        'BitrateTab
        '
        Me.BitrateTab.Controls.Add(Me.OutputGroupBox)
        Me.BitrateTab.Controls.Add(Me.EncoderGroupBox)
        Me.BitrateTab.Controls.Add(Me.ProfileComboBox)
        Me.BitrateTab.Controls.Add(Me.ProfileLabel)
        Me.BitrateTab.Controls.Add(Me.ChannelMapComboBox)
        Me.BitrateTab.Controls.Add(Me.ChannelMapLabel)
        Me.BitrateTab.Controls.Add(Me.GainComboBox)
        Me.BitrateTab.Controls.Add(Me.GainLabel)
        Me.BitrateTab.Controls.Add(Me.PreviewPicture)
        Me.BitrateTab.Location = New System.Drawing.Point(4, 22)
        Me.BitrateTab.Name = StringTable.rt(-116420627)
        Me.BitrateTab.Size = New System.Drawing.Size(371, 256)
        Me.BitrateTab.TabIndex = 2
        Me.BitrateTab.Text = StringTable.rt(-116421602)
        Me.BitrateTab.UseVisualStyleBackColor = True
        '
        'OutputGroupBox
        '
        Me.OutputGroupBox.Controls.Add(Me.ContainerComboBox)
        Me.OutputGroupBox.Controls.Add(Me.ContainerLabel)
        Me.OutputGroupBox.Controls.Add(Me.MonoMixCheckBox)
        Me.OutputGroupBox.Location = New System.Drawing.Point(13, 153)
        Me.OutputGroupBox.Name = StringTable.rt(-116421619)
        Me.OutputGroupBox.Size = New System.Drawing.Size(162, 89)
        Me.OutputGroupBox.TabIndex = 29
        Me.OutputGroupBox.TabStop = False
        Me.OutputGroupBox.Text = StringTable.rt(-116421571)
        '
        'ContainerComboBox
        '
        Me.ContainerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ContainerComboBox.Enabled = False
        Me.ContainerComboBox.FormattingEnabled = True
        Me.ContainerComboBox.Items.AddRange(New Object() {StringTable.rt(-116421541), StringTable.rt(-116421549), StringTable.rt(-116421557), StringTable.rt(-116421565), StringTable.rt(-116421509), StringTable.rt(-116421517), StringTable.rt(-116421525), StringTable.rt(-116421533), StringTable.rt(-116421477), StringTable.rt(-116421485)})
        Me.ContainerComboBox.Location = New System.Drawing.Point(60, 39)
        Me.ContainerComboBox.Name = StringTable.rt(-116421494)
        Me.ContainerComboBox.Size = New System.Drawing.Size(78, 21)
        Me.ContainerComboBox.TabIndex = 31
        '
        'ContainerLabel
        '
        Me.ContainerLabel.AutoSize = True
        Me.ContainerLabel.Location = New System.Drawing.Point(12, 45)
        Me.ContainerLabel.Name = StringTable.rt(-116421444)
        Me.ContainerLabel.Size = New System.Drawing.Size(42, 13)
        Me.ContainerLabel.TabIndex = 30
        Me.ContainerLabel.Text = StringTable.rt(-116420826)
        '
        'MonoMixCheckBox
        '
        Me.MonoMixCheckBox.AutoSize = True
        Me.MonoMixCheckBox.Location = New System.Drawing.Point(15, 19)
        Me.MonoMixCheckBox.Name = StringTable.rt(-116421458)
        Me.MonoMixCheckBox.Size = New System.Drawing.Size(65, 17)
        Me.MonoMixCheckBox.TabIndex = 11
        Me.MonoMixCheckBox.Text = StringTable.rt(-116421422)
        Me.MonoMixCheckBox.UseVisualStyleBackColor = True
        '
        'EncoderGroupBox
        '
        Me.EncoderGroupBox.Controls.Add(Me.ResamplerComboBox)
        Me.EncoderGroupBox.Controls.Add(Me.ResamplerLabel)
        Me.EncoderGroupBox.Controls.Add(Me.DepthComboBox)
        Me.EncoderGroupBox.Controls.Add(Me.DepthLabel)
        Me.EncoderGroupBox.Controls.Add(Me.chkVbrOgg)
        Me.EncoderGroupBox.Location = New System.Drawing.Point(187, 153)
        Me.EncoderGroupBox.Name = StringTable.rt(-116421428)
        Me.EncoderGroupBox.Size = New System.Drawing.Size(162, 89)
        Me.EncoderGroupBox.TabIndex = 28
        Me.EncoderGroupBox.TabStop = False
        Me.EncoderGroupBox.Text = StringTable.rt(-116421380)
        '
        'ResamplerComboBox
        '
        Me.ResamplerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ResamplerComboBox.Enabled = False
        Me.ResamplerComboBox.FormattingEnabled = True
        Me.ResamplerComboBox.Items.AddRange(New Object() {StringTable.rt(-116421533), StringTable.rt(-116421398), StringTable.rt(-116421407), StringTable.rt(-116421352), StringTable.rt(-116421353), StringTable.rt(-116421362), StringTable.rt(-116421371), StringTable.rt(-116421316), StringTable.rt(-116421333), StringTable.rt(-116421342), StringTable.rt(-116421287), StringTable.rt(-116421289), StringTable.rt(-116421299), StringTable.rt(-116421253), StringTable.rt(-116421263), StringTable.rt(-116421265), StringTable.rt(-116421275)})
        Me.ResamplerComboBox.Location = New System.Drawing.Point(78, 62)
        Me.ResamplerComboBox.Name = StringTable.rt(-116421229)
        Me.ResamplerComboBox.Size = New System.Drawing.Size(78, 21)
        Me.ResamplerComboBox.TabIndex = 31
        '
        'ResamplerLabel
        '
        Me.ResamplerLabel.AutoSize = True
        Me.ResamplerLabel.Location = New System.Drawing.Point(12, 65)
        Me.ResamplerLabel.Name = StringTable.rt(-116421242)
        Me.ResamplerLabel.Size = New System.Drawing.Size(63, 13)
        Me.ResamplerLabel.TabIndex = 30
        Me.ResamplerLabel.Text = StringTable.rt(-116421200)
        '
        'DepthComboBox
        '
        Me.DepthComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DepthComboBox.Enabled = False
        Me.DepthComboBox.FormattingEnabled = True
        Me.DepthComboBox.Items.AddRange(New Object() {StringTable.rt(-116421533), StringTable.rt(-116421398), StringTable.rt(-116421407), StringTable.rt(-116421352), StringTable.rt(-116421353), StringTable.rt(-116421362), StringTable.rt(-116421371), StringTable.rt(-116421316), StringTable.rt(-116421333), StringTable.rt(-116421342), StringTable.rt(-116421287), StringTable.rt(-116421289), StringTable.rt(-116421299), StringTable.rt(-116421253), StringTable.rt(-116421263), StringTable.rt(-116421265), StringTable.rt(-116421275)})
        Me.DepthComboBox.Location = New System.Drawing.Point(78, 39)
        Me.DepthComboBox.Name = StringTable.rt(-116421211)
        Me.DepthComboBox.Size = New System.Drawing.Size(78, 21)
        Me.DepthComboBox.TabIndex = 29
        '
        'DepthLabel
        '
        Me.DepthLabel.AutoSize = True
        Me.DepthLabel.Location = New System.Drawing.Point(12, 42)
        Me.DepthLabel.Name = StringTable.rt(-116421176)
        Me.DepthLabel.Size = New System.Drawing.Size(60, 13)
        Me.DepthLabel.TabIndex = 28
        Me.DepthLabel.Text = StringTable.rt(-116421126)
        '
        'chkVbrOgg
        '
        Me.chkVbrOgg.AutoSize = True
        Me.chkVbrOgg.Location = New System.Drawing.Point(17, 19)
        Me.chkVbrOgg.Name = StringTable.rt(-116421137)
        Me.chkVbrOgg.Size = New System.Drawing.Size(65, 17)
        Me.chkVbrOgg.TabIndex = 11
        Me.chkVbrOgg.Text = StringTable.rt(-116421422)
        Me.chkVbrOgg.UseVisualStyleBackColor = True
        '
        'ProfileComboBox
        '
        Me.ProfileComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProfileComboBox.FormattingEnabled = True
        Me.ProfileComboBox.Items.AddRange(New Object() {StringTable.rt(-116421533), StringTable.rt(-116421398), StringTable.rt(-116421407), StringTable.rt(-116421352), StringTable.rt(-116421353), StringTable.rt(-116421362), StringTable.rt(-116421371), StringTable.rt(-116421316), StringTable.rt(-116421333), StringTable.rt(-116421342), StringTable.rt(-116421287), StringTable.rt(-116421289), StringTable.rt(-116421299), StringTable.rt(-116421253), StringTable.rt(-116421263), StringTable.rt(-116421265), StringTable.rt(-116421275)})
        Me.ProfileComboBox.Location = New System.Drawing.Point(222, 106)
        Me.ProfileComboBox.Name = StringTable.rt(-116422113)
        Me.ProfileComboBox.Size = New System.Drawing.Size(127, 21)
        Me.ProfileComboBox.TabIndex = 27
        '
        'ProfileLabel
        '
        Me.ProfileLabel.AutoSize = True
        Me.ProfileLabel.Location = New System.Drawing.Point(137, 109)
        Me.ProfileLabel.Name = StringTable.rt(-116422143)
        Me.ProfileLabel.Size = New System.Drawing.Size(81, 13)
        Me.ProfileLabel.TabIndex = 26
        Me.ProfileLabel.Text = StringTable.rt(-116422093)
        '
        'ChannelMapComboBox
        '
        Me.ChannelMapComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChannelMapComboBox.FormattingEnabled = True
        Me.ChannelMapComboBox.Items.AddRange(New Object() {StringTable.rt(-116421541), StringTable.rt(-116421549)})
        Me.ChannelMapComboBox.Location = New System.Drawing.Point(222, 68)
        Me.ChannelMapComboBox.Name = StringTable.rt(-116422108)
        Me.ChannelMapComboBox.Size = New System.Drawing.Size(127, 21)
        Me.ChannelMapComboBox.TabIndex = 25
        '
        'ChannelMapLabel
        '
        Me.ChannelMapLabel.AutoSize = True
        Me.ChannelMapLabel.Location = New System.Drawing.Point(167, 71)
        Me.ChannelMapLabel.Name = StringTable.rt(-116422066)
        Me.ChannelMapLabel.Size = New System.Drawing.Size(49, 13)
        Me.ChannelMapLabel.TabIndex = 24
        Me.ChannelMapLabel.Text = StringTable.rt(-116422024)
        '
        'GainComboBox
        '
        Me.GainComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GainComboBox.FormattingEnabled = True
        Me.GainComboBox.Items.AddRange(New Object() {StringTable.rt(-116422039), StringTable.rt(-116422042), StringTable.rt(-116421998), StringTable.rt(-116422002), StringTable.rt(-116421958), StringTable.rt(-116421962), StringTable.rt(-116421982), StringTable.rt(-116421922), StringTable.rt(-116421942)})
        Me.GainComboBox.Location = New System.Drawing.Point(222, 30)
        Me.GainComboBox.Name = StringTable.rt(-116421946)
        Me.GainComboBox.Size = New System.Drawing.Size(127, 21)
        Me.GainComboBox.TabIndex = 23
        '
        'GainLabel
        '
        Me.GainLabel.AutoSize = True
        Me.GainLabel.Location = New System.Drawing.Point(156, 33)
        Me.GainLabel.Name = StringTable.rt(-116421906)
        Me.GainLabel.Size = New System.Drawing.Size(60, 13)
        Me.GainLabel.TabIndex = 22
        Me.GainLabel.Text = StringTable.rt(-116421864)
        '
        'PreviewPicture
        '
        Me.PreviewPicture.Image = CType(resources.GetObject(StringTable.rt(-116414122)), System.Drawing.Image)
        Me.PreviewPicture.Location = New System.Drawing.Point(13, 14)
        Me.PreviewPicture.Name = StringTable.rt(-116414082)
        Me.PreviewPicture.Size = New System.Drawing.Size(93, 122)
        Me.PreviewPicture.TabIndex = 0
        Me.PreviewPicture.TabStop = False
        '
        'ChannelsTab
        '
        Me.ChannelsTab.Controls.Add(Me.chkOriginal)
        Me.ChannelsTab.Controls.Add(Me.chkCopyright)
        Me.ChannelsTab.Controls.Add(Me.chkCrc)
        Me.ChannelsTab.Controls.Add(Me.chkPrivate)
        Me.ChannelsTab.Controls.Add(Me.BitrateComboBox)
        Me.ChannelsTab.Controls.Add(Me.SampleRateComboBox)
        Me.ChannelsTab.Controls.Add(Me.ChannelsComboBox)
        Me.ChannelsTab.Controls.Add(Me.QualityComboBox)
        Me.ChannelsTab.Controls.Add(Me.comboMp3Method)
        Me.ChannelsTab.Controls.Add(Me.chkWriteVbrHeader)
        Me.ChannelsTab.Controls.Add(Me.BitrateLabel)
        Me.ChannelsTab.Controls.Add(Me.SampleRateLabel)
        Me.ChannelsTab.Controls.Add(Me.ChannelsLabel)
        Me.ChannelsTab.Controls.Add(Me.QualityLabel)
        Me.ChannelsTab.Controls.Add(Me.CodecLabel)
        Me.ChannelsTab.Controls.Add(Me.chkMp3Vbr)
        Me.ChannelsTab.Controls.Add(Me.comboMp3Channel)
        Me.ChannelsTab.Controls.Add(Me.comboMp3Bitrate)
        Me.ChannelsTab.Controls.Add(Me.VbrModeLabel)
        Me.ChannelsTab.Controls.Add(Me.ThreadCountLabel)
        Me.ChannelsTab.Controls.Add(Me.lamePathTextBox)
        Me.ChannelsTab.Controls.Add(Me.OutputPathLabel)
        Me.ChannelsTab.Location = New System.Drawing.Point(4, 22)
        Me.ChannelsTab.Name = StringTable.rt(-116421873)
        Me.ChannelsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ChannelsTab.Size = New System.Drawing.Size(371, 256)
        Me.ChannelsTab.TabIndex = 1
        Me.ChannelsTab.Text = StringTable.rt(-116408506)
        Me.ChannelsTab.UseVisualStyleBackColor = True
        '
        'chkOriginal
        '
        Me.chkOriginal.AutoSize = True
        Me.chkOriginal.Location = New System.Drawing.Point(282, 100)
        Me.chkOriginal.Name = StringTable.rt(-116421832)
        Me.chkOriginal.Size = New System.Drawing.Size(59, 17)
        Me.chkOriginal.TabIndex = 25
        Me.chkOriginal.Text = StringTable.rt(-116421848)
        Me.chkOriginal.UseVisualStyleBackColor = True
        '
        'chkCopyright
        '
        Me.chkCopyright.AutoSize = True
        Me.chkCopyright.Location = New System.Drawing.Point(215, 100)
        Me.chkCopyright.Name = StringTable.rt(-116421798)
        Me.chkCopyright.Size = New System.Drawing.Size(61, 17)
        Me.chkCopyright.TabIndex = 24
        Me.chkCopyright.Text = StringTable.rt(-116421814)
        Me.chkCopyright.UseVisualStyleBackColor = True
        '
        'chkCrc
        '
        Me.chkCrc.AutoSize = True
        Me.chkCrc.Location = New System.Drawing.Point(139, 100)
        Me.chkCrc.Name = StringTable.rt(-116421765)
        Me.chkCrc.Size = New System.Drawing.Size(70, 17)
        Me.chkCrc.TabIndex = 23
        Me.chkCrc.Text = StringTable.rt(-116421781)
        Me.chkCrc.UseVisualStyleBackColor = True
        '
        'chkPrivate
        '
        Me.chkPrivate.AutoSize = True
        Me.chkPrivate.Location = New System.Drawing.Point(83, 100)
        Me.chkPrivate.Name = StringTable.rt(-116421733)
        Me.chkPrivate.Size = New System.Drawing.Size(48, 17)
        Me.chkPrivate.TabIndex = 22
        Me.chkPrivate.Text = StringTable.rt(-116421749)
        Me.chkPrivate.UseVisualStyleBackColor = True
        '
        'BitrateComboBox
        '
        Me.BitrateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BitrateComboBox.Enabled = False
        Me.BitrateComboBox.FormattingEnabled = True
        Me.BitrateComboBox.Items.AddRange(New Object() {StringTable.rt(-116421982), StringTable.rt(-116421922), StringTable.rt(-116421942)})
        Me.BitrateComboBox.Location = New System.Drawing.Point(260, 188)
        Me.BitrateComboBox.Name = StringTable.rt(-116421759)
        Me.BitrateComboBox.Size = New System.Drawing.Size(74, 21)
        Me.BitrateComboBox.TabIndex = 21
        '
        'SampleRateComboBox
        '
        Me.SampleRateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SampleRateComboBox.Enabled = False
        Me.SampleRateComboBox.FormattingEnabled = True
        Me.SampleRateComboBox.Items.AddRange(New Object() {StringTable.rt(-116421719), StringTable.rt(-116421723), StringTable.rt(-116421679), StringTable.rt(-116421683), StringTable.rt(-116421639), StringTable.rt(-116421643), StringTable.rt(-116421663), StringTable.rt(-116422627), StringTable.rt(-116422647), StringTable.rt(-116422651)})
        Me.SampleRateComboBox.Location = New System.Drawing.Point(260, 158)
        Me.SampleRateComboBox.Name = StringTable.rt(-116422607)
        Me.SampleRateComboBox.Size = New System.Drawing.Size(74, 21)
        Me.SampleRateComboBox.TabIndex = 20
        '
        'ChannelsComboBox
        '
        Me.ChannelsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChannelsComboBox.Enabled = False
        Me.ChannelsComboBox.FormattingEnabled = True
        Me.ChannelsComboBox.Items.AddRange(New Object() {StringTable.rt(-116422568), StringTable.rt(-116422571), StringTable.rt(-116422592), StringTable.rt(-116422530), StringTable.rt(-116422549), StringTable.rt(-116422555), StringTable.rt(-116422511), StringTable.rt(-116422527), StringTable.rt(-116422478), StringTable.rt(-116422490), StringTable.rt(-116422448), StringTable.rt(-116422459), StringTable.rt(-116422416), StringTable.rt(-116422418), StringTable.rt(-116422428), StringTable.rt(-116422384), StringTable.rt(-116422385), StringTable.rt(-116422394), StringTable.rt(-116422339), StringTable.rt(-116422359), StringTable.rt(-116422363), StringTable.rt(-116422318), StringTable.rt(-116422321), StringTable.rt(-116422330)})
        Me.ChannelsComboBox.Location = New System.Drawing.Point(83, 212)
        Me.ChannelsComboBox.Name = StringTable.rt(-116422287)
        Me.ChannelsComboBox.Size = New System.Drawing.Size(82, 21)
        Me.ChannelsComboBox.TabIndex = 19
        '
        'QualityComboBox
        '
        Me.QualityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.QualityComboBox.Enabled = False
        Me.QualityComboBox.FormattingEnabled = True
        Me.QualityComboBox.Items.AddRange(New Object() {StringTable.rt(-116421533), StringTable.rt(-116421398), StringTable.rt(-116421407), StringTable.rt(-116421352), StringTable.rt(-116421353), StringTable.rt(-116421362), StringTable.rt(-116421371), StringTable.rt(-116421316), StringTable.rt(-116421333), StringTable.rt(-116421342), StringTable.rt(-116421287), StringTable.rt(-116421289), StringTable.rt(-116421299), StringTable.rt(-116421253), StringTable.rt(-116421263), StringTable.rt(-116421265), StringTable.rt(-116421275)})
        Me.QualityComboBox.Location = New System.Drawing.Point(83, 185)
        Me.QualityComboBox.Name = StringTable.rt(-116422245)
        Me.QualityComboBox.Size = New System.Drawing.Size(82, 21)
        Me.QualityComboBox.TabIndex = 18
        '
        'comboMp3Method
        '
        Me.comboMp3Method.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboMp3Method.Enabled = False
        Me.comboMp3Method.FormattingEnabled = True
        Me.comboMp3Method.Items.AddRange(New Object() {StringTable.rt(-116422270), StringTable.rt(-116422212), StringTable.rt(-116422230), StringTable.rt(-116422240), StringTable.rt(-116422416)})
        Me.comboMp3Method.Location = New System.Drawing.Point(83, 158)
        Me.comboMp3Method.Name = StringTable.rt(-116422179)
        Me.comboMp3Method.Size = New System.Drawing.Size(82, 21)
        Me.comboMp3Method.TabIndex = 17
        '
        'chkWriteVbrHeader
        '
        Me.chkWriteVbrHeader.AutoSize = True
        Me.chkWriteVbrHeader.Enabled = False
        Me.chkWriteVbrHeader.Location = New System.Drawing.Point(190, 216)
        Me.chkWriteVbrHeader.Name = StringTable.rt(-116422208)
        Me.chkWriteVbrHeader.Size = New System.Drawing.Size(114, 17)
        Me.chkWriteVbrHeader.TabIndex = 16
        Me.chkWriteVbrHeader.Text = StringTable.rt(-116422168)
        Me.chkWriteVbrHeader.UseVisualStyleBackColor = True
        '
        'BitrateLabel
        '
        Me.BitrateLabel.AutoSize = True
        Me.BitrateLabel.Location = New System.Drawing.Point(187, 193)
        Me.BitrateLabel.Name = StringTable.rt(-116414370)
        Me.BitrateLabel.Size = New System.Drawing.Size(60, 13)
        Me.BitrateLabel.TabIndex = 15
        Me.BitrateLabel.Text = StringTable.rt(-116421864)
        '
        'SampleRateLabel
        '
        Me.SampleRateLabel.AutoSize = True
        Me.SampleRateLabel.Location = New System.Drawing.Point(187, 161)
        Me.SampleRateLabel.Name = StringTable.rt(-116414451)
        Me.SampleRateLabel.Size = New System.Drawing.Size(67, 13)
        Me.SampleRateLabel.TabIndex = 14
        Me.SampleRateLabel.Text = StringTable.rt(-116419055)
        '
        'ChannelsLabel
        '
        Me.ChannelsLabel.AutoSize = True
        Me.ChannelsLabel.Location = New System.Drawing.Point(23, 215)
        Me.ChannelsLabel.Name = StringTable.rt(-116419066)
        Me.ChannelsLabel.Size = New System.Drawing.Size(42, 13)
        Me.ChannelsLabel.TabIndex = 13
        Me.ChannelsLabel.Text = StringTable.rt(-116420826)
        '
        'QualityLabel
        '
        Me.QualityLabel.AutoSize = True
        Me.QualityLabel.Location = New System.Drawing.Point(23, 188)
        Me.QualityLabel.Name = StringTable.rt(-116419023)
        Me.QualityLabel.Size = New System.Drawing.Size(63, 13)
        Me.QualityLabel.TabIndex = 12
        Me.QualityLabel.Text = StringTable.rt(-116421200)
        '
        'CodecLabel
        '
        Me.CodecLabel.AutoSize = True
        Me.CodecLabel.Location = New System.Drawing.Point(23, 161)
        Me.CodecLabel.Name = StringTable.rt(-116413467)
        Me.CodecLabel.Size = New System.Drawing.Size(46, 13)
        Me.CodecLabel.TabIndex = 11
        Me.CodecLabel.Text = StringTable.rt(-116419028)
        '
        'chkMp3Vbr
        '
        Me.chkMp3Vbr.AutoSize = True
        Me.chkMp3Vbr.Location = New System.Drawing.Point(23, 132)
        Me.chkMp3Vbr.Name = StringTable.rt(-116418978)
        Me.chkMp3Vbr.Size = New System.Drawing.Size(89, 17)
        Me.chkMp3Vbr.TabIndex = 10
        Me.chkMp3Vbr.Text = StringTable.rt(-116418994)
        Me.chkMp3Vbr.UseVisualStyleBackColor = True
        '
        'comboMp3Channel
        '
        Me.comboMp3Channel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboMp3Channel.FormattingEnabled = True
        Me.comboMp3Channel.Items.AddRange(New Object() {StringTable.rt(-116418948), StringTable.rt(-116418967), StringTable.rt(-116418972), StringTable.rt(-116418935)})
        Me.comboMp3Channel.Location = New System.Drawing.Point(81, 73)
        Me.comboMp3Channel.Name = StringTable.rt(-116418882)
        Me.comboMp3Channel.Size = New System.Drawing.Size(253, 21)
        Me.comboMp3Channel.TabIndex = 9
        '
        'comboMp3Bitrate
        '
        Me.comboMp3Bitrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboMp3Bitrate.FormattingEnabled = True
        Me.comboMp3Bitrate.Items.AddRange(New Object() {StringTable.rt(-116421533), StringTable.rt(-116421398), StringTable.rt(-116421407), StringTable.rt(-116421352), StringTable.rt(-116421353), StringTable.rt(-116421362), StringTable.rt(-116421371), StringTable.rt(-116421316), StringTable.rt(-116421333), StringTable.rt(-116421342), StringTable.rt(-116421287), StringTable.rt(-116421289), StringTable.rt(-116421299), StringTable.rt(-116421253), StringTable.rt(-116421263), StringTable.rt(-116421265), StringTable.rt(-116421275)})
        Me.comboMp3Bitrate.Location = New System.Drawing.Point(81, 46)
        Me.comboMp3Bitrate.Name = StringTable.rt(-116418912)
        Me.comboMp3Bitrate.Size = New System.Drawing.Size(253, 21)
        Me.comboMp3Bitrate.TabIndex = 8
        '
        'VbrModeLabel
        '
        Me.VbrModeLabel.AutoSize = True
        Me.VbrModeLabel.Location = New System.Drawing.Point(21, 76)
        Me.VbrModeLabel.Name = StringTable.rt(-116418870)
        Me.VbrModeLabel.Size = New System.Drawing.Size(49, 13)
        Me.VbrModeLabel.TabIndex = 7
        Me.VbrModeLabel.Text = StringTable.rt(-116422024)
        '
        'ThreadCountLabel
        '
        Me.ThreadCountLabel.AutoSize = True
        Me.ThreadCountLabel.Location = New System.Drawing.Point(21, 49)
        Me.ThreadCountLabel.Name = StringTable.rt(-116418875)
        Me.ThreadCountLabel.Size = New System.Drawing.Size(40, 13)
        Me.ThreadCountLabel.TabIndex = 6
        Me.ThreadCountLabel.Text = StringTable.rt(-116418832)
        '
        'lamePathTextBox
        '
        Me.lamePathTextBox.Location = New System.Drawing.Point(81, 19)
        Me.lamePathTextBox.Name = StringTable.rt(-116418847)
        Me.lamePathTextBox.Size = New System.Drawing.Size(253, 20)
        Me.lamePathTextBox.TabIndex = 4
        '
        'OutputPathLabel
        '
        Me.OutputPathLabel.AutoSize = True
        Me.OutputPathLabel.Location = New System.Drawing.Point(18, 22)
        Me.OutputPathLabel.Name = StringTable.rt(-116418793)
        Me.OutputPathLabel.Size = New System.Drawing.Size(60, 13)
        Me.OutputPathLabel.TabIndex = 3
        Me.OutputPathLabel.Text = StringTable.rt(-116418814)
        '
        'AdvancedTab
        '
        Me.AdvancedTab.Controls.Add(Me.chkSourceFolder)
        Me.AdvancedTab.Controls.Add(Me.comboFormat)
        Me.AdvancedTab.Controls.Add(Me.DitherLabel)
        Me.AdvancedTab.Controls.Add(Me.BrowseButton)
        Me.AdvancedTab.Controls.Add(Me.outputFolderTextBox)
        Me.AdvancedTab.Controls.Add(Me.FileNameLabel)
        Me.AdvancedTab.Location = New System.Drawing.Point(4, 22)
        Me.AdvancedTab.Name = StringTable.rt(-116418767)
        Me.AdvancedTab.Padding = New System.Windows.Forms.Padding(3)
        Me.AdvancedTab.Size = New System.Drawing.Size(371, 256)
        Me.AdvancedTab.TabIndex = 0
        Me.AdvancedTab.Text = StringTable.rt(-116418782)
        Me.AdvancedTab.UseVisualStyleBackColor = True
        '
        'chkSourceFolder
        '
        Me.chkSourceFolder.AutoSize = True
        Me.chkSourceFolder.Location = New System.Drawing.Point(9, 16)
        Me.chkSourceFolder.Name = StringTable.rt(-116418724)
        Me.chkSourceFolder.Size = New System.Drawing.Size(146, 17)
        Me.chkSourceFolder.TabIndex = 5
        Me.chkSourceFolder.Text = StringTable.rt(-116418740)
        Me.chkSourceFolder.UseVisualStyleBackColor = True
        '
        'comboFormat
        '
        Me.comboFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboFormat.FormattingEnabled = True
        Me.comboFormat.Items.AddRange(New Object() {StringTable.rt(-116418719), StringTable.rt(-116408506), StringTable.rt(-116408452), StringTable.rt(-116421602), StringTable.rt(-116408480), StringTable.rt(-116408419)})
        Me.comboFormat.Location = New System.Drawing.Point(89, 124)
        Me.comboFormat.Name = StringTable.rt(-116418684)
        Me.comboFormat.Size = New System.Drawing.Size(236, 21)
        Me.comboFormat.TabIndex = 4
        '
        'DitherLabel
        '
        Me.DitherLabel.AutoSize = True
        Me.DitherLabel.Location = New System.Drawing.Point(9, 127)
        Me.DitherLabel.Name = StringTable.rt(-116418646)
        Me.DitherLabel.Size = New System.Drawing.Size(74, 13)
        Me.DitherLabel.TabIndex = 3
        Me.DitherLabel.Text = StringTable.rt(-116418651)
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(328, 60)
        Me.BrowseButton.Name = StringTable.rt(-116418616)
        Me.BrowseButton.Size = New System.Drawing.Size(37, 20)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = StringTable.rt(-116418566)
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'outputFolderTextBox
        '
        Me.outputFolderTextBox.Location = New System.Drawing.Point(9, 61)
        Me.outputFolderTextBox.Name = StringTable.rt(-116420935)
        Me.outputFolderTextBox.Size = New System.Drawing.Size(316, 20)
        Me.outputFolderTextBox.TabIndex = 1
        '
        'FileNameLabel
        '
        Me.FileNameLabel.AutoSize = True
        Me.FileNameLabel.Location = New System.Drawing.Point(6, 45)
        Me.FileNameLabel.Name = StringTable.rt(-116410777)
        Me.FileNameLabel.Size = New System.Drawing.Size(66, 13)
        Me.FileNameLabel.TabIndex = 0
        Me.FileNameLabel.Text = StringTable.rt(-116418576)
        '
        'SettingsTabControl
        '
        Me.SettingsTabControl.Controls.Add(Me.AdvancedTab)
        Me.SettingsTabControl.Controls.Add(Me.ChannelsTab)
        Me.SettingsTabControl.Controls.Add(Me.SettingsTab1)
        Me.SettingsTabControl.Controls.Add(Me.BitrateTab)
        Me.SettingsTabControl.Controls.Add(Me.GeneralTab)
        Me.SettingsTabControl.Location = New System.Drawing.Point(12, 12)
        Me.SettingsTabControl.Name = StringTable.rt(-116418587)
        Me.SettingsTabControl.SelectedIndex = 0
        Me.SettingsTabControl.Size = New System.Drawing.Size(379, 282)
        Me.SettingsTabControl.TabIndex = 0
        '
        'SettingsTab2
        '
        Me.SettingsTab2.Controls.Add(Me.OptionCheck1)
        Me.SettingsTab2.Controls.Add(Me.ChoiceBox4)
        Me.SettingsTab2.Controls.Add(Me.CaptionLabel4)
        Me.SettingsTab2.Controls.Add(Me.ActionButton)
        Me.SettingsTab2.Controls.Add(Me.ValueBox1)
        Me.SettingsTab2.Controls.Add(Me.CaptionLabel5)
        Me.SettingsTab2.Location = New System.Drawing.Point(4, 22)
        Me.SettingsTab2.Name = StringTable.rt(-116419573)
        Me.SettingsTab2.Padding = New System.Windows.Forms.Padding(3)
        Me.SettingsTab2.Size = New System.Drawing.Size(371, 256)
        Me.SettingsTab2.TabIndex = 0
        Me.SettingsTab2.Text = StringTable.rt(-116418782)
        Me.SettingsTab2.UseVisualStyleBackColor = True
        '
        'OptionCheck1
        '
        Me.OptionCheck1.AutoSize = True
        Me.OptionCheck1.Location = New System.Drawing.Point(9, 16)
        Me.OptionCheck1.Name = StringTable.rt(-116419580)
        Me.OptionCheck1.Size = New System.Drawing.Size(146, 17)
        Me.OptionCheck1.TabIndex = 5
        Me.OptionCheck1.Text = StringTable.rt(-116418740)
        Me.OptionCheck1.UseVisualStyleBackColor = True
        '
        'ChoiceBox4
        '
        Me.ChoiceBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox4.FormattingEnabled = True
        Me.ChoiceBox4.Items.AddRange(New Object() {StringTable.rt(-116418719), StringTable.rt(-116408506), StringTable.rt(-116408452), StringTable.rt(-116421602), StringTable.rt(-116408480), StringTable.rt(-116408419)})
        Me.ChoiceBox4.Location = New System.Drawing.Point(89, 124)
        Me.ChoiceBox4.Name = StringTable.rt(-116419532)
        Me.ChoiceBox4.Size = New System.Drawing.Size(236, 21)
        Me.ChoiceBox4.TabIndex = 4
        '
        'CaptionLabel4
        '
        Me.CaptionLabel4.AutoSize = True
        Me.CaptionLabel4.Location = New System.Drawing.Point(9, 127)
        Me.CaptionLabel4.Name = StringTable.rt(-116419548)
        Me.CaptionLabel4.Size = New System.Drawing.Size(74, 13)
        Me.CaptionLabel4.TabIndex = 3
        Me.CaptionLabel4.Text = StringTable.rt(-116418651)
        '
        'ActionButton
        '
        Me.ActionButton.Location = New System.Drawing.Point(328, 60)
        Me.ActionButton.Name = StringTable.rt(-116419498)
        Me.ActionButton.Size = New System.Drawing.Size(37, 20)
        Me.ActionButton.TabIndex = 2
        Me.ActionButton.Text = StringTable.rt(-116418566)
        Me.ActionButton.UseVisualStyleBackColor = True
        '
        'ValueBox1
        '
        Me.ValueBox1.Location = New System.Drawing.Point(9, 61)
        Me.ValueBox1.Name = StringTable.rt(-116419520)
        Me.ValueBox1.Size = New System.Drawing.Size(316, 20)
        Me.ValueBox1.TabIndex = 1
        '
        'CaptionLabel5
        '
        Me.CaptionLabel5.AutoSize = True
        Me.CaptionLabel5.Location = New System.Drawing.Point(6, 45)
        Me.CaptionLabel5.Name = StringTable.rt(-116419471)
        Me.CaptionLabel5.Size = New System.Drawing.Size(66, 13)
        Me.CaptionLabel5.TabIndex = 0
        Me.CaptionLabel5.Text = StringTable.rt(-116418576)
        '
        'SettingsTab3
        '
        Me.SettingsTab3.Controls.Add(Me.OptionCheck2)
        Me.SettingsTab3.Controls.Add(Me.OptionCheck3)
        Me.SettingsTab3.Controls.Add(Me.OptionCheck4)
        Me.SettingsTab3.Controls.Add(Me.OptionCheck5)
        Me.SettingsTab3.Controls.Add(Me.ChoiceBox5)
        Me.SettingsTab3.Controls.Add(Me.ChoiceBox6)
        Me.SettingsTab3.Controls.Add(Me.ChoiceBox7)
        Me.SettingsTab3.Controls.Add(Me.ChoiceBox8)
        Me.SettingsTab3.Controls.Add(Me.ChoiceBox9)
        Me.SettingsTab3.Controls.Add(Me.OptionCheck6)
        Me.SettingsTab3.Controls.Add(Me.CaptionLabel6)
        Me.SettingsTab3.Controls.Add(Me.CaptionLabel7)
        Me.SettingsTab3.Controls.Add(Me.CaptionLabel8)
        Me.SettingsTab3.Controls.Add(Me.CaptionLabel9)
        Me.SettingsTab3.Controls.Add(Me.CaptionLabel10)
        Me.SettingsTab3.Controls.Add(Me.OptionCheck7)
        Me.SettingsTab3.Controls.Add(Me.ChoiceBox10)
        Me.SettingsTab3.Controls.Add(Me.ChoiceBox11)
        Me.SettingsTab3.Controls.Add(Me.CaptionLabel11)
        Me.SettingsTab3.Controls.Add(Me.CaptionLabel12)
        Me.SettingsTab3.Controls.Add(Me.ValueBox2)
        Me.SettingsTab3.Controls.Add(Me.CaptionLabel13)
        Me.SettingsTab3.Location = New System.Drawing.Point(4, 22)
        Me.SettingsTab3.Name = StringTable.rt(-116419485)
        Me.SettingsTab3.Padding = New System.Windows.Forms.Padding(3)
        Me.SettingsTab3.Size = New System.Drawing.Size(371, 256)
        Me.SettingsTab3.TabIndex = 1
        Me.SettingsTab3.Text = StringTable.rt(-116408506)
        Me.SettingsTab3.UseVisualStyleBackColor = True
        '
        'OptionCheck2
        '
        Me.OptionCheck2.AutoSize = True
        Me.OptionCheck2.Location = New System.Drawing.Point(282, 100)
        Me.OptionCheck2.Name = StringTable.rt(-116419428)
        Me.OptionCheck2.Size = New System.Drawing.Size(59, 17)
        Me.OptionCheck2.TabIndex = 25
        Me.OptionCheck2.Text = StringTable.rt(-116421848)
        Me.OptionCheck2.UseVisualStyleBackColor = True
        '
        'OptionCheck3
        '
        Me.OptionCheck3.AutoSize = True
        Me.OptionCheck3.Location = New System.Drawing.Point(215, 100)
        Me.OptionCheck3.Name = StringTable.rt(-116419444)
        Me.OptionCheck3.Size = New System.Drawing.Size(61, 17)
        Me.OptionCheck3.TabIndex = 24
        Me.OptionCheck3.Text = StringTable.rt(-116421814)
        Me.OptionCheck3.UseVisualStyleBackColor = True
        '
        'OptionCheck4
        '
        Me.OptionCheck4.AutoSize = True
        Me.OptionCheck4.Location = New System.Drawing.Point(139, 100)
        Me.OptionCheck4.Name = StringTable.rt(-116419396)
        Me.OptionCheck4.Size = New System.Drawing.Size(70, 17)
        Me.OptionCheck4.TabIndex = 23
        Me.OptionCheck4.Text = StringTable.rt(-116421781)
        Me.OptionCheck4.UseVisualStyleBackColor = True
        '
        'OptionCheck5
        '
        Me.OptionCheck5.AutoSize = True
        Me.OptionCheck5.Location = New System.Drawing.Point(83, 100)
        Me.OptionCheck5.Name = StringTable.rt(-116419412)
        Me.OptionCheck5.Size = New System.Drawing.Size(48, 17)
        Me.OptionCheck5.TabIndex = 22
        Me.OptionCheck5.Text = StringTable.rt(-116421749)
        Me.OptionCheck5.UseVisualStyleBackColor = True
        '
        'ChoiceBox5
        '
        Me.ChoiceBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox5.Enabled = False
        Me.ChoiceBox5.FormattingEnabled = True
        Me.ChoiceBox5.Items.AddRange(New Object() {StringTable.rt(-116421982), StringTable.rt(-116421922), StringTable.rt(-116421942)})
        Me.ChoiceBox5.Location = New System.Drawing.Point(260, 188)
        Me.ChoiceBox5.Name = StringTable.rt(-116419373)
        Me.ChoiceBox5.Size = New System.Drawing.Size(74, 21)
        Me.ChoiceBox5.TabIndex = 21
        '
        'ChoiceBox6
        '
        Me.ChoiceBox6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox6.Enabled = False
        Me.ChoiceBox6.FormattingEnabled = True
        Me.ChoiceBox6.Items.AddRange(New Object() {StringTable.rt(-116421719), StringTable.rt(-116421723), StringTable.rt(-116421679), StringTable.rt(-116421683), StringTable.rt(-116421639), StringTable.rt(-116421643), StringTable.rt(-116421663), StringTable.rt(-116422627), StringTable.rt(-116422647), StringTable.rt(-116422651)})
        Me.ChoiceBox6.Location = New System.Drawing.Point(260, 158)
        Me.ChoiceBox6.Name = StringTable.rt(-116419389)
        Me.ChoiceBox6.Size = New System.Drawing.Size(74, 21)
        Me.ChoiceBox6.TabIndex = 20
        '
        'ChoiceBox7
        '
        Me.ChoiceBox7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox7.Enabled = False
        Me.ChoiceBox7.FormattingEnabled = True
        Me.ChoiceBox7.Items.AddRange(New Object() {StringTable.rt(-116422568), StringTable.rt(-116422571), StringTable.rt(-116422592), StringTable.rt(-116422530), StringTable.rt(-116422549), StringTable.rt(-116422555), StringTable.rt(-116422511), StringTable.rt(-116422527), StringTable.rt(-116422478), StringTable.rt(-116422490), StringTable.rt(-116422448), StringTable.rt(-116422459), StringTable.rt(-116422416), StringTable.rt(-116422418), StringTable.rt(-116422428), StringTable.rt(-116422384), StringTable.rt(-116422385), StringTable.rt(-116422394), StringTable.rt(-116422339), StringTable.rt(-116422359), StringTable.rt(-116422363), StringTable.rt(-116422318), StringTable.rt(-116422321), StringTable.rt(-116422330)})
        Me.ChoiceBox7.Location = New System.Drawing.Point(83, 212)
        Me.ChoiceBox7.Name = StringTable.rt(-116419341)
        Me.ChoiceBox7.Size = New System.Drawing.Size(82, 21)
        Me.ChoiceBox7.TabIndex = 19
        '
        'ChoiceBox8
        '
        Me.ChoiceBox8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox8.Enabled = False
        Me.ChoiceBox8.FormattingEnabled = True
        Me.ChoiceBox8.Items.AddRange(New Object() {StringTable.rt(-116421533), StringTable.rt(-116421398), StringTable.rt(-116421407), StringTable.rt(-116421352), StringTable.rt(-116421353), StringTable.rt(-116421362), StringTable.rt(-116421371), StringTable.rt(-116421316), StringTable.rt(-116421333), StringTable.rt(-116421342), StringTable.rt(-116421287), StringTable.rt(-116421289), StringTable.rt(-116421299), StringTable.rt(-116421253), StringTable.rt(-116421263), StringTable.rt(-116421265), StringTable.rt(-116421275)})
        Me.ChoiceBox8.Location = New System.Drawing.Point(83, 185)
        Me.ChoiceBox8.Name = StringTable.rt(-116419357)
        Me.ChoiceBox8.Size = New System.Drawing.Size(82, 21)
        Me.ChoiceBox8.TabIndex = 18
        '
        'ChoiceBox9
        '
        Me.ChoiceBox9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox9.Enabled = False
        Me.ChoiceBox9.FormattingEnabled = True
        Me.ChoiceBox9.Items.AddRange(New Object() {StringTable.rt(-116422270), StringTable.rt(-116422212), StringTable.rt(-116422230), StringTable.rt(-116422240), StringTable.rt(-116422416)})
        Me.ChoiceBox9.Location = New System.Drawing.Point(83, 158)
        Me.ChoiceBox9.Name = StringTable.rt(-116419309)
        Me.ChoiceBox9.Size = New System.Drawing.Size(82, 21)
        Me.ChoiceBox9.TabIndex = 17
        '
        'OptionCheck6
        '
        Me.OptionCheck6.AutoSize = True
        Me.OptionCheck6.Enabled = False
        Me.OptionCheck6.Location = New System.Drawing.Point(190, 216)
        Me.OptionCheck6.Name = StringTable.rt(-116419325)
        Me.OptionCheck6.Size = New System.Drawing.Size(114, 17)
        Me.OptionCheck6.TabIndex = 16
        Me.OptionCheck6.Text = StringTable.rt(-116422168)
        Me.OptionCheck6.UseVisualStyleBackColor = True
        '
        'CaptionLabel6
        '
        Me.CaptionLabel6.AutoSize = True
        Me.CaptionLabel6.Location = New System.Drawing.Point(187, 193)
        Me.CaptionLabel6.Name = StringTable.rt(-116419278)
        Me.CaptionLabel6.Size = New System.Drawing.Size(60, 13)
        Me.CaptionLabel6.TabIndex = 15
        Me.CaptionLabel6.Text = StringTable.rt(-116421864)
        '
        'CaptionLabel7
        '
        Me.CaptionLabel7.AutoSize = True
        Me.CaptionLabel7.Location = New System.Drawing.Point(187, 161)
        Me.CaptionLabel7.Name = StringTable.rt(-116419284)
        Me.CaptionLabel7.Size = New System.Drawing.Size(67, 13)
        Me.CaptionLabel7.TabIndex = 14
        Me.CaptionLabel7.Text = StringTable.rt(-116419055)
        '
        'CaptionLabel8
        '
        Me.CaptionLabel8.AutoSize = True
        Me.CaptionLabel8.Location = New System.Drawing.Point(23, 215)
        Me.CaptionLabel8.Name = StringTable.rt(-116419234)
        Me.CaptionLabel8.Size = New System.Drawing.Size(42, 13)
        Me.CaptionLabel8.TabIndex = 13
        Me.CaptionLabel8.Text = StringTable.rt(-116420826)
        '
        'CaptionLabel9
        '
        Me.CaptionLabel9.AutoSize = True
        Me.CaptionLabel9.Location = New System.Drawing.Point(23, 188)
        Me.CaptionLabel9.Name = StringTable.rt(-116419256)
        Me.CaptionLabel9.Size = New System.Drawing.Size(63, 13)
        Me.CaptionLabel9.TabIndex = 12
        Me.CaptionLabel9.Text = StringTable.rt(-116421200)
        '
        'CaptionLabel10
        '
        Me.CaptionLabel10.AutoSize = True
        Me.CaptionLabel10.Location = New System.Drawing.Point(23, 161)
        Me.CaptionLabel10.Name = StringTable.rt(-116419206)
        Me.CaptionLabel10.Size = New System.Drawing.Size(46, 13)
        Me.CaptionLabel10.TabIndex = 11
        Me.CaptionLabel10.Text = StringTable.rt(-116419028)
        '
        'OptionCheck7
        '
        Me.OptionCheck7.AutoSize = True
        Me.OptionCheck7.Location = New System.Drawing.Point(23, 132)
        Me.OptionCheck7.Name = StringTable.rt(-116419212)
        Me.OptionCheck7.Size = New System.Drawing.Size(89, 17)
        Me.OptionCheck7.TabIndex = 10
        Me.OptionCheck7.Text = StringTable.rt(-116418994)
        Me.OptionCheck7.UseVisualStyleBackColor = True
        '
        'ChoiceBox10
        '
        Me.ChoiceBox10.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox10.FormattingEnabled = True
        Me.ChoiceBox10.Items.AddRange(New Object() {StringTable.rt(-116418948), StringTable.rt(-116418967), StringTable.rt(-116418972), StringTable.rt(-116418935)})
        Me.ChoiceBox10.Location = New System.Drawing.Point(81, 73)
        Me.ChoiceBox10.Name = StringTable.rt(-116419173)
        Me.ChoiceBox10.Size = New System.Drawing.Size(253, 21)
        Me.ChoiceBox10.TabIndex = 9
        '
        'ChoiceBox11
        '
        Me.ChoiceBox11.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox11.FormattingEnabled = True
        Me.ChoiceBox11.Items.AddRange(New Object() {StringTable.rt(-116421533), StringTable.rt(-116421398), StringTable.rt(-116421407), StringTable.rt(-116421352), StringTable.rt(-116421353), StringTable.rt(-116421362), StringTable.rt(-116421371), StringTable.rt(-116421316), StringTable.rt(-116421333), StringTable.rt(-116421342), StringTable.rt(-116421287), StringTable.rt(-116421289), StringTable.rt(-116421299), StringTable.rt(-116421253), StringTable.rt(-116421263), StringTable.rt(-116421265), StringTable.rt(-116421275)})
        Me.ChoiceBox11.Location = New System.Drawing.Point(81, 46)
        Me.ChoiceBox11.Name = StringTable.rt(-116419189)
        Me.ChoiceBox11.Size = New System.Drawing.Size(253, 21)
        Me.ChoiceBox11.TabIndex = 8
        '
        'CaptionLabel11
        '
        Me.CaptionLabel11.AutoSize = True
        Me.CaptionLabel11.Location = New System.Drawing.Point(21, 76)
        Me.CaptionLabel11.Name = StringTable.rt(-116419141)
        Me.CaptionLabel11.Size = New System.Drawing.Size(49, 13)
        Me.CaptionLabel11.TabIndex = 7
        Me.CaptionLabel11.Text = StringTable.rt(-116422024)
        '
        'CaptionLabel12
        '
        Me.CaptionLabel12.AutoSize = True
        Me.CaptionLabel12.Location = New System.Drawing.Point(21, 49)
        Me.CaptionLabel12.Name = StringTable.rt(-116419147)
        Me.CaptionLabel12.Size = New System.Drawing.Size(40, 13)
        Me.CaptionLabel12.TabIndex = 6
        Me.CaptionLabel12.Text = StringTable.rt(-116418832)
        '
        'ValueBox2
        '
        Me.ValueBox2.Location = New System.Drawing.Point(81, 19)
        Me.ValueBox2.Name = StringTable.rt(-116419161)
        Me.ValueBox2.Size = New System.Drawing.Size(253, 20)
        Me.ValueBox2.TabIndex = 4
        '
        'CaptionLabel13
        '
        Me.CaptionLabel13.AutoSize = True
        Me.CaptionLabel13.Location = New System.Drawing.Point(18, 22)
        Me.CaptionLabel13.Name = StringTable.rt(-116419120)
        Me.CaptionLabel13.Size = New System.Drawing.Size(60, 13)
        Me.CaptionLabel13.TabIndex = 3
        Me.CaptionLabel13.Text = StringTable.rt(-116418814)
        '
        'SettingsTab4
        '
        Me.SettingsTab4.Controls.Add(Me.ChoiceBox12)
        Me.SettingsTab4.Controls.Add(Me.CaptionLabel14)
        Me.SettingsTab4.Controls.Add(Me.ChoiceBox13)
        Me.SettingsTab4.Controls.Add(Me.CaptionLabel15)
        Me.SettingsTab4.Controls.Add(Me.ChoiceBox14)
        Me.SettingsTab4.Controls.Add(Me.CaptionLabel16)
        Me.SettingsTab4.Location = New System.Drawing.Point(4, 22)
        Me.SettingsTab4.Name = StringTable.rt(-116419134)
        Me.SettingsTab4.Size = New System.Drawing.Size(371, 256)
        Me.SettingsTab4.TabIndex = 5
        Me.SettingsTab4.Text = StringTable.rt(-116408419)
        Me.SettingsTab4.UseVisualStyleBackColor = True
        '
        'ChoiceBox12
        '
        Me.ChoiceBox12.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox12.FormattingEnabled = True
        Me.ChoiceBox12.Items.AddRange(New Object() {StringTable.rt(-116421533), StringTable.rt(-116421398), StringTable.rt(-116421407), StringTable.rt(-116421352), StringTable.rt(-116421353), StringTable.rt(-116421362), StringTable.rt(-116421371), StringTable.rt(-116421316), StringTable.rt(-116421333), StringTable.rt(-116421342), StringTable.rt(-116421287), StringTable.rt(-116421289), StringTable.rt(-116421299), StringTable.rt(-116421253), StringTable.rt(-116421263), StringTable.rt(-116421265), StringTable.rt(-116421275)})
        Me.ChoiceBox12.Location = New System.Drawing.Point(143, 124)
        Me.ChoiceBox12.Name = StringTable.rt(-116419085)
        Me.ChoiceBox12.Size = New System.Drawing.Size(127, 21)
        Me.ChoiceBox12.TabIndex = 33
        '
        'CaptionLabel14
        '
        Me.CaptionLabel14.AutoSize = True
        Me.CaptionLabel14.Location = New System.Drawing.Point(58, 127)
        Me.CaptionLabel14.Name = StringTable.rt(-116419099)
        Me.CaptionLabel14.Size = New System.Drawing.Size(81, 13)
        Me.CaptionLabel14.TabIndex = 32
        Me.CaptionLabel14.Text = StringTable.rt(-116422093)
        '
        'ChoiceBox13
        '
        Me.ChoiceBox13.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox13.FormattingEnabled = True
        Me.ChoiceBox13.Items.AddRange(New Object() {StringTable.rt(-116421541), StringTable.rt(-116421549)})
        Me.ChoiceBox13.Location = New System.Drawing.Point(143, 86)
        Me.ChoiceBox13.Name = StringTable.rt(-116420073)
        Me.ChoiceBox13.Size = New System.Drawing.Size(127, 21)
        Me.ChoiceBox13.TabIndex = 31
        '
        'CaptionLabel15
        '
        Me.CaptionLabel15.AutoSize = True
        Me.CaptionLabel15.Location = New System.Drawing.Point(88, 89)
        Me.CaptionLabel15.Name = StringTable.rt(-116420092)
        Me.CaptionLabel15.Size = New System.Drawing.Size(49, 13)
        Me.CaptionLabel15.TabIndex = 30
        Me.CaptionLabel15.Text = StringTable.rt(-116422024)
        '
        'ChoiceBox14
        '
        Me.ChoiceBox14.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox14.FormattingEnabled = True
        Me.ChoiceBox14.Items.AddRange(New Object() {StringTable.rt(-116422039), StringTable.rt(-116422042), StringTable.rt(-116421998), StringTable.rt(-116422002), StringTable.rt(-116421958), StringTable.rt(-116421962), StringTable.rt(-116421982), StringTable.rt(-116421922), StringTable.rt(-116421942)})
        Me.ChoiceBox14.Location = New System.Drawing.Point(143, 48)
        Me.ChoiceBox14.Name = StringTable.rt(-116420042)
        Me.ChoiceBox14.Size = New System.Drawing.Size(127, 21)
        Me.ChoiceBox14.TabIndex = 29
        '
        'CaptionLabel16
        '
        Me.CaptionLabel16.AutoSize = True
        Me.CaptionLabel16.Location = New System.Drawing.Point(77, 51)
        Me.CaptionLabel16.Name = StringTable.rt(-116420005)
        Me.CaptionLabel16.Size = New System.Drawing.Size(60, 13)
        Me.CaptionLabel16.TabIndex = 28
        Me.CaptionLabel16.Text = StringTable.rt(-116421864)
        '
        'SettingsTab5
        '
        Me.SettingsTab5.Controls.Add(Me.OptionGroup1)
        Me.SettingsTab5.Controls.Add(Me.OptionGroup2)
        Me.SettingsTab5.Controls.Add(Me.ChoiceBox18)
        Me.SettingsTab5.Controls.Add(Me.CaptionLabel20)
        Me.SettingsTab5.Controls.Add(Me.ChoiceBox19)
        Me.SettingsTab5.Controls.Add(Me.CaptionLabel21)
        Me.SettingsTab5.Controls.Add(Me.ChoiceBox20)
        Me.SettingsTab5.Controls.Add(Me.CaptionLabel22)
        Me.SettingsTab5.Controls.Add(Me.PreviewPicture2)
        Me.SettingsTab5.Location = New System.Drawing.Point(4, 22)
        Me.SettingsTab5.Name = StringTable.rt(-116420011)
        Me.SettingsTab5.Size = New System.Drawing.Size(371, 256)
        Me.SettingsTab5.TabIndex = 2
        Me.SettingsTab5.Text = StringTable.rt(-116421602)
        Me.SettingsTab5.UseVisualStyleBackColor = True
        '
        'OptionGroup1
        '
        Me.OptionGroup1.Controls.Add(Me.ChoiceBox15)
        Me.OptionGroup1.Controls.Add(Me.CaptionLabel17)
        Me.OptionGroup1.Controls.Add(Me.OptionCheck8)
        Me.OptionGroup1.Location = New System.Drawing.Point(13, 153)
        Me.OptionGroup1.Name = StringTable.rt(-116420026)
        Me.OptionGroup1.Size = New System.Drawing.Size(162, 89)
        Me.OptionGroup1.TabIndex = 29
        Me.OptionGroup1.TabStop = False
        Me.OptionGroup1.Text = StringTable.rt(-116421571)
        '
        'ChoiceBox15
        '
        Me.ChoiceBox15.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox15.Enabled = False
        Me.ChoiceBox15.FormattingEnabled = True
        Me.ChoiceBox15.Items.AddRange(New Object() {StringTable.rt(-116421541), StringTable.rt(-116421549), StringTable.rt(-116421557), StringTable.rt(-116421565), StringTable.rt(-116421509), StringTable.rt(-116421517), StringTable.rt(-116421525), StringTable.rt(-116421533), StringTable.rt(-116421477), StringTable.rt(-116421485)})
        Me.ChoiceBox15.Location = New System.Drawing.Point(60, 39)
        Me.ChoiceBox15.Name = StringTable.rt(-116419978)
        Me.ChoiceBox15.Size = New System.Drawing.Size(78, 21)
        Me.ChoiceBox15.TabIndex = 31
        '
        'CaptionLabel17
        '
        Me.CaptionLabel17.AutoSize = True
        Me.CaptionLabel17.Location = New System.Drawing.Point(12, 45)
        Me.CaptionLabel17.Name = StringTable.rt(-116419994)
        Me.CaptionLabel17.Size = New System.Drawing.Size(42, 13)
        Me.CaptionLabel17.TabIndex = 30
        Me.CaptionLabel17.Text = StringTable.rt(-116420826)
        '
        'OptionCheck8
        '
        Me.OptionCheck8.AutoSize = True
        Me.OptionCheck8.Location = New System.Drawing.Point(15, 19)
        Me.OptionCheck8.Name = StringTable.rt(-116419952)
        Me.OptionCheck8.Size = New System.Drawing.Size(65, 17)
        Me.OptionCheck8.TabIndex = 11
        Me.OptionCheck8.Text = StringTable.rt(-116421422)
        Me.OptionCheck8.UseVisualStyleBackColor = True
        '
        'OptionGroup2
        '
        Me.OptionGroup2.Controls.Add(Me.ChoiceBox16)
        Me.OptionGroup2.Controls.Add(Me.CaptionLabel18)
        Me.OptionGroup2.Controls.Add(Me.ChoiceBox17)
        Me.OptionGroup2.Controls.Add(Me.CaptionLabel19)
        Me.OptionGroup2.Controls.Add(Me.OptionCheck9)
        Me.OptionGroup2.Location = New System.Drawing.Point(187, 153)
        Me.OptionGroup2.Name = StringTable.rt(-116419961)
        Me.OptionGroup2.Size = New System.Drawing.Size(162, 89)
        Me.OptionGroup2.TabIndex = 28
        Me.OptionGroup2.TabStop = False
        Me.OptionGroup2.Text = StringTable.rt(-116421380)
        '
        'ChoiceBox16
        '
        Me.ChoiceBox16.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox16.Enabled = False
        Me.ChoiceBox16.FormattingEnabled = True
        Me.ChoiceBox16.Items.AddRange(New Object() {StringTable.rt(-116421533), StringTable.rt(-116421398), StringTable.rt(-116421407), StringTable.rt(-116421352), StringTable.rt(-116421353), StringTable.rt(-116421362), StringTable.rt(-116421371), StringTable.rt(-116421316), StringTable.rt(-116421333), StringTable.rt(-116421342), StringTable.rt(-116421287), StringTable.rt(-116421289), StringTable.rt(-116421299), StringTable.rt(-116421253), StringTable.rt(-116421263), StringTable.rt(-116421265), StringTable.rt(-116421275)})
        Me.ChoiceBox16.Location = New System.Drawing.Point(78, 62)
        Me.ChoiceBox16.Name = StringTable.rt(-116419913)
        Me.ChoiceBox16.Size = New System.Drawing.Size(78, 21)
        Me.ChoiceBox16.TabIndex = 31
        '
        'CaptionLabel18
        '
        Me.CaptionLabel18.AutoSize = True
        Me.CaptionLabel18.Location = New System.Drawing.Point(12, 65)
        Me.CaptionLabel18.Name = StringTable.rt(-116419930)
        Me.CaptionLabel18.Size = New System.Drawing.Size(63, 13)
        Me.CaptionLabel18.TabIndex = 30
        Me.CaptionLabel18.Text = StringTable.rt(-116421200)
        '
        'ChoiceBox17
        '
        Me.ChoiceBox17.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox17.Enabled = False
        Me.ChoiceBox17.FormattingEnabled = True
        Me.ChoiceBox17.Items.AddRange(New Object() {StringTable.rt(-116421533), StringTable.rt(-116421398), StringTable.rt(-116421407), StringTable.rt(-116421352), StringTable.rt(-116421353), StringTable.rt(-116421362), StringTable.rt(-116421371), StringTable.rt(-116421316), StringTable.rt(-116421333), StringTable.rt(-116421342), StringTable.rt(-116421287), StringTable.rt(-116421289), StringTable.rt(-116421299), StringTable.rt(-116421253), StringTable.rt(-116421263), StringTable.rt(-116421265), StringTable.rt(-116421275)})
        Me.ChoiceBox17.Location = New System.Drawing.Point(78, 39)
        Me.ChoiceBox17.Name = StringTable.rt(-116419888)
        Me.ChoiceBox17.Size = New System.Drawing.Size(78, 21)
        Me.ChoiceBox17.TabIndex = 29
        '
        'CaptionLabel19
        '
        Me.CaptionLabel19.AutoSize = True
        Me.CaptionLabel19.Location = New System.Drawing.Point(12, 42)
        Me.CaptionLabel19.Name = StringTable.rt(-116419897)
        Me.CaptionLabel19.Size = New System.Drawing.Size(60, 13)
        Me.CaptionLabel19.TabIndex = 28
        Me.CaptionLabel19.Text = StringTable.rt(-116421126)
        '
        'OptionCheck9
        '
        Me.OptionCheck9.AutoSize = True
        Me.OptionCheck9.Location = New System.Drawing.Point(17, 19)
        Me.OptionCheck9.Name = StringTable.rt(-116419855)
        Me.OptionCheck9.Size = New System.Drawing.Size(65, 17)
        Me.OptionCheck9.TabIndex = 11
        Me.OptionCheck9.Text = StringTable.rt(-116421422)
        Me.OptionCheck9.UseVisualStyleBackColor = True
        '
        'ChoiceBox18
        '
        Me.ChoiceBox18.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox18.FormattingEnabled = True
        Me.ChoiceBox18.Items.AddRange(New Object() {StringTable.rt(-116421533), StringTable.rt(-116421398), StringTable.rt(-116421407), StringTable.rt(-116421352), StringTable.rt(-116421353), StringTable.rt(-116421362), StringTable.rt(-116421371), StringTable.rt(-116421316), StringTable.rt(-116421333), StringTable.rt(-116421342), StringTable.rt(-116421287), StringTable.rt(-116421289), StringTable.rt(-116421299), StringTable.rt(-116421253), StringTable.rt(-116421263), StringTable.rt(-116421265), StringTable.rt(-116421275)})
        Me.ChoiceBox18.Location = New System.Drawing.Point(222, 106)
        Me.ChoiceBox18.Name = StringTable.rt(-116419872)
        Me.ChoiceBox18.Size = New System.Drawing.Size(127, 21)
        Me.ChoiceBox18.TabIndex = 27
        '
        'CaptionLabel20
        '
        Me.CaptionLabel20.AutoSize = True
        Me.CaptionLabel20.Location = New System.Drawing.Point(137, 109)
        Me.CaptionLabel20.Name = StringTable.rt(-116419817)
        Me.CaptionLabel20.Size = New System.Drawing.Size(81, 13)
        Me.CaptionLabel20.TabIndex = 26
        Me.CaptionLabel20.Text = StringTable.rt(-116422093)
        '
        'ChoiceBox19
        '
        Me.ChoiceBox19.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox19.FormattingEnabled = True
        Me.ChoiceBox19.Items.AddRange(New Object() {StringTable.rt(-116421541), StringTable.rt(-116421549)})
        Me.ChoiceBox19.Location = New System.Drawing.Point(222, 68)
        Me.ChoiceBox19.Name = StringTable.rt(-116419839)
        Me.ChoiceBox19.Size = New System.Drawing.Size(127, 21)
        Me.ChoiceBox19.TabIndex = 25
        '
        'CaptionLabel21
        '
        Me.CaptionLabel21.AutoSize = True
        Me.CaptionLabel21.Location = New System.Drawing.Point(167, 71)
        Me.CaptionLabel21.Name = StringTable.rt(-116419792)
        Me.CaptionLabel21.Size = New System.Drawing.Size(49, 13)
        Me.CaptionLabel21.TabIndex = 24
        Me.CaptionLabel21.Text = StringTable.rt(-116422024)
        '
        'ChoiceBox20
        '
        Me.ChoiceBox20.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox20.FormattingEnabled = True
        Me.ChoiceBox20.Items.AddRange(New Object() {StringTable.rt(-116422039), StringTable.rt(-116422042), StringTable.rt(-116421998), StringTable.rt(-116422002), StringTable.rt(-116421958), StringTable.rt(-116421962), StringTable.rt(-116421982), StringTable.rt(-116421922), StringTable.rt(-116421942)})
        Me.ChoiceBox20.Location = New System.Drawing.Point(222, 30)
        Me.ChoiceBox20.Name = StringTable.rt(-116419806)
        Me.ChoiceBox20.Size = New System.Drawing.Size(127, 21)
        Me.ChoiceBox20.TabIndex = 23
        '
        'CaptionLabel22
        '
        Me.CaptionLabel22.AutoSize = True
        Me.CaptionLabel22.Location = New System.Drawing.Point(156, 33)
        Me.CaptionLabel22.Name = StringTable.rt(-116419759)
        Me.CaptionLabel22.Size = New System.Drawing.Size(60, 13)
        Me.CaptionLabel22.TabIndex = 22
        Me.CaptionLabel22.Text = StringTable.rt(-116421864)
        '
        'PreviewPicture2
        '
        Me.PreviewPicture2.Image = CType(resources.GetObject(StringTable.rt(-116419773)), System.Drawing.Image)
        Me.PreviewPicture2.Location = New System.Drawing.Point(13, 14)
        Me.PreviewPicture2.Name = StringTable.rt(-116419733)
        Me.PreviewPicture2.Size = New System.Drawing.Size(93, 122)
        Me.PreviewPicture2.TabIndex = 0
        Me.PreviewPicture2.TabStop = False
        '
        'optionsTab
        '
        Me.optionsTab.Controls.Add(Me.logoBox)
        Me.optionsTab.Controls.Add(Me.labelQuality)
        Me.optionsTab.Controls.Add(Me.comboQuality)
        Me.optionsTab.Location = New System.Drawing.Point(4, 22)
        Me.optionsTab.Name = StringTable.rt(-116419687)
        Me.optionsTab.Size = New System.Drawing.Size(371, 256)
        Me.optionsTab.TabIndex = 4
        Me.optionsTab.Text = StringTable.rt(-116408480)
        Me.optionsTab.UseVisualStyleBackColor = True
        '
        'logoBox
        '
        Me.logoBox.Image = CType(resources.GetObject(StringTable.rt(-116419702)), System.Drawing.Image)
        Me.logoBox.Location = New System.Drawing.Point(27, 19)
        Me.logoBox.Name = StringTable.rt(-116419662)
        Me.logoBox.Size = New System.Drawing.Size(312, 166)
        Me.logoBox.TabIndex = 11
        Me.logoBox.TabStop = False
        '
        'labelQuality
        '
        Me.labelQuality.AutoSize = True
        Me.labelQuality.Location = New System.Drawing.Point(24, 209)
        Me.labelQuality.Name = StringTable.rt(-116419680)
        Me.labelQuality.Size = New System.Drawing.Size(42, 13)
        Me.labelQuality.TabIndex = 10
        Me.labelQuality.Text = StringTable.rt(-116420826)
        '
        'comboQuality
        '
        Me.comboQuality.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboQuality.FormattingEnabled = True
        Me.comboQuality.Items.AddRange(New Object() {StringTable.rt(-116420777), StringTable.rt(-116420742), StringTable.rt(-116420748), StringTable.rt(-116420762), StringTable.rt(-116420720), StringTable.rt(-116420734), StringTable.rt(-116420690), StringTable.rt(-116420648), StringTable.rt(-116420662)})
        Me.comboQuality.Location = New System.Drawing.Point(86, 206)
        Me.comboQuality.Name = StringTable.rt(-116419630)
        Me.comboQuality.Size = New System.Drawing.Size(253, 21)
        Me.comboQuality.TabIndex = 9
        '
        'SettingsTab1
        '
        Me.SettingsTab1.Controls.Add(Me.ChoiceBox1)
        Me.SettingsTab1.Controls.Add(Me.CaptionLabel1)
        Me.SettingsTab1.Controls.Add(Me.ChoiceBox2)
        Me.SettingsTab1.Controls.Add(Me.CaptionLabel2)
        Me.SettingsTab1.Controls.Add(Me.ChoiceBox3)
        Me.SettingsTab1.Controls.Add(Me.CaptionLabel3)
        Me.SettingsTab1.Location = New System.Drawing.Point(4, 22)
        Me.SettingsTab1.Name = StringTable.rt(-116419647)
        Me.SettingsTab1.Size = New System.Drawing.Size(371, 256)
        Me.SettingsTab1.TabIndex = 5
        Me.SettingsTab1.Text = StringTable.rt(-116408419)
        Me.SettingsTab1.UseVisualStyleBackColor = True
        '
        'ChoiceBox1
        '
        Me.ChoiceBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox1.FormattingEnabled = True
        Me.ChoiceBox1.Items.AddRange(New Object() {StringTable.rt(-116421533), StringTable.rt(-116421398), StringTable.rt(-116421407), StringTable.rt(-116421352), StringTable.rt(-116421353), StringTable.rt(-116421362), StringTable.rt(-116421371), StringTable.rt(-116421316), StringTable.rt(-116421333), StringTable.rt(-116421342), StringTable.rt(-116421287), StringTable.rt(-116421289), StringTable.rt(-116421299), StringTable.rt(-116421253), StringTable.rt(-116421263), StringTable.rt(-116421265), StringTable.rt(-116421275)})
        Me.ChoiceBox1.Location = New System.Drawing.Point(153, 151)
        Me.ChoiceBox1.Name = StringTable.rt(-116419599)
        Me.ChoiceBox1.Size = New System.Drawing.Size(127, 21)
        Me.ChoiceBox1.TabIndex = 39
        '
        'CaptionLabel1
        '
        Me.CaptionLabel1.AutoSize = True
        Me.CaptionLabel1.Location = New System.Drawing.Point(68, 154)
        Me.CaptionLabel1.Name = StringTable.rt(-116419616)
        Me.CaptionLabel1.Size = New System.Drawing.Size(81, 13)
        Me.CaptionLabel1.TabIndex = 38
        Me.CaptionLabel1.Text = StringTable.rt(-116422093)
        '
        'ChoiceBox2
        '
        Me.ChoiceBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox2.FormattingEnabled = True
        Me.ChoiceBox2.Items.AddRange(New Object() {StringTable.rt(-116421541), StringTable.rt(-116421549)})
        Me.ChoiceBox2.Location = New System.Drawing.Point(153, 113)
        Me.ChoiceBox2.Name = StringTable.rt(-116420590)
        Me.ChoiceBox2.Size = New System.Drawing.Size(127, 21)
        Me.ChoiceBox2.TabIndex = 37
        '
        'CaptionLabel2
        '
        Me.CaptionLabel2.AutoSize = True
        Me.CaptionLabel2.Location = New System.Drawing.Point(98, 116)
        Me.CaptionLabel2.Name = StringTable.rt(-116420607)
        Me.CaptionLabel2.Size = New System.Drawing.Size(49, 13)
        Me.CaptionLabel2.TabIndex = 36
        Me.CaptionLabel2.Text = StringTable.rt(-116422024)
        '
        'ChoiceBox3
        '
        Me.ChoiceBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox3.FormattingEnabled = True
        Me.ChoiceBox3.Items.AddRange(New Object() {StringTable.rt(-116422039), StringTable.rt(-116422042), StringTable.rt(-116421998), StringTable.rt(-116422002), StringTable.rt(-116421958), StringTable.rt(-116421962), StringTable.rt(-116421982), StringTable.rt(-116421922), StringTable.rt(-116421942)})
        Me.ChoiceBox3.Location = New System.Drawing.Point(153, 75)
        Me.ChoiceBox3.Name = StringTable.rt(-116420557)
        Me.ChoiceBox3.Size = New System.Drawing.Size(127, 21)
        Me.ChoiceBox3.TabIndex = 35
        '
        'CaptionLabel3
        '
        Me.CaptionLabel3.AutoSize = True
        Me.CaptionLabel3.Location = New System.Drawing.Point(87, 78)
        Me.CaptionLabel3.Name = StringTable.rt(-116420574)
        Me.CaptionLabel3.Size = New System.Drawing.Size(60, 13)
        Me.CaptionLabel3.TabIndex = 34
        Me.CaptionLabel3.Text = StringTable.rt(-116421864)
        '
        'Parameters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(401, 344)
        Me.Controls.Add(Me.StartButton)
        Me.Controls.Add(Me.SettingsTabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject(StringTable.rt(-116410692)), System.Drawing.Icon)
        Me.Name = StringTable.rt(-116409466)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = StringTable.rt(-116409466)
        Me.GeneralTab.ResumeLayout(False)
        Me.GeneralTab.PerformLayout()
        CType(Me.LogoPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BitrateTab.ResumeLayout(False)
        Me.BitrateTab.PerformLayout()
        Me.OutputGroupBox.ResumeLayout(False)
        Me.OutputGroupBox.PerformLayout()
        Me.EncoderGroupBox.ResumeLayout(False)
        Me.EncoderGroupBox.PerformLayout()
        CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChannelsTab.ResumeLayout(False)
        Me.ChannelsTab.PerformLayout()
        Me.AdvancedTab.ResumeLayout(False)
        Me.AdvancedTab.PerformLayout()
        Me.SettingsTabControl.ResumeLayout(False)
        Me.SettingsTab2.ResumeLayout(False)
        Me.SettingsTab2.PerformLayout()
        Me.SettingsTab3.ResumeLayout(False)
        Me.SettingsTab3.PerformLayout()
        Me.SettingsTab4.ResumeLayout(False)
        Me.SettingsTab4.PerformLayout()
        Me.SettingsTab5.ResumeLayout(False)
        Me.SettingsTab5.PerformLayout()
        Me.OptionGroup1.ResumeLayout(False)
        Me.OptionGroup1.PerformLayout()
        Me.OptionGroup2.ResumeLayout(False)
        Me.OptionGroup2.PerformLayout()
        CType(Me.PreviewPicture2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.optionsTab.ResumeLayout(False)
        Me.optionsTab.PerformLayout()
        CType(Me.logoBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SettingsTab1.ResumeLayout(False)
        Me.SettingsTab1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
