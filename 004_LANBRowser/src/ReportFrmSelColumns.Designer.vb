Partial Class ReportFrmSelColumns
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Name = "ReportFrmSelColumns"
    End Sub

End Class
