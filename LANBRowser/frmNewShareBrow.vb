' Lets the user pick a folder on another computer's drive shares and hands the chosen path back
' through FileSelPath. The constructor builds the tree at once: the root node is FileStartDev, and
' its children are the shares returned by W32Shares. Each node's Tag holds the full path, so the
' root is "\\PC1", a share is "\\PC1\C$" and a subfolder is "\\PC1\C$\Temp". Double-clicking a
' node lists its subfolders. The context menu adds a new folder, which is created on disk once its
' label has been edited.
Option Strict Off
Option Explicit On
Partial Public Class frmNewShareBrow

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent because it fills tv and Label1, which must already exist.
        FrmInit()
        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Set during construction when no shares are found, so that Load can cancel the dialog.
    ''' </summary>
    Private NoShares As Boolean = False
    Private Sub fileDirSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting DialogResult on Load closes a modally shown form straight away, so the caller
        ' sees Cancel.
        If NoShares Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds TN's children from the folders under the path in its Tag, so repeated double-clicks
    ''' refresh rather than duplicate the list.
    ''' </summary>
    Private Sub ShowSubShares(ByVal TN As TreeNode)
        Dim SD As System.IO.DirectoryInfo
        Dim D As System.IO.DirectoryInfo
        Dim subdirs() As System.IO.DirectoryInfo
        Dim sPath As String
        'Clear out the treeview so that it looks pretty
        sPath = CStr(TN.Tag)
        TN.Nodes.Clear()
        D = New System.IO.DirectoryInfo(sPath)
        Try
            subdirs = D.GetDirectories()
        Catch ex As Exception
            ' An unreadable folder is left with no children rather than raising an error.
            Exit Sub 'May not have access to these shares
        End Try
        Dim TN2 As TreeNode
        For Each SD In subdirs
            'Get the Node created
            TN2 = New TreeNode(SD.Name, 1, 2)
            TN2.ImageIndex = 1
            TN2.SelectedImageIndex = 2
            TN.Nodes.Add(TN2)
            ' Each child path extends the parent's Tag, so the paths stay full UNC paths all the
            ' way down.
            TN2.Tag = sPath & "\" & SD.Name
        Next SD
        TN.Expand()
    End Sub
    Private Sub FrmInit()
        tv.Nodes.Clear()
        Dim TS As TreeNode
        TS = tv.Nodes.Add(FileStartDev)
        TS.ImageIndex = 0
        ' The "\\" prefix makes the root Tag a UNC computer path, which the share lookup and every
        ' child Tag build on.
        TS.Tag = "\\" & FileStartDev
        TS = Nothing
        tv.Sorted = True
        'Now the initial shares for this start device
        Label1.Text = "Selected Path:"
        ShowInitialShares(tv.Nodes(0))
    End Sub
    Private Sub ShowInitialShares(ByVal TN As TreeNode)
        Dim GetShares As New W32Shares
        Dim I, cnt As Int32
        Dim shName, ShPath As String
        ' Only the returned count is used here; the names are then fetched one by one with
        ' GetShareName.
        cnt = GetShares.GetMshares2(CType(TN.Tag, String), -1)
        If cnt = 0 Then
            MsgBox("No shares are available for " & TN.Tag & ".  Please select a different computer")
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            NoShares = True
            Exit Sub
        End If

        For I = 0 To cnt - 1
            If ShPath = "" Then
                ShPath = "Local"
            Else
                ShPath = ShPath
            End If
            shName = GetShares.GetShareName(CType(I, Int16))
            ' Keeps only two-character names whose second character is "$": for example "C$" is
            ' kept, while "Users" and "ADMIN$" are skipped.
            If Len(shName) = 2 And InStr(shName, "$") = 2 Then
                Dim TS As TreeNode
                TS = TN.Nodes.Add(GetShares.GetShareName(CType(I, Int16)))
                TS.Tag = TN.Tag & "\" & TS.Text
                TS.ImageIndex = 1
                TS.SelectedImageIndex = 1
                TS = Nothing
            End If
        Next
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        FileSelPath = lbSharePath.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub tv_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeExpand
        Dim TN As TreeNode = e.Node
        TN = Nothing
    End Sub

    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect

    End Sub

    Private Sub tv_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.DoubleClick
        ' The root is the computer, not a folder, so double-clicking it neither lists folders nor
        ' becomes a selectable path.
        If tv.SelectedNode.Parent Is Nothing Then
        Else
            ShowSubShares(tv.SelectedNode)
            lbSharePath.Text = CType(tv.SelectedNode.Tag, String)
            ' The OK button is enabled only after a share or folder has been chosen this way.
            Button1.Enabled = True
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        FileSelPath = ""
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ContextMenu1_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ' There is nothing to add to when no node is selected.
        If tv.SelectedNode Is Nothing Then
            Exit Sub
        End If
        Dim sName As String
        Dim sPath As String
        Dim X As Int32
        Dim TN As TreeNode
        Try
            If tv.SelectedNode.Parent Is Nothing Then
                MsgBox("Please select a folder or share to create the folder in")
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        sPath = CType(tv.SelectedNode.Tag, String)
        sName = "New Folder"
        X = 1
        ' Picks the first free name: "New Folder", then "New Folder 1", "New Folder 2", and so on.
        While System.IO.Directory.Exists(sPath & "\" & sName)
            sName = "New Folder " & X.ToString
            X = X + 1
        End While
        sPath = sPath & "\" & sName
        TN = tv.SelectedNode.Nodes.Add(sName)
        TN.ImageIndex = 1
        TN.Tag = sPath
        TN.SelectedImageIndex = 1
        tv.SelectedNode = TN
        ' Label editing is switched on only for this new node and switched off again in
        ' AfterLabelEdit.
        tv.LabelEdit = True
        tv.SelectedNode.Expand()
        TN.EnsureVisible()
        TN.BeginEdit()
    End Sub

    Private Sub tv_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tv.AfterLabelEdit
        ' e.Label is Nothing when the user leaves the name unchanged or cancels, so the default
        ' name is kept.
        tv.LabelEdit = False
        Dim sLabel As String = e.Label
        If sLabel Is Nothing Then sLabel = tv.SelectedNode.Text
        ' The Tag is rebuilt from the parent because the user may have renamed the node.
        tv.SelectedNode.Tag = CStr(tv.SelectedNode.Parent.Tag) & "\" & sLabel
        Try
            ' The folder exists only as a tree node until this call; a failure is reported but the
            ' node stays in the tree.
            System.IO.Directory.CreateDirectory(CType(tv.SelectedNode.Tag, String))
        Catch ex As Exception
            MsgBox("The folder could not be created: " & ex.Message)
        End Try
    End Sub
End Class
