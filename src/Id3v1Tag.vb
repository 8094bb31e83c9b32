Imports System.IO

''' <summary>
''' you must set the path to the mp3 file in the constructor, or the SetFilePath() method
''' before calling any of its functions
''' </summary>
Public NotInheritable Class Id3v1Tag
    ''' <summary>
    ''' Set only by SetFilePath, and only to a path that existed at that moment. ReadTag and
    ''' WriteTag open whatever path it holds.
    ''' </summary>
    Dim strFile As String
    Dim bttag As Boolean
    ''' <summary>
    ''' Indexed by TagField values 0 to 6. Fields stay Nothing until a read or SetField fills them.
    ''' </summary>
    Dim aryFileTag(7) As Object
    Public Sub New(Optional ByVal FilePath As String = "")
        If FilePath <> String.Empty Then
            SetFilePath(FilePath)
        End If
    End Sub
    Public Function GetFilePath() As String
        Return strFile
    End Function
    ''' <summary>
    ''' A path to a missing file is ignored, so the previous path and fields are kept.
    ''' </summary>
    Public Sub SetFilePath(ByVal FilePath As String)
        If IO.File.Exists(FilePath) = True Then
            strFile = FilePath
            'load the tag from file
            ReadTag()
        End If
    End Sub
    Public Function IsTagPresent() As Boolean
        Return bttag
    End Function
    Public Function GetField(ByVal t As TagField) As Object
        Return aryFileTag(t)
    End Function
    Public Sub SetField(ByVal t As TagField, ByVal value As Object)
        aryFileTag(t) = value
    End Sub
#Region "ReadTag"
    ''' <summary>
    ''' The tag is the last 128 bytes: header 3, title 30, artist 30, album 30, year 4, comment 28,
    ''' then three single bytes.
    ''' </summary>
    Public Sub ReadTag()
        Dim bZero As Byte
        Dim bgenre2 As Byte
        Dim bTrack As Byte
        Dim FileNumber As Integer
        Dim lngFileLength As Long
        ' FileGet reads as many bytes as each string is long, so these preset widths decide the
        ' field sizes.
        Dim strHeader As String = New String(" ", 3)
        Dim strTitle As String = New String(" ", 30)
        Dim strArtist As String = New String(" ", 30)
        Dim strAlbum As String = New String(" ", 30)
        Dim strYear As String = New String(" ", 4)
        Dim strComment As String = New String(" ", 28)
        FileNumber = FreeFile()
        FileOpen(FileNumber, strFile, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite)
        lngFileLength = LOF(FileNumber)

        ' A file of 128 bytes or less has no tag, so bttag is cleared and all fields are Nothing.
        If lngFileLength > 128 Then
            ' Positions are 1-based, so in a 1000-byte file the header starts at 873 and the tag
            ' fills 873 to 1000.
            FileGet(FileNumber, strHeader, lngFileLength - 127, True)
            If strHeader.ToUpper() <> "TAG" Then
                bttag = False
                aryFileTag(TagField.TITLE) = String.Empty
                aryFileTag(TagField.ARTIST) = String.Empty
                aryFileTag(TagField.ALBUM) = String.Empty
                aryFileTag(TagField.YEAR) = String.Empty
                aryFileTag(TagField.TRACKNR) = String.Empty
                aryFileTag(TagField.COMMENT) = String.Empty
                aryFileTag(TagField.GENRE) = String.Empty
            Else
                bttag = True
                FileGet(FileNumber, strTitle)
                FileGet(FileNumber, strArtist)
                FileGet(FileNumber, strAlbum)
                FileGet(FileNumber, strYear)
                FileGet(FileNumber, strComment)
                ' bZero is read only to step over that byte and is not stored.
                FileGet(FileNumber, bZero)
                FileGet(FileNumber, bTrack)
                FileGet(FileNumber, bgenre2)

                ' The fields are padded with zero bytes or spaces, which are not part of the text.
                aryFileTag(TagField.TITLE) = strTitle.TrimEnd(Chr(0), " "c)
                aryFileTag(TagField.ARTIST) = strArtist.TrimEnd(Chr(0), " "c)
                aryFileTag(TagField.ALBUM) = strAlbum.TrimEnd(Chr(0), " "c)
                aryFileTag(TagField.YEAR) = strYear.TrimEnd(Chr(0), " "c)
                aryFileTag(TagField.TRACKNR) = bTrack
                aryFileTag(TagField.COMMENT) = strComment.TrimEnd(Chr(0), " "c)
                aryFileTag(TagField.GENRE) = bgenre2
            End If
        Else
            bttag = False
            ReDim aryFileTag(7)
        End If
        Dim FileNumberA(0) As Integer
        FileNumberA(0) = FileNumber
        FileClose(FileNumberA)
    End Sub
#End Region

    ''' <summary>
    '''  saves the id3v1 tag to the file specified
    ''' </summary>
    Public Sub WriteTag()
        Dim bZero As Byte
        Dim bgenre2 As Byte
        Dim bTrack As Byte
        Dim FileNumber As Integer
        Dim lngFileLength As Long
        Dim strHeader As String = New String(" ", 3)
        Dim strTitle As String = New String(" ", 30)
        Dim strArtist As String = New String(" ", 30)
        Dim strAlbum As String = New String(" ", 30)
        Dim strYear As String = New String(" ", 4)
        Dim strComment As String = New String(" ", 28)
        FileNumber = FreeFile()
        FileOpen(FileNumber, strFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockWrite)
        ' An error before On Error Resume Next closes the file at closeFile and is raised again.
        On Error GoTo closeFile
        lngFileLength = LOF(FileNumber)

        If lngFileLength > 0 Then
            If lngFileLength > 128 Then
                ' Reading the header leaves the position right after it, so an existing tag is
                ' overwritten in place.
                FileGet(FileNumber, strHeader, lngFileLength - 127)
                If strHeader.ToUpper() <> "TAG" Then
                    ' Without a header, "TAG" is written just past the last byte and the fields
                    ' follow it, so the file grows by 128 bytes.
                    Seek(FileNumber, lngFileLength + 1)
                    strHeader = "TAG"
                    FilePut(FileNumber, strHeader)
                End If
                ' LSet pads with spaces or cuts to the width, so each field takes exactly its byte
                ' count; "Abc" becomes "Abc" plus 27 spaces.
                strTitle = LSet(aryFileTag(TagField.TITLE), Len(strTitle))
                strArtist = LSet(aryFileTag(TagField.ARTIST), Len(strArtist))
                strAlbum = LSet(aryFileTag(TagField.ALBUM), Len(strAlbum))
                strYear = LSet(aryFileTag(TagField.YEAR), Len(strYear))
                ' Nothing also equals String.Empty here, so an unset track number writes 0. CStr
                ' lets a track number read from the file as a Byte be compared as text.
                If CStr(aryFileTag(TagField.TRACKNR)) = String.Empty Then
                    bTrack = 0
                Else
                    bTrack = Val(aryFileTag(TagField.TRACKNR))
                End If
                On Error Resume Next
                strComment = LSet(aryFileTag(TagField.COMMENT), Len(strComment))

                ' An empty or unset genre writes 12; a genre Byte read from the file is kept.
                If CStr(aryFileTag(TagField.GENRE)) = String.Empty Then
                    bgenre2 = 12
                Else
                    bgenre2 = Val(aryFileTag(TagField.GENRE))
                End If
                FilePut(FileNumber, strTitle)
                FilePut(FileNumber, strArtist)
                FilePut(FileNumber, strAlbum)
                FilePut(FileNumber, strYear)
                FilePut(FileNumber, strComment)
                ' bZero is never assigned, so a zero byte is written before the track number.
                FilePut(FileNumber, bZero)
                FilePut(FileNumber, bTrack)
                FilePut(FileNumber, bgenre2)
            End If
        End If
        Dim FileNumberA(0) As Integer
        FileNumberA(0) = FileNumber
        FileClose(FileNumberA)
        Exit Sub
closeFile:
        FileClose(FileNumber)
        Throw Err.GetException()
    End Sub

#Region "Tag property"
    Public Enum TagField As Byte
        TITLE   '0
        ARTIST  '1
        ALBUM   '2
        YEAR    '3
        TRACKNR '4
        COMMENT '5
        GENRE   '6
    End Enum
#End Region
End Class
