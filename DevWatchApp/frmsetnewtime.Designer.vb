Partial Class frmsetnewtime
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.sh = New System.Windows.Forms.TextBox
        Me.sm = New System.Windows.Forms.TextBox
        Me.ss = New System.Windows.Forms.TextBox
        Me.es = New System.Windows.Forms.TextBox
        Me.em = New System.Windows.Forms.TextBox
        Me.eh = New System.Windows.Forms.TextBox
        Me.ih = New System.Windows.Forms.TextBox
        Me.im = New System.Windows.Forms.TextBox
        Me.iss = New System.Windows.Forms.TextBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.bnhelp = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'sh
        '
        Me.sh.Location = New System.Drawing.Point(96, 40)
        Me.sh.MaxLength = 2
        Me.sh.Name = "sh"
        Me.sh.Size = New System.Drawing.Size(18, 20)
        Me.sh.TabIndex = 0
        Me.sh.Text = ""
        '
        'sm
        '
        Me.sm.Location = New System.Drawing.Point(114, 40)
        Me.sm.MaxLength = 2
        Me.sm.Name = "sm"
        Me.sm.Size = New System.Drawing.Size(18, 20)
        Me.sm.TabIndex = 1
        Me.sm.Text = ""
        '
        'ss
        '
        Me.ss.Location = New System.Drawing.Point(132, 40)
        Me.ss.MaxLength = 2
        Me.ss.Name = "ss"
        Me.ss.Size = New System.Drawing.Size(18, 20)
        Me.ss.TabIndex = 2
        Me.ss.Text = ""
        '
        'es
        '
        Me.es.Location = New System.Drawing.Point(132, 72)
        Me.es.MaxLength = 2
        Me.es.Name = "es"
        Me.es.Size = New System.Drawing.Size(18, 20)
        Me.es.TabIndex = 5
        Me.es.Text = ""
        '
        'em
        '
        Me.em.Location = New System.Drawing.Point(114, 72)
        Me.em.MaxLength = 2
        Me.em.Name = "em"
        Me.em.Size = New System.Drawing.Size(18, 20)
        Me.em.TabIndex = 4
        Me.em.Text = ""
        '
        'eh
        '
        Me.eh.Location = New System.Drawing.Point(96, 72)
        Me.eh.MaxLength = 2
        Me.eh.Name = "eh"
        Me.eh.Size = New System.Drawing.Size(18, 20)
        Me.eh.TabIndex = 3
        Me.eh.Text = ""
        '
        'ih
        '
        Me.ih.Location = New System.Drawing.Point(96, 104)
        Me.ih.MaxLength = 2
        Me.ih.Name = "ih"
        Me.ih.Size = New System.Drawing.Size(18, 20)
        Me.ih.TabIndex = 6
        Me.ih.Text = ""
        '
        'im
        '
        Me.im.Location = New System.Drawing.Point(114, 104)
        Me.im.MaxLength = 2
        Me.im.Name = "im"
        Me.im.Size = New System.Drawing.Size(18, 20)
        Me.im.TabIndex = 7
        Me.im.Text = ""
        '
        'iss
        '
        Me.iss.Location = New System.Drawing.Point(132, 104)
        Me.iss.MaxLength = 2
        Me.iss.Name = "iss"
        Me.iss.Size = New System.Drawing.Size(18, 20)
        Me.iss.TabIndex = 8
        Me.iss.Text = ""
        Me.iss.WordWrap = False
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(192, 32)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(136, 16)
        Me.CheckBox1.TabIndex = 9
        Me.CheckBox1.Text = "&Sunday"
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(192, 48)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(136, 16)
        Me.CheckBox2.TabIndex = 10
        Me.CheckBox2.Text = "&Monday"
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(192, 64)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(136, 16)
        Me.CheckBox3.TabIndex = 11
        Me.CheckBox3.Text = "&Tuesday"
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(192, 80)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(136, 16)
        Me.CheckBox4.TabIndex = 12
        Me.CheckBox4.Text = "&Wednesday"
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(192, 96)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(136, 16)
        Me.CheckBox5.TabIndex = 13
        Me.CheckBox5.Text = "T&hursday"
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(192, 112)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(136, 16)
        Me.CheckBox6.TabIndex = 14
        Me.CheckBox6.Text = "&Friday"
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(192, 128)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(136, 16)
        Me.CheckBox7.TabIndex = 15
        Me.CheckBox7.Text = "S&aturday"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Start Time"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(40, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Stop Time"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 16)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Interval"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(40, 192)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "&Ok"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(152, 192)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(72, 24)
        Me.Button2.TabIndex = 20
        Me.Button2.Text = "&Cancel"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(40, 152)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(304, 24)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "NOTE: Change only the values"
        '
        'bnhelp
        '
        Me.bnhelp.Location = New System.Drawing.Point(256, 192)
        Me.bnhelp.Name = "bnhelp"
        Me.bnhelp.Size = New System.Drawing.Size(72, 24)
        Me.bnhelp.TabIndex = 22
        Me.bnhelp.Text = "&Help"
        '
        'frmsetnewtime
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(376, 234)
        Me.ControlBox = False
        Me.Controls.Add(Me.bnhelp)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBox7)
        Me.Controls.Add(Me.CheckBox6)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.ih)
        Me.Controls.Add(Me.im)
        Me.Controls.Add(Me.iss)
        Me.Controls.Add(Me.es)
        Me.Controls.Add(Me.em)
        Me.Controls.Add(Me.eh)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.sm)
        Me.Controls.Add(Me.sh)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmsetnewtime"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change Time"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ss As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents bnhelp As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents sm As System.Windows.Forms.TextBox
    Friend WithEvents sh As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents es As System.Windows.Forms.TextBox
    Friend WithEvents em As System.Windows.Forms.TextBox
    Friend WithEvents eh As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents ih As System.Windows.Forms.TextBox
    Friend WithEvents iss As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents im As System.Windows.Forms.TextBox
End Class
