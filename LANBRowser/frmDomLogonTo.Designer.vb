Partial Class frmDomLogonTo
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents bnOk As System.Windows.Forms.Button
    Friend WithEvents bnRemove As System.Windows.Forms.Button
    Friend WithEvents bnAdd As System.Windows.Forms.Button
    Friend WithEvents rb_logontoonly As System.Windows.Forms.RadioButton
    Friend WithEvents rb_logontoall As System.Windows.Forms.RadioButton
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.bnCancel = New System.Windows.Forms.Button
        Me.bnOk = New System.Windows.Forms.Button
        Me.bnRemove = New System.Windows.Forms.Button
        Me.bnAdd = New System.Windows.Forms.Button
        Me.rb_logontoonly = New System.Windows.Forms.RadioButton
        Me.rb_logontoall = New System.Windows.Forms.RadioButton
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'bnCancel
        '
        Me.bnCancel.Location = New System.Drawing.Point(192, 264)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(64, 24)
        Me.bnCancel.TabIndex = 13
        Me.bnCancel.Text = "&Cancel"
        '
        'bnOk
        '
        Me.bnOk.Location = New System.Drawing.Point(80, 264)
        Me.bnOk.Name = "bnOk"
        Me.bnOk.Size = New System.Drawing.Size(64, 24)
        Me.bnOk.TabIndex = 12
        Me.bnOk.Text = "&Ok"
        '
        'bnRemove
        '
        Me.bnRemove.Enabled = False
        Me.bnRemove.Location = New System.Drawing.Point(264, 112)
        Me.bnRemove.Name = "bnRemove"
        Me.bnRemove.Size = New System.Drawing.Size(64, 24)
        Me.bnRemove.TabIndex = 11
        Me.bnRemove.Text = "&Remove"
        '
        'bnAdd
        '
        Me.bnAdd.Location = New System.Drawing.Point(264, 80)
        Me.bnAdd.Name = "bnAdd"
        Me.bnAdd.Size = New System.Drawing.Size(64, 24)
        Me.bnAdd.TabIndex = 10
        Me.bnAdd.Text = "&Add"
        '
        'rb_logontoonly
        '
        Me.rb_logontoonly.Location = New System.Drawing.Point(16, 40)
        Me.rb_logontoonly.Name = "rb_logontoonly"
        Me.rb_logontoonly.Size = New System.Drawing.Size(200, 16)
        Me.rb_logontoonly.TabIndex = 9
        Me.rb_logontoonly.Text = "Only These Computers"
        '
        'rb_logontoall
        '
        Me.rb_logontoall.Location = New System.Drawing.Point(16, 16)
        Me.rb_logontoall.Name = "rb_logontoall"
        Me.rb_logontoall.Size = New System.Drawing.Size(200, 16)
        Me.rb_logontoall.TabIndex = 8
        Me.rb_logontoall.Text = "All Computers"
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(16, 72)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(224, 173)
        Me.ListBox1.TabIndex = 7
        '
        'frmDomLogonTo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(344, 301)
        Me.ControlBox = False
        Me.Controls.Add(Me.bnCancel)
        Me.Controls.Add(Me.bnOk)
        Me.Controls.Add(Me.bnRemove)
        Me.Controls.Add(Me.bnAdd)
        Me.Controls.Add(Me.rb_logontoonly)
        Me.Controls.Add(Me.rb_logontoall)
        Me.Controls.Add(Me.ListBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmDomLogonTo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Logon Workstations"
        Me.ResumeLayout(False)

    End Sub

End Class
