Partial Class frmCustomEntry
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cbclause As System.Windows.Forms.ComboBox
    Friend WithEvents tbclausetext As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tboutput As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbalerttext As System.Windows.Forms.TextBox
    Friend WithEvents tbname As System.Windows.Forms.TextBox
    Friend WithEvents tbapp As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbclausetext = New System.Windows.Forms.TextBox
        Me.cbclause = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.tboutput = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbalerttext = New System.Windows.Forms.TextBox
        Me.tbname = New System.Windows.Forms.TextBox
        Me.tbapp = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name of this entry:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 104)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "&Application to run:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 144)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "&Output file:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.tbclausetext)
        Me.GroupBox1.Controls.Add(Me.cbclause)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(32, 200)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(488, 112)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Conditions"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label6.Location = New System.Drawing.Point(48, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(304, 16)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "The alert will be fired"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbclausetext
        '
        Me.tbclausetext.Location = New System.Drawing.Point(272, 40)
        Me.tbclausetext.Name = "tbclausetext"
        Me.tbclausetext.Size = New System.Drawing.Size(168, 20)
        Me.tbclausetext.TabIndex = 6
        Me.tbclausetext.Text = ""
        '
        'cbclause
        '
        Me.cbclause.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbclause.Location = New System.Drawing.Point(72, 40)
        Me.cbclause.Name = "cbclause"
        Me.cbclause.Size = New System.Drawing.Size(184, 21)
        Me.cbclause.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(40, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(16, 16)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "If"
        '
        'tboutput
        '
        Me.tboutput.Location = New System.Drawing.Point(136, 144)
        Me.tboutput.Name = "tboutput"
        Me.tboutput.Size = New System.Drawing.Size(320, 20)
        Me.tboutput.TabIndex = 8
        Me.tboutput.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(24, 384)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 16)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "C&ustom Alert text"
        '
        'tbalerttext
        '
        Me.tbalerttext.Location = New System.Drawing.Point(128, 384)
        Me.tbalerttext.Name = "tbalerttext"
        Me.tbalerttext.Size = New System.Drawing.Size(384, 20)
        Me.tbalerttext.TabIndex = 10
        Me.tbalerttext.Text = ""
        '
        'tbname
        '
        Me.tbname.Location = New System.Drawing.Point(136, 64)
        Me.tbname.Name = "tbname"
        Me.tbname.Size = New System.Drawing.Size(320, 20)
        Me.tbname.TabIndex = 11
        Me.tbname.Text = ""
        '
        'tbapp
        '
        Me.tbapp.Location = New System.Drawing.Point(136, 104)
        Me.tbapp.Name = "tbapp"
        Me.tbapp.Size = New System.Drawing.Size(320, 20)
        Me.tbapp.TabIndex = 12
        Me.tbapp.Text = ""
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(128, 448)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "&Ok"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(240, 448)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 15
        Me.Button2.Text = "&Cancel"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(360, 448)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 24)
        Me.Button3.TabIndex = 16
        Me.Button3.Text = "&Help"
        '
        'frmCustomEntry
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(552, 493)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.tbapp)
        Me.Controls.Add(Me.tbname)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.tbalerttext)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tboutput)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmCustomEntry"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Custom Specifications"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
