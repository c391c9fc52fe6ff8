' Dialog for browsing the shares and folders of one computer and picking a path. The constructor
' builds the tree: a root node for GLobals.FileStartDev and one child per share reported by
' W32Shares. Every node's Tag holds its full UNC path, built from its parent's Tag.
' Double-clicking a share or folder loads its subfolders and shows its path, which OK copies into
' GLobals.FileSelPath. A context-menu command adds a new folder node and creates the folder on
' disk when its label edit ends.
Imports System.IO
Public Class fileDirSelect

    Private NoShares As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Call FrmInit()  '   'initialize form
    End Sub

    ''' <summary>
    ''' FrmInit runs in the constructor, before the form is shown. The Cancel set there is therefore
    ''' repeated here, so the dialog closes as soon as it loads when no shares were found.
    ''' </summary>
    Private Sub fileDirSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If NoShares = True Then
            DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    ''' <summary>
    ''' Reloads the node's children each time, so a second double-click picks up folders created
    ''' since. If the folder cannot be listed, for example because access is denied, the node is
    ''' left with no children.
    ''' </summary>
    Private Sub ShowSubShares(ByVal TN As TreeNode)
        Dim dirs() As DirectoryInfo
        Dim dir As DirectoryInfo
        Dim di As DirectoryInfo
        Dim propitem As String = (TN.Tag)
        Dim TNode As TreeNode
        Dim path As String
        TN.Nodes.Clear()
        path = propitem
        di = New DirectoryInfo(path)

        Try
            dirs = di.GetDirectories
        Catch ex As Exception
            Exit Sub
        End Try

        For Each dir In dirs

            TNode = New TreeNode(dir.Name, 1, 2)
            TNode.ImageIndex = 1
            TNode.SelectedImageIndex = 2

            TN.Nodes.Add(TNode)
            TNode.Tag = path & "\" & dir.Name
        Next dir
        TN.Expand()

    End Sub
    Private Sub FrmInit()
        Dim PNode As System.Windows.Forms.TreeNode

        tv.Nodes.Clear()
        PNode = tv.Nodes.Add(GLobals.FileStartDev)
        PNode.ImageIndex = 0
        ' The root Tag "\\name" is the prefix every share Tag builds on, such as "\\srv\data".
        PNode.Tag = "\\" & GLobals.FileStartDev
        PNode = Nothing
        tv.Sorted = True

        Label1.Text = "Selected Path:"

        Call ShowInitialShares(tv.Nodes(0))

    End Sub
    Private Sub ShowInitialShares(ByVal TN As TreeNode)


        Dim NumShares As Integer

        Dim ctstr As String
        Dim ct As Integer
        Dim TNode As TreeNode
        Dim FHandle As W32Shares = New W32Shares


        NumShares = FHandle.GetMshares2(TN.Tag, -1)

        If NumShares = 0 Then
            MsgBox("No shares are available for " & TN.Tag & ".  Please select a different computer")
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            NoShares = True
            Exit Sub
        End If

        For ct = 0 To NumShares - 1

            If ctstr = "" Then
                ctstr = "Local"
            Else
                ctstr = ctstr
            End If

            TNode = TN.Nodes.Add(FHandle.GetShareName(ct))
            TNode.Tag = TN.Tag & "\" & TNode.Text
            TNode.ImageIndex = 1
            TNode.SelectedImageIndex = 1
            TNode = Nothing

        Next

    End Sub


    Private Sub Button1_Click _
     (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The path is taken from the label, so it is the last node double-clicked, not the current
        ' selection.
        GLobals.FileSelPath = lbSharePath.Text
        Me.DialogResult = DialogResult.OK
    End Sub


    Private Sub tv_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeExpand
        Dim ef As TreeNode

        ef = e.Node
        ef = Nothing
    End Sub

    Private Sub tv_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect

    End Sub

    Private Sub tv_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.DoubleClick

        ' The root is skipped because its Tag is only \\computer, not a share or folder path.
        If tv.SelectedNode.Parent Is Nothing Then
        Else
            Call ShowSubShares(tv.SelectedNode)
            lbSharePath.Text = tv.SelectedNode.Tag
        End If

    End Sub

    Private Sub Button2_Click _
        (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        GLobals.FileSelPath = ""
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

        If tv.SelectedNode Is Nothing Then
        Else

            Dim newfolder As String
            Dim newName As String
            Dim xx1 As Integer
            Try
                If tv.SelectedNode.Parent Is Nothing Then
                    MsgBox("Please select a folder or share to create the folder in")
                    Exit Sub
                End If
            Catch ex As Exception
                Exit Sub
            End Try

            Dim CurrentPath As String = tv.SelectedNode.Tag

            ' Picks the first name not already on disk: "New Folder", then "New Folder 1", "New
            ' Folder 2" and so on. Only the disk is checked, not nodes still being named.
            newName = "New Folder"
            xx1 = 1

            While IO.Directory.Exists(CurrentPath & "\" & newName) = True
                newName = "New Folder " & xx1.ToString
                xx1 = xx1 + 1
            End While
            newfolder = CurrentPath & "\" & newName
            Dim xx As TreeNode
            xx = tv.SelectedNode.Nodes.Add(newName)
            xx.ImageIndex = 1
            xx.Tag = newfolder
            xx.SelectedImageIndex = 1

            tv.SelectedNode = xx
            ' LabelEdit is switched on only here, so AfterLabelEdit fires only for new folders.
            ' Nothing is created on disk until the edit ends.
            tv.LabelEdit = True
            tv.SelectedNode.Expand()
            xx.EnsureVisible()
            xx.BeginEdit()
        End If
    End Sub

    Private Sub tv_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tv.AfterLabelEdit

        ' Label editing is switched back off so existing nodes cannot be renamed.
        tv.LabelEdit = False
        Dim newLabel As String = e.Label
        ' A cancelled edit gives a Nothing label; the proposed name is then kept and the folder is
        ' still created.
        If newLabel Is Nothing Then newLabel = tv.SelectedNode.Text
        tv.SelectedNode.Tag = tv.SelectedNode.Parent.Tag & "\" & newLabel
        Try
            ' CreateDirectory does not fail when the folder already exists, so typing an existing
            ' name just points the node at that folder. On any other failure the node is removed.
            IO.Directory.CreateDirectory(tv.SelectedNode.Tag)
        Catch ex As Exception
            MsgBox("The folder could not be created: " & ex.Message)
            e.CancelEdit = True
            e.Node.Remove()
        End Try
    End Sub
End Class
