<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmCustom
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents file_top As System.Windows.Forms.MenuItem
    Friend WithEvents new_file As System.Windows.Forms.MenuItem
    Friend WithEvents edit_file As System.Windows.Forms.MenuItem
    Friend WithEvents select_file As System.Windows.Forms.MenuItem
    Friend WithEvents delete_file As System.Windows.Forms.MenuItem
    Friend WithEvents exit_file As System.Windows.Forms.MenuItem

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCustom))
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.file_top = New System.Windows.Forms.MenuItem
        Me.new_file = New System.Windows.Forms.MenuItem
        Me.edit_file = New System.Windows.Forms.MenuItem
        Me.select_file = New System.Windows.Forms.MenuItem
        Me.delete_file = New System.Windows.Forms.MenuItem
        Me.exit_file = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(8, 8)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(640, 392)
        Me.ListView1.TabIndex = 0
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Command to run"
        Me.ColumnHeader2.Width = 111
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Output File"
        Me.ColumnHeader3.Width = 99
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Evaluate"
        Me.ColumnHeader4.Width = 107
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Alert Text"
        Me.ColumnHeader5.Width = 300
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.file_top})
        '
        'file_top
        '
        Me.file_top.Index = 0
        Me.file_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.new_file, Me.edit_file, Me.select_file, Me.delete_file, Me.exit_file})
        Me.file_top.Text = "&File"
        '
        'new_file
        '
        Me.new_file.Index = 0
        Me.new_file.Text = "&New"
        '
        'edit_file
        '
        Me.edit_file.Index = 1
        Me.edit_file.Text = "&Edit"
        '
        'select_file
        '
        Me.select_file.Index = 2
        Me.select_file.Text = "&Select"
        '
        'delete_file
        '
        Me.delete_file.Index = 3
        Me.delete_file.Text = "&Delete"
        '
        'exit_file
        '
        Me.exit_file.Index = 4
        Me.exit_file.Text = "E&xit"
        '
        'frmCustom
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(656, 417)
        Me.Controls.Add(Me.ListView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "frmCustom"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Custom Entry"
        Me.ResumeLayout(False)

    End Sub

End Class
