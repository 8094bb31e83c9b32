''' <summary>
''' The frame table of a format class (mp3, ac3, aac) under the names that soundfiles and
''' WaveformView call on it, late-bound: each one reads the format class's own field of the same
''' meaning (Positions, Sizes, Times, Levels, Capacity, ...).
''' </summary>
Public Class FrameTable
    Public Function seekMSecFrames() As Int64()
        Return CObj(Me).Times
    End Function

    Public Function frameOffsets() As Int64()
        Return CObj(Me).Positions
    End Function

    Public Function frameSizes() As Int64()
        Return CObj(Me).Sizes
    End Function

    Public Function Peaks() As Integer()
        Return CObj(Me).Levels
    End Function

    ''' <summary>
    ''' The size in bytes of frame index.
    ''' </summary>
    Public Function GetSample(ByVal index As Long) As Int64
        Return CObj(Me).Sizes(index)
    End Function

    ''' <summary>
    ''' The file offset of frame index.
    ''' </summary>
    Public Function GetLenSample(ByVal index As Long) As Int64
        Return CObj(Me).Positions(index)
    End Function

    Public Function numFrames() As Int64
        Return CObj(Me).Capacity
    End Function

    Public Function getChannels() As Integer
        Return CObj(Me).ChannelCount
    End Function

    Public Function sumbitrates() As Int64
        Return CObj(Me).BitrateSum
    End Function

    Public Function mpgversion() As Int64
        Return CObj(Me).Version
    End Function

    Public Function getMinGain() As Integer
        Return CObj(Me).MinLevel
    End Function

    Public Function getMaxGain() As Integer
        Return CObj(Me).MaxLevel
    End Function

    Public Function SampleCount() As Integer
        Return CObj(Me).MaxLevel
    End Function

    Public Function getTotalStreamSize() As Int64
        Return CObj(Me).TotalBytes
    End Function

    ''' <summary>
    ''' DurationMs holds seconds (see the format classes).
    ''' </summary>
    Public Function duration() As Int64
        Return CObj(Me).DurationMs
    End Function

    Public Function DurationSeconds() As Int64
        Return CObj(Me).DurationMs
    End Function
End Class
