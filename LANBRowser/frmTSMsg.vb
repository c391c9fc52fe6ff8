' Collects a title and a message for sending, and refuses to accept the dialog until both are
' non-empty. On OK, the text goes into the shared variables TrmSendTitle and TrmSendMsg. On
' cancel, both are cleared. Either button sets DialogResult, which closes the form when it is
' shown with ShowDialog.
Option Strict Off
Option Explicit On
Public Class frmTSMsg

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The title is checked before the message, so if both are empty only the title prompt
        ' appears, and the dialog stays open.
        If TextBox1.Text.Length = 0 Then
            MsgBox("Please enter a title")
            Exit Sub
        End If
        If TextBox2.Text.Length = 0 Then
            MsgBox("Please enter the message to send")
            Exit Sub
        End If
        TrmSendTitle = TextBox1.Text
        TrmSendMsg = TextBox2.Text
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Clearing both values means a caller that reads them after a cancel finds no text left
        ' from an earlier send.
        TrmSendTitle = String.Empty
        TrmSendMsg = String.Empty
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
