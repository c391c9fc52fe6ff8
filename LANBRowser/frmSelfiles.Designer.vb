Partial Public Class frmSelfiles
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
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents fileView As System.Windows.Forms.ListView
    Friend WithEvents dirview As System.Windows.Forms.TreeView
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents exit_file As System.Windows.Forms.MenuItem
    Friend WithEvents addfile_file As System.Windows.Forms.MenuItem
    Friend WithEvents menu_adddir As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSelfiles))
        Me.dirview = New System.Windows.Forms.TreeView()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.fileView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.addfile_file = New System.Windows.Forms.MenuItem()
        Me.menu_adddir = New System.Windows.Forms.MenuItem()
        Me.exit_file = New System.Windows.Forms.MenuItem()
        Me.SuspendLayout()
        '
        'dirview
        '
        Me.dirview.ContextMenu = Me.ContextMenu1
        Me.dirview.Dock = System.Windows.Forms.DockStyle.Left
        Me.dirview.ImageList = Me.ImageList1
        Me.dirview.Location = New System.Drawing.Point(0, 0)
        Me.dirview.Name = "dirview"
        Me.dirview.Size = New System.Drawing.Size(200, 517)
        Me.dirview.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'fileView
        '
        Me.fileView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.fileView.ContextMenu = Me.ContextMenu1
        Me.fileView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fileView.Location = New System.Drawing.Point(200, 0)
        Me.fileView.Name = "fileView"
        Me.fileView.Size = New System.Drawing.Size(424, 517)
        Me.fileView.SmallImageList = Me.ImageList1
        Me.fileView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.fileView.TabIndex = 1
        Me.fileView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 113
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Size"
        Me.ColumnHeader2.Width = 110
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Modifiied"
        Me.ColumnHeader3.Width = 108
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Attributes"
        Me.ColumnHeader4.Width = 86
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(200, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(8, 517)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.addfile_file, Me.menu_adddir, Me.exit_file})
        Me.MenuItem1.Text = "&File"
        '
        'addfile_file
        '
        Me.addfile_file.Index = 0
        Me.addfile_file.Text = "&Add file(s)"
        '
        'menu_adddir
        '
        Me.menu_adddir.Index = 1
        Me.menu_adddir.Text = "&Add Directories"
        '
        'exit_file
        '
        Me.exit_file.Index = 2
        Me.exit_file.Text = "E&xit"
        '
        'frmSelfiles
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(624, 517)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.fileView)
        Me.Controls.Add(Me.dirview)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmSelfiles"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Files and folders to copy"
        Me.ResumeLayout(False)

    End Sub

End Class
