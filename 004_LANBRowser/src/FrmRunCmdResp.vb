Public Class FrmRunCmdResp

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Event Done()
    Public Event showdata(ByVal s As String)

End Class
