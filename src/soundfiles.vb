' Holds one opened audio file and runs three jobs on it: reading its frame table and tags, playing
' it through BASS, and cutting or converting the part between two frame markers. scanInfo must run
' first, because it picks the demuxer whose frame sizes, byte offsets and per-frame millisecond
' times the other methods read. For non-WMA files, playback loads windows of about 60 seconds into
' a pinned byte array on a background thread. Stop, seek and marker methods called from the UI
' change shared fields that this thread polls. Conversion runs on its own thread: it copies the
' marked frames to a file, hands that file to the converter and tags the result.
Imports System.Threading
Imports Un4seen.Bass
Imports Un4seen.Bass.AddOn.Wma
Imports Un4seen.Bass.AddOn.Ac3
Imports Un4seen.Bass.AddOn.Aac
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class soundfiles


    ''' <summary>
    ''' Set by scanInfo only after a reader has opened the file. Playback, extraction and tag
    ''' reading all open this path again.
    ''' </summary>
    Public FileName As String
    Public numFrames As Long
    Public SamplesPerFrame As Long
    Public FrameGains As Long
    Public FileSizeBytes As Long
    Public AvgBitrateKbps As Long
    Public SampleRate As Long
    Public Channels As Long
    Public Filetype As String
    Public BitrateSum As Long
    Public BitRate As Long
    Public MpgVersion As Long
    Public MinGain As Integer
    Public MaxGain As Integer
    Public TotalStreamSize As Long
    ''' <summary>
    ''' Whole seconds from the demuxer. Playback windows are capped at this value, and a window
    ''' whose end equals it loads up to the last frame.
    ''' </summary>
    Public Duration As Long
    ''' <summary>
    ''' Frame indices of the start and end markers. An end of zero or less means there is no end
    ''' marker: conversion then runs to the last frame and playback to the end of the file.
    ''' </summary>
    Public xStartSample As Long
    Public xEndSample As Long
    Public xStartTime As String
    Public xEndTime As String
    ''' <summary>
    ''' Progress in percent, read by the main form's updateProgress. The maximum is set to 100 when
    ''' extraction starts.
    ''' </summary>
    Public ConverterMaxValue As Long
    Public ConverterCurValue As Long
    ''' <summary>
    ''' Last reported extraction percent, so the form is refreshed only when the rounded value
    ''' changes.
    ''' </summary>
    Private m_convalue As Long
    ''' <summary>
    ''' True while a conversion runs. Clearing it, as setCancel does, stops the extraction loop at
    ''' the next frame and skips converting and tagging.
    ''' </summary>
    Public mCONVERTING As Boolean
    Public mPlaying As Boolean
    ''' <summary>
    ''' Late-bound reader chosen by scanInfo from the file extension; calls on it are resolved at
    ''' run time.
    ''' </summary>
    Public myDemuxer As Object
    Private zoomthread As Thread
    Private musicThread As Thread
    Private mThread As Thread
    ''' <summary>
    ''' Pins mWAVData while BASS reads it as an in-memory stream. It is freed once the stream is
    ''' freed, or on release.
    ''' </summary>
    Private gchStream As GCHandle
    Private sp As BASS_FILEPROCS
    Private sLockedFilePos As Double
    ''' <summary>
    ''' End of the current playback window in seconds. Zero means it is not set yet, and
    ''' PLayMusicParameter then picks one.
    ''' </summary>
    Private doneEndPos As Double
    ''' <summary>
    ''' Bytes of the current playback window: the raw frames, with ADTS headers for raw AAC or a WAV
    ''' header for mp4 sources.
    ''' </summary>
    Private mWAVData() As Byte
    Private fsWAV As FileStream
    Private counterNeedScan As Long
    ''' <summary>
    ''' Count of bytes actually copied into mWAVData. This count, not the array size, is the stream
    ''' length given to BASS.
    ''' </summary>
    Private mWAVDataLength As Long
    ''' <summary>
    ''' BASS handle of the playing stream, or zero when there is none.
    ''' </summary>
    Private iStream As Integer
    Private mSeekLong As SeekLongHandler
    Private mSeekInt As SeekIntHandler
    Private WithEvents mOut As WaveformView
    ''' <summary>
    ''' Set when the window ends before the file does, so PlayMusic0 goes on to load the next
    ''' window. Cleared when the end marker is reached.
    ''' </summary>
    Private CurrentSpeckIsPartial As Boolean
    ''' <summary>
    ''' Seconds from the file start to the start of the current window. It is added to the in-memory
    ''' stream position to get the absolute time.
    ''' </summary>
    Private CurrentSongTotalTime As Double
    ''' <summary>
    ''' Stop request polled by the player loop; PLayMusicParameter clears it.
    ''' </summary>
    Public _mStopped As Boolean
    ''' <summary>
    ''' Absolute play position in seconds. The player loop updates it, and stop and seek reset it.
    ''' </summary>
    Public mCurrentPosPlayer As Double
    ''' <summary>
    ''' Keeps seekToPosition from handling two requests at once. It is also cleared when the player
    ''' loop starts polling and when that loop ends.
    ''' </summary>
    Private isRunning As Boolean
    ''' <summary>
    ''' First frame index of the current playback window.
    ''' </summary>
    Private startSamplePlayer As Long
    ''' <summary>
    ''' Frame where the current window stopped loading; the next window starts there.
    ''' </summary>
    Private endSamplePlayer As Long
    ''' <summary>
    ''' Width in pixels at which the waveform is drawn; the zoom methods step it by 2000.
    ''' </summary>
    Private mycount As Long
    ''' <summary>
    ''' True while LoadWaveM4aScan fills the buffer; the player loop skips label and visual updates
    ''' meanwhile.
    ''' </summary>
    Private needScan As Boolean
    ''' <summary>
    ''' Output mode: 0 keeps the container, 1 mp3, 2 wav, 3 ogg, 4 flac, 5 wma.
    ''' </summary>
    Private mMode As Integer
    Private WithEvents myConverter As avLib.converter
    ''' <summary>
    ''' Base added to converter progress. It is 50 after an extraction pass, so extraction fills the
    ''' first half of the bar and the converter the second; otherwise it is 0.
    ''' </summary>
    Private mProgressPourcentage As Integer
    ''' <summary>
    ''' Set by a seek so the player loop leaves the current window and reloads from seekStartTime.
    ''' </summary>
    Private needPLay As Boolean
    Private seekStartTime As Double
    ''' <summary>
    ''' Set when a marker moves, so the player loop redraws the overlay on its next pass.
    ''' </summary>
    Private markerChanged As Boolean
    Public m_album As String
    Public m_artist As String
    Public m_comment As String
    Public m_genre As String
    Public m_title As String
    Public m_track As String
    Public m_year As String
    ''' <summary>
    ''' File that receives the ID3v1 tag after conversion: first the extracted file, then the
    ''' converter's output once mConvert has named it.
    ''' </summary>
    Public taggableFileName As String
    ''' <summary>
    ''' True once the tag fields have been filled, either from the demuxer in scanInfo or by
    ''' retrieveTag.
    ''' </summary>
    Public TagGetDone As Boolean

    ''' <summary>
    ''' Cancels a running conversion. The extraction loop and mConvert both check mCONVERTING, and
    ''' the converter, if one exists, gets its own cancel.
    ''' </summary>
    Public Sub setCancel()
        If mCONVERTING Then mCONVERTING = False
        myConverter?.cancel()
    End Sub
    ''' <summary>
    ''' Conversion thread body. It decides whether the source can go to the converter as it is or
    ''' whether the marked frames must first be extracted to a new file. Then it converts, writes
    ''' tags and re-enables the UI. mCONVERTING stays True the whole way unless the run is
    ''' cancelled.
    ''' </summary>
    Private Sub mConvertingThread()


        mCONVERTING = True
        ' Controls are disabled for the run and enabled again at the end.
        AppSettings.MainInstance.disableDuringConversion(False)
        ConverterCurValue = 0
        AppSettings.MainInstance.updateProgress()

        Dim tmpfile As String
        Dim dotstr As String
        Dim xloop As Integer
        Dim tmpB As Boolean
        Dim tmpcmp As Boolean = False 'If it's set true the destination file will be converted
        ' Whether mConvert deletes its input afterwards; only an extracted intermediate file is
        ' deleted.
        Dim tmpDelete As Boolean = True
        Dim sbw As System.IO.BinaryWriter
        Dim fsout As System.IO.FileStream
        ' The conversion's own source stream: playback opens and closes the field of this name.
        Dim fsWAV As System.IO.FileStream
        Dim Buf() As Byte

        Dim tmpvalout As Integer
        Dim tmptotwarray As Long
        Dim outsize As Long
        Dim tmpaddtototarray As Integer
        Dim mySample As Long
        Dim tmpposition As Double
        Dim myByteArray() As Byte
        Dim sTag As Id3v1Tag


        tmpB = False
        mProgressPourcentage = 0
        ' A whole-file m4a, mp4, aac or spx conversion skips extraction and hands the source file
        ' straight to mConvert. tmpDelete is False so the source is never deleted afterwards. An end
        ' marker within the last 10 frames counts as the end of the file.
        If myDemuxer.layer() = ".m4a" And xStartSample = 0 And (xEndSample <= 0 Or xEndSample > myDemuxer.numFrames() - 10) Then
            'if it'a an m4a (aac) raw values and all files converted
            tmpDelete = False
            tmpcmp = True
            tmpfile = FileName
        ElseIf myDemuxer.layer() = ".mp4" And xStartSample = 0 And (xEndSample <= 0 Or xEndSample > myDemuxer.numFrames() - 10) Then
            'if it'a an mp4 (aac) raw values and all files converted
            tmpDelete = False
            tmpcmp = True
            tmpfile = FileName
        ElseIf myDemuxer.layer() = ".aac" And xStartSample = 0 And (xEndSample <= 0 Or xEndSample > myDemuxer.numFrames() - 10) Then
            'if it'a an aac raw values and all files converted
            tmpDelete = False
            tmpcmp = True
            tmpfile = FileName
        ElseIf myDemuxer.layer() = ".spx" And xStartSample = 0 And (xEndSample <= 0 Or xEndSample > myDemuxer.numFrames() - 10) Then
            'if it'a an spx (speex) raw values and all files converted
            tmpDelete = False
            tmpcmp = True
            tmpfile = FileName
        Else
            ' Each mode that converts sets tmpcmp, so the extracted file later goes through
            ' mConvert. Mode 0 writes the extraction straight into the output folder instead.
            If mMode = 2 Then dotstr = ".wav" : tmpcmp = True : tmpB = True
            If mMode = 4 Then dotstr = ".flac" : tmpcmp = True
            If mMode = 1 Then dotstr = ".mp3" : tmpcmp = True
            If mMode = 3 Then dotstr = ".ogg" : tmpcmp = True
            If mMode = 5 Then dotstr = ".wma" : tmpcmp = True
            If mMode = 0 Then 'if aac aac then check file name
                ' Mode 0 output name is the base name plus the demuxer's output extension. On a
                ' clash it becomes base name, destEnd, a counter starting at 1 and destSuffix,
                ' until a free name is found.
                tmpfile = (AppSettings.GetOutputFolder(FileName) & Path.GetFileNameWithoutExtension(FileName)) + myDemuxer.SupportedFormats()
                Dim counter As Integer = 1
                While System.IO.File.Exists(tmpfile)
                    tmpfile = (AppSettings.GetOutputFolder(FileName) & Path.GetFileNameWithoutExtension(FileName) & UiText.OutputName.destEnd & counter.ToString() & UiText.OutputName.destSuffix) + myDemuxer.SupportedFormats()
                    counter += 1
                End While
            Else
                ' Other modes extract to a uniquely named file in the temp folder, which mConvert
                ' deletes after converting.
                Dim tempFolder As String = AppSettings.GetTempFolder()
                Dim newGuid As Guid = Guid.NewGuid()
                tmpfile = (tempFolder & "\" & newGuid.ToString()) + myDemuxer.SupportedFormats()
            End If
            ' Tags go to the extracted file unless mConvert later names a different target.
            taggableFileName = tmpfile

            counterNeedScan = startSamplePlayer


            ' Byte offset of the first marked frame. A missing end marker becomes the last frame
            ' index.
            mySample = myDemuxer.demuxer.GetLenSample(xStartSample)
            If xEndSample <= 0 Then xEndSample = myDemuxer.demuxer.numFrames - 1

            fsWAV = System.IO.File.OpenRead(FileName)
            fsWAV.Seek(mySample, SeekOrigin.Begin)

            fsout = Nothing
            sbw = Nothing
            fsout = New FileStream(tmpfile, FileMode.Create)
            sbw = New BinaryWriter(fsout)

            ' The read buffer starts one byte larger than the first frame and grows below whenever
            ' a frame does not fit.
            ReDim myByteArray(myDemuxer.demuxer.GetSample(0))
            ConverterMaxValue = 100
            m_convalue = 0 : ConverterCurValue = 0 'Set the value of the progressbar and calculate it

            ' For mp4 sources the output begins with a WAV header. Its data length is the sum of
            ' all marked frame sizes, computed before any frame is copied.
            If myDemuxer.SupportedFormats() = ".mp4" Then  'mp4 case
                tmptotwarray = 0
                For xloop = xStartSample To xEndSample
                    tmptotwarray = tmptotwarray + myDemuxer.demuxer.GetSample(xloop)
                Next
                ' The array has 45 elements; only the first 44, the header, are written.
                Dim waventemp() As Byte = New Byte(44) {}
                writewav(waventemp, tmptotwarray)
                sbw.Write(waventemp, 0, 44)
            End If

            For xloop = xStartSample To xEndSample
                If xStartSample > xEndSample Then Exit For
                If mCONVERTING = False Then Exit For

                ' Raw AAC output gets a 7-byte ADTS header before each frame, taken from index 1
                ' of the returned buffer. For a source whose layer is not .aac, the size given to
                ' the header is one less than the frame size.
                If myDemuxer.SupportedFormats() = ".aac" Then 'raw aac case
                    If myDemuxer.layer() = ".aac" Then
                        tmpvalout = myDemuxer.demuxer.GetSample(xloop)
                    Else
                        tmpvalout = myDemuxer.demuxer.GetSample(xloop) - 1
                    End If
                    Buf = myDemuxer.demuxer.Stream_ADTS_Header(tmpvalout)
                    sbw.Write(Buf, 1, 7)
                End If

                ' Grows the buffer when this frame is as large as the buffer or larger. For .aac
                ' layers one extra byte is read, so room is made for it.
                If myDemuxer.demuxer.GetSample(xloop) >= myByteArray.GetLength(0) Then
                    If myDemuxer.layer() = ".aac" Then
                        tmpvalout = myDemuxer.demuxer.GetSample(xloop) + 1
                    Else
                        tmpvalout = myDemuxer.demuxer.GetSample(xloop)
                    End If
                    ReDim myByteArray(tmpvalout)
                End If
                ' Each frame is read at its own byte offset, so data lying between frames in the
                ' source is not copied.
                fsWAV.Seek(myDemuxer.demuxer.GetLenSample(xloop), SeekOrigin.Begin)
                If myDemuxer.layer() = ".aac" Then
                    tmpvalout = myDemuxer.demuxer.GetSample(xloop) + 1
                Else
                    tmpvalout = myDemuxer.demuxer.GetSample(xloop)
                End If

                tmpaddtototarray = fsWAV.Read(myByteArray, 0, tmpvalout)
                ' Bytes written: the frame size, one less for AAC output from a non-.aac layer,
                ' and never below zero.
                outsize = myDemuxer.demuxer.GetSample(xloop)
                If myDemuxer.SupportedFormats() = ".aac" And myDemuxer.layer() <> ".aac" Then outsize = outsize - 1
                If outsize < 0 Then outsize = 0

                sbw.Write(myByteArray, 0, outsize)

                ' Extraction progress in percent. Example: start 0, end 200, frame 50 gives 25.
                ' Markers on one frame give 100.
                tmpposition = xloop - xStartSample
                If xEndSample > xStartSample Then tmpposition = tmpposition / (xEndSample - xStartSample) Else tmpposition = 1
                tmpposition = tmpposition * 100

                ConverterCurValue = CLng(Math.Round(tmpposition))

                ' When a converter pass follows, extraction fills only 0 to 50 percent. Example:
                ' 80 percent of the way through the frames shows 40.
                If tmpcmp Then ConverterCurValue = CLng(ConverterCurValue / 2)
                If ConverterCurValue <> m_convalue Then
                    m_convalue = ConverterCurValue
                    AppSettings.MainInstance.updateProgress()
                End If
            Next

            fsWAV.Close()
            sbw.Close()
            fsout.Close()
            ' A cancelled extraction leaves neither a partial output nor a temporary file.
            If mCONVERTING = False Then System.IO.File.Delete(tmpfile)
            mProgressPourcentage = 50
        End If
        ' Fills the tag fields before conversion, so OGG and WMA output can carry them and the
        ' ID3v1 step below has values.
        retrieveTag()

        If tmpcmp And mCONVERTING Then
            ' Converts the extracted file, or the source itself in the whole-file case; this is
            ' skipped after a cancel.
            mConvert(tmpfile, CInt(ConverterCurValue), tmpDelete)
        End If

        'add iTunes tag
        If mCONVERTING And (mMode = 2 Or mMode = 1 Or (myDemuxer.SupportedFormats() = ".m4a" And mMode = 0) Or (myDemuxer.SupportedFormats() = ".mp4" And mMode = 0)) Then

            sTag = New Id3v1Tag(taggableFileName)
                sTag.SetField(Id3v1Tag.TagField.ALBUM, m_album)
                sTag.SetField(Id3v1Tag.TagField.ARTIST, m_artist)
                sTag.SetField(Id3v1Tag.TagField.COMMENT, m_comment)
                sTag.SetField(Id3v1Tag.TagField.TITLE, m_title)
                sTag.SetField(Id3v1Tag.TagField.TRACKNR, m_track)
            ' Genre names longer than three characters are stored as their index in the tag form's
            ' genre list, and if the name is not in the list no genre is set. Shorter values go
            ' through mChiffre as numbers. Example: a name at list position 17 is stored as 17.
            If Len(m_genre) > 3 Then
                For xloop = 0 To My.Forms.tagfrm.genreText.Items.Count - 1
                    If m_genre = My.Forms.tagfrm.genreText.Items(xloop) Then
                        sTag.SetField(Id3v1Tag.TagField.GENRE, xloop.ToString())
                        Exit For
                    End If
                Next
            Else
                sTag.SetField(Id3v1Tag.TagField.GENRE, mChiffre())
            End If
                sTag.SetField(Id3v1Tag.TagField.YEAR, m_year)
                sTag.WriteTag()

        End If
        ' Reached after success or a cancel; the UI is re-enabled here.
        mCONVERTING = False
        AppSettings.MainInstance.disableDuringConversion(True)


    End Sub
    ''' <summary>
    ''' The genre as a number, the form the genre list index takes; no genre stays empty.
    ''' </summary>
    Private Function mChiffre() As String
        If m_genre = "" Then Return ""
        ' Val reads leading digits, so "17" gives 17 and text with no leading digits gives 0.
        Return Val(m_genre).ToString()
    End Function
    ''' <summary>
    ''' Fills the tag fields once per file through bassTagRet. If no track number came back, it
    ''' reads the file's ID3v1 tag and, when a tag is present, replaces all seven fields from it.
    ''' </summary>
    Public Sub retrieveTag()
        If TagGetDone = False Then

            Dim tmpclass As bassTagRet
            tmpclass = New bassTagRet

            tmpclass.getTag(myDemuxer, FileName, m_album, m_artist, m_comment, m_genre, m_title, m_track, m_year)

            TagGetDone = True
            tmpclass = Nothing

        End If
        ' In VB a Nothing track also compares equal to String.Empty, so it triggers the fallback
        ' as well.
        If m_track = String.Empty Then
            Dim sTagGet As Id3v1Tag
            sTagGet = New Id3v1Tag(FileName)
            If sTagGet.IsTagPresent() Then
                m_album = sTagGet.GetField(Id3v1Tag.TagField.ALBUM)
                m_artist = sTagGet.GetField(Id3v1Tag.TagField.ARTIST)
                m_comment = sTagGet.GetField(Id3v1Tag.TagField.COMMENT)
                m_title = sTagGet.GetField(Id3v1Tag.TagField.TITLE)
                m_track = sTagGet.GetField(Id3v1Tag.TagField.TRACKNR)
                m_genre = sTagGet.GetField(Id3v1Tag.TagField.GENRE)
                m_year = sTagGet.GetField(Id3v1Tag.TagField.YEAR)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Names the output file after the source in its output folder, avoiding clashes with the same
    ''' counter scheme used in extraction, then runs the converter for the mode. e is the file to
    ''' convert. While it runs, the converter reports progress through the Progress handler below.
    ''' </summary>
    Private Sub mConvert(ByVal e As String, ByVal progress As Integer, ByVal mTmpDelete As Boolean)
        If mCONVERTING = False Then Exit Sub
        Dim extStr As String
        If mMode = 2 Then extStr = ".wav"
        If mMode = 1 Then extStr = ".mp3"
        If mMode = 3 Then extStr = ".ogg"
        If mMode = 4 Then extStr = ".flac"
        If mMode = 5 Then extStr = ".wma"

        ' Mode 0 copies e unchanged, so only the extension is chosen here.
        If mMode = 0 Then
            If myDemuxer.layer() = ".spx" Then
                extStr = ".wma"
            Else
                ' Mode 0 keeps the container, and its extension comes from the first three
                ' characters of the source's extension (layer), lowercased.
                extStr = UiText.OutputName.destPrefix & Left(Mid(myDemuxer.layer(), 2), 3).ToLower()
            End If

        End If 'aac aac
        Dim newFileName As String
        newFileName = AppSettings.GetOutputFolder(FileName) & Path.GetFileNameWithoutExtension(FileName) & extStr
        Dim counter As Integer = 1
        While System.IO.File.Exists(newFileName)
            newFileName = AppSettings.GetOutputFolder(FileName) & Path.GetFileNameWithoutExtension(FileName) & UiText.OutputName.destEnd & counter.ToString() & UiText.OutputName.destSuffix & extStr
            counter += 1
        End While
        ' From here on, the ID3v1 step tags the final output rather than the intermediate file.
        taggableFileName = newFileName
        Me.myConverter = New avLib.converterClass()
        Dim tmp1, tmp2 As Long
        tmp1 = 0
        tmp2 = 0
        ' init is given the LAME path from settings and two zero values.
        myConverter.init(AppSettings.LamePath, tmp1, tmp2)
        If mMode = 2 Then 'WAV (PCM-Uncompressed)
            myConverter.toWAV(e, newFileName)

        ElseIf mMode = 1 Then 'MP3
            myConverter.setMp3Parameters(AppSettings.OutputOptions.OutBitrate, AppSettings.OutputOptions.OutFormat, AppSettings.OutputOptions.OutChannels, AppSettings.OutputOptions.OutQuality, AppSettings.OutputOptions.OutGain, AppSettings.OutputOptions.OutStartTime, AppSettings.OutputOptions.OutEndTime, AppSettings.OutputOptions.OutExtension, AppSettings.OutputOptions.FallbackBitrate, AppSettings.OutputOptions.OutNamePattern, AppSettings.OutputOptions.OutFolderPattern, AppSettings.OutputOptions.OutSampleRate, AppSettings.OutputOptions.OutDelay)
            myConverter.toMP3(e, newFileName, 1)

        ElseIf mMode = 4 Then 'FLAC
            myConverter.setFLACQuality(CInt(AppSettings.FlacQuality))
            myConverter.toFLAC(e, newFileName, 1)
        ElseIf mMode = 3 Then 'OGG

            ' The OGG encoder takes its VBR and mono switches as bytes of 0 or 1.
            Dim vbrFlag As Long = 0
            Dim monoFlag As Long = 0
            If AppSettings.EncodeOptions.IsVbr Then vbrFlag = 1
            If AppSettings.EncodeOptions.IsMono Then monoFlag = 1


            myConverter.setTaginfo(m_album, m_artist, m_comment, m_genre, m_title, m_track, m_year)
            myConverter.setOggParameter(AppSettings.EncodeOptions.Channels, AppSettings.EncodeOptions.Bitrate, AppSettings.EncodeOptions.SampleRate, AppSettings.EncodeOptions.Level, CByte(vbrFlag), CByte(monoFlag), AppSettings.EncodeOptions.MinBitrate, AppSettings.EncodeOptions.MaxBitrate)

            myConverter.toOgg(e, newFileName, 1)


        ElseIf mMode = 5 Then 'WMA
            Dim testgenre As String
            Dim xloop As Integer
            ' The WMA tag wants the genre as a name. A value of up to three characters is read as
            ' a number and replaced by the list entry at that index; a longer value is already a
            ' name. Example: "17" becomes the 18th list entry.
            testgenre = mChiffre()
            If m_genre <> "" And Len(m_genre) <= 3 Then
                For xloop = 0 To My.Forms.tagfrm.genreText.Items.Count - 1
                    If Val(m_genre) = xloop Then
                        testgenre = My.Forms.tagfrm.genreText.Items(xloop)
                        Exit For
                    End If
                Next
            Else
                testgenre = m_genre
            End If
            ' The stream bitrate setting is multiplied by 1000 before it goes to the encoder.
            myConverter.setWmaParameters(AppSettings.StreamOptions.Bitrate * 1000, AppSettings.StreamOptions.SampleRate, 2)
            ' Fields that are Nothing become empty strings before setTaginfo.
            If m_album Is Nothing Then m_album = ""
            If m_artist Is Nothing Then m_artist = ""
            If m_comment Is Nothing Then m_comment = ""
            If testgenre Is Nothing Then testgenre = ""
            If m_title Is Nothing Then m_title = ""
            If m_track Is Nothing Then m_track = ""
            If m_year Is Nothing Then m_year = ""
            myConverter.setTaginfo(m_album, m_artist, m_comment, testgenre, m_title, m_track, m_year)
            myConverter.toWMA(e, newFileName)
        ElseIf mMode = 0 Then 'AAC: copy file
            ' Copying finishes at once, so progress jumps straight to 100.
            System.IO.File.Copy(e, newFileName)
            ConverterCurValue = 100
            AppSettings.MainInstance.updateProgress()
        End If


        myConverter = Nothing

        ' Only an intermediate file is deleted. In the whole-file case e is the source and
        ' mTmpDelete is False.
        If mTmpDelete = True Then
            System.IO.File.Delete(e)
        End If

    End Sub
    ''' <summary>
    ''' Converter progress handler. After extraction, progress is halved and added to 50. Example:
    ''' the converter reports 60 and the bar shows 50 + 30 = 80. In the whole-file case the base is
    ''' 0 and progress passes through unchanged.
    ''' </summary>
    Private Sub mConvert(ByVal progress As Integer) Handles myConverter.Progress


        If mProgressPourcentage = 50 Then
            progress = CInt(progress / 2)
        End If

        ConverterCurValue = mProgressPourcentage + progress
        AppSettings.MainInstance.updateProgress()

    End Sub
    ''' <summary>
    ''' Starts the conversion on a new thread with the given output mode and returns at once. The
    ''' main form becomes the target for progress and UI calls.
    ''' </summary>
    Public Sub convert(ByVal modeOut As Integer)
        mMode = modeOut
        AppSettings.MainInstance = My.Forms.MainForm
        mThread = New Thread(AddressOf mConvertingThread)
        mThread.Name = "conversion Thread"
        mThread.Priority = ThreadPriority.Normal
        mThread.Start()
    End Sub
    ''' <summary>
    ''' Stores the main form for later callbacks and registers the Bass.Net wrapper before any
    ''' playback.
    ''' </summary>
    Public Sub init(ByVal inMain As MainForm)
        AppSettings.MainInstance = inMain
        BassNet.Registration("registered.user@mail.example", "YOUR-BASS-REGISTRATION-KEY")
    End Sub
    ''' <summary>
    ''' Moves the start marker to the first frame whose start time in milliseconds is at or after
    ''' the play position in seconds. Example: frames at 0, 26 and 52 ms with the player at 0.04 s
    ''' pick frame 2. A position past the last frame leaves the marker unchanged.
    ''' </summary>
    Public Sub setStartToCurrentPos()
        Dim p As Integer
        Dim tam As Double
        For p = 0 To myDemuxer.demuxer.seekMSecFrames.Length - 1
            tam = myDemuxer.demuxer.seekMSecFrames(p) / 1000
            If tam >= mCurrentPosPlayer Then
                xStartSample = p
                xStartTime = AppSettings.FormatDuration(CInt(myDemuxer.demuxer.seekMSecFrames(xStartSample) / 1000))
                myDemuxer.startsample = p
                mOut.UpdateTimelineIndex()

                markerChanged = True
                AppSettings.MainInstance.UpdateListviewStartEnd()
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same search as setStartToCurrentPos, applied to the end marker.
    ''' </summary>
    Public Sub setEndToCurrentPos()
        Dim p As Integer
        Dim tam As Double
        For p = 0 To myDemuxer.demuxer.seekMSecFrames.Length - 1
            tam = myDemuxer.demuxer.seekMSecFrames(p) / 1000
            If tam >= mCurrentPosPlayer Then
                xEndSample = p
                xEndTime = AppSettings.FormatDuration(CInt(myDemuxer.demuxer.seekMSecFrames(xEndSample) / 1000))
                myDemuxer.endsample = p
                mOut.UpdateTimelineIndex()

                markerChanged = True
                AppSettings.MainInstance.UpdateListviewStartEnd()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Takes marker changes from the waveform view when they belong to this file's demuxer. The
    ''' start is clamped to 0 and to two frames before the table end. An end below 2 shows a time
    ''' near the file end and leaves xEndSample as it is. Otherwise the end is clamped to three
    ''' frames before the table end and its time is taken from two frames earlier. Example: 1000
    ''' entries and an end of 999 give an end of 997, timed from frame 995.
    ''' </summary>
    Private Sub takeSelection(ByVal e As Object) Handles mOut.SelectionChanged
        Try
            If e.Equals(myDemuxer) Then
                xStartSample = e.startsample
                xEndSample = e.endsample
                If xStartSample < 0 Then xStartSample = 0
                Dim tmpv As Long
                tmpv = myDemuxer.demuxer.seekMSecFrames.GetLength(0) - 2
                If xStartSample > tmpv Then
                    xStartSample = tmpv
                End If
                xStartTime = AppSettings.FormatDuration(CInt(myDemuxer.demuxer.seekMSecFrames(xStartSample) / 1000))

                If xEndSample < 2 Then
                    tmpv = myDemuxer.demuxer.seekMSecFrames.GetLength(0) - 2
                    xEndTime = AppSettings.FormatDuration(CInt(myDemuxer.demuxer.seekMSecFrames(tmpv) / 1000))
                Else
                    If xEndSample > myDemuxer.demuxer.seekMSecFrames.GetLength(0) - 3 Then
                        xEndSample = myDemuxer.demuxer.seekMSecFrames.GetLength(0) - 3
                    End If
                    xEndTime = AppSettings.FormatDuration(CInt(myDemuxer.demuxer.seekMSecFrames(xEndSample - 2) / 1000))
                End If
                My.Forms.MainForm.UpdateListviewStartEnd()
            End If
        Catch e1 As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Seek request from the waveform view, where e is a frame index. isRunning drops a second
    ''' request while one is being handled.
    ''' </summary>
    Private Sub seekToPosition(ByVal e As Double, ByVal e1 As Object) Handles mOut.PositionChanged

        Try
            Dim mySample As Double
            If e1.Equals(myDemuxer) Then
                If (isRunning) Then
                    Exit Sub
                End If
                isRunning = True
                ' For non-WMA sources the player loop is told to reload, which also covers a
                ' player thread that is still running.
                If Mid(myDemuxer.SupportedFormats(), 1, 3) <> ".wm" Then needPLay = True

                ' A target before the start marker snaps to it, and a target past the end marker
                ' wraps back to the start marker.
                If e < xStartSample Then
                    e = xStartSample
                End If
                If xEndSample > 0 Then
                    If e > xEndSample Then
                        e = xStartSample
                    End If
                End If

                ' WMA plays straight from the file, so seeking only moves the BASS channel to the
                ' frame's time in seconds.
                If Mid(myDemuxer.SupportedFormats(), 1, 3) = ".wm" Then
                    mySample = myDemuxer.demuxer.seekMSecFrames(e) / 1000
                    Bass.BASS_ChannelSetPosition(iStream, mySample)
                    isRunning = False
                    needPLay = False
                    mCurrentPosPlayer = 0
                    Exit Sub
                End If

                ' Stopping ends the current window. A running player thread then sees needPLay and
                ' reloads from seekStartTime through PLayMusicParameter, which clears the stop
                ' flag.
                stopPlay()

                sLockedFilePos = 0
                doneEndPos = 0
                CurrentSongTotalTime = 0
                mCurrentPosPlayer = 0

                startSamplePlayer = CLng(e)

                seekStartTime = myDemuxer.demuxer.seekMSecFrames(e) / 1000


                ' A new player thread is started only when none is alive; a live thread picks up
                ' the seek through needPLay.
                If musicThread Is Nothing Then
                    PLayMusicParameter(seekStartTime, 0, False)
                    PlayMusic()

                Else
                    If Not musicThread.IsAlive Then
                        PLayMusicParameter(seekStartTime, 0, False)
                        PlayMusic()

                    End If
                End If
            End If
        Catch e1f As Exception
        Finally
            isRunning = False
        End Try
    End Sub
    Public Function isPLaying() As Boolean
        Return mPlaying
    End Function
    ''' <summary>
    ''' Sets the playback window before a load. The position becomes starttime when that is
    ''' positive, or 0 with RestartFromZero, and is then pulled up to the start marker. With an end
    ''' marker, trailing frames whose time is zero are skipped, and a position past the marker goes
    ''' back to the start marker. An endtime of 0 asks for a window chosen below.
    ''' </summary>
    Public Sub PLayMusicParameter(ByVal starttime As Double, ByVal endtime As Double, Optional ByVal RestartFromZero As Boolean = False)
        CurrentSongTotalTime = 0
        _mStopped = False
        If starttime > 0 Then mCurrentPosPlayer = starttime
        If RestartFromZero = True Then mCurrentPosPlayer = 0
        sLockedFilePos = mCurrentPosPlayer
        CurrentSongTotalTime = mCurrentPosPlayer
        doneEndPos = endtime
        Dim startTimeSec, endTimeSec As Double
        startTimeSec = myDemuxer.demuxer.seekMSecFrames(xStartSample) / 1000
        If sLockedFilePos < startTimeSec Then
            sLockedFilePos = startTimeSec
            CurrentSongTotalTime = startTimeSec
            mCurrentPosPlayer = startTimeSec
            startSamplePlayer = xStartSample
        End If
        If xEndSample > 0 Then
            endTimeSec = myDemuxer.demuxer.seekMSecFrames(xEndSample) / 1000
            While endTimeSec = 0 And xEndSample > 0
                xEndSample -= 1
                endTimeSec = myDemuxer.demuxer.seekMSecFrames(xEndSample) / 1000
            End While
            If sLockedFilePos > endTimeSec Then
                sLockedFilePos = startTimeSec
                CurrentSongTotalTime = startTimeSec
                mCurrentPosPlayer = startTimeSec
                startSamplePlayer = xStartSample
            End If
        End If
        ' The window ends 60 seconds past the position, capped at the duration. Example: duration
        ' 200 and position 30 give 90; position 170 gives 200; a 50-second file gives 50.
        If doneEndPos = 0 Then 'end time not set
            If (Me.Duration <= 60) Then
                doneEndPos = Me.Duration : CurrentSpeckIsPartial = True
            ElseIf (mCurrentPosPlayer + 60) > Me.Duration Then

                doneEndPos = Me.Duration : CurrentSpeckIsPartial = True
            Else
                doneEndPos = mCurrentPosPlayer + 60
                CurrentSpeckIsPartial = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts the player thread unless one is already alive.
    ''' </summary>
    Public Sub PlayMusic()
        Dim tmpboolPlay As Boolean = False
        If musicThread Is Nothing Then
            tmpboolPlay = True
        Else
            If Not musicThread.IsAlive Then
                tmpboolPlay = True
            Else
                tmpboolPlay = False
            End If
        End If

        If tmpboolPlay Then

            musicThread = New Thread(AddressOf PlayMusic0)
            musicThread.Name = "Music Thread"
            ' A player left waiting on a closed window must not keep the program alive.
            musicThread.IsBackground = True
            musicThread.Start()
        End If
    End Sub
    ''' <summary>
    ''' Fills a 44-byte RIFF/WAVE header in mybw from the demuxer's format values. The RIFF size is
    ''' dataLength + 36; example: 1,000,000 data bytes give 1,000,036. Only the low four bytes of
    ''' each BitConverter result are copied, in the machine's byte order, which is little-endian on
    ''' x86 and x64.
    ''' </summary>
    Private Sub writewav(ByRef mybw() As Byte, ByVal dataLength As Long)

        mybw(0) = &H52 'R
        mybw(1) = &H49 'I
        mybw(2) = &H46 'F
        mybw(3) = &H46 'F

        Dim tmp() As Byte = System.BitConverter.GetBytes(dataLength + 44 - 8)
        mybw(4) = tmp(0)
        mybw(5) = tmp(1)
        mybw(6) = tmp(2)
        mybw(7) = tmp(3)

        mybw(8) = &H57 'W
        mybw(9) = &H41 'A
        mybw(10) = &H56 'V
        mybw(11) = &H45 'E

        mybw(12) = &H66 'f
        mybw(13) = &H6D 'm
        mybw(14) = &H74 't
        mybw(15) = &H20

        ' Byte 16 takes the demuxer's objecttype, and bytes 20 and 21 hold 1.
        mybw(16) = CByte(myDemuxer.demuxer.objecttype)
        mybw(17) = &H0
        mybw(18) = &H0
        mybw(19) = &H0

        mybw(20) = &H1
        mybw(21) = &H0

        mybw(22) = CByte(myDemuxer.demuxer.getChannels)
        mybw(23) = &H0

        tmp = System.BitConverter.GetBytes(myDemuxer.demuxer.samplerate)
        mybw(24) = tmp(0)
        mybw(25) = tmp(1)
        mybw(26) = tmp(2)
        mybw(27) = tmp(3)
        'sampleRate 

        tmp = System.BitConverter.GetBytes(myDemuxer.demuxer.byterate)
        mybw(28) = tmp(0)
        mybw(29) = tmp(1)
        mybw(30) = tmp(2)
        mybw(31) = tmp(3)
        'byterate

        mybw(32) = CByte(myDemuxer.demuxer.BlockAlign)
        mybw(33) = &H0
        'block align

        mybw(34) = CByte(myDemuxer.demuxer.BitPerSample)
        mybw(35) = &H0
        'sampleSize

        mybw(36) = &H64 'D
        mybw(37) = &H61 'A
        mybw(38) = &H74 'T
        mybw(39) = &H61 'A

        tmp = System.BitConverter.GetBytes(dataLength)
        mybw(40) = tmp(0)
        mybw(41) = tmp(1)
        mybw(42) = tmp(2)
        mybw(43) = tmp(3)


    End Sub
    ''' <summary>
    ''' Copies the frames from startSamplePlayer up to the end of the current window into mWAVData,
    ''' so BASS can play them from memory. mWAVDataLength ends as the number of bytes actually
    ''' filled, and that is the stream length passed to BASS.
    ''' </summary>
    Private Sub LoadWaveM4aScan()
        fsWAV = System.IO.File.OpenRead(FileName)
        Try
            Dim xloop As Integer
            Dim icount As Long
            Dim tmpSample As Long
            Dim scanDestByte As Long
            Dim tmpFilePos As Long
            Dim mWAVDataIndex As Long
            Dim tmptotwarray As Long
            Dim tmpByteSample As Long
            Dim tmpByteRead As Integer
            Dim mDataSample() As Byte
            Dim tmpByte As Long
            Dim buf() As Byte
            ' needScan pauses label and visual updates in the player loop while the buffer is
            ' rebuilt.
            needScan = True
            tmpFilePos = 0
            scanDestByte = 0
            icount = startSamplePlayer
            tmpFilePos = myDemuxer.demuxer.GetLenSample(startSamplePlayer)

            ' Picks the last frame to load. A window ending at the file end loads to the last
            ' frame. Otherwise it uses the first frame at or after one second before the window
            ' end. Example: a doneEndPos of 90 looks for the first frame at 89000 ms or later.
            If doneEndPos = 0 Then
                tmpSample = myDemuxer.demuxer.frameSizes.GetLength(0) - 1
                scanDestByte = myDemuxer.demuxer.GetLenSample(tmpSample)
                endSamplePlayer = myDemuxer.demuxer.frameOffsets.GetLength(0) - 1
            ElseIf doneEndPos = Duration Then
                tmpSample = myDemuxer.demuxer.frameOffsets.GetLength(0) - 1
                scanDestByte = myDemuxer.demuxer.GetLenSample(tmpSample)
                endSamplePlayer = myDemuxer.demuxer.frameOffsets.GetLength(0) - 1
            Else
                For tmpSample = icount To myDemuxer.demuxer.frameOffsets.GetLength(0) - 1
                    tmpByteSample = CLng((doneEndPos - 1) * 1000)
                    If myDemuxer.demuxer.seekMSecFrames(tmpSample) >= tmpByteSample Then
                        scanDestByte = myDemuxer.demuxer.GetLenSample(tmpSample)
                        endSamplePlayer = tmpSample
                        Exit For
                    End If
                Next
            End If

            ' Sizes the buffer from the frames' byte counts, adding 7 per frame for ADTS headers
            ' and 44 for a WAV header.
            tmptotwarray = 0
            For xloop = icount To tmpSample
                tmptotwarray = tmptotwarray + myDemuxer.demuxer.GetSample(xloop)
                If myDemuxer.SupportedFormats() = ".aac" Then
                    tmptotwarray = tmptotwarray + 7
                End If
            Next
            If myDemuxer.SupportedFormats() = ".mp4" Then
                tmptotwarray = tmptotwarray + 44
            End If
            ReDim mWAVData(tmptotwarray)
            mWAVDataIndex = 0
            mWAVDataLength = 0
            If myDemuxer.SupportedFormats() = ".mp4" Then
                writewav(mWAVData, tmptotwarray)
                mWAVDataIndex = mWAVDataIndex + 44
            End If
            ' Copies frames up to but not including the end frame. That frame starts the next
            ' window, which begins at endSamplePlayer.
            While icount < tmpSample
                ReDim mDataSample(myDemuxer.demuxer.GetSample(icount) - 1)
                fsWAV.Seek(tmpFilePos, SeekOrigin.Begin)
                tmpByteRead = fsWAV.Read(mDataSample, 0, myDemuxer.demuxer.GetSample(icount))
                If myDemuxer.SupportedFormats() = ".aac" Then
                    ' Each raw AAC frame is preceded by its 7-byte ADTS header.
                    buf = myDemuxer.demuxer.Stream_ADTS_Header(myDemuxer.demuxer.GetSample(icount))
                    Array.Copy(buf, 1, mWAVData, mWAVDataIndex, 7)
                    mWAVDataIndex = mWAVDataIndex + 7
                End If
                ' The index advances by what Read returned, so a short read shortens the stream
                ' rather than leaving a gap.
                tmpByte = tmpByteRead
                If tmpByte < 0 Then tmpByte = 0
                If tmpByte > 0 Then
                    Array.Copy(mDataSample, 0, mWAVData, mWAVDataIndex, tmpByte)
                End If
                mWAVDataIndex = mWAVDataIndex + tmpByteRead
                mWAVDataLength = mWAVDataIndex
                icount = icount + 1
                tmpFilePos = myDemuxer.demuxer.GetLenSample(icount)
            End While
            fsWAV.Close()
        Catch ex As Exception
        Finally
            needScan = False
        End Try
    End Sub

    ''' <summary>
    ''' Player thread body. Each pass of the outer loop plays one window. It sets up BASS, loads the
    ''' window into memory, creates a stream for the format, and polls that stream until it ends or
    ''' is interrupted. It then frees the stream and either loads the next window, reloads after a
    ''' seek, or stops.
    ''' </summary>
    Private Sub PlayMusic0()
        Try
            Dim tma As Double
            Dim timeFormat As String

            While True
                ' A pending seek recomputes the window from seekStartTime before loading.
                If needPLay Then
                    PLayMusicParameter(seekStartTime, 0, False)
                End If
                needPLay = False


                ' BASS is initialised on the default device at 44100 Hz for each window.
                Bass.BASS_Init(-1, 44100, BASSInit.BASS_DEVICE_DEFAULT, IntPtr.Zero)
                Bass.BASS_Start()

                mPlaying = True

                If Mid(myDemuxer.SupportedFormats(), 1, 3) <> ".wm" Then LoadWaveM4aScan()

                ' Pinning keeps the array at a fixed address while BASS reads the stream from its
                ' memory.
                If Mid(myDemuxer.SupportedFormats(), 1, 3) <> ".wm" Then
                    gchStream = GCHandle.Alloc(mWAVData, GCHandleType.Pinned)
                End If
                If myDemuxer.SupportedFormats() = ".aac" Then

                    iStream = Un4seen.Bass.AddOn.Aac.BassAac.BASS_AAC_StreamCreateFile(gchStream.AddrOfPinnedObject(), 0, mWAVDataLength, BASSFlag.BASS_SAMPLE_FLOAT)
                ElseIf myDemuxer.SupportedFormats() = ".ac3" Then
                    iStream = Un4seen.Bass.AddOn.Ac3.BassAc3.BASS_AC3_StreamCreateFile(gchStream.AddrOfPinnedObject(), 0, mWAVDataLength, BASSFlag.BASS_SAMPLE_FLOAT)
                ElseIf Mid(myDemuxer.SupportedFormats(), 1, 3) = ".wm" Then
                    iStream = Un4seen.Bass.AddOn.Wma.BassWma.BASS_WMA_StreamCreateFile(FileName, 0, mWAVDataLength, BASSFlag.BASS_SAMPLE_FLOAT)
                    tma = CurrentSongTotalTime
                    CurrentSongTotalTime = 0
                    Bass.BASS_ChannelSetPosition(iStream, tma)
                Else

                    iStream = Un4seen.Bass.Bass.BASS_StreamCreateFile(gchStream.AddrOfPinnedObject(), 0, mWAVDataLength, BASSFlag.BASS_SAMPLE_FLOAT)
                End If

                ' If the stream cannot be created or started, the BASS error code is shown and the
                ' thread ends; the Finally block still resets the play state.
                If iStream <> 0 AndAlso Bass.BASS_ChannelPlay(iStream, False) Then
                    mOut.DrawOverlay(False)
                    AppSettings.MainInstance.ActivePlaying(1)
                Else
                    mPlaying = False
                    If Not mOut Is Nothing Then
                        mOut.HandleLabelUpdate("Error playback " & Bass.BASS_ErrorGetCode().ToString())
                    End If
                    Exit Sub
                End If

                isRunning = False

                ' Polls every 50 ms. The loop ends when the channel finishes, on a stop (also one
                ' made while the window was loading), when a seek sets needPLay, or when the end
                ' marker is passed. A seek falls through to the outer loop, which reloads from
                ' seekStartTime.
                While Bass.BASS_ChannelIsActive(iStream) And Not needPLay And Not _mStopped
                    Dim chanLen As Long = Bass.BASS_ChannelGetLength(iStream)
                    Dim pos As Long = Bass.BASS_ChannelGetPosition(iStream)
                    Dim secs As Double = Bass.BASS_ChannelBytes2Seconds(iStream, chanLen)
                    Dim secsPos As Double = Bass.BASS_ChannelBytes2Seconds(iStream, pos)

                    If Not needScan Then
                        If Not mOut Is Nothing Then
                            ' Times past an hour use FixTimespan's default format instead of
                            ' minutes and seconds.
                            If secsPos + CurrentSongTotalTime > 3600 Then
                                timeFormat = Nothing
                            Else
                                timeFormat = "mm:ss.ff"
                            End If
                            mOut.SetLabel(Utils.FixTimespan(secsPos + CurrentSongTotalTime, timeFormat), secsPos + CurrentSongTotalTime)
                            If markerChanged = True Then
                                markerChanged = False
                                If Not mOut Is Nothing Then mOut.DrawOverlay(False)
                            End If

                        End If
                        AppSettings.MainInstance.showvisu(iStream)
                    End If

                    ' Absolute position is the window start plus the position inside the in-memory
                    ' stream.
                    ' A stop may already have rewound the position while this pass was running.
                    If Not _mStopped Then mCurrentPosPlayer = secsPos + CurrentSongTotalTime


                    ' Reaching the end marker ends this window and clears CurrentSpeckIsPartial,
                    ' so no further window is loaded.
                    If xEndSample > 0 Then


                        Dim endMarkerSecond As Double
                        endMarkerSecond = myDemuxer.demuxer.seekMSecFrames(xEndSample) / 1000


                        If mCurrentPosPlayer >= endMarkerSecond Then
                            CurrentSpeckIsPartial = False
                            Exit While
                        End If
                    End If

                    ' A WMA channel within a second of the end rewinds the shown position to zero.
                    If ((secsPos + 1) >= Me.Duration And Mid(myDemuxer.SupportedFormats(), 1, 3) = ".wm") Then
                        CurrentSongTotalTime = 0
                        sLockedFilePos = 0
                        mCurrentPosPlayer = 0
                    End If
                    System.Threading.Thread.Sleep(50)

                End While
                ' The stream is freed before the array is unpinned, because BASS reads from the
                ' array until then.
                Bass.BASS_StreamFree(iStream)
                iStream = 0
                If gchStream.IsAllocated Then
                    gchStream.Free()
                End If

                ReDim mWAVData(0)
                'continue with the next part if the played part is partial
                If Mid(myDemuxer.SupportedFormats(), 1, 3) <> ".wm" AndAlso (CurrentSpeckIsPartial And doneEndPos < Me.Duration And Not _mStopped And Not needPLay) Then
                    sLockedFilePos = mCurrentPosPlayer
                    CurrentSongTotalTime = mCurrentPosPlayer
                    startSamplePlayer = endSamplePlayer
                    If (doneEndPos + 60) > Me.Duration Then
                        doneEndPos = Me.Duration
                    Else
                        doneEndPos = doneEndPos + 60
                    End If
                    Continue While
                End If
                If needPLay Then
                    Continue While
                End If
                Exit While
            End While

        Catch e As Exception
        Finally
            ' Runs on every exit: clears the play flags, stops BASS and tells the main form that
            ' playback has ended.
            isRunning = False
            If Not mOut Is Nothing Then
                mOut.DrawOverlay(True)
                ' After a stop the head shows where the next play starts.
                If _mStopped Then mOut.DrawPlayhead("Play", mCurrentPosPlayer)
            End If
            Bass.BASS_Stop()
            mPlaying = False
            AppSettings.MainInstance.ActivePlaying(3)
        End Try

    End Sub
    ''' <summary>
    ''' _mStopped keeps the player from loading another window, and the reset below rewinds to the
    ''' start marker.
    ''' </summary>
    Public Sub sTopGoStart()
        Try
            _mStopped = True
            If Bass.BASS_ChannelIsActive(iStream) <> 0 Then
                If iStream <> 0 Then
                    Bass.BASS_ChannelStop(iStream)

                End If
            End If
            ' Resets the window fields and puts the playhead on the start marker.
            StopGotostart()
        Catch e As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rewinds to the start marker. The next window begins at xStartSample and its end is chosen
    ''' afresh.
    ''' </summary>
    Private Sub StopGotostart()
        sLockedFilePos = 0
        doneEndPos = 0
        startSamplePlayer = xStartSample
        endSamplePlayer = 0
        CurrentSongTotalTime = 0
        mCurrentPosPlayer = myDemuxer.demuxer.seekMSecFrames(xStartSample) / 1000

        If Not mOut Is Nothing Then
            mOut.DrawPlayhead("Play", mCurrentPosPlayer)
        End If
    End Sub
    ''' <summary>
    ''' Stops the channel and records where it stopped as a frame index in startSamplePlayer,
    ''' without moving mCurrentPosPlayer. Example: a window whose first frame is at 30000 ms,
    ''' stopped 2.5 s in, gives the first frame at 32500 ms or later.
    ''' </summary>
    Public Sub stopPlay()
        Try
            _mStopped = True
            If Bass.BASS_ChannelIsActive(iStream) <> 0 Then
                Dim chanPos As Long = Bass.BASS_ChannelGetPosition(iStream)
                Dim secsPos As Double = Bass.BASS_ChannelBytes2Seconds(iStream, chanPos)
                If iStream <> 0 Then
                    Bass.BASS_ChannelStop(iStream)

                End If

                Dim jp As Integer
                Dim index As Integer = startSamplePlayer
                For jp = index To myDemuxer.demuxer.seekMSecFrames.GetLength(0) - 1
                    If myDemuxer.demuxer.seekMSecFrames(jp) >= myDemuxer.demuxer.seekMSecFrames(startSamplePlayer) + (secsPos * 1000) Then
                        startSamplePlayer = jp
                        Exit For
                    End If
                Next
            End If
        Catch e As Exception

        End Try
    End Sub
    Public Sub StopBassAllStream()
        Bass.BASS_Stop()
    End Sub
    ''' <summary>
    ''' Sets the drawing width to at most 20000 pixels, or to the frame count less one when that is
    ''' smaller, then redraws on a new thread.
    ''' </summary>
    Public Sub zoomMax(ByVal dest As WaveformView)
        If 20000 > (myDemuxer.demuxer.frameOffsets.LongLength - 1) Then
            mycount = (myDemuxer.demuxer.frameOffsets.LongLength - 1)
        Else
            mycount = 20000
        End If
        mOut = dest
        dest.Width = myDemuxer.demuxer.frameOffsets.GetLength(0) - 1
        ' Example: a width of 20000 with an 800-pixel panel gives a scrollbar maximum of 19300.
        ' A waveform narrower than the panel has nothing to scroll.
        My.Forms.MainForm.ScrollBar.Maximum = CInt(Math.Max(0, mycount - AppSettings.MainInstance.ContentPanel.Width + 100))
        My.Forms.MainForm.TabDraw.Width = CInt(mycount)
        zoomthread = New Thread(AddressOf zoombf)
        zoomthread.Name = "ZoomBar Thread"
        zoomthread.Start()
    End Sub
    Public Sub zoomPlus(ByVal dest As WaveformView)
        ' Widens the drawing by 2000 pixels, capped at the frame count less one.
        If (mycount + 2000) > (myDemuxer.demuxer.frameOffsets.LongLength - 1) Then
            mycount = (myDemuxer.demuxer.frameOffsets.LongLength - 1)
        Else
            mycount += 2000
        End If
        mOut = dest
        dest.Width = myDemuxer.demuxer.frameOffsets.GetLength(0) - 1
        ' Example: a width of 6000 and an 800-pixel panel give a scrollbar maximum of 5300.
        My.Forms.MainForm.ScrollBar.Maximum = CInt(mycount - AppSettings.MainInstance.ContentPanel.Width + 100)
        My.Forms.MainForm.TabDraw.Width = CInt(mycount)
        zoomthread = New Thread(AddressOf zoombf)
        zoomthread.Name = "ZoomBar Thread"
        zoomthread.Start()
    End Sub
    ''' <summary>
    ''' Narrows the drawing by 2000 pixels, but never below the panel width.
    ''' </summary>
    Public Sub zoomMoins(ByVal dest As WaveformView)
        If (mycount - 2000) < My.Forms.MainForm.ContentPanel.Width Then
            mycount = My.Forms.MainForm.ContentPanel.Width
        Else
            mycount -= 2000
        End If
        mOut = dest
        dest.Width = myDemuxer.demuxer.frameOffsets.GetLength(0) - 1
        My.Forms.MainForm.ScrollBar.Maximum = CInt(mycount - AppSettings.MainInstance.ContentPanel.Width + 100)
        My.Forms.MainForm.TabDraw.Width = CInt(mycount)
        zoomthread = New Thread(AddressOf zoombf)
        zoomthread.Name = "ZoomBar Thread"
        zoomthread.Start()
    End Sub
    ''' <summary>
    ''' Draws at a width chosen by the caller, with the scrollbar sized the same way as in the zoom
    ''' methods.
    ''' </summary>
    Public Sub draw(ByVal dest As WaveformView, ByVal mywidth As Long)
        mOut = dest
        dest.Width = myDemuxer.demuxer.frameOffsets.GetLength(0) - 1
        AppSettings.MainInstance.ScrollBar.Maximum = CInt(mywidth - AppSettings.MainInstance.ContentPanel.Width + 100)
        mycount = mywidth
        AppSettings.MainInstance.TabDraw.Width = CInt(mywidth)
        zoomthread = New Thread(AddressOf zoombf)
        zoomthread.Name = "ZoomBar Thread"
        zoomthread.Start()
    End Sub
    ''' <summary>
    ''' Aborts a drawing thread that is still running, so it stops drawing before a new draw starts;
    ''' errors from the abort are ignored.
    ''' </summary>
    Public Sub abortDraw()
        Try
            If Not zoomthread Is Nothing Then
                If zoomthread.IsAlive Then

                    zoomthread.Abort()
                End If
            End If
        Catch e As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Drawing thread body. The toolbar is disabled while the waveform loads at width mycount for
    ''' the panel's width, and re-enabled afterwards.
    ''' </summary>
    Private Sub zoombf()

        Try
            AppSettings.MainInstance.activateToolBarDraw(False)
            mOut.SetLabel(Utils.FixTimespan(mCurrentPosPlayer, "hh:mm:ss.ff"), mCurrentPosPlayer)
            mOut.LoadWaveform(myDemuxer, mycount, CLng(AppSettings.MainInstance.ContentPanel.Width))
            AppSettings.MainInstance.activateToolBarDraw(True)
        Catch e As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Opens inFile with a reader picked by its extension and copies the format values into the
    ''' fields. Returns 1 on success, 0 when no reader opens the file, 101 when the reader's
    ''' File_Test fails and 102 when File_Check fails. The While loop runs once: each matching
    ''' reader that opens the file exits it, and anything else reaches Return 0.
    ''' </summary>
    Public Function scanInfo(ByVal inFile As String) As Long

        Dim extension As String
        Dim opened As Boolean

        opened = False
        While opened = False


            extension = Right(inFile, 3).ToLower()

            ' Example: "a.m4b" and "a.mp4" go to the mp4 reader, and "a.mp2" goes to the mp3
            ' reader.
            If extension = "m4a" Or extension = "m4b" Or Right(inFile, 4).ToLower() = ".mp4" Or Right(inFile, 5).ToLower() = ".m4v3" Then
                myDemuxer = New Mp4Demuxer
                opened = myDemuxer.Open_File(inFile)
                If opened = True Then Exit While

            End If

            ' No reader in the project reads the module formats (.xm, .mod, .mtm, .s3m, .it),
            ' Musepack (.mpc), WavPack (.wv) or ASF (.wma, .asf): they end in Return 0 below.
            If extension = "ac3" Then
                myDemuxer = New AC3Demuxer


                opened = myDemuxer.Open_File(inFile)
                If opened = True Then Exit While
            End If
            If extension = "mp3" Or extension = "mp2" Then
                myDemuxer = New Mp3Demuxer
                opened = myDemuxer.Open_File(inFile)

                If opened = True Then Exit While
            End If

            Return 0
            Exit Function

        End While
        FileName = inFile
        If myDemuxer.File_Test Then
            If myDemuxer.File_Check(inFile) = True Then
                Filetype = myDemuxer.demuxer.SerializeToString()
                BitrateSum = myDemuxer.demuxer.sumbitrates()
                BitRate = myDemuxer.demuxer.bitrate()
                SampleRate = myDemuxer.demuxer.samplerate()
                MpgVersion = myDemuxer.demuxer.mpgversion()
                Channels = myDemuxer.demuxer.getChannels()
                MinGain = myDemuxer.demuxer.getMinGain()
                MaxGain = myDemuxer.demuxer.getMaxGain()
                TotalStreamSize = myDemuxer.demuxer.getTotalStreamSize()

                Duration = myDemuxer.demuxer.duration()
                xEndTime = AppSettings.FormatDuration(CInt(Duration))
                ' For m4a, the demuxer looks for ID3v2 data before its tag fields are read.
                If myDemuxer.demuxer.SerializeToString() = ".m4a" Then
                    myDemuxer.demuxer.Find_ID3V2_Info()
                End If
                If myDemuxer.containsID3Tag() <> Not Nothing Then

                    TagGetDone = False
                Else
                    m_album = myDemuxer.getalbum
                    m_artist = myDemuxer.getArtist
                    m_comment = myDemuxer.getComment
                    m_genre = myDemuxer.getGenre
                    m_title = myDemuxer.getTitle
                    m_track = myDemuxer.getTrack
                    m_year = myDemuxer.getYear

                    ' Tags read from the demuxer here keep retrieveTag from reading them again.
                    TagGetDone = True
                End If

                Return 1
            Else
                Return 102
            End If
        Else

            Return 101
        End If

    End Function

    ''' <summary>
    ''' Drops the converter, the playback buffer and the reader, stops BASS and unpins the buffer;
    ''' exceptions are ignored. scanInfo must run again before the object is used.
    ''' </summary>
    Public Sub release()
        Try
            If Not myConverter Is Nothing Then
                myConverter = Nothing
            End If
            ReDim mWAVData(0)
            myDemuxer.release()
            myDemuxer.demuxer = Nothing
            myDemuxer = Nothing
            Bass.BASS_Stop()
            If gchStream.IsAllocated Then
                gchStream.Free()
            End If


        Catch e As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Signatures of the mSeekLong and mSeekInt fields.
    ''' </summary>
    Private Delegate Sub SeekLongHandler(ByVal p0 As Long)
    Private Delegate Sub SeekIntHandler(ByVal p0 As Integer)

End Class
