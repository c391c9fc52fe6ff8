Partial Class frmInsDev2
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents tbDomain As System.Windows.Forms.TextBox
    Friend WithEvents tbver As System.Windows.Forms.TextBox
    Friend WithEvents tbIP As System.Windows.Forms.TextBox
    Friend WithEvents cbGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents bndevinfo As System.Windows.Forms.Button
    Friend WithEvents bnresolve As System.Windows.Forms.Button
    Friend WithEvents bnlookup As System.Windows.Forms.Button
    Friend WithEvents cbtype As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents cbautoload As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbName = New System.Windows.Forms.TextBox
        Me.tbDomain = New System.Windows.Forms.TextBox
        Me.tbver = New System.Windows.Forms.TextBox
        Me.tbIP = New System.Windows.Forms.TextBox
        Me.cbGroup = New System.Windows.Forms.ComboBox
        Me.bnresolve = New System.Windows.Forms.Button
        Me.bnlookup = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.bndevinfo = New System.Windows.Forms.Button
        Me.cbtype = New System.Windows.Forms.ComboBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Label11 = New System.Windows.Forms.Label
        Me.cbautoload = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Type:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Domain:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Version:"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(24, 156)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 16)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "IP Address:"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(24, 184)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 16)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Group:"
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(136, 40)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(168, 20)
        Me.tbName.TabIndex = 6
        Me.tbName.Text = ""
        '
        'tbDomain
        '
        Me.tbDomain.Location = New System.Drawing.Point(136, 96)
        Me.tbDomain.Name = "tbDomain"
        Me.tbDomain.Size = New System.Drawing.Size(168, 20)
        Me.tbDomain.TabIndex = 8
        Me.tbDomain.Text = ""
        '
        'tbver
        '
        Me.tbver.Location = New System.Drawing.Point(136, 120)
        Me.tbver.Name = "tbver"
        Me.tbver.Size = New System.Drawing.Size(168, 20)
        Me.tbver.TabIndex = 9
        Me.tbver.Text = ""
        '
        'tbIP
        '
        Me.tbIP.Location = New System.Drawing.Point(136, 152)
        Me.tbIP.Name = "tbIP"
        Me.tbIP.Size = New System.Drawing.Size(168, 20)
        Me.tbIP.TabIndex = 10
        Me.tbIP.Text = ""
        '
        'cbGroup
        '
        Me.cbGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cbGroup.Location = New System.Drawing.Point(136, 184)
        Me.cbGroup.Name = "cbGroup"
        Me.cbGroup.Size = New System.Drawing.Size(168, 21)
        Me.cbGroup.TabIndex = 11
        '
        'bnresolve
        '
        Me.bnresolve.Location = New System.Drawing.Point(328, 152)
        Me.bnresolve.Name = "bnresolve"
        Me.bnresolve.Size = New System.Drawing.Size(88, 24)
        Me.bnresolve.TabIndex = 12
        Me.bnresolve.Text = "&Resolve"
        '
        'bnlookup
        '
        Me.bnlookup.Location = New System.Drawing.Point(328, 40)
        Me.bnlookup.Name = "bnlookup"
        Me.bnlookup.Size = New System.Drawing.Size(88, 24)
        Me.bnlookup.TabIndex = 13
        Me.bnlookup.Text = "&Lookup"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(72, 328)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 24)
        Me.Button3.TabIndex = 14
        Me.Button3.Text = "&Ok"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(176, 328)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 15
        Me.Button4.Text = "&Cancel"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(8, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(8, 16)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "*"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Red
        Me.Label9.Location = New System.Drawing.Point(8, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(8, 16)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "*"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(168, 216)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(104, 16)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "* Required fields"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(8, 152)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(8, 16)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "*"
        '
        'bndevinfo
        '
        Me.bndevinfo.Enabled = False
        Me.bndevinfo.Location = New System.Drawing.Point(152, 240)
        Me.bndevinfo.Name = "bndevinfo"
        Me.bndevinfo.Size = New System.Drawing.Size(144, 24)
        Me.bndevinfo.TabIndex = 21
        Me.bndevinfo.Text = "&Get Device Information"
        '
        'cbtype
        '
        Me.cbtype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbtype.Location = New System.Drawing.Point(136, 64)
        Me.cbtype.Name = "cbtype"
        Me.cbtype.Size = New System.Drawing.Size(168, 21)
        Me.cbtype.TabIndex = 22
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(280, 328)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 23
        Me.Button1.Text = "&Help"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(40, 280)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 16)
        Me.Label11.TabIndex = 25
        Me.Label11.Text = "Autoload:"
        '
        'cbautoload
        '
        Me.cbautoload.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbautoload.Location = New System.Drawing.Point(128, 280)
        Me.cbautoload.Name = "cbautoload"
        Me.cbautoload.Size = New System.Drawing.Size(208, 21)
        Me.cbautoload.TabIndex = 26
        '
        'frmInsDev2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 402)
        Me.ControlBox = False
        Me.Controls.Add(Me.cbautoload)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cbtype)
        Me.Controls.Add(Me.bndevinfo)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.bnlookup)
        Me.Controls.Add(Me.bnresolve)
        Me.Controls.Add(Me.cbGroup)
        Me.Controls.Add(Me.tbIP)
        Me.Controls.Add(Me.tbver)
        Me.Controls.Add(Me.tbDomain)
        Me.Controls.Add(Me.tbName)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmInsDev2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Device"
        Me.ResumeLayout(False)

    End Sub

End Class
