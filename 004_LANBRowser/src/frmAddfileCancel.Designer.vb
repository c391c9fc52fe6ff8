Partial Class frmAddfileCancel
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Name = "frmAddfileCancel"
    End Sub

End Class
