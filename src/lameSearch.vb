' Finds lame_enc.dll, checks that it loads through a converter, and records the outcome in the
' shared mlamePath and mlameFound fields, switching MP3 support on or off through delegate fields.
' searchLame runs DoSearch on a background thread. DoSearch tries the system folder first and
' otherwise walks Program Files depth-first through scanSub. It then checks the path it ended with
' and copies it to defaultLocation. checkLame_enc checks a path given by the caller on the calling
' thread.
Option Explicit On
Imports avLib

Public Class lameSearch
    Private myLame As converter
    Private _searchThread As Threading.Thread
    Private _EnableMP3 As EnableMP3
    Private Delegate Sub EnableMP3()
    Private _DisableMP3 As EnableMP3
    Private Delegate Sub DisableMP3()
    Private _setDefaultMP3 As EnableMP3
    Private Delegate Sub setDefaultMP3()

    Public Sub checkLame_enc(ByVal path As String)
        If IO.File.Exists(path) Then
            Dim lameV, lameS As Long
            lameV = 0 : lameS = 0
            myLame = New converterClass
            ' After init, the file counts as usable only when lameV is above -1.
            myLame.init(path, lameV, lameS)

            myLame.unloadBass()
            If lameV > -1 Then
                mlamePath = path
                mlameFound = True
                _EnableMP3()
            Else
                mlamePath = ""
                mlameFound = False
                _DisableMP3()
            End If
        End If
    End Sub
    Private Sub DoSearch()
        Dim mainDir As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
        ' Ensures a trailing backslash so the file name appends cleanly, e.g. C:\Windows\System32
        ' becomes C:\Windows\System32\lame_enc.dll.
        If Microsoft.VisualBasic.Right(mainDir, 1) <> "\" Then
            mainDir += "\"
        End If
        mainDir += "lame_enc.dll"
        If IO.File.Exists(mainDir) Then
            Dim lameV, lameS As Long
            lameV = 0 : lameS = 0
            myLame = New converterClass
            myLame.init(mainDir, lameV, lameS)

            myLame.unloadBass()
            If lameV > -1 Then
                mlamePath = mainDir
                mlameFound = True
                _EnableMP3()
                myMain.trySetDefaultMp3()
            End If
        Else
            ' The file name match is case-insensitive, so files in the Program Files root are
            ' matched first, then each subfolder until one scan sets mlameFound.
            mainDir = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
            If Microsoft.VisualBasic.Right(mainDir, 1) <> "\" Then
                mainDir += "\"
            End If
            Dim di As New IO.DirectoryInfo(mainDir)
            Dim diar As IO.FileInfo() = di.GetFiles()
            Dim dra As IO.FileInfo
            For Each dra In diar
                If dra.Name.ToLower = "lame_enc.dll" Then
                    mlamePath = dra.FullName
                    mlameFound = True
                End If
            Next
            Dim drs() As IO.DirectoryInfo = di.GetDirectories()
            Dim dr As IO.DirectoryInfo
            For Each dr In drs
                scanSub(dr.FullName)
                If mlameFound Then
                    Exit For
                End If
            Next

        End If
        ' Runs after either branch, so a DLL already checked in the system folder is checked again
        ' here. If nothing was found, mlamePath keeps whatever value it held before.
        Dim checkV, checkS As Long
        checkV = 0 : checkS = 0
        myLame = New converterClass
        myLame.init(mlamePath, checkV, checkS)

        myLame.unloadBass()
        If checkV > -1 Then
            _EnableMP3()
            ' After a failed copy mlamePath keeps the path that was found, which is then made the
            ' default.
            Try
                ' Overwrites any existing copy, and mlamePath moves to the copy only if the copy
                ' succeeds.
                IO.File.Copy(mlamePath, defaultLocation + "\Lame_Enc.dll", True)
                mlamePath = defaultLocation + "\Lame_Enc.dll"
                myMain.trySetDefaultMp3()
            Catch ex As Exception
                myMain.trySetDefaultMp3()
            End Try
        End If
    End Sub
    Public Sub searchLame()
        ' The caller returns at once, and the enable delegates and trySetDefaultMp3 are then
        ' called from this thread.
        _searchThread = New Threading.Thread(AddressOf DoSearch)
        _searchThread.Name = "search thread"
        _searchThread.Start()
    End Sub
    ''' <summary>
    ''' Recursive depth-first scan that stops descending once mlameFound is set. Any exception, such
    ''' as a denied folder, is swallowed, so that folder's subtree is skipped.
    ''' </summary>
    Private Sub scanSub(ByVal subDir As String)
        Try
            Dim di As New IO.DirectoryInfo(subDir)
            Dim diar As IO.FileInfo() = di.GetFiles()
            Dim dra As IO.FileInfo
            For Each dra In diar
                If dra.Name.ToLower = "lame_enc.dll" Then
                    mlamePath = dra.FullName
                    mlameFound = True
                End If
            Next
            If mlameFound Then Exit Sub
            Dim drs() As IO.DirectoryInfo = di.GetDirectories()
            Dim dr As IO.DirectoryInfo
            For Each dr In drs
                scanSub(dr.FullName)
            Next
            If mlameFound Then Exit Sub
        Catch : End Try
    End Sub
End Class
