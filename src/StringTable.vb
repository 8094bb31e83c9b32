''' <summary>
''' Stand-in for the program's string table, which hides the program's own strings behind ids.
''' It decodes nothing: each id gives a distinct, stable token ("T" and the id).
''' </summary>
Friend NotInheritable Class StringTable
    Public Shared Function rt(ByVal id As Integer) As String
        Return "T" & id.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Shared Function GetString(ByVal id As Integer) As String
        Return rt(id)
    End Function
End Class
