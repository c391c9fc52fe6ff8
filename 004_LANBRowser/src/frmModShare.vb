Public Class frmModShare

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Shared DeviceName As String = String.Empty
    Public Shared TShareName As String = String.Empty

End Class
