' Shows the folders and favorite files kept under DefDir & "Favorites\" as a tree, and lets the
' user create, rename, delete, move, edit and run them. Each node's ImageIndex stands for its kind
' and state: 0 is the root, 1 a closed folder, 2 an open folder, and 7 a favorite file. Every
' handler branches on that value, and each node's Tag holds the full disk path. Folders are read
' lazily: Doit fills the first level, and BeforeExpand calls CheckFavs to reload a folder from
' disk each time it opens. Running a favorite reads its SECTION= line and calls
' LBFavs.GetFavorites, then registers and restarts a task, either with the favorite's own devices
' or with strings dropped onto it. The form restores its position and size from the registry on
' Load and saves them on Closing, and a 2-second timer polls the shared FavChange flag to reload
' the tree.
Imports System.IO

Public Class frmFavorits

    ''' <summary>
    ''' Placeholder text for the single child added under each unread folder, so the tree shows an
    ''' expand marker before the folder's contents are read. BeforeExpand and CheckFavs clear it
    ''' away.
    ''' </summary>
    Dim DUMMY As String = "DUMMY"
    Dim TVStart As Boolean = False
    Dim DDIndex As Integer
    ''' <summary>
    ''' Re-entry guard for Timer1_Tick. The refresh a tick starts runs Application.DoEvents, which
    ''' can dispatch another tick before the first one finishes.
    ''' </summary>
    Private Intimer As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call


        LoadTreeView()


    End Sub

    ''' <summary>
    ''' Adds one child under tv for each file in ThePath, using the full path as both text and Tag,
    ''' with image 1. Doit passes a folder's DUMMY placeholder as tv, so these nodes sit under the
    ''' placeholder until BeforeExpand clears the folder's children and CheckFavs rebuilds them with
    ''' bare file names.
    ''' </summary>
    Private Sub GetFilesInDir(ByVal tv As TreeNode, ByVal ThePath As String)
        Dim Thefile As String
        Dim T As TreeNode
        For Each Thefile In Directory.GetFiles(ThePath, "*.*")
            T = tv.Nodes.Add(Thefile)
            T.Tag = Thefile
            T.ImageIndex = 1
            T.SelectedImageIndex = 1
            T = Nothing
            ' Lets the UI repaint while a large folder is listed. It also allows other events,
            ' including timer ticks, to run in the middle of the loop.
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Builds the first level of the tree: a "My Favorites" root tagged with the favorites path,
    ''' one folder node per subfolder, then one image-7 node per file kept directly in the favorites
    ''' folder. Any failure is reported in a message box, and the nodes added so far stay in the
    ''' tree.
    ''' </summary>
    Private Sub Doit()
        Dim theindex As Integer
        Try
            ' DefDir must already end with a separator, because "Favorites\" is appended to it
            ' directly.
            Dim MainRoot As String = DefDir & "Favorites\"
            Dim RootNode As TreeNode
            Dim Strings() As String
            Dim Thedir As String
            Dim ThedirArr() As String
            Dim SubDir As String
            theindex = 0

            ' Creates the favorites folder on first use so that the GetDirectories and GetFiles
            ' calls below have a folder to read.
            If Directory.Exists(MainRoot) = False Then
                System.IO.Directory.CreateDirectory(MainRoot)
            End If

            Dim OutArr() As String = Directory.GetDirectories(MainRoot)
            Dim ii As Integer

            RootNode = TreeView1.Nodes.Add("My Favorites")

            With RootNode
                .Tag = MainRoot
                .ImageIndex = 0
                .SelectedImageIndex = 0
            End With

            For Each SubDir In OutArr
                Application.DoEvents()
                ' Takes the last path segment as the node text, splitting on either separator. For
                ' example, "C:\app\Favorites\Reports" gives "Reports".
                ThedirArr = SubDir.Split("\"c, "/"c)
                With RootNode.Nodes.Add(ThedirArr(ThedirArr.Length - 1))
                    .Nodes.Add(DUMMY)
                    .Tag = SubDir
                    .ImageIndex = 1
                    .SelectedImageIndex = 1
                    ' FirstNode here is the DUMMY placeholder added two lines above.
                    GetFilesInDir(.FirstNode, SubDir)
                End With

            Next
            ' The root has image 0, so BeforeExpand leaves it alone and its children are not
            ' reloaded.
            RootNode.Expand()
            ' Files at the top level get image 7, which is what lets run, edit and delete act on
            ' them.
            Strings = System.IO.Directory.GetFiles(MainRoot)
            For ii = 0 To Strings.Length - 1
                Thedir = Strings(ii)

                ThedirArr = Thedir.Split("\"c, "/"c)
                Application.DoEvents()
                With RootNode.Nodes.Add(ThedirArr(ThedirArr.Length - 1))
                    .Tag = Thedir
                    .ImageIndex = 7
                    .SelectedImageIndex = 7
                End With
            Next
            theindex = 0


        Catch ex As Exception
            MsgBox("Error " & ex.Message & ".  Unable to load favorites")
        End Try
    End Sub
    ''' <summary>
    ''' Adds the same folder nodes as Doit, but directly at the tree's top level with no root node,
    ''' and without creating the favorites folder first.
    ''' </summary>
    Private Sub Doito()
        Dim theindex As Integer
        Dim MainRoot As String = DefDir & "Favorites\"
        theindex = 0

        Dim OutArr() As String = Directory.GetDirectories(MainRoot)
        Dim Tmp() As String
        Dim SubDir As String
        For Each SubDir In OutArr
            Application.DoEvents()
            Tmp = SubDir.Split("\"c, "/"c)

            With TreeView1.Nodes.Add(Tmp(Tmp.Length - 1))
                .Nodes.Add(DUMMY)
                .Tag = SubDir
                .ImageIndex = 1
                .SelectedImageIndex = 1
                GetFilesInDir(.FirstNode, SubDir)
            End With

        Next
        theindex = 0
    End Sub
    ''' <summary>
    ''' Single entry point for filling the tree, used by the constructor and by Refreshit. Doit only
    ''' adds nodes, so callers must clear the tree first when reloading.
    ''' </summary>
    Private Sub LoadTreeView()
        Dim ThePath As String
        ThePath = GLobals.DefDir & "Favorites\"

        Doit()
    End Sub

    ''' <summary>
    ''' Writes the window position and size to the registry under the ffrm keys. It is skipped while
    ''' minimized, when Location does not hold a position worth restoring. A negative coordinate,
    ''' such as x = -8 for a maximized window, is stored as 100 for x or 200 for y.
    ''' </summary>
    Private Sub SetFormLocationAndSize()
        'same as below functions but no error trapping
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        Dim x, y As Integer
        Dim W As Integer
        Dim H As Integer

        x = Me.Location.X
        y = Me.Location.Y

        W = Me.Size.Width
        H = Me.Size.Height

        If x < 0 Then x = 100
        If y < 0 Then y = 200

        SetRegValue(AppRegParmPath, "ffrmx", (x).ToString)
        SetRegValue(AppRegParmPath, "ffrmy", (y).ToString)
        SetRegValue(AppRegParmPath, "ffrmW", (W).ToString)
        SetRegValue(AppRegParmPath, "ffrmH", (H).ToString)

    End Sub

    ''' <summary>
    ''' Restores what SetFormLocationAndSize stored. If any of the four keys is missing, the form
    ''' keeps its designer size and position. Val turns non-numeric text into 0.
    ''' </summary>
    Private Sub GetFormLocationAndSize()
        Dim tmp As Point
        Dim H, W As Integer
        Dim x, y, xs, ys As String
        Dim SS As Integer
        Dim SSy As Integer
        x = GLobals.GetRegSettings("ffrmx")
        y = GLobals.GetRegSettings("ffrmy")
        xs = GLobals.GetRegSettings("ffrmW")
        ys = GLobals.GetRegSettings("ffrmH")


        SS = SystemInformation.VirtualScreen.Width
        SSy = SystemInformation.VirtualScreen.Height
        If x Is Nothing Then Exit Sub
        If y Is Nothing Then Exit Sub
        If xs Is Nothing Then Exit Sub
        If ys Is Nothing Then Exit Sub

        Try
            ' Pulls back a window saved beyond the right edge of the virtual screen. With a screen
            ' 1920 wide and a stored x of 2500, x becomes 1720 and the width becomes 180. The y
            ' value and the height are used as stored.
            If Val(x) > SS Then
                xs = "180"
                x = (SS - 200).ToString
            End If
        Catch ex As Exception

        End Try

        tmp = New Point(CInt(Val(x)), CInt(Val(y)))
        W = CInt(Val(xs))
        H = CInt(Val(ys))
        Me.Location = tmp
        Me.Width = W
        Me.Height = H

    End Sub

    ''' <summary>
    ''' Restores the geometry first, then starts the 2-second poll of the shared favorites-change
    ''' flag.
    ''' </summary>
    Private Sub frmFavorits_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetFormLocationAndSize()
        Timer1.Interval = 2000
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Swaps a folder's ImageIndex between 1 and 2 on collapse. Only ImageIndex changes here, not
    ''' SelectedImageIndex.
    ''' </summary>
    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        Select Case e.Node.ImageIndex
            Case 1
                e.Node.ImageIndex = 2
            Case 2
                e.Node.ImageIndex = 1
        End Select
    End Sub
    ''' <summary>
    ''' A folder showing image 1 is reloaded from disk every time it opens: it is switched to image
    ''' 2, its children are dropped (placeholder included), and CheckFavs rebuilds them. Together
    ''' with BeforeCollapse, which turns 2 back into 1, each open after a close reads the disk
    ''' again.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        Select Case e.Node.ImageIndex
            Case 1
                e.Node.ImageIndex = 2
                e.Node.SelectedImageIndex = 2
                e.Node.Nodes.Clear()
                CheckFavs(e.Node, e.Node.Text)
            Case 2
                e.Node.ImageIndex = 1
                e.Node.SelectedImageIndex = 1

        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds Node's children from the folder named by Node.Tag: subfolders first (image 1, each
    ''' with a DUMMY child so it can open later), then files (image 7, file name as text, full path
    ''' as Tag). A missing folder is created, so a stale node ends up empty rather than throwing.
    ''' After delete, rename and new-folder actions, the affected node is resynced through this
    ''' method.
    ''' </summary>
    Private Sub CheckFavs(ByVal Node As TreeNode, ByVal Fname As String)
        Dim ThePath As String
        Dim F1 As String
        Dim fileArray() As String
        Dim fileFull As String
        Dim Theindex As Integer
        Dim Thedir As String

        ThePath = CType(Node.Tag, String)
        Node.Nodes.Clear()
        If Directory.Exists(ThePath) = False Then
            Directory.CreateDirectory(ThePath)
        End If
        fileFull = ThePath & "\*.*"
        Theindex = 0
        Dim OutArr() As String = Directory.GetDirectories(ThePath)
        Dim ThedirArr() As String

        For Each Thedir In OutArr
            Theindex = Theindex + 1
            ThedirArr = Thedir.Split("\"c, "/"c)
            With Node.Nodes.Add(ThedirArr(ThedirArr.Length - 1))
                .ImageIndex = 1
                .SelectedImageIndex = 1
                .Tag = Thedir
                .Nodes.Add(DUMMY)
            End With

        Next

        Theindex = 0
        fileArray = Directory.GetFiles(ThePath)
        For Each F1 In fileArray
            ' Strips the folder path and the separator after it, leaving the file name. File
            ' "C:\fav\A\q.txt" reads "q.txt".
            With Node.Nodes.Add(System.IO.Path.GetFileName(F1))
                .ImageIndex = 7
                .SelectedImageIndex = 7
                .Tag = F1
            End With
        Next
    End Sub

    ''' <summary>
    ''' Shows the selected node's text in the first status panel. A folder's ImageIndex is reset to
    ''' 2 if it is open and to 1 if it is closed.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

        TreeView1.SelectedNode = e.Node
        StatusBar1.Panels(0).Text = TreeView1.SelectedNode.Text

        Select Case e.Node.ImageIndex
            Case 1
                If e.Node.IsExpanded Then
                    e.Node.ImageIndex = 2
                Else
                    e.Node.ImageIndex = 1
                End If
            Case 2
                If e.Node.IsExpanded Then
                    e.Node.ImageIndex = 2
                Else
                    e.Node.ImageIndex = 1
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Keeps the tree 30 px narrower than the form and gives each status panel half the width. The
    ''' tree's height leaves a tenth of the form height below it. For example, a form 600 high with
    ''' the tree's top at 20 gives a height of 600 - 20 - 60 = 520. The &gt; 30 checks keep these
    ''' sizes from going negative on a tiny form.
    ''' </summary>
    Private Sub frmFavorits_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.Width > 30 Then
            TreeView1.Width = Me.Width - 30
            StatusBar1.Panels(0).Width = CInt(Me.Width / 2)
            StatusBar1.Panels(1).Width = CInt(Me.Width / 2)
        End If
        If Me.Height > 30 Then
            TreeView1.Height = CInt(Me.Height - TreeView1.Top - (Me.Height / 10))
        End If

    End Sub

    Private Sub TreeView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.Click
        Try

            ' Turns label editing off on every click, so AfterLabelEdit only runs when LabelEdit
            ' has been switched on elsewhere.
            TreeView1.LabelEdit = False
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Deletes the selected folder or favorite from disk, then rereads the parent through CheckFavs
    ''' so the tree matches the disk. Nodes without a parent (the root) are refused. Nodes whose
    ''' path no longer exists are left untouched.
    ''' </summary>
    Private Sub delete_favs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles delete_favs.Click
        Dim NewDir As String = CStr(TreeView1.SelectedNode.Tag)
        Dim Thenode As TreeNode

        If TreeView1.SelectedNode.Parent Is Nothing Then
            MsgBox("You can't delete top level folders")
            Exit Sub

        End If

        Try
            Select Case TreeView1.SelectedNode.ImageIndex
                Case 1, 2

                    If System.IO.Directory.Exists(CStr(TreeView1.SelectedNode.Tag)) = True Then
                        ' The True argument removes the folder together with everything in it.
                        System.IO.Directory.Delete(NewDir, True)
                        Thenode = TreeView1.SelectedNode.Parent
                        CheckFavs(Thenode, "")
                    End If
                Case 7
                    If System.IO.File.Exists(CStr(TreeView1.SelectedNode.Tag)) = True Then
                        System.IO.File.Delete(NewDir)
                        Thenode = TreeView1.SelectedNode.Parent
                        CheckFavs(Thenode, "")
                    End If

            End Select
            Exit Sub


        Catch ex As Exception
            MsgBox("Error " & ex.Message & ".  Unable to Create Directory " & NewDir & ".  You must follow file naming conventions")
        End Try

    End Sub

    ''' <summary>
    ''' Renames on disk by rebuilding the parent path from the Tag and moving parent\oldText to
    ''' parent\NewName. For example, Tag "C:\app\Favorites\Reports\daily" with text "daily" and the
    ''' new name "weekly" gives str1 "C:\app\Favorites\Reports\" and the target
    ''' "C:\app\Favorites\Reports\weekly". This relies on the node text matching the last segment of
    ''' its Tag, which holds for nodes built by Doit and CheckFavs. An empty answer, as from Cancel,
    ''' does nothing.
    ''' </summary>
    Private Sub Rename_Favs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rename_Favs.Click
        Dim str1 As String
        Dim NewDirs() As String
        Dim NewDir As String = CStr(TreeView1.SelectedNode.Tag)
        Dim OldDir As String = TreeView1.SelectedNode.Text
        Dim NewName As String

        NewName = InputBox("Enter New Name")

        If NewName.Length > 0 Then
            Select Case TreeView1.SelectedNode.ImageIndex
                Case 1, 2
                    Dim I As Integer
                    NewDirs = NewDir.Split("\"c, "/"c)
                    For I = 0 To NewDirs.Length - 2
                        ' str1 starts as Nothing, which & treats as an empty string. Each segment
                        ' except the last is appended with a trailing "\".
                        str1 = str1 & NewDirs(I) & "\"
                    Next
                    Try
                        Dim fdir As String = str1 & OldDir
                        Dim tdir As String = str1 & NewName
                        Directory.Move(fdir, tdir)
                        TreeView1.SelectedNode.Text = NewName
                        TreeView1.SelectedNode.Tag = str1 & NewName
                        ' An open folder is reread so that its children's Tags carry the new path.
                        ' A closed folder is reread anyway the next time it opens.
                        If TreeView1.SelectedNode.IsExpanded Then CheckFavs(TreeView1.SelectedNode, "")
                    Catch ex As Exception
                        MsgBox("File rename failed:" & ex.Message)
                        Exit Sub
                    End Try
                Case 7
                    Dim I As Integer
                    NewDirs = NewDir.Split("\"c, "/"c)
                    For I = 0 To NewDirs.Length - 2
                        str1 = str1 & NewDirs(I) & "\"
                    Next
                    Try
                        File.Move(str1 & OldDir, str1 & NewName)
                        TreeView1.SelectedNode.Text = NewName
                        TreeView1.SelectedNode.Tag = str1 & NewName
                    Catch ex As Exception
                        MsgBox("File rename failed:" & ex.Message)
                        Exit Sub
                    End Try


            End Select

        End If

    End Sub

    ''' <summary>
    ''' Creates a subfolder under the selected node's path, then rereads that node's children. A
    ''' name that already exists does nothing. The reread runs after any attempt to create the
    ''' folder, whether or not it succeeded.
    ''' </summary>
    Private Sub NewFolder_favs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewFolder_favs.Click
        Dim NewName As String
        Dim NewDir As String = CType(TreeView1.SelectedNode.Tag, String)
        NewName = InputBox("Enter Folder Name")
        If NewName.Length > 0 Then
            NewDir = NewDir & "\" & NewName
            If Directory.Exists(NewDir) = False Then
                Try
                    Directory.CreateDirectory(NewDir)
                Catch ex As Exception
                    MsgBox("Error " & ex.Message & ".  Unable to Create Directory " & NewDir & ".  You must follow file naming conventions")
                End Try

                CheckFavs(TreeView1.SelectedNode, "")

            End If
        End If
    End Sub

    Private Sub Favs_top_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles Favs_top.Select
        ' Until a node is selected (as after Refresh reloads the tree) no action on a node applies.
        Dim picked As Boolean = TreeView1.SelectedNode IsNot Nothing
        delete_favs.Enabled = picked
        Rename_Favs.Enabled = picked
        run_favs.Enabled = picked
        edit_favs.Enabled = picked
        move_favs.Enabled = picked
        NewFolder_favs.Enabled = picked
        If Not picked Then Exit Sub
        ' Narrows the choices by node kind. The root (0) allows only New Folder. A favorite (7)
        ' allows everything except New Folder. A folder (1 or 2) allows delete, rename, move and
        ' New Folder, but not run or edit.
        Select Case TreeView1.SelectedNode.ImageIndex
            Case 0
                delete_favs.Enabled = False
                Rename_Favs.Enabled = False
                run_favs.Enabled = False
                edit_favs.Enabled = False
                move_favs.Enabled = False
                NewFolder_favs.Enabled = True
            Case 7
                NewFolder_favs.Enabled = False
            Case 1, 2
                NewFolder_favs.Enabled = True
                edit_favs.Enabled = False
                run_favs.Enabled = False
        End Select
    End Sub

    ''' <summary>
    ''' For a folder, the new path is the parent's Tag + "\" + the typed label. When that differs
    ''' from the current Tag, the folder is moved on disk and the parent is reloaded. For a favorite
    ''' file, the code only compares the paths and shows a message.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit
        Dim MainTarget As String = CType(e.Node.Tag, String)
        Dim l1 As String = e.Node.Text()
        Dim l2 As String = CType(e.Node.Parent.Tag, String)
        Dim l3 As String = e.Label

        Select Case e.Node.ImageIndex
            Case 1, 2
                Dim NewDir As String = l2 & "\" & l3
                If NewDir = MainTarget Then

                Else
                    MsgBox("Folder Renamed")
                    e.Node.Tag = NewDir
                    System.IO.Directory.Move(MainTarget, CType(e.Node.Tag, String))
                    CheckFavs(e.Node.Parent, "")
                End If
            Case 7
                If l2 & "\" & l1 = MainTarget Then

                Else
                    MsgBox("File Renamed")
                End If
        End Select

    End Sub

    Private Sub TreeView1_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.BeforeLabelEdit
        If e.Node.Parent Is Nothing Then

        End If

    End Sub

    ''' <summary>
    ''' Runs only favorite files (image 7) that have a parent node. Before submitting, it waits for
    ''' GLobalCollection to empty, logging on each pass and calling Sleep(100) between checks. It
    ''' gives up on the 41st pass. It then submits the favorite through LoadAndCreateRefreShFile,
    ''' shows "Submitting" and then "Submitted" in the second status panel, and holds a wait cursor
    ''' for one second.
    ''' </summary>
    Private Sub RunFavorite()
        Dim M As String
        Dim tt As Integer
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        M = CStr(TreeView1.SelectedNode.Tag)
        If TreeView1.SelectedNode.Parent Is Nothing Then Exit Sub

        Try

            Select Case TreeView1.SelectedNode.ImageIndex
                Case 7
                    Try
                        If GLobalCollection.Count > 0 Then
                            Do
                                ' DoEvents keeps the window responsive during the wait, so other
                                ' UI events, including another run request, can be handled before
                                ' this one continues.
                                Application.DoEvents()
                                ZAddtolog("Waiting for resources to finish")
                                Sleep(100)

                                tt = tt + 1
                                If tt > 40 Then
                                    ZAddtolog("Unable to start process.   Please try again")
                                    Exit Sub
                                End If
                            Loop While GLobalCollection.Count > 0
                        End If


                    Catch ex As Exception
                        MsgBox("Error running favorite.  Please try again.")
                        ZAddtolog("Error running favorite.  Please try again " & ex.Message)
                        Exit Sub

                    End Try
                    StatusBar1.Panels(1).Text = "Submitting " & TreeView1.SelectedNode.Text
                    ' A favorite deleted outside the program since the tree was loaded is skipped
                    ' quietly, and the status text still reads "Submitted".
                    If File.Exists(CType(TreeView1.SelectedNode.Tag, String)) Then
                        LoadAndCreateRefreShFile(CType(TreeView1.SelectedNode.Tag, String))
                    End If
                    StatusBar1.Panels(1).Text = "Submitted " & TreeView1.SelectedNode.Text
                    Me.Cursor = Cursors.WaitCursor
                    System.Threading.Thread.Sleep(1000)

                    Me.Cursor = Cursors.Default
            End Select


        Catch ex As Exception
            MsgBox("Error " & ex.Message & ".  Unable to Create Directory " & M & ".  You must follow file naming conventions")
        End Try
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles run_favs.Click
        RunFavorite()
    End Sub

    ''' <summary>
    ''' Returns the rest of the first line containing "SECTION=" (matched in any case), taken from
    ''' character 9 onward. For example, "Section=Disk" gives "Disk". This assumes the key starts
    ''' the line: if it appears later, the text returned still begins at character 9. No matching
    ''' line, or a read error (which is logged), gives an empty string.
    ''' </summary>
    Private Function GetTypeByFile(ByVal Thepath As String) As String
        Dim sr As StreamReader
        Dim s1 As String
        Dim Theret As String = String.Empty
        Try

            sr = New StreamReader(Thepath)
            s1 = sr.ReadLine

            Do Until s1 Is Nothing
                If InStr(s1.ToUpper, "SECTION=") > 0 Then
                    Theret = Mid(s1, 9, s1.Length)
                    Exit Do
                End If
                s1 = sr.ReadLine
            Loop
            sr.Close()
            Return Theret
        Catch ex As Exception
            ZAddtolog("GetTypeByFile: Error " & ex.Message)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Same path as LoadAndCreateRefreShFile, except that the device list dropped onto the favorite
    ''' replaces the one read from the file. Devices must hold at least one entry, because its first
    ''' element names the task. This method has no error handling of its own.
    ''' </summary>
    Private Sub LoadAndCreateRefreShFile_Dragdrop(ByVal Thepath As String, ByVal Devices() As String)
        Dim X As New LBFavs
        Dim b As String = Thepath
        Dim c1() As String
        ' c3 is the favorite's file name, the last segment of its path.
        Dim c3 As String = b.Split("\"c, "/"c)(b.Split("\"c, "/"c).Length - 1)
        Dim tmpDevices() As String
        Dim TheRetSearch As GLobals.SearchParameters
        Dim taskname As String
        Dim ReportType As String = GetTypeByFile(Thepath)
        Dim tmp1 As String = Thepath
        Dim Id As Integer
        Dim path() As String = tmp1.Split("\"c, "/"c)
        ' Cuts the file name off the end and keeps the trailing separator. For example,
        ' "C:\fav\A\q.txt" becomes "C:\fav\A\".
        tmp1 = Mid(tmp1, 1, tmp1.Length - path(path.Length - 1).Length)
        If X.GetFavorites(ReportType, c3, TheRetSearch, tmpDevices, tmp1) = True Then
            ReDim tmpDevices(Devices.Length - 1)
            tmpDevices = Devices
            ' The task name is built from the report type and the first device, as in "Disk
            ' Query(hostA..".
            Id = AddtoTaskListLocal(ReportType & " Query(" & tmpDevices(0) & "..", ReportType)

            SetTaskSearchParms(Id, TheRetSearch)

            CreateRefreshFile(Id, ReportType, tmpDevices, TheRetSearch)
            SetTaskStatus(Id, TaskStatuses.ReStarting)
        End If

    End Sub
    ''' <summary>
    ''' Runs a favorite file. It reads the report type from the file's SECTION= line and asks
    ''' LBFavs.GetFavorites for the search parameters and devices stored under that file name and
    ''' folder. When that returns True, it adds a task, attaches the search parameters, creates the
    ''' refresh file, and marks the task ReStarting, in that order, all keyed by the new task Id.
    ''' Any exception is shown in a message box.
    ''' </summary>
    Private Sub LoadAndCreateRefreShFile(ByVal Thepath As String)
        Try
            Dim X As New LBFavs
            Dim b As String = Thepath
            Dim c1() As String
            Dim c3 As String = b.Split("\"c, "/"c)(b.Split("\"c, "/"c).Length - 1)
            Dim tmpDevices() As String
            Dim TheRetSearch As GLobals.SearchParameters
            Dim Id As Integer
            Dim ReportType As String = GetTypeByFile(Thepath)
            Dim tmp1 As String = Thepath
            Dim path() As String = tmp1.Split("\"c, "/"c)
            ' Leaves only the folder part with its trailing separator. For example,
            ' "C:\fav\A\q.txt" gives "C:\fav\A\".
            tmp1 = Mid(tmp1, 1, tmp1.Length - path(path.Length - 1).Length)
            If X.GetFavorites(ReportType, c3, TheRetSearch, tmpDevices, tmp1) = True Then
                Id = AddtoTaskListLocal(ReportType & " Query(" & tmpDevices(0) & "..", ReportType)
                SetTaskSearchParms(Id, TheRetSearch)

                CreateRefreshFile(Id, ReportType, tmpDevices, TheRetSearch)
                SetTaskStatus(Id, TaskStatuses.ReStarting)
            End If
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Every task started from this form is added with "NORMAL" as the third argument. The Id
    ''' returned is the key used by the later SetTask calls.
    ''' </summary>
    Private Function AddtoTaskListLocal(ByVal taskname As String, ByVal reptype As String) As Integer

        Return GLobals.AddtoTaskList(taskname, reptype, "NORMAL")

    End Function

    ''' <summary>
    ''' A right-click selects the node under the pointer and pops up a menu made from copies of the
    ''' main Favorites menu items. The copies keep the originals' Click handlers and their current
    ''' Enabled state. Which items are shown depends on the node's image.
    ''' </summary>
    Private Sub TreeView1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        Dim SelIndex As Integer
        Dim Lname As String
        Dim LImage As Integer
        Dim Menu1, Menu2 As MenuItem
        Dim tmpn As TreeNode

        Try


            If e.Button = Windows.Forms.MouseButtons.Right Then
                tmpn = TreeView1.GetNodeAt(e.X, e.Y)
                If tmpn Is Nothing Then
                    Exit Sub
                Else
                    TreeView1.SelectedNode = tmpn
                End If
                StatusBar1.Panels(0).Text = TreeView1.SelectedNode.Text
                SelIndex = TreeView1.SelectedNode.Index
                Lname = CType(TreeView1.SelectedNode.Tag, String)
                LImage = TreeView1.SelectedNode.ImageIndex
                ' Empties the popup each time so that clones from earlier right-clicks do not pile
                ' up.
                favpopup.MenuItems.Clear()
                'create copy of delete 

                Dim del1 As System.Windows.Forms.MenuItem
                Dim ren1 As System.Windows.Forms.MenuItem
                Dim new1 As System.Windows.Forms.MenuItem
                Dim run1 As System.Windows.Forms.MenuItem
                Dim edit1 As System.Windows.Forms.MenuItem
                Dim move1 As System.Windows.Forms.MenuItem


                del1 = delete_favs.CloneMenu
                ren1 = Rename_Favs.CloneMenu
                new1 = NewFolder_favs.CloneMenu
                run1 = run_favs.CloneMenu
                edit1 = edit_favs.CloneMenu
                move1 = move_favs.CloneMenu


                Select Case LImage

                    Case 0
                        favpopup.MenuItems.Add(new1)
                    Case 1, 2
                        favpopup.MenuItems.Add(del1)
                        favpopup.MenuItems.Add(ren1)
                        favpopup.MenuItems.Add(new1)
                        favpopup.MenuItems.Add(move1)
                    Case 7
                        ' A favorite file cannot hold a subfolder, so New Folder is greyed out in
                        ' its popup.
                        new1.Enabled = False
                        favpopup.MenuItems.Add(del1)
                        favpopup.MenuItems.Add(ren1)
                        favpopup.MenuItems.Add(new1)
                        favpopup.MenuItems.Add(move1)
                        favpopup.MenuItems.Add(run1)
                        favpopup.MenuItems.Add(edit1)

                End Select
                favpopup.Show(TreeView1, New Point(e.X, e.Y))

            End If
        Catch ex As Exception
            ZAddtolog("TreeView1:Mouseup - Unable to clone menu Favs_top")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Clears the tree and rebuilds it from disk. Doit reports its own errors, and any other error
    ''' during the reload is ignored.
    ''' </summary>
    Private Sub Refreshit()

        TreeView1.Nodes.Clear()
        Try
            LoadTreeView()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnrefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnrefresh.Click
        Refreshit()
    End Sub

    ''' <summary>
    ''' Double-clicking runs a favorite, but only when the selected node is a favorite file (image
    ''' 7).
    ''' </summary>
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        Try

            If TreeView1.SelectedNode Is Nothing Then Exit Sub
            If TreeView1.SelectedNode.ImageIndex = 7 Then
                RunFavorite()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only string-array data, such as a list of devices, is accepted, and it is treated as a copy.
    ''' </summary>
    Private Sub TreeView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragEnter
        If e.Data.GetDataPresent("System.String[]") Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' While dragging, selects the node under the pointer as feedback and opens closed folders so
    ''' that favorites inside can be reached. Over empty space targetNode is Nothing, and the
    ''' exception raised by reading its ImageIndex is swallowed.
    ''' </summary>
    Private Sub TreeView1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragOver
        Dim fpt As Point
        Dim targetNode As TreeNode
        Try
            ' Drag coordinates arrive in screen space and must be converted before GetNodeAt can
            ' use them.
            fpt = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))
            targetNode = CType(sender, TreeView).GetNodeAt(fpt)
            TreeView1.SelectedNode = targetNode
            Select Case targetNode.ImageIndex
                Case 7

                Case 1
                    targetNode.Expand()
                Case 2

            End Select

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A drop only acts when it lands on a favorite file. The dropped strings are copied into
    ''' AllDevices, and the favorite is run against them. For example, dropping {"hostA","hostB"}
    ''' onto q.txt starts a task named from q.txt's report type and "hostA".
    ''' </summary>
    Private Sub TreeView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragDrop
        Dim tmp1() As String
        Dim i As Integer
        Dim ii As Integer
        Dim targetNode As TreeNode
        Dim fpt As Point
        Dim Thedest As String
        Dim AllDevices() As String

        tmp1 = CType(e.Data.GetData("System.String[]"), String())
        fpt = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))
        targetNode = CType(sender, TreeView).GetNodeAt(fpt)

        If targetNode Is Nothing Then Exit Sub
        If targetNode.ImageIndex <> 7 Then Exit Sub
        Thedest = CStr(targetNode.Tag)

        For ii = 0 To tmp1.Length - 1
            ' Grows the array by one slot for each string, keeping the earlier entries.
            ReDim Preserve AllDevices(i)
            AllDevices(i) = tmp1(ii)
            i += 1

        Next
        LoadAndCreateRefreShFile_Dragdrop(Thedest, AllDevices)
        Exit Sub

    End Sub

    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown

    End Sub

    ''' <summary>
    ''' Opens the selected favorite file in Notepad. The path is wrapped in quotes so that paths
    ''' containing spaces stay a single argument.
    ''' </summary>
    Private Sub edit_favs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles edit_favs.Click
        Dim NewDir As String = CStr(TreeView1.SelectedNode.Tag)
        If TreeView1.SelectedNode.Parent Is Nothing Then Exit Sub
        Try
            Select Case TreeView1.SelectedNode.ImageIndex

                Case 7
                    If System.IO.File.Exists(CStr(TreeView1.SelectedNode.Tag)) = True Then
                        Dim theobj As Object = TreeView1.SelectedNode.Tag
                        Dim MYInfo As New ProcessStartInfo("notepad.exe")
                        MYInfo.WindowStyle = ProcessWindowStyle.Normal
                        MYInfo.Arguments = """" & CType(theobj, String) & """"
                        System.Diagnostics.Process.Start(MYInfo)
                    End If
            End Select
        Catch ex As Exception
            MsgBox("Error " & ex.Message & ".  Unable to Create Directory " & NewDir & ".  You must follow file naming conventions")
        End Try

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Moves the selected folder or file into the folder chosen in frmMoveTV, read from DestMoveTo
    ''' after the dialog closes with OK. The destination must end with a separator, because the
    ''' item's name is appended directly: "C:\fav\B\" + "daily" gives "C:\fav\B\daily". The node is
    ''' removed from its old place. The new location only shows it after that folder is reread or
    ''' the tree is refreshed.
    ''' </summary>
    Private Sub move_favs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles move_favs.Click
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        Dim Itype As Integer = TreeView1.SelectedNode.ImageIndex
        Dim X As New frmMoveTV
        If X.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim MainTarget As String = Trim(CType(TreeView1.SelectedNode.Tag, String))
            Dim goodTo As String = Trim(DestMoveTo)
            If Itype = 1 Or Itype = 2 Then

                Try
                    Dim tmp() As String = MainTarget.Split("\"c, "/"c)
                    goodTo = goodTo & tmp(tmp.Length - 1)
                    System.IO.Directory.Move(MainTarget, goodTo)
                    TreeView1.SelectedNode.Remove()
                Catch ex As Exception
                    MsgBox("Move failed:" & ex.Message)
                    Exit Sub
                End Try
            Else
                Dim tmp() As String = MainTarget.Split("\"c, "/"c)
                Dim nic As String = goodTo & tmp(tmp.Length - 1)
                Try
                    File.Move(MainTarget, nic)
                    TreeView1.SelectedNode.Remove()
                Catch ex As Exception
                    MsgBox("Move failed: " & ex.Message)
                    Exit Sub
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Saves the window geometry whenever the form closes, for GetFormLocationAndSize to use on the
    ''' next Load.
    ''' </summary>
    Private Sub frmFavorits_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        SetFormLocationAndSize()

    End Sub

    Private Sub mnauto_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Favs_top_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Favs_top.Click

    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Help.ShowHelp(Me, Helpfile, "Favorites.htm")
    End Sub

    ''' <summary>
    ''' Climbs from the first visible node through Parent links to the top-level node that contains
    ''' it.
    ''' </summary>
    Private Function FindNode(ByVal n As String) As TreeNode
        Dim RootNode As TreeNode
        Dim thenode As TreeNode

        'find top tree node 
        RootNode = TreeView1.TopNode
        Do
            If RootNode.Parent Is Nothing Then
                Exit Do
            Else
                RootNode = RootNode.Parent
            End If
        Loop
        thenode = RootNode
        Dim TheTag As String = CType(thenode.Tag, String)
    End Function

    ''' <summary>
    ''' Reloads the whole tree, then splits the change message at its first space into a command
    ''' word and an argument. For example, "FMOVE C:\x" gives X = 6, tt "FMOVE" and tt1 "C:\x". A
    ''' message with no space, or with a space in position 1 or 2, stops after the reload.
    ''' </summary>
    Private Sub MakeFavChange(ByVal b As String)
        Dim theStr As String = b
        Dim X As Integer
        Dim tt, tt1 As String

        Refreshit()
        X = InStr(theStr, " ")

        Try
            If X < 3 Then Exit Sub

            tt = Mid(theStr, 1, X - 1)
            tt1 = Mid(theStr, X + 1, theStr.Length)
            tt1 = Trim(tt1)
            tt = Trim(tt)
            Select Case tt.ToUpper
                Case "FILE"

                Case "DRENAME", "FRENAME", "NEWDIR", "DDELETE", "FDELETE", "DMOVE", "FMOVE"

            End Select
        Catch ex As Exception
            MsgBox("Favorites Change error " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Every 2 seconds, checks the shared FavChange flag. When it is set, the named change is
    ''' applied, and only then are FavChangeName and FavChange cleared.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Intimer = True Then Exit Sub

        Intimer = True

        If FavChange = True Then
            MakeFavChange(FavChangeName)
            FavChangeName = String.Empty
            FavChange = False
        End If

        Intimer = False
    End Sub

End Class
