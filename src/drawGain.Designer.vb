<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class drawGain
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(drawGain))
        Me.imgDraw = New System.Windows.Forms.ImageList(Me.components)
        Me.picContain = New System.Windows.Forms.PictureBox
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.picContain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'imgDraw
        '
        Me.imgDraw.ImageStream = CType(resources.GetObject("imgDraw.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgDraw.TransparentColor = System.Drawing.Color.Transparent
        Me.imgDraw.Images.SetKeyName(0, "MarkerLEFT.png")
        Me.imgDraw.Images.SetKeyName(1, "MarkerRIGHT.png")
        Me.imgDraw.Images.SetKeyName(2, "MarkerRIGHT_SEL.png")
        Me.imgDraw.Images.SetKeyName(3, "MarkerLEFT_SEL.png")
        '
        'picContain
        '
        Me.picContain.BackColor = System.Drawing.Color.White
        Me.picContain.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picContain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picContain.Location = New System.Drawing.Point(0, 0)
        Me.picContain.Margin = New System.Windows.Forms.Padding(0)
        Me.picContain.Name = "picContain"
        Me.picContain.Size = New System.Drawing.Size(567, 109)
        Me.picContain.TabIndex = 2
        Me.picContain.TabStop = False
        '
        'Timer
        '
        Me.Timer.Enabled = True
        '
        'drawGain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.picContain)
        Me.DoubleBuffered = True
        Me.Name = "drawGain"
        Me.Size = New System.Drawing.Size(567, 109)
        CType(Me.picContain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picContain As System.Windows.Forms.PictureBox
    Friend WithEvents imgDraw As System.Windows.Forms.ImageList
    Friend WithEvents Timer As System.Windows.Forms.Timer

End Class
