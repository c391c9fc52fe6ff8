''' <summary>
''' One workgroup or domain of the browse lists (GLobals.Win_WorkGroups, NT_DomainList,
''' AD_DomainList). Type is the list it belongs to: 0 or "WORKGROUP", 1 or "NT4", 2 or "AD".
''' </summary>
Public Class DomainList
    Public Name As String
    Public Type As String

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>
''' Zero-based list of DomainList entries, read by index and by For Each.
''' </summary>
Public Class DomainCollection
    Inherits System.Collections.CollectionBase

    Public Sub Add(ByVal D As DomainList)
        List.Add(D)
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As DomainList
        Get
            Return CType(List(index), DomainList)
        End Get
    End Property

    ''' <summary>
    ''' Removes every entry of that name (compared without case).
    ''' </summary>
    Public Sub RemovebyName(ByVal Name As String)
        For i As Integer = List.Count - 1 To 0 Step -1
            If String.Compare(Item(i).Name, Name, True) = 0 Then List.RemoveAt(i)
        Next
    End Sub
End Class
