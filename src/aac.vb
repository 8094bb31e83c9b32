Imports System.IO
''' <summary>
''' The AAC frame table that Mp4Demuxer, AACDemuxer, FlvDemuxer and AviDemuxer create as aac, and
''' the newer readers (TagReader, ContainerReader, ArchiveReader) used as Metadata. Each AAC frame
''' holds 1024 samples, so frame n ends at (n + 1) * 1024 / sample rate seconds. The level of a
''' frame is its global gain where the first channel element gives it plainly.
''' </summary>
Public NotInheritable Class aac
    Inherits FrameTable
    ''' <summary>
    ''' Set to "MP4" by Mp4Demuxer. mProfile is what FlvDemuxer reads.
    ''' </summary>
    Public mDemuxF As String = ""
    Public mProfile As String = "AAC"
    Public objecttype As Integer = 2
    Public _sampleRateIndex As Integer = 4
    Public _channelConfig As Integer = 2
    Public mSampleRate As Integer = 44100
    Public mChannel As Integer = 2
    Public Bitrate As Integer = 0
    Public BitrateSum As Int64 = 0
    Public Version As Int64 = 4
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
    Public Capacity As Int64 = 0
    Private tDataIndex As Int64 = 0

    Private Shared SampleRates() As Integer = {96000, 88200, 64000, 48000, 44100, 32000, 24000, 22050, 16000, 12000, 11025, 8000, 7350}

    Public Function samplerate() As Integer
        Return mSampleRate
    End Function

    Public Function ChannelCount() As Integer
        Return mChannel
    End Function

    Public Function SerializeToString() As String
        If mDemuxF = "MP4" Then Return ".m4a"
        Return ".aac"
    End Function

    Public Function getIndexFromSampleRate(ByVal rate As Integer) As Integer
        Return Array.IndexOf(SampleRates, rate)
    End Function

    ''' <summary>
    ''' The two bytes of an AudioSpecificConfig: 5 bits object type, 4 bits sample rate index, 4
    ''' bits channel configuration. 0x12 0x10 is AAC LC, 44100 Hz, stereo.
    ''' </summary>
    Public Sub getSpecificFromData(ByVal byte1 As Byte, ByVal byte2 As Byte)
        objecttype = byte1 >> 3
        _sampleRateIndex = ((byte1 And 7) << 1) Or (byte2 >> 7)
        _channelConfig = (byte2 >> 3) And 15
        mSampleRate = SampleRates(_sampleRateIndex)
        mChannel = _channelConfig
    End Sub

    ''' <summary>
    ''' Reads an ADTS header; anything without the 12-bit sync word throws.
    ''' </summary>
    Public Sub getSpecificFromDataAAC(ByVal header() As Byte)
        If header(0) <> &HFF Or (header(1) And &HF0) <> &HF0 Then Throw New Exception("no ADTS header")
        objecttype = (header(2) >> 6) + 1
        _sampleRateIndex = (header(2) >> 2) And 15
        _channelConfig = ((header(2) And 1) << 2) Or (header(3) >> 6)
        mSampleRate = SampleRates(_sampleRateIndex)
        mChannel = _channelConfig
    End Sub

    ''' <summary>
    ''' The 13-bit frame length of an ADTS header, header included.
    ''' </summary>
    Public Function getSpecificFrameSizeFromAAC(ByVal header() As Byte) As Long
        Return ((header(3) And 3) << 11) Or (CInt(header(4)) << 3) Or (header(5) >> 5)
    End Function

    ''' <summary>
    ''' An ADTS header for a frame of length bytes, in bytes 1 to 7 of the 8 returned.
    ''' </summary>
    Public Function Stream_ADTS_Header(ByVal length As Integer) As Byte()
        Dim data As Long = 0
        data = AppSettings.AppendBits(data, 12, 4095)
        ' MPEG-4, layer 0, no CRC
        data = AppSettings.AppendBits(data, 4, 1)
        data = AppSettings.AppendBits(data, 2, objecttype - 1)
        data = AppSettings.AppendBits(data, 4, _sampleRateIndex)
        data = AppSettings.AppendBits(data, 4, _channelConfig)
        data = AppSettings.AppendBits(data, 4, 0)
        data = AppSettings.AppendBits(data, 13, 7 + length)
        data = AppSettings.AppendBits(data, 11, 2047)
        data = AppSettings.AppendBits(data, 2, 0)
        Dim header() As Byte = BitConverter.GetBytes(data)
        If BitConverter.IsLittleEndian Then Array.Reverse(header)
        Return header
    End Function

    Public Sub writeAACHeader(ByVal chunk() As Byte, ByVal timestamp As Integer, ByVal writer As BinaryWriter)
        writer.Write(Stream_ADTS_Header(chunk.Length), 1, 7)
        writer.Write(chunk, 0, chunk.Length)
    End Sub

    Private Function bitsAt(ByVal data() As Byte, ByVal pos As Integer, ByVal count As Integer) As Integer
        Dim value As Integer = 0
        For i As Integer = pos To pos + count - 1
            value = (value << 1) Or ((data(i >> 3) >> (7 - (i And 7))) And 1)
        Next
        Return value
    End Function

    Public Sub setTotalFrames(ByVal NumberOfPackets As Int64)
        Me.Capacity = NumberOfPackets
        Me.tDataIndex = 0
        ReDim Me.Positions(NumberOfPackets)
        ReDim Me.Sizes(NumberOfPackets)
        ReDim Me.Levels(NumberOfPackets)
        ReDim Me.Times(NumberOfPackets)
    End Sub

    Public Sub redimTabsAfterPass()
        Me.Capacity = Me.tDataIndex
        ReDim Preserve Me.Positions(Me.tDataIndex)
        ReDim Preserve Me.Sizes(Me.tDataIndex)
        ReDim Preserve Me.Levels(Me.tDataIndex)
        ReDim Preserve Me.Times(Me.tDataIndex)
    End Sub

    ''' <summary>
    ''' soundfiles calls this for an MP4 source once the scan is done: the tables are cut to the
    ''' frames recorded.
    ''' </summary>
    Public Sub Find_ID3V2_Info()
        redimTabsAfterPass()
    End Sub

    ''' <summary>
    ''' Records one raw AAC frame (no ADTS header) at SourcePosition. Returns False when the table
    ''' is full.
    ''' </summary>
    Public Function AnalyzeFrame(ByVal Data As Byte(), ByVal DataSize As Int64, ByVal SourcePosition As Int64) As Boolean
        Try
            ' The level is the global gain of the first channel: after 7 bits in a single channel
            ' element (id 0), after 8 bits in a channel pair (id 1), or, when the pair shares
            ' its window, after the window info and the M/S mask.
            Try
                Dim id As Integer = bitsAt(Data, 0, 3)
                Dim pos As Integer = 7
                If id = 1 Then
                    pos = 8
                    If bitsAt(Data, 7, 1) = 1 Then
                        Dim shortWindows As Boolean = (bitsAt(Data, 9, 2) = 2)
                        Dim maxSfb As Integer = bitsAt(Data, 12, IIf(shortWindows, 4, 6))
                        Dim groups As Integer = 1
                        If shortWindows Then groups = 8 - Convert.ToString(bitsAt(Data, 16, 7), 2).Replace("0", "").Length
                        pos = IIf(shortWindows, 23, 19)
                        If bitsAt(Data, pos, 2) = 1 Then pos += groups * maxSfb
                        pos += 2
                    End If
                End If
                If id <= 1 Then Me.FrameLevel = bitsAt(Data, pos, 8)
            Catch ex As Exception
                ' A frame too short for these fields keeps the last level.
            End Try
            Me.TotalBytes = Me.TotalBytes + DataSize
            Me.BitrateSum = Me.BitrateSum + DataSize * 8 * mSampleRate / 1024 / 1000
            Me.Positions(Me.tDataIndex) = SourcePosition
            Me.Sizes(Me.tDataIndex) = DataSize
            Me.Levels(Me.tDataIndex) = Me.FrameLevel
            Me.Times(Me.tDataIndex) = (Me.tDataIndex + 1) * 1024 * 1000 / mSampleRate
            Me.tDataIndex = Me.tDataIndex + 1
            Me.DurationMs = Me.tDataIndex * 1024 / mSampleRate
            Me.Bitrate = Me.TotalBytes * 8 / (Me.tDataIndex * 1024 / mSampleRate) / 1000
            If Me.FrameLevel < Me.MinLevel Then Me.MinLevel = Me.FrameLevel
            If Me.FrameLevel > Me.MaxLevel Then Me.MaxLevel = Me.FrameLevel
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
