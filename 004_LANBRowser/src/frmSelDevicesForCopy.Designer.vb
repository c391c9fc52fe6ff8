Partial Class frmSelDevicesForCopy
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Name = "frmSelDevicesForCopy"
    End Sub

End Class
