''' <summary>
''' Orders ListView rows by the text of one column (Form1's column click sorts ListView1 with it).
''' </summary>
Class ListViewItemComparer
    Implements IComparer
    Private col As Integer

    Public Sub New(ByVal column As Integer)
        col = column
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return String.Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)
    End Function
End Class
