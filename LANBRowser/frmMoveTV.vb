' Shows the folders and files under the Favorites directory as a tree so the user can pick a
' destination, which is returned through DestMoveTo when OK is pressed. The constructor builds the
' root and its direct subfolders, and deeper levels load only when a folder is expanded. Each
' unloaded folder carries one placeholder child so the tree shows an expand box, and BeforeExpand
' replaces that placeholder with the real contents through CheckFavs. The image index also records
' node state: 0 is the root, 1 a closed folder, 2 an open folder and 7 a file.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Management

Public Class frmMoveTV

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Doit()
    End Sub

    ''' <summary>
    ''' Text of the placeholder child added under each unloaded folder; it is replaced when that
    ''' folder is expanded.
    ''' </summary>
    Dim Dummy As String = "working.."
    ''' <summary>
    ''' Builds the root node and one level of subfolders; on an exception a message tells so,
    ''' and the tree may be partial or empty.
    ''' </summary>
    Private Sub Doit()
        Try
            Dim sfdir As String
            ' DefDir must end with a separator, as "Favorites\" is appended directly.
            sfdir = LANBRowser.GLobals.DefDir & "Favorites\"
            Dim strt As Integer = 0
            If Not Directory.Exists(sfdir) Then Directory.CreateDirectory(sfdir)

            Dim srcarray() As String = Directory.GetDirectories(sfdir)

            Dim rn As TreeNode
            Dim nn As TreeNode

            ' The root uses image 0, so BeforeExpand never reloads it and its children stay as
            ' built here.
            rn = TreeView1.Nodes.Add("My Favorites")
            With rn
                .Tag = sfdir
                .ImageIndex = 0
                .SelectedImageIndex = 0
            End With

            Dim asrc As String
            For Each asrc In srcarray
                ' Lets pending window messages be handled between entries while a large folder
                ' list is built.
                Application.DoEvents()
                With asrc
                    ' Splitting on both separators makes the last element the folder name: for
                    ' ...\Favorites\Work the node reads Work, and its Tag gets a trailing
                    ' separator to match the form CheckFavs reads back.
                    Dim fn() As String = asrc.Split(New [Char]() {"\"c, "/"c})
                    nn = rn.Nodes.Add(fn(fn.Length - 1))
                    nn.Nodes.Add(Dummy)
                    nn.Tag = asrc & "\"
                    nn.ImageIndex = 1
                    nn.SelectedImageIndex = 1
                End With
            Next
            rn.Expand()
            strt = 0
        Catch ex As Exception
            MsgBox("Error " & ex.Message & ".  Unable to load favorites")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the children of Node with the contents of the directory in its Tag: subfolders
    ''' first, each with a placeholder and image 1, then files with image 7 and their full path as
    ''' Tag. A missing directory is created, so it loads as empty.
    ''' </summary>
    Private Sub CheckFavs(ByVal Node As TreeNode, ByVal Fname As String)
        Dim flds() As String
        Dim fls() As String
        Dim fromtojoin As String
        Dim sfdir As String = CStr(Node.Tag)
        Node.Nodes.Clear()

        If Not Directory.Exists(sfdir) Then Directory.CreateDirectory(sfdir)

        fromtojoin = sfdir & "\" & "*.*"
        Dim strt As Integer = 0

        Dim asrc As String
        Dim srcarray() As String = Directory.GetDirectories(sfdir)
        Dim nn As TreeNode
        For Each asrc In srcarray
            strt = strt + 1
            With asrc
                Dim dn() As String = asrc.Split(New [Char]() {"\"c, "/"c})
                nn = Node.Nodes.Add(dn(dn.Length - 1))
                nn.ImageIndex = 1
                nn.SelectedImageIndex = 1
                nn.Tag = asrc & "\"
                nn.Nodes.Add(Dummy)
            End With
        Next

        strt = 0
        Dim nn2 As TreeNode
        ' Files are added after the folders, so they appear below them in the node.
        Dim srcarray2() As String = Directory.GetFiles(sfdir)
        For Each asrc In srcarray2
            With asrc
                Dim fn() As String = asrc.Split(New [Char]() {"\"c, "/"c})
                nn2 = Node.Nodes.Add(fn(fn.Length - 1))
                nn2.ImageIndex = 7
                nn2.SelectedImageIndex = 7
                nn2.Tag = asrc
                nn2 = Nothing
            End With
        Next
    End Sub

    Private Sub frmMoveTV_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The Tag is a folder path ending in a separator, or the full path for a file node;
        ' setting DialogResult closes the modal dialog and returns OK to the caller of ShowDialog.
        DestMoveTo = CStr(TreeView1.SelectedNode.Tag)

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Folder nodes show image 2 while expanded and 1 while collapsed; root and file nodes keep
    ''' their images. Only ImageIndex changes here, not SelectedImageIndex.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        TreeView1.SelectedNode = e.Node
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

    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        ' Image 1 marks a folder to load: it is marked open and its children are rebuilt from
        ' disk, which happens again on each expand after a collapse. A node still marked 2 keeps
        ' its current children.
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
    ''' Resetting to 1 makes the next expand reload the folder, so changes made on disk in the
    ''' meantime show up.
    ''' </summary>
    Private Sub TreeView1_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCollapse
        If e.Node.ImageIndex = 2 Then
            e.Node.ImageIndex = 1
            e.Node.SelectedImageIndex = 1
        End If
    End Sub
End Class
