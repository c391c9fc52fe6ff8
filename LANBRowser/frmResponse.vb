Public Class frmResponse

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Callers both Show the window and fill TextBox1 as they go, or fill it and ShowDialog once.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Me.Modal Then
            Me.DialogResult = DialogResult.OK
        Else
            Me.Close()
        End If
    End Sub

End Class
