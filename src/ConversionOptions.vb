''' <summary>
''' Holds a set of mutable public option fields with their starting values and no methods, so
''' callers set and read each value directly. ExtendedConversionOptions repeats the same layout of
''' fields under other public names. It also adds two private Long fields.
''' </summary>
Public NotInheritable Class ConversionOptions
    Public DeleteSource As Boolean
    Public OverwriteExisting As Boolean
    Public Prefix As String = ""
    Public StartOffset As Long = 0L
    Public Tag As Object
    Public MinimumValue As Long = -29L
    Public DefaultBound As Long = -9999L
    Public Position As Long = 0L
    ''' <summary>
    ''' SelectedIndex starts at -1 rather than 0, so a new instance is not mistaken for one whose
    ''' index was set to the first position.
    ''' </summary>
    Public SelectedIndex As Long = -1L
    Private Ch_Count As Integer
    Private BaThNdLe As String
    Private EeRrOr As String
    Public Suffix As String = ""
End Class

Public NotInheritable Class ExtendedConversionOptions
    Public IsReady As Boolean
    Public IsLocked As Boolean
    Public Label As String = ""
    Public StartMarker As Long = 0L
    Public Payload As Object
    Public MinimumLimit As Long = -29L
    Public DefaultLimit As Long = -9999L
    Public BaseOffset As Long = 0L
    Public SelectedSlot As Long = -1L
    Private Ch_Count As Integer
    Private BaThNdLe As String
    Private EeRrOr As String
    Private Hadron As Long = 1L
    Private Helium As Long = 0L
    Public Caption As String = ""
End Class
