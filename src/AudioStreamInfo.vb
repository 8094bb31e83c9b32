''' <summary>
''' Keeps four parallel per-frame tables (source position, size, time, level) for one audio stream,
''' with summary counters and a level range. Allocate sizes all four together, and Trim cuts them
''' back to the private index while keeping their contents, so the tables stay index-aligned.
''' </summary>
Public NotInheritable Class AudioStreamInfo
    Public Label As String = StringTable.rt(-116415448)
    Public Counter As Int64 = 0
    Public ModeIndex As Integer = 0
    Public ChannelCount As Integer = 0
    Public Offset As Int64 = 0
    Public LastLevel As Integer = 0
    Public LowLevel As Integer = 0
    ''' <summary>
    ''' Starts at the top of the 0-255 level range so the first lower level replaces it.
    ''' </summary>
    Public MinLevel As Integer = 255
    Public MaxLevel As Integer = 0
    Public TotalBytes As Int64 = 0
    Public Elapsed As Int64 = 0

    '-- Frames --
    Public Positions() As Int64
    Public Sizes() As Int64
    Public Times() As Int64
    Public Levels() As Integer

    Private tDataIndex As Int64 = 0
    Private tSample As Integer = 0
    Private tFrameLength As Integer = 0

    Public Capacity As Int64 = 0

    Public Comment As String = String.Empty

    ''' <summary>
    ''' ReDim gives NumberOfPackets + 1 elements, indices 0 through Capacity, and discards earlier
    ''' contents.
    ''' </summary>
    Public Sub Allocate(ByVal NumberOfPackets As Int64)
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

    Public Function Accept(ByVal Data As Byte(), ByVal DataSize As Int64, ByVal SourcePosition As Int64) As Boolean
        Try

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function


End Class
