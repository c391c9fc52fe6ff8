Partial Class FrmRunCmdResp

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Text = "Close"
        '
        'FrmRunCmdResp
        '
        Me.Name = "FrmRunCmdResp"
        Me.Text = "Command Results"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
