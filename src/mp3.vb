''' <summary>
''' Decodes MPEG audio frame headers and appends one entry per frame to parallel tables of source
''' position, size, level and cumulative time. getFrameLen reads version, layer, bitrate, sample
''' rate and padding from bytes 1-2 and returns the frame length, so a caller can step through the
''' stream. AnalyzeFrame decodes the same fields from a whole frame, takes a level from the side
''' information, and stores the entry at tDataIndex. setTotalFrames must allocate the tables first,
''' and redimTabsAfterPass cuts them back afterwards. Bitrate, SampleRate, Version and ModeName are
''' shared fields that each call overwrites.
''' </summary>
Public NotInheritable Class mp3
    Inherits FrameTable
    ''' <summary>
    ''' Indexed by bits 7-4 of header byte 2, in kbit/s. Entries 0 and 15 are zero, and getFrameLen
    ''' rejects them.
    ''' </summary>
    Private BitrateByVersion() As Integer = {0, 32, 48, 56, 64, 80, 96, 112, 128, 160, 192, 224, 256, 320, 384, 0}
    ''' <summary>
    ''' Version 1 headers with byte 1 0xFA or 0xFB use BitrateByVersion2; all version 2 headers use
    ''' BitrateByVersion3.
    ''' </summary>
    Private BitrateByVersion2() As Integer = {0, 32, 40, 48, 56, 64, 80, 96, 112, 128, 160, 192, 224, 256, 320, 0}
    Private BitrateByVersion3() As Integer = {0, 8, 16, 24, 32, 40, 48, 56, 64, 80, 96, 112, 128, 144, 160, 0}

    ''' <summary>
    ''' Indexed by bits 3-2 of byte 2; index 3 gives 0.
    ''' </summary>
    Private SampleRateByVersion() As Integer = {44100, 48000, 32000, 0}
    Private SampleRateByVersion2() As Integer = {44100, 48000, 32000, 0}
    Private SampleRateByVersion3() As Integer = {22050, 24000, 16000, 0}

    Public BitrateSum As Int64 = 0
    Public Bitrate As Integer = 0
    Public SampleRate As Integer = 0
    Public Version As Int64 = 0
    Public ChannelCount As Integer = 0
    Public FrameLevel As Integer = 0
    Public MinLevel As Integer = 255
    Public MaxLevel As Integer = 0
    Public TotalBytes As Int64 = 0
    Public DurationMs As Int64 = 0

    '--- Frames --
    Public Positions() As Int64
    Public Sizes() As Int64
    Public Times() As Int64
    Public Levels() As Integer

    Private tDataIndex As Int64 = 0
    Private tPadding As Integer = 0
    Private tFrameLength As Integer = 0

    Public Capacity As Int64 = 0

    Public Comment As String = String.Empty
    Public ModeName As String

    Public Function SerializeToString() As String
        Return "." & LCase(ModeName)
    End Function

    Public Sub setTotalFrames(ByVal NumberOfPackets As Int64)
        ' Tables hold at most 600001 entries; later frames fail the store in AnalyzeFrame, which
        ' then returns False.
        If NumberOfPackets > 600000 Then
            NumberOfPackets = 600000
        End If
        Me.Capacity = NumberOfPackets
        ReDim Me.Positions(NumberOfPackets)
        ReDim Me.Sizes(NumberOfPackets)
        ReDim Me.Levels(NumberOfPackets)
        ReDim Me.Times(NumberOfPackets)
    End Sub

    Public Sub redimTabsAfterPass()
        ' Keeps indices 0 through tDataIndex; the last slot is one past the final stored frame and
        ' stays zero.
        Me.Capacity = Me.tDataIndex
        ReDim Preserve Me.Positions(Me.tDataIndex)
        ReDim Preserve Me.Sizes(Me.tDataIndex)
        ReDim Preserve Me.Levels(Me.tDataIndex)
        ReDim Preserve Me.Times(Me.tDataIndex)
    End Sub


    ''' <summary>
    ''' Returns False for fewer than 12 bytes, an unlisted byte 1, or a zero bitrate or sample rate.
    ''' length and padding are set only on True. Byte 0 is not checked here.
    ''' </summary>
    Public Function getFrameLen(ByVal bframehdr As Byte(), ByRef length As Int64, ByRef padding As Integer) As Boolean
        'Declare variables
        Dim spf As Integer
        Dim slots As Double


        If bframehdr.Length < 12 Then Return False

        'get mpeg version
        If (bframehdr(1) = &HFA) Or (bframehdr(1) = &HFB) Or (bframehdr(1) = &HFD) Then
            Me.Version = 1
        ElseIf (bframehdr(1) = &HF2) Or (bframehdr(1) = &HF3) Or (bframehdr(1) = &HF5) Then
            Me.Version = 2
        Else
            Return False
        End If

        'Set bitrate and sample rate for this version
        Dim tBitrateIndex As Integer = (bframehdr(2) And &HF0) >> 4
        If Me.Version = 1 Then
            If bframehdr(1) = &HFD Then
                ' ModeName gets one table string for the layer 2 codes 0xFD and 0xF5 and another
                ' for the rest.
                Me.ModeName = StringTable.rt(-116412758)
                Me.Bitrate = Me.BitrateByVersion(((bframehdr(2) And &HF0) >> 4))
                Me.SampleRate = Me.SampleRateByVersion(((bframehdr(2) And &HC) >> 2))
            Else
                Me.ModeName = StringTable.rt(-116414684)
                Me.Bitrate = Me.BitrateByVersion2(((bframehdr(2) And &HF0) >> 4))
                Me.SampleRate = Me.SampleRateByVersion2(((bframehdr(2) And &HC) >> 2))
            End If
        Else
            If bframehdr(1) = &HF5 Then
                Me.ModeName = StringTable.rt(-116412758)
            Else
                Me.ModeName = StringTable.rt(-116414684)
            End If
            Me.Bitrate = Me.BitrateByVersion3(((bframehdr(2) And &HF0) >> 4))
            Me.SampleRate = Me.SampleRateByVersion3(((bframehdr(2) And &HC) >> 2))
        End If

        ' Bits 2-1 of byte 1 give 3, 2, 1 for layers 1, 2, 3; e.g. 0xFB has 01, so 3 - 1 + 1 = 3.
        Dim tLayer As Integer = 3 - ((bframehdr(1) >> 1) And 3) + 1
        ' Version, ModeName, Bitrate and SampleRate are already overwritten when this returns
        ' False.
        If Me.Bitrate = 0 Or Me.SampleRate = 0 Then Return False

        'Calculate length
        If Me.Version = 1 Then
            'layer 1 
            If tLayer = 1 Then spf = 12
            'layer 2
            If tLayer = 2 Then spf = 144
            'layer 3
            If tLayer = 3 Then spf = 144
        Else
            'layer 1 
            If tLayer = 1 Then spf = 12
            'layer 2
            If tLayer = 2 Then spf = 144
            'layer 3
            If tLayer = 3 Then spf = 72
        End If

        'Calculate frame length
        Me.tPadding = (bframehdr(2) And &H2) >> 1
        padding = Me.tPadding

        'Calculate frame length in bytes
        slots = ((spf * Me.Bitrate * 1000) / Me.SampleRate) - 0.5
        length = Math.Round(slots)
        length = length + Me.tPadding
        Return True
    End Function

    Public Function AnalyzeFrame(ByVal Data As Byte(), ByVal DataSize As Int64, ByVal SourcePosition As Int64) As Boolean
        Try
            Dim spf As Integer
            Dim skipMinLevel As Boolean

            ' Both operands are evaluated, so an empty Data throws here and the call returns
            ' False; any other input failing the test returns True with nothing recorded. An
            ' unlisted byte 1 keeps the previous Version, and decoding goes on with it.
            If DataSize > 12 And Data(0) = &HFF Then
                'get mpeg version
                If (Data(1) = &HFA) Or (Data(1) = &HFB) Or (Data(1) = &HFD) Then
                    Me.Version = 1
                ElseIf (Data(1) = &HF2) Or (Data(1) = &HF3) Or (Data(1) = &HF5) Then
                    Me.Version = 2
                End If

                'Set bitrate and sample rate for this version
                Dim tBitrateIndex As Integer = (Data(2) And &HF0) >> 4
                If Me.Version = 1 Then
                    If Data(1) = &HFD Then
                        Me.ModeName = StringTable.rt(-116412758)
                        Me.Bitrate = Me.BitrateByVersion(((Data(2) And &HF0) >> 4))
                        Me.SampleRate = Me.SampleRateByVersion(((Data(2) And &HC) >> 2))
                    Else
                        Me.ModeName = StringTable.rt(-116414684)
                        Me.Bitrate = Me.BitrateByVersion2(((Data(2) And &HF0) >> 4))
                        Me.SampleRate = Me.SampleRateByVersion2(((Data(2) And &HC) >> 2))
                    End If
                Else
                    If Data(1) = &HF5 Then
                        Me.ModeName = StringTable.rt(-116412758)
                    Else
                        Me.ModeName = StringTable.rt(-116414684)
                    End If
                    Me.Bitrate = Me.BitrateByVersion3(((Data(2) And &HF0) >> 4))
                    Me.SampleRate = Me.SampleRateByVersion3(((Data(2) And &HC) >> 2))
                End If

                'get the layer
                Dim tLayer As Integer = 3 - ((Data(1) >> 1) And 3) + 1

                'Calculate length
                If Me.Version = 1 Then
                    'layer 1 
                    If tLayer = 1 Then spf = 12
                    'layer 2
                    If tLayer = 2 Then spf = 144
                    'layer 3
                    If tLayer = 3 Then spf = 144
                Else
                    'layer 1 
                    If tLayer = 1 Then spf = 12
                    'layer 2
                    If tLayer = 2 Then spf = 144
                    'layer 3
                    If tLayer = 3 Then spf = 72
                End If

                'Calculate frame length
                Dim tData(Data.Length) As SByte
                For c As Integer = 0 To (Data.Length - 1) Step 1
                    If Data(c) > &H7F Then
                        tData(c) = Convert.ToSByte(Data(c) - &H100)
                    Else
                        tData(c) = Convert.ToSByte(Data(c))
                    End If
                Next

                Me.tPadding = (Data(2) And &H2) >> 1
                ' With SampleRate 0 this is infinity or NaN, CInt throws, and the call returns
                ' False before anything is stored.
                Me.tFrameLength = CInt(((spf * Me.Bitrate * 1000) / Me.SampleRate) + Me.tPadding)

                skipMinLevel = False
                ' The level is the global gain of granule 0, channel 0 in the side information,
                ' which starts at byte 4, or at byte 6 after the CRC when bit 0 of byte 1 is 0 (crc).
                ' When both bits 7-6 of byte 3 are set, there is one channel. The level packs bits
                ' into 0..255: for version 1, bit 0 of byte 8 becomes bit 7, and bits 7-1 of byte
                ' 9 become bits 6-0; for version 2, bits 1-0 of byte 7 and bits 7-2 of byte 8.
                Dim crc As Integer = IIf((Data(1) And 1) = 0, 2, 0)
                If (Data(3) And &HC0) = &HC0 Then
                    Me.ChannelCount = 1
                    If Me.Version = 1 Then
                        Me.FrameLevel = ((tData(8 + crc) And 1) << 7) + ((tData(9 + crc) And 254) >> 1)
                    Else
                        Me.FrameLevel = ((tData(7 + crc) And 3) << 6) + ((tData(8 + crc) And &HFC) >> 2)
                    End If
                Else
                    Me.ChannelCount = 2
                    If Me.Version = 1 Then
                        ' Raw bytes 9 and 10 equal to 105 and 0 give level 0, which is kept out of
                        ' MinLevel but still stored and counted for MaxLevel.
                        If Data(10) = 0 And Data(9) = 105 Then
                            Me.FrameLevel = 0
                            skipMinLevel = True
                        Else
                            ' Bits 6-0 of byte 9 (plus crc) become bits 7-1 and bit 7 of byte 10
                            ' becomes bit 0; e.g. 0x4B and 0x80 give 150 + 1 = 151.
                            Me.FrameLevel = ((tData(9 + crc) And &H7F) << 1) + ((tData(10 + crc) And &H80) >> 7)
                        End If
                    Else
                        ' Version 2 stereo: bit 0 of byte 7 and bits 7-1 of byte 8.
                        Me.FrameLevel = ((tData(7 + crc) And 1) << 7) + ((tData(8 + crc) And 254) >> 1)
                    End If
                End If
                ReDim tData(0)
                ' Bitrate was just decoded from this header, so the sum holds per-frame rates
                ' before Bitrate becomes their average; e.g. 128, 128 and 160 give 416 / 3,
                ' rounded to 139.
                Me.BitrateSum = Me.BitrateSum + Me.Bitrate
                If Me.tDataIndex > 0 Then
                    Me.Bitrate = Me.BitrateSum / (Me.tDataIndex + 1)
                End If
                Me.TotalBytes = Me.TotalBytes + DataSize
                ' A failing store (tables not allocated, or index past Capacity) returns False
                ' with TotalBytes and BitrateSum already raised and tDataIndex unchanged.
                Me.Positions(Me.tDataIndex) = SourcePosition
                Me.Sizes(Me.tDataIndex) = DataSize
                Me.Levels(Me.tDataIndex) = Me.FrameLevel
                ' Bitrate / 8 is kilobytes per second, so Times gets cumulative milliseconds and
                ' DurationMs seconds; e.g. 41800 bytes at 128 give 2612.5 ms, stored as 2612, and
                ' DurationMs 3.
                Me.DurationMs = Me.TotalBytes / (Me.Bitrate / 8) / 1000
                Me.Times(Me.tDataIndex) = Me.TotalBytes / (Me.Bitrate / 8)
                Me.tDataIndex = Me.tDataIndex + 1

                ' MinLevel starts at 255 and MaxLevel at 0, so the first counted frame sets both.
                If Me.FrameLevel < Me.MinLevel And Not skipMinLevel Then
                    Me.MinLevel = Me.FrameLevel
                End If

                If Me.FrameLevel > Me.MaxLevel Then
                    Me.MaxLevel = Me.FrameLevel
                End If

            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
