Public Class frmCancelDlg

    Public Sub New()
        MyBase.New()

        '  This call is required by the Windows Form Designer.
        InitializeComponent()

        '  Add any initialization after the InitializeComponent() call

    End Sub
    Public Event test1(ByVal s As String)
    Public Info1 As Label
    Public Info2 As Label

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent test1("Cancel was pressed")
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmCancelDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Info1 = Label1
        Info2 = Label2
    End Sub

End Class
