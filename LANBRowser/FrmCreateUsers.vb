' Creates user accounts in bulk on a chosen set of targets and records what each creation reports.
' Targets are local machines, taken from MainForm's list with domain controllers left out, or
' domains, which are picked from a tree of NT and AD domains whose LDAP organizational units and
' containers load when a node is expanded. Picked targets are gathered in ListView1. User names
' come either from a pattern with a $N counter over a numeric range or from a tab or comma
' separated file imported into ListView2. Button1_Click creates a CreateUsersAndGroups object and
' calls CreateLocalUser or CreateDomUser for each target and name, and its UserData and
' UserCreated events append tab-joined lines to CreateUserFile and report failures while the run
' goes on.
Option Strict Off
Option Explicit On 

Imports System.DirectoryServices
Imports System.IO
Public Class FrmCreateUsers
    ''' <summary>
    ''' A fresh instance is assigned on each Button1 click, and the WithEvents binding moves the two
    ''' handlers below to it, so events from one run go to one object.
    ''' </summary>
    Dim WithEvents dUsers As CreateUsersAndGroups
    ''' <summary>
    ''' Builds one tab-separated line from the four event values and appends it to CreateUserFile.
    ''' For example "u1", "Lab", "Test" and "x" become "u1", tab, "Lab", tab, "Test", tab, "x". The
    ''' file is opened and closed on every event.
    ''' </summary>
    Private Sub dUsers_UserData(ByVal username As String, ByVal Location As String, ByVal Description As String, ByVal Ut As String) Handles dUsers.UserData
        Dim Fields(3) As String
        Dim Count As Integer
        Fields(0) = username
        Fields(1) = Location
        Fields(2) = Description
        Fields(3) = Ut
        Dim fpath As String = CreateUserFile
        Dim fs As FileStream
        Try
            ' FileMode.Append creates the file when it is absent and writes at its end. If opening
            ' throws, a second attempt with FileMode.Create is made, and an exception from that
            ' one is not caught here.
            fs = New FileStream(fpath, FileMode.Append)
        Catch ex As Exception
            fs = New FileStream(fpath, FileMode.Create)
        End Try

        Dim s As New StreamWriter(fs)
        Dim dline As String
        dline = Fields(0)
        ' The loop starts at 1 because Fields(0) already seeded dline, so tabs go only between
        ' fields and there is no leading or trailing tab.
        For Count = 1 To Fields.Length - 1
            dline &= vbTab & Fields(Count)
        Next
        s.WriteLine(dline)
        ' Closing the writer also closes the underlying FileStream, which frees the file for the
        ' next UserData event.
        s.Close()
    End Sub

    ''' <summary>
    ''' Only negative return codes are shown, and zero or positive codes pass silently. The cursor
    ''' is set to the default while the message box is up and then back to the wait cursor because
    ''' the creation loop is still running.
    ''' </summary>
    Private Sub dUsers_UserCreated(ByVal Returncode As Integer, ByVal Username As String, ByVal Userpath As String, ByVal Resp_Data As String) Handles dUsers.UserCreated
        If Returncode < 0 Then
            Cursor = Cursors.Default
            MsgBox("CreatedFailed " & Returncode.ToString & " username: " & Username & " Path:" & Userpath & " Response:" & Resp_Data)
            Cursor = Cursors.WaitCursor
        End If
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' FrmInit fills the tree and the machine list, so it has to run after InitializeComponent
        ' has created those controls.
        FrmInit()
        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Placeholder child added to collapsed AD nodes so they show an expand marker. tv_BeforeExpand
    ''' clears it before loading real children.
    ''' </summary>
    Const DUMMY As String = "working.."

    ''' <summary>
    ''' Checks the input, works out the password mode and account flags, deletes the previous output
    ''' file, then for every target in ListView1 creates every user named by the pattern or the
    ''' imported list, and finally shows the response dialog.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Index 0 is pattern mode and index 1 is file mode, in the order Form1_Load adds them.
        Select Case creselect.SelectedIndex
            Case 0
                If TextBox1.Text.Length = 0 Then
                    MsgBox("No username has been entered")
                    ' This check, the bound checks and the empty specific-password check below
                    ' leave the handler. The list message only warns, and creation continues.
                    Exit Sub
                End If
                If slow.Text.Length = 0 Then
                    MsgBox("No lower bound value was entered in the from field")
                    Exit Sub
                End If
                If shigh.Text.Length = 0 Then
                    MsgBox("No upper bound value was entered in the to field")
                    Exit Sub
                End If
            Case 1
                If ListView2.Items.Count = 0 Then
                    MsgBox("No users have been selected from a list")
                Else

                End If
        End Select
        ' passtype 1 makes each password equal to the user name being created, and passtype 2 uses
        ' the setpass text for every user.
        Dim passtype As Integer
        If RadioButton3.Checked = True Then
            If setpass.Text.Length = 0 Then
                MsgBox("No password was specified")
                Exit Sub
            Else
                passtype = 2
            End If
        Else
            passtype = 1
        End If
        Label5.Text = "Creating user..please wait"
        Cursor = Cursors.WaitCursor
        Dim userpass As String
        Dim uaflags As Integer
        ' Checked boxes are OR-ed into one bit mask that is passed unchanged to every create call.
        ' For example, with fucpl and fpne checked, 1 Or 4 gives 5.
        If fucpl.Checked Then uaflags = uaflags Or 1
        If fucp.Checked Then uaflags = uaflags Or 2
        If fpne.Checked Then uaflags = uaflags Or 4
        If fad.Checked Then uaflags = uaflags Or 8
        ' Removing the old file means the UserData lines that follow come only from this run. If
        ' the delete fails, the handler stops before any user is created and resets the cursor.
        If File.Exists(CreateUserFile) Then
            Try
                File.Delete(CreateUserFile)
            Catch ex As Exception
                ZAddtolog("Unable to remove " & CreateUserFile & " please try again")
                MsgBox("Unable to remove " & CreateUserFile & " please try again")
                Cursor = Cursors.Default
                Exit Sub
            End Try
        End If
        Dim lbcount As Integer
        dUsers = New CreateUsersAndGroups
        For lbcount = 0 To ListView1.Items.Count - 1
            ' The second column is "local" for machines added from ListBox1 with the first
            ' ComboBox1 entry, compared without regard to case. Any other value, such as "Domain",
            ' takes the domain branch.
            If ListView1.Items(lbcount).SubItems(1).Text.ToUpper = "LOCAL" Then
                If creselect.SelectedIndex = 0 Then
                    Dim fn As Integer
                    Dim ln As Integer
                    ' Val reads the leading number and gives 0 for text without one. If the lower
                    ' bound is greater than the upper bound, the For loop runs zero times and no
                    ' user is created.
                    fn = Val(slow.Text)
                    ln = Val(shigh.Text)
                    Dim fc As Integer
                    ' The text is upper-cased before the search, so "$n" also counts as the
                    ' counter. Without it, exactly one user named by the raw TextBox1 text is
                    ' created.
                    If InStr(TextBox1.Text.ToUpper, "$N") > 0 Then
                        For fc = fn To ln
                            Dim us As String
                            ' Replace runs on the upper-cased text, so generated names are upper
                            ' case. For example "lab$n" with 5 to 6 gives LAB5 and LAB6, and with
                            ' passtype 1 those are also the passwords.
                            us = TextBox1.Text.ToUpper.Replace("$N", fc.ToString)
                            Label5.Text = "Creating " & ListView1.Items(lbcount).Text & "\" & us
                            If passtype = 1 Then
                                userpass = us

                            Else
                                userpass = setpass.Text
                            End If
                            dUsers.CreateLocalUser(us, us, "WinNT://" & ListView1.Items(lbcount).Text, userpass, uaflags)
                        Next fc

                    Else
                        If passtype = 1 Then
                            userpass = TextBox1.Text
                        Else
                            userpass = setpass.Text
                        End If
                        Label5.Text = "Creating " & ListView1.Items(lbcount).Text & "\" & TextBox1.Text
                        dUsers.CreateLocalUser(TextBox1.Text, TextBox1.Text, "WinNT://" & ListView1.Items(lbcount).Text, userpass, uaflags)
                    End If
                Else
                    ' In file mode, column 0 of each imported row is the user name and column 1 is
                    ' the full name.
                    Dim fctl As Integer
                    For fctl = 0 To ListView2.Items.Count - 1
                        Dim us As String
                        Dim usname As String
                        us = ListView2.Items(fctl).Text
                        usname = String.Empty
                        ' Reading SubItems(1) throws for a row with a single field, and the empty
                        ' catch leaves the full name as an empty string.
                        Try
                            usname = ListView2.Items(fctl).SubItems(1).Text
                        Catch ex As Exception

                        End Try
                        Label5.Text = "Creating " & ListView1.Items(lbcount).Text & "\" & us
                        If passtype = 1 Then
                            userpass = us
                        Else
                            userpass = setpass.Text
                        End If
                        dUsers.CreateLocalUser(us, usname, "WinNT://" & ListView1.Items(lbcount).Text, userpass, uaflags)
                    Next fctl
                End If
            Else
                If creselect.SelectedIndex = 0 Then
                    Dim fn As Integer
                    Dim ln As Integer
                    fn = Val(slow.Text)
                    ln = Val(shigh.Text)
                    Dim fc As Integer
                    If InStr(TextBox1.Text.ToUpper, "$N") > 0 Then
                        For fc = fn To ln
                            Dim us As String
                            ' Domain targets build names the same way as local ones, with
                            ' upper-cased text and the counter put in.
                            us = TextBox1.Text.ToUpper.Replace("$N", fc.ToString)
                            Dim iCount As Integer
                            iCount = InStr(TextBox1.Text.ToUpper, "$N")
                            Do While iCount > 0
                                If iCount > 0 Then
                                    If Mid(us, iCount + 1, 1) = "N" Then
                                        us = us.Replace("$N", fc.ToString)
                                    Else
                                        us = us.Replace("$n", fc.ToString)
                                    End If

                                End If
                                iCount = InStr(us.ToUpper, "$N")
                            Loop
                            If passtype = 1 Then
                                userpass = us

                            Else
                                userpass = setpass.Text
                            End If
                            Label5.Text = "Creating " & ListView1.Items(lbcount).Text & "\" & TextBox1.Text
                            dUsers.CreateDomUser(us, us, ListView1.Items(lbcount).Text, userpass, uaflags)
                        Next fc

                    Else
                        If passtype = 1 Then
                            userpass = TextBox1.Text
                        Else
                            userpass = setpass.Text
                        End If
                        Label5.Text = "Creating " & ListView1.Items(lbcount).Text & "\" & TextBox1.Text
                        dUsers.CreateDomUser(TextBox1.Text, TextBox1.Text, ListView1.Items(lbcount).Text, userpass, uaflags)
                    End If

                Else
                    ' Every imported row is used, as for local targets. The From and To fields
                    ' are hidden in file mode, so nStart and nEnd do not limit the rows.
                    Dim nStart, nEnd As Integer
                    nStart = Val(slow.Text)
                    nEnd = Val(shigh.Text)
                    Dim fc As Integer
                    Dim nomore As Boolean = False
                    ' strDomain is the first target's text and appears only in the status label.
                    ' The create call below uses the current target.
                    Dim strDomain As String = ListView1.Items(0).Text
                    For fc = 0 To ListView2.Items.Count - 1
                        ' Names(1) should contain the username (SamAccountName )
                        ' Names(2) should contain the full name

                        Dim strUsercn As String = ListView2.Items(fc).Text
                        ' Unlike the local file branch, the full name falls back to the user name
                        ' when the row has no second column.
                        Dim strFullName As String = strUsercn

                        Try
                            strFullName = ListView2.Items(fc).SubItems(1).Text
                        Catch ex As Exception

                        End Try


                        Label5.Text = "Creating " & strUsercn & " in " & strDomain

                        If passtype = 1 Then
                            userpass = strUsercn
                        Else
                            userpass = setpass.Text
                        End If
                        dUsers.CreateDomUser(strUsercn, strFullName, ListView1.Items(lbcount).Text, userpass, uaflags)
                    Next fc

                End If
            End If
        Next lbcount
        ' Runs after every target and name has been tried. The response form is shown modally with
        ' this form as its owner.
        Label5.Text = "Ready"
        Cursor = Cursors.Default
        Dim Rform As New frmcreateUserResp
        Rform.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Fills the two mode combo boxes and sets each to its first entry. Button1_Click and Addit
    ''' depend on this index order.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        creselect.Items.Clear()
        creselect.Items.Add("Create User(s) sequentially")
        creselect.Items.Add("Create User(s) from a file")
        creselect.Text = creselect.Items(0)
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("Local Users")
        ComboBox1.Items.Add("Directory Users")
        ComboBox1.Text = ComboBox1.Items(0)

    End Sub

    ''' <summary>
    ''' Any text other than "Local Users" shows the domain tree in place of the machine list.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.Text = "Local Users" Then
            ListBox1.Visible = True
            tv.Visible = False
        Else
            tv.Visible = True
            ListBox1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Removes every selected row of ListView1. Indices are stored back to front so the highest is
    ''' removed first and lower indices stay valid. For example, selections 1, 3 and 4 become {4, 3,
    ''' 1}.
    ''' </summary>
    Private Sub Removeit()
        Dim x As Integer
        ' With nothing selected the array has size -1, which means empty, so neither loop runs.
        Dim ia(ListView1.SelectedItems.Count - 1) As Integer
        Dim c As Integer
        c = ListView1.SelectedItems.Count - 1
        For Each x In ListView1.SelectedIndices
            ia(c) = x
            c -= 1
        Next
        For x = 0 To ia.Length - 1
            ListView1.Items.RemoveAt(ia(x))
        Next
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Removeit()
    End Sub

    ''' <summary>
    ''' Rebuilds the tree and lists. NT domains get image 0 with their name as the Tag. AD domains
    ''' get image 1, a placeholder child and their FQDN as the Tag. Machines from MainForm whose
    ''' role column is not a domain controller go into ListBox1.
    ''' </summary>
    Private Sub FrmInit()
        ListView1.Items.Clear()
        tv.Nodes.Clear()
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        Dim DomCount As Integer
        For DomCount = 0 To NT_DomainList.Count - 1
            Dim tnode As TreeNode
            tnode = tv.Nodes.Add(NT_DomainList.Item(DomCount).Name)
            tnode.ImageIndex = 0
            tnode.SelectedImageIndex = 0
            tnode.Tag = tnode.Text
            tnode = Nothing
        Next DomCount
        Dim AdDomain As New ADDevClass
        For DomCount = 0 To AD_DomainList.Count - 1
            Dim tnode As TreeNode
            ' The displayed text passes through FixName, but the Tag keeps the unmodified FQDN,
            ' because GetSubFolders binds with the Tag and treats a Tag that starts with "DC=" as
            ' an LDAP base.
            tnode = tv.Nodes.Add(FixName(AdDomain.GetDomainFQDN(AD_DomainList.Item(DomCount).Name)))
            tnode.ImageIndex = 1
            tnode.SelectedImageIndex = 1
            tnode.Nodes.Add(DUMMY)
            tnode.Tag = AdDomain.GetDomainFQDN(AD_DomainList.Item(DomCount).Name)
            tnode = Nothing
        Next DomCount
        Dim Count As Integer
        For Count = 0 To MainForm.ListView1.Items.Count - 1
            Dim slist(1) As String
            Dim MemberItems() As String
            slist(0) = MainForm.ListView1.Items(Count).Text
            slist(1) = MainForm.ListView1.Items(Count).SubItems(1).Text
            MemberItems = slist
            ' Role names are compared in upper case, so "dc", "Pdc" and similar values are also
            ' left out.
            If (MemberItems(1).ToUpper <> "DC") And (MemberItems(1).ToUpper <> "PDC") And (MemberItems(1).ToUpper <> "BDC") Then
                ListBox1.Items.Add(MemberItems(0))
            End If
        Next Count
    End Sub

    Private Sub GroupBox3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox3.Enter

    End Sub

    ''' <summary>
    ''' Changes the icon of AD root nodes between images 1 and 2 on each expand. It then throws away
    ''' the existing children, including the placeholder, and reloads them, so every expand reads
    ''' the directory again.
    ''' </summary>
    Private Sub tv_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeExpand
        Cursor = Cursors.WaitCursor

        With e.Node
            Select Case .ImageIndex

                Case 0
                    'temporarily change open folder icon to regular folder  icon
                    ' so we know that it was already open and just wants to 
                    ' refresh it's contents.
                    e.Node.ImageIndex = 0
                    e.Node.SelectedImageIndex = 0
                Case 1
                    'our root node is selected.

                    e.Node.ImageIndex = 2
                    e.Node.SelectedImageIndex = 2
                Case 2
                    ' Already been visited for this AD path

                    e.Node.ImageIndex = 1
                    e.Node.SelectedImageIndex = 1
            End Select

            ' remove all subnodes (those under the one we clicked on) while
            ' waiting for information
            Try
                .Nodes.Clear()
                ' Clearing first stops repeated expands from adding duplicate children.
                ' GetSubFolders shows its own errors, so this catch mostly covers the Clear call.
                GetSubFolders(e.Node)
            Catch ex As Exception
                MessageBox.Show(ex.ToString, Text)
            End Try
        End With

        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Binds to the directory entry named by the node's Tag and adds a child node only for children
    ''' whose schema class is organizationalUnit or container. Each child gets a placeholder so it
    ''' can be expanded in turn.
    ''' </summary>
    Private Sub GetSubFolders(ByVal nod As TreeNode)
        'this method performs the brunt of the work. It is responsible
        ' for retrieving the information from the AD server and 
        ' adding it  to the tree.

        Dim SubDirEntry As DirectoryEntry
        Dim Path As String

        Dim found As Boolean = True

        Try
            'create a directory entry.
            Dim de As DirectoryEntry

            ' check if it's a root node
            ' base name is the whole ldap path in this case
            ' this is slightly drity since it relies on the tag.

            If InStr(nod.Tag, "DC=") = 1 Then
                'if it is a root node, we set the path variable to the
                'name of the root node.
                Dim basedn As String = "LDAP://" & nod.Tag
                de = New DirectoryEntry(basedn)
            Else
                'this check is needed if we have a root node that is not the LDAP base
                'node as it will start with a / , maybe it could be forced to / in this case
                'instead.
                Path = nod.Tag
                ' A node with image index 11 is left with no children and no bind is tried.
                If nod.ImageIndex = 11 Then
                    ' Root node was grayed so we do Nothing
                    Exit Sub
                Else
                    de = New DirectoryEntry("LDAP://" & Path)
                End If
            End If
            'LDAP requires this format
            ' after binding we are ready to wind our way down
            ' the tree looking for subfolders.

            'work through children ...
            Const DUMMY As String = "working.."
            With de

                For Each SubDirEntry In de.Children

                    With SubDirEntry

                        If True Then

                            ' The class is compared in upper case. Any class other than the two
                            ' folder-like ones sets found to False and the entry is skipped.
                            Select Case UCase(.SchemaClassName)
                                Case "ORGANIZATIONALUNIT"
                                    found = True
                                Case "CONTAINER"
                                    found = True
                                Case Else
                                    found = False
                            End Select

                        Else
                            found = True
                        End If
                        'only add OU and Containers (folders and printers)
                        If found = True Then
                            'we've got a sub-entry so will add an element to the tree
                            'node. To mimic the filesystem like structure in the
                            ' LdapUrl format, handled above, our root was a full 
                            ' LDAP path, now we are just adding relative nodes so
                            ' will have to get rid of the full LDAP path that is 
                            ' returned in most cases.
                            'e.g. path name will appear as 
                            ' "LDAP://DOMAIN.COM/CN=XXXXXX,OU=MARKETING,DC=DOMAIN,DC=COM
                            ' we need to get rid of LDAP://DOMAIN.COM part.
                            ' we only code for those two cases, A connection bound to
                            ' some other entity will not be named with "LDAP://"

                            Dim nnode As TreeNode = nod.Nodes.Add(Mid(.Name, 4, Len(.Name)))
                            Path = Mid(.Path, 8, Len(.Path))
                            ' store the path in the node tag
                            nnode.Tag = Mid(.Path, 8, .Path.Length())
                            'add a dummy node in the sub-folder, just in case
                            nnode.Nodes.Add(DUMMY)
                            ' Set the icon for any possible new element we find
                            ' examine the distinguishedName and ClassName

                            Select Case UCase(.SchemaClassName)
                                ' Organizational units and containers share the same closed and
                                ' open folder icons, 3 and 4.
                                Case "ORGANIZATIONALUNIT"
                                    nnode.ImageIndex = 3
                                    nnode.SelectedImageIndex = 4
                                Case "CONTAINER"
                                    nnode.ImageIndex = 3
                                    nnode.SelectedImageIndex = 4
                                Case "COMPUTER"

                                    nnode.ImageIndex = 8
                                    nnode.SelectedImageIndex = 8
                                Case "USER"
                                    nnode.ImageIndex = 4

                                    nnode.SelectedImageIndex = 4
                                Case "GROUP"
                                    nnode.ImageIndex = 12
                                    nnode.SelectedImageIndex = 12
                                Case Else
                                    'Unknown
                                    nnode.ImageIndex = 5
                                    nnode.SelectedImageIndex = 5
                            End Select


                            nnode = Nothing
                        End If

                    End With
                    ' Each child entry is disposed after its node is built, and the parent entry
                    ' is disposed after the loop.
                    SubDirEntry.Dispose()
                Next
            End With
            de.Dispose()
        Catch tcatch As Exception
            MsgBox("Error " & tcatch.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when any ListView1 row's first column equals st without regard to case.
    ''' Otherwise it returns False, which includes the case of an empty list.
    ''' </summary>
    Private Function Isdupe(ByVal st As String) As Boolean
        ' Checks listview1 for duplicate entry
        Dim ts As String
        Dim ip As Integer
        For ip = 0 To ListView1.Items.Count - 1
            ts = ListView1.Items(ip).Text
            If st.ToUpper = ts.ToUpper Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Adds the current selection to ListView1 as a target. From the tree it adds the selected
    ''' node's Tag marked "Domain". From ListBox1 it adds each selected machine marked "local" or
    ''' "Domain" according to ComboBox1. Entries already present are skipped silently.
    ''' </summary>
    Private Sub Addit()
        If tv.Visible = True Then
            If tv.SelectedNode Is Nothing Then Exit Sub
            If Isdupe(tv.SelectedNode.Tag) = False Then
                Dim Fields(1) As String


                Fields(0) = tv.SelectedNode.Tag
                Fields(1) = "Domain"
                Dim MemberItems() As String


                MemberItems = Fields
                Dim lvitem As New ListViewItem(MemberItems)
                ListView1.Items.Add(lvitem)
            End If
        Else
            Dim lbcounter As Integer

            ' Every selected machine is handled, so one click can add several targets.
            For Each lbcounter In ListBox1.SelectedIndices
                Select Case ComboBox1.SelectedIndex
                    Case 0
                        If Isdupe(ListBox1.Items(lbcounter)) = False Then

                            Dim Fields(1) As String
                            Fields(0) = ListBox1.Items(lbcounter)
                            Fields(1) = "local"
                            Dim MemberItems() As String
                            MemberItems = Fields
                            Dim lvitem As New ListViewItem(MemberItems)
                            ListView1.Items.Add(lvitem)
                        End If
                    Case 1
                        If Isdupe(ListBox1.Items(lbcounter)) = False Then
                            Dim Fields(1) As String
                            Fields(0) = ListBox1.Items(lbcounter)
                            Fields(1) = "Domain"
                            Dim MemberItems() As String
                            MemberItems = Fields
                            Dim lvitem As New ListViewItem(MemberItems)
                            ListView1.Items.Add(lvitem)
                        End If
                End Select
            Next lbcounter
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Addit()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Setting DialogResult closes the form when it is shown as a dialog and passes Cancel back
        ' to the caller.
        DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Shows the pattern controls for sequential mode or the import button, separator choice and
    ''' imported list for file mode. Button1_Click reads whichever set belongs to the current index.
    ''' </summary>
    Private Sub creselect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles creselect.SelectedIndexChanged
        Select Case creselect.SelectedIndex
            Case 0
                ListView2.Visible = False
                bnimport.Visible = False
                rbcs.Visible = False
                rbts.Visible = False
                Label1.Visible = True
                Label2.Visible = True
                Label3.Visible = True
                Label4.Visible = True
                TextBox1.Visible = True
                slow.Visible = True
                shigh.Visible = True
            Case 1
                Label1.Visible = False
                Label2.Visible = False
                Label3.Visible = False
                Label4.Visible = False
                TextBox1.Visible = False
                slow.Visible = False
                shigh.Visible = False
                ListView2.Visible = True
                bnimport.Visible = True
                rbcs.Visible = True
                rbts.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' The fixed password box can only be edited while RadioButton3 is checked.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked = True Then
            setpass.Enabled = True
        Else
            setpass.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Replaces ListView2 with one row per line of the chosen file. Each line is split on tabs or
    ''' commas, the first field becoming the row text and the rest its subitems. A blank line gives
    ''' a row with empty text.
    ''' </summary>
    Private Sub bnimport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnimport.Click
        Dim Openfile As New OpenFileDialog
        Openfile.Filter = "Tab separated(*.txt)|*.txt|All files(*.*)|*.*"
        If Openfile.ShowDialog(Me) = DialogResult.OK Then
            Try
                Dim filename As String
                filename = Openfile.FileName
                Dim impread As StreamReader
                impread = New StreamReader(filename)
                Dim namestrip As String
                Dim itemparsed() As String
                Dim itmadd As ListViewItem
                ListView2.Items.Clear()
                Dim sepchar As Byte
                ' Tab is used only when rbts is checked. Otherwise comma is used, including when
                ' neither option is checked.
                If rbts.Checked = True Then
                    sepchar = 1
                Else
                    sepchar = 2
                End If
                namestrip = impread.ReadLine
                Do Until namestrip Is Nothing
                    Select Case sepchar
                        Case 1
                            itemparsed = namestrip.Split(New Char() {ControlChars.Tab})
                        Case 2
                            itemparsed = namestrip.Split(New Char() {","c})
                    End Select
                    itmadd = New ListViewItem(itemparsed)
                    ListView2.Items.Add(itmadd)
                    namestrip = impread.ReadLine
                Loop
                impread.Close()
            Catch ex As Exception
                MsgBox("Error " & ex.Message)
            End Try

        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Double-clicking a machine adds it as a target, like Button4.
    ''' </summary>
    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        Addit()
    End Sub


    ''' <summary>
    ''' Double-clicking a tree node adds its Tag as a domain target.
    ''' </summary>
    Private Sub tv_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.DoubleClick
        Addit()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Double-clicking in ListView1 removes the selected targets, like Button5.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Removeit()
    End Sub
End Class
