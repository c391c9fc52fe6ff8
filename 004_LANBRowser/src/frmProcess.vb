Public Class frmProcess

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Shared DEVToView As String = String.Empty

End Class
