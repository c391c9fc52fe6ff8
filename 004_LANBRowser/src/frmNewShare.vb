Public Class frmNewShare

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public DeviceName As String = String.Empty

End Class
