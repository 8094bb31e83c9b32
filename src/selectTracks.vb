''' <summary>
''' Sets captions from UiText.Lines on load; OK stores TrackCombo's selected index, -1 if none is
''' chosen, in AppSettings.SelectedTrack, then closes.
''' </summary>
Public Class selectTracks

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        AppSettings.SelectedTrack = TrackCombo.SelectedIndex
        Close()
    End Sub
    Private Sub selectTracks_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = UiText.Lines(74)
        PromptLabel.Text = UiText.Lines(75)
    End Sub
End Class
