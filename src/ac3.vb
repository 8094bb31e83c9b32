''' <summary>
''' Decodes AC-3 frame headers and appends one entry per frame to parallel tables of source
''' position, size, level and cumulative time. getFrameSize reads the sample-rate and frame-size
''' codes from byte 4, plus the channel layout from bytes 6-7 when given, and returns the frame
''' length in bytes. AnalyzeFrame then stores the entry at tDataIndex, which needs setTotalFrames to
''' have allocated the tables first; Trim cuts them back afterwards. Bitrate is shared: getFrameSize
''' sets the frame's rate and AnalyzeFrame replaces it with a running average.
''' </summary>
Public NotInheritable Class ac3
    Inherits FrameTable
    Public CodecName As String = StringTable.rt(-116414757)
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
    Private tSample As Integer = 0
    Private tFrameLength As Integer = 0

    Public Capacity As Int64 = 0

    Public Comment As String = String.Empty

    Public ModeIndex As Int64

    ''' <summary>
    ''' Kilobits per second for frame-size codes 0 to 37, two codes per rate.
    ''' </summary>
    Private BitrateByVersion() As Integer = {32, 32, 40, 40, 48, 48, 56, 56, 64, 64, 80, 80, 96, 96, 112, 112, 128, 128, 160, 160, 192, 192, 224, 224, _
                                             256, 256, 320, 320, 384, 384, 448, 448, 512, 512, 576, 576, 640, 640}
    ''' <summary>
    ''' Rows are frame-size codes and columns are sample-rate codes 0 to 2 (48, 44.1, 32 kHz);
    ''' entries count 16-bit words.
    ''' </summary>
    Public FrameSizeTable(,) As Integer = { _
    {64, 69, 96}, _
    {64, 70, 96}, _
    {80, 87, 120}, _
    {80, 88, 120}, _
    {96, 104, 144}, _
    {96, 105, 144}, _
    {112, 121, 168}, _
    {112, 122, 168}, _
    {128, 139, 192}, _
    {128, 140, 192}, _
    {160, 174, 240}, _
    {160, 175, 240}, _
    {192, 208, 288}, _
    {192, 209, 288}, _
    {224, 243, 336}, _
    {224, 244, 336}, _
    {256, 278, 384}, _
    {256, 279, 384}, _
    {320, 348, 480}, _
    {320, 349, 480}, _
    {384, 417, 576}, _
    {384, 418, 576}, _
    {448, 487, 672}, _
    {448, 488, 672}, _
    {512, 557, 768}, _
    {512, 558, 768}, _
    {640, 696, 960}, _
    {640, 697, 960}, _
    {768, 835, 1152}, _
    {768, 836, 1152}, _
    {896, 975, 1344}, _
    {896, 976, 1344}, _
    {1024, 1114, 1536}, _
    {1024, 1115, 1536}, _
    {1152, 1253, 1728}, _
    {1152, 1254, 1728}, _
    {1280, 1393, 1920}, _
    {1280, 1394, 1920}}

    Public Function SerializeToString() As String
        Return "." & LCase(CodecName)
    End Function

    ''' <summary>
    ''' Indices 0 through Capacity are writable afterwards; earlier contents are lost.
    ''' </summary>
    Public Sub setTotalFrames(ByVal NumberOfPackets As Int64)
        Me.Capacity = NumberOfPackets
        ReDim Me.Positions(NumberOfPackets)
        ReDim Me.Sizes(NumberOfPackets)
        ReDim Me.Levels(NumberOfPackets)
        ReDim Me.Times(NumberOfPackets)
    End Sub

    Public Sub Trim()
        Me.Capacity = Me.tDataIndex
        ReDim Preserve Me.Positions(Me.tDataIndex)
        ReDim Preserve Me.Sizes(Me.tDataIndex)
        ReDim Preserve Me.Levels(Me.tDataIndex)
        ReDim Preserve Me.Times(Me.tDataIndex)
    End Sub


    Public Function getFrameSize(ByVal bframehdr As Byte()) As Int64
        Dim frameLength As Int64
        Dim sizeCode As Int64
        Try
            ' Code 3 leaves SampleRate at 0, and the column lookup below then throws.
            Me.ModeIndex = (bframehdr(4) And &HC0) >> 6
            Select Case Me.ModeIndex
                Case 0
                    Me.SampleRate = 48000
                Case 1
                    Me.SampleRate = 44100
                Case 2
                    Me.SampleRate = 32000
                Case Else
                    Me.SampleRate = 0
            End Select

            ' Codes 38 to 63 throw at the next line, leaving Bitrate at its previous value.
            ' Example: byte 4 = 0x1E gives code 30, 448 kbit/s and 896 words, so 1792 bytes at 48
            ' kHz.
            sizeCode = bframehdr(4) And &H3F

            Me.Bitrate = BitrateByVersion(sizeCode)

            frameLength = FrameSizeTable(sizeCode, Me.ModeIndex) * 2

            ' Given 8 header bytes, bits 7-5 of byte 6 give the channel mode (acmod) and the LFE
            ' bit follows the mix level fields that this mode carries (2 bits each).
            If bframehdr.Length > 7 Then
                Dim acmod As Integer = bframehdr(6) >> 5
                Dim skip As Integer = IIf((acmod And 1) = 1 And acmod <> 1, 2, 0) + IIf((acmod And 4) = 4, 2, 0) + IIf(acmod = 2, 2, 0)
                ' Example: byte 6 = 0xE1 gives acmod 7, skip 4 and shift 8, so LFE is bit 0 of
                ' byte 6 and the count is 5 + 1 = 6.
                Me.ChannelCount = New Integer() {2, 1, 2, 3, 3, 4, 4, 5}(acmod) + ((((CInt(bframehdr(6)) << 8) Or bframehdr(7)) >> (12 - skip)) And 1)
            End If

        Catch ex As Exception
            ' A header under 5 bytes or an out-of-range code lands here and yields 10 as the
            ' length.
            frameLength = 10
        End Try

        Return frameLength
    End Function

    Public Sub AnalyzeFrame(ByVal Data As Byte(), ByVal DataSize As Int64, ByVal SourcePosition As Int64)
        Try

            'Get timings
            Dim tDur As Int64 = Me.Capacity * 6144
            Dim tBytesPerSecond As Double = Me.SampleRate * 2 * 2
            ' With SampleRate 0 this is infinity or NaN, the Int64 conversion throws, and nothing
            ' is stored.
            Me.DurationMs = tDur / tBytesPerSecond * 1000

            ' Every frame gets the same level, so MinLevel and MaxLevel both become 70.
            Me.FrameLevel = 70

            'calculated bitrate
            Me.BitrateSum = Me.BitrateSum + Me.Bitrate
            ' If getFrameSize ran just before, the sum holds per-frame rates; e.g. 448, 448 and
            ' 384 sum to 1280, and 1280 / 3 rounds to 427.
            If Me.tDataIndex > 0 Then
                Me.Bitrate = Me.BitrateSum / (Me.tDataIndex + 1)
            End If

            Me.TotalBytes = Me.TotalBytes + DataSize

            ' There is no bound check. Past index Capacity the store throws, and the exception
            ' goes on to the caller.
            Me.Positions(Me.tDataIndex) = SourcePosition
            Me.Sizes(Me.tDataIndex) = DataSize
            Me.Levels(Me.tDataIndex) = Me.FrameLevel

            ' At 448 kbit/s, 5,600,000 bytes give 100,000 ms in Times and 100 here, which is
            ' seconds. If Bitrate is 0, the Int64 conversion throws and the exception goes on to
            ' the caller.
            Me.DurationMs = (Me.TotalBytes) / (Me.Bitrate / 8) / 1000

            Me.Times(Me.tDataIndex) = (Me.TotalBytes) / (Me.Bitrate / 8)

            Me.tDataIndex = Me.tDataIndex + 1

            If Me.FrameLevel < Me.MinLevel Then
                Me.MinLevel = Me.FrameLevel
            End If

            If Me.FrameLevel > Me.MaxLevel Then
                Me.MaxLevel = Me.FrameLevel
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
