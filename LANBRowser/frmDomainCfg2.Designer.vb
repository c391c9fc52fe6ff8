Partial Class frmDomainCfg2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button8 = New System.Windows.Forms.Button
        Me.lbSelectedAD = New System.Windows.Forms.ListBox
        Me.lbSelectedNT4 = New System.Windows.Forms.ListBox
        Me.lbSelectedWG = New System.Windows.Forms.ListBox
        Me.bnAdd = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.bnrediscover = New System.Windows.Forms.Button
        Me.bnSave = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.lbWorkgroups = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(600, 48)
        Me.Label7.TabIndex = 52
        Me.Label7.Text = "Select the domains and workgroups you want to manage and report on.  Once you sele" & _
            "ct your working Domains and Workgroups, you will not be prompted again.   To chan" & _
            "ge your working domains and workgroups, select DOMAINS under the View menu."
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(360, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(176, 16)
        Me.Label6.TabIndex = 51
        Me.Label6.Text = "Selected Workgroups"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(360, 216)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 16)
        Me.Label5.TabIndex = 50
        Me.Label5.Text = "&Selected NT4 Domains"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(360, 352)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(200, 16)
        Me.Label4.TabIndex = 49
        Me.Label4.Text = "Selected Active Directory Domains"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(432, 488)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(88, 40)
        Me.Button8.TabIndex = 48
        Me.Button8.Text = "&Help"
        '
        'lbSelectedAD
        '
        Me.lbSelectedAD.Location = New System.Drawing.Point(360, 368)
        Me.lbSelectedAD.Name = "lbSelectedAD"
        Me.lbSelectedAD.Size = New System.Drawing.Size(256, 108)
        Me.lbSelectedAD.TabIndex = 47
        '
        'lbSelectedNT4
        '
        Me.lbSelectedNT4.Location = New System.Drawing.Point(360, 232)
        Me.lbSelectedNT4.Name = "lbSelectedNT4"
        Me.lbSelectedNT4.Size = New System.Drawing.Size(256, 108)
        Me.lbSelectedNT4.TabIndex = 46
        '
        'lbSelectedWG
        '
        Me.lbSelectedWG.Location = New System.Drawing.Point(360, 96)
        Me.lbSelectedWG.Name = "lbSelectedWG"
        Me.lbSelectedWG.Size = New System.Drawing.Size(256, 108)
        Me.lbSelectedWG.TabIndex = 45
        '
        'bnAdd
        '
        Me.bnAdd.Location = New System.Drawing.Point(288, 216)
        Me.bnAdd.Name = "bnAdd"
        Me.bnAdd.Size = New System.Drawing.Size(56, 24)
        Me.bnAdd.TabIndex = 40
        Me.bnAdd.Text = "&Add"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(288, 264)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(56, 24)
        Me.Button3.TabIndex = 39
        Me.Button3.Text = "&Remove"
        '
        'bnrediscover
        '
        Me.bnrediscover.Location = New System.Drawing.Point(136, 488)
        Me.bnrediscover.Name = "bnrediscover"
        Me.bnrediscover.Size = New System.Drawing.Size(80, 40)
        Me.bnrediscover.TabIndex = 34
        Me.bnrediscover.Text = "&Rediscover"
        '
        'bnSave
        '
        Me.bnSave.Location = New System.Drawing.Point(280, 488)
        Me.bnSave.Name = "bnSave"
        Me.bnSave.Size = New System.Drawing.Size(88, 40)
        Me.bnSave.TabIndex = 33
        Me.bnSave.Text = "&Done"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(296, 16)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "All discovered workgroup and domains"
        '
        'lbWorkgroups
        '
        Me.lbWorkgroups.Location = New System.Drawing.Point(16, 96)
        Me.lbWorkgroups.Name = "lbWorkgroups"
        Me.lbWorkgroups.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lbWorkgroups.Size = New System.Drawing.Size(256, 381)
        Me.lbWorkgroups.TabIndex = 31
        '
        'frmDomainCfg2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(648, 549)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.lbSelectedAD)
        Me.Controls.Add(Me.lbSelectedNT4)
        Me.Controls.Add(Me.lbSelectedWG)
        Me.Controls.Add(Me.bnAdd)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.bnrediscover)
        Me.Controls.Add(Me.bnSave)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbWorkgroups)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmDomainCfg2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Managed Domains and Workgroups"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents lbSelectedAD As System.Windows.Forms.ListBox
    Friend WithEvents lbSelectedNT4 As System.Windows.Forms.ListBox
    Friend WithEvents lbSelectedWG As System.Windows.Forms.ListBox
    Friend WithEvents bnAdd As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents bnrediscover As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbWorkgroups As System.Windows.Forms.ListBox
    Friend WithEvents bnSave As System.Windows.Forms.Button

End Class
