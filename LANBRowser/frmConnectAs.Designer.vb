Partial Public Class frmConnectAs

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbuser As System.Windows.Forms.TextBox
    Friend WithEvents tbpassword As System.Windows.Forms.TextBox
    Friend WithEvents tbdomain As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents bnconnect As System.Windows.Forms.Button
    Friend WithEvents bncan As System.Windows.Forms.Button
    Friend WithEvents bnhelp As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbuser = New System.Windows.Forms.TextBox()
        Me.tbpassword = New System.Windows.Forms.TextBox()
        Me.tbdomain = New System.Windows.Forms.TextBox()
        Me.bnconnect = New System.Windows.Forms.Button()
        Me.bncan = New System.Windows.Forms.Button()
        Me.bnhelp = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 216)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "User Name:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 240)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Password:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 264)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Domain:"
        '
        'tbuser
        '
        Me.tbuser.Location = New System.Drawing.Point(104, 216)
        Me.tbuser.Name = "tbuser"
        Me.tbuser.Size = New System.Drawing.Size(216, 20)
        Me.tbuser.TabIndex = 5
        Me.tbuser.Text = ""
        '
        'tbpassword
        '
        Me.tbpassword.Location = New System.Drawing.Point(104, 240)
        Me.tbpassword.Name = "tbpassword"
        Me.tbpassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbpassword.Size = New System.Drawing.Size(216, 20)
        Me.tbpassword.TabIndex = 6
        Me.tbpassword.Text = ""
        '
        'tbdomain
        '
        Me.tbdomain.Location = New System.Drawing.Point(104, 264)
        Me.tbdomain.Name = "tbdomain"
        Me.tbdomain.Size = New System.Drawing.Size(216, 20)
        Me.tbdomain.TabIndex = 7
        Me.tbdomain.Text = ""
        '
        'bnconnect
        '
        Me.bnconnect.Location = New System.Drawing.Point(8, 312)
        Me.bnconnect.Name = "bnconnect"
        Me.bnconnect.Size = New System.Drawing.Size(96, 24)
        Me.bnconnect.TabIndex = 8
        Me.bnconnect.Text = "&Connect"
        '
        'bncan
        '
        Me.bncan.Location = New System.Drawing.Point(136, 312)
        Me.bncan.Name = "bncan"
        Me.bncan.Size = New System.Drawing.Size(96, 24)
        Me.bncan.TabIndex = 9
        Me.bncan.Text = "Cance&l"
        '
        'bnhelp
        '
        Me.bnhelp.Location = New System.Drawing.Point(264, 312)
        Me.bnhelp.Name = "bnhelp"
        Me.bnhelp.Size = New System.Drawing.Size(96, 24)
        Me.bnhelp.TabIndex = 10
        Me.bnhelp.Text = "&Help"
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(16, 40)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(328, 147)
        Me.ListBox1.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 16)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Devices to connect to"
        '
        'frmConnectAs
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(386, 370)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.bnhelp)
        Me.Controls.Add(Me.bncan)
        Me.Controls.Add(Me.bnconnect)
        Me.Controls.Add(Me.tbdomain)
        Me.Controls.Add(Me.tbpassword)
        Me.Controls.Add(Me.tbuser)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmConnectAs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Connect As"
        Me.ResumeLayout(False)

    End Sub

End Class
