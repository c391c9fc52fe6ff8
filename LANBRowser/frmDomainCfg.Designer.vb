Partial Class frmDomainCfg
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

    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbDomains As System.Windows.Forms.ListBox
    Friend WithEvents lbAD As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbWorkgroups As System.Windows.Forms.ListBox
    Friend WithEvents bnrediscover As System.Windows.Forms.Button
    Friend WithEvents bnclose As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents bnAdd As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents lbSelectedWG As System.Windows.Forms.ListBox
    Friend WithEvents lbSelectedNT4 As System.Windows.Forms.ListBox
    Friend WithEvents lbSelectedAD As System.Windows.Forms.ListBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents bnadd2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label3 = New System.Windows.Forms.Label
        Me.lbDomains = New System.Windows.Forms.ListBox
        Me.lbAD = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.bnrediscover = New System.Windows.Forms.Button
        Me.bnclose = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.lbWorkgroups = New System.Windows.Forms.ListBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.bnAdd = New System.Windows.Forms.Button
        Me.bnadd2 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.lbSelectedWG = New System.Windows.Forms.ListBox
        Me.lbSelectedNT4 = New System.Windows.Forms.ListBox
        Me.lbSelectedAD = New System.Windows.Forms.ListBox
        Me.Button8 = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 192)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "NT4 Domains"
        '
        'lbDomains
        '
        Me.lbDomains.Location = New System.Drawing.Point(16, 208)
        Me.lbDomains.Name = "lbDomains"
        Me.lbDomains.Size = New System.Drawing.Size(256, 108)
        Me.lbDomains.TabIndex = 14
        '
        'lbAD
        '
        Me.lbAD.Location = New System.Drawing.Point(16, 344)
        Me.lbAD.Name = "lbAD"
        Me.lbAD.Size = New System.Drawing.Size(256, 108)
        Me.lbAD.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 328)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Active Directory Domains"
        '
        'bnrediscover
        '
        Me.bnrediscover.Location = New System.Drawing.Point(136, 464)
        Me.bnrediscover.Name = "bnrediscover"
        Me.bnrediscover.Size = New System.Drawing.Size(80, 40)
        Me.bnrediscover.TabIndex = 11
        Me.bnrediscover.Text = "&Rediscover"
        '
        'bnclose
        '
        Me.bnclose.Location = New System.Drawing.Point(232, 464)
        Me.bnclose.Name = "bnclose"
        Me.bnclose.Size = New System.Drawing.Size(88, 40)
        Me.bnclose.TabIndex = 10
        Me.bnclose.Text = "&Save"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(176, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Workgroups"
        '
        'lbWorkgroups
        '
        Me.lbWorkgroups.Location = New System.Drawing.Point(16, 72)
        Me.lbWorkgroups.Name = "lbWorkgroups"
        Me.lbWorkgroups.Size = New System.Drawing.Size(256, 108)
        Me.lbWorkgroups.TabIndex = 8
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(304, 120)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(32, 16)
        Me.Button3.TabIndex = 16
        Me.Button3.Text = "<"
        '
        'bnAdd
        '
        Me.bnAdd.Location = New System.Drawing.Point(304, 96)
        Me.bnAdd.Name = "bnAdd"
        Me.bnAdd.Size = New System.Drawing.Size(32, 16)
        Me.bnAdd.TabIndex = 17
        Me.bnAdd.Text = ">"
        '
        'bnadd2
        '
        Me.bnadd2.Location = New System.Drawing.Point(304, 240)
        Me.bnadd2.Name = "bnadd2"
        Me.bnadd2.Size = New System.Drawing.Size(32, 16)
        Me.bnadd2.TabIndex = 19
        Me.bnadd2.Text = ">"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(304, 264)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(32, 16)
        Me.Button5.TabIndex = 18
        Me.Button5.Text = "<"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(304, 368)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(32, 16)
        Me.Button6.TabIndex = 21
        Me.Button6.Text = ">"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(304, 392)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(32, 16)
        Me.Button7.TabIndex = 20
        Me.Button7.Text = "<"
        '
        'lbSelectedWG
        '
        Me.lbSelectedWG.Location = New System.Drawing.Point(360, 72)
        Me.lbSelectedWG.Name = "lbSelectedWG"
        Me.lbSelectedWG.Size = New System.Drawing.Size(256, 108)
        Me.lbSelectedWG.TabIndex = 22
        '
        'lbSelectedNT4
        '
        Me.lbSelectedNT4.Location = New System.Drawing.Point(360, 208)
        Me.lbSelectedNT4.Name = "lbSelectedNT4"
        Me.lbSelectedNT4.Size = New System.Drawing.Size(256, 108)
        Me.lbSelectedNT4.TabIndex = 23
        '
        'lbSelectedAD
        '
        Me.lbSelectedAD.Location = New System.Drawing.Point(360, 344)
        Me.lbSelectedAD.Name = "lbSelectedAD"
        Me.lbSelectedAD.Size = New System.Drawing.Size(256, 108)
        Me.lbSelectedAD.TabIndex = 24
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(432, 464)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(88, 40)
        Me.Button8.TabIndex = 25
        Me.Button8.Text = "&Help"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(360, 328)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(200, 16)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Selected Active Directory Domains"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(360, 192)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 16)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "&Selected NT4 Domains"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(360, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(176, 16)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Selected Workgroups"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(600, 40)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Select the domains and workgroups you want to manage and report on.  Once you sel" & _
        "ect your working Domains and Workgroups, you will not be prompted again.   To ch" & _
        "ange your working domains and workgroups, select DOMAINS under the View menu."
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(336, 464)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 40)
        Me.Button1.TabIndex = 30
        Me.Button1.Text = "&Cancel"
        '
        'frmDomainCfg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(634, 522)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.lbSelectedAD)
        Me.Controls.Add(Me.lbSelectedNT4)
        Me.Controls.Add(Me.lbSelectedWG)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.bnadd2)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.bnAdd)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lbDomains)
        Me.Controls.Add(Me.lbAD)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.bnrediscover)
        Me.Controls.Add(Me.bnclose)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbWorkgroups)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmDomainCfg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Domain Configuration"
        Me.ResumeLayout(False)

    End Sub

End Class
