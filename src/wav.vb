''' <summary>
''' Reads format fields from a header at fixed byte offsets and, for 16-bit stereo only, sizes
''' per-block tables of source position, size, cumulative time and peak. RecordBlock then appends
''' one block per call at the private index; it relies on ParseHeader having allocated the tables
''' and set the rates it divides by.
''' </summary>
Public NotInheritable Class wav
    Public Label As String = StringTable.rt(-116414743)
    Public Tally As Int64 = 0
    Public Bitrate As Integer = 0
    Public SampleRate As Integer = 0
    Public Offset As Int64 = 0
    Public ChannelCount As Integer = 0
    Public PeakLevel As Integer = 0
    Public MinLevel As Integer = 255
    Public MaxLevel As Integer = 0
    Public DataBytes As Int64 = 0
    Public DurationMs As Int64 = 0

    '-- Frames --
    Public Positions() As Int64
    Public Sizes() As Int64
    Public Times() As Int64
    Public Peaks() As Integer

    Private tDataIndex As Int64 = 0
    Private tSample As Integer = 0
    Private tFrameLength As Integer = 0

    Public Capacity As Int64 = 0

    Public Comment As String = String.Empty

    Private Rate As Int64 = 131072  '128 KByte
    Public BlockSize As Int64 = 0
    Public BitsPerSample As Int64
    Public ChunkSize As Int64
    Public SubchunkSize As Int64
    Public Format As Integer

    Public Sub Allocate(ByVal NumberOfPackets As Int64)
        Me.Capacity = NumberOfPackets
        ReDim Me.Positions(NumberOfPackets)
        ReDim Me.Sizes(NumberOfPackets)
        ReDim Me.Peaks(NumberOfPackets)
        ReDim Me.Times(NumberOfPackets)
    End Sub

    Public Sub Trim()
        Me.Capacity = Me.tDataIndex
        ReDim Preserve Me.Positions(Me.tDataIndex)
        ReDim Preserve Me.Sizes(Me.tDataIndex)
        ReDim Preserve Me.Peaks(Me.tDataIndex)
        ReDim Preserve Me.Times(Me.tDataIndex)
    End Sub

    Public Function ParseHeader(ByVal Data As Byte(), ByVal DataSize As Int64, ByVal SourcePosition As Int64) As Boolean
        Dim bReturn As Boolean = True

        Dim tField(3) As Byte
        Dim tD(1) As Byte

        ' Int32 fields at offsets 11, 19 and 23 use the machine byte order of BitConverter; Data
        ' needs at least 30 bytes, and shorter input throws to the caller.
        System.Array.Copy(Data, 11, tField, 0, 4)
        Me.ChunkSize = System.BitConverter.ToInt32(tField, 0)

        Dim tSamples As Int64 = Data(15)
        Me.ChannelCount = Data(17)


        System.Array.Copy(Data, 19, tField, 0, 4)
        Me.SampleRate = System.BitConverter.ToInt32(tField, 0)


        System.Array.Copy(Data, 23, tField, 0, 4)
        Me.SubchunkSize = System.BitConverter.ToInt32(tField, 0)

        Me.Format = Data(27)
        Me.BitsPerSample = Data(29)

        ' Kilobits per second: 2 × 16 × 44.1 = 1411.2, stored as 1411.
        Me.Bitrate = CInt(((Me.ChannelCount * Me.BitsPerSample) * (Me.SampleRate / 1000)))

        ' Other formats return False with nothing allocated, though the fields above are already
        ' set.
        If Me.ChannelCount = 2 And Me.BitsPerSample = 16 Then

            bReturn = True
            Me.DataBytes = SourcePosition - 44
            Me.Capacity = Me.DataBytes / (32768)
            ' Example at 44100 Hz: 44100 × 2 / 50 = 1764, doubled to 3528-byte blocks; 10,584,000
            ' data bytes give 3000 packets and DurationMs 10,584,000 / 176400 = 60, in seconds.
            Dim tBlockSize As Integer = Me.SampleRate * Me.ChannelCount / 50
            Me.BlockSize = tBlockSize * 2
            Dim tNumberOfPackets As Int64 = (Me.DataBytes / Me.BlockSize)
            Me.DurationMs = (Me.DataBytes / (Me.SampleRate * Me.ChannelCount * Me.BitsPerSample / 8))
            Allocate(tNumberOfPackets)
            ' Allocate has replaced the Capacity set above with the packet count; DataBytes
            ' restarts at zero for RecordBlock to accumulate.
            Me.DataBytes = 0

        Else
            bReturn = False
        End If

        Return bReturn

    End Function

    Public Function RecordBlock(ByVal Data As Byte(), ByVal DataSize As Int64, ByVal SourcePosition As Int64) As Boolean
        Dim bReturn As Boolean
        Try
            Dim bFound As Boolean = False
            Me.DataBytes = Me.DataBytes + DataSize
            Me.Positions(Me.tDataIndex) = SourcePosition
            Me.Sizes(Me.tDataIndex) = DataSize

            ' Each 3528-byte block at 176400 bytes per second adds 20 ms. A zero rate makes the
            ' DurationMs conversion throw, so the call returns False with the index not advanced.
            Dim tSeconds As Double = Me.DataBytes
            tSeconds /= (Me.SampleRate * Me.ChannelCount * Me.BitsPerSample) / 8
            Me.DurationMs = (Me.DataBytes / (Me.SampleRate * Me.ChannelCount * Me.BitsPerSample / 8))
            Me.Times(Me.tDataIndex) = tSeconds * 1000

            'Peak level of the block
            Me.PeakLevel = 0
            Dim c As Integer = 1
            ' Reads one signed byte every 4 × ChannelCount bytes from byte 1; for 16-bit
            ' little-endian stereo that is the high byte of every second left sample, so peaks run
            ' 0 to 128.
            While c < Data.Length - 1
                Dim tValue As Integer
                If Data(c) > &H7F Then
                    tValue = Convert.ToSByte(Data(c) - &H100)
                Else
                    tValue = Convert.ToSByte(Data(c))
                End If
                Dim tAbs As Integer = Math.Abs(tValue)
                If tAbs > Me.PeakLevel Then
                    Me.PeakLevel = tAbs
                End If
                c = c + 4 * Me.ChannelCount
            End While
            ' The peak of this block, stored once it is known.
            Me.Peaks(Me.tDataIndex) = Me.PeakLevel
            Me.tDataIndex = Me.tDataIndex + 1

            bReturn = True
        Catch ex As Exception
            bReturn = False
        End Try
        Return bReturn
    End Function
End Class
