Partial Class frLog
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
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents file_top As System.Windows.Forms.MenuItem
    Friend WithEvents refresh_file As System.Windows.Forms.MenuItem
    Friend WithEvents close_file As System.Windows.Forms.MenuItem
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.file_top = New System.Windows.Forms.MenuItem
        Me.refresh_file = New System.Windows.Forms.MenuItem
        Me.close_file = New System.Windows.Forms.MenuItem
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.file_top})
        '
        'file_top
        '
        Me.file_top.Index = 0
        Me.file_top.Text = "&File"
        Me.file_top.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.refresh_file, Me.close_file})
        '
        'refresh_file
        '
        Me.refresh_file.Index = 0
        Me.refresh_file.Text = "&Refresh"
        '
        'close_file
        '
        Me.close_file.Index = 1
        Me.close_file.Text = "&Close"
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(0, 0)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(592, 385)
        Me.ListBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.IntegralHeight = False
        '
        'frLog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(592, 385)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ListBox1})
        Me.Menu = Me.MainMenu1
        Me.Name = "frLog"
        Me.Text = "System Log"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
