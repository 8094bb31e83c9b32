' Stand-in for the ListView control of the outside xListView library: the program uses it as a
' plain Windows Forms ListView, so it is one.
Namespace xListView
    Public Class listViewx
        Inherits System.Windows.Forms.ListView
    End Class
End Namespace
