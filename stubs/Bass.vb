' Stand-in for the BASS audio library's .NET wrapper (Un4seen.Bass), which no registry serves.
' Sound output is a device: this stand-in plays silently.
' Streams are decoded by Debian's ffmpeg into 32-bit float PCM at 44100 Hz; a channel's
' position runs on a clock while it plays. Tags are read by the NuGet package TagLibSharp.
Imports System.Runtime.InteropServices
Imports System.IO

Namespace Un4seen.Bass
    Public Enum BASSInit
        BASS_DEVICE_DEFAULT = 0
    End Enum
    <Flags()> Public Enum BASSFlag
        BASS_DEFAULT = 0
        BASS_SAMPLE_FLOAT = 256
    End Enum
    Public Enum BASSData
        BASS_DATA_FFT2048 = &H80000003
    End Enum
    Public Enum BASSActive
        BASS_ACTIVE_STOPPED = 0
        BASS_ACTIVE_PLAYING = 1
    End Enum
    Public Enum BASSError
        BASS_OK = 0
        BASS_ERROR_FILEFORM = 41
        BASS_ERROR_HANDLE = 5
        BASS_ERROR_FILEOPEN = 2
        BASS_ERROR_POSITION = 7
        BASS_ERROR_INIT = 8
        BASS_ERROR_ALREADY = 14
        BASS_ERROR_ILLPARAM = 20
    End Enum

    Public Class BASS_FILEPROCS
    End Class

    Public NotInheritable Class BassNet
        ''' <summary>
        ''' Empty body, so the email and key are ignored. The real wrapper records the registration.
        ''' </summary>
        Public Shared Sub Registration(ByVal eMail As String, ByVal registrationKey As String)
        End Sub
    End Class

    Public NotInheritable Class Utils
        ' format is a TimeSpan pattern such as "mm:ss.ff" or "hh:mm:ss.ff"; Nothing means "hh:mm:ss".
        Public Shared Function FixTimespan(ByVal seconds As Double, ByVal format As String) As String
            If format Is Nothing Then format = "hh:mm:ss"
            Return TimeSpan.FromSeconds(seconds).ToString(format.Replace(":", "\:").Replace(".", "\."))
        End Function
    End Class

    Public NotInheritable Class Bass
        ' One decoded stream. Data holds interleaved float samples (Chans * 4 bytes a frame);
        ' a stream made from a path is decoded on first need.
        Private Class Channel
            Public File As String
            Public Chans As Integer
            Public Data() As Byte
            Public BasePos As Long
            Public Clock As New Stopwatch()
            Public Playing As Boolean
            Public ReadOnly DecodeLock As New Object()
        End Class

        Private Shared ReadOnly sLock As New Object()
        Private Shared ReadOnly sChannels As New Dictionary(Of Integer, Channel)
        Private Shared sNextHandle As Integer = &H10000
        Private Shared sInit As Boolean
        <ThreadStatic()> Private Shared sError As BASSError

        ' Looks the handle up and sets the thread's error code accordingly.
        Private Shared Function Find(ByVal handle As Integer) As Channel
            Dim ch As Channel = Nothing
            SyncLock sLock
                sChannels.TryGetValue(handle, ch)
            End SyncLock
            sError = If(ch Is Nothing, BASSError.BASS_ERROR_HANDLE, BASSError.BASS_OK)
            Return ch
        End Function

        ' Position in bytes by the clock; a playing channel that reaches its end stops there.
        ' Called inside sLock.
        Private Shared Function Position(ByVal ch As Channel) As Long
            If Not ch.Playing Then Return ch.BasePos
            Dim pos As Long = ch.BasePos + CLng(Math.Floor(ch.Clock.Elapsed.TotalSeconds * 44100)) * ch.Chans * 4
            If pos >= ch.Data.LongLength Then
                ch.Playing = False
                ch.Clock.Stop()
                ch.BasePos = ch.Data.LongLength
                Return ch.BasePos
            End If
            Return pos
        End Function

        ' Runs a tool; its standard output goes to output. True when it exits with 0.
        Private Shared Function RunTool(ByVal tool As String, ByVal args As String, ByVal output As Stream) As Boolean
            Dim psi As New ProcessStartInfo(tool, args)
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            Using p As Process = Process.Start(psi)
                p.BeginErrorReadLine()
                p.StandardOutput.BaseStream.CopyTo(output)
                p.WaitForExit()
                Return p.ExitCode = 0
            End Using
        End Function

        ' Paths may be written with backslashes (MONO_IOMAP): ffmpeg needs the real separators.
        Private Shared Function ToolPath(ByVal file As String) As String
            If Path.DirectorySeparatorChar = "/"c Then file = file.Replace("\", "/")
            Return """" & file.Replace("""", "\""") & """"
        End Function

        ' Channel count of the file's first audio stream, 0 when ffprobe finds none.
        Private Shared Function Probe(ByVal file As String) As Integer
            Try
                Using ms As New MemoryStream()
                    If RunTool("ffprobe", "-v error -select_streams a:0 -show_entries stream=channels -of csv=p=0 " & ToolPath(file), ms) Then Return Val(System.Text.Encoding.ASCII.GetString(ms.ToArray()))
                End Using
            Catch ex As Exception
            End Try
            Return 0
        End Function

        ' Decodes the first audio stream of a file to float 44100 Hz PCM with its own channels;
        ' Nothing when ffmpeg cannot decode it.
        Private Shared Function Decode(ByVal file As String) As Byte()
            Try
                Using ms As New MemoryStream()
                    If RunTool("ffmpeg", "-nostdin -v error -i " & ToolPath(file) & " -map 0:a:0 -f f32le -ar 44100 -", ms) AndAlso ms.Length > 0 Then Return ms.ToArray()
                End Using
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ' Decodes a path stream the first time its samples are needed. False when it cannot be decoded.
        Private Shared Function Ensure(ByVal ch As Channel) As Boolean
            SyncLock ch.DecodeLock
                If ch.Data Is Nothing Then
                    Dim data() As Byte = Decode(ch.File)
                    If data Is Nothing Then data = New Byte() {}
                    SyncLock sLock
                        ch.Data = data
                    End SyncLock
                End If
            End SyncLock
            If ch.Data.Length = 0 Then sError = BASSError.BASS_ERROR_FILEFORM
            Return ch.Data.Length > 0
        End Function

        Private Shared Function AddChannel(ByVal ch As Channel) As Integer
            SyncLock sLock
                sNextHandle += 1
                sChannels.Add(sNextHandle, ch)
                sError = BASSError.BASS_OK
                Return sNextHandle
            End SyncLock
        End Function

        ' Path of the file a stream was made from, or Nothing for a memory stream.
        Friend Shared Function ChannelFile(ByVal handle As Integer) As String
            Dim ch As Channel = Find(handle)
            If ch Is Nothing Then Return Nothing
            Return ch.File
        End Function

        ''' <summary>
        ''' The device, freq and win arguments are ignored, and so are the flags. BASS uses them to
        ''' open an output device at that rate. Here only the shared flag is set, and BASS_Start
        ''' reports BASS_ERROR_INIT until this has run once.
        ''' </summary>
        Public Shared Function BASS_Init(ByVal device As Integer, ByVal freq As Integer, ByVal flags As BASSInit, ByVal win As IntPtr) As Boolean
            SyncLock sLock
                sError = If(sInit, BASSError.BASS_ERROR_ALREADY, BASSError.BASS_OK)
                If sInit Then Return False
                sInit = True
                Return True
            End SyncLock
        End Function
        Public Shared Function BASS_Start() As Boolean
            sError = If(sInit, BASSError.BASS_OK, BASSError.BASS_ERROR_INIT)
            Return sInit
        End Function
        ' Stops every channel where it is.
        Public Shared Function BASS_Stop() As Boolean
            SyncLock sLock
                For Each ch As Channel In sChannels.Values
                    ch.BasePos = Position(ch)
                    ch.Playing = False
                Next
            End SyncLock
            Return BASS_Start()
        End Function
        ' Copies length bytes from memory and decodes them (through a temporary file).
        Public Shared Function BASS_StreamCreateFile(ByVal memory As IntPtr, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Dim buf(CInt(Math.Max(length, 0)) - 1) As Byte
            Marshal.Copy(New IntPtr(memory.ToInt64() + offset), buf, 0, buf.Length)
            Dim tmp As String = Path.GetTempFileName()
            Try
                System.IO.File.WriteAllBytes(tmp, buf)
                Dim ch As New Channel()
                ch.Chans = Probe(tmp)
                If ch.Chans > 0 Then ch.Data = Decode(tmp)
                If ch.Data Is Nothing Then
                    sError = BASSError.BASS_ERROR_FILEFORM
                    Return 0
                End If
                Return AddChannel(ch)
            Finally
                System.IO.File.Delete(tmp)
            End Try
        End Function
        ' Length 0 means to the end of the file. The whole file is decoded on first need; a part of
        ' it is read and decoded at once.
        Public Shared Function BASS_StreamCreateFile(ByVal file As String, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Dim handle As Integer
            If offset <> 0 Or length <> 0 Then
                Dim buf() As Byte
                Try
                    Using fs As FileStream = System.IO.File.OpenRead(file)
                        fs.Seek(offset, SeekOrigin.Begin)
                        If length = 0 Then length = fs.Length - offset
                        ReDim buf(CInt(Math.Max(length, 0)) - 1)
                        ReDim Preserve buf(fs.Read(buf, 0, buf.Length) - 1)
                    End Using
                Catch ex As Exception
                    sError = BASSError.BASS_ERROR_FILEOPEN
                    Return 0
                End Try
                Dim gch As GCHandle = GCHandle.Alloc(buf, GCHandleType.Pinned)
                Try
                    handle = BASS_StreamCreateFile(gch.AddrOfPinnedObject(), 0, buf.Length, flags)
                Finally
                    gch.Free()
                End Try
                SyncLock sLock
                    If handle <> 0 Then sChannels(handle).File = file
                End SyncLock
                Return handle
            End If
            ' A quick look for an audio stream stands for the decoding check.
            Dim ch As New Channel()
            ch.File = file
            ch.Chans = Probe(file)
            If ch.Chans > 0 Then Return AddChannel(ch)
            sError = BASSError.BASS_ERROR_FILEFORM
            Return 0
        End Function
        Public Shared Function BASS_StreamFree(ByVal handle As Integer) As Boolean
            SyncLock sLock
                sError = If(sChannels.Remove(handle), BASSError.BASS_OK, BASSError.BASS_ERROR_HANDLE)
                Return sError = BASSError.BASS_OK
            End SyncLock
        End Function
        ' Starts the clock from the current position (from the start when restart is True).
        Public Shared Function BASS_ChannelPlay(ByVal handle As Integer, ByVal restart As Boolean) As Boolean
            Dim ch As Channel = Find(handle)
            If ch Is Nothing OrElse Not Ensure(ch) Then Return False
            SyncLock sLock
                ch.BasePos = If(restart, 0, Position(ch))
                ch.Playing = True
                ch.Clock.Restart()
            End SyncLock
            Return True
        End Function
        Public Shared Function BASS_ChannelStop(ByVal handle As Integer) As Boolean
            Dim ch As Channel = Find(handle)
            If ch Is Nothing Then Return False
            SyncLock sLock
                ch.BasePos = Position(ch)
                ch.Playing = False
            End SyncLock
            Return True
        End Function
        Public Shared Function BASS_ChannelIsActive(ByVal handle As Integer) As BASSActive
            Dim ch As Channel = Find(handle)
            If ch Is Nothing Then Return BASSActive.BASS_ACTIVE_STOPPED
            SyncLock sLock
                Position(ch)
                Return If(ch.Playing, BASSActive.BASS_ACTIVE_PLAYING, BASSActive.BASS_ACTIVE_STOPPED)
            End SyncLock
        End Function
        Public Shared Function BASS_ChannelGetLength(ByVal handle As Integer) As Long
            Dim ch As Channel = Find(handle)
            If ch Is Nothing OrElse Not Ensure(ch) Then Return -1
            Return ch.Data.LongLength
        End Function
        Public Shared Function BASS_ChannelGetPosition(ByVal handle As Integer) As Long
            Dim ch As Channel = Find(handle)
            If ch Is Nothing Then Return -1
            SyncLock sLock
                Return Position(ch)
            End SyncLock
        End Function
        ' Seeks to a time in seconds; a playing channel goes on from there.
        Public Shared Function BASS_ChannelSetPosition(ByVal handle As Integer, ByVal seconds As Double) As Boolean
            Dim ch As Channel = Find(handle)
            If ch Is Nothing OrElse Not Ensure(ch) Then Return False
            Dim pos As Long = CLng(Math.Floor(seconds * 44100)) * ch.Chans * 4
            If pos < 0 Or pos > ch.Data.LongLength Then
                sError = BASSError.BASS_ERROR_POSITION
                Return False
            End If
            SyncLock sLock
                ch.BasePos = pos
                ch.Clock.Restart()
            End SyncLock
            Return True
        End Function
        Public Shared Function BASS_ChannelBytes2Seconds(ByVal handle As Integer, ByVal pos As Long) As Double
            Dim ch As Channel = Find(handle)
            If ch Is Nothing Then Return -1
            ' The rate is fixed at 44100 Hz and 4 bytes a sample, not taken from the stream's own
            ' format. For example, 352800 bytes on a stereo stream give 352800 / 352800 = 1.0
            ' second.
            Return pos / (44100 * ch.Chans * 4)
        End Function
        ' BASS_DATA_FFT2048: 1024 magnitudes of the Hann-windowed mono mix of the 2048 frames at
        ' the position (a full-scale sine peaks near 1). All zero while the channel is stopped.
        Public Shared Function BASS_ChannelGetData(ByVal handle As Integer, ByVal buffer As Single(), ByVal length As Integer) As Integer
            Dim ch As Channel = Find(handle)
            If ch Is Nothing Then Return -1
            If length <> BASSData.BASS_DATA_FFT2048 Then
                sError = BASSError.BASS_ERROR_ILLPARAM
                Return -1
            End If
            Dim pos As Long
            Dim playing As Boolean
            SyncLock sLock
                pos = Position(ch)
                playing = ch.Playing
            End SyncLock
            Array.Clear(buffer, 0, Math.Min(buffer.Length, 1024))
            If Not playing Then Return 0
            Const n As Integer = 2048
            Dim re(n - 1) As Double, im(n - 1) As Double
            For i As Integer = 0 To n - 1
                Dim p As Long = pos + i * ch.Chans * 4L
                If p + ch.Chans * 4 > ch.Data.LongLength Then Exit For
                For c As Integer = 0 To ch.Chans - 1
                    re(i) += BitConverter.ToSingle(ch.Data, CInt(p + c * 4)) / ch.Chans
                Next
                re(i) *= 0.5 - 0.5 * Math.Cos(2 * Math.PI * i / n)
            Next
            ' Iterative radix-2 FFT.
            Dim j As Integer = 0
            For i As Integer = 1 To n - 1
                Dim bit As Integer = n >> 1
                While (j And bit) <> 0
                    j = j Xor bit
                    bit >>= 1
                End While
                j = j Xor bit
                If i < j Then
                    Dim t As Double = re(i) : re(i) = re(j) : re(j) = t
                End If
            Next
            Dim size As Integer = 2
            While size <= n
                For start As Integer = 0 To n - 1 Step size
                    For k As Integer = 0 To size \ 2 - 1
                        Dim a As Double = -2 * Math.PI * k / size
                        Dim b As Integer = start + k + size \ 2
                        Dim vr As Double = re(b) * Math.Cos(a) - im(b) * Math.Sin(a)
                        Dim vi As Double = re(b) * Math.Sin(a) + im(b) * Math.Cos(a)
                        re(b) = re(start + k) - vr : im(b) = im(start + k) - vi
                        re(start + k) += vr : im(start + k) += vi
                    Next
                Next
                size <<= 1
            End While
            For i As Integer = 0 To Math.Min(buffer.Length, 1024) - 1
                buffer(i) = CSng(Math.Sqrt(re(i) * re(i) + im(i) * im(i)) * 4 / n)
            Next
            Return n * ch.Chans * 4
        End Function
        Public Shared Function BASS_ErrorGetCode() As BASSError
            Return sError
        End Function
    End Class
End Namespace

Namespace Un4seen.Bass.AddOn.Aac
    Public NotInheritable Class BassAac
        Public Shared Function BASS_AAC_StreamCreateFile(ByVal memory As IntPtr, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Return Bass.BASS_StreamCreateFile(memory, offset, length, flags)
        End Function
        Public Shared Function BASS_AAC_StreamCreateFile(ByVal file As String, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Return Bass.BASS_StreamCreateFile(file, offset, length, flags)
        End Function
        Public Shared Function BASS_MP4_StreamCreateFile(ByVal file As String, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Return Bass.BASS_StreamCreateFile(file, offset, length, flags)
        End Function
    End Class
End Namespace

Namespace Un4seen.Bass.AddOn.Ac3
    Public NotInheritable Class BassAc3
        Public Shared Function BASS_AC3_StreamCreateFile(ByVal memory As IntPtr, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Return Bass.BASS_StreamCreateFile(memory, offset, length, flags)
        End Function
        Public Shared Function BASS_AC3_StreamCreateFile(ByVal file As String, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Return Bass.BASS_StreamCreateFile(file, offset, length, flags)
        End Function
    End Class
End Namespace

Namespace Un4seen.Bass.AddOn.Wma
    Public NotInheritable Class BassWma
        Public Shared Function BASS_WMA_StreamCreateFile(ByVal file As String, ByVal offset As Long, ByVal length As Long, ByVal flags As BASSFlag) As Integer
            Return Bass.BASS_StreamCreateFile(file, offset, length, flags)
        End Function
    End Class
End Namespace

Namespace Un4seen.Bass.AddOn.Tags
    Public Class TAG_INFO
        Public album As String
        Public artist As String
        Public comment As String
        Public genre As String
        Public title As String
        Public track As String
        Public year As String
    End Class

    Public NotInheritable Class BassTags
        ' Reads the tags of the file the stream was made from through TagLibSharp. False for a
        ' memory stream, a file TagLibSharp cannot read, or one without tags.
        Public Shared Function BASS_TAG_GetFromFile(ByVal handle As Integer, ByVal tags As TAG_INFO) As Boolean
            Dim file As String = Bass.ChannelFile(handle)
            If file Is Nothing Then Return False
            Try
                Using f As TagLib.File = TagLib.File.Create(file)
                    If f.TagTypesOnDisk = TagLib.TagTypes.None Then Return False
                    Dim t As TagLib.Tag = f.Tag
                    tags.album = If(t.Album, "")
                    tags.artist = If(t.JoinedPerformers, "")
                    tags.comment = If(t.Comment, "")
                    tags.genre = If(t.FirstGenre, "")
                    tags.title = If(t.Title, "")
                    tags.track = If(t.Track > 0, t.Track.ToString(), "")
                    tags.year = If(t.Year > 0, t.Year.ToString(), "")
                    Return True
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
