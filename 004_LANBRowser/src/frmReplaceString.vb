Public Class frmReplaceString

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Event ReplaceStr(ByVal s1 As String, ByVal s2 As String)

End Class
