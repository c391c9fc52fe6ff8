' A form for bulk-creating groups on chosen targets. Targets are local computers taken from
' MainForm's list or directory containers browsed in a lazily loaded LDAP tree, and addit and
' Removeit collect them in ListView1 with a type tag in the second column. Button1 then calls
' dGroups.CreateGroup for every target with each generated name: either a $N pattern over a
' numeric range, or the rows imported from a tab-separated file. dGroups raises GroupData for each
' group, and the handler appends it as a line to CreateGroupFile. That file is deleted at the
' start of each run, and frmCreGroupsResp is shown at the end.
Imports System.DirectoryServices
Imports System.IO
Partial Public Class frmCreateGroups
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Placeholder child node so the tree shows an expand sign; tv_BeforeExpand clears it before
    ''' loading the real children.
    ''' </summary>
    Private Const DUMMY As String = "working.."
    ''' <summary>
    ''' Declared WithEvents so the GroupData and GroupCreated handlers attach to each new instance
    ''' Button1 assigns here.
    ''' </summary>
    Private WithEvents dGroups As CreateUsersAndGroups
    Private tmpfile As String = DefDir & "cregroups.tmp"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        FrmInit()
    End Sub

#Region "  Ad creation routines"

    ''' <summary>
    ''' Raised by dGroups for a group; appends one tab-separated line to CreateGroupFile, e.g.
    ''' "GRP1&lt;tab&gt;SERVER1&lt;tab&gt;desc&lt;tab&gt;local". Button1 deletes the file at the
    ''' start of each run, so it only holds the current run's groups.
    ''' </summary>
    Private Sub dgroups_GroupData(ByVal groupname As String, ByVal Location As String, ByVal Description As String, ByVal GType As String) Handles dGroups.GroupData


        'open a file and write the info to a file
        'fields are divided by vbtab
        Dim tmpstr() As String = {groupname, Location, Description, GType}
        Dim cfile As String = CreateGroupFile
        Dim fs As FileStream
        ' If opening for append throws, a fresh file is created instead.
        Try
            fs = New FileStream(cfile, FileMode.Append)
        Catch ex As Exception
            fs = New FileStream(cfile, FileMode.Create)
        End Try
        Dim sw As New StreamWriter(fs)
        Dim i As Integer
        Dim ostr As String
        ' Joins the four fields with tabs, starting from the first so there is no leading tab.
        ostr = tmpstr(0)
        For i = 1 To tmpstr.Length - 1
            ostr = ostr & vbTab & tmpstr(i)
        Next
        sw.WriteLine(ostr)
        sw.Close()
    End Sub


    ''' <summary>
    ''' Shows a message only when the return code is negative; zero or positive codes produce
    ''' nothing.
    ''' </summary>
    Private Sub dgroups_UserCreated(ByVal Returncode As Integer, ByVal Groupname As String, ByVal Userpath As String, ByVal Resp_Data As String) Handles dGroups.GroupCreated
        Dim msg As String
        If Returncode >= 0 Then
        Else
            msg = "Group Created " & Returncode.ToString & " username: " & Groupname & " Path:" & Userpath & " Response:" & Resp_Data
            MsgBox(msg)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Fills both combo boxes and defaults each to its first entry: sequential creation and local
    ''' groups.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CreateType.Items.Clear()
        CreateType.Items.Add("Create groups sequentially")
        CreateType.Items.Add("Create groups from a file")
        CreateType.Text = CreateType.Items(0)
        selecttarget.Items.Clear()
        selecttarget.Items.Add("Local Groups")
        selecttarget.Items.Add("Directory Groups")
        selecttarget.Text = selecttarget.Items(0)

    End Sub

    ''' <summary>
    ''' Index 0 (local) shows the computer list and hides the tree and the two option group boxes;
    ''' index 1 (directory) does the reverse. CreateType_SelectedIndexChanged also toggles tv and
    ''' ListBox1, and addit decides which source to read from tv.Visible, so whichever handler ran
    ''' last decides.
    ''' </summary>
    Private Sub selecttarget_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles selecttarget.SelectedIndexChanged
        Select Case selecttarget.SelectedIndex
            Case 0
                GroupBox1.Visible = False
                GroupBox2.Visible = False
                tv.Visible = False
                ListBox1.Visible = True

            Case 1
                GroupBox1.Visible = True
                GroupBox2.Visible = True
                ListBox1.Visible = False
                tv.Visible = True
        End Select
    End Sub


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Removeit()
    End Sub

    ''' <summary>
    ''' Rebuilds every list. NT domains get image 0 and no placeholder, so they cannot be expanded.
    ''' AD domains get image 1, a placeholder child and a Tag holding the value from GetDomainFQDN,
    ''' which GetSubFolders later binds to over LDAP.
    ''' </summary>
    Private Sub FrmInit()
        fromlist.Items.Clear()
        tv.Nodes.Clear()
        ListBox1.Items.Clear()
        ListView1.Items.Clear()
        Dim i As Integer
        Dim newnode As System.Windows.Forms.TreeNode
        For i = 0 To NT_DomainList.Count - 1
            With tv.Nodes.Add(NT_DomainList(i).Name)
                .ImageIndex = 0
                .SelectedImageIndex = 0
                .Tag = .Text

            End With
        Next
        Dim dev As New ADDevClass
        For i = 0 To AD_DomainList.Count - 1
            newnode = tv.Nodes.Add(FixName(dev.GetDomainFQDN(AD_DomainList(i).Name)))
            newnode.ImageIndex = 1
            newnode.SelectedImageIndex = 1
            newnode.Nodes.Add(DUMMY)
            newnode.Tag = dev.GetDomainFQDN(AD_DomainList(i).Name)
            newnode = Nothing
        Next
        Dim locs As Integer
        Dim tstr() As String
        ' Copies computers from the main form's list, skipping those whose second column is DC,
        ' PDC or BDC in any case.
        For locs = 0 To MainForm.ListView1.Items.Count - 1
            Dim tmp(1) As String
            tmp(0) = MainForm.ListView1.Items(locs).Text
            tmp(1) = MainForm.ListView1.Items(locs).SubItems(1).Text
            tstr = tmp
            If tstr(1).ToUpper <> "DC" And tstr(1).ToUpper <> "PDC" And tstr(1).ToUpper <> "BDC" Then
                ListBox1.Items.Add(tstr(0))
            End If
        Next
    End Sub
    Private Sub GroupBox3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox3.Enter

    End Sub
    'Expand the nodes
    Private Sub tv_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeExpand
        ' Image 1 and 2 are the two domain icons; each expand swaps between them, and
        ' tv_DoubleClick adds a node only while it shows 2.
        Cursor = Cursors.WaitCursor

        Select Case e.Node.ImageIndex
            Case 1
                e.Node.ImageIndex = 2
                e.Node.SelectedImageIndex = 2
            Case 2
                e.Node.ImageIndex = 1
                e.Node.SelectedImageIndex = 1
        End Select
        ' Drops the placeholder or previously loaded children and reloads them, so every expand
        ' queries the directory again.
        Try
            e.Node.Nodes.Clear()
            GetSubFolders(e.Node)
        Catch ex As Exception
            MessageBox.Show(ex.ToString, Me.Text)
        End Try
        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Binds to the node's Tag as an LDAP path and adds a child node for each organizational unit
    ''' or container below it. Each child gets its own placeholder and a Tag usable for the next
    ''' level down. Errors are shown in a message box and the entry is disposed in Finally.
    ''' </summary>
    Private Sub GetSubFolders(ByVal nod As TreeNode)
        '=== get all subnodes of the node's path
        Dim ADS As DirectoryServices.DirectoryEntry
        Dim nodeaddstring As String
        Dim cmpstr As String
        Dim Result As DirectoryServices.DirectoryEntry
        Dim oname As String
        Dim isAD As Boolean = True
        Try
            If InStr(nod.Tag, "DC=") = 1 Then
                oname = "LDAP://" & nod.Tag
                ADS = New DirectoryServices.DirectoryEntry(oname)
            Else
                nodeaddstring = nod.Tag
                ' Nodes with image 11 are not queried.
                If nod.ImageIndex = 11 Then
                    Exit Sub
                End If

                ADS = New DirectoryServices.DirectoryEntry("LDAP://" & nodeaddstring)
            End If
            For Each Result In ADS.Children
                'use the structure from the tree
                cmpstr = UCase(Result.SchemaClassName)
                Select Case cmpstr

                    Case "ORGANIZATIONALUNIT"
                        isAD = True
                    Case "CONTAINER"
                        isAD = True
                    Case Else
                        isAD = False
                End Select
                If isAD Then
                    Dim node As TreeNode
                    ' Mid from position 4 drops the three-character prefix of the relative name,
                    ' e.g. "OU=Sales" becomes "Sales".
                    node = nod.Nodes.Add(Mid(Result.Name, 4, Len(Result.Name)))
                    nodeaddstring = Mid(Result.Path, 8, Len(Result.Path))
                    node.Tag = Mid(Result.Path, 8, Result.Path.Length)
                    node.Nodes.Add(DUMMY) 'so a plus sign will be shown next to this item
                    cmpstr = UCase(Result.SchemaClassName)
                    Select Case cmpstr
                        Case "ORGANIZATIONALUNIT"
                            node.ImageIndex = 3
                            node.SelectedImageIndex = 4
                        Case "CONTAINER"
                            node.ImageIndex = 3
                            node.SelectedImageIndex = 4
                        Case "COMPUTER"
                            node.ImageIndex = 8
                            node.SelectedImageIndex = 8
                        Case "USER"
                            node.ImageIndex = 4
                            node.SelectedImageIndex = 4
                        Case "GROUP"
                            node.ImageIndex = 12
                            node.SelectedImageIndex = 12
                        Case Else
                            node.ImageIndex = 5
                            node.SelectedImageIndex = 5
                    End Select
                    node = Nothing
                End If
                ' Each child entry is disposed once it has been inspected.
                Result.Dispose()
            Next
        Catch ex As Exception
            MsgBox("Error " & ex.ToString)
        Finally
            If ADS IsNot Nothing Then ADS.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' True when st already appears in ListView1, ignoring case. For directory paths it also counts
    ''' a match on everything from the first "DC=" onward, so "OU=A,DC=x,DC=com" and
    ''' "OU=B,DC=x,DC=com" are dupes because both end in "DC=X,DC=COM". If an error occurs it
    ''' returns True, so nothing is added.
    ''' </summary>
    Private Function Isdupe(ByVal st As String) As Boolean
        Dim i As Integer
        Dim tstr As String
        Try

            For i = 0 To ListView1.Items.Count - 1
                tstr = ListView1.Items(i).Text
                If st.ToUpper = tstr.ToUpper Then Return True
                If InStr(st.ToUpper, "DC=") > 0 Then
                    Dim ex1, ex2 As Integer
                    ex1 = InStr(tstr.ToUpper, "DC=")
                    If ex1 > 0 Then
                        Dim test1 As String = Mid(tstr.ToUpper, ex1, tstr.Length)
                        ex2 = InStr(st.ToUpper, "DC=")
                        If ex2 > 0 Then
                            Dim test2 As String = Mid(st.ToUpper, ex2, st.Length)
                            If test2.ToUpper = test1.ToUpper Then Return True
                        End If
                    End If
                End If
            Next
            Isdupe = False
            Exit Function
        Catch ex As Exception
            MsgBox("An unexpected error occurred.  " & ex.Message)
            Isdupe = True
        End Try
    End Function
    ''' <summary>
    ''' These two functions read the radio buttons; addit stores their results as "type,scope", e.g.
    ''' "Global,Security", in the target's second column.
    ''' </summary>
    Private Function GetGroupScope() As String
        If rbd.Checked Then
            Return "Distribtion"
        Else
            Return "Security"
        End If
    End Function
    Private Function getGroupType() As String
        If rdl.Checked Then
            Return "DomainLocal"
        ElseIf rbg.Checked Then
            Return "Global"
        Else
            Return "Universal"
        End If
    End Function
    ''' <summary>
    ''' Removes the selected rows of ListView1. With nothing selected, ReDim gives an empty array
    ''' and nothing is removed.
    ''' </summary>
    Private Sub Removeit()
        If ListView1.Items.Count = 0 Then Exit Sub
        Dim remints() As Integer
        Dim a As Integer
        Dim upp As Integer
        ReDim remints(ListView1.SelectedItems.Count - 1)
        upp = ListView1.SelectedItems.Count - 1
        ' Fills the array back to front. With SelectedIndices in ascending order, selections 1 and
        ' 3 become {3,1}, so removing 3 first leaves index 1 unchanged.
        For Each a In ListView1.SelectedIndices
            remints(upp) = a
            upp -= 1
        Next
        For a = 0 To remints.Length - 1
            ListView1.Items.RemoveAt(remints(a))
        Next

    End Sub
    ''' <summary>
    ''' Adds targets to ListView1, skipping dupes. In tree mode it adds the selected node's Tag with
    ''' its group type and scope. Otherwise it adds each selected computer tagged "Local", which
    ''' Button1 checks to choose the local branch.
    ''' </summary>
    Private Sub addit()
        If tv.Visible = True Then
            If tv.SelectedNode IsNot Nothing AndAlso Isdupe(tv.SelectedNode.Tag) = False Then
                Dim tstr As String = String.Empty
                Dim tmp(1) As String
                tmp(0) = tv.SelectedNode.Tag
                tmp(1) = getGroupType() & "," & GetGroupScope()
                Dim lvlitem As New System.Windows.Forms.ListViewItem(tmp)
                ListView1.Items.Add(lvlitem)
            End If
        Else
            Dim a As Integer
            For Each a In ListBox1.SelectedIndices
                If Not Isdupe(ListBox1.Items(a)) Then
                    Dim tmp(1) As String
                    tmp(0) = ListBox1.Items(a)
                    tmp(1) = "Local"
                    Dim lvlitem As New System.Windows.Forms.ListViewItem(tmp)
                    ListView1.Items.Add(lvlitem)
                End If
            Next
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnadd.Click
        addit()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub CreateType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateType.SelectedIndexChanged
        If CreateType.SelectedIndex = 0 Then
            bnimport.Visible = False
            Label1.Visible = True
            Label2.Visible = True
            slow.Visible = True
            shigh.Visible = True
            Label4.Visible = True
            Label3.Visible = True
            ListBox1.Visible = True
            grname.Visible = True
            tv.Visible = False 'disable the tree list for create sequential
            fromlist.Visible = False
        Else
            Label1.Visible = False
            Label2.Visible = False
            Label4.Visible = False
            Label3.Visible = False
            slow.Visible = False
            grname.Visible = False
            shigh.Visible = False
            bnimport.Visible = True
            fromlist.Visible = True
            tv.Visible = True
            ListBox1.Visible = False
        End If

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        addit()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Removeit()
    End Sub

    ''' <summary>
    ''' Only acts when the selected node shows image 2.
    ''' </summary>
    Private Sub tv_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.DoubleClick
        If tv.SelectedNode.ImageIndex = 2 Then
            addit()
        End If
    End Sub


    ''' <summary>
    ''' Loads a text file into fromlist, splitting each line on tabs into columns; Button1 only uses
    ''' the first column as the group name. Errors are reported and the list keeps whatever was read
    ''' before the failure.
    ''' </summary>
    Private Sub bnimport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnimport.Click
        Dim ofl As New OpenFileDialog
        ofl.Filter = "Tab separated(*.txt)|*.txt|All files(*.*)|*.*"

        Dim fname As String

        If ofl.ShowDialog(Me) = DialogResult.OK Then
            Try

                fname = ofl.FileName
                Dim tmpstr, oldstr As String
                Dim sr As StreamReader = New StreamReader(fname)
                fromlist.Items.Clear()
                Dim thisline() As String
                oldstr = sr.ReadLine
                While Not oldstr Is Nothing
                    tmpstr = oldstr
                    thisline = tmpstr.Split(vbTab)
                    Dim lvlitem As New System.Windows.Forms.ListViewItem(thisline)
                    fromlist.Items.Add(lvlitem)
                    oldstr = sr.ReadLine
                End While
                sr.Close()
            Catch ex As Exception
                MsgBox("Error " & ex.Message)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' DoEvents lets pending window messages run so the form stays responsive and the label can
    ''' repaint during Button1's long creation loop.
    ''' </summary>
    Private Sub UpdateStatus(ByVal s As String)
        Application.DoEvents()
        Label7.Text = s
    End Sub

    ''' <summary>
    ''' Checks the inputs needed by the chosen mode, then creates groups on each target in ListView1
    ''' with a new CreateUsersAndGroups. Each validation failure restores the cursor before leaving.
    ''' An empty target list still clears the file and shows the response form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Cursor = Cursors.WaitCursor
        Select Case CreateType.SelectedIndex
            Case 0  'sequential
                If grname.Text.Length = 0 Then
                    MsgBox("No group name has been entered")
                    Cursor = Cursors.Default
                    Exit Sub
                End If
                If slow.Text.Length = 0 Then
                    MsgBox("No lower bound value was entered in the from field")
                    Cursor = Cursors.Default
                    Exit Sub
                End If
                If shigh.Text.Length = 0 Then
                    MsgBox("No upper bound value was entered in the to field")
                    Cursor = Cursors.Default
                    Exit Sub
                End If

            Case 1  'list
                If fromlist.Items.Count = 0 Then
                    MsgBox("No groups have been selected from a list")
                    Cursor = Cursors.Default
                    Exit Sub
                End If
        End Select
        ' Clears the previous run's output so GroupData appends only this run's groups.
        If IO.File.Exists(CreateGroupFile) Then IO.File.Delete(CreateGroupFile)

        dGroups = New CreateUsersAndGroups
        Dim i, k As Integer
        For k = 0 To ListView1.Items.Count - 1
            ' Local targets in sequential mode pass the literal "local" as the type. Every other
            ' case passes the target's second column, such as "Local" or "DomainLocal,Security".
            If ListView1.Items(k).SubItems(1).Text.ToUpper = "LOCAL" Then
                If CreateType.SelectedIndex = 0 Then
                    'if we have a $N, then do the sequence
                    Dim s, f, j As Integer
                    Dim newGroupName, GrDescription As String
                    ' Val turns non-numeric text into 0, and if the lower bound exceeds the upper
                    ' one, no groups are created.
                    s = Val(slow.Text)
                    f = Val(shigh.Text)
                    If InStr(grname.Text.ToUpper, "$N") > 0 Then
                        For j = s To f
                            ' The name is uppercased before $N is replaced, so "grp$n" from 1 to 3
                            ' gives GRP1, GRP2 and GRP3. A name without $N is passed as typed.
                            newGroupName = grname.Text.ToUpper.Replace("$N", j.ToString)
                            GrDescription = GrComment.Text
                            UpdateStatus("Creating " & newGroupName & " on " & ListView1.Items(k).Text)
                            dGroups.CreateGroup(newGroupName, GrDescription, ListView1.Items(k).Text, "local")

                        Next
                    Else
                        UpdateStatus("Creating " & grname.Text & " on " & ListView1.Items(k).Text)
                        dGroups.CreateGroup(grname.Text, GrComment.Text, ListView1.Items(k).Text, "local")

                    End If
                Else
                    For i = 0 To fromlist.Items.Count - 1
                        Dim tmp As String
                        Dim grDescription As String
                        ' In list mode $N becomes the row's zero-based index, so a first row of
                        ' "Test$N" gives "TEST0".
                        tmp = fromlist.Items(i).Text.ToUpper.Replace("$N", i.ToString)
                        grDescription = GrComment.Text
                        UpdateStatus("Creating " & tmp & " on " & ListView1.Items(k).Text)
                        dGroups.CreateGroup(tmp, grDescription, ListView1.Items(k).Text, ListView1.Items(k).SubItems(1).Text)
                    Next
                End If
            Else 'not a local computer
                If CreateType.SelectedIndex = 0 Then
                    'if we have a $N, then do the sequence
                    Dim s, f, j As Integer
                    Dim newGroupName As String
                    s = Val(slow.Text)
                    f = Val(shigh.Text)
                    If InStr(grname.Text.ToUpper, "$N") > 0 Then
                        For j = s To f
                            newGroupName = grname.Text.ToUpper.Replace("$N", j.ToString)
                            UpdateStatus("Creating " & newGroupName & " on " & ListView1.Items(k).Text)
                            dGroups.CreateGroup(newGroupName, GrComment.Text, ListView1.Items(k).Text, ListView1.Items(k).SubItems(1).Text)
                        Next
                    Else
                        UpdateStatus("Creating " & grname.Text & " on " & ListView1.Items(k).Text)
                        dGroups.CreateGroup(grname.Text, GrComment.Text, ListView1.Items(k).Text, ListView1.Items(k).SubItems(1).Text)
                    End If
                Else
                    For i = 0 To fromlist.Items.Count - 1
                        Dim tmp As String
                        tmp = fromlist.Items(i).Text.ToUpper.Replace("$N", i.ToString)
                        UpdateStatus("Creating " & tmp & " on " & ListView1.Items(k).Text)
                        dGroups.CreateGroup(tmp, GrComment.Text, ListView1.Items(k).Text, ListView1.Items(k).SubItems(1).Text)
                    Next
                End If
            End If

        Next
        Cursor = Cursors.Default
        UpdateStatus("Done")
        ' Shown modally once every target has been processed.
        Dim res As New frmCreGroupsResp
        res.ShowDialog()


    End Sub

End Class
