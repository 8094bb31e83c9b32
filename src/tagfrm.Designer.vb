<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class tagfrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tagfrm))
        Me.Label1 = New System.Windows.Forms.Label
        Me.artistText = New System.Windows.Forms.TextBox
        Me.albumText = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.titleText = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TrackText = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.yearText = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.commentText = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.genreText = New System.Windows.Forms.ComboBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Title"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'artistText
        '
        Me.artistText.Location = New System.Drawing.Point(94, 23)
        Me.artistText.Name = "artistText"
        Me.artistText.Size = New System.Drawing.Size(244, 20)
        Me.artistText.TabIndex = 1
        '
        'albumText
        '
        Me.albumText.Location = New System.Drawing.Point(94, 49)
        Me.albumText.Name = "albumText"
        Me.albumText.Size = New System.Drawing.Size(244, 20)
        Me.albumText.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(15, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Album"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'titleText
        '
        Me.titleText.Location = New System.Drawing.Point(94, 75)
        Me.titleText.Name = "titleText"
        Me.titleText.Size = New System.Drawing.Size(244, 20)
        Me.titleText.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(15, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Artist"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(15, 103)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Genre"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TrackText
        '
        Me.TrackText.Location = New System.Drawing.Point(94, 127)
        Me.TrackText.Name = "TrackText"
        Me.TrackText.Size = New System.Drawing.Size(244, 20)
        Me.TrackText.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(15, 130)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Track"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'yearText
        '
        Me.yearText.Location = New System.Drawing.Point(94, 153)
        Me.yearText.Name = "yearText"
        Me.yearText.Size = New System.Drawing.Size(243, 20)
        Me.yearText.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(15, 156)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(73, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Year"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'commentText
        '
        Me.commentText.Location = New System.Drawing.Point(94, 179)
        Me.commentText.Name = "commentText"
        Me.commentText.Size = New System.Drawing.Size(243, 20)
        Me.commentText.TabIndex = 13
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 182)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(76, 17)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Comment"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'genreText
        '
        Me.genreText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.genreText.FormattingEnabled = True
        Me.genreText.Items.AddRange(New Object() {"Blues", "Classic Rock", "Country", "Dance", "Disco", "Funk", "Grunge", "Hip-Hop", "Jazz", "Metal", "New Age", "Oldies", "Other", "Pop", "R&B", "Rap", "Reggae", "Rock", "Techno", "Industrial", "Alternative", "Ska", "Death Metal", "Pranks", "Soundtrack", "Euro-Techno", "Ambient", "Trip-Hop", "Vocal", "Jazz+Funk", "Fusion", "Trance", "Classical", "Instrumental", "Acid", "House", "Game", "Sound Clip", "Gospel", "Noise", "AlternRock", "Bass", "Soul", "Punk", "Space", "Meditative", "Instrumental Pop", "Instrumental Rock", "Ethnic", "Gothic", "Darkwave", "Techno-Industrial", "Electronic", "Pop-Folk", "Eurodance", "Dream", "Southern Rock", "Comedy", "Cult", "Gangsta Rap", "Top 40", "Christian Rap", "Pop/Funk", "Jungle Music", "Native American", "Cabaret", "New Wave", "Psychedelic", "Rave", "Showtunes", "Trailer", "Lo-Fi", "Tribal", "Acid Punk", "Acid Jazz", "Polka", "Retro", "Musical", "Rock & Roll", "Hard Rock", _
            "Genre 80", "Genre 81", "Genre 82", "Genre 83", "Genre 84", "Genre 85", "Genre 86", "Genre 87", "Genre 88", "Genre 89", _
            "Genre 90", "Genre 91", "Genre 92", "Genre 93", "Genre 94", "Genre 95", "Genre 96", "Genre 97", "Genre 98", "Genre 99", _
            "Genre 100", "Genre 101", "Genre 102", "Genre 103", "Genre 104", "Genre 105", "Genre 106", "Genre 107", "Genre 108", "Genre 109", _
            "Genre 110", "Genre 111", "Genre 112", "Genre 113", "Genre 114", "Genre 115", "Genre 116", "Genre 117", "Genre 118", "Genre 119", _
            "Genre 120", "Genre 121", "Genre 122", "Genre 123", "Genre 124", "Genre 125", "Genre 126", "Genre 127", "Genre 128", "Genre 129", _
            "Genre 130", "Genre 131", "Genre 132", "Genre 133", "Genre 134", "Genre 135", "Genre 136", "Genre 137", "Genre 138", "Genre 139", _
            "Genre 140", "Genre 141", "Genre 142", "Genre 143", "Genre 144", "Genre 145", "Genre 146", "Genre 147"})
        Me.genreText.Location = New System.Drawing.Point(94, 100)
        Me.genreText.Name = "genreText"
        Me.genreText.Size = New System.Drawing.Size(243, 21)
        Me.genreText.TabIndex = 14
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(118, 223)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(114, 32)
        Me.Button1.TabIndex = 15
        Me.Button1.Text = "Set Tag"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'tagfrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(350, 267)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.genreText)
        Me.Controls.Add(Me.commentText)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.yearText)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TrackText)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.titleText)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.albumText)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.artistText)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "tagfrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Tag"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents artistText As System.Windows.Forms.TextBox
    Friend WithEvents albumText As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents titleText As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TrackText As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents yearText As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents commentText As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents genreText As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
