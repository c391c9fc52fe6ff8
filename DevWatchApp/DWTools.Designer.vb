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
    Friend WithEvents bnHelp As System.Windows.Forms.Button
    Friend WithEvents bnRemove As System.Windows.Forms.Button
    Friend WithEvents bnEdit As System.Windows.Forms.Button
    Friend WithEvents bnAdd As System.Windows.Forms.Button
    Friend WithEvents bnCLose As System.Windows.Forms.Button
    Friend WithEvents cToolName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents cProgname As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.bnHelp = New System.Windows.Forms.Button
        Me.bnRemove = New System.Windows.Forms.Button
        Me.bnEdit = New System.Windows.Forms.Button
        Me.bnAdd = New System.Windows.Forms.Button
        Me.bnCLose = New System.Windows.Forms.Button
        Me.cToolName = New System.Windows.Forms.ColumnHeader
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.cProgname = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'bnHelp
        '
        Me.bnHelp.Location = New System.Drawing.Point(536, 344)
        Me.bnHelp.Name = "bnHelp"
        Me.bnHelp.Size = New System.Drawing.Size(80, 24)
        Me.bnHelp.TabIndex = 12
        Me.bnHelp.Text = "&Help"
        '
        'bnRemove
        '
        Me.bnRemove.Enabled = False
        Me.bnRemove.Location = New System.Drawing.Point(408, 344)
        Me.bnRemove.Name = "bnRemove"
        Me.bnRemove.Size = New System.Drawing.Size(80, 24)
        Me.bnRemove.TabIndex = 11
        Me.bnRemove.Text = "&Remove"
        '
        'bnEdit
        '
        Me.bnEdit.Enabled = False
        Me.bnEdit.Location = New System.Drawing.Point(280, 344)
        Me.bnEdit.Name = "bnEdit"
        Me.bnEdit.Size = New System.Drawing.Size(80, 24)
        Me.bnEdit.TabIndex = 10
        Me.bnEdit.Text = "&Edit"
        '
        'bnAdd
        '
        Me.bnAdd.Location = New System.Drawing.Point(152, 344)
        Me.bnAdd.Name = "bnAdd"
        Me.bnAdd.Size = New System.Drawing.Size(80, 24)
        Me.bnAdd.TabIndex = 9
        Me.bnAdd.Text = "&Add"
        '
        'bnCLose
        '
        Me.bnCLose.Location = New System.Drawing.Point(24, 344)
        Me.bnCLose.Name = "bnCLose"
        Me.bnCLose.Size = New System.Drawing.Size(80, 24)
        Me.bnCLose.TabIndex = 8
        Me.bnCLose.Text = "&Close"
        '
        'cToolName
        '
        Me.cToolName.Text = "Tool Name"
        Me.cToolName.Width = 191
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cToolName, Me.cProgname})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(8, 8)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(632, 320)
        Me.ListView1.TabIndex = 7
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'cProgname
        '
        Me.cProgname.Text = "Application To Execute"
        Me.cProgname.Width = 335
        '
        'frmMyTools
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(648, 389)
        Me.Controls.Add(Me.bnHelp)
        Me.Controls.Add(Me.bnRemove)
        Me.Controls.Add(Me.bnEdit)
        Me.Controls.Add(Me.bnAdd)
        Me.Controls.Add(Me.bnCLose)
        Me.Controls.Add(Me.ListView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmMyTools"
        Me.Text = "My tools"
        Me.ResumeLayout(False)

    End Sub

End Class

Partial Class frmPopup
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
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.Location = New System.Drawing.Point(8, 16)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(504, 238)
        Me.ListBox1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(96, 280)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 32)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Clear &Selected"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(216, 280)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 32)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "&Clear All"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(344, 280)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "C&lose"
        '
        'frmPopup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(528, 325)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ListBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximumSize = New System.Drawing.Size(534, 347)
        Me.MinimumSize = New System.Drawing.Size(534, 347)
        Me.Name = "frmPopup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DevWatch Pop Up Messages"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
