Partial Class frmInstallService
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbname As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbdisplay As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbdesc As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbexe As System.Windows.Forms.TextBox
    Friend WithEvents bexe As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbparms As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbstart As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbdepends As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rblocal As System.Windows.Forms.RadioButton
    Friend WithEvents intwithdesktop As System.Windows.Forms.CheckBox
    Friend WithEvents rbthisaccount As System.Windows.Forms.RadioButton
    Friend WithEvents tbaccount As System.Windows.Forms.TextBox
    Friend WithEvents bbrowse As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbpwd1 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbpwd2 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbname = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbdisplay = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbdesc = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbexe = New System.Windows.Forms.TextBox
        Me.bexe = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbparms = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cbstart = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbdepends = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rblocal = New System.Windows.Forms.RadioButton
        Me.intwithdesktop = New System.Windows.Forms.CheckBox
        Me.rbthisaccount = New System.Windows.Forms.RadioButton
        Me.tbaccount = New System.Windows.Forms.TextBox
        Me.bbrowse = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbpwd1 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.tbpwd2 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.Text = "Service name:"
        '
        'tbname
        '
        Me.tbname.Location = New System.Drawing.Point(112, 8)
        Me.tbname.Name = "tbname"
        Me.tbname.Size = New System.Drawing.Size(296, 20)
        Me.tbname.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.Text = "Display name:"
        '
        'tbdisplay
        '
        Me.tbdisplay.Location = New System.Drawing.Point(112, 36)
        Me.tbdisplay.Name = "tbdisplay"
        Me.tbdisplay.Size = New System.Drawing.Size(296, 20)
        Me.tbdisplay.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 16)
        Me.Label3.Text = "Description:"
        '
        'tbdesc
        '
        Me.tbdesc.Location = New System.Drawing.Point(112, 64)
        Me.tbdesc.Name = "tbdesc"
        Me.tbdesc.Size = New System.Drawing.Size(296, 20)
        Me.tbdesc.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.Text = "Program:"
        '
        'tbexe
        '
        Me.tbexe.Location = New System.Drawing.Point(112, 92)
        Me.tbexe.Name = "tbexe"
        Me.tbexe.Size = New System.Drawing.Size(216, 20)
        Me.tbexe.Text = ""
        '
        'bexe
        '
        Me.bexe.Location = New System.Drawing.Point(333, 91)
        Me.bexe.Name = "bexe"
        Me.bexe.Size = New System.Drawing.Size(75, 23)
        Me.bexe.Text = "Browse..."
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 124)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 16)
        Me.Label5.Text = "Parameters:"
        '
        'tbparms
        '
        Me.tbparms.Location = New System.Drawing.Point(112, 120)
        Me.tbparms.Name = "tbparms"
        Me.tbparms.Size = New System.Drawing.Size(296, 20)
        Me.tbparms.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 152)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 16)
        Me.Label6.Text = "Startup type:"
        '
        'cbstart
        '
        Me.cbstart.Location = New System.Drawing.Point(112, 148)
        Me.cbstart.Name = "cbstart"
        Me.cbstart.Size = New System.Drawing.Size(160, 21)
        Me.cbstart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 180)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 16)
        Me.Label7.Text = "Depends on:"
        '
        'tbdepends
        '
        Me.tbdepends.Location = New System.Drawing.Point(112, 176)
        Me.tbdepends.Name = "tbdepends"
        Me.tbdepends.Size = New System.Drawing.Size(296, 20)
        Me.tbdepends.Text = ""
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(112, 198)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(296, 16)
        Me.Label10.Text = "(service names separated by ;)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(8, 220)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(400, 168)
        Me.GroupBox1.Text = "Log on as"
        '
        'rblocal
        '
        Me.rblocal.Location = New System.Drawing.Point(12, 20)
        Me.rblocal.Name = "rblocal"
        Me.rblocal.Size = New System.Drawing.Size(200, 20)
        Me.rblocal.Text = "Local System account"
        Me.rblocal.Checked = True
        '
        'intwithdesktop
        '
        Me.intwithdesktop.Location = New System.Drawing.Point(28, 44)
        Me.intwithdesktop.Name = "intwithdesktop"
        Me.intwithdesktop.Size = New System.Drawing.Size(300, 20)
        Me.intwithdesktop.Text = "Allow service to interact with desktop"
        '
        'rbthisaccount
        '
        Me.rbthisaccount.Location = New System.Drawing.Point(12, 72)
        Me.rbthisaccount.Name = "rbthisaccount"
        Me.rbthisaccount.Size = New System.Drawing.Size(96, 20)
        Me.rbthisaccount.Text = "This account:"
        '
        'tbaccount
        '
        Me.tbaccount.Location = New System.Drawing.Point(112, 72)
        Me.tbaccount.Name = "tbaccount"
        Me.tbaccount.Size = New System.Drawing.Size(196, 20)
        Me.tbaccount.Text = ""
        Me.tbaccount.Enabled = False
        '
        'bbrowse
        '
        Me.bbrowse.Location = New System.Drawing.Point(313, 71)
        Me.bbrowse.Name = "bbrowse"
        Me.bbrowse.Size = New System.Drawing.Size(75, 23)
        Me.bbrowse.Text = "Browse..."
        Me.bbrowse.Enabled = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(28, 104)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 16)
        Me.Label8.Text = "Password:"
        '
        'tbpwd1
        '
        Me.tbpwd1.Location = New System.Drawing.Point(112, 100)
        Me.tbpwd1.Name = "tbpwd1"
        Me.tbpwd1.Size = New System.Drawing.Size(196, 20)
        Me.tbpwd1.Text = ""
        Me.tbpwd1.Enabled = False
        Me.tbpwd1.PasswordChar = Microsoft.VisualBasic.ChrW(42)
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(28, 132)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 16)
        Me.Label9.Text = "Confirm:"
        '
        'tbpwd2
        '
        Me.tbpwd2.Location = New System.Drawing.Point(112, 128)
        Me.tbpwd2.Name = "tbpwd2"
        Me.tbpwd2.Size = New System.Drawing.Size(196, 20)
        Me.tbpwd2.Text = ""
        Me.tbpwd2.Enabled = False
        Me.tbpwd2.PasswordChar = Microsoft.VisualBasic.ChrW(42)
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(252, 398)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.Text = "OK"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(333, 398)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.Text = "Cancel"
        '
        'frmInstallService
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(416, 429)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.tbname, Me.Label2, Me.tbdisplay, Me.Label3, Me.tbdesc, Me.Label4, Me.tbexe, Me.bexe, Me.Label5, Me.tbparms, Me.Label6, Me.cbstart, Me.Label7, Me.tbdepends, Me.Label10, Me.GroupBox1, Me.Button1, Me.Button2})
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.rblocal, Me.intwithdesktop, Me.rbthisaccount, Me.tbaccount, Me.bbrowse, Me.Label8, Me.tbpwd1, Me.Label9, Me.tbpwd2})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "frmInstallService"
        Me.Text = "Install Service"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
