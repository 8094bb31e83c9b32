<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class selectTracks
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(selectTracks))
        Me.OkButton = New System.Windows.Forms.Button
        Me.PromptLabel = New System.Windows.Forms.Label
        Me.TrackCombo = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(52, 85)
        Me.OkButton.Name = "Button1"
        Me.OkButton.Size = New System.Drawing.Size(124, 26)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'PromptLabel
        '
        Me.PromptLabel.AutoSize = True
        Me.PromptLabel.Location = New System.Drawing.Point(12, 25)
        Me.PromptLabel.Name = "Label1"
        Me.PromptLabel.Size = New System.Drawing.Size(152, 13)
        Me.PromptLabel.TabIndex = 1
        Me.PromptLabel.Text = "Please select the track tou want"
        '
        'TrackCombo
        '
        Me.TrackCombo.FormattingEnabled = True
        Me.TrackCombo.Location = New System.Drawing.Point(15, 41)
        Me.TrackCombo.Name = "ComboBox1"
        Me.TrackCombo.Size = New System.Drawing.Size(185, 21)
        Me.TrackCombo.TabIndex = 2
        '
        'selectTracks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(220, 123)
        Me.ControlBox = False
        Me.Controls.Add(Me.TrackCombo)
        Me.Controls.Add(Me.PromptLabel)
        Me.Controls.Add(Me.OkButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "selectTracks"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select a track"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents PromptLabel As System.Windows.Forms.Label
    Friend WithEvents TrackCombo As System.Windows.Forms.ComboBox
End Class
