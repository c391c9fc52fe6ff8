Partial Class frmAddFavs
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

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents rename_favs As System.Windows.Forms.Button
    Friend WithEvents bnHelp As System.Windows.Forms.Button
    Friend WithEvents Newfolder_favs As System.Windows.Forms.Button
    Friend WithEvents bnClose As System.Windows.Forms.Button
    Friend WithEvents bnOk As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents fName As System.Windows.Forms.TextBox
    Friend WithEvents delete_favs As System.Windows.Forms.Button
    Friend WithEvents move_favs As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddFavs))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.rename_favs = New System.Windows.Forms.Button
        Me.bnHelp = New System.Windows.Forms.Button
        Me.Newfolder_favs = New System.Windows.Forms.Button
        Me.bnClose = New System.Windows.Forms.Button
        Me.bnOk = New System.Windows.Forms.Button
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.fName = New System.Windows.Forms.TextBox
        Me.delete_favs = New System.Windows.Forms.Button
        Me.move_favs = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'rename_favs
        '
        Me.rename_favs.Location = New System.Drawing.Point(400, 244)
        Me.rename_favs.Name = "rename_favs"
        Me.rename_favs.Size = New System.Drawing.Size(80, 24)
        Me.rename_favs.TabIndex = 17
        Me.rename_favs.Text = "&Rename"
        '
        'bnHelp
        '
        Me.bnHelp.Location = New System.Drawing.Point(400, 312)
        Me.bnHelp.Name = "bnHelp"
        Me.bnHelp.Size = New System.Drawing.Size(80, 24)
        Me.bnHelp.TabIndex = 16
        Me.bnHelp.Text = "&Help"
        '
        'Newfolder_favs
        '
        Me.Newfolder_favs.Location = New System.Drawing.Point(400, 178)
        Me.Newfolder_favs.Name = "Newfolder_favs"
        Me.Newfolder_favs.Size = New System.Drawing.Size(80, 24)
        Me.Newfolder_favs.TabIndex = 15
        Me.Newfolder_favs.Text = "&New Folder"
        '
        'bnClose
        '
        Me.bnClose.Location = New System.Drawing.Point(400, 145)
        Me.bnClose.Name = "bnClose"
        Me.bnClose.Size = New System.Drawing.Size(80, 24)
        Me.bnClose.TabIndex = 14
        Me.bnClose.Text = "&Cancel"
        '
        'bnOk
        '
        Me.bnOk.Location = New System.Drawing.Point(400, 112)
        Me.bnOk.Name = "bnOk"
        Me.bnOk.Size = New System.Drawing.Size(80, 24)
        Me.bnOk.TabIndex = 13
        Me.bnOk.Text = "&Ok"
        '
        'TreeView1
        '
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.Location = New System.Drawing.Point(8, 96)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(376, 240)
        Me.TreeView1.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(224, 16)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "&Save In"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(224, 16)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "&Name of this favorite:"
        '
        'fName
        '
        Me.fName.Location = New System.Drawing.Point(8, 32)
        Me.fName.Name = "fName"
        Me.fName.Size = New System.Drawing.Size(368, 20)
        Me.fName.TabIndex = 9
        Me.fName.Text = ""
        '
        'delete_favs
        '
        Me.delete_favs.Location = New System.Drawing.Point(400, 211)
        Me.delete_favs.Name = "delete_favs"
        Me.delete_favs.Size = New System.Drawing.Size(80, 24)
        Me.delete_favs.TabIndex = 18
        Me.delete_favs.Text = "&Delete"
        '
        'move_favs
        '
        Me.move_favs.Location = New System.Drawing.Point(400, 280)
        Me.move_favs.Name = "move_favs"
        Me.move_favs.Size = New System.Drawing.Size(80, 24)
        Me.move_favs.TabIndex = 19
        Me.move_favs.Text = "&Move"
        '
        'frmAddFavs
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(488, 373)
        Me.Controls.Add(Me.move_favs)
        Me.Controls.Add(Me.delete_favs)
        Me.Controls.Add(Me.bnHelp)
        Me.Controls.Add(Me.Newfolder_favs)
        Me.Controls.Add(Me.bnClose)
        Me.Controls.Add(Me.bnOk)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.fName)
        Me.Controls.Add(Me.rename_favs)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmAddFavs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add to Favorites"
        Me.ResumeLayout(False)

    End Sub

End Class
