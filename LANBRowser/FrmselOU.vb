' Lets the user pick an Active Directory location from a tree and hands its distinguished name
' back through Browsetarget. The constructor builds one root node from the current Browsetarget
' text and tags it with the domain's default naming context. Every node keeps its LDAP path,
' without the prefix, in Tag, and has a placeholder child so it can be expanded. Expanding a node
' clears its children and reloads the container-type children from the directory. Selecting a node
' copies its Tag into Label1, and the OK button returns that label text unless it holds an error
' string from GetDomainFQDN.
Imports System.DirectoryServices
Public Class FrmselOU
    Dim DUMMY As String = "working.."

    Public Sub New()
        InitializeComponent()
        FrmInit()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Runs from the constructor, so Browsetarget must already hold the domain name before the form
    ''' is created; the root Tag is whatever GetDomainFQDN returns, including its error text.
    ''' </summary>
    Private Sub FrmInit()
        tv.Nodes.Clear()
        Dim tn As TreeNode
        tn = tv.Nodes.Add(Browsetarget)
        ' The placeholder child makes the tree draw an expand glyph; tv_BeforeExpand removes it
        ' and loads the real children.
        tn.Nodes.Add(DUMMY)
        tn.Tag = GetDomainFQDN(tn.Text)
        tn.ImageIndex = 0
        tn.SelectedImageIndex = 0
        tn = Nothing
    End Sub

    Public Function GetDomainFQDN(ByVal s) As String
        ' Errors are suppressed, so each step tests Err.Number instead of catching exceptions.
        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor
        Dim DefaultNC
        Dim mydom As ActiveDs.IADs
        Dim Str As String
        Str = "LDAP://" & s
        mydom = CType(GetObject(Str & "/rootDSE"), ActiveDs.IADs)

        If Err.Number <> 0 Then
            GetDomainFQDN = "GTDFQDN01 Error Connecting to RootDSE"
            Exit Function
        End If
        DefaultNC = mydom.Get("defaultNamingContext")
        If Err.Number <> 0 Then
            GetDomainFQDN = "GTDFQDN01 Error getting DefaultNamingContext"
            Exit Function
        End If
        GetDomainFQDN = DefaultNC

    End Function

    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        Label1.Text = tv.SelectedNode.Tag
    End Sub
  
    Private Sub tv_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeExpand
        ' Image 1 is the closed folder and 2 the open one; tv_AfterCollapse sets an open folder
        ' back to 1.
        Select Case e.Node.ImageIndex
            Case 1 ' closed
                e.Node.ImageIndex = 2
                e.Node.SelectedImageIndex = 2
            Case 2 'open
                e.Node.ImageIndex = 1
                e.Node.SelectedImageIndex = 1
        End Select
        Try
            ' Children are rebuilt on every expand, so the tree reflects the directory at that
            ' moment and the placeholder is dropped.
            e.Node.Nodes.Clear()
            GetSubFolders(e.Node)

        Catch ex As Exception
            MessageBox.Show(ex.ToString, Me.Text)

        End Try

    End Sub

    Private Sub tv_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterCollapse
        If e.Node.ImageIndex = 2 Then
            e.Node.ImageIndex = 1
            e.Node.SelectedImageIndex = 1
        End If
    End Sub

    Private Sub GetSubFolders(ByVal nod As TreeNode)
        Dim deSub As DirectoryEntry = Nothing
        Dim CurNode As String
        Dim ctnr As Boolean = True
        Dim de As DirectoryEntry
        Try
            ' A Tag beginning with "DC=" marks the domain root node; any other node is bound from
            ' its stored path unless its image is 11, in which case nothing is loaded.
            If InStr(nod.Tag, "DC=") = 1 Then
                Dim ldapName As String = ("LDAP://" & nod.Tag)
                deSub = New DirectoryEntry(ldapName)
            Else
                CurNode = nod.Tag
                If nod.ImageIndex = 11 Then
                    Exit Sub
                End If
                deSub = New DirectoryEntry("LDAP://" & CurNode)
            End If

            For Each de In deSub.Children
                Dim nn As TreeNode

                If True Then
                    ' Only organizational unit, builtinDomain and container objects become nodes;
                    ' users, computers and other leaf objects are skipped.
                    Select Case UCase(de.SchemaClassName)

                        Case "ORGANIZATIONALUNIT"
                            ctnr = True
                        Case "BUILTINDOMAIN"
                            ctnr = True
                        Case "CONTAINER"
                            ctnr = True
                        Case Else
                            ctnr = False

                    End Select

                Else

                    ctnr = True

                End If

                If ctnr Then
                    ' Mid from position 4 drops the three-character RDN prefix, so "OU=Sales" is
                    ' shown as "Sales".
                    nn = nod.Nodes.Add(Mid(de.Name, 4, Len(de.Name)))
                    CurNode = Mid(de.Path, 8, Len(de.Path))
                    nn.Tag = Mid(de.Path, 8, de.Path.Length)
                    nn.Nodes.Add(DUMMY)
                    Select Case UCase(de.SchemaClassName)

                        Case "ORGANIZATIONALUNIT"
                            nn.ImageIndex = 1
                            nn.SelectedImageIndex = 1
                        Case "BUILTINDOMAIN"
                            nn.ImageIndex = 1
                            nn.SelectedImageIndex = 1
                        Case "CONTAINER"
                            nn.ImageIndex = 1
                            nn.SelectedImageIndex = 1
                        Case "COMPUTER"
                            nn.ImageIndex = 8
                            nn.SelectedImageIndex = 8
                        Case "USER"
                            nn.ImageIndex = 4
                            nn.SelectedImageIndex = 4
                        Case "GROUP"
                            nn.ImageIndex = 12
                            nn.SelectedImageIndex = 12
                        Case Else
                            nn.ImageIndex = 5
                            nn.SelectedImageIndex = 5

                    End Select
                    nn = Nothing
                End If
                ' Each child entry is disposed as soon as its node is built; the parent entry is
                ' disposed in Finally.
                de.Dispose()

            Next
        Catch ea As Exception
            MsgBox("FrmSelou:GetSubFolders error " & ea.ToString)

        Finally
            If deSub IsNot Nothing Then
                deSub.Dispose()
            End If
        End Try


    End Sub

    Private Sub tv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.Click

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Keeps the dialog open while the label shows a GTDFQDN01 error string, as when the root
        ' node is selected after the rootDSE lookup failed.
        If Label1.Text.StartsWith("GTDFQDN01") Then
            Exit Sub
        End If
        Browsetarget = Label1.Text
        DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Cancel clears Browsetarget so the caller sees an empty target.
        Browsetarget = String.Empty
        DialogResult = DialogResult.Cancel
    End Sub
End Class
