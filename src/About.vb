' Dialog that shows the product name and version with captions taken from UiText.Lines, opens
' targets from its two link labels, and closes with an OK result.
Partial Public Class About
    Inherits System.Windows.Forms.Form

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' A failure to start the link is swallowed, so clicking it never raises an error from the
        ' dialog.
        Try
            Process.Start("http://audiotools.example/")
        Catch exp As Exception
            'ignore errors
        End Try
    End Sub
    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Dim execResult As Long
        ' The label's own text is the target, with the product name appended as its Subject value.
        execResult = IniFile.RunShellCommand(LinkLabel2.Text & "?Subject=" & Application.ProductName, String.Empty, String.Empty)
    End Sub

    Private Sub About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = UiText.Lines(87) & " " & Application.ProductName
        Label6.Text = "Version " & Application.ProductVersion
        Label10.Text = UiText.Lines(88)
        OK_Button.Text = UiText.Lines(89)
    End Sub
    Private Sub PictureBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Setting DialogResult before Close lets a caller of ShowDialog see OK.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
