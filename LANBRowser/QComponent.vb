''' <summary>
''' Work list of directory paths for the breadth-first container walks of ADUsers and ADUsers2:
''' paths are added at the end, read by index and removed by value.
''' </summary>
Public Class QComponent
    Private Items As New System.Collections.Generic.List(Of String)

    Public Sub Add(ByVal Path As String)
        Items.Add(Path)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return Items.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As String
        Get
            Return Items(index)
        End Get
    End Property

    ''' <summary>
    ''' Removes the first entry equal to Path; a path not in the list raises an ArgumentException.
    ''' </summary>
    Public Sub RemovebyName(ByVal Path As String)
        If Not Items.Remove(Path) Then Throw New ArgumentException(Path & " is not in the list")
    End Sub
End Class
