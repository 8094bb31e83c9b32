''' <summary>
''' Shared set-up: sample files made with ffmpeg, the interface text, and the main window opened
''' the way the program opens it.
''' </summary>
Module Fixture
    Public ReadOnly Work As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "convtests-" & Guid.NewGuid().ToString("N"))).FullName

    Public Function RepoRoot() As String
        Dim dir As String = Path.GetDirectoryName(GetType(Fixture).Assembly.Location)
        While Not File.Exists(Path.Combine(dir, "README.md"))
            dir = Path.GetDirectoryName(dir)
        End While
        Return dir
    End Function

    ''' <summary>
    ''' Makes a sample file with ffmpeg (a tone, or what the arguments say) once per name.
    ''' </summary>
    Public Function Sample(ByVal name As String, ByVal ffmpegArgs As String) As String
        Dim target As String = Path.Combine(Work, name)
        If Not File.Exists(target) Then
            Dim p As Process = Process.Start(New ProcessStartInfo("ffmpeg", "-v error -y " & ffmpegArgs & " """ & target & """") With {.UseShellExecute = False})
            p.WaitForExit()
        End If
        Return target
    End Function

    Public Function Tone(ByVal name As String, Optional ByVal seconds As Integer = 10, Optional ByVal extra As String = "") As String
        Return Sample(name, "-f lavfi -i sine=frequency=440:sample_rate=44100:duration=" & seconds & " " & extra)
    End Function

    Public Function Probe(ByVal file As String, ByVal entries As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo("ffprobe", "-v error -show_entries " & entries & " -of default=nw=1:nk=1 """ & file & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim text As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return text.Trim()
    End Function

    ''' <summary>
    ''' The settings file names the English interface text, and UiText reads the copy the build
    ''' made next to the program.
    ''' </summary>
    Public Sub PrepareSettings()
        IniFile.GetAppDataFolder()
        IniFile.WriteIniString(StringTable.rt(-116411359), "InputPath", "English")
        UiText.LanguageDir = Path.Combine(RepoRoot(), "src", "bin", "Debug", "net48") & "T-116411320"
        UiText.LoadLines("English")
    End Sub

    ''' <summary>
    ''' Opens the main window as the program does (Free_M4A_Audio_Converter.My.Forms.MainForm), so its Load event reads the
    ''' settings and binds the commands.
    ''' </summary>
    Public Function OpenMainForm() As MainForm
        PrepareSettings()
        AppSettings.FileList.Clear()
        Dim form As MainForm = Free_M4A_Audio_Converter.My.Forms.MainForm
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Public Sub CloseMainForm()
        Free_M4A_Audio_Converter.My.Forms.MainForm.Close()
        Free_M4A_Audio_Converter.My.Forms.MainForm = Nothing
        AppSettings.FileList.Clear()
    End Sub

    ''' <summary>
    ''' Pumps the window's messages until the condition holds or the time runs out.
    ''' </summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 60) As Boolean
        Dim until As Date = Date.Now.AddSeconds(seconds)
        While Not condition()
            If Date.Now > until Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function
End Module
