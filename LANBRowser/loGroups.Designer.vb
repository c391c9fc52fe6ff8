Option Strict Off
Option Explicit On
Partial Class loGroups
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Button2 As System.Windows.Forms.Button
	Friend WithEvents ListView1 As System.Windows.Forms.ListView
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents lbdevname As System.Windows.Forms.Label
	Friend WithEvents lbgroupname As System.Windows.Forms.Label
	Friend WithEvents bnOk As System.Windows.Forms.Button
	Friend WithEvents bnCancel As System.Windows.Forms.Button
	Friend WithEvents tbcomment As System.Windows.Forms.TextBox
	Friend WithEvents Button3 As System.Windows.Forms.Button
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(loGroups))
		Me.Button1 = New System.Windows.Forms.Button
		Me.Button2 = New System.Windows.Forms.Button
		Me.ListView1 = New System.Windows.Forms.ListView
		Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.lbdevname = New System.Windows.Forms.Label
		Me.lbgroupname = New System.Windows.Forms.Label
		Me.tbcomment = New System.Windows.Forms.TextBox
		Me.bnOk = New System.Windows.Forms.Button
		Me.bnCancel = New System.Windows.Forms.Button
		Me.Button3 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(32, 232)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(80, 24)
		Me.Button1.TabIndex = 0
		Me.Button1.Text = "&Add"
		'
		'Button2
		'
		Me.Button2.Location = New System.Drawing.Point(128, 232)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(80, 24)
		Me.Button2.TabIndex = 1
		Me.Button2.Text = "&Remove"
		'
		'ListView1
		'
		Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
		Me.ListView1.Location = New System.Drawing.Point(16, 88)
		Me.ListView1.Name = "ListView1"
		Me.ListView1.Size = New System.Drawing.Size(472, 128)
		Me.ListView1.SmallImageList = Me.ImageList1
		Me.ListView1.TabIndex = 2
		Me.ListView1.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader1
		'
		Me.ColumnHeader1.Text = "Name"
		Me.ColumnHeader1.Width = 467
		'
		'ImageList1
		'
		Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(16, 40)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(96, 16)
		Me.Label1.TabIndex = 3
		Me.Label1.Text = "Group Name:"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(16, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(96, 16)
		Me.Label2.TabIndex = 4
		Me.Label2.Text = "Device:"
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(16, 64)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(96, 16)
		Me.Label3.TabIndex = 5
		Me.Label3.Text = "Comment:"
		'
		'lbdevname
		'
		Me.lbdevname.Location = New System.Drawing.Point(120, 16)
		Me.lbdevname.Name = "lbdevname"
		Me.lbdevname.Size = New System.Drawing.Size(328, 16)
		Me.lbdevname.TabIndex = 6
		'
		'lbgroupname
		'
		Me.lbgroupname.Location = New System.Drawing.Point(120, 40)
		Me.lbgroupname.Name = "lbgroupname"
		Me.lbgroupname.Size = New System.Drawing.Size(336, 16)
		Me.lbgroupname.TabIndex = 7
		'
		'tbcomment
		'
		Me.tbcomment.Location = New System.Drawing.Point(115, 60)
		Me.tbcomment.Name = "tbcomment"
		Me.tbcomment.Size = New System.Drawing.Size(360, 20)
		Me.tbcomment.TabIndex = 8
		Me.tbcomment.Text = ""
		'
		'bnOk
		'
		Me.bnOk.Location = New System.Drawing.Point(328, 280)
		Me.bnOk.Name = "bnOk"
		Me.bnOk.Size = New System.Drawing.Size(72, 24)
		Me.bnOk.TabIndex = 9
		Me.bnOk.Text = "&Ok"
		'
		'bnCancel
		'
		Me.bnCancel.Location = New System.Drawing.Point(424, 280)
		Me.bnCancel.Name = "bnCancel"
		Me.bnCancel.Size = New System.Drawing.Size(72, 24)
		Me.bnCancel.TabIndex = 10
		Me.bnCancel.Text = "&Cancel"
		'
		'Button3
		'
		Me.Button3.Location = New System.Drawing.Point(224, 280)
		Me.Button3.Name = "Button3"
		Me.Button3.Size = New System.Drawing.Size(72, 24)
		Me.Button3.TabIndex = 11
		Me.Button3.Text = "&Refresh"
		'
		'loGroups
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(520, 322)
		Me.ControlBox = False
		Me.Controls.Add(Me.Button3)
		Me.Controls.Add(Me.bnCancel)
		Me.Controls.Add(Me.bnOk)
		Me.Controls.Add(Me.tbcomment)
		Me.Controls.Add(Me.lbgroupname)
		Me.Controls.Add(Me.lbdevname)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.ListView1)
		Me.Controls.Add(Me.Button2)
		Me.Controls.Add(Me.Button1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.MaximizeBox = False
		Me.Name = "loGroups"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Group Properties"
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
