Option Strict Off
Option Explicit On 
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> Partial Class frmServices
#Region "Windows Form Designer generated code "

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
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.clServDisplayName = New System.Windows.Forms.ColumnHeader
        Me.clServStatus = New System.Windows.Forms.ColumnHeader
        Me.clServStartup = New System.Windows.Forms.ColumnHeader
        Me.clAccount = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.bnStart = New System.Windows.Forms.Button
        Me.BnStop = New System.Windows.Forms.Button
        Me.bnRestart = New System.Windows.Forms.Button
        Me.bnPause = New System.Windows.Forms.Button
        Me.bnContinue = New System.Windows.Forms.Button
        Me.bnClose = New System.Windows.Forms.Button
        Me.bnDepend = New System.Windows.Forms.Button
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.sb = New System.Windows.Forms.StatusBarPanel
        Me.Button1 = New System.Windows.Forms.Button
        Me.bnInstall = New System.Windows.Forms.Button
        Me.bnDelete = New System.Windows.Forms.Button
        Me.bnhelp = New System.Windows.Forms.Button
        CType(Me.sb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clServDisplayName, Me.clServStatus, Me.clServStartup, Me.clAccount, Me.ColumnHeader1})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(8, 32)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(456, 360)
        Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView1.TabIndex = 0
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'clServDisplayName
        '
        Me.clServDisplayName.Text = "Service Name"
        Me.clServDisplayName.Width = 139
        '
        'clServStatus
        '
        Me.clServStatus.Text = "Status"
        Me.clServStatus.Width = 90
        '
        'clServStartup
        '
        Me.clServStartup.Text = "Startup"
        Me.clServStartup.Width = 103
        '
        'clAccount
        '
        Me.clAccount.Text = "Account"
        Me.clAccount.Width = 120
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Path"
        '
        'bnStart
        '
        Me.bnStart.Location = New System.Drawing.Point(480, 32)
        Me.bnStart.Name = "bnStart"
        Me.bnStart.Size = New System.Drawing.Size(88, 24)
        Me.bnStart.TabIndex = 1
        Me.bnStart.Text = "&Start"
        '
        'BnStop
        '
        Me.BnStop.Location = New System.Drawing.Point(480, 64)
        Me.BnStop.Name = "BnStop"
        Me.BnStop.Size = New System.Drawing.Size(88, 24)
        Me.BnStop.TabIndex = 2
        Me.BnStop.Text = "S&top"
        '
        'bnRestart
        '
        Me.bnRestart.Location = New System.Drawing.Point(480, 96)
        Me.bnRestart.Name = "bnRestart"
        Me.bnRestart.Size = New System.Drawing.Size(88, 24)
        Me.bnRestart.TabIndex = 3
        Me.bnRestart.Text = "&Restart"
        '
        'bnPause
        '
        Me.bnPause.Location = New System.Drawing.Point(480, 128)
        Me.bnPause.Name = "bnPause"
        Me.bnPause.Size = New System.Drawing.Size(88, 24)
        Me.bnPause.TabIndex = 4
        Me.bnPause.Text = "&Pause"
        '
        'bnContinue
        '
        Me.bnContinue.Location = New System.Drawing.Point(480, 160)
        Me.bnContinue.Name = "bnContinue"
        Me.bnContinue.Size = New System.Drawing.Size(88, 24)
        Me.bnContinue.TabIndex = 5
        Me.bnContinue.Text = "&Continue"
        '
        'bnClose
        '
        Me.bnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bnClose.Location = New System.Drawing.Point(480, 192)
        Me.bnClose.Name = "bnClose"
        Me.bnClose.Size = New System.Drawing.Size(88, 24)
        Me.bnClose.TabIndex = 6
        Me.bnClose.Text = "&Close"
        '
        'bnDepend
        '
        Me.bnDepend.Location = New System.Drawing.Point(480, 320)
        Me.bnDepend.Name = "bnDepend"
        Me.bnDepend.Size = New System.Drawing.Size(88, 24)
        Me.bnDepend.TabIndex = 7
        Me.bnDepend.Text = "&Dependencies"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 412)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sb})
        Me.StatusBar1.Size = New System.Drawing.Size(594, 22)
        Me.StatusBar1.TabIndex = 8
        '
        'sb
        '
        Me.sb.Text = "StatusBarPanel1"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(480, 288)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "Pr&operties"
        '
        'bnInstall
        '
        Me.bnInstall.Location = New System.Drawing.Point(480, 224)
        Me.bnInstall.Name = "bnInstall"
        Me.bnInstall.Size = New System.Drawing.Size(88, 24)
        Me.bnInstall.TabIndex = 10
        Me.bnInstall.Text = "&Install"
        '
        'bnDelete
        '
        Me.bnDelete.Location = New System.Drawing.Point(480, 256)
        Me.bnDelete.Name = "bnDelete"
        Me.bnDelete.Size = New System.Drawing.Size(88, 24)
        Me.bnDelete.TabIndex = 11
        Me.bnDelete.Text = "&Delete"
        '
        'bnhelp
        '
        Me.bnhelp.Location = New System.Drawing.Point(480, 352)
        Me.bnhelp.Name = "bnhelp"
        Me.bnhelp.Size = New System.Drawing.Size(88, 24)
        Me.bnhelp.TabIndex = 12
        Me.bnhelp.Text = "&Help"
        '
        'frmServices
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(594, 434)
        Me.ControlBox = False
        Me.Controls.Add(Me.bnhelp)
        Me.Controls.Add(Me.bnDelete)
        Me.Controls.Add(Me.bnInstall)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.bnDepend)
        Me.Controls.Add(Me.bnClose)
        Me.Controls.Add(Me.bnContinue)
        Me.Controls.Add(Me.bnPause)
        Me.Controls.Add(Me.bnRestart)
        Me.Controls.Add(Me.BnStop)
        Me.Controls.Add(Me.bnStart)
        Me.Controls.Add(Me.ListView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmServices"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Services"
        CType(Me.sb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As system.windows.forms.ListView
	Friend WithEvents bnStart As System.Windows.Forms.Button
	Friend WithEvents BnStop As System.Windows.Forms.Button
	Friend WithEvents bnRestart As System.Windows.Forms.Button
	Friend WithEvents bnPause As System.Windows.Forms.Button
	Friend WithEvents bnContinue As System.Windows.Forms.Button
	Friend WithEvents bnClose As System.Windows.Forms.Button
	Friend WithEvents bnDepend As System.Windows.Forms.Button
	Friend WithEvents clServDisplayName As System.Windows.Forms.ColumnHeader
	Friend WithEvents clServStatus As System.Windows.Forms.ColumnHeader
	Friend WithEvents clServStartup As System.Windows.Forms.ColumnHeader
    Friend WithEvents clAccount As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents sb As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents bnInstall As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents bnDelete As System.Windows.Forms.Button
    Friend WithEvents bnhelp As System.Windows.Forms.Button
#End Region
End Class
