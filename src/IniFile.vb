''' <summary>
''' The INI functions read and write the INI file in managed code.
''' </summary>
Module IniFile


#Region " Shell Method Utility "

    ''' <summary>
    ''' Runs the Shell Execute Method
    ''' </summary>
    ''' <param name="hwnd">
    ''' Integer Owner Window Handle
    ''' </param>
    ''' <param name="lpOperation">
    ''' String Operation to Perform
    ''' </param>
    ''' <param name="lpFile">
    ''' String File to Execute
    ''' </param>
    ''' <param name="lpParameters">
    ''' String Parameters
    ''' </param>
    ''' <param name="lpDirectory">
    ''' String Working Directory
    ''' </param>
    ''' <param name="nShowCmd">
    ''' Integer Show Command
    ''' </param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Instead of using the Shell Keyword it has been evaled to use 
    ''' Shell Execute Function in the Shell32.dll for Enhanced Functionality
    ''' </remarks>
    Private Function ShellExecute(ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
        ' Opens the file or folder with the desktop's handler; above 32 means success.
        Try
            ' Mono's shell execute does not reach xdg-open for a folder or a link, so elsewhere than
            ' on Windows the desktop's opener is called directly.
            If IO.Path.DirectorySeparatorChar = "/"c Then
                Process.Start(New ProcessStartInfo("xdg-open", """" & lpFile.Replace("\", "/") & """") With {.UseShellExecute = False})
            Else
                Process.Start(New ProcessStartInfo(lpFile) With {.UseShellExecute = True, .WorkingDirectory = lpDirectory})
            End If
            Return 42
        Catch ex As Exception
            Return 2
        End Try
    End Function

#End Region

#Region "API Calls for INI Management"
    ''' <summary>
    ''' Gets Access to the  Native Windows INI Manager Utility
    ''' </summary>
    ''' <param name="_Section">
    ''' String Section Header
    ''' </param>
    ''' <param name="_Key">
    ''' String Name Field
    ''' </param>
    ''' <param name="_Default">
    ''' String Key Field
    ''' </param>
    ''' <param name="_Retval">
    ''' StringBuilder Instance of String Builder Object
    ''' </param>
    ''' <param name="_Size">
    ''' Max value of StringBuilder
    ''' </param>
    ''' <param name="_FileName">
    ''' String Name of INI File
    ''' </param>
    ''' <returns>
    ''' Integer Operation Result
    ''' </returns>
    Private Function GetPrivateProfileString( _
      ByVal _Section As String, ByVal _Key As String, ByVal _Default As String, _
      ByVal _Retval As System.Text.StringBuilder, ByVal _Size As Integer, ByVal _FileName As String) As Integer
        Dim lines As List(Of String) = ReadIniLines(_FileName)
        Dim index As Integer = FindIniKey(lines, _Section, _Key)
        Dim value As String = _Default
        If index >= 0 Then value = lines(index).Substring(lines(index).IndexOf("=") + 1)
        If value.Length >= _Size Then value = value.Substring(0, _Size - 1)
        _Retval.Append(value)
        Return value.Length
    End Function

    ''' <summary>
    ''' Delegates the Task of Writing to an INI File to the Native Windows System
    ''' Utility
    ''' </summary>
    ''' <param name="_Section">
    ''' String Section Name where the Key Apears
    ''' </param>
    ''' <param name="_Key">
    ''' String Key Field Name to Add
    ''' </param>
    ''' <param name="_Value">
    ''' String Value Associated to the Key Field
    ''' </param>
    ''' <param name="_FileName">
    ''' String Name of the INI File
    ''' </param>
    ''' <returns>
    ''' Long
    ''' </returns>
    Private Function WritePrivateProfileString( _
   ByVal _Section As String, ByVal _Key As String, ByVal _Value As String, _
   ByVal _FileName As String) As Long
        Dim lines As List(Of String) = ReadIniLines(_FileName)
        Dim index As Integer = FindIniKey(lines, _Section, _Key)
        If index >= 0 Then
            ' A value of Nothing deletes the key.
            If _Value Is Nothing Then lines.RemoveAt(index) Else lines(index) = _Key & "=" & _Value
        ElseIf _Value IsNot Nothing Then
            Dim header As Integer = lines.FindIndex(Function(l) String.Equals(l.Trim(), "[" & _Section & "]", StringComparison.OrdinalIgnoreCase))
            If header < 0 Then
                lines.Add("[" & _Section & "]")
                header = lines.Count - 1
            End If
            lines.Insert(header + 1, _Key & "=" & _Value)
        End If
        System.IO.File.WriteAllLines(_FileName, lines)
        Return 1
    End Function

    Private Function ReadIniLines(ByVal _FileName As String) As List(Of String)
        If Not System.IO.File.Exists(_FileName) Then Return New List(Of String)
        Return New List(Of String)(System.IO.File.ReadAllLines(_FileName))
    End Function

    ''' <summary>
    ''' The line of the key in the section, or -1. Section and key names ignore case.
    ''' </summary>
    Private Function FindIniKey(ByVal lines As List(Of String), ByVal _Section As String, ByVal _Key As String) As Integer
        Dim inSection As Boolean = False
        For index As Integer = 0 To lines.Count - 1
            Dim line As String = lines(index).Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                inSection = String.Equals(line, "[" & _Section & "]", StringComparison.OrdinalIgnoreCase)
            ElseIf inSection AndAlso line.Contains("=") AndAlso String.Equals(line.Substring(0, line.IndexOf("=")).Trim(), _Key, StringComparison.OrdinalIgnoreCase) Then
                Return index
            End If
        Next
        Return -1
    End Function


    ''' <summary>
    ''' Gets the Names of all Sections of an INI File from the Native Windows System
    ''' Utility
    ''' </summary>
    ''' <param name="_section">
    ''' Buffer for the Section Names
    ''' </param>
    ''' <param name="nSize">
    ''' nSize 
    ''' </param>
    ''' <param name="_FileName">
    ''' String Name of the INI File
    ''' </param>
    ''' <returns>
    ''' Integer 
    ''' </returns>
    Private Function GetPrivateProfileSectionNames(ByVal _section() As Byte, ByVal _
                    nSize As Integer, ByVal _FileName As String) As Integer
        Dim names As New System.Text.StringBuilder
        For Each line As String In ReadIniLines(_FileName)
            line = line.Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then names.Append(line.Substring(1, line.Length - 2) & Chr(0))
        Next
        Dim count As Integer = System.Text.Encoding.ASCII.GetBytes(names.ToString(), 0, Math.Min(names.Length, nSize - 1), _section, 0)
        _section(count) = 0
        Return count
    End Function
#End Region

#Region "Common INI File Functions in Module"

#Region " AppData Directories Locator "
    ''' <summary>
    ''' Only GetAppDataFolder assigns this path, so it must run before the first ReadIniString or
    ''' WriteIniString.
    ''' </summary>
    Private IniPath As String
    Public AppFolder, StartupFolder As String
    Public UseAppData As Boolean = True
    ''' <summary>
    ''' Gets the default User Application Data Dir and Local App Data Dir as its Own Subfolder
    ''' </summary>
    ''' <returns>
    ''' String Path to the INI File
    ''' </returns>
    Public Function GetAppDataFolder() As String
        ' Errors, including a failed MkDir, are skipped and the path is still returned.
        On Error Resume Next
        Dim iniFilePath As String
        iniFilePath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

        Dim lastChar, startupLastChar As String
        lastChar = iniFilePath.Substring(iniFilePath.Length - 1, 1)
        If lastChar <> "\" Then
            iniFilePath = iniFilePath & "\"
        End If

        If DirectoryExists(iniFilePath) Then
            ' In this branch AppFolder ends without a backslash, while the fallback branch below
            ' ends with one.
            AppFolder = iniFilePath
            AppFolder = AppFolder & "M4A DVR Converters"

            If Not DirectoryExists(AppFolder) Then
                MkDir(AppFolder)
            End If

            iniFilePath = iniFilePath & "M4A DVR Converters"

            If Not DirectoryExists(iniFilePath) Then
                MkDir(iniFilePath)
            End If

            ' The result is the roaming ApplicationData folder plus "M4A DVR
            ' Converters\M4A_DVR_Converter.ini".
            iniFilePath = iniFilePath & "\M4A_DVR_Converter.ini"
        Else
            'We decided to implement a contingancy on this one

            AppFolder = Application.StartupPath
            startupLastChar = AppFolder.Substring(AppFolder.Length - 1, 1)
            If startupLastChar <> "\" Then
                AppFolder = AppFolder & "\"
            End If
            ' StartupFolder is assigned only on this branch. On the normal path it keeps its
            ' previous value.
            StartupFolder = AppFolder
            iniFilePath = AppFolder & "M4A_DVR_Converter.ini"
        End If
        IniPath = iniFilePath
        Return iniFilePath
    End Function


    ''' <summary>
    ''' Removes the INI File From the Cache
    ''' </summary>
    ''' <remarks>
    ''' This ensures that the File in Memory is not used when it is Updated.
    ''' </remarks>
    Public Sub DeleteConfigFile()
        ' Kill raises an error when the file does not exist.
        Kill(IniPath)
    End Sub


    ''' <summary>
    ''' Tests the Existance of a Directory
    ''' </summary>
    ''' <param name="pathSpec">
    ''' String Path Name
    ''' </param>
    ''' <returns>
    ''' Boolean 
    ''' </returns>
    Public Function DirectoryExists(ByVal pathSpec As String) As Boolean

        ' DirectoryInfo.Exists is False for a file path and when the check itself fails. An empty
        ' string throws from the constructor.
        Dim info As New System.IO.DirectoryInfo(pathSpec)
        Return info.Exists
    End Function

    ''' <summary>
    ''' Tests if specifed File Exists
    ''' </summary>
    ''' <param name="filePath">
    ''' String File Name
    ''' </param>
    ''' <returns>
    ''' Boolean
    ''' </returns>
    Public Function FileExists(ByVal filePath As String) As Boolean
        On Error Resume Next
        ' Any error from FileLen, such as a missing file or denied access, makes Err.Number
        ' positive and the result False.
        Dim length As Long = FileLen(filePath)
        Dim exists As Boolean = Err.Number <= 0
        On Error GoTo 0
        Return exists
    End Function

#End Region

#Region " Writes a Key to an INI File "

    ''' <summary>
    ''' Runs the Shell Execute Method on a File
    ''' </summary>
    ''' <param name="filePath">
    ''' String File to Execute
    ''' </param>
    ''' <param name="workingFolder">
    ''' String Working Directory
    ''' </param>
    ''' <param name="extra">
    ''' String Not Used
    ''' </param>
    ''' <returns>
    ''' Long Result of Shell Execute
    ''' </returns>
    Public Function RunShellCommand(ByVal filePath As String, ByVal workingFolder As String, ByVal extra As String) As Long

        Dim windowHandle As Integer = 0
        Dim operation As String = "open"
        Dim parameters As String = String.Empty
        Dim result As Long
        result = ShellExecute(windowHandle, operation, filePath, parameters, workingFolder, 1)
        Return result
    End Function


    ''' <summary>
    ''' Retrieves the Value of an Ini Key using the Default INI File
    ''' </summary>
    ''' <param name="section">
    ''' String Name of Section where Key is found
    ''' </param>
    ''' <param name="key">
    ''' String Name of the Key to Access
    ''' </param>
    ''' <returns>
    ''' String Lookup Value
    ''' </returns>
    Public Function ReadIniString(ByVal section As String, ByVal key As String) As String

        ' This empty default is what comes back for a missing key or section, which is why callers
        ' test for String.Empty.
        Dim RetVal As String = System.String.Empty
        Try
            ' Values longer than 32767 characters are cut off at the buffer size.
            Dim StringBuilder As New System.Text.StringBuilder(32768)
            GetPrivateProfileString(section, key, RetVal, StringBuilder, 32768, IniPath)
            ReadIniString = StringBuilder.ToString()
        Catch ex As Exception
            ReadIniString = RetVal
        End Try

    End Function

    ''' <summary>
    ''' Writes the Key to the INI File 
    ''' </summary>
    ''' <param name="section">
    ''' String Name of the Section where the Value is
    ''' </param>
    ''' <param name="key">
    ''' String Name of Key to Update
    ''' </param>
    ''' <param name="value">
    ''' Value to Assign to the Key
    ''' </param>
    ''' <returns>
    ''' Object Result of the Update
    ''' </returns>
    Public Function WriteIniString(ByVal section As String, ByVal key As String, ByVal value As String) As Object

        ' WritePrivateProfileString creates the file, section and key as needed. Its
        ' nonzero-on-success result is returned boxed as Object.
        Return WritePrivateProfileString(section, key, value, IniPath)
    End Function
#End Region

#Region " Reads a Key from a File "
    Public Function ReadIniValue(ByVal section As String, ByVal key As String) As Object
        Return ReadIniString(section, key)
    End Function

    ''' <summary>
    ''' Gets the List of Sections in the Ini File
    ''' </summary>
    ''' <returns>
    ''' ArrayList List of Sections
    ''' </returns>
    Public Function ReadIniSectionNames() As ArrayList
        Dim sections As New ArrayList
        Dim buffer() As Byte
        ' Holds 32769 bytes while only 32768 are offered to the API, leaving one spare byte.
        ReDim buffer(32768)
        Dim position, lastPosition As Integer
        lastPosition = 0
        Try
            ' The result is the count of characters copied, without the final null. 0 leaves the
            ' list empty.
            position = GetPrivateProfileSectionNames(buffer, 32768, IniPath)
        Catch
            Return sections
        End Try
        ' ASCII decoding turns bytes above 127 into question marks, so section names with such
        ' characters do not come back intact.
        Dim encoding As New System.Text.ASCIIEncoding
        If position > 0 Then
            Dim names As String = encoding.GetString(buffer)
            position = 0
            lastPosition = -1
            ' Names are separated by single nulls and end with a double null. "A\0B\0\0" yields A
            ' and B, and the loop stops at the empty gap between the two final nulls.
            Do
                position = names.IndexOf(Chr(0), lastPosition + 1)
                If (position - lastPosition) = 1 Then Exit Do
                If position = -1 Then Exit Do
                Try
                    sections.Add(names.Substring(lastPosition + 1, position - lastPosition - 1))
                Catch
                End Try
                lastPosition = position
            Loop
        End If
        Return sections
    End Function

#End Region

#End Region

End Module
