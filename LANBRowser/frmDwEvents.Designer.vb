Partial Class frmDwEvents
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
    Friend WithEvents cDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents cStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents cDatex As System.Windows.Forms.ColumnHeader
    Friend WithEvents ctimex As System.Windows.Forms.ColumnHeader
    Friend WithEvents cSource As System.Windows.Forms.ColumnHeader
    Friend WithEvents cCat As System.Windows.Forms.ColumnHeader
    Friend WithEvents cEventID As System.Windows.Forms.ColumnHeader
    Friend WithEvents cTypex As System.Windows.Forms.ColumnHeader
    Friend WithEvents cUser As System.Windows.Forms.ColumnHeader
    Friend WithEvents ctextx As System.Windows.Forms.ColumnHeader
    Friend WithEvents Listview1 As System.Windows.Forms.ListView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDwEvents))
        Me.Listview1 = New System.Windows.Forms.ListView
        Me.cDevice = New System.Windows.Forms.ColumnHeader
        Me.cStatus = New System.Windows.Forms.ColumnHeader
        Me.cDatex = New System.Windows.Forms.ColumnHeader
        Me.ctimex = New System.Windows.Forms.ColumnHeader
        Me.cSource = New System.Windows.Forms.ColumnHeader
        Me.cCat = New System.Windows.Forms.ColumnHeader
        Me.cEventID = New System.Windows.Forms.ColumnHeader
        Me.cTypex = New System.Windows.Forms.ColumnHeader
        Me.cUser = New System.Windows.Forms.ColumnHeader
        Me.ctextx = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'Listview1
        '
        Me.Listview1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cDevice, Me.cStatus, Me.cDatex, Me.ctimex, Me.cSource, Me.cCat, Me.cEventID, Me.cTypex, Me.cUser, Me.ctextx})
        Me.Listview1.FullRowSelect = True
        Me.Listview1.Location = New System.Drawing.Point(8, 8)
        Me.Listview1.Name = "Listview1"
        Me.Listview1.Size = New System.Drawing.Size(664, 240)
        Me.Listview1.TabIndex = 19
        Me.Listview1.View = System.Windows.Forms.View.Details
        '
        'cDevice
        '
        Me.cDevice.Text = "Device"
        '
        'cStatus
        '
        Me.cStatus.Text = "Status"
        Me.cStatus.Width = 113
        '
        'cDatex
        '
        Me.cDatex.Text = "Date"
        '
        'ctimex
        '
        Me.ctimex.Text = "Time"
        '
        'cSource
        '
        Me.cSource.Text = "Source"
        '
        'cCat
        '
        Me.cCat.Text = "Catagory"
        '
        'cEventID
        '
        Me.cEventID.Text = "EventID"
        '
        'cTypex
        '
        Me.cTypex.Text = "Computer"
        '
        'cUser
        '
        Me.cUser.Text = "User"
        '
        'ctextx
        '
        Me.ctextx.Text = "Text"
        Me.ctextx.Width = 316
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "&Refresh"
        '
        'ListView2
        '
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10})
        Me.ListView2.FullRowSelect = True
        Me.ListView2.Location = New System.Drawing.Point(8, 8)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(664, 240)
        Me.ListView2.TabIndex = 20
        Me.ListView2.View = System.Windows.Forms.View.Details
        Me.ListView2.Visible = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Device"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Status"
        Me.ColumnHeader2.Width = 113
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Date"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Time"
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Source"
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Catagory"
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "EventID"
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Computer"
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "User"
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Text"
        Me.ColumnHeader10.Width = 316
        '
        'frmDwEvents
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(680, 273)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.Listview1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmDwEvents"
        Me.Text = "DevWatch Events"
        Me.ResumeLayout(False)

    End Sub

End Class
