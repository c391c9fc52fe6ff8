Public Class frmSelCorrect

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public EntryName As String = String.Empty
    Public Event ModEntry(ByVal Name As String, ByVal Remove As Boolean)

End Class
