<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCancel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents BnCancel As System.Windows.Forms.Button
    Friend WithEvents lbInfoLink1 As System.Windows.Forms.Label
    Friend WithEvents lbInfoLink2 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.BnCancel = New System.Windows.Forms.Button()
        Me.lbInfoLink1 = New System.Windows.Forms.Label()
        Me.lbInfoLink2 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'BnCancel
        '
        Me.BnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BnCancel.Location = New System.Drawing.Point(376, 88)
        Me.BnCancel.Name = "BnCancel"
        Me.BnCancel.Size = New System.Drawing.Size(104, 24)
        Me.BnCancel.TabIndex = 0
        Me.BnCancel.Text = "&Cancel"
        '
        'lbInfoLink1
        '
        Me.lbInfoLink1.AutoSize = True
        Me.lbInfoLink1.Location = New System.Drawing.Point(40, 16)
        Me.lbInfoLink1.Name = "lbInfoLink1"
        Me.lbInfoLink1.Size = New System.Drawing.Size(0, 16)
        Me.lbInfoLink1.TabIndex = 1
        '
        'lbInfoLink2
        '
        Me.lbInfoLink2.AutoSize = True
        Me.lbInfoLink2.Location = New System.Drawing.Point(40, 48)
        Me.lbInfoLink2.Name = "lbInfoLink2"
        Me.lbInfoLink2.Size = New System.Drawing.Size(0, 16)
        Me.lbInfoLink2.TabIndex = 2
        '
        'fCancel
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BnCancel
        Me.ClientSize = New System.Drawing.Size(498, 130)
        Me.Controls.Add(Me.lbInfoLink2)
        Me.Controls.Add(Me.lbInfoLink1)
        Me.Controls.Add(Me.BnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "fCancel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Click Cancel To Stop"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class
