Imports System.Threading
''' <summary>
''' Locates the conversion library file, probes it through avLib.converter and, when the probe
''' succeeds, copies it into the program folder and makes it the default MP3 encoder.
''' </summary>
Public NotInheritable Class DefaultMp3Configurator
    Private converter As avLib.converter
    Private searchThread As Thread

    Private Delegate Sub SuccessCallback()
    Private Delegate Sub ProgressCallback()
    Private Delegate Sub FailureCallback()
    Private initializationInvokeCallback As SuccessCallback
    Private conversionCallback As SuccessCallback
    Private initializationErrorCallBack As SuccessCallback

    ''' <summary>
    ''' Does nothing when the file is missing. A sampleRate below zero after init counts as failure
    ''' and clears LamePath and EncoderFound.
    ''' </summary>
    Public Sub CheckEncoder(ByVal filepath As String)
        If System.IO.File.Exists(filepath) Then
            Dim sampleRate As Long = 0
            Dim frameSize As Long = 0

            converter = New avLib.converter
            Call converter.init(filepath, sampleRate, frameSize)

            ' The converter only probes the file, so BASS is unloaded before the result is acted
            ' on.
            Call converter.unloadBass()

            If sampleRate > -1 Then
                AppSettings.LamePath = filepath
                AppSettings.EncoderFound = True

                Call Me.initializationInvokeCallback?.Invoke()
            Else
                AppSettings.LamePath = String.Empty
                AppSettings.EncoderFound = False

                Call Me.initializationErrorCallBack?.Invoke()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Tries the System folder first, then searches Program Files recursively.
    ''' </summary>
    Private Sub SearchForLame()
        Dim filepath As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
        If Right(filepath, 1) <> "\"c Then filepath += "\"c
        filepath += "lame_enc.dll"

        If System.IO.File.Exists(filepath) Then
            Dim sampleRate As Long = 0
            Dim frameSize As Long = 0

            converter = New avLib.converter
            Call converter.init(filepath, sampleRate, frameSize)

            Call converter.unloadBass()

            If sampleRate > -1 Then
                AppSettings.LamePath = filepath
                AppSettings.EncoderFound = True

                Call Me.initializationInvokeCallback?.Invoke()

                Call AppSettings.MainInstance.trySetDefaultMp3()
            End If

        Else
            'check in program files first
            filepath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
            If Right(filepath, 1) <> "\"c Then filepath += "\"c
            Dim parentdir As New System.IO.DirectoryInfo(filepath)
            For Each fileobj As System.IO.FileInfo In parentdir.GetFiles
                ' Only the file name is lowercased, so this matches only if
                ' "lame_enc.dll" is lowercase.
                If fileobj.Name.ToLower = "lame_enc.dll" Then
                    AppSettings.LamePath = fileobj.FullName
                    AppSettings.EncoderFound = True
                End If
            Next

            For Each dirobj As System.IO.DirectoryInfo In parentdir.GetDirectories
                Call SearchFolderForLame(dirobj.FullName)
                If AppSettings.EncoderFound Then Exit For
            Next
        End If

        ' Runs on both branches, with whatever path LamePath holds at this point.
        Dim sampleRateNew As Long = 0
        Dim frameSizeNew As Long = 0

        converter = New avLib.converter
        Call converter.init(AppSettings.LamePath, sampleRateNew, frameSizeNew)

        Call converter.unloadBass()


        If sampleRateNew > -1 Then
            Call Me.initializationInvokeCallback?.Invoke()
            Dim pathToMove As String = IniFile.AppFolder & StringTable.rt(-116412733)
            Try
                ' LamePath moves to the copy only after the copy succeeds. A failed copy leaves
                ' LamePath on the found path, which is then made the default.
                Call System.IO.File.Copy(AppSettings.LamePath, pathToMove, True)
                AppSettings.LamePath = pathToMove

                Call AppSettings.MainInstance.trySetDefaultMp3()

            Catch ex As Exception
                Call AppSettings.MainInstance.trySetDefaultMp3()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' The callbacks from SearchForLame fire on this background thread, not the UI thread.
    ''' </summary>
    Public Sub StartSearch()
        Me.searchThread = New Thread(AddressOf SearchForLame)
        Me.searchThread.Name = "AAC_INIT_THREAD"
        Me.searchThread.Start()
    End Sub

    ''' <summary>
    ''' Searches depth-first, setting EncoderFound once found. An exception in a folder
    ''' ends the search of that folder and its remaining subfolders.
    ''' </summary>
    Private Sub SearchFolderForLame(ByVal strPath As String)
        Try
            Dim foldObjParent As New System.IO.DirectoryInfo(strPath)
            For Each fileobj As System.IO.FileInfo In foldObjParent.GetFiles
                If fileobj.Name.ToLower = "lame_enc.dll" Then
                    AppSettings.LamePath = fileobj.FullName
                    AppSettings.EncoderFound = True
                End If
            Next

            If AppSettings.EncoderFound Then Exit Sub

            For Each dirobj As System.IO.DirectoryInfo In foldObjParent.GetDirectories
                Call SearchFolderForLame(dirobj.FullName)
            Next

            If AppSettings.EncoderFound Then Exit Sub

        Catch ex As Exception

        End Try
    End Sub

End Class
