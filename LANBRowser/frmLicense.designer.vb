<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicense
    Inherits System.Windows.Forms.Form

    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel

    Friend WithEvents l3 As System.Windows.Forms.TextBox
    Friend WithEvents l4 As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents Pastelic As System.Windows.Forms.MenuItem
    Friend WithEvents l2 As System.Windows.Forms.TextBox
    Friend WithEvents lbupgrade As System.Windows.Forms.CheckBox
    Friend WithEvents tbupgrade As System.Windows.Forms.TextBox
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents bnclose As System.Windows.Forms.Button
    Friend WithEvents l1 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.bnclose = New System.Windows.Forms.Button
        Me.bnAddLic = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblicensestatus = New System.Windows.Forms.Label
        Me.l1 = New System.Windows.Forms.TextBox
        Me.l2 = New System.Windows.Forms.TextBox
        Me.l3 = New System.Windows.Forms.TextBox
        Me.l4 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label4 = New System.Windows.Forms.Label
        Me.bnremove = New System.Windows.Forms.Button
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.Pastelic = New System.Windows.Forms.MenuItem
        Me.Label5 = New System.Windows.Forms.Label
        Me.lbupgrade = New System.Windows.Forms.CheckBox
        Me.tbupgrade = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'bnclose
        '
        Me.bnclose.Location = New System.Drawing.Point(160, 336)
        Me.bnclose.Name = "bnclose"
        Me.bnclose.Size = New System.Drawing.Size(88, 24)
        Me.bnclose.TabIndex = 0
        Me.bnclose.Text = "&Close"
        '
        'bnAddLic
        '
        Me.bnAddLic.Location = New System.Drawing.Point(120, 136)
        Me.bnAddLic.Name = "bnAddLic"
        Me.bnAddLic.Size = New System.Drawing.Size(160, 24)
        Me.bnAddLic.TabIndex = 1
        Me.bnAddLic.Text = "&Add License and activate"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Your current license status"
        '
        'lblicensestatus
        '
        Me.lblicensestatus.AutoSize = True
        Me.lblicensestatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblicensestatus.ForeColor = System.Drawing.Color.Blue
        Me.lblicensestatus.Location = New System.Drawing.Point(32, 40)
        Me.lblicensestatus.Name = "lblicensestatus"
        Me.lblicensestatus.Size = New System.Drawing.Size(0, 25)
        Me.lblicensestatus.TabIndex = 3
        Me.lblicensestatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'l1
        '
        Me.l1.Location = New System.Drawing.Point(40, 192)
        Me.l1.Name = "l1"
        Me.l1.Size = New System.Drawing.Size(72, 20)
        Me.l1.TabIndex = 4
        Me.l1.Text = ""
        '
        'l2
        '
        Me.l2.Location = New System.Drawing.Point(120, 192)
        Me.l2.Name = "l2"
        Me.l2.Size = New System.Drawing.Size(72, 20)
        Me.l2.TabIndex = 5
        Me.l2.Text = ""
        '
        'l3
        '
        Me.l3.Location = New System.Drawing.Point(200, 192)
        Me.l3.Name = "l3"
        Me.l3.Size = New System.Drawing.Size(72, 20)
        Me.l3.TabIndex = 6
        Me.l3.Text = ""
        '
        'l4
        '
        Me.l4.Location = New System.Drawing.Point(280, 192)
        Me.l4.Name = "l4"
        Me.l4.Size = New System.Drawing.Size(72, 20)
        Me.l4.TabIndex = 7
        Me.l4.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(48, 240)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(304, 40)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "By clicking add, you agree to the terms specified in the EULA provided with this " & _
            "software.  To activae this license, you will need internet access from this compu" & _
            "ter."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 176)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 16)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Please Enter your activation code"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(72, 304)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(160, 16)
        Me.LinkLabel1.TabIndex = 10
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "End User License Agreement"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 304)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 16)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "View the"
        '
        'bnremove
        '
        Me.bnremove.Location = New System.Drawing.Point(120, 136)
        Me.bnremove.Name = "bnremove"
        Me.bnremove.Size = New System.Drawing.Size(160, 24)
        Me.bnremove.TabIndex = 12
        Me.bnremove.Text = "&Remove License"
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Pastelic})
        '
        'Pastelic
        '
        Me.Pastelic.Index = 0
        Me.Pastelic.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.Pastelic.Text = "&Paste"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(88, 224)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(248, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "CTRL-V or Right click to paste the code in"
        '
        'lbupgrade
        '
        Me.lbupgrade.Location = New System.Drawing.Point(40, 80)
        Me.lbupgrade.Name = "lbupgrade"
        Me.lbupgrade.Size = New System.Drawing.Size(328, 16)
        Me.lbupgrade.TabIndex = 14
        Me.lbupgrade.Text = "&Click this box if you are upgrading from version 1"
        '
        'tbupgrade
        '
        Me.tbupgrade.Location = New System.Drawing.Point(40, 104)
        Me.tbupgrade.Name = "tbupgrade"
        Me.tbupgrade.Size = New System.Drawing.Size(296, 20)
        Me.tbupgrade.TabIndex = 15
        Me.tbupgrade.Text = "Paste your LANBrowser 1 license and serial number here"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(240, 304)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Purchase a"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Location = New System.Drawing.Point(304, 304)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(64, 16)
        Me.LinkLabel2.TabIndex = 16
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "License"
        '
        'frmLicense
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(416, 370)
        Me.ContextMenu = Me.ContextMenu1
        Me.ControlBox = False
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.tbupgrade)
        Me.Controls.Add(Me.lbupgrade)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.l4)
        Me.Controls.Add(Me.l3)
        Me.Controls.Add(Me.l2)
        Me.Controls.Add(Me.l1)
        Me.Controls.Add(Me.lblicensestatus)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bnAddLic)
        Me.Controls.Add(Me.bnclose)
        Me.Controls.Add(Me.bnremove)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmLicense"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "License Information"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bnAddLic As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblicensestatus As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents bnremove As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label

End Class
