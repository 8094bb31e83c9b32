''' <summary>
''' A dialog that edits the tag fields of one soundfiles object, so the caller must set myFile
''' before the form loads. Load fills the captions from UiText and copies each field into its
''' control. The button writes the trimmed values back and closes the form. Closing any other way
''' leaves myFile untouched. Genre is stored as the selected list position rather than its name.
''' </summary>
Public Class tagfrm

    Public myFile As soundfiles

    Private Sub tagfrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = UiText.Lines(65)
        Label1.Text = UiText.Lines(66)
        Label2.Text = UiText.Lines(67)
        Label3.Text = UiText.Lines(68)
        Label4.Text = UiText.Lines(69)
        Label5.Text = UiText.Lines(70)
        Label6.Text = UiText.Lines(71)
        Label7.Text = UiText.Lines(72)
        Button1.Text = UiText.Lines(73)
        albumText.Text = myFile.m_album
        artistText.Text = myFile.m_artist
        titleText.Text = myFile.m_title
        ' Genre values of up to three digits (an empty one as 0) that fall within the list are read
        ' as a list index; others are names. The save step always writes an index, so this is the
        ' usual path.
        If Len(myFile.m_genre) <= 3 And Not myFile.m_genre Like "*[!0-9]*" And Val(myFile.m_genre) < genreText.Items.Count Then
            genreText.SelectedIndex = CInt(Val(myFile.m_genre))
        Else
            Dim foundGenre As Boolean = False
            For index = 0 To genreText.Items.Count - 1
                If genreText.Items.Item(index) = myFile.m_genre Then
                    foundGenre = True
                    Exit For
                End If
            Next
            If foundGenre Then
                genreText.Text = myFile.m_genre
            Else
                ' A genre name that matches no list entry falls back to entry 12.
                genreText.SelectedIndex = 12
            End If
        End If
        TrackText.Text = myFile.m_track
        yearText.Text = myFile.m_year
        commentText.Text = myFile.m_comment

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        myFile.m_album = Trim(albumText.Text)
        myFile.m_artist = Trim(artistText.Text)
        myFile.m_title = Trim(titleText.Text)
        ' With nothing selected this writes "-1"; that fails the digit test on the next load and
        ' ends at entry 12 unless some entry is literally "-1".
        myFile.m_genre = genreText.SelectedIndex.ToString
        myFile.m_track = Trim(TrackText.Text)
        myFile.m_year = Trim(yearText.Text)
        myFile.m_comment = Trim(commentText.Text)
        Me.Close()

    End Sub
End Class
