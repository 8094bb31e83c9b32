' Keeps the converter's program-wide settings and state in module fields and in structures whose
' members are Shared, so each setting has a single copy however it is reached. It also loads those
' settings from the INI file, saves them back, and offers helpers for paths, time text, substring
' extraction and big-endian bit reading. LoadSettings calls LoadOutputPath first, then walks each
' INI key in turn, and SaveSettings writes the same keys back. Reads and writes go through
' IniFile, which uses the path last set by IniFile.GetAppDataFolder, so that call has to come
' before LoadSettings for any stored value to be found.
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Main Module for All SubFunctions and Subroutines
''' </summary>
Module AppSettings

#Region " Public Variables "
    Public Codecs As LookupTable

    Public SelectedTrack As Integer

    ''' <summary>
    ''' Gets and Sets the File Filtering Criteria.
    ''' </summary>
    ''' <value>
    ''' String
    ''' </value>
    Public LamePath As String

    ''' <summary>
    ''' Gets and Sets the Reference to the Main Form.
    ''' </summary>
    ''' <value>
    ''' MainForm
    ''' </value>
    ''' <remarks>
    ''' This Represents the Main Window For the GUI.
    ''' </remarks>
    Public MainInstance As Free_M4A_Audio_Converter.MainForm

    ''' <summary>
    ''' Gets and Sets the Default Output Directory.
    ''' </summary>
    ''' <value>
    ''' String
    ''' </value>
    Public OutputFolder As String

    ''' <summary>
    ''' EncodeOptions keeps its settings in Shared members, so LoadSettings and SaveSettings reach
    ''' them through the type name; this instance field only adds its own Index.
    ''' </summary>
    Public EncodeSettings As EncodeOptions

    ''' <summary>
    ''' StreamOptions is filled from the iTunes-named keys, also through its Shared members rather
    ''' than this field.
    ''' </summary>
    Public StreamSettings As StreamOptions

    Public OutputSettings As OutputOptions

    Public WorkFolder As String

    Public FileList As ArrayList = New ArrayList

    Public CompletedFiles As ArrayList = New ArrayList

    Public FramesScanned As Long = 0

    Public EncoderFound As Boolean = False

    ''' <summary>
    ''' Shared configurator instance; LoadSettings checks the encoder path with a separate,
    ''' short-lived instance and does not touch this one.
    ''' </summary>
    Public Mp3Configurator As DefaultMp3Configurator = New DefaultMp3Configurator

    ''' <summary>
    ''' Gets and Sets the Bass Quality Level.
    ''' </summary>
    ''' <value>
    ''' Long
    ''' </value>
    ''' <remarks>
    ''' By Default it is set to Five.
    ''' </remarks>
    Public FlacQuality As Long = 5

    ''' <summary>
    ''' Loaded from the INI key ItemsProcessed and saved back under the same key; an empty key gives
    ''' 0.
    ''' </summary>
    Public ConversionMode As Integer = 0

    Public IsPaused As Boolean = False

    ''' <summary>
    ''' Gets and Sets the Change to Media Path Creation.
    ''' </summary>
    ''' <value>
    ''' Boolean
    ''' </value>
    ''' <remarks>
    ''' Indicates to the Conversion Engine to Use the "Input Files" Directory
    ''' </remarks>
    Public UseSourceFolder As Boolean = True

    ''' <summary>
    ''' Plain flag with no logic in this module.
    ''' </summary>
    Public CancelRequested As Boolean = False

    Public ProductName As String = "*.m4a"

    ''' <summary>
    ''' SleepMs, TimeoutSeconds and Offset are written by SaveWorkSettings under the keys
    ''' Resolution, Intervals and Interval respectively.
    ''' </summary>
    Public SleepMs As Long = 500

    Public TimeoutSeconds As Long = 15

    Public Offset As Long = 0
#End Region

#Region " Public Structures for Audio Files "
    ''' <summary>
    ''' Defaults for the encoder; because every setting is Shared, changing one through any instance
    ''' or the type name changes it everywhere.
    ''' </summary>
    Structure EncodeOptions
        Dim Index As Integer

        Public Shared Channels As Integer = 2

        Public Shared Bitrate As Integer = 128 '/// Default Bit Rate is 128 Kbps
        Public Shared SampleRate As Integer = 44100 '/// Default Sample Rate is 44100 Hertz
        Public Shared Level As Integer = 5 '/// Default Quality is 5 out of a possible 9
        Public Shared IsVbr As Boolean = False
        ''' <summary>
        ''' No initializer, so it starts False until M4AStreamOutput is read.
        ''' </summary>
        Public Shared IsMono As Boolean
        ''' <summary>
        ''' MinBitrate and MaxBitrate both default to 128, so the range is a single rate until
        ''' M4AAudioRate and M4ABitrateValue are loaded.
        ''' </summary>
        Public Shared MinBitrate As Integer = 128
        Public Shared MaxBitrate As Integer = 128

    End Structure
#End Region

#Region " Public Structures for ID3 Tag "
    ''' <summary>
    ''' Output defaults whose member names do not match their INI keys; for example OutChannels is
    ''' stored under ID3Tagtype and OutGain under ID3GenreCode, and LoadSettings and SaveSettings
    ''' must keep the same pairs.
    ''' </summary>
    Structure OutputOptions
        Dim Tag As Integer
        Public Shared OutBitrate As Integer = 128 '///Default Bit Rate for ID3 Tag

        '/// ID3 Tag Constraints

        Public Shared OutFormat As String = "M4A Music File"

        Public Shared OutChannels As Integer
        Public Shared OutQuality As Integer
        Public Shared OutGain As Integer
        Public Shared OutStartTime As Integer
        Public Shared OutEndTime As Integer
        ''' <summary>
        ''' Defaults to folder-path text and is loaded and saved under the key ID3PurchasedFrom.
        ''' </summary>
        Public Shared OutExtension As String = "Documents and Settings\All Users\Documents\My Music"

        Public Shared FallbackBitrate As Integer = 128
        Public Shared OutNamePattern As String = "<UnKnown>"
        Public Shared OutFolderPattern As String = "Various Artists"
        Public Shared OutSampleRate As Integer = 44100
        Public Shared OutDelay As Integer
    End Structure
#End Region

#Region " Public Structures for iTunes Tag Constraints "

    ''' <summary>
    ''' Loaded from iTunesBitrate, iTunesChannels and iTunesSampleRate.
    ''' </summary>
    Structure StreamOptions
        Dim Index As Integer
        Public Shared Channels As Integer = 2
        Public Shared Bitrate As Integer = 128
        Public Shared SampleRate As Integer = 44100
    End Structure

#End Region

#Region " INI File Services Upgraded "


    Public Function GetPinnedAddress(ByVal value As Object) As Long
        Dim handle As GCHandle = GCHandle.Alloc(value, GCHandleType.Pinned)
        Dim address = handle.AddrOfPinnedObject().ToInt64()
        handle.Free()

        Return address
    End Function
#End Region

#Region " Returns the String Value in A Pathspec "

    ''' <summary>
    ''' Windows API import, private to this module and called here only by GetShortPath;
    ''' CharSet.Auto picks the wide-character entry point on current Windows.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetShortPathName", SetLastError:=True, CharSet:=CharSet.Auto)> _
    Private Function GetShortPathName(ByVal longPath As String, ByVal shortPath As System.Text.StringBuilder, ByVal bufferSize As Integer) As Integer

    End Function

    ''' <summary>
    ''' Gets the Name of the File without Directory
    ''' </summary>
    ''' <param name="pathSpec">
    ''' String path to test 
    ''' </param>
    ''' <returns>
    ''' String File Name with Extension
    ''' </returns>
    ''' <remarks>
    ''' Rountine to strip off the File Path and retrieve just the File Name with Extension.
    ''' </remarks>
    Public Function GetFileName(ByVal pathSpec As String) As String
        Dim fileName As String = New String(String.Empty)
        ' Scans from the last character back to the first backslash and returns what follows it.
        ' For example, "C:\Music\a.m4a" gives "a.m4a". A path ending in a backslash gives an empty
        ' result, and a path with no backslash ends the loop without assignment, so the initial
        ' value is returned, not the input.
        For index As Integer = pathSpec.Length() To 1 Step -1
            If Mid(pathSpec, index, 1) = "\" Then
                fileName = Mid(pathSpec, index + 1, pathSpec.Length() - index)
                Exit For
            End If
        Next
        Return fileName

    End Function
#End Region

#Region " Formats the Timespan "
    ''' <summary>
    ''' Takes as Integer and Splits it into Hours,Minutes and seconds
    ''' </summary>
    ''' <param name="totalSeconds">
    ''' Int32
    ''' </param>
    ''' <returns>
    ''' String
    ''' </returns>
    ''' <remarks>
    ''' This Function formats a supplied Time in Seconds and converts to HH:MM:SS
    ''' </remarks>
    Public Function FormatDuration(ByVal totalSeconds As Integer) As String
        ' Hours and minutes are peeled off with integer division. For example, 3725 seconds gives
        ' hours 1, remainder 125, minutes 2 and seconds 5, which is "01:02:05". The "00" format
        ' pads to at least two digits, so 100 hours prints as "100".
        Dim hours As Integer, minutes As Integer, seconds As Integer
        Dim remainder As Double, total As Double
        total = totalSeconds
        hours = CLng(total) \ 60 \ 60  '/// only whole hours
        remainder = totalSeconds - (hours * 60 * 60)
        minutes = CLng(remainder) \ 60
        remainder = remainder - (minutes * 60)
        seconds = CInt(remainder)
        Return Format$(hours, "00") & ":" & Format$(minutes, "00") & ":" & Format$(seconds, "00")
    End Function

    Public Function FormatMinutesSeconds(ByVal totalSeconds As Integer) As String
        Dim minutes As Integer, remainder As Double
        Dim seconds As Integer
        Dim result As String
        ' No hour rollover: 3725 seconds gives minutes 62 and seconds 5, which is "62:05".
        minutes = totalSeconds \ 60
        remainder = totalSeconds - (minutes * 60)
        seconds = CInt(remainder)
        result = Format$(minutes, "00") & ":" & Format$(seconds, "00")
        Return result
    End Function

#End Region

#Region " Formats the Title based on the File Name "

    ''' <summary>
    ''' Strip out Undesirable Characters from Title
    ''' </summary>
    ''' <param name="title">
    ''' String Title
    ''' </param>
    ''' <returns>
    ''' String Filtered Title
    ''' </returns>
    ''' <remarks>
    ''' Strips out Junk Characters from Track Title
    ''' </remarks>
    Public Function RemoveInvalidFileChars(ByVal title As String) As String
        Dim result As String = title
        ' Each entry is removed wherever it appears, one entry after another, so the title loses
        ' every occurrence of each listed text, including backslash and colon.
        Dim junkChars() As String = {"\", StringTable.rt(-116398250), ":", StringTable.rt(-116398258), StringTable.rt(-116398266), StringTable.rt(-116398210), StringTable.rt(-116398218), StringTable.rt(-116398226), StringTable.rt(-116411901), StringTable.rt(-116398234), StringTable.rt(-116398178), StringTable.rt(-116398186), StringTable.rt(-116398194), StringTable.rt(-116398202), StringTable.rt(-116398146)}
        For index As Integer = 0 To junkChars.GetUpperBound(0)
            result = result.Replace(junkChars(index), String.Empty)
        Next
        Return result
    End Function

#End Region

#Region " Returns a Short Path for either File or Folder "


    Public Function GetShortPath(ByVal longPath As String) As String
        ' The buffer holds up to 255 characters. The API's return value, which reports failure or
        ' a larger size needed, is not read, so the result is whatever text the buffer holds after
        ' the call.
        Dim buffer As New System.Text.StringBuilder(255)
        GetShortPathName(longPath, buffer, buffer.Capacity)
        Return buffer.ToString()
    End Function

#End Region

#Region " Atracts the Required String For the ID3 Tag "

    ''' <summary>
    ''' Finds and Returns the Text required for the Value.
    ''' </summary>
    ''' <param name="source">
    ''' String Item Source
    ''' </param>
    ''' <param name="startText">
    ''' String Value of Start of Value to Return
    ''' </param>
    ''' <param name="endText">
    ''' String Value of End of Value to Return
    ''' </param>
    ''' <param name="instance">
    ''' Integer Instance of Item to return
    ''' </param>
    ''' <param name="caseSensitive">
    ''' Boolean indiciating if to find Value Case Sensitive
    ''' </param>
    ''' <returns>
    ''' String Value Requested for ID3 Tag
    ''' </returns>
    Public Function ExtractBetween(ByVal source As String, ByVal startText As String, ByVal endText As String, ByVal instance As Integer, ByVal caseSensitive As Boolean) As String
        ' Lowercasing all three strings makes the match case-insensitive, but it also means the
        ' returned text is lowercase.
        If (Not caseSensitive) Then
            source = LCase(source)
            startText = LCase(startText)
            endText = LCase(endText)
        End If
        ' An instance of zero or less can never match, so it jumps straight to the empty result.
        If (instance < 1) Then
            GoTo NotFound
        End If
        ' InStr returns 0 when startText is missing, so position then equals Len(startText); the
        ' check below uses this to detect "not found". Otherwise position points to the first
        ' character after the start text.
        Dim position As Integer = (InStr(1, source, startText) + Len(startText))
        If (position = Len(startText)) Then
            GoTo NotFound
        End If
        ' Each further pass searches from just past the previous match. For example, with source
        ' "a[x]b[y]c", start "[", end "]" and instance 2, the first pass gives position 3, the
        ' loop gives 7, endText is found at 8, and the length 1 returns "y".
        If (instance > 1) Then
            For count As Integer = 1 To instance - 1
                position = (InStr(position, source, startText) + Len(startText))
                If (position = Len(startText)) Then
                    GoTo NotFound
                End If
            Next
        End If
        ' endText is searched only after the chosen start match. If it is missing, endPosition is
        ' 0 and the length goes negative, and an immediately adjacent end text gives length 0;
        ' both cases return empty.
        Dim endPosition As Integer = InStr(position, source, endText), length As Integer = (endPosition - position)
        If (length < 1) Then
            Return String.Empty
        End If
        Return Mid(source, position, length)
NotFound:
        Return String.Empty
    End Function
#End Region

#Region " Formats Audio String Values "

    ''' <summary>
    ''' Determines the Name of the Default Output Directory
    ''' </summary>
    ''' <returns>
    ''' String String value of Directory Path
    ''' </returns>
    Public Function GetDefaultOutputFolder() As String

        ' The Personal special folder gets a separator if needed plus "My Audio Output Files". The
        ' result has no trailing backslash, and MkDir creates only that last folder when it is
        ' missing.
        Dim folder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        If Right(folder, 1) <> "\" Then folder = folder & "\"
        folder = folder & "My Audio Output Files"
        If Not IniFile.DirectoryExists(folder) Then
            MkDir(folder)
        End If
        Return folder
    End Function


    ''' <summary>
    ''' Returns the exact Time of the System Clock
    ''' </summary>
    ''' <returns>
    ''' String Equivalent to Time and date
    ''' </returns>
    Public Function GetTimeStamp() As String
        ' 24-hour clock with dots instead of colons, so the text can be used inside a file name on
        ' Windows.
        GetTimeStamp = DateTime.Now.ToString("yyyy-MM-dd HH.mm.ss")
        Return GetTimeStamp
    End Function
#End Region

#Region " Shell Execute Option Values "

    ''' <summary>
    ''' Sets the default Output Directory from the Preferences
    ''' </summary>
    Public Sub LoadOutputPath()
        ' An empty key or a folder that no longer exists both fall back to the default folder,
        ' which is created if needed; only an existing stored folder is kept.
        Dim value As String = IniFile.ReadIniString(StringTable.rt(-116423790), "OutputPath")
        If value.Length = 0 Then
            OutputFolder = GetDefaultOutputFolder()
        ElseIf IniFile.DirectoryExists(value) Then
            OutputFolder = value
        Else
            OutputFolder = GetDefaultOutputFolder()
        End If
    End Sub

    ''' <summary>
    ''' Loads the Application Preferences
    ''' </summary>
    Public Sub LoadSettings()
        ' OutputFolder is settled before anything else is read.
        LoadOutputPath()
continue_running:
        ' An empty InputPath shows the FirstLanguage form modally and jumps back to read the key
        ' again. The loop ends only once the key holds text, so that form has to store it or it
        ' keeps reopening. UiText.ApplyLabels runs only after UiText.LoadLines has received the
        ' value.
        Dim value As String = IniFile.ReadIniString(StringTable.rt(-116411359), "InputPath")
        If value <> String.Empty Then
            UiText.LoadLines(value)
        Else
            My.Forms.FirstLanguage.ShowDialog()
            GoTo continue_running
        End If


        UiText.ApplyLabels()
        value = IniFile.ReadIniString(StringTable.rt(-116423790), "CreateMediaFolderPath")
        If value.Length = 0 Then
            UseSourceFolder = False
        Else
            ' Val reads leading numeric text and gives 0 for anything else. Only 1 turns
            ' UseSourceFolder on; an empty key, 0 or any other number turns it off, which
            ' overrides the field's True default.
            Dim flag As Integer = Val(value)
            If (flag >= 0 And flag <= 1) Then
                If flag = 0 Then
                    UseSourceFolder = False
                Else
                    UseSourceFolder = True
                End If
            Else
                UseSourceFolder = False
            End If
        End If

        value = IniFile.ReadIniString(StringTable.rt(-116415188), "GlobalBassQualityValue")
        If value.Length = 0 Then
            FlacQuality = 5
        Else
            ' Accepted range is 0 to 8. For example, "7" is kept, while "9" or "-1" resets
            ' FlacQuality to 5.
            Dim quality As Integer = CInt(value)
            If ((quality >= 0 And quality < 9)) Then
                FlacQuality = quality
            Else
                FlacQuality = 5
            End If
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116414684), "FileFilterRange")
        ' An empty key leaves LamePath as it was.
        If value <> String.Empty Then
            LamePath = value
            ' A throwaway configurator validates the stored path; the shared Mp3Configurator field
            ' is not involved.
            Dim configurator As New DefaultMp3Configurator
            configurator.CheckEncoder(LamePath)
            configurator = Nothing
        End If

        ' Each ID3 key below is applied only when non-empty, so a missing key keeps the Shared
        ' default. Val turns text that does not start with a number into 0 rather than keeping the
        ' default.
        value = IniFile.ReadIniString(StringTable.rt(-116414684), "ID3Bitrate")
        If value <> String.Empty Then
            AppSettings.OutputOptions.OutBitrate = Val(value)
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116414684), "ID3Displaytext")
        If value <> String.Empty Then
            AppSettings.OutputOptions.OutFormat = value
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116414684), "ID3TrackNoDisplay")
        If value <> String.Empty Then
            AppSettings.OutputOptions.OutQuality = Val(value)
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116414684), "ID3Tagtype")
        If value <> String.Empty Then
            AppSettings.OutputOptions.OutChannels = Val(value)
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116414684), "ID3TrackFrequency")
        If value <> String.Empty Then
            AppSettings.OutputOptions.OutSampleRate = Val(value)
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116414684), "ID3TagBitRate")
        If value <> String.Empty Then
            AppSettings.OutputOptions.FallbackBitrate = Val(value)
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116414684), "ID3PurchasedFrom")
        If value <> String.Empty Then
            AppSettings.OutputOptions.OutExtension = value
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116414684), "ID3GenreCode")
        If value <> String.Empty Then
            AppSettings.OutputOptions.OutGain = Val(value)
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116414684), "ID3PurchaseCode")
        If value <> String.Empty Then
            AppSettings.OutputOptions.OutStartTime = Val(value)
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116414684), "ID3Title")
        If value <> String.Empty Then
            AppSettings.OutputOptions.OutNamePattern = value
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116414684), "ID3Year")
        If value <> String.Empty Then
            AppSettings.OutputOptions.OutEndTime = Val(value)
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116414684), "ID3CoverArt")
        If value <> String.Empty Then
            AppSettings.OutputOptions.OutDelay = Val(value)
        End If

        value = IniFile.ReadIniString(StringTable.rt(-116414684), "ID3ImagePath")
        If value <> String.Empty Then
            AppSettings.OutputOptions.OutFolderPattern = value
        End If

        ' The M4A keys fill the EncodeOptions members; M4ABitrateValue goes to MaxBitrate and
        ' M4AAudioRate to MinBitrate.
        value = IniFile.ReadIniString(StringTable.rt(-116415448), "M4ABitrate")
        If value <> String.Empty Then
            AppSettings.EncodeOptions.Bitrate = Val(value)
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116415448), "M4AChannels")
        If value <> String.Empty Then
            AppSettings.EncodeOptions.Channels = Val(value)
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116415448), "M4ASampleRate")
        If value <> String.Empty Then
            AppSettings.EncodeOptions.SampleRate = Val(value)
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116415448), "M4ABitrateValue")
        If value <> String.Empty Then
            AppSettings.EncodeOptions.MaxBitrate = Val(value)
        End If

        value = IniFile.ReadIniString(StringTable.rt(-116415448), "M4AAudioRate")
        If value <> String.Empty Then
            AppSettings.EncodeOptions.MinBitrate = Val(value)
        End If

        value = IniFile.ReadIniString(StringTable.rt(-116415448), "M4AStreamOutput")
        If value <> String.Empty Then
            ' The stored text is compared with two StringTable entries, and any other text leaves
            ' IsMono unchanged. SaveSettings writes the -116421541 entry for True and the
            ' -116408923 entry for False, the same pairing used for IsVbr and
            ' CreateMediaFolderPath.
            If value = StringTable.rt(-116408923) Then
                AppSettings.EncodeOptions.IsMono = False
            End If
            If value = StringTable.rt(-116421541) Then
                AppSettings.EncodeOptions.IsMono = True
            End If
        End If

        value = IniFile.ReadIniString(StringTable.rt(-116415448), "M4ASortRates")
        If value <> String.Empty Then
            If value = StringTable.rt(-116408923) Then
                AppSettings.EncodeOptions.IsVbr = False
            End If
            If value = StringTable.rt(-116421541) Then
                AppSettings.EncodeOptions.IsVbr = True
            End If
        End If

        value = IniFile.ReadIniString(StringTable.rt(-116415448), "M4AQualityValue")
        If value <> String.Empty Then
            AppSettings.EncodeOptions.Level = Val(value)
        End If

        value = IniFile.ReadIniString(StringTable.rt(-116414769), "iTunesBitrate")
        If value <> String.Empty Then
            AppSettings.StreamOptions.Bitrate = Val(value)
        End If

        value = IniFile.ReadIniString(StringTable.rt(-116414769), "iTunesChannels")
        If value <> String.Empty Then
            AppSettings.StreamOptions.Channels = Val(value)
        End If

        value = IniFile.ReadIniString(StringTable.rt(-116414769), "iTunesSampleRate")
        If value <> String.Empty Then
            AppSettings.StreamOptions.SampleRate = Val(value)
        End If
        value = IniFile.ReadIniString(StringTable.rt(-116423790), "ItemsProcessed")

        '/// If Empty then Assign to 0
        If value = String.Empty Then
            ConversionMode = 0
        Else
            ConversionMode = Val(value)
        End If


    End Sub

    ''' <summary>
    ''' Updates the Application Preferences
    ''' </summary>
    Public Sub SaveSettings()

        ' Writes the section and key pairs LoadSettings reads, except InputPath. Each IniFile
        ' write reads the whole file, changes one line and writes it all back, so this sub
        ' rewrites the file once per key. A Nothing value, such as LamePath before it was ever
        ' set, deletes that key instead of writing it.
        IniFile.WriteIniString(StringTable.rt(-116423790), "OutputPath", OutputFolder)
        If UseSourceFolder Then
            IniFile.WriteIniString(StringTable.rt(-116423790), "CreateMediaFolderPath", StringTable.rt(-116421541))
        Else
            IniFile.WriteIniString(StringTable.rt(-116423790), "CreateMediaFolderPath", StringTable.rt(-116408923))
        End If
        ' Numbers are written as plain decimal text so that Val and CInt in LoadSettings read them
        ' back unchanged.
        IniFile.WriteIniString(StringTable.rt(-116415188), "GlobalBassQualityValue", Trim(FlacQuality.ToString))
        IniFile.WriteIniString(StringTable.rt(-116414684), "FileFilterRange", LamePath)
        IniFile.WriteIniString(StringTable.rt(-116414684), "ID3Bitrate", Trim(AppSettings.OutputOptions.OutBitrate.ToString))
        IniFile.WriteIniString(StringTable.rt(-116414684), "ID3Displaytext", Trim(AppSettings.OutputOptions.OutFormat))
        IniFile.WriteIniString(StringTable.rt(-116414684), "ID3TrackNoDisplay", Trim(AppSettings.OutputOptions.OutQuality.ToString))
        IniFile.WriteIniString(StringTable.rt(-116414684), "ID3Tagtype", Trim(AppSettings.OutputOptions.OutChannels.ToString))
        IniFile.WriteIniString(StringTable.rt(-116414684), "ID3TrackFrequency", Trim(AppSettings.OutputOptions.OutSampleRate.ToString))
        IniFile.WriteIniString(StringTable.rt(-116414684), "ID3TagBitRate", Trim(AppSettings.OutputOptions.FallbackBitrate.ToString))
        IniFile.WriteIniString(StringTable.rt(-116414684), "ID3PurchasedFrom", Trim(AppSettings.OutputOptions.OutExtension))
        IniFile.WriteIniString(StringTable.rt(-116414684), "ID3GenreCode", Trim(AppSettings.OutputOptions.OutGain.ToString))
        IniFile.WriteIniString(StringTable.rt(-116414684), "ID3PurchaseCode", Trim(AppSettings.OutputOptions.OutStartTime.ToString))
        IniFile.WriteIniString(StringTable.rt(-116414684), "ID3Title", Trim(AppSettings.OutputOptions.OutNamePattern))
        IniFile.WriteIniString(StringTable.rt(-116414684), "ID3Year", Trim(AppSettings.OutputOptions.OutEndTime.ToString))
        IniFile.WriteIniString(StringTable.rt(-116414684), "ID3CoverArt", Trim(AppSettings.OutputOptions.OutDelay.ToString))
        IniFile.WriteIniString(StringTable.rt(-116414684), "ID3ImagePath", Trim(AppSettings.OutputOptions.OutFolderPattern))
        IniFile.WriteIniString(StringTable.rt(-116415448), "M4ABitrate", Trim(AppSettings.EncodeOptions.Bitrate.ToString))
        IniFile.WriteIniString(StringTable.rt(-116415448), "M4AChannels", Trim(AppSettings.EncodeOptions.Channels.ToString))
        IniFile.WriteIniString(StringTable.rt(-116415448), "M4ASampleRate", Trim(AppSettings.EncodeOptions.SampleRate.ToString))
        IniFile.WriteIniString(StringTable.rt(-116415448), "M4ABitrateValue", Trim(AppSettings.EncodeOptions.MaxBitrate.ToString))
        IniFile.WriteIniString(StringTable.rt(-116415448), "M4AAudioRate", Trim(AppSettings.EncodeOptions.MinBitrate.ToString))
        If AppSettings.EncodeOptions.IsMono Then
            IniFile.WriteIniString(StringTable.rt(-116415448), "M4AStreamOutput", StringTable.rt(-116421541))
        Else
            IniFile.WriteIniString(StringTable.rt(-116415448), "M4AStreamOutput", StringTable.rt(-116408923))
        End If

        IniFile.WriteIniString(StringTable.rt(-116415448), "M4AQualityValue", Trim(AppSettings.EncodeOptions.Level.ToString))

        If AppSettings.EncodeOptions.IsVbr Then
            IniFile.WriteIniString(StringTable.rt(-116415448), "M4ASortRates", StringTable.rt(-116421541))
        Else
            IniFile.WriteIniString(StringTable.rt(-116415448), "M4ASortRates", StringTable.rt(-116408923))
        End If

        IniFile.WriteIniString(StringTable.rt(-116414769), "iTunesBitrate", Trim(AppSettings.StreamOptions.Bitrate.ToString))
        IniFile.WriteIniString(StringTable.rt(-116414769), "iTunesChannels", Trim(AppSettings.StreamOptions.Channels.ToString))
        IniFile.WriteIniString(StringTable.rt(-116414769), "iTunesSampleRate", Trim(AppSettings.StreamOptions.SampleRate.ToString))
        IniFile.WriteIniString(StringTable.rt(-116423790), "ItemsProcessed", Trim(ConversionMode.ToString))

    End Sub

    ''' <summary>
    ''' Gets the Output Path for a File
    ''' </summary>
    ''' <param name="inputFile">
    ''' String Existing Path
    ''' </param>
    ''' <returns>
    ''' String Output Directory
    ''' </returns>
    Public Function GetOutputFolder(ByVal inputFile As String) As String
        ' FileInfo needs only a path string, not an existing file. DirectoryName gives the folder
        ' part, so "C:\Music\a.m4a" returns "C:\Music\".
        If UseSourceFolder Then
            Dim info As System.IO.FileInfo = New FileInfo(inputFile)
            Dim folder As String = (info.DirectoryName)
            AppendBackslash(folder)
            Return folder
        Else
            ' The default folder (GetDefaultOutputFolder) has no trailing separator: a backslash is added then.
            Dim folder As String = OutputFolder
            If Right(folder, 1) <> "/" Then AppendBackslash(folder)
            Return folder
        End If

    End Function


    ''' <summary>
    ''' Leaves WorkFolder ending in exactly one backslash added by this code; a value already ending
    ''' in one is unchanged.
    ''' </summary>
    Public Sub EnsureWorkFolderSlash()
        If Right(WorkFolder, 1) <> "\" Then
            WorkFolder = WorkFolder & "\"
        End If

    End Sub


    ''' <summary>
    ''' Appends Remaining File Path for Use in Our Audio Engine
    ''' </summary>
    ''' <param name="path">
    ''' String Existing Input Path
    ''' </param>
    Public Sub AppendBackslash(ByRef path As String)
        ' Changes the caller's variable through ByRef, so "C:\Out" becomes "C:\Out\" while
        ' "C:\Out\" stays as it is.
        If Right(path, 1) <> "\" Then
            path = path & "\"
        End If
    End Sub

    ''' <summary>
    ''' Writes the Existing Timer Settings to the INI File.
    ''' </summary>
    Public Sub SaveWorkSettings()
        ' WorkFolder goes under InPath in one section, and the three timing values go under
        ' another section as Resolution, Intervals and Interval.
        IniFile.WriteIniString(StringTable.rt(-116398676), "InPath", WorkFolder)
        IniFile.WriteIniString(StringTable.rt(-116398635), "Resolution", SleepMs.ToString)
        IniFile.WriteIniString(StringTable.rt(-116398635), "Intervals", TimeoutSeconds.ToString)
        IniFile.WriteIniString(StringTable.rt(-116398635), "Interval", Offset.ToString)
    End Sub


#End Region

#Region " Returns the Current Local Temp Path "

    ''' <summary>
    ''' Gets the MS Local Application Temporary Directory
    ''' </summary>
    ''' <returns></returns>
    Public Function GetTempFolder() As String
        ' GetTempPath normally ends with a separator, so the else branch appends the folder name
        ' directly. The returned path has no trailing separator, and the folder is created when
        ' missing.
        Dim _Path As String = System.IO.Path.GetTempPath()
        If Mid(_Path, _Path.Length, 1) <> Path.DirectorySeparatorChar Then
            _Path = _Path & "\M4AAudioConverter"
        Else
            _Path = _Path & "M4AAudioConverter"
        End If

        If Not System.IO.Directory.Exists(_Path) Then
            System.IO.Directory.CreateDirectory(_Path)
        End If
        Return _Path
    End Function

#End Region

#Region " Reads the Current Binary Reader Stream for the Bit Rate "

    Public Function ReadInt24(ByVal reader As System.IO.BinaryReader) As Integer
        ' This zero-filled array is used only if ReadBytes throws an IOException, in which case
        ' the result is 0. Near the end of the stream ReadBytes returns fewer than three bytes,
        ' and only those are combined, so an empty read also gives 0.
        Dim bytes As Byte() = New Byte(2) {}

        Try
            bytes = reader.ReadBytes(3)
        Catch ex As System.IO.IOException

        End Try
        Return BytesToInteger(bytes)
    End Function

    Private Function BytesToInteger(ByVal bytes() As Byte) As Integer
        Dim result As Integer = 0
        Dim start As Integer = 0

        For index As Integer = start To bytes.Length - 1

            ' Bytes are combined most significant first. For example, 01 02 03 gives &H010203,
            ' which is 66051.
            result = result << 8
            result = result + (bytes(index) And &HFF)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Reads the Number of Information Bits
    ''' </summary>
    ''' <param name="value">
    ''' Value to Parse
    ''' </param>
    ''' <param name="bitCount">
    ''' Number of Bits to Parse
    ''' </param>
    ''' <returns>
    ''' Integer Parsed Value
    ''' </returns>
    Public Function ExtractHighBits(ByVal value As Long, ByVal bitCount As Integer) As Integer

        ' Shift operators bind looser than subtraction, so this shifts right by 64 minus bitCount
        ' and keeps the top bitCount bits. For example, bitCount 4 on &H3000000000000000 gives 3.
        ' The shift is arithmetic, so a set top bit yields a negative result.
        Dim bits As Integer = CInt(Fix(value >> 64 - bitCount))

        value = value << bitCount

        Return bits

    End Function

    Public Function AppendBits(ByVal value As Long, ByVal bitCount As Integer, ByVal bits As Integer) As Long
        ' The UInteger literal makes the mask a positive Long with the low 32 bits set; shifting
        ' it right by 32 minus bitCount leaves bitCount ones.
        Dim mask As Long = &HFFFFFFFFUI

        mask = mask >> (32 - bitCount)
        ' Makes room for bitCount bits and puts the masked bits in the gap. For example, value 5,
        ' bitCount 3 and bits 6 give mask 7, 5 shifted left 3 is 40, and 40 Or 6 is 46.
        value = (value << bitCount) Or (bits And mask)
        Return value
    End Function
#End Region

End Module
