Partial Public Class frmOtherPhone
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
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
    Friend WithEvents bnok As System.Windows.Forms.Button
    Friend WithEvents bncancel As System.Windows.Forms.Button
    Friend WithEvents bnremove As System.Windows.Forms.Button
    Friend WithEvents bnadd As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.bnok = New System.Windows.Forms.Button
        Me.bncancel = New System.Windows.Forms.Button
        Me.bnremove = New System.Windows.Forms.Button
        Me.bnadd = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'bnok
        '
        Me.bnok.Location = New System.Drawing.Point(64, 216)
        Me.bnok.Name = "bnok"
        Me.bnok.Size = New System.Drawing.Size(88, 24)
        Me.bnok.TabIndex = 17
        Me.bnok.Text = "&Ok"
        '
        'bncancel
        '
        Me.bncancel.Location = New System.Drawing.Point(200, 216)
        Me.bncancel.Name = "bncancel"
        Me.bncancel.Size = New System.Drawing.Size(88, 24)
        Me.bncancel.TabIndex = 16
        Me.bncancel.Text = "&Cancel"
        '
        'bnremove
        '
        Me.bnremove.Location = New System.Drawing.Point(248, 88)
        Me.bnremove.Name = "bnremove"
        Me.bnremove.Size = New System.Drawing.Size(88, 24)
        Me.bnremove.TabIndex = 15
        Me.bnremove.Text = "&Remove"
        '
        'bnadd
        '
        Me.bnadd.Enabled = False
        Me.bnadd.Location = New System.Drawing.Point(248, 16)
        Me.bnadd.Name = "bnadd"
        Me.bnadd.Size = New System.Drawing.Size(88, 24)
        Me.bnadd.TabIndex = 14
        Me.bnadd.Text = "&Add"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(32, 16)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(192, 20)
        Me.TextBox1.TabIndex = 13
        Me.TextBox1.Text = ""
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(32, 72)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(192, 121)
        Me.ListBox1.TabIndex = 12
        '
        'frmOtherPhone
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(344, 258)
        Me.ControlBox = False
        Me.Controls.Add(Me.bnok)
        Me.Controls.Add(Me.bncancel)
        Me.Controls.Add(Me.bnremove)
        Me.Controls.Add(Me.bnadd)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.ListBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmOtherPhone"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Enter other information"
        Me.ResumeLayout(False)

    End Sub

End Class
