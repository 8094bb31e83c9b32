''' <summary>
''' Job 9: the tag command opens the tag dialog on the selected file's tags, and its save button
''' writes them back into that file's soundfiles.
''' </summary>
Public Class TagTests
    Private Shared Function TaggedMp3() As String
        Return Tone("tagged.mp3", 3, "-metadata title=""Mp3 Title"" -metadata artist=""Mp3 Artist"" -metadata album=""Mp3 Album"" -metadata genre=Rock -metadata track=3 -metadata date=2001 -c:a libmp3lame")
    End Function

    <Fact>
    Public Sub TagCommandShowsTheTagsAndSaveWritesThemBack()
        Dim form As MainForm = OpenMainForm()
        Try
            form.AddFiles(New String() {TaggedMp3()})
            form.FileList.Items(0).Selected = True
            Dim shown As String = Nothing
            ' The dialog is modal: a timer inside its message loop reads it and presses Save.
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   If Not Free_M4A_Audio_Converter.My.Forms.tagfrm.Visible Then Exit Sub
                                   t.Stop()
                                   shown = Free_M4A_Audio_Converter.My.Forms.tagfrm.titleText.Text & "|" & Free_M4A_Audio_Converter.My.Forms.tagfrm.genreText.Text & "|" & Free_M4A_Audio_Converter.My.Forms.tagfrm.TrackText.Text
                                   Free_M4A_Audio_Converter.My.Forms.tagfrm.artistText.Text = "Saved Artist"
                                   Free_M4A_Audio_Converter.My.Forms.tagfrm.Button1.PerformClick()
                               End Sub
            t.Start()
            form.MenuRecent.PerformClick()
            Assert.Equal("Mp3 Title|Rock|3", shown)
            Dim sf As soundfiles = AppSettings.FileList(0)
            Assert.Equal("Saved Artist", sf.m_artist)
            Assert.Equal("17", sf.m_genre)
        Finally
            CloseMainForm()
        End Try
    End Sub

    <Fact>
    Public Sub TagsAreReadFromATaggedMp3AndM4a()
        Dim m4a As String = Tone("tagged.m4a", 3, "-metadata title=""M4a Title"" -metadata artist=""M4a Artist"" -metadata album=""M4a Album"" -metadata genre=Jazz -metadata track=5 -metadata date=2010 -c:a aac")
        Dim form As MainForm = OpenMainForm()
        Try
            form.AddFiles(New String() {TaggedMp3(), m4a})
            Dim found As New List(Of String)
            For Each sf As soundfiles In AppSettings.FileList
                sf.retrieveTag()
                found.Add(String.Join("|", sf.m_album, sf.m_artist, sf.m_title, sf.m_genre, sf.m_track, sf.m_year))
            Next
            Assert.Equal("Mp3 Album|Mp3 Artist|Mp3 Title|Rock|3|2001", found(0))
            Assert.Equal("M4a Album|M4a Artist|M4a Title|Jazz|5|2010", found(1))
        Finally
            CloseMainForm()
        End Try
    End Sub

    ''' <summary>
    ''' Up to three characters the genre is a list index, longer it is a name; a name not in the
    ''' list falls back to index 12. Save always writes the index.
    ''' </summary>
    <Theory>
    <InlineData("17", 17)>
    <InlineData("Rock", 17)>
    <InlineData("Jazz", 8)>
    <InlineData("No Such Genre", 12)>
    <InlineData("Rap", 15)>
    <InlineData("255", 12)>
    Public Sub GenreIsReadAsIndexOrNameAndSavedAsIndex(ByVal genre As String, ByVal index As Integer)
        PrepareSettings()
        Dim sf As New soundfiles With {.m_genre = genre}
        Using dialog As New tagfrm With {.myFile = sf}
            dialog.Show()
            Application.DoEvents()
            Assert.Equal(index, dialog.genreText.SelectedIndex)
            dialog.Button1.PerformClick()
        End Using
        Assert.Equal(index.ToString(), sf.m_genre)
    End Sub

    ''' <summary>
    ''' A file whose ID3v1 tag was read keeps its track number and genre when only the title is
    ''' changed and the tag is written back.
    ''' </summary>
    <Fact>
    Public Sub WriteTagKeepsTheTrackAndGenreReadFromTheFile()
        Dim copy As String = Path.Combine(Work, "id3v1-" & Guid.NewGuid().ToString("N") & ".mp3")
        File.Copy(Tone("id3v1.mp3", 3, "-metadata title=Old -metadata genre=Rock -metadata track=3 -write_id3v1 1 -c:a libmp3lame"), copy)
        Dim tag As New Id3v1Tag(copy)
        tag.SetField(Id3v1Tag.TagField.TITLE, "New Title")
        tag.WriteTag()
        Dim reread As New Id3v1Tag(copy)
        Assert.Equal("New Title|3|17", String.Join("|", reread.GetField(Id3v1Tag.TagField.TITLE), reread.GetField(Id3v1Tag.TagField.TRACKNR), reread.GetField(Id3v1Tag.TagField.GENRE)))
    End Sub
End Class
