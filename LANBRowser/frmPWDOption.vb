Public Class frmPWDOption

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Hands the choice back through LANBmain.Password_Change_Option: 1 asks for a password for
    ''' each account, 2 uses one password for all, 3 sets each password to the account name.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If RadioButton1.Checked Then
            LANBmain.Password_Change_Option = 1
        ElseIf RadioButton2.Checked Then
            LANBmain.Password_Change_Option = 2
        ElseIf RadioButton3.Checked Then
            LANBmain.Password_Change_Option = 3
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
