' A form that lets the user browse local drives as a folder tree, list a chosen folder's files,
' and hand picked paths to whoever handles its events. The constructor installs a column sorter on
' fileView and fills the tree through FrmInit. Each folder level is read one step ahead, so nodes
' show expand glyphs before their contents are needed. Selecting a folder lists its files through
' ShowFiles. The context-menu commands raise AddDirs for the selected folder, while a cancel
' dialog runs on another thread and is coordinated through flags in GLobals, or raise AddFiles for
' each selected file followed by one UpdateFiles.
Partial Public Class frmSelfiles

    ''' <summary>
    ''' Raised with the selected folder's path from menu_adddir_Click.
    ''' </summary>
    Public Event AddDirs(ByVal ThePath As String)
    Public Event UpdateFiles()
    ''' <summary>
    ''' Raised once per selected file, with the full path stored in the item's Tag.
    ''' </summary>
    Public Event AddFiles(ByVal Thepath As String)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.LVwColumnsorter = New ListViewColumnSort1()
        ' Until a column header is clicked, Order stays None, so the sorter's Compare reports
        ' every pair of rows as equal.
        Me.fileView.ListViewItemSorter = Me.LVwColumnsorter
        ' Must come after InitializeComponent because it fills dirview.
        FrmInit()

    End Sub

    ''' <summary>
    ''' The folder most recently passed to ShowFiles.
    ''' </summary>
    Dim strDirectory As String
    'lv modification
    Private LVwColumnsorter As ListViewColumnSort1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TopMost = True
    End Sub

    ''' <summary>
    ''' The list is cleared before reading, so a folder that cannot be read ends up with an empty
    ''' list.
    ''' </summary>
    Public Sub ShowFiles(ByVal strDirectory As String)
        Me.strDirectory = strDirectory
        Me.fileView.Items.Clear()
        Dim fls As System.IO.FileInfo()
        Dim di As New System.IO.DirectoryInfo(strDirectory)
        Dim fi As System.IO.FileInfo

        Try
            ' GetFiles throws for an unreadable or unavailable folder, such as a denied folder or
            ' a drive that is not ready, and the method then returns with the list left empty.
            fls = di.GetFiles
        Catch
            Exit Sub
        End Try

        For Each fi In fls
            Dim lvwitem As ListViewItem = New ListViewItem(fi.Name)
            ' The extension is upper-cased, so "app.exe" and "APP.EXE" both get image 4, and every
            ' other file gets image 3.
            Dim strExt As String = System.IO.Path.GetExtension(fi.Name).ToUpper
            If strExt = ".EXE" Then
                lvwitem.ImageIndex = 4
            Else
                lvwitem.ImageIndex = 3
            End If
            ' "N0" adds group separators, for example 1234567 becomes "1,234,567", which Compare
            ' strips again before sorting by size.
            lvwitem.SubItems.Add(fi.Length.ToString("N0"))
            lvwitem.SubItems.Add(fi.LastWriteTime.ToString)

            ' Letters are always appended in the order A, H, R, S, so a hidden, read-only,
            ' archived file shows "AHR".
            Dim strAttr As String = ""
            If (fi.Attributes And IO.FileAttributes.Archive) <> 0 Then
                strAttr &= "A"
            End If

            If (fi.Attributes And IO.FileAttributes.Hidden) <> 0 Then
                strAttr += "H"
            End If

            If (fi.Attributes And IO.FileAttributes.ReadOnly) <> 0 Then
                strAttr += "R"
            End If

            If (fi.Attributes And IO.FileAttributes.System) <> 0 Then
                strAttr += "S"
            End If

            lvwitem.SubItems.Add(strAttr)
            ' The full path is kept here because only the name is displayed, and
            ' addfile_file_Click sends this value.
            lvwitem.Tag = fi.FullName

            Me.fileView.Items.Add(lvwitem)
        Next
    End Sub

    Public Sub FrmInit()
        Dim strDrives() As String
        Dim strDrive As String
        Dim tvNode As TreeNode


        ' Redraw is suspended while every drive and its first level of folders is added.
        dirview.BeginUpdate()
        dirview.Nodes.Clear()

        strDrives = System.IO.Directory.GetLogicalDrives()
        For Each strDrive In strDrives
            tvNode = New TreeNode(strDrive, 0, 0)
            dirview.Nodes.Add(tvNode)
            ' This loads the drive's direct subfolders so it can be expanded, and a drive that is
            ' not ready simply stays childless because AddDirectories catches the failure.
            AddDirectories(tvNode)
            ' Only the node whose text is exactly "C:\" is selected.
            If strDrive = "C:\" Then
                dirview.SelectedNode = tvNode
            End If
        Next
        dirview.EndUpdate()
    End Sub

    ''' <summary>
    ''' Replaces the node's children with its immediate subfolders, one level deep, and leaves the
    ''' node empty if the folder cannot be read.
    ''' </summary>
    Private Sub AddDirectories(ByVal tn As TreeNode)
        tn.Nodes.Clear()
        Dim di As System.IO.DirectoryInfo()
        ' FullPath joins node texts with the tree's separator, so a child "Windows" under the
        ' drive "C:\" yields "C:\\Windows", with a doubled backslash.
        Dim strDir As String = tn.FullPath
        Dim d As System.IO.DirectoryInfo
        Dim d2 As New System.IO.DirectoryInfo(strDir)

        Try
            di = d2.GetDirectories
        Catch ex As Exception
            Exit Sub
        End Try

        Dim tvNode As System.Windows.Forms.TreeNode

        For Each d In di
            ' Image 1 is shown normally and image 2 when the node is selected.
            tvNode = New TreeNode(d.Name, 1, 2)
            tn.Nodes.Add(tvNode)
        Next
    End Sub

    ''' <summary>
    ''' The expanding node's children already exist, so filling each child's own children here gives
    ''' them expand glyphs, and because AddDirectories clears first, every expansion reloads that
    ''' level from disk.
    ''' </summary>
    Private Sub dirview_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles dirview.BeforeExpand
        dirview.BeginUpdate()
        Dim tn As TreeNode
        For Each tn In e.Node.Nodes
            AddDirectories(tn)
        Next
        dirview.EndUpdate()
    End Sub

    Private Sub dirview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dirview.Click

    End Sub

    Private Sub dirview_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles dirview.AfterSelect
        dirview.SelectedNode = e.Node
        ' Every selection re-lists the files, including a repeat selection made from a
        ' right-click.
        Me.ShowFiles(e.Node.FullPath)
    End Sub

    Private Sub dirview_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dirview.MouseUp
        ' The shared menu is rebuilt on every mouse-up in the tree, whatever the button, to hold
        ' only the add-folder command.
        ContextMenu1.MenuItems.Clear()
        ContextMenu1.MenuItems.Add(menu_adddir.Text, New EventHandler(AddressOf menu_adddir_Click))
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right-click selects the node under the pointer so the menu acts on it, while a
            ' click on blank space keeps the current selection.
            Dim tn As TreeNode = dirview.GetNodeAt(e.X, e.Y)
            If Not tn Is Nothing Then
                dirview.SelectedNode = tn
            Else

            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on its own thread, resets both flags, and then blocks in ShowDialog until the dialog
    ''' closes.
    ''' </summary>
    Private Sub ShowCancelDlg()
        GLobals.CloseCancelAddFiles = False
        GLobals.CancelAddFiles = False

        Dim frm As New frmAddfileCancel
        frm.TopMost = True
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' The flags are reset, the dialog thread is started, and then CancelRunning is polled at most
    ''' 51 times, calling GLobals.Sleep(100) and pumping messages each time, so the add proceeds
    ''' even if the flag never becomes true.
    ''' </summary>
    Private Sub menu_adddir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menu_adddir.Click
        LANBRowser.GLobals.CancelAddFiles = False
        LANBRowser.GLobals.CloseCancelAddFiles = False
        LANBRowser.GLobals.CancelRunning = False
        Dim i As Integer
        Dim t As New System.Threading.Thread(AddressOf ShowCancelDlg)
        t.Start()
        i = 0
        While GLobals.CancelRunning = False
            GLobals.Sleep(100)
            i += 1
            If i > 50 Then Exit While
            Application.DoEvents()
        End While
        Me.Cursor = Cursors.WaitCursor
        If dirview.SelectedNode IsNot Nothing Then
            ' Collapses the doubled separator that FullPath produces below a drive, so
            ' "C:\\Windows" becomes "C:\Windows".
            Dim strPath As String = dirview.SelectedNode.FullPath.Replace("\\", "\")
            ' The handlers run synchronously on this thread while the wait cursor is shown.
            RaiseEvent AddDirs(strPath)
        End If
        ' Set only after every AddDirs handler has returned.
        GLobals.CloseCancelAddFiles = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub addfile_file_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles addfile_file.Click
        Dim i As Integer

        ' One event is raised per selected row, in index order.
        For Each i In fileView.SelectedIndices
            RaiseEvent AddFiles(fileView.Items.Item(i).Tag)
        Next
        ' Raised once after all AddFiles events, and also when no row is selected.
        RaiseEvent UpdateFiles()

    End Sub

    Private Sub exit_file_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles exit_file.Click


    End Sub

    Private Sub fileView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles fileView.SelectedIndexChanged

    End Sub

    Private Sub fileView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fileView.MouseUp
        ' With an empty list the menu is not rebuilt, so it keeps whatever items it last held.
        If fileView.Items.Count = 0 Then Exit Sub
        ContextMenu1.MenuItems.Clear()
        ContextMenu1.MenuItems.Add(addfile_file.Text, New EventHandler(AddressOf addfile_file_Click))
    End Sub

    ''' <summary>
    ''' Clicking the current sort column flips its direction, and clicking any other column starts
    ''' that column in ascending order.
    ''' </summary>
    Private Sub fileView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles fileView.ColumnClick

        ' Determine if clicked column is already the column that is 
        ' being sorted.
        If (e.Column = Me.LVwColumnsorter.SortColumn) Then
            ' Reverse the current sort direction for this column.
            If (Me.LVwColumnsorter.Order = SortOrder.Ascending) Then
                Me.LVwColumnsorter.Order = SortOrder.Descending
            Else
                Me.LVwColumnsorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to 
            ' ascending.
            Me.LVwColumnsorter.SortColumn = e.Column
            Me.LVwColumnsorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        Me.fileView.Sort()

    End Sub

    Private Sub dirview_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dirview.KeyUp

    End Sub
End Class


''' <summary>
''' Orders fileView rows by the column in SortColumn, in the direction given by Order.
''' </summary>
Public Class ListViewColumnSort1
    Implements System.Collections.IComparer

    ' Specifies the column to be sorted
    Private ColumnToSort As Integer
    ' Specifies the order in which to sort (i.e. 'Ascending').
    Private OrderOfSort As System.Windows.Forms.SortOrder
    ' Case insensitive comparer object
    Private ObjectCompare As System.Collections.CaseInsensitiveComparer

    ' Class constructor.  Initializes various elements
    Public Sub New()
        ' Initialize the column to '0'.
        ColumnToSort = 0
        ' Initialize the sort order to 'none'.
        OrderOfSort = System.Windows.Forms.SortOrder.None
        ' Initialize the CaseInsensitiveComparer object.
        ObjectCompare = New System.Collections.CaseInsensitiveComparer()
    End Sub


    ' This method is inherited from the IComparer interface.  It
    ' compares the two objects passed using a case insensitive 
    ' comparison.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
       Implements System.Collections.IComparer.Compare

        ' Columns 0 (name) and 3 (attributes) compare as case-insensitive text, column 1 compares
        ' as a number, and column 2 compares as a date, while any other column leaves the result
        ' at 0.
        Dim compareResult As Integer
        Dim listviewX As ListViewItem
        Dim listviewY As ListViewItem

        ' Cast the objects to be compared to ListViewItem objects
        listviewX = CType(x, ListViewItem)
        listviewY = CType(y, ListViewItem)
        Dim sx As String
        Dim sy As String
        ' Compare the two items
        Select Case ColumnToSort
            Case 1
                sx = listviewX.SubItems(ColumnToSort).Text
                sy = listviewY.SubItems(ColumnToSort).Text
                ' Group separators are removed because Val stops at the first comma, so "1,234"
                ' would read as 1 instead of 1234.
                If InStr(sx, ",") > 0 Then sx = sx.Replace(",", "")
                If InStr(sy, ",") > 0 Then sy = sy.Replace(",", "")
                ' Val returns Doubles, so sizes compare numerically and "900" sorts before
                ' "1,000".
                compareResult = ObjectCompare.Compare(Val(sx), Val(sy))
            Case 3, 0
                compareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Text, listviewY.SubItems(ColumnToSort).Text)
            Case 2
                ' Modified holds LastWriteTime.ToString from ShowFiles, so CDate reads it back in
                ' the same culture and the rows sort by time, not by text.
                compareResult = ObjectCompare.Compare(CDate(listviewX.SubItems(ColumnToSort).Text), CDate(listviewY.SubItems(ColumnToSort).Text))
        End Select
        ' Calculate correct return value based on object comparison
        If (OrderOfSort = System.Windows.Forms.SortOrder.Ascending) Then
            ' Ascending sort is selected, return normal result of compare operation
            Return compareResult
        ElseIf (OrderOfSort = System.Windows.Forms.SortOrder.Descending) Then
            ' Descending sort is selected, return negative result of compare operation
            Return (-compareResult)
        Else
            ' Return '0' to indicate they are equal
            Return 0
        End If

    End Function

    Public Property SortColumn() As Integer
        Set(ByVal Value As Integer)
            ColumnToSort = Value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property

    ''' <summary>
    ''' While this is None, Compare returns 0 for every pair of rows.
    ''' </summary>
    Public Property Order() As System.Windows.Forms.SortOrder
        Set(ByVal Value As System.Windows.Forms.SortOrder)
            OrderOfSort = Value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property


End Class
