Partial Class frmseldevicesforCompare
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Name = "frmseldevicesforCompare"
    End Sub

End Class
