Public Class frmLoginAs

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Fills GLobals.RunLBAs with the account LANBrowser is to be started under. The user name is
    ''' required; a name given as DOMAIN\user fills the domain when the domain box is empty.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim uname As String = TextBox1.Text.Trim
        Dim dom As String = TextBox3.Text.Trim
        If uname.Length = 0 Then
            MsgBox("Please enter a user name")
            Exit Sub
        End If
        Dim i As Integer = InStr(uname, "\")
        If i > 0 Then
            If dom.Length = 0 Then dom = Mid(uname, 1, i - 1)
            uname = Mid(uname, i + 1)
        End If
        GLobals.RunLBAs.Username = uname
        GLobals.RunLBAs.Password = TextBox2.Text
        GLobals.RunLBAs.Domain = dom
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
