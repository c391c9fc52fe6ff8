Public Class EnumDomainTreesInDialog
    Public Event SendData(ByVal domaininfo As String, ByVal ou As String)
    Dim tv As TreeView
    Dim DUMMY As Object = "_DUMMY"
    ''' <summary>
    ''' The return value is always 0. Nodes are appended without clearing, so calling twice
    ''' duplicates every root.
    ''' </summary>
    Public Function EnumDomainsAndDirsInATreeView(ByRef tview As TreeView) As Integer
        tv = tview
        StartIt_New()


    End Function
    Private Sub StartIt_New()
        Dim mydomain As String

        Dim i As Integer
        Dim myerror As String

        Dim SubTreeViewnode As TreeNode
        Dim mynode As TreeNode

        For i = 0 To Win_WorkGroups.Count - 1
            mydomain = Win_WorkGroups(i).Name
            mynode = tv.Nodes.Add(mydomain)
            ' A placeholder child makes the TreeView show an expand button before real children
            ' are added.
            mynode.Nodes.Add(DUMMY)
            ' Tag holds the workgroup or domain name, the same as the node text.
            mynode.Tag = mynode.Text
            mynode.ImageIndex = 11
            mynode.SelectedImageIndex = 11
            mynode = Nothing
        Next i
        For i = 0 To NT_DomainList.Count - 1
            mydomain = NT_DomainList(i).Name
            SubTreeViewnode = tv.Nodes.Add(mydomain)
            SubTreeViewnode.Nodes.Add(DUMMY)
            SubTreeViewnode.Tag = SubTreeViewnode.Text
            SubTreeViewnode.ImageIndex = 11
            SubTreeViewnode.SelectedImageIndex = 11
            SubTreeViewnode = Nothing
        Next i

        Dim myadom As ADDevClass
        Dim mysubnode As TreeNode
        myadom = New ADDevClass
        For i = 0 To AD_DomainList.Count - 1
            ' AD domains are listed by fully qualified name and use image 0. Workgroups and NT
            ' domains use image 11.
            mysubnode = tv.Nodes.Add(myadom.GetDomainFQDN(AD_DomainList(i).Name))
            mysubnode.Nodes.Add(DUMMY)
            mysubnode.Tag = mysubnode.Text
            mysubnode.ImageIndex = 0
            mysubnode.SelectedImageIndex = 0
            mysubnode = Nothing
        Next


    End Sub


End Class
