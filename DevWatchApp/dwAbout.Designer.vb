<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dwAbout
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lbTitle = New System.Windows.Forms.Label
        Me.lbVersion = New System.Windows.Forms.Label
        Me.lbMachine = New System.Windows.Forms.Label
        Me.lbText = New System.Windows.Forms.Label
        Me.bnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lbTitle
        '
        Me.lbTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTitle.Location = New System.Drawing.Point(16, 16)
        Me.lbTitle.Name = "lbTitle"
        Me.lbTitle.Size = New System.Drawing.Size(296, 24)
        Me.lbTitle.TabIndex = 0
        Me.lbTitle.Text = "DEVWatch"
        '
        'lbVersion
        '
        Me.lbVersion.Location = New System.Drawing.Point(16, 48)
        Me.lbVersion.Name = "lbVersion"
        Me.lbVersion.Size = New System.Drawing.Size(296, 16)
        Me.lbVersion.TabIndex = 1
        '
        'lbMachine
        '
        Me.lbMachine.Location = New System.Drawing.Point(16, 72)
        Me.lbMachine.Name = "lbMachine"
        Me.lbMachine.Size = New System.Drawing.Size(296, 16)
        Me.lbMachine.TabIndex = 2
        '
        'lbText
        '
        Me.lbText.Location = New System.Drawing.Point(16, 96)
        Me.lbText.Name = "lbText"
        Me.lbText.Size = New System.Drawing.Size(296, 32)
        Me.lbText.TabIndex = 3
        Me.lbText.Text = "Watches devices, services and files and alerts when a check fails."
        '
        'bnOK
        '
        Me.bnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bnOK.Location = New System.Drawing.Point(236, 136)
        Me.bnOK.Name = "bnOK"
        Me.bnOK.Size = New System.Drawing.Size(76, 24)
        Me.bnOK.TabIndex = 4
        Me.bnOK.Text = "&Ok"
        '
        'dwAbout
        '
        Me.AcceptButton = Me.bnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(328, 173)
        Me.Controls.Add(Me.bnOK)
        Me.Controls.Add(Me.lbText)
        Me.Controls.Add(Me.lbMachine)
        Me.Controls.Add(Me.lbVersion)
        Me.Controls.Add(Me.lbTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dwAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About DEVWatch"
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents lbTitle As System.Windows.Forms.Label
    Friend WithEvents lbVersion As System.Windows.Forms.Label
    Friend WithEvents lbMachine As System.Windows.Forms.Label
    Friend WithEvents lbText As System.Windows.Forms.Label
    Friend WithEvents bnOK As System.Windows.Forms.Button
End Class
