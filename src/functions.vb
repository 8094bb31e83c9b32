' Shared settings and helper routines for an audio conversion program live here, as module-level
' state that the rest of the program reads and writes directly. MP3, OGG and WMA encoder settings
' are Shared fields of structures, so there is one copy of each, reached through the type name.
' retrieveCONFIGURATION fills those fields, the output folder, FLAC quality and selected output
' format from section/key pairs through ini.LireINI, and saveCONFIGURATION writes the same keys
' back through ini.EcrireINI. GetCorrectOutputPath depends on savePath, so getSavePath (called
' first inside retrieveCONFIGURATION) must have run before output paths are built. The remaining
' functions format durations, split and clean file names, cut text between markers and read
' big-endian bit and byte fields.
Imports System.Text
Imports System.IO
Imports Microsoft.Win32
Imports un4seen.bass
Imports System.Runtime.InteropServices
Module functions
    Public audioEnumCodecs As codecDetails
    Public _SelectTRACKMPEG2 As Integer
    Public mlamePath As String
    Private Declare Auto Function GetShortPathName Lib "kernel32.dll" (ByVal Path As String, ByVal ShortPath As StringBuilder, ByVal ShortPathLength As Integer) As Integer
    ''' <summary>
    ''' FLAC quality level; retrieveCONFIGURATION accepts stored values 0 to 8 and falls back to 5
    ''' for anything else.
    ''' </summary>
    Public mFlacQuality As Long = 5
    Public myMain As main
    Public fileList As New ArrayList
    Public filesToAdd As New ArrayList
    Public ValFramesScanned As Long = 0
    Public savePath As String
    Public mlameFound As Boolean = False
    ''' <summary>
    ''' Output format choice kept as a plain integer and persisted under
    ''' PARAMETERS/mOutSelectedFormat; a missing key resets it to 0.
    ''' </summary>
    Public mOutSelectedFormat As Integer = 0

    ''' <summary>
    ''' Pins the object only long enough to read its address and frees the handle before returning,
    ''' so the object is no longer pinned when the caller receives the number.
    ''' </summary>
    Public Function VarPtr(ByVal e As Object) As Long
        Dim GC As GCHandle = GCHandle.Alloc(e, GCHandleType.Pinned)
        Dim GC2 As Long = GC.AddrOfPinnedObject.ToInt64()
        GC.Free()
        Return GC2
    End Function

    Public OurLame As lameSearch = New lameSearch()

    Public Enum statOut
        streamcopy = 0
        mp3 = 1
        wav = 2
        ogg = 3
        flac = 4
        wma = 5
    End Enum

    ''' <summary>
    ''' Only version is per instance; every setting is Shared, so mOggFormat and any other instance
    ''' see the same values, and the config routines address them through the type name.
    ''' </summary>
    Public Structure oggParamsStructure
        Public version As Integer
        Public Shared mOGGCHANNEL As Integer = 2
        Public Shared mOGGBITRATE As Integer = 128
        Public Shared mOGGFREQUENCY As Integer = 44100

        Public Shared mOGGQUALITYRATE As Integer = 5
        ''' <summary>
        ''' Both OGG flags are persisted as the text "1" or "0".
        ''' </summary>
        Public Shared mOGGVBR As Boolean = False
        Public Shared mOGGQUALITY As Boolean = False
        Public Shared mOGGMINBITRATE As Integer = 128
        Public Shared mOGGMAXBITRATE As Integer = 128
    End Structure

    Public Structure wmaParamsStructure
        Public version As Integer
        Public Shared mCHANNEL As Integer = 2
        Public Shared mBITRATE As Integer = 128
        Public Shared mFREQUENCY As Integer = 44100
    End Structure

    ''' <summary>
    ''' STATUS_OK is 1 and STATUS_INVALID is 0, with the two error states numbered separately from
    ''' them.
    ''' </summary>
    Public Enum STATUSOPENFILE
        STATUS_OK = 1
        STATUS_INVALID = 0
        STATUS_NOAUDIO = 101
        STATUS_ERRORSCANNING = 102
    End Enum

    Public Structure mp3ParamsStructure
        Public version As Integer
        Public Shared mMP3BITRATE As Integer = 128
        ''' <summary>
        ''' Held as text rather than a number, so it is saved and loaded verbatim without the Val
        ''' conversion the numeric MP3 fields go through.
        ''' </summary>
        Public Shared mMP3CHANNEL As String = "Joint-stereo"
        Public Shared mMP3CRC As Integer = 0
        Public Shared mMP3COPYRIGHT As Integer = 0
        Public Shared mMP3ORIGINAL As Integer = 0
        Public Shared mMP3Private As Integer = 0
        Public Shared mMP3VBR As Integer = 0
        Public Shared mMP3Method As String = "Default"
        Public Shared mMP3MAXBITRATE As Integer = 128
        Public Shared mMP3QUALITY As String = "NORMAL"
        Public Shared mMP3VBRQUALITY As String = "VBR-7"
        Public Shared mMP3FREQUENCY As Integer = 44100
        Public Shared mMP3VBRHEADER As Integer = 0
    End Structure

    Public mOggFormat As oggParamsStructure
    Public mWmaFormat As wmaParamsStructure
    Public mMp3Format As mp3ParamsStructure
    Public DEFAULTOUTPUT As String
    ''' <summary>
    ''' SIZELIMIT, DEFAULTTIMEOUT and AUDIOONLY are written by saveConfig under the CONFIG section,
    ''' not by saveCONFIGURATION.
    ''' </summary>
    Public SIZELIMIT As Long = 500
    Public DEFAULTTIMEOUT As Long = 15
    Public AUDIOONLY As Long = 0
    Public isADDING As Boolean = False
    Public saveInPathDirectory As Boolean = True
    Public cancelAdder As Boolean = False
    Public textInfo As String = "FLV, MP4, AVI, WMV, ASF, MOV, MP3, WMA, M4A, AAC, WAV, MP2 are supported." & vbCrLf & "We are still working hard on this project to add new formats in the next versions. Please stay tuned and check for updates :-)"

    ''' <summary>
    ''' Walks backwards from the last character to the nearest backslash and returns everything
    ''' after it, e.g. "C:\music\song.mp3" gives "song.mp3". With no backslash, or with one at the
    ''' very end, the empty string set up front is returned.
    ''' </summary>
    Public Function findNameFromPath(ByVal mPath As String) As String
        Dim tmpName As String

        tmpName = New String("")
        For i As Integer = mPath.Length To 1 Step -1
            If (Mid(mPath, i, 1) = "\") Then
                tmpName = Mid(mPath, i + 1, mPath.Length - i)
                Exit For
            End If
        Next

        findNameFromPath = tmpName

    End Function

    ''' <summary>
    ''' Splits seconds into hours, minutes and seconds, e.g. 3725: h = 3725 \ 60 \ 60 = 1, rest =
    ''' 125, m = 2, rest = 5, s = 5, giving "01:02:05". The "##00" pattern pads each part to two
    ''' digits but does not truncate, so 100 hours prints as "100".
    ''' </summary>
    Public Function timeToString(ByVal val As Integer) As String
        Dim h, m, s As Integer

        Dim rest As Double
        Dim tmp As String
        Dim dbl1 As Double = val
        h = Math.Round(dbl1) \ 60 \ 60
        rest = val - h * 60 * 60
        m = Math.Round(rest) \ 60
        rest -= m * 60
        s = Math.Round(rest)
        tmp = Format(h, "##00") & ":" & Format(m, "##00") & ":" & Format(s, "##00")

        timeToString = tmp

    End Function

    ''' <summary>
    ''' Minutes are not folded into hours, so 3725 seconds gives "62:05" rather than wrapping.
    ''' </summary>
    Public Function timeToStringMinute(ByVal val As Integer) As String
        Dim m As Integer
        Dim dbl1 As Double = val

        Dim s As Integer
        Dim rest As Double
        m = val \ 60
        rest = val - m * 60

        s = Math.Round(rest)
        Dim tmp As String = Format(m, "##00") & ":" & Format(s, "##00")
        Return tmp

    End Function

    ''' <summary>
    ''' Removes every occurrence of each listed character (Chr(34) is the double quote), including
    ''' some that Windows allows in names such as # { } % ~ &amp;. For example "a:b&amp;c.mp3"
    ''' becomes "abc.mp3"; nothing is substituted in their place.
    ''' </summary>
    Public Function removeInvalidChar(ByVal filename As String) As String
        Dim tmp As String
        Dim invalidTAB() As String = New String() {"\", "/", ":", "*", "?", Chr(34), "<", ">", "|", "#", "{", "}", "%", "~", "&"}
        tmp = filename
        For i As Integer = 0 To invalidTAB.GetUpperBound(0)

            tmp = tmp.Replace(invalidTAB(i), "")

        Next
        Return tmp
    End Function

    Public Function GetShortPath(ByVal sFile As String) As String
        'This function returns short path from long path
        Dim lpszShortPath As New StringBuilder(255)
        ' The 255-character buffer caps the result; the API's returned length is not consulted, so
        ' the builder's contents are returned as they stand after the call.
        GetShortPathName(sFile, lpszShortPath, lpszShortPath.Capacity)
        Return lpszShortPath.ToString
    End Function

    ''' <summary>
    ''' Returns the text between the StringLoop-th occurrence of StringBefore and the next
    ''' StringAfter after it, using 1-based InStr positions. Example: MainString "a[x]b[y]", "[" and
    ''' "]", loop 2: first match at 2 so start 3, second match at 6 so start 7, "]" found at 8,
    ''' length 1, result "y". With CapsSensetive False all three strings are lowercased, so the
    ''' returned text is lowercase too.
    ''' </summary>
    Public Function rGetString(ByVal MainString As String, ByVal StringBefore As String, ByVal StringAfter As String, Optional ByVal StringLoop As Integer = 1, Optional ByVal CapsSensetive As Boolean = True) As String
        'Make this function NON case sensetive if wanted
        If CapsSensetive = False Then
            MainString = LCase(MainString)
            StringBefore = LCase(StringBefore)
            StringAfter = LCase(StringAfter)
        End If

        If StringLoop < 1 Then
            ' A very small check
            Return ""
        End If

        ' Locates StringBefore Start Pos
        Dim StrBefStart As Integer = InStr(1, MainString, StringBefore) + Len(StringBefore)
        Dim b As Integer

        ' InStr returns 0 on no match, so start equals Len(StringBefore) exactly when the marker
        ' was not found.
        If StrBefStart = Len(StringBefore) Then
            ' If StringBefore not found, exit
            Return ""
        End If

        If StringLoop > 1 Then
            ' We check if the given string loop is not 1
            ' and we loop the required number of times

            For t As Integer = 1 To StringLoop - 1
                ' Set the new start point
                StrBefStart = InStr(StrBefStart, MainString, StringBefore) + Len(StringBefore)

                If StrBefStart = Len(StringBefore) Then
                    ' If StringBefore not found, exit
                    Return ""
                End If
            Next
        End If

        ' Locates StringAfter's Start Pos
        Dim strAfterStart As Integer = InStr(StrBefStart, MainString, StringAfter)

        ' Calculate the EXACT length of the string we want
        b = strAfterStart - StrBefStart

        ' A missing StringAfter makes InStr return 0, giving a negative length; adjacent markers
        ' give 0. Both return an empty string.
        If b < 1 Then
            ' If there is nothing in between exit
            Return ""
        End If

        ' Extract the string from the main string and throw out the value
        rGetString = Mid(MainString, StrBefStart, b)
    End Function

    ''' <summary>
    ''' Builds a GIKTEMP subfolder under the system temp path, adding the separating backslash only
    ''' if the temp path lacks one, and creates it on first use so callers can write into the
    ''' returned path immediately.
    ''' </summary>
    Public Function getTempPathGeek() As String
        Dim tmpPath As String
        tmpPath = Path.GetTempPath

        If Mid(tmpPath, tmpPath.Length, 1) <> "\" Then
            tmpPath = tmpPath & "\GIKTEMP\"
        Else
            tmpPath = tmpPath & "GIKTEMP\"
        End If

        If Not Directory.Exists(tmpPath) Then
            Directory.CreateDirectory(tmpPath)
        End If

        Return tmpPath

    End Function

    ''' <summary>
    ''' Reads three bytes as a big-endian unsigned 24-bit value, e.g. bytes 01 02 03 give
    ''' &amp;H010203 = 66051. Near the end of the stream ReadBytes returns fewer bytes and the value
    ''' is built from those alone; if an IOException is caught, the preset three zero bytes yield 0.
    ''' </summary>
    Public Function getUI24(ByVal br As BinaryReader) As Integer
        Dim value As Integer
        Dim valueBytes(2) As Byte
        Try
            valueBytes = br.ReadBytes(3)
        Catch e As IOException

        End Try

        value = bytesToInt(valueBytes)

        Return value

    End Function

    ''' <summary>
    ''' Accumulates bytes most-significant first: each step shifts the running value left 8 bits and
    ''' adds the next byte, so {&amp;H12, &amp;H34} gives &amp;H1234.
    ''' </summary>
    Private Function bytesToInt(ByVal bytes As Byte()) As Integer
        Dim value As Integer = 0

        For i As Integer = 0 To bytes.Length - 1
            value = value << 8
            value = value + (bytes(i) And &HFF)
        Next

        Return value

    End Function

    ''' <summary>
    ''' Returns the top length bits of x, e.g. for length 4 and x starting with bits 1010 the result
    ''' is 10. The shift is arithmetic, so when the top bit of x is set the result is negative.
    ''' </summary>
    Public Function Read(ByVal x As Long, ByVal length As Integer) As Integer
        Dim temp As Integer = Fix(x >> (64 - length))
        x = x << length
        Return temp
    End Function

    ''' <summary>
    ''' Appends the low length bits of value below x. The mask starts as 32 one-bits and is shifted
    ''' right by 32 - length, e.g. length 3 gives mask 7; with x = 2 and value 13, (2 &lt;&lt; 3) Or
    ''' (13 And 7) = 16 Or 5 = 21.
    ''' </summary>
    Public Function Write(ByVal x As Long, ByVal length As Integer, ByVal value As Integer) As Long
        Dim mask As Long = &HFFFFFFFFL
        mask = mask >> (32 - length)
        x = (x << length) Or (value And mask)
        Return x
    End Function

    ''' <summary>
    ''' An empty OutputPath entry, or one naming a folder that no longer exists, falls back to the
    ''' Documents\audio\ folder, which GetSpecialFolderPath creates if needed.
    ''' </summary>
    Public Sub getSavePath()

        'INIT
        Dim tmpPath As String = ini.LireINI("PARAMETERS", "OutputPath")

        If tmpPath.Length = 0 Then
            savePath = GetSpecialFolderPath()
        Else
            If ini.FolderExists(tmpPath) Then
                savePath = tmpPath
            Else
                savePath = GetSpecialFolderPath()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Order matters: the save path is resolved first, then the language must be known before the
    ''' UI strings are applied, then the remaining keys are read. Keys that are absent leave the
    ''' current in-memory defaults untouched, except saveInPathDirectory and mOutSelectedFormat,
    ''' which are reset.
    ''' </summary>
    Public Sub retrieveCONFIGURATION()
        Dim tmp As String

        getSavePath()

        'RETRIEVE FIRST LANGUAGE

        Dim tmpValue As String

        ' Loops until a language value is stored, showing FirstLanguage each time it is still
        ' empty, so this method does not continue past here without one.
        Do

            tmpValue = ini.LireINI("LANGUE", "VALUE")
            If tmpValue <> "" Then
                Exit Do
            Else
                FirstLanguage.ShowDialog()
            End If

        Loop

        language.LoadLangue(tmpValue)
        language.setUILang()

        tmp = ini.LireINI("PARAMETERS", "saveInPathDirectory")
        If tmp.Length = 0 Then
            saveInPathDirectory = False
        Else
            ' CInt throws on non-numeric text here, unlike the encoder keys below, which go
            ' through Val. Any number other than 0 or 1 is treated as False.
            Dim value As Integer = CInt(tmp)

            If (value >= 0) And (value <= 1) Then
                If value = 0 Then
                    saveInPathDirectory = False
                Else
                    saveInPathDirectory = True
                End If
            Else
                saveInPathDirectory = False
            End If
        End If

        tmp = ini.LireINI("FLAC", "Quality")
        If tmp.Length = 0 Then
            mFlacQuality = 5
        Else
            Dim value As Integer = CInt(tmp)

            ' Only 0 through 8 are accepted; anything outside that range, like an empty entry,
            ' resets the quality to 5.
            If (value >= 0) And (value < 9) Then
                mFlacQuality = CLng(value)
            Else
                mFlacQuality = 5
            End If
        End If

        'LAME MP3
        tmp = ini.LireINI("MP3", "mLamePath")
        If tmp <> "" Then
            mlamePath = tmp
            ' The stored path is passed to checkLame_enc on a short-lived lameSearch instance
            ' rather than on the module-level OurLame.
            Dim ourLame As lameSearch = New lameSearch()
            ourLame.checkLame_enc(mlamePath)
            ourLame = Nothing
        End If

        'MP3

        tmp = ini.LireINI("MP3", "mMP3BITRATE")
        If tmp <> "" Then
            ' Val reads the leading number and ignores what follows, so "192kbps" stores 192 and
            ' non-numeric text stores 0.
            mp3ParamsStructure.mMP3BITRATE = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("MP3", "mMP3CHANNEL")
        If tmp <> "" Then
            mp3ParamsStructure.mMP3CHANNEL = tmp
        End If

        tmp = ini.LireINI("MP3", "mMP3COPYRIGHT")
        If tmp <> "" Then
            mp3ParamsStructure.mMP3COPYRIGHT = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("MP3", "mMP3CRC")
        If tmp <> "" Then
            mp3ParamsStructure.mMP3CRC = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("MP3", "mMP3FREQUENCY")
        If tmp <> "" Then
            mp3ParamsStructure.mMP3FREQUENCY = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("MP3", "mMP3MAXBITRATE")
        If tmp <> "" Then
            mp3ParamsStructure.mMP3MAXBITRATE = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("MP3", "mMP3Method")
        If tmp <> "" Then
            mp3ParamsStructure.mMP3Method = tmp
        End If

        tmp = ini.LireINI("MP3", "mMP3ORIGINAL")
        If tmp <> "" Then
            mp3ParamsStructure.mMP3ORIGINAL = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("MP3", "mMP3Private")
        If tmp <> "" Then
            mp3ParamsStructure.mMP3Private = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("MP3", "mMP3QUALITY")
        If tmp <> "" Then
            mp3ParamsStructure.mMP3QUALITY = tmp
        End If

        tmp = ini.LireINI("MP3", "mMP3VBR")
        If tmp <> "" Then
            mp3ParamsStructure.mMP3VBR = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("MP3", "mMP3VBRHEADER")
        If tmp <> "" Then
            mp3ParamsStructure.mMP3VBRHEADER = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("MP3", "mMP3VBRQUALITY")
        If tmp <> "" Then
            mp3ParamsStructure.mMP3VBRQUALITY = tmp
        End If

        tmp = ini.LireINI("OGG", "mOGGBITRATE")
        If tmp <> "" Then
            oggParamsStructure.mOGGBITRATE = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("OGG", "mOGGCHANNEL")
        If tmp <> "" Then
            oggParamsStructure.mOGGCHANNEL = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("OGG", "mOGGFREQUENCY")
        If tmp <> "" Then
            oggParamsStructure.mOGGFREQUENCY = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("OGG", "mOGGMAXBITRATE")
        If tmp <> "" Then
            oggParamsStructure.mOGGMAXBITRATE = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("OGG", "mOGGMINBITRATE")
        If tmp <> "" Then
            oggParamsStructure.mOGGMINBITRATE = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("OGG", "mOGGQUALITY")
        If tmp <> "" Then
            ' Only the exact strings "0" and "1" change the flag; any other text leaves the
            ' current value as it was.
            If tmp = "0" Then
                oggParamsStructure.mOGGQUALITY = False
            End If
            If tmp = "1" Then
                oggParamsStructure.mOGGQUALITY = True
            End If
        End If

        tmp = ini.LireINI("OGG", "mOGGVBR")
        If tmp <> "" Then
            If tmp = "0" Then
                oggParamsStructure.mOGGVBR = False
            End If
            If tmp = "1" Then
                oggParamsStructure.mOGGVBR = True
            End If
        End If

        tmp = ini.LireINI("OGG", "mOGGQUALITYRATE")
        If tmp <> "" Then
            oggParamsStructure.mOGGQUALITYRATE = CInt(Val(tmp))
        End If

        'WMA
        tmp = ini.LireINI("WMA", "mBITRATE")
        If tmp <> "" Then
            wmaParamsStructure.mBITRATE = CInt(Val(tmp))
        End If
        tmp = ini.LireINI("WMA", "mCHANNEL")
        If tmp <> "" Then
            wmaParamsStructure.mCHANNEL = CInt(Val(tmp))
        End If
        tmp = ini.LireINI("WMA", "mFREQUENCY")
        If tmp <> "" Then
            wmaParamsStructure.mFREQUENCY = CInt(Val(tmp))
        End If

        tmp = ini.LireINI("PARAMETERS", "mOutSelectedFormat")
        If tmp = "" Then
            mOutSelectedFormat = 0
        Else
            mOutSelectedFormat = CInt(Val(tmp))
        End If

    End Sub

    ''' <summary>
    ''' Writes back every key that retrieveCONFIGURATION reads, encoding the booleans as "1"/"0" so
    ''' they round-trip through the exact-match checks on load.
    ''' </summary>
    Public Sub saveCONFIGURATION()
        'SAVE OUTPUT PATH
        ini.EcrireINI("PARAMETERS", "OutputPath", savePath)

        If saveInPathDirectory Then
            ini.EcrireINI("PARAMETERS", "saveInPathDirectory", "1")
        Else
            ini.EcrireINI("PARAMETERS", "saveInPathDirectory", "0")
        End If

        'SAVE FLAC PARAMETERS
        ini.EcrireINI("FLAC", "Quality", Trim(mFlacQuality.ToString))

        'LAME MP3
        ini.EcrireINI("MP3", "mLamePath", mlamePath)

        'SAVE MP3

        ini.EcrireINI("MP3", "mMP3BITRATE", Trim(mp3ParamsStructure.mMP3BITRATE.ToString))
        ini.EcrireINI("MP3", "mMP3CHANNEL", Trim(mp3ParamsStructure.mMP3CHANNEL))
        ini.EcrireINI("MP3", "mMP3COPYRIGHT", Trim(mp3ParamsStructure.mMP3COPYRIGHT.ToString))
        ini.EcrireINI("MP3", "mMP3CRC", Trim(mp3ParamsStructure.mMP3CRC.ToString))
        ini.EcrireINI("MP3", "mMP3FREQUENCY", Trim(mp3ParamsStructure.mMP3FREQUENCY.ToString))
        ini.EcrireINI("MP3", "mMP3MAXBITRATE", Trim(mp3ParamsStructure.mMP3MAXBITRATE.ToString))
        ini.EcrireINI("MP3", "mMP3Method", Trim(mp3ParamsStructure.mMP3Method))
        ini.EcrireINI("MP3", "mMP3ORIGINAL", Trim(mp3ParamsStructure.mMP3ORIGINAL.ToString))
        ini.EcrireINI("MP3", "mMP3Private", Trim(mp3ParamsStructure.mMP3Private.ToString))
        ini.EcrireINI("MP3", "mMP3QUALITY", Trim(mp3ParamsStructure.mMP3QUALITY))
        ini.EcrireINI("MP3", "mMP3VBR", Trim(mp3ParamsStructure.mMP3VBR.ToString))
        ini.EcrireINI("MP3", "mMP3VBRHEADER", Trim(mp3ParamsStructure.mMP3VBRHEADER.ToString))
        ini.EcrireINI("MP3", "mMP3VBRQUALITY", Trim(mp3ParamsStructure.mMP3VBRQUALITY))

        'SAVE OGG PARAMS
        ini.EcrireINI("OGG", "mOGGBITRATE", Trim(oggParamsStructure.mOGGBITRATE.ToString))
        ini.EcrireINI("OGG", "mOGGCHANNEL", Trim(oggParamsStructure.mOGGCHANNEL.ToString))
        ini.EcrireINI("OGG", "mOGGFREQUENCY", Trim(oggParamsStructure.mOGGFREQUENCY.ToString))
        ini.EcrireINI("OGG", "mOGGMAXBITRATE", Trim(oggParamsStructure.mOGGMAXBITRATE.ToString))
        ini.EcrireINI("OGG", "mOGGMINBITRATE", Trim(oggParamsStructure.mOGGMINBITRATE.ToString))

        If oggParamsStructure.mOGGQUALITY Then
            ini.EcrireINI("OGG", "mOGGQUALITY", "1")
        Else
            ini.EcrireINI("OGG", "mOGGQUALITY", "0")
        End If

        ini.EcrireINI("OGG", "mOGGQUALITYRATE", Trim(oggParamsStructure.mOGGQUALITYRATE.ToString))
        If oggParamsStructure.mOGGVBR Then
            ini.EcrireINI("OGG", "mOGGVBR", "1")
        Else
            ini.EcrireINI("OGG", "mOGGVBR", "0")
        End If

        'SAVE WMA
        ini.EcrireINI("WMA", "mBITRATE", Trim(wmaParamsStructure.mBITRATE.ToString))
        ini.EcrireINI("WMA", "mCHANNEL", Trim(wmaParamsStructure.mCHANNEL.ToString))
        ini.EcrireINI("WMA", "mFREQUENCY", Trim(wmaParamsStructure.mFREQUENCY.ToString))

        ini.EcrireINI("PARAMETERS", "mOutSelectedFormat", Trim(mOutSelectedFormat.ToString))
    End Sub

    ''' <summary>
    ''' When saveInPathDirectory is set, the output goes next to the input file, with a trailing
    ''' backslash ensured; a root directory such as "C:\" already ends in one, so it is not doubled.
    ''' Otherwise the configured savePath is returned as is.
    ''' </summary>
    Public Function GetCorrectOutputPath(ByVal inFileName As String) As String
        If saveInPathDirectory Then

            Dim currentFileName As New FileInfo(inFileName)
            Dim resultPath As String = currentFileName.DirectoryName

            checkFormatOutputVal(resultPath)


            Return resultPath
        Else
            Return savePath
        End If
    End Function

    ''' <summary>
    ''' If DEFAULTOUTPUT is still Nothing, Right returns an empty string and the field becomes a
    ''' lone backslash.
    ''' </summary>
    Public Sub checkFormatOutput()

        If Microsoft.VisualBasic.Right(DEFAULTOUTPUT, 1) <> "\" Then
            DEFAULTOUTPUT = DEFAULTOUTPUT & "\"
        End If

    End Sub

    Public Sub checkFormatOutputVal(ByRef value As String)

        If Microsoft.VisualBasic.Right(value, 1) <> "\" Then
            value = value & "\"
        End If

    End Sub

    ''' <summary>
    ''' Uses the OUTPUT and CONFIG sections, which are separate from the PARAMETERS keys handled by
    ''' saveCONFIGURATION.
    ''' </summary>
    Public Sub saveConfig()

        ini.EcrireINI("OUTPUT", "DIR", DEFAULTOUTPUT)
        ini.EcrireINI("CONFIG", "SIZELIMIT", SIZELIMIT.ToString)
        ini.EcrireINI("CONFIG", "DEFAULTTIMEOUT", DEFAULTTIMEOUT.ToString)
        ini.EcrireINI("CONFIG", "AUDIOONLY", AUDIOONLY.ToString)

    End Sub

    ''' <summary>
    ''' Returns Documents\audio\ with a trailing backslash, creating the folder when
    ''' ini.FolderExists reports it missing, so getSavePath's fallback always names an existing
    ''' folder.
    ''' </summary>
    Public Function GetSpecialFolderPath() As String
        Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

        If Microsoft.VisualBasic.Right(path, 1) <> "\" Then
            path = path & "\"
        End If

        path = path & "audio\"
        If Not ini.FolderExists(path) Then
            MkDir(path)
        End If

        Return path
    End Function

    Public Function getHourString() As String
        ' Uses 24-hour clock fields, e.g. "14:05:09"; in a custom format the colon is the
        ' culture's time separator.
        Dim tmp As String = DateTime.Now.ToString("HH:mm:ss")
        Return tmp
    End Function

End Module
