Partial Class frmMyTools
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents cToolName As System.Windows.Forms.ColumnHeader
    Friend WithEvents cProgname As System.Windows.Forms.ColumnHeader
    Friend WithEvents bnCLose As System.Windows.Forms.Button
    Friend WithEvents bnEdit As System.Windows.Forms.Button
    Friend WithEvents bnAdd As System.Windows.Forms.Button
    Friend WithEvents bnHelp As System.Windows.Forms.Button
    Friend WithEvents bnRemove As System.Windows.Forms.Button
    Friend WithEvents cScope As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.cToolName = New System.Windows.Forms.ColumnHeader
        Me.cProgname = New System.Windows.Forms.ColumnHeader
        Me.cScope = New System.Windows.Forms.ColumnHeader
        Me.bnCLose = New System.Windows.Forms.Button
        Me.bnEdit = New System.Windows.Forms.Button
        Me.bnAdd = New System.Windows.Forms.Button
        Me.bnHelp = New System.Windows.Forms.Button
        Me.bnRemove = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cToolName, Me.cProgname, Me.cScope})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(16, 16)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(632, 320)
        Me.ListView1.TabIndex = 0
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'cToolName
        '
        Me.cToolName.Text = "Tool Name"
        Me.cToolName.Width = 191
        '
        'cProgname
        '
        Me.cProgname.Text = "Application To Execute"
        Me.cProgname.Width = 335
        '
        'cScope
        '
        Me.cScope.Text = "Scope"
        Me.cScope.Width = 102
        '
        'bnCLose
        '
        Me.bnCLose.Location = New System.Drawing.Point(32, 352)
        Me.bnCLose.Name = "bnCLose"
        Me.bnCLose.Size = New System.Drawing.Size(80, 24)
        Me.bnCLose.TabIndex = 2
        Me.bnCLose.Text = "&Close"
        '
        'bnEdit
        '
        Me.bnEdit.Enabled = False
        Me.bnEdit.Location = New System.Drawing.Point(288, 352)
        Me.bnEdit.Name = "bnEdit"
        Me.bnEdit.Size = New System.Drawing.Size(80, 24)
        Me.bnEdit.TabIndex = 4
        Me.bnEdit.Text = "&Edit"
        '
        'bnAdd
        '
        Me.bnAdd.Location = New System.Drawing.Point(160, 352)
        Me.bnAdd.Name = "bnAdd"
        Me.bnAdd.Size = New System.Drawing.Size(80, 24)
        Me.bnAdd.TabIndex = 3
        Me.bnAdd.Text = "&Add"
        '
        'bnHelp
        '
        Me.bnHelp.Location = New System.Drawing.Point(544, 352)
        Me.bnHelp.Name = "bnHelp"
        Me.bnHelp.Size = New System.Drawing.Size(80, 24)
        Me.bnHelp.TabIndex = 6
        Me.bnHelp.Text = "&Help"
        '
        'bnRemove
        '
        Me.bnRemove.Enabled = False
        Me.bnRemove.Location = New System.Drawing.Point(416, 352)
        Me.bnRemove.Name = "bnRemove"
        Me.bnRemove.Size = New System.Drawing.Size(80, 24)
        Me.bnRemove.TabIndex = 5
        Me.bnRemove.Text = "&Remove"
        '
        'frmMyTools
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(664, 394)
        Me.ControlBox = False
        Me.Controls.Add(Me.bnHelp)
        Me.Controls.Add(Me.bnRemove)
        Me.Controls.Add(Me.bnEdit)
        Me.Controls.Add(Me.bnAdd)
        Me.Controls.Add(Me.bnCLose)
        Me.Controls.Add(Me.ListView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmMyTools"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tool List"
        Me.ResumeLayout(False)

    End Sub

End Class
