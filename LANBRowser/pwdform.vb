Public Class pwdform

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Asks for a new password twice. On OK with both entries equal the password is handed back
    ''' through LANBmain.NewPassword; a mismatch is refused and the dialog stays open.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If TextBox1.Text <> TextBox2.Text Then
            MsgBox("The passwords do not match. Please enter them again.")
            TextBox1.Text = String.Empty
            TextBox2.Text = String.Empty
            TextBox1.Focus()
            Exit Sub
        End If
        LANBmain.NewPassword = TextBox1.Text
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
