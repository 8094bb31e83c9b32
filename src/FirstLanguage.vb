''' <summary>
''' The language choice dialog of the first start: lists the interface text files that the program
''' ships and stores the chosen one under "InputPath".
''' </summary>
Public Class FirstLanguage
    Inherits Form

    Private WithEvents LanguageList As New ListBox With {.Dock = DockStyle.Fill}
    Private WithEvents OkButton As New Button With {.Dock = DockStyle.Bottom, .Text = "OK"}

    Public Sub New()
        Controls.Add(LanguageList)
        Controls.Add(OkButton)
        Dim prefix As String = IO.Path.GetFileName(UiText.LanguageDir)
        Dim extension As String = StringTable.rt(-116399545)
        For Each file As String In IO.Directory.GetFiles(IO.Path.GetDirectoryName(UiText.LanguageDir), prefix & "*" & extension)
            Dim name As String = IO.Path.GetFileName(file)
            LanguageList.Items.Add(name.Substring(prefix.Length, name.Length - prefix.Length - extension.Length))
        Next
        If LanguageList.Items.Count > 0 Then LanguageList.SelectedIndex = 0
    End Sub

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        If LanguageList.SelectedItem Is Nothing Then Exit Sub
        IniFile.WriteIniString(StringTable.rt(-116411359), "InputPath", LanguageList.SelectedItem)
        Close()
    End Sub
End Class
