''' <summary>
''' Builds a fixed table of 33 rows in its constructor, each holding a numeric Id, an empty Title
''' and Summary, and a Level of 1. Rows is a public array, so callers read and may overwrite entries
''' in place. The Ids are placed in strictly ascending order with no duplicates, so a search over
''' Rows may rely on that order as long as it is kept.
''' </summary>
Public NotInheritable Class LookupTable
    Public Rows As LookupRow()

    Public Sub New()
        ' An upper bound of 32 gives 33 elements, indices 0 through 32. Because LookupRow is a
        ' structure, every element already exists with zeroed fields, so each row is filled by
        ' direct assignment without any New.
        Rows = New LookupRow(32) {}
        Rows(0).Id = 1L
        ' A String field in a new structure is Nothing, so setting "" lets callers read Length or
        ' compare Title without a null check.
        Rows(0).Title = ""
        ' Level is set to 1 explicitly because the element's default would be 0.
        Rows(0).Level = 1
        Rows(0).Summary = ""
        Rows(1).Id = 2L
        Rows(1).Title = ""
        Rows(1).Level = 1
        Rows(1).Summary = ""
        Rows(2).Id = 6L
        Rows(2).Title = ""
        Rows(2).Level = 1
        Rows(2).Summary = ""
        Rows(3).Id = 7L
        Rows(3).Title = ""
        Rows(3).Level = 1
        Rows(3).Summary = ""
        Rows(4).Id = 80L
        Rows(4).Title = ""
        Rows(4).Level = 1
        Rows(4).Summary = ""
        Rows(5).Id = 85L
        Rows(5).Title = ""
        Rows(5).Level = 1
        Rows(5).Summary = ""
        Rows(6).Id = 146L
        Rows(6).Title = ""
        Rows(6).Level = 1
        Rows(6).Summary = ""
        Rows(7).Id = 176L
        Rows(7).Title = ""
        Rows(7).Level = 1
        Rows(7).Summary = ""
        Rows(8).Id = 255L
        Rows(8).Title = ""
        Rows(8).Level = 1
        Rows(8).Summary = ""
        Rows(9).Id = 258L
        Rows(9).Title = ""
        Rows(9).Level = 1
        Rows(9).Summary = ""
        Rows(10).Id = 259L
        Rows(10).Title = ""
        Rows(10).Level = 1
        Rows(10).Summary = ""
        Rows(11).Id = 352L
        Rows(11).Title = ""
        Rows(11).Level = 1
        Rows(11).Summary = ""
        Rows(12).Id = 353L
        Rows(12).Title = ""
        Rows(12).Level = 1
        Rows(12).Summary = ""
        Rows(13).Id = 354L
        Rows(13).Title = ""
        Rows(13).Level = 1
        Rows(13).Summary = ""
        Rows(14).Id = 355L
        Rows(14).Title = ""
        Rows(14).Level = 1
        Rows(14).Summary = ""
        Rows(15).Id = 384L
        Rows(15).Title = ""
        Rows(15).Level = 1
        Rows(15).Summary = ""
        ' Ids jump from 384 to 8192 here, which still keeps the ascending order that later rows
        ' continue.
        Rows(16).Id = 8192L
        Rows(16).Title = ""
        Rows(16).Level = 1
        Rows(16).Summary = ""
        Rows(17).Id = 8193L
        Rows(17).Title = ""
        Rows(17).Level = 1
        Rows(17).Summary = ""
        Rows(18).Id = 16707L
        Rows(18).Title = ""
        Rows(18).Level = 1
        Rows(18).Summary = ""
        Rows(19).Id = 22092L
        Rows(19).Title = ""
        Rows(19).Level = 1
        Rows(19).Summary = ""
        Rows(20).Id = 22358L
        Rows(20).Title = ""
        Rows(20).Level = 1
        Rows(20).Summary = ""
        Rows(21).Id = 26447L
        Rows(21).Title = ""
        Rows(21).Level = 1
        Rows(21).Summary = ""
        Rows(22).Id = 26448L
        Rows(22).Title = ""
        Rows(22).Level = 1
        Rows(22).Summary = ""
        Rows(23).Id = 26449L
        Rows(23).Title = ""
        Rows(23).Level = 1
        Rows(23).Summary = ""
        Rows(24).Id = 26479L
        Rows(24).Title = ""
        Rows(24).Level = 1
        Rows(24).Summary = ""
        Rows(25).Id = 26480L
        Rows(25).Title = ""
        Rows(25).Level = 1
        Rows(25).Summary = ""
        Rows(26).Id = 26481L
        Rows(26).Title = ""
        Rows(26).Level = 1
        Rows(26).Summary = ""
        Rows(27).Id = 28781L
        Rows(27).Title = ""
        Rows(27).Level = 1
        Rows(27).Summary = ""
        Rows(28).Id = 31265L
        Rows(28).Title = ""
        Rows(28).Level = 1
        Rows(28).Summary = ""
        Rows(29).Id = 31266L
        Rows(29).Title = ""
        Rows(29).Level = 1
        Rows(29).Summary = ""
        Rows(30).Id = 41220L
        Rows(30).Title = ""
        Rows(30).Level = 1
        Rows(30).Summary = ""
        Rows(31).Id = 41222L
        Rows(31).Title = ""
        Rows(31).Level = 1
        Rows(31).Summary = ""
        ' Index 32 is the array's last slot, so adding a row means raising the bound in the
        ' allocation first, or the assignment throws IndexOutOfRangeException.
        Rows(32).Id = 61868L
        Rows(32).Title = ""
        Rows(32).Level = 1
        Rows(32).Summary = ""
    End Sub

    ''' <summary>
    ''' Being a value type, copying Rows(i) into a variable copies the row, so changing the copy
    ''' leaves the table as it was. Assigning through Rows(i).Field writes into the array itself.
    ''' </summary>
    Public Structure LookupRow
        Public Id As Long
        Public Title As String
        Public Level As Integer
        Public Summary As String
    End Structure
End Class

''' <summary>
''' Declares no members, so an instance carries only what Object provides.
''' </summary>
Public NotInheritable Class NoOpHost
End Class
