' Dialog for choosing where a favorite is saved inside a Favorites folder under GLobals.DefDir,
' and for managing that folder tree on disk. The constructor builds a "My Favorites" root holding
' the first-level folders and files, and CheckFavs fills deeper folders only when they are
' expanded. A node's ImageIndex also marks its kind: 0 is the root, 1 and 2 are collapsed and
' expanded folders, and 7 is a favorite file. FixButtons and every handler branch on that value.
' Folder tags end with "\" and file tags are full paths. Create, rename, move and delete change
' the disk first, then record a command string in GLobals.FavChangeName and set GLobals.FavChange.
Imports System.IO
Public Class frmAddFavs
    ''' <summary>
    ''' Placeholder text added as the only child of a folder that has not been read yet, so the
    ''' TreeView draws an expander for it. CheckFavs clears it when the folder is expanded.
    ''' </summary>
    Dim DUMMY As String = "DUMMY"
    ''' <summary>
    ''' Set by the caller before the form loads. It is matched against first-level folder names to
    ''' preselect one, and bnOk_Click falls back to it when no node exists.
    ''' </summary>
    Public DefaultContainer As String
    Dim TVStart As Boolean = False

    Private DDIndex As Integer

    ''' <summary>
    ''' The tree is built here, before the Load event, so Form1_Load can search the root's children
    ''' for DefaultContainer.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        LoadTreeView()
    End Sub

    ''' <summary>
    ''' Adds one node per file in ThePath, using the full path as both text and tag. Doit passes the
    ''' folder's DUMMY child as tv, so these nodes sit under the placeholder and are dropped when
    ''' BeforeExpand clears the folder. DoEvents keeps the form responsive during long listings.
    ''' </summary>
    Private Sub GetFilesInDir(ByVal tv As TreeNode, ByVal ThePath As String)
        Dim Path As String
        Dim myFiles() As String = Directory.GetFiles(ThePath, "*.*")
        Dim Child As TreeNode
        For Each Path In myFiles
            Child = tv.Nodes.Add(Path)
            Child.Tag = Path
            Child.ImageIndex = 1
            Child.SelectedImageIndex = 1
            Child = Nothing
            Application.DoEvents()
        Next
    End Sub
    ''' <summary>
    ''' Builds the root and its first level. The Favorites directory is created first so
    ''' GetDirectories cannot fail on a first run. Subfolders are added with a DUMMY child for lazy
    ''' loading, then files are added with image 7. Any exception shows a message and leaves the
    ''' tree as far as it got.
    ''' </summary>
    Private Sub Doit()
        Try
            Dim ThePath As String = GLobals.DefDir & "Favorites\"
            If Not Directory.Exists(ThePath) Then
                Directory.CreateDirectory(ThePath)
            End If
            Dim i As Integer = 0

            Dim myFilesAndDirs() As String = Directory.GetDirectories(ThePath)
            Dim Nextdir As String
            Dim Files() As String
            Dim myFilefullname As String
            Dim myfile As String
            Dim toks() As String
            Dim toks1() As String

            Dim ParentNode As TreeNode = TreeView1.Nodes.Add("My Favorites")
            With ParentNode
                .Tag = ThePath
                .ImageIndex = 0
                .SelectedImageIndex = 0
            End With
            For Each Nextdir In myFilesAndDirs
                System.Windows.Forms.Application.DoEvents()
                ' Splits on both separators and keeps the last token as the label, so
                ' "...\Favorites\News" gives "News".
                toks = Nextdir.Split(CChar("\"), CChar("/"))
                Dim newChild As TreeNode = ParentNode.Nodes.Add(toks(toks.Length - 1))
                newChild.Nodes.Add(DUMMY)
                ' The trailing "\" lets NewFolder_favs_Click and bnOk_Click append a name directly
                ' to the tag.
                newChild.Tag = Nextdir & "\"
                newChild.ImageIndex = 1
                newChild.SelectedImageIndex = 1
                GetFilesInDir(newChild.FirstNode, Nextdir)
                newChild = Nothing
            Next
            ' The root has image 0, so BeforeExpand leaves its children alone and nothing is
            ' reloaded here.
            ParentNode.Expand()

            'Insert Files here
            Files = Directory.GetFiles(ThePath)

            For Each myFilefullname In Files
                toks = myFilefullname.Split(CChar("\"), CChar("/"))
                System.Windows.Forms.Application.DoEvents()

                Dim newChild As TreeNode = ParentNode.Nodes.Add(toks(toks.Length - 1))
                newChild.Tag = myFilefullname
                ' Image 7 is what FixButtons, AfterSelect, rename, delete and bnOk use to
                ' recognise a favorite file.
                newChild.ImageIndex = 7
                newChild.SelectedImageIndex = 7
                newChild = Nothing
            Next


            i = 0
        Catch e As Exception
            MsgBox("Error enumerating files in the favorites directory " & e.Message)
        End Try

    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim node As TreeNode
        Try
            ' Only the root's direct children are compared, case-insensitively. If DefaultContainer is
            ' Nothing, ToUpper throws and the catch leaves the selection unset.
            For Each node In Me.TreeView1.Nodes(0).Nodes
                If node.Text.ToUpper = Me.DefaultContainer.ToUpper Then
                    Me.TreeView1.SelectedNode = node
                    Exit For
                End If

            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Kept separate from the constructor so the tree load is a single call.
    ''' </summary>
    Private Sub LoadTreeView()
        Dim FavPath As String = GLobals.DefDir & "Favorites\"
        Doit()

    End Sub

    ''' <summary>
    ''' Toggles only ImageIndex between 1 and 2. SelectedImageIndex keeps whatever BeforeExpand last
    ''' set.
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
    ''' A folder with image 1 is marked expanded, its DUMMY child is removed, and its contents are
    ''' read from disk. A folder already at 2 flips back to 1 without reloading, so the next
    ''' expansion reads the disk again. The root (0) and files (7) are ignored.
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
    ''' Rebuilds Node's children from the directory in its tag: subfolders first (image 1, DUMMY
    ''' child, tag ending in "\"), then files (image 7, full-path tag). Rename, delete and label
    ''' edit reuse it to refresh a node after changing the disk. Errors name the folder in a message
    ''' box.
    ''' </summary>
    Private Sub CheckFavs(ByVal Node As TreeNode, ByVal Fname As String)

        Try
            Dim i As Integer

            Dim theNodePath As String = CStr(Node.Tag)
            Node.Nodes.Clear()
            ' A folder removed outside the program is recreated empty rather than failing the
            ' listing.
            If Not Directory.Exists(theNodePath) Then
                Directory.CreateDirectory(theNodePath)
            End If
            Dim ThePath As String = theNodePath & "\*.*"

            Dim myFilesAndDirs() As String
            Dim Files() As String

            Dim myfreturn As String
            Dim theDir As String
            Dim toks() As String
            Dim thefilediridx As String
            Dim theFileFullName As String


            Dim filedirname As String
            i = 0
            myFilesAndDirs = Directory.GetDirectories(theNodePath)
            For Each theDir In myFilesAndDirs
                i = i + 1
                toks = theDir.Split(CChar("\"), CChar("/"))
                thefilediridx = toks(toks.Length - 1)
                Dim newChild As TreeNode = Node.Nodes.Add(thefilediridx)
                newChild.ImageIndex = 1
                newChild.SelectedImageIndex = 1
                newChild.Tag = theDir & "\"
                ' Gives each subfolder an expander without reading its contents yet.
                newChild.Nodes.Add(DUMMY)
                newChild = Nothing
            Next
            i = 0
            Files = Directory.GetFiles(theNodePath)

            For Each myfreturn In Files
                toks = myfreturn.Split(CChar("\"), CChar("/"))
                filedirname = toks(toks.Length - 1)
                Dim newChild As TreeNode = Node.Nodes.Add(filedirname)
                newChild.ImageIndex = 7
                newChild.SelectedImageIndex = 7
                newChild.Tag = myfreturn
                newChild = Nothing
            Next
        Catch ex As Exception
            MsgBox("Error reading folder " & CStr(Node.Tag) & ".  " & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Updates the buttons for the new selection. Choosing a favorite copies its name into fName,
    ''' so pressing OK targets that file's path.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        TreeView1.SelectedNode = e.Node
        FixButtons()
        Select Case e.Node.ImageIndex
            Case 1
                If e.Node.IsExpanded = True Then
                    e.Node.ImageIndex = 2
                Else
                    e.Node.ImageIndex = 1
                End If

            Case 2
                If e.Node.IsExpanded = True Then
                    e.Node.ImageIndex = 2
                Else
                    e.Node.ImageIndex = 1
                End If

            Case 7
                fName.Text = e.Node.Text

        End Select

    End Sub


    ''' <summary>
    ''' The root may only receive new folders. Folders and files enable all four actions. Any other
    ''' image index leaves the buttons as they were.
    ''' </summary>
    Private Sub FixButtons()
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        Select Case TreeView1.SelectedNode.ImageIndex
            Case 0
                Newfolder_favs.Enabled = True
                delete_favs.Enabled = False
                rename_favs.Enabled = False
                move_favs.Enabled = False
            Case 1, 2
                Newfolder_favs.Enabled = True
                delete_favs.Enabled = True
                rename_favs.Enabled = True
                move_favs.Enabled = True
            Case 7
                Newfolder_favs.Enabled = True
                delete_favs.Enabled = True
                rename_favs.Enabled = True
                move_favs.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Label editing is allowed only below the root. With no selection, SelectedNode.Parent throws,
    ''' and the catch leaves LabelEdit unchanged.
    ''' </summary>
    Private Sub TreeView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.Click
        Try
            If Me.TreeView1.SelectedNode.Parent Is Nothing Then
                Me.TreeView1.LabelEdit = False
            Else
                Me.TreeView1.LabelEdit = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' InputBox returns an empty string on Cancel, so the Length check skips all work. The parent
    ''' directory is rebuilt from every token of the tag except the last. For example,
    ''' "C:\A\Favorites\Old\" is trimmed to "C:\A\Favorites\Old", which gives path
    ''' "C:\A\Favorites\". The source is then that path plus the node text.
    ''' </summary>
    Private Sub Rename_Favs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rename_favs.Click
        'use the basic input box and get the rename

        Dim thePath As String = CStr(TreeView1.SelectedNode.Tag)
        Dim theFilename As String = TreeView1.SelectedNode.Text
        Dim Newname As String = InputBox("Enter New Name")

        If Newname.Length > 0 Then
            Select Case Me.TreeView1.SelectedNode.ImageIndex
                Case 1, 2

                    ' A folder tag ends in "\". Without this trim the last token would be empty
                    ' and path would be the folder itself.
                    If Mid(thePath, thePath.Length, 1) = "\" Then thePath = Mid(thePath, 1, thePath.Length - 1)
                    Dim toks() As String
                    Dim path As String
                    Dim i As Integer
                    toks = thePath.Split(CChar("\"), CChar("/"))
                    For i = 0 To toks.Length - 2
                        path = path + toks(i) + "\"
                    Next

                    Try
                        Dim FromDir As String = path & theFilename
                        Dim ToDir As String = path & Newname
                        Directory.Move(FromDir, ToDir)
                        Me.TreeView1.SelectedNode.Text = Newname
                        TreeView1.SelectedNode.Tag = path & Newname & "\"
                        ' Re-reads the children so their tags point into the renamed folder.
                        If TreeView1.SelectedNode.IsExpanded Then CheckFavs(TreeView1.SelectedNode, "")
                        ' The log entry is the rename keyword followed by the old and new paths
                        ' separated by "|".
                        GLobals.FavChangeName = "DRENAME " & FromDir & "|" & ToDir

                        GLobals.FavChange = True
                    Catch ex As Exception
                        MsgBox("File rename failed:" & ex.Message)
                    End Try
                ' File tags have no trailing "\", so the tokens minus the last already give the
                ' containing directory.
                Case 7
                    Dim toks() As String
                    Dim path As String
                    Dim i As Integer
                    toks = thePath.Split(CChar("\"), CChar("/"))
                    For i = 0 To toks.Length - 2
                        path = path + toks(i) + "\"
                    Next
                    Try
                        Dim FromDir As String = path & theFilename
                        Dim ToDir As String = path & Newname
                        File.Move(FromDir, ToDir)

                        Me.TreeView1.SelectedNode.Text = Newname
                        TreeView1.SelectedNode.Tag = ToDir
                        GLobals.FavChangeName = "FRENAME " & FromDir & "|" & ToDir
                        GLobals.FavChange = True
                    Catch ex As Exception
                        MsgBox("File rename failed:" & ex.Message)
                    End Try
            End Select
            ' The tag is read again after the rename. If it names nothing on disk, a top-level
            ' node with the new name and that tag is added.
            thePath = CStr(TreeView1.SelectedNode.Tag)
            If Not Directory.Exists(thePath) AndAlso Not File.Exists(thePath) Then
                Try

                Catch ex As Exception
                    MsgBox("Error " & ex.Message & ".  Unable to Create Directory " & thePath & ".  You must follow file naming conventions")
                End Try


                Dim newFile As TreeNode = TreeView1.Nodes.Add(Newname)
                newFile.Text = Newname
                newFile.Tag = thePath
                newFile = Nothing
            End If
        End If


    End Sub

    ''' <summary>
    ''' The target is the selected folder, the parent of a selected file, or TopNode when nothing is
    ''' selected. Folder tags end with "\", so "...\Favorites\" plus "Work" gives
    ''' "...\Favorites\Work". An existing folder is reported and left untouched. Unexpected errors
    ''' are swallowed silently.
    ''' </summary>
    Private Sub NewFolder_favs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Newfolder_favs.Click
        Dim Newname As String
        Dim newFolder As TreeNode
        Dim CurDir As String
        Try
            If TreeView1.SelectedNode Is Nothing Then
                CurDir = CStr(TreeView1.TopNode.Tag)
                newFolder = TreeView1.TopNode
            Else
                newFolder = TreeView1.SelectedNode
                If newFolder.ImageIndex = 7 Then newFolder = newFolder.Parent
                CurDir = CStr(newFolder.Tag)
            End If
            Newname = InputBox("Enter Folder Name")
            If Newname Is Nothing Then
                Exit Sub
            End If

            If Newname.Length > 0 Then

                CurDir &= Newname

                If Not Directory.Exists(CurDir) Then
                    Try

                        Directory.CreateDirectory(CurDir)
                        Dim newChild As TreeNode = newFolder.Nodes.Add(Newname)
                        newChild.Text = Newname
                        newChild.SelectedImageIndex = 1
                        newChild.ImageIndex = 1
                        ' The trailing "\" matches the tag convention used by Doit and CheckFavs.
                        newChild.Tag = CurDir & "\"
                        newChild = Nothing
                        GLobals.FavChangeName = "NEWDIR " & CurDir
                        GLobals.FavChange = True
                    Catch ex As Exception
                        MsgBox("Error " & ex.Message & ".  Unable to Create Directory " & CurDir & ".  You must follow file naming conventions")
                    End Try
                Else
                    MsgBox(Newname & " already exists")

                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' WinForms passes a Nothing label when the edit is cancelled or the text is left unchanged,
    ''' and nothing is done then. Folders move to the parent tag plus the new label and the parent
    ''' is re-listed. Files are moved and only their tag is updated. Any exception, including a root
    ''' node without a Parent, cancels the edit so the label reverts.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit
        Dim UTag As String
        Dim UText As String
        Dim Uparent As String
        Dim Newname As String
        Dim newtag As String
        Try
            UTag = CStr(e.Node.Tag)
            UText = e.Node.Text
            Uparent = CStr(e.Node.Parent.Tag)

            Newname = e.Label

            If Newname Is Nothing Then Exit Sub

            Select Case e.Node.ImageIndex
                Case 1, 2
                    newtag = Uparent & Newname
                    If newtag <> UTag Then
                        Directory.Move(UTag, newtag)
                        e.Node.Tag = newtag
                        CheckFavs(e.Node.Parent, "")
                        MsgBox("Folder Renamed")
                    End If
                Case 7
                    If Uparent & "\" & Newname <> UTag Then

                        File.Move(UTag, Uparent & "\" & Newname)
                        e.Node.Tag = Uparent & "\" & Newname
                        MsgBox("File Renamed")
                    End If
            End Select

        Catch ex As Exception
            e.CancelEdit = True
            MsgBox("Error renaming folder")
        End Try

    End Sub

    Private Sub TreeView1_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.BeforeLabelEdit
        If e.Node.Parent Is Nothing Then
        End If

    End Sub

    ''' <summary>
    ''' Reads lines until one contains "SECTION=" in any case and returns the text from character 9
    ''' on. For example, "Section=Games" gives "Games". This assumes the key starts the line. It
    ''' returns "" when no such line exists or the file cannot be read.
    ''' </summary>
    Private Function GetTypeByFile(ByVal Thepath As String) As String
        'readfile header and return the section from it
        Try
            Dim ts As New IO.StreamReader(Thepath)
            Dim s As String
            Dim rdLine As String = String.Empty

            s = ts.ReadLine
            While Not s Is Nothing
                If InStr(s.ToUpper, "SECTION=") > 0 Then
                    rdLine = Mid$(s, 9, s.Length)
                    Exit While
                End If
                s = ts.ReadLine
            End While
            ts.Close()
            Return rdLine
        Catch ex As Exception
            Return ""

        End Try
    End Function

    ''' <summary>
    ''' Clearing SaveFaveName tells the caller that no favorite should be saved, and setting
    ''' DialogResult closes the modal form.
    ''' </summary>
    Private Sub bnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnClose.Click
        LANBmain.SaveFaveName = String.Empty
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Builds the save path: a selected file gives its own path so it is overwritten, and a folder
    ''' or root gives its tag plus the typed name. For example, "...\Favorites\" plus "site" gives
    ''' "...\Favorites\site". Only when no node exists at all does the path fall back to
    ''' DefDir\Favorites\DefaultContainer\name.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click
        If fName Is Nothing Then
            MsgBox("Please enter a name for this favorite")
        Else
            If fName.Text.Length = 0 Then MsgBox("Please enter a name for this favorite") : Exit Sub
            Dim SFname As String
            Dim Tnode As TreeNode

            If TreeView1.SelectedNode Is Nothing Then
                Tnode = TreeView1.TopNode
            Else
                Tnode = TreeView1.SelectedNode
            End If
            If Tnode IsNot Nothing Then
                If Tnode.ImageIndex = 7 Then

                    SFname = CStr(Tnode.Tag)

                Else
                    SFname = CStr(Tnode.Tag & fName.Text)

                End If
            Else
                SFname = GLobals.DefDir & "Favorites\" & DefaultContainer & "\" & fName.Text

            End If

            ' The caller reads this after the dialog returns OK.
            LANBmain.SaveFaveName = SFname

            DialogResult = Windows.Forms.DialogResult.OK
        End If


    End Sub
    Private Sub RemoveContents(ByVal path As String)
        For Each file As String In Directory.GetFiles(path)

        Next
    End Sub
    ''' <summary>
    ''' Parent.Tag throws for the root, and the outer catch reports it, although FixButtons already
    ''' disables Delete there. After confirmation, folders are deleted recursively, and the folder
    ''' log entry holds only the node text while the file entry holds the full path.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles delete_favs.Click
        Dim filetroot As String
        Dim tname As String
        Dim UParent As String
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        Try
            filetroot = CStr(TreeView1.SelectedNode.Tag)
            tname = TreeView1.SelectedNode.Text
            UParent = CStr(TreeView1.SelectedNode.Parent.Tag)


            Select Case Me.TreeView1.SelectedNode.ImageIndex
                Case 1, 2
                    If MsgBox("Delete Folder and contents", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                        Exit Sub
                    End If
                    RemoveContents(CStr(TreeView1.SelectedNode.Tag))
                    Directory.Delete(CStr(TreeView1.SelectedNode.Tag), True)
                    ' The parent is captured before Remove, because a removed node no longer
                    ' reports its parent and CheckFavs needs it to re-list the siblings.
                    Dim DelParent As TreeNode = TreeView1.SelectedNode.Parent
                    TreeView1.SelectedNode.Remove()
                    GLobals.FavChangeName = "DDELETE " & tname
                    GLobals.FavChange = True
                    Try

                        CheckFavs(DelParent, "")

                    Catch ex As Exception

                    End Try


                Case 7
                    If MsgBox("Delete favorite " & tname, MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub
                    Dim delfile As String = CStr(TreeView1.SelectedNode.Tag)
                    Try
                        File.Delete(delfile)
                        TreeView1.SelectedNode.Remove()
                        GLobals.FavChangeName = "FDELETE " & delfile
                        GLobals.FavChange = True
                    Catch ex As Exception
                        MsgBox("Error removing " & delfile)
                    End Try
            End Select
        Catch ex As Exception
            MsgBox("Error deleting item.  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' frmMoveTV leaves the destination in LANBmain.DestMoveTo, and the item's last path token is
    ''' appended to it directly, so the destination must end with a separator. A trailing "\" on the
    ''' tag identifies a folder, which is moved with Directory.Move. Anything else is moved as a
    ''' file. The moved node is removed, and the destination branch is not refreshed here.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles move_favs.Click
        Dim SaveMovePath As String
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        Dim FOM As New frmMoveTV
        If FOM.ShowDialog(Me) = DialogResult.OK Then
            SaveMovePath = Trim(CStr(TreeView1.SelectedNode.Tag))
            Dim DestPath As String = Trim(LANBmain.DestMoveTo)
            If Mid$(SaveMovePath, SaveMovePath.Length, 1) = "\" Then
                SaveMovePath = Mid$(SaveMovePath, 1, SaveMovePath.Length - 1)

                Try
                    Dim toks() As String
                    toks = SaveMovePath.Split(CChar("\"), CChar("/"))
                    ' For example, tag "...\Favorites\Old\" and destination "...\Favorites\Work\"
                    ' give "...\Favorites\Work\Old".
                    DestPath = DestPath & toks(toks.Length - 1)
                    Directory.Move(SaveMovePath, DestPath)
                    TreeView1.SelectedNode.Remove()
                    GLobals.FavChangeName = "DRENAME " & SaveMovePath & "|" & DestPath
                    GLobals.FavChange = True
                Catch ex As Exception
                    MsgBox("Move failed:" & ex.Message)
                End Try

            Else

                Dim toks() As String
                toks = SaveMovePath.Split(CChar("\"), CChar("/"))
                Dim frompath As String = DestPath & toks(toks.Length - 1)
                Try
                    File.Move(SaveMovePath, frompath)
                    GLobals.FavChangeName = "FRENAME " & SaveMovePath & "|" & frompath
                    GLobals.FavChange = True
                    TreeView1.SelectedNode.Remove()
                Catch ex As Exception
                    MsgBox("Move failed: " & ex.Message)
                End Try
            End If
        End If


    End Sub

    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click

    End Sub
End Class
