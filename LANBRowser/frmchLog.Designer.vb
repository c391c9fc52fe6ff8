Partial Class frmchLog

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'frmchLog
        '
        Me.Name = "frmchLog"
        Me.Text = "Change Log"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
