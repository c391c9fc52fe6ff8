Public Class selSearch

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public SearchRoot As String = String.Empty
    Public SearchFor As String = String.Empty
    Public Event Showdata(ByVal name As String, ByVal loc As String, ByVal otype As String, ByVal rdata As String)

End Class
