''' <summary>
''' Lets the user browse the shares of the computer named in GLobals.FileStartDev and pick an .EXE,
''' .BAT or .CMD file, whose path is left in FileSelPath. The constructor builds the root node and
''' lists its shares. Double-clicking a node fills its children from disk. Picking a matching file
''' enables Button1. MenuItem1 adds a folder node in label-edit mode, and AfterLabelEdit creates
''' that directory. NoShares is set during construction and read in Load.
''' </summary>
Public Class frmInstallSrv1
    Inherits System.Windows.Forms.Form
    Dim NoShares As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' FrmInit uses tv, Label1 and Button1, so it must run after InitializeComponent.
        FrmInit()
    End Sub

    Private Sub fileDirSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ShowInitialShares found no shares during construction; setting DialogResult here ends
        ' ShowDialog with Cancel.
        If NoShares Then
            Me.DialogResult = DialogResult.Cancel
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds TN's children from the folder path in its Tag: subfolders first (images 1/2, Tag =
    ''' full path), then matching files (image 3, Tag = full file path). Clearing first means a
    ''' repeated double-click refreshes the node instead of duplicating entries.
    ''' </summary>
    Private Sub ShowSubShares(ByVal TN As TreeNode)
        Dim DR As System.IO.DirectoryInfo
        Dim First As System.IO.DirectoryInfo
        Dim DirSearch As String
        Dim MySubDir() As System.IO.DirectoryInfo
        Dim Spath As String
        Dim TN1 As TreeNode
        Dim TN2 As TreeNode
        Dim Opath As String
        Dim AllFiles() As String
        Dim OneFile As String
        Dim FileParts() As String
        Dim FileName As String

        Opath = CStr(TN.Tag)
        TN.Nodes.Clear()

        Spath = Opath
        First = New System.IO.DirectoryInfo(Spath)
        Try
            ' If listing fails, for example for a file node's path or a denied share, the node is
            ' left with no children.
            MySubDir = First.GetDirectories
        Catch ex As Exception

            Exit Sub
        End Try
        For Each DR In MySubDir
            TN1 = New TreeNode(DR.Name, 1, 2)
            TN1.ImageIndex = 1
            TN1.SelectedImageIndex = 2
            TN.Nodes.Add(TN1)
            TN1.Tag = Spath & "\" & DR.Name

        Next

        ' With sorting off, later additions keep insertion order, so folders stay above files.
        tv.Sorted = False
        DirSearch = "*.*"
        AllFiles = System.IO.Directory.GetFiles(Spath, DirSearch)
        For Each OneFile In AllFiles
            FileName = OneFile

            ' The last backslash-separated part is the file name, e.g. "\\PC\C$\tools\run.cmd"
            ' gives "run.cmd", which matches ".CMD" after ToUpper.
            FileParts = FileName.Split("\"c)
            FileName = FileParts(FileParts.Length - 1)
            If FileName.ToUpper.EndsWith(".EXE") Or FileName.ToUpper.EndsWith(".BAT") Or FileName.ToUpper.EndsWith(".CMD") Then
                TN2 = New TreeNode(FileParts(FileParts.Length - 1))
                TN2.ImageIndex = 3
                TN2.SelectedImageIndex = 3
                TN.Nodes.Add(TN2)
                TN2.Tag = OneFile
            End If
        Next


        TN.Expand()

    End Sub


    Private Sub FrmInit()
        'Refresh list of shared directories
        Dim tempnode As TreeNode


        tv.Nodes.Clear()
        tempnode = tv.Nodes.Add(GLobals.FileStartDev)
        tempnode.ImageIndex = 0
        ' Child tags append "\" plus the share name to this UNC prefix, giving e.g. "\\PC\C$".
        tempnode.Tag = "\\" & GLobals.FileStartDev
        tempnode = Nothing
        tv.Sorted = True
        Label1.Text = "Selected Path:"
        Button1.Enabled = False

        ShowInitialShares(tv.Nodes.Item(0))
    End Sub

    Private Sub ShowInitialShares(ByVal TN As TreeNode)

        Dim SR As W32Shares
        Dim TemplbHOST As TreeNode

        Dim I As Integer
        Dim num As Integer
        Dim files As String
        Dim pre As String

        SR = New W32Shares()

        num = SR.GetMshares2(CStr(TN.Tag), -1)

        If num = 0 Then
            MsgBox("No shares are available for " & TN.Tag & ".  Please select a different computer")
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            NoShares = True
            Exit Sub
        Else
            ' Only two-character names with "$" as the second character get a node, e.g. "C$" is
            ' added while "ADMIN$" or "Data" is skipped.
            For I = 0 To num - 1
                If pre = "" Then
                    files = "Local"
                Else
                    files = pre
                End If
                'avail share names
                If SR.GetShareName(I).Length = 2 And InStr(SR.GetShareName(I), "$") = 2 Then
                    TemplbHOST = TN.Nodes.Add(SR.GetShareName(I))
                    TemplbHOST.Tag = TN.Tag & "\" & TemplbHOST.Text
                    TemplbHOST.ImageIndex = 1 : TemplbHOST.SelectedImageIndex = 1
                    TemplbHOST = Nothing
                End If
            Next I
        End If
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Button1 is enabled only while lbSharePath ends in .EXE, .BAT or .CMD, so this path names
        ' such a file.
        FileSelPath = lbSharePath.Text
        Me.DialogResult = DialogResult.OK

    End Sub


    Private Sub tv_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeExpand
        Dim TN As TreeNode
        TN = e.Node
        TN = Nothing
    End Sub


    Private Sub tv_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect


    End Sub

    Private Sub tv_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.DoubleClick

        ' The root computer node has no listable folder path, so it is ignored.
        If tv.SelectedNode.Parent Is Nothing Then
            Exit Sub
        End If
        ShowSubShares(tv.SelectedNode)

        ' Only file nodes change the label. After a folder double-click, the button state is
        ' recomputed from the label's previous text.
        If tv.SelectedNode.ImageIndex = 3 Then
            lbSharePath.Text = CStr(tv.SelectedNode.Tag)
        End If

        If lbSharePath.Text Is Nothing Then
            Exit Sub
        End If
        If lbSharePath.Text.ToUpper.EndsWith(".EXE") Or lbSharePath.Text.ToUpper.EndsWith(".BAT") Or lbSharePath.Text.ToUpper.EndsWith(".CMD") Then
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Cancelling clears any earlier selection so callers see an empty path.
        FileSelPath = ""
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim newName As String
        Dim nameCount As Integer
        Dim newPath As String
        Dim parentPath As String
        Dim newNode As TreeNode

        If tv.SelectedNode Is Nothing Then Exit Sub
        Try
            ' The root and file nodes cannot contain a new folder.
            If tv.SelectedNode.Parent Is Nothing OrElse tv.SelectedNode.ImageIndex = 3 Then
                MsgBox("Please select a folder or share to create the folder in")
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        parentPath = CStr(tv.SelectedNode.Tag)
        newName = "New Folder"

        nameCount = 1
        ' Tries "New Folder", then "New Folder 1", "New Folder 2" and so on. If the first two
        ' exist on disk, the loop ends on "New Folder 2".
        While System.IO.Directory.Exists(parentPath & "\" & newName)
            newName = "New Folder " & nameCount.ToString
            nameCount += 1
        End While

        newPath = parentPath & "\" & newName
        newNode = tv.SelectedNode.Nodes.Add(newName)
        newNode.ImageIndex = 1
        newNode.Tag = newPath
        newNode.SelectedImageIndex = 1

        tv.SelectedNode = newNode
        ' Editing is enabled only for this new node; AfterLabelEdit switches it off again.
        tv.LabelEdit = True
        tv.SelectedNode.Expand()
        newNode.EnsureVisible()
        newNode.BeginEdit()
    End Sub

    Private Sub tv_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tv.AfterLabelEdit
        tv.LabelEdit = False
        ' Label is Nothing when the text was left unchanged, so the Tag keeps the generated path.
        If e.Label IsNot Nothing Then
            tv.SelectedNode.Tag = CStr(tv.SelectedNode.Parent.Tag) & "\" & e.Label
        End If
        'Create the sub-directory
        Try
            ' The folder exists on disk only from here. If creation fails, the node is removed so
            ' the tree does not show a missing directory.
            System.IO.Directory.CreateDirectory(CStr(tv.SelectedNode.Tag))
        Catch ex As Exception
            MsgBox("The folder could not be created: " & ex.Message)
            e.CancelEdit = True
            e.Node.Remove()
        End Try
    End Sub

End Class
