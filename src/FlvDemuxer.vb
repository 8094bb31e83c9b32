''' <summary>
''' Reads FLV container files: it checks the signature and header flags, walks the tag sequence, and
''' acts only on audio tags. isFLVFormat decodes the first audio tag's format byte through
''' getAudioInfo and stores an aac or mp3 object in audioFormat. scanRaw then hands each audio tag's
''' payload to that object's AnalyzeFrame, and convert copies the payloads to an output file,
''' passing AAC payloads through the aac object's writeAACHeader. Because scanRaw, convert and
''' release use audioFormat without creating it, isFLVFormat has to run first on the same instance.
''' Each file-reading method opens its own stream and parses the header and tag headers the same
''' way.
''' </summary>
Public Class FlvDemuxer
    Public HASVideo As Boolean
    Public HASAudio As Boolean

    Public mOutFormat As String = ""
    Public mTotalAudioSamples As Long = 0

    ''' <summary>
    ''' Declared with no type, so it is Object and its members, such as setTotalFrames, AnalyzeFrame
    ''' and mProfile, are bound late; it holds the aac or mp3 object that isFLVFormat chooses.
    ''' </summary>
    Public audioFormat
    Public xStart As Long = -29
    Public xEnd As Long = -9999
    Public xStartSample As Long = 0
    Public xEndSample As Long = -1

    ''' <summary>
    ''' Number of audio tags scanRaw has analysed; it is reset at the start of each scan, and
    ''' because it is zero only for the first audio tag, scanRaw uses it to decide when to drop the
    ''' leading payload byte of AAC tags.
    ''' </summary>
    Dim counter As Long = 0
    Private Shared FLV_HEADER_FLAG_HASVIDEO As Integer = 1
    Private Shared FLV_HEADER_FLAG_HASAUDIO As Integer = 4
    ''' <summary>
    ''' Tag type values compared with the first byte of each tag header; only audio tags are acted
    ''' on, and tags of any other type are skipped.
    ''' </summary>
    Private Shared FLV_TAG_TYPE_META As Integer = 18
    Private Shared FLV_TAG_TYPE_AUDIO As Integer = 8
    Private Shared FLV_TAG_TYPE_VIDEO As Integer = 9

    Public FORMATENTRY As String = "FLV"

    ''' <summary>
    ''' The call needs audioFormat to have been set by isFLVFormat, otherwise the late-bound call is
    ''' made on Nothing.
    ''' </summary>
    Public Sub release()
        'For garbage collector
        audioFormat.setTotalFrames(0)

    End Sub

    ''' <summary>
    ''' Returns True only when the signature matches and audioFormat is set after the first audio
    ''' tag, so a WAV or unknown sound code on a fresh instance gives False. A read error or the
    ''' lack of an audio tag before the end of the file also gives False. HASVideo, HASAudio,
    ''' mOutFormat and audioFormat are set as side effects.
    ''' </summary>
    Public Function isFLVFormat(ByVal input As String) As Boolean
        Dim fstreamIN As System.IO.FileStream = Nothing
        fstreamIN = New System.IO.FileStream(input, System.IO.FileMode.Open, System.IO.FileAccess.Read)

        Dim breader As New System.IO.BinaryReader(fstreamIN)

        Dim buf(3) As Byte
        Dim value As Integer

        Dim flagbyte As Integer

        Try


            buf = breader.ReadBytes(4)

            ' The four bytes are read as a big-endian integer; reversing them on a little-endian
            ' machine makes BitConverter.ToInt32 see them in the file's byte order.
            If BitConverter.IsLittleEndian Then
                Array.Reverse(buf)
            End If

            value = BitConverter.ToInt32(buf, 0)

            ' Compared with the fixed signature constant; any other file falls through to the
            ' close and False below.
            If value = &H464C5601 Then

                flagbyte = breader.ReadByte 'flags byte
                HASVideo = False
                HASAudio = False

                If (flagbyte And FLV_HEADER_FLAG_HASVIDEO) > 0 Then HASVideo = True
                If (flagbyte And FLV_HEADER_FLAG_HASAUDIO) > 0 Then HASAudio = True

                ' Skips the two four-byte fields after the flags byte, leaving the stream at the
                ' first tag header.
                buf = breader.ReadBytes(4)
                '9
                buf = breader.ReadBytes(4)
                '0
                Dim tagtype As Integer
                ' tagtype starts at 0, so the first tag is always read, and the loop ends right
                ' after the first audio tag has been handled.
                While tagtype <> FLV_TAG_TYPE_AUDIO
                    tagtype = breader.ReadByte()
                    ' Each tag header is parsed as a type byte, a 24-bit payload length, four
                    ' bytes discarded here, and a 24-bit stream id, which leaves the stream at the
                    ' payload.
                    Dim taglen As Integer = AppSettings.ReadInt24(breader)
                    buf = breader.ReadBytes(4)
                    Dim streamID As Int32 = AppSettings.ReadInt24(breader)
                    If taglen > 0 Then
                        ' Only the first payload byte is kept; the Seek of taglen - 1 skips the
                        ' rest, so a 200-byte payload reads one byte and skips 199.
                        Dim codeAudio As Integer = breader.ReadByte() And &HFF
                        fstreamIN.Seek(taglen - 1, IO.SeekOrigin.Current)
                        If tagtype = FLV_TAG_TYPE_AUDIO Then
                            getAudioInfo(codeAudio)
                            ' A WAV code sets mOutFormat but creates no object, so audioFormat
                            ' keeps its previous value.
                            If mOutFormat = "AAC" Then
                                audioFormat = New free_m4a_audio_converter.aac
                            ElseIf mOutFormat = "MP3" Then
                                audioFormat = New free_m4a_audio_converter.mp3
                            End If
                        End If
                    End If
                    'tagSize
                    Try
                        ' Skips the four-byte size field that follows each payload; if the Seek
                        ' throws, the file is reported as not FLV.
                        fstreamIN.Seek(4, IO.SeekOrigin.Current)
                    Catch ex As Exception
                        breader.Close()
                        fstreamIN.Close()
                        Return False
                    End Try

                End While

                breader.Close()
                fstreamIN.Close()

                If audioFormat Is Nothing Then
                    Return False
                Else
                    Return True
                End If


            End If

            breader.Close()
            fstreamIN.Close()

            Return False


        Catch ex As Exception
            breader.Close()
            fstreamIN.Close()

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Counts audio tags from the first tag header to the end of the file and adds the count to
    ''' mTotalAudioSamples without clearing it first; the walk stops early at a tag whose length is
    ''' zero or less.
    ''' </summary>
    Private Sub getAudioStreamSamples(ByVal input As String)
        'count total samples in audio stream
        Dim fstreamIN As System.IO.FileStream = Nothing
        fstreamIN = New System.IO.FileStream(input, System.IO.FileMode.Open, System.IO.FileAccess.Read)

        Dim breader As New System.IO.BinaryReader(fstreamIN)


        Dim buflen As Integer = 4096
        Dim pos As Integer = 0

        'look for first frame
        Dim buf2(3) As Byte

        Dim value As Integer

        Try


            buf2 = breader.ReadBytes(4)

            If BitConverter.IsLittleEndian Then
                Array.Reverse(buf2)
            End If

            value = BitConverter.ToInt32(buf2, 0)
            pos = 4

            If value = &H464C5601 Then

                Dim flagbyte As Integer = breader.ReadByte() 'flags byte
                buf2 = breader.ReadBytes(4)
                If BitConverter.IsLittleEndian Then
                    Array.Reverse(buf2)
                End If
                Dim datas As Integer = BitConverter.ToInt32(buf2, 0)

                buf2 = breader.ReadBytes(4)

                If BitConverter.IsLittleEndian Then
                    Array.Reverse(buf2)
                End If

                Dim prevtagsize As Integer = BitConverter.ToInt32(buf2, 0)
                '9
                '0
                Dim tagtype As Integer = 0
                Dim taglen As Integer
                While fstreamIN.Position < fstreamIN.Length
                    tagtype = breader.ReadByte()
                    taglen = AppSettings.ReadInt24(breader)
                    buf2 = breader.ReadBytes(4)
                    Dim streamID As Int32 = AppSettings.ReadInt24(breader)
                    If taglen <= 0 Then Exit While
                    Dim codeAudio As Integer = breader.ReadByte() And &HFF
                    'now skip the tag stuff now
                    fstreamIN.Seek(taglen - 1, IO.SeekOrigin.Current)
                    If tagtype = FLV_TAG_TYPE_AUDIO Then
                        mTotalAudioSamples += 1
                    End If
                    'tagSize
                    Try
                        fstreamIN.Seek(4, IO.SeekOrigin.Current)
                    Catch ex As Exception
                        breader.Close()
                        fstreamIN.Close()

                    End Try


                End While

                breader.Close()
                fstreamIN.Close()

            End If

        Catch ex As Exception
            breader.Close()
            fstreamIN.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Only the top four bits are used, to set mOutFormat: &amp;HAF gives code 10, so AAC, and
    ''' &amp;H2E gives code 2, so MP3. Codes other than 0, 2, 3, 10 and 14 leave mOutFormat at its
    ''' previous value.
    ''' </summary>
    Private Sub getAudioInfo(ByVal inCodeAudio As Integer)

        Dim codeSound As Long = inCodeAudio >> 4
        Dim codeRate As Long = (inCodeAudio >> 2) And 3
        Dim stereo As Long = (inCodeAudio >> 1) And 1

        Dim Bit8or16 As Long = inCodeAudio And 1

        If codeSound = 2 OrElse codeSound = 14 Then
            mOutFormat = "MP3"
        ElseIf codeSound = 0 OrElse codeSound = 3 Then
            mOutFormat = "WAV"
        ElseIf codeSound = 10 Then
            mOutFormat = "AAC"
        End If

    End Sub

    ''' <summary>
    ''' Second pass over a file whose audioFormat is already set: feeds each audio tag's payload
    ''' after the format byte to AnalyzeFrame together with the file offset where those bytes start,
    ''' and reports progress through AppSettings.FramesScanned. Returns False on a bad signature, a
    ''' read error, cancellation or an AnalyzeFrame failure; otherwise it calls redimTabsAfterPass
    ''' and returns True.
    ''' </summary>
    Public Function scanRaw(ByVal input As String) As Boolean
        'step 1 count total samples in file
        audioFormat.setTotalFrames(600000)
        counter = 0
        Dim fstreamIN As System.IO.FileStream = Nothing
        fstreamIN = New System.IO.FileStream(input, System.IO.FileMode.Open, System.IO.FileAccess.Read)

        Dim breader As New System.IO.BinaryReader(fstreamIN)

        Dim buflen As Integer = 4096
        Dim pos As Integer = 0

        'look for first frame
        Dim buf2(3) As Byte

        Dim value As Integer

        Try


            buf2 = breader.ReadBytes(4)

            If BitConverter.IsLittleEndian Then
                Array.Reverse(buf2)
            End If

            value = BitConverter.ToInt32(buf2, 0)
            pos = 4

            If value = &H464C5601 Then

                Dim flagbyte As Integer = breader.ReadByte() 'flags byte
                buf2 = breader.ReadBytes(4)
                If BitConverter.IsLittleEndian Then
                    Array.Reverse(buf2)
                End If
                Dim datas As Integer = BitConverter.ToInt32(buf2, 0)

                buf2 = breader.ReadBytes(4)

                If BitConverter.IsLittleEndian Then
                    Array.Reverse(buf2)
                End If

                Dim prevtagsize As Integer = BitConverter.ToInt32(buf2, 0)
                '9
                '0
                Dim tagtype As Integer = 0
                Dim taglen As Integer
                While fstreamIN.Position < fstreamIN.Length
                    ' These end checks stop the walk when too few bytes remain for the next header
                    ' fields, so a truncated last tag ends the pass with True rather than a read
                    ' error.
                    If fstreamIN.Position + 4 >= fstreamIN.Length Then Exit While
                    tagtype = breader.ReadByte()
                    taglen = AppSettings.ReadInt24(breader)
                    If fstreamIN.Position + 4 >= fstreamIN.Length Then Exit While
                    buf2 = breader.ReadBytes(4)

                    If BitConverter.IsLittleEndian Then
                        Array.Reverse(buf2)
                    End If

                    datas = BitConverter.ToInt32(buf2, 0)
                    Dim streamID As Int32 = AppSettings.ReadInt24(breader)
                    If taglen <= 0 Then Exit While
                    Dim codeAudio As Integer = breader.ReadByte() And &HFF
                    ' thisPos is the file offset of the byte just after the format byte, which is
                    ' buf3(0).
                    Dim thisPos As Long = fstreamIN.Position
                    ' taglen drops by one for the format byte already read, so buf3 holds exactly
                    ' the rest of the payload: a 200-byte payload gives taglen 199 and a 199-byte
                    ' buf3.
                    taglen -= 1
                    ' Stops before a payload that would reach the end of the file, since the
                    ' four-byte size field must still follow it.
                    If fstreamIN.Position + taglen >= fstreamIN.Length Then Exit While
                    Dim buf3(taglen - 1) As Byte
                    breader.Read(buf3, 0, taglen)
                    If tagtype = FLV_TAG_TYPE_AUDIO Then

                        getAudioInfo(codeAudio)

                        ' For AAC profiles, each audio tag after the first loses one more byte:
                        ' with taglen 199, buf4 gets buf3(1) to buf3(198), 198 bytes, and thisPos
                        ' moves by one to match. The first audio tag, at counter 0, is passed
                        ' whole.
                        If Left(audioFormat.mProfile, 3) = "AAC" And counter > 0 Then
                            thisPos += 1
                            Dim buf4(taglen - 2) As Byte
                            Array.Copy(buf3, 1, buf4, 0, taglen - 1)
                            If (audioFormat.AnalyzeFrame(buf4, taglen - 1, thisPos) = False) Then
                                breader.Close()
                                fstreamIN.Close()
                                Return False
                            End If
                        Else
                            If (audioFormat.AnalyzeFrame(buf3, taglen, thisPos) = False) Then
                                breader.Close()
                                fstreamIN.Close()
                                Return False
                            End If
                        End If

                        ' Checked once per audio tag; the thrown exception is caught below, so a
                        ' cancelled scan returns False.
                        If AppSettings.CancelRequested Then
                            Throw New Exception("cancelled")
                        End If
                        counter += 1
                        AppSettings.FramesScanned = counter
                    End If

                    'tagSize
                    Try
                        ' Reads the trailing size field; a failure here ends the scan with False.
                        buf2 = breader.ReadBytes(4)

                        If BitConverter.IsLittleEndian Then
                            Array.Reverse(buf2)
                        End If

                        prevtagsize = BitConverter.ToInt32(buf2, 0)
                    Catch ex As Exception
                        breader.Close()
                        fstreamIN.Close()
                        Return False
                    End Try


                End While

                breader.Close()
                fstreamIN.Close()
                audioFormat.redimTabsAfterPass()
                Return True

            End If

            breader.Close()
            fstreamIN.Close()
            Return False
        Catch ex As Exception
            breader.Close()
            fstreamIN.Close()

            Return False
        End Try


    End Function

    ''' <summary>
    ''' For each audio tag, the bytes after the format byte go through writeAACHeader when
    ''' mOutFormat is AAC and are otherwise written unchanged, for MP3 and WAV codes alike. Returns
    ''' 0 on completion, -1 when the header lacks the audio flag or an exception occurs, and -2 when
    ''' the signature does not match. formatRetour is set at each audio tag, so it ends with the
    ''' last one's format.
    ''' </summary>
    Public Overridable Function convert(ByVal input As String, ByVal output As String, ByRef formatRetour As String) As Integer
        Dim fstreamIN As System.IO.FileStream = Nothing
        fstreamIN = New System.IO.FileStream(input, System.IO.FileMode.Open, System.IO.FileAccess.Read)


        Dim breader As New System.IO.BinaryReader(fstreamIN)

        Dim buflen As Integer = 4096
        Dim pos As Integer = 0

        'look for first frame
        Dim buf2(3) As Byte

        Dim value As Integer

        Dim fstreamOUT As System.IO.FileStream = Nothing
        Dim bwriter As System.IO.BinaryWriter = Nothing

        Try

            ' The output is created, truncating any existing file, before the signature is
            ' checked, so a failed conversion still leaves an empty or partial file.
            fstreamOUT = New System.IO.FileStream(output, System.IO.FileMode.Create)
            bwriter = New System.IO.BinaryWriter(fstreamOUT)


            buf2 = breader.ReadBytes(4)

            If BitConverter.IsLittleEndian Then
                Array.Reverse(buf2)
            End If

            value = BitConverter.ToInt32(buf2, 0)
            pos = 4

            If value = &H464C5601 Then

                Dim flagbyte As Integer = breader.ReadByte() 'flags byte
                HASVideo = False
                HASAudio = False

                If (flagbyte And FLV_HEADER_FLAG_HASVIDEO) > 0 Then HASVideo = True
                If (flagbyte And FLV_HEADER_FLAG_HASAUDIO) > 0 Then HASAudio = True

                ' A header without the audio flag stops here with -1, before any tag is read.
                If Not HASAudio Then
                    bwriter.Close()
                    fstreamOUT.Close()
                    breader.Close()
                    fstreamIN.Close()
                    Return -1
                End If

                buf2 = breader.ReadBytes(4)

                If BitConverter.IsLittleEndian Then
                    Array.Reverse(buf2)
                End If

                Dim datas As Integer = BitConverter.ToInt32(buf2, 0)

                buf2 = breader.ReadBytes(4)

                If BitConverter.IsLittleEndian Then
                    Array.Reverse(buf2)
                End If
                Dim prevtagsize As Integer = BitConverter.ToInt32(buf2, 0)


                '9
                '0

                Dim tagtype As Integer = 0
                While fstreamIN.Position < fstreamIN.Length
                    tagtype = breader.ReadByte()
                    Dim taglen As Integer = AppSettings.ReadInt24(breader)
                    buf2 = breader.ReadBytes(4)

                    If BitConverter.IsLittleEndian Then
                        Array.Reverse(buf2)
                    End If

                    ' These four bytes, read big-endian, are what AAC tags pass to writeAACHeader
                    ' as datas.
                    datas = BitConverter.ToInt32(buf2, 0)
                    Dim streamID As Int32 = AppSettings.ReadInt24(breader)
                    If taglen <= 0 Then Exit While
                    Dim codeAudio As Integer = breader.ReadByte() And &HFF
                    ' An upper bound of taglen - 2 gives taglen - 1 elements, the payload without
                    ' its format byte: 199 for a 200-byte payload.
                    Dim buf3(taglen - 2) As Byte
                    breader.Read(buf3, 0, taglen - 1)
                    If tagtype = FLV_TAG_TYPE_AUDIO Then
                        getAudioInfo(codeAudio)

                        formatRetour = mOutFormat

                        If mOutFormat = "AAC" Then
                            ' The cast needs audioFormat to be the aac object created by
                            ' isFLVFormat; any other value throws, and the catch below returns -1.
                            CType(audioFormat, aac).writeAACHeader(buf3, datas, bwriter)

                        Else

                            bwriter.Write(buf3, 0, taglen - 1)
                        End If

                    End If

                    'tagSize
                    Try
                        buf2 = breader.ReadBytes(4)
                        If BitConverter.IsLittleEndian Then
                            Array.Reverse(buf2)
                        End If
                        prevtagsize = BitConverter.ToInt32(buf2, 0)
                    Catch ex As Exception
                        bwriter.Close()
                        fstreamOUT.Close()
                        breader.Close()
                        fstreamIN.Close()

                        ' A missing trailing size after a tag ends the copy with the input and output
                        ' closed and 0 returned, as if it had completed.
                        Return 0
                    End Try


                End While

                bwriter.Close()
                fstreamOUT.Close()
                breader.Close()
                fstreamIN.Close()
            Else
                bwriter.Close()
                fstreamOUT.Close()
                breader.Close()
                fstreamIN.Close()
                Return -2
            End If


        Catch ex As Exception
            If bwriter IsNot Nothing Then bwriter.Close()
            If fstreamOUT IsNot Nothing Then fstreamOUT.Close()
            breader.Close()
            fstreamIN.Close()
            Return -1
        End Try

        Return 0
    End Function

End Class
