' Stand-in for the avLib COM conversion library, which cannot be had here.
' The work goes to Debian's ffmpeg (decoding; WAV, FLAC, OGG Vorbis and WMA output) and to the
' MP3 encoder that init accepted (lame). Each call runs to its end on the caller's thread; a
' cancelled or failed conversion leaves no output file and throws nothing.
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO

Namespace avLib
    Public Class converter
        Public Event Progress(ByVal percent As Integer)

        Private encoder As String
        Private mp3Args As String = ""
        Private mp3Rate As Integer
        Private mp3Mono As Boolean
        Private oggArgs As String = ""
        Private wmaArgs As String = ""
        Private flacLevel As Integer = 5
        Private tagValues() As String = {"", "", "", "", "", "", ""}
        Private tools As New List(Of Process)
        Private cancelled As Boolean

        ''' <summary>
        ''' Probes the MP3 encoder at encoderPath by running it with --version (5 s at most). It is
        ''' accepted when it exits with 0 and names itself LAME: sampleRate becomes 44100 and
        ''' frameSize 1152, and toMP3 uses it. Otherwise (missing file, text file, other program)
        ''' both are -1.
        ''' </summary>
        Public Sub init(ByVal encoderPath As String, ByRef sampleRate As Long, ByRef frameSize As Long)
            sampleRate = -1
            frameSize = -1
            encoder = Nothing
            If encoderPath = "" Then Exit Sub
            encoderPath = fixPath(encoderPath)
            If Not File.Exists(encoderPath) Then Exit Sub
            Try
                Dim p As Process = startTool(encoderPath, "--version", True, False)
                Dim outText = p.StandardOutput.ReadToEndAsync()
                Dim errText = p.StandardError.ReadToEndAsync()
                If Not p.WaitForExit(5000) Then p.Kill()
                If outText.Wait(1000) AndAlso errText.Wait(1000) AndAlso p.WaitForExit(1000) AndAlso p.ExitCode = 0 AndAlso (outText.Result & errText.Result).IndexOf("LAME", StringComparison.OrdinalIgnoreCase) >= 0 Then
                    encoder = encoderPath
                    sampleRate = 44100
                    frameSize = 1152
                End If
            Catch ex As Exception
            Finally
                endTools()
            End Try
        End Sub
        Public Sub unloadBass()
            ' Nothing stays loaded between calls: each conversion starts and ends its own processes.
        End Sub
        ''' <summary>
        ''' Kills the running ffmpeg / lame. The conversion call then returns and deletes its
        ''' partial output. Later conversion calls on this object do nothing.
        ''' </summary>
        Public Sub cancel()
            SyncLock tools
                cancelled = True
                For Each p As Process In tools
                    Try
                        p.Kill()
                    Catch ex As Exception
                    End Try
                Next
            End SyncLock
        End Sub
        ''' <summary>
        ''' The MP3 options, in AppSettings.OutputOptions order. bitrate: kbps, constant, or the
        ''' lowest with VBR. channelMode: text holding mono, joint, dual or stereo (other text: lame's
        ''' default). privateBit: no lame switch, unused. crc: nonzero adds CRC (-p). copyright:
        ''' nonzero marks copyright (-c). original: 0 marks the stream as a copy (-o). vbr: nonzero
        ''' encodes VBR. vbrMethod: text holding abr (average bitrate = bitrate) or old (--vbr-old),
        ''' else the default VBR. maxBitrate: kbps, highest VBR/ABR bitrate. quality: text "very high"
        ''' (-q 0), "high" (-q 2), "low" (-q 7) or a leading digit 0-9 (-q n), else lame's default.
        ''' vbrQuality: leading digit 0-9 (-V n), else 4. sampleRate: Hz of the output, 0 keeps the
        ''' source's. vbrHeader: 0 writes no VBR header (-t, only with VBR).
        ''' </summary>
        Public Sub setMp3Parameters(ByVal bitrate As Integer, ByVal channelMode As String, ByVal privateBit As Integer, ByVal crc As Integer, ByVal copyright As Integer, ByVal original As Integer, ByVal vbr As Integer, ByVal vbrMethod As String, ByVal maxBitrate As Integer, ByVal quality As String, ByVal vbrQuality As String, ByVal sampleRate As Integer, ByVal vbrHeader As Integer)
            Dim a As String = ""
            Dim m As String = LCase(channelMode)
            mp3Mono = InStr(m, "mono") > 0
            If mp3Mono Then
                a &= " -m m"
            ElseIf InStr(m, "joint") > 0 Then
                a &= " -m j"
            ElseIf InStr(m, "dual") > 0 Then
                a &= " -m d"
            ElseIf InStr(m, "stereo") > 0 Then
                a &= " -m s"
            End If
            If vbr <> 0 Then
                If InStr(LCase(vbrMethod), "abr") > 0 Then
                    a &= " --abr " & bitrate
                Else
                    a &= " -V " & leadingDigit(vbrQuality, 4) & " -b " & bitrate
                    If InStr(LCase(vbrMethod), "old") > 0 Then a &= " --vbr-old"
                End If
                If maxBitrate >= bitrate Then a &= " -B " & maxBitrate
                If vbrHeader = 0 Then a &= " -t"
            ElseIf bitrate > 0 Then
                a &= " --cbr -b " & bitrate
            End If
            Dim qt As String = LCase(quality)
            If InStr(qt, "very high") > 0 Then
                a &= " -q 0"
            ElseIf InStr(qt, "high") > 0 Then
                a &= " -q 2"
            ElseIf InStr(qt, "low") > 0 Then
                a &= " -q 7"
            ElseIf leadingDigit(qt, -1) > -1 Then
                a &= " -q " & leadingDigit(qt, -1)
            End If
            If crc <> 0 Then a &= " -p"
            If copyright <> 0 Then a &= " -c"
            If original = 0 Then a &= " -o"
            mp3Args = a
            mp3Rate = sampleRate
        End Sub
        ''' <summary>
        ''' The OGG Vorbis options, from AppSettings.EncodeOptions. channels: 1 or 2. bitrate: kbps.
        ''' sampleRate: Hz. level: Vorbis quality (-q:a, 1 to 10). vbr: 1 = managed bitrate between
        ''' minBitrate and maxBitrate (kbps) around bitrate. mono: 1 = one channel, quality-based VBR by
        ''' level, bitrates ignored (the options dialog leaves only the level editable under it).
        ''' Both 0: constant bitrate.
        ''' </summary>
        Public Sub setOggParameter(ByVal channels As Integer, ByVal bitrate As Integer, ByVal sampleRate As Integer, ByVal level As Integer, ByVal vbr As Byte, ByVal mono As Byte, ByVal minBitrate As Integer, ByVal maxBitrate As Integer)
            Dim a As String = ""
            If channels > 0 Then a &= " -ac " & channels
            If sampleRate > 0 Then a &= " -ar " & sampleRate
            If mono <> 0 Then
                a &= " -ac 1 -q:a " & level
            ElseIf vbr <> 0 Then
                a &= " -b:a " & bitrate & "k -minrate " & minBitrate & "k -maxrate " & maxBitrate & "k"
            Else
                a &= " -b:a " & bitrate & "k -minrate " & bitrate & "k -maxrate " & bitrate & "k"
            End If
            oggArgs = a
        End Sub
        ''' <summary>
        ''' The WMA (wmav2) options: bitrate in bits per second, sampleRate in Hz, channels 1 or 2.
        ''' </summary>
        Public Sub setWmaParameters(ByVal bitrate As Integer, ByVal sampleRate As Integer, ByVal channels As Integer)
            wmaArgs = " -b:a " & bitrate & " -ar " & sampleRate & " -ac " & channels
        End Sub
        ''' <summary>
        ''' The FLAC compression level, 0 (fastest) to 8 (smallest); outside values are clamped.
        ''' </summary>
        Public Sub setFLACQuality(ByVal quality As Integer)
            flacLevel = Math.Max(0, Math.Min(8, quality))
        End Sub
        ''' <summary>
        ''' Tags for the next outputs. Empty values are not written (then ffmpeg keeps the source's).
        ''' track may be "3" or "3/12"; year is written as the date.
        ''' </summary>
        Public Sub setTaginfo(ByVal album As String, ByVal artist As String, ByVal comment As String, ByVal genre As String, ByVal title As String, ByVal track As String, ByVal year As String)
            tagValues = New String() {album, artist, comment, genre, title, track, year}
        End Sub
        Public Sub toWAV(ByVal source As String, ByVal target As String)
            run(source, target, "-c:a pcm_s16le" & tagArgs(False) & " -f wav", Nothing)
        End Sub
        ''' <summary>
        ''' ffmpeg decodes to 16-bit PCM and the encoder accepted by init writes the MP3 with the
        ''' setMp3Parameters options and setTaginfo's ID3 tags. Without an accepted encoder nothing
        ''' is written. mode is not used.
        ''' </summary>
        Public Sub toMP3(ByVal source As String, ByVal target As String, ByVal mode As Integer)
            If encoder Is Nothing Then Exit Sub
            Dim rate As Integer = mp3Rate
            If rate <= 0 Then rate = CInt(probe(fixPath(source), "stream=sample_rate"))
            If rate <= 0 Then rate = 44100
            Dim channels As Integer = If(mp3Mono, 1, 2)
            run(source, target, "-ac " & channels & " -ar " & rate & " -f s16le", "--quiet -r -s " & (rate / 1000).ToString(CultureInfo.InvariantCulture) & " --bitwidth 16 --signed --little-endian" & mp3Args & tagArgs(True))
        End Sub
        ''' <summary>
        ''' OGG Vorbis with the setOggParameter options and setTaginfo's tags. mode is not used.
        ''' </summary>
        Public Sub toOgg(ByVal source As String, ByVal target As String, ByVal mode As Integer)
            run(source, target, "-c:a libvorbis" & oggArgs & tagArgs(False) & " -f ogg", Nothing)
        End Sub
        ''' <summary>
        ''' FLAC at the setFLACQuality level. mode is not used.
        ''' </summary>
        Public Sub toFLAC(ByVal source As String, ByVal target As String, ByVal mode As Integer)
            run(source, target, "-c:a flac -compression_level " & flacLevel & tagArgs(False) & " -f flac", Nothing)
        End Sub
        Public Sub toWMA(ByVal source As String, ByVal target As String)
            run(source, target, "-c:a wmav2" & wmaArgs & tagArgs(False) & " -f asf", Nothing)
        End Sub

        ''' <summary>
        ''' Runs ffmpeg on source with outArgs into target & ".part", raising Progress from its
        ''' -progress output against the source duration, and renames the part to target when every
        ''' tool ended well. With lameArgs, ffmpeg's output is piped into the encoder, which writes
        ''' the part. Otherwise (cancel, failure, missing tool) the part is deleted.
        ''' </summary>
        Private Sub run(ByVal source As String, ByVal target As String, ByVal outArgs As String, ByVal lameArgs As String)
            source = fixPath(source)
            target = fixPath(target)
            Dim part As String = target & ".part"
            Dim ok As Boolean = False
            Try
                Dim duration As Double = probe(source, "format=duration")
                Dim ff As Process = startTool("ffmpeg", "-nostdin -y -v error -nostats -progress pipe:2 -i " & q(source) & " -vn -sn -dn " & outArgs & " " & If(lameArgs Is Nothing, q(part), "-"), lameArgs IsNot Nothing, False)
                Dim lame As Process = Nothing
                Dim copier As Threading.Thread = Nothing
                If lameArgs IsNot Nothing Then
                    lame = startTool(encoder, lameArgs & " - " & q(part), False, True)
                    lame.BeginErrorReadLine()
                    copier = New Threading.Thread(Sub()
                                                      Try
                                                          ff.StandardOutput.BaseStream.CopyTo(lame.StandardInput.BaseStream)
                                                          lame.StandardInput.Close()
                                                      Catch ex As Exception
                                                          ' The encoder stopped reading: stop the decoder too.
                                                          Try
                                                              ff.Kill()
                                                          Catch ex2 As Exception
                                                          End Try
                                                      End Try
                                                  End Sub)
                    copier.Start()
                End If
                Dim last As Integer = -1
                Dim line As String = ff.StandardError.ReadLine()
                Do While line IsNot Nothing
                    Dim us As Long
                    If line.StartsWith("out_time_us=") AndAlso duration > 0 AndAlso Long.TryParse(line.Substring(12), us) Then
                        Dim percent As Integer = CInt(Math.Max(0, Math.Min(99, us / 10000.0 / duration)))
                        If percent <> last Then
                            last = percent
                            RaiseEvent Progress(percent)
                        End If
                    End If
                    line = ff.StandardError.ReadLine()
                Loop
                ff.WaitForExit()
                ok = ff.ExitCode = 0
                If copier IsNot Nothing Then copier.Join()
                If lame IsNot Nothing Then
                    lame.WaitForExit()
                    ok = ok And lame.ExitCode = 0
                End If
            Catch ex As Exception
                ok = False
            Finally
                SyncLock tools
                    ok = ok And Not cancelled
                End SyncLock
                endTools()
            End Try
            If ok AndAlso File.Exists(part) Then
                If File.Exists(target) Then File.Delete(target)
                File.Move(part, target)
                RaiseEvent Progress(100)
            ElseIf File.Exists(part) Then
                File.Delete(part)
            End If
        End Sub

        ''' <summary>
        ''' Starts a tool with standard error (and optionally output / input) redirected, and keeps
        ''' it for cancel. After a cancel it is killed at once.
        ''' </summary>
        Private Function startTool(ByVal exe As String, ByVal args As String, ByVal redirectOut As Boolean, ByVal redirectIn As Boolean) As Process
            Dim psi As New ProcessStartInfo(exe, args)
            psi.UseShellExecute = False
            psi.CreateNoWindow = True
            psi.RedirectStandardError = True
            psi.RedirectStandardOutput = redirectOut
            psi.RedirectStandardInput = redirectIn
            ' The tools read non-ASCII arguments (tags) as UTF-8 only under a UTF-8 locale.
            psi.EnvironmentVariables("LC_ALL") = "C.UTF-8"
            SyncLock tools
                If cancelled Then Throw New OperationCanceledException()
                Dim p As Process = Process.Start(psi)
                tools.Add(p)
                Return p
            End SyncLock
        End Function

        ''' <summary>
        ''' Kills what still runs (after a failure) and forgets the tools of the last call.
        ''' </summary>
        Private Sub endTools()
            SyncLock tools
                For Each p As Process In tools
                    Try
                        If Not p.HasExited Then p.Kill()
                        p.WaitForExit(5000)
                        p.Dispose()
                    Catch ex As Exception
                    End Try
                Next
                tools.Clear()
            End SyncLock
        End Sub

        ''' <summary>
        ''' One number from ffprobe about the first audio stream or the file, 0 when unknown.
        ''' </summary>
        Private Function probe(ByVal source As String, ByVal entry As String) As Double
            Dim value As Double
            Try
                Dim p As Process = startTool("ffprobe", "-v error -select_streams a:0 -show_entries " & entry & " -of default=nw=1:nk=1 " & q(source), True, False)
                Dim answer As String = p.StandardOutput.ReadToEnd().Trim()
                p.WaitForExit()
                If Double.TryParse(answer, NumberStyles.Float, CultureInfo.InvariantCulture, value) Then Return value
            Catch ex As Exception
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' The setTaginfo values as ffmpeg -metadata arguments, or as lame's ID3 switches.
        ''' </summary>
        Private Function tagArgs(ByVal forLame As Boolean) As String
            Dim keys() As String = {"album", "artist", "comment", "genre", "title", "track", "date"}
            ' lame 3.100 writes a UTF-16 comment frame that readers reject (its empty description has
            ' no byte order mark), so the comment alone goes in Latin-1.
            Dim switches() As String = {"--tl", "--ta", "--id3v2-latin1 --tc", "--tg", "--tt", "--tn", "--ty"}
            Dim a As String = ""
            For i As Integer = 0 To 6
                If tagValues(i) <> "" Then
                    If forLame Then
                        a &= " " & switches(i) & " " & q(tagValues(i))
                        If i = 2 Then a &= " --id3v2-utf16"
                    Else
                        a &= " -metadata " & q(keys(i) & "=" & tagValues(i))
                    End If
                End If
            Next
            If forLame AndAlso a <> "" Then a &= " --add-id3v2"
            Return a
        End Function

        Private Shared Function leadingDigit(ByVal text As String, ByVal otherwise As Integer) As Integer
            If text <> "" AndAlso Char.IsDigit(text(0)) Then Return Val(text(0))
            Return otherwise
        End Function

        ''' <summary>
        ''' The program joins paths with "\"; the tools on Linux need "/".
        ''' </summary>
        Private Shared Function fixPath(ByVal p As String) As String
            If Path.DirectorySeparatorChar = "/"c Then Return p.Replace("\"c, "/"c)
            Return p
        End Function

        Private Shared Function q(ByVal s As String) As String
            Return """" & s.Replace("""", "\""") & """"
        End Function
    End Class

    Public Class converterClass
        Inherits converter
    End Class
End Namespace
