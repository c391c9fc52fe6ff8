' Lets the user pick which workgroups, NT domains and Active Directory domains or containers a
' device search covers, and stores that choice together with the server, workstation and Windows
' filters. The constructor fills TreeView1 with one root node per entry in the GLobals domain
' lists, and each node carries a placeholder child. Expanding a node replaces the placeholder with
' the directory children read over LDAP. The add buttons copy tree nodes into ListView1 as rows
' whose Tag is the node Tag. The OK handler gathers those tags into GLobals.SelectedDomains, saves
' them with the options and may write them to Search.def, using an include bit mask of 1, 2 and 4
' that the load handler decodes the same way.
Option Explicit On
Imports System.DirectoryServices
Imports System.Management
Imports System.Net.Sockets
Imports System.ComponentModel
Imports System.Windows.Forms




Public Class frSearchCri
    Inherits System.Windows.Forms.Form


    Event Browse(ByVal Domname As String)

    ''' <summary>
    ''' When True, GetSubFolders adds only organizationalUnit, builtinDomain and container children,
    ''' so expansion shows structure rather than individual objects; the load handler sets it True.
    ''' </summary>
    Private ShowOnlyOu As Boolean
    ''' <summary>
    ''' Placeholder child added under every new node so the TreeView shows an expand glyph before
    ''' the real children are read; TreeView1_BeforeExpand clears it before loading.
    ''' </summary>
    Private DUMMY As Object = "_DUMMY"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call


        Startit()

    End Sub


    Private Sub showdomains()
        StartIt_New()
    End Sub
    '------------------------------------------------------------------------------------------
    Private Function GetworkgroupType(ByRef domain As String) As Object
        Dim qq As CNetEnum = New CNetEnum
        '*
        '* Description
        '*   This Function will Get The type of domain 
        '*

        On Error Resume Next
        Dim DC As String
        Dim JNK As String
        Dim hRoot As ActiveDs.IADs
        Dim ho As ActiveDs.IADs
        Dim tvar As Object
        Dim mixed As Object
        Dim dname As Object
        Dim pdc_OK As Boolean


        Cursor.Current = Cursors.WaitCursor

        ' Classifies a name: an empty primary DC answer gives "WORKGROUP", and a failure at any
        ' LDAP step sets "DOMAIN(NT)". On Error Resume Next keeps running and Err is not cleared
        ' between steps, so once one step fails each later Err check also sees the error and
        ' overwrites the status bar text with its own message.
        DC = qq.GetPrimaryDC(domain)


        If Len(DC) > 0 Then
            pdc_OK = True
        Else
            pdc_OK = False
            GetworkgroupType = "WORKGROUP"
            Exit Function
        End If


        Dim root As String

        JNK = "LDAP://" & domain


        ' Binding to rootDSE is the first LDAP contact; if no directory answers for the name, it
        ' is reported as an NT-style domain and the function stops here.
        hRoot = CType(GetObject(JNK & "/rootDSE"), ActiveDs.IADs)
        If Err.Number = 0 Then
        Else
            GetworkgroupType = "DOMAIN(NT)"
            Exit Function
        End If

        tvar = hRoot.Get("defaultNamingContext")

        If Err.Number = 0 Then
        Else
            GetworkgroupType = "DOMAIN(NT)"
            BailOnFailure(Err.Number, "error during  defaultnamingcontext")
        End If

        root = "LDAP://" & CStr(hRoot.Get("defaultNamingContext"))

        ' The default naming context, e.g. "DC=corp,DC=local", is appended to the server name so
        ' the bind reaches the domain object itself, whose ntMixedDomain and name attributes are
        ' read next.
        ho = CType(GetObject(JNK & "/" & tvar), ActiveDs.IADs)
        If Err.Number = 0 Then

        Else
            GetworkgroupType = "DOMAIN(NT)"
            BailOnFailure(Err.Number, "Error during Getobject")
        End If


        mixed = ho.Get("ntMixedDomain")
        If Err.Number = 0 Then

        Else
            GetworkgroupType = "DOMAIN(NT)"
            BailOnFailure(Err.Number, "Error during ntmixeddomain")
        End If
        dname = ho.Get("name")
        If Err.Number = 0 Then

        Else
            GetworkgroupType = "DOMAIN(NT)"
            BailOnFailure(Err.Number, "Error during get name")
        End If


        ' ntMixedDomain is expected to be 0 or 1; any other value is only reported to the status
        ' bar, and neither mode changes the return value.
        If mixed = 0 Then
        ElseIf mixed = 1 Then
        Else
            BailOnFailure(Err.Number, "Invalid NTMixedDomain value:" & mixed)
        End If

        hRoot = Nothing
        ho = Nothing
        Cursor.Current = Cursors.Default
    End Function

    '--------------------------------------------------------------------------------------
    Private Sub GetDomainType(ByRef domain As String)
        ' Runs the same rootDSE, naming context, domain object, ntMixedDomain and name chain as
        ' GetworkgroupType, without the primary DC test; it returns nothing, so its only visible
        ' effect is a status bar message on a failed step.
        On Error Resume Next
        Dim JNK As String
        Dim ho As ActiveDs.IADs
        Dim hRoot As ActiveDs.IADs
        Dim mixed As Object
        Dim dname As Object
        Dim root As String
        Dim tvar As Object

        Cursor.Current = Cursors.WaitCursor


        JNK = "LDAP://" & domain

        hRoot = CType(GetObject(JNK & "/rootDSE"), ActiveDs.IADs)
        If Err.Number = 0 Then

        Else
            BailOnFailure(Err.Number, "error during  rootdse")
        End If

        tvar = hRoot.Get("defaultNamingContext")

        If Err.Number = 0 Then

        Else
            BailOnFailure(Err.Number, "error during  defaultnamingcontext")
        End If

        root = "LDAP://" & CStr(hRoot.Get("defaultNamingContext"))

        ho = CType(GetObject(JNK & "/" & tvar), ActiveDs.IADs)
        If Err.Number = 0 Then

        Else
            BailOnFailure(Err.Number, "Error during Getobject")
        End If


        mixed = ho.Get("ntMixedDomain")
        If Err.Number = 0 Then

        Else
            BailOnFailure(Err.Number, "Error during ntmixeddomain")
        End If
        dname = ho.Get("name")
        If Err.Number = 0 Then

        Else
            BailOnFailure(Err.Number, "Error during get name")
        End If


        If mixed = 0 Then
        ElseIf mixed = 1 Then

        Else
            BailOnFailure(Err.Number, "Invalid NTMixedDomain value:" & mixed)
        End If

        hRoot = Nothing
        ho = Nothing
        Cursor.Current = Cursors.Default
    End Sub
    '---------------------------------------------------------------------------
    Private Function GetDomainFQDN(ByVal s As String) As String
        'try to get the lanb dom name from the fqdn.

        On Error Resume Next
        ' Returns the default naming context of the directory reached through s, e.g.
        ' "DC=corp,DC=local" for "corp.local". A failed rootDSE bind leaves the result Nothing,
        ' and a failed attribute read returns an empty string, each after a status bar message.
        Dim JNK As String
        Dim hRoot As ActiveDs.IADs
        Dim tvar As Object


        Cursor.Current = Cursors.WaitCursor

        JNK = "LDAP://" & s

        hRoot = CType(GetObject(JNK & "/rootDSE"), ActiveDs.IADs)
        If Err.Number = 0 Then

        Else
            BailOnFailure(Err.Number, " " & s & " error during  rootdse")
            Exit Function
        End If

        tvar = hRoot.Get("defaultNamingContext")

        If Err.Number = 0 Then

        Else
            BailOnFailure(Err.Number, " " & s & " error during  defaultnamingcontext")
            Return ""
        End If

        Return CStr(tvar)
    End Function

    '---------------------------------------------------------------------------
    Private Sub BailOnFailure(ByRef ecode As Short, ByRef errtext As String)
        ' Shows the code and text in the status bar only and does not stop the caller;
        ' GetDomainFQDN exits on its own, while the other LDAP helpers carry on under On Error
        ' Resume Next.
        StatusBar1.Text = "Error:" & CStr(ecode) & vbCrLf & errtext
    End Sub
    '------------------------------------------------------------------------------
    Private Sub StartIt_New()
        ' Adds a root node per entry of the three domain lists using each entry's ToString,
        ' without clearing the tree first. Unlike Startit, Active Directory nodes keep Tag equal
        ' to Text, so GetSubFolders binds them by that text rather than by a distinguished name.
        Dim Domcol As DomainList
        Dim newnod As TreeNode
        Dim mytree As TreeNode
        Dim buf As String
        For Each Domcol In GLobals.Win_WorkGroups
            buf = Domcol.ToString
            mytree = TreeView1.Nodes.Add(buf)
            mytree.Nodes.Add(DUMMY)
            mytree.Tag = mytree.Text
            mytree.ImageIndex = 11
            mytree.SelectedImageIndex = 11
            mytree = Nothing
        Next

        For Each Domcol In GLobals.NT_DomainList
            buf = ((Domcol).ToString)
            newnod = TreeView1.Nodes.Add(buf)
            newnod.Nodes.Add(DUMMY)
            newnod.Tag = newnod.Text
            newnod.ImageIndex = 11
            newnod.SelectedImageIndex = 11
            newnod = Nothing
        Next

        For Each Domcol In GLobals.AD_DomainList
            buf = Domcol.ToString
            mytree = TreeView1.Nodes.Add(buf)
            mytree.Nodes.Add(DUMMY)
            mytree.Tag = mytree.Text
            mytree.ImageIndex = 0
            mytree.SelectedImageIndex = 0
            mytree = Nothing
        Next

    End Sub
    '----------------------------------------------------------------------------------
    Private Sub Startit()
        ' Rebuilds the tree from scratch. Workgroups and NT domains get image 11, which
        ' GetSubFolders treats as having no children; Active Directory domains get image 0 and are
        ' resolved through ADDevClass.GetDomainFQDN.
        Dim i As Integer


        Dim ddom As CEnumDomains = New CEnumDomains

        Dim tn As TreeNode
        Dim ex As TreeNode
        Dim dhostname As String

        TreeView1.Nodes.Clear()


        For i = 0 To GLobals.Win_WorkGroups.Count - 1
            tn = TreeView1.Nodes.Add(GLobals.Win_WorkGroups.Item(i).Name)
            tn.Nodes.Add(DUMMY)
            tn.Tag = tn.Text
            tn.ImageIndex = 11
            tn.SelectedImageIndex = 11
            tn = Nothing
        Next

        For i = 0 To GLobals.NT_DomainList.Count - 1
            ex = TreeView1.Nodes.Add(GLobals.NT_DomainList.Item(i).Name)
            ex.Nodes.Add(DUMMY)
            ex.Tag = ex.Text
            ex.ImageIndex = 11
            ex.SelectedImageIndex = 11
            ex = Nothing
        Next


        Dim OU As ADDevClass
        OU = New ADDevClass

        Dim dtext As String
        For i = 0 To GLobals.AD_DomainList.Count - 1

            ' Text and Tag differ for directory nodes: a distinguished name such as
            ' "DC=corp,DC=local" becomes the label "corp.local", while Tag keeps the full name.
            ' The add buttons rely on Text differing from Tag, and GetSubFolders relies on the
            ' "DC=" prefix, to treat the node as a directory container.
            dhostname = OU.GetDomainFQDN(GLobals.AD_DomainList.Item(i).Name)
            dtext = dhostname
            dtext = dtext.Replace("DC=", "")
            dtext = dtext.Replace(",", ".")

            tn = TreeView1.Nodes.Add(dtext)
            tn.Nodes.Add(DUMMY)

            tn.Tag = dhostname
            tn.ImageIndex = 0
            tn.SelectedImageIndex = 0
            tn = Nothing
        Next
        OU = Nothing

    End Sub

    ''' <summary>
    ''' Commits the dialog: copies the three filter check boxes and the include options into
    ''' GLobals, collects every ListView1 row Tag into SelectedDomains, rejects an empty selection
    ''' that has no include option, then saves and returns OK.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '======================================================================================
        '* Description
        '*   Save the criteria and save if neccesary.
        '*
        '======================================================================================

        If sServers.Checked = True Then
            GLobals.ShowServers = True
        Else
            GLobals.ShowServers = False
        End If
        If sWorkstations.Checked = True Then
            GLobals.ShowWorkstations = True
        Else
            GLobals.ShowWorkstations = False
        End If
        If sWindows.Checked = True Then
            GLobals.ShowWindows = True
        Else
            GLobals.ShowWindows = False
        End If
        Dim tcol As Collection
        tcol = New Collection

        ' IncludeOpt starts at noinclude; domonly is chosen only when cbo is both enabled and
        ' checked, otherwise a checked cbinclude means includeall.
        GLobals.IncludeOpt = GLobals.IncludeOpts.noinclude
        If cbinclude.Checked = True Then
            If cbo.Enabled And cbo.Checked Then
                GLobals.IncludeOpt = GLobals.IncludeOpts.domonly
            Else
                GLobals.IncludeOpt = GLobals.IncludeOpts.includeall
            End If
        End If
        If cbnonwin.Enabled And cbnonwin.Checked Then
            GLobals.IncNonWin = True
        Else
            GLobals.IncNonWin = False
        End If
        ' Tags, not display names, are saved: directory rows store distinguished names such as
        ' "OU=Sales,DC=corp,DC=local", and workgroup or NT domain rows store their plain names.
        For Each nxtitem As ListViewItem In ListView1.Items
            tcol.Add(nxtitem.Tag)
        Next
        GLobals.SelectedDomains = tcol
        ' SelectedDomains and the flags have already been written at this point, so an empty
        ' selection keeps the dialog open but leaves GLobals updated.
        If tcol.Count = 0 And cbnonwin.Checked = False And cbinclude.Checked = False Then
            MsgBox("no items selected.  Please select a domain, workgroup or include option")
            Exit Sub
        End If

        Dim i As Integer

        i = 0


        ' Packs the include options into a bit mask that the load handler decodes: 1 include, 2
        ' domains only, 4 non-Windows devices. For example, include plus non-Windows without
        ' domains only gives 1 Or 4 = 5; with cbinclude unchecked the mask is 0 whatever the other
        ' boxes show.
        If Not cbinclude.Checked Then
            i = 0
        Else
            i = i Or 1 'include
            If cbo.Checked Then i = i Or 2 'only domains
            If cbnonwin.Checked Then i = i Or 4 'include non windows devices
        End If

        ' DiscoverMethod is passed through unchanged; this form has no control for it.
        GLobals.SaveSearchOpts(GLobals.ShowServers, GLobals.ShowWorkstations, GLobals.ShowWindows, GLobals.DiscoverMethod, tcol, i)

        ' Writes one tag per line to Search.def in DefDir, replacing any earlier file; a write
        ' error shows a message, but the dialog still closes with OK.
        If sDefault.Checked = True Then


            Dim dlist As System.IO.FileInfo
            Dim awriter As System.IO.StreamWriter
            Try
                dlist = New System.IO.FileInfo(GLobals.DefDir & "Search.def")
                awriter = dlist.CreateText
                Dim nnx As String
                For Each nnx In tcol
                    awriter.WriteLine(nnx)
                Next nnx
                awriter.Close()
            Catch
                MsgBox("Error writing to " & GLobals.DefDir & "Search.def")
            End Try
        End If


        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub


    ''' <summary>
    ''' Option state is set in two passes: first from GLobals.IncludeOpt and IncNonWin, then from
    ''' the saved options returned by GetSearchOpts, so the saved record wins when the two differ.
    ''' </summary>
    Private Sub frSearchCri_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ShowOnlyOu = True
        Select Case GLobals.IncludeOpt


            Case GLobals.IncludeOpts.noinclude
                cbo.Enabled = False
            Case GLobals.IncludeOpts.includeall
                cbo.Enabled = True
                cbinclude.Checked = True

            Case GLobals.IncludeOpts.domonly
                cbinclude.Checked = True
                cbo.Enabled = True
                cbo.Checked = True

        End Select
        ' cbnonwin follows cbinclude: it is enabled with the stored IncNonWin value when
        ' including, otherwise disabled and cleared.
        If cbinclude.Checked Then
            cbnonwin.Enabled = True
            cbnonwin.Checked = GLobals.IncNonWin
        Else
            cbnonwin.Enabled = False
            cbnonwin.Checked = False
        End If


        Dim dopts() As String
        '* Description
        '*   Retrieves the current criteria selections
        dopts = GLobals.GetSearchOpts

        ' The first three saved fields hold the server, workstation and Windows filters; Val turns
        ' "1" into 1, and any text whose numeric value is not 1, including an empty field, leaves
        ' the filter off.
        If Val(dopts(0)) = 1 Then
            GLobals.ShowServers = True
        Else
            GLobals.ShowServers = False
        End If

        If Val(dopts(1)) = 1 Then
            GLobals.ShowWorkstations = True
        Else
            GLobals.ShowWorkstations = False
        End If
        If Val(dopts(2)) = 1 Then
            GLobals.ShowWindows = True
        Else
            GLobals.ShowWindows = False
        End If

        If GLobals.ShowServers = True Then
            sServers.Checked = True
        Else
            sServers.Checked = False
        End If

        If GLobals.ShowWorkstations = True Then
            sWorkstations.Checked = True
        Else
            sWorkstations.Checked = False
        End If
        If GLobals.ShowWindows = True Then
            sWindows.Checked = True
        Else
            sWindows.Checked = False
        End If

        Dim po As Integer
        ' Field 4 is the bit mask written by the OK handler. Any nonzero value checks cbinclude,
        ' whose CheckedChanged handler enables cbo and cbnonwin when the state changes, and then
        ' bits 2 and 4 set those boxes; for a mask of 5, cbo ends unchecked and cbnonwin checked.
        po = CInt(Val(dopts(4)))
        If (po And -1) <> 0 Then
            cbinclude.Checked = True
            cbo.Checked = ((po And 2) = 2)
            cbnonwin.Checked = ((po And 4) = 4)
        Else
            cbinclude.Checked = False
        End If


    End Sub

    ''' <summary>
    ''' Closes by disposing the form without setting DialogResult to OK; nothing is saved, though
    ''' the load handler has already reloaded the filter flags in GLobals.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Dispose()
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    '-----------------------------------------------------------------------------------

    Private Sub TreeView1_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand


        ' Images 1 and 2 are swapped on expand, and BeforeCollapse swaps ImageIndex back; nodes
        ' with any other image keep it.
        Select Case e.Node.ImageIndex
            Case 1
                e.Node.ImageIndex = 2
                e.Node.SelectedImageIndex = 2
            Case 2
                e.Node.ImageIndex = 1
                e.Node.SelectedImageIndex = 1
        End Select

        Try
            ' Clearing removes the placeholder and any children from an earlier expansion, so each
            ' expand re-reads the directory, and a node with no children ends with none shown.
            e.Node.Nodes.Clear()
            Me.Cursor = Cursors.WaitCursor
            GetSubFolders(e.Node)
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MessageBox.Show(ex.ToString, Me.Text)
        End Try
    End Sub
    '-----------------------------------------------------------------------------------
    Private Sub GetSubFoldersO(ByVal nod As TreeNode)
        Dim de As DirectoryEntry
        Dim ishn As Boolean = True
        Dim adp As String
        Try
            If InStr(CStr(nod.Tag), "DC=") = 1 Then
                de = New DirectoryEntry("LDAP://" & nod.Text)
            Else
                adp = CStr(nod.Tag)
                If nod.ImageIndex = 11 Then
                    'Nothing under here-yet
                    Exit Sub
                End If

                de = New DirectoryEntry("LDAP://" & adp)
            End If

            For Each subde As DirectoryEntry In de.Children

                If ShowOnlyOu Then
                    Select Case UCase$(subde.SchemaClassName)
                        Case "ORGANIZATIONALUNIT", "BUILTINDOMAIN"
                            ishn = True
                        Case "CONTAINER"
                            ishn = True
                        Case Else
                            ishn = False
                    End Select

                Else
                    ishn = True
                End If
                If ishn Then
                    Dim newnode As TreeNode = nod.Nodes.Add(Mid(subde.Name, 4, Len(subde.Name)))
                    adp = Mid(subde.Path, 8, Len(subde.Name)) & "," & CStr(nod.Tag)
                    newnode.Tag = adp
                    newnode.Nodes.Add(DUMMY)
                    Select Case UCase$(subde.SchemaClassName)
                        Case "ORGANIZATIONALUNIT", "BUILTINDOMAIN"
                            newnode.ImageIndex = 1
                            newnode.SelectedImageIndex = 1
                        Case "CONTAINER"
                            newnode.ImageIndex = 1
                            newnode.SelectedImageIndex = 1
                        Case "COMPUTER"
                            newnode.ImageIndex = 8
                            newnode.SelectedImageIndex = 8
                        Case "USER"
                            newnode.ImageIndex = 4
                            newnode.SelectedImageIndex = 4
                        Case "GROUP"
                            newnode.ImageIndex = 12
                            newnode.SelectedImageIndex = 12
                        Case Else
                            newnode.ImageIndex = 5
                            newnode.SelectedImageIndex = 5
                            StatusBar1.Text = "Unable to find class " & subde.SchemaClassName
                    End Select

                    newnode = Nothing

                End If

            Next
        Catch ex As Exception
            GLobals.ZAddtolog("Error enumerating directory for " & nod.Text & ".  " & ex.Message)
            MsgBox("Error enumerating directory for " & nod.Text & ".  Make sure you have the appropriate permissions.")
        End Try

    End Sub
    '-----------------------------------------------------------------------------------
    Private Sub GetSubFolders(ByVal nod As TreeNode)
        Dim de As DirectoryEntry
        Dim ishn As Boolean = True
        Dim adp As String
        Dim smp As String
        Try
            If InStr(CStr(nod.Tag), "DC=") = 1 Then
                de = New DirectoryEntry("LDAP://" & nod.Text)
            Else
                adp = CStr(nod.Tag)
                If nod.ImageIndex = 11 Then
                    'Nothing under here-yet
                    Exit Sub
                End If

                de = New DirectoryEntry("LDAP://" & adp)
            End If


            ' Each accepted child gets its own placeholder so it can be expanded in turn, and each
            ' child entry is disposed after use, as is the parent entry. Any error, such as
            ' missing permissions, is logged and reported once for the whole node.
            For Each subde As DirectoryEntry In de.Children

                If ShowOnlyOu Then

                    Select Case UCase$(subde.SchemaClassName)

                        Case "ORGANIZATIONALUNIT", "BUILTINDOMAIN"
                            ishn = True
                        Case "CONTAINER"
                            ishn = True
                        Case Else
                            ishn = False
                    End Select

                Else
                    ishn = True
                End If

                If ishn Then

                    smp = subde.Name
                    smp = Mid(smp, 4, smp.Length)
                    Dim newnode As TreeNode = nod.Nodes.Add(smp)
                    adp = nod.Tag & "/" & smp
                    newnode.Tag = Mid(subde.Path, 8, subde.Path.Length)

                    newnode.Nodes.Add(DUMMY)

                    ' Images are 1 for organizational units, builtin domains and containers, 8 for
                    ' computers, 4 for users, 12 for groups and 5 for anything else, with the
                    ' unknown class shown in the status bar. While ShowOnlyOu is True, only the
                    ' first group reaches this point.
                    Select Case UCase$(subde.SchemaClassName)

                        Case "ORGANIZATIONALUNIT", "BUILTINDOMAIN"
                            newnode.ImageIndex = 1
                            newnode.SelectedImageIndex = 1
                        Case "CONTAINER"
                            newnode.ImageIndex = 1
                            newnode.SelectedImageIndex = 1
                        Case "COMPUTER"
                            newnode.ImageIndex = 8
                            newnode.SelectedImageIndex = 8
                        Case "USER"
                            newnode.ImageIndex = 4
                            newnode.SelectedImageIndex = 4
                        Case "GROUP"
                            newnode.ImageIndex = 12
                            newnode.SelectedImageIndex = 12
                        Case Else
                            newnode.ImageIndex = 5
                            newnode.SelectedImageIndex = 5
                            StatusBar1.Text = "Unable to find class " & subde.SchemaClassName
                    End Select

                    newnode = Nothing
                End If
                subde.Dispose()
            Next
            de.Dispose()
        Catch ex As Exception
            GLobals.ZAddtolog("Error enumerating directory for " & nod.Text & ".  " & ex.Message)
            MsgBox("Error enumerating directory for " & nod.Text & ".  Make sure you have the appropriate permissions.")
        End Try
    End Sub

    ''' <summary>
    ''' Only ImageIndex is swapped here, so SelectedImageIndex keeps the value set on the last
    ''' expand.
    ''' </summary>
    Private Sub TreeView1_BeforeCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        Select Case e.Node.ImageIndex
            Case 1
                e.Node.ImageIndex = 2
            Case 2
                e.Node.ImageIndex = 1

        End Select

    End Sub

    Private Function IsInSelectionList(ByVal s As String) As Object

    End Function


    '----------------------------------------------------------------------------------
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Adds the selected tree node as one ListView1 row holding the display path, the label and
        ' the current server, workstation and Windows flags as "Y" or "N"; the row Tag is the node
        ' Tag, which the OK handler saves.
        Dim bname As String
        Dim flag As String
        Dim s As String
        Dim f As String
        Dim w As String

        If TreeView1.SelectedNode Is Nothing Then Exit Sub

        Try
            If sServers.Checked = True Then
                s = "Y"
            Else
                s = "N"
            End If
            If sWorkstations.Checked = True Then
                f = "Y"
            Else
                f = "N"
            End If
            If sWindows.Checked = True Then
                w = "Y"
            Else
                w = "N"
            End If
            If Not TreeView1.SelectedNode.IsSelected Then
                Exit Sub
            End If

            ' Text differing from Tag marks a directory node whose Tag is a distinguished name;
            ' for workgroups and NT domains the two are equal and the label is used.
            If UCase(TreeView1.SelectedNode.Text) <> UCase(TreeView1.SelectedNode.Tag) Then
                'This item is a container, use it's tag as the menu name
                flag = CStr(TreeView1.SelectedNode.Tag)
                bname = TreeView1.SelectedNode.Text
            Else
                flag = TreeView1.SelectedNode.Text
                bname = TreeView1.SelectedNode.Text
            End If

            ' The display path is computed before the duplicate check; flag equals the Tag stored
            ' on each row, so adding the same node twice is skipped without a message.
            Dim fullname As String = Me.FixnameForOU(flag)

            'Don't add duplicate ou
            If Me.IsADupeOU(flag) Then Exit Sub
            Dim subitem(4) As String
            subitem(0) = fullname
            subitem(1) = bname
            subitem(2) = s
            subitem(3) = f
            subitem(4) = w
            Dim listobj As ListViewItem = New ListViewItem(subitem)
            listobj.Tag = TreeView1.SelectedNode.Tag
            ListView1.Items.Add(listobj)
        Catch ex As Exception
            GLobals.ZAddtolog("Fsearchcrit: error " & ex.Message)
        End Try



    End Sub

    ''' <summary>
    ''' Duplicates are judged on the row tag, ignoring case, so containers with the same OU path
    ''' in two domains stay distinct.
    ''' </summary>
    Private Function IsADupeOU(ByVal s1 As String) As Boolean
        If ListView1.Items.Count = 0 Then Return False

        Dim i As Integer
        Dim s2 As String
        For i = 0 To ListView1.Items.Count - 1
            s2 = CStr(ListView1.Items(i).Tag).ToUpper
            If s2.ToUpper = s1.ToUpper Then
                Return True
            End If
        Next i
        Return False

    End Function

    ''' <summary>
    ''' Turns a distinguished name into a readable path. A name starting with "DC=" becomes dotted,
    ''' so "DC=corp,DC=local" gives "corp.local". Otherwise everything from ",DC=" on is cut and OU
    ''' levels are joined by "/", so "OU=Sales,OU=East,DC=corp,DC=local" gives "Sales/East". Names
    ''' without DC=, OU= or CN= parts pass through unchanged, and any exception returns the input as
    ''' is.
    ''' </summary>
    Private Function FixnameForOU(ByVal s1 As String) As String
        Try


            Dim dhostname As String = s1
            Dim i As Integer


            If InStr(dhostname.ToUpper, "DC=") = 1 Then
                'This is not a name, but a distinguished path name for the ou
                dhostname = Mid(dhostname, 4, dhostname.Length)
                dhostname = dhostname.Replace(",DC=", ".")
            Else
                ' InStr is 1-based, so Mid from 1 for i - 1 characters keeps exactly the text
                ' before ",DC=".
                i = InStr(dhostname.ToUpper, ",DC=")
                If i > 0 Then
                    dhostname = Mid(dhostname, 1, i - 1)
                End If
            End If
            dhostname = dhostname.Replace(",DC=", ".")
            dhostname = dhostname.Replace("DC=", "")
            dhostname = dhostname.Replace(",OU=", "/")
            dhostname = dhostname.Replace("OU=", "")
            dhostname = dhostname.Replace("CN=", "")


            Return dhostname
        Catch ex As Exception
            GLobals.ZAddtolog("FixnameForOu: Error in name " & s1 & ".  " & ex.Message)
            Return s1
        End Try
    End Function

    ''' <summary>
    ''' Removes every selected row. The indices are stored back to front, so with rows 1, 3 and 4
    ''' selected, delitem holds 4, 3, 1; the higher rows go first, and the lower indices stay valid
    ''' as items shift.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Dim i As Integer
        Dim cnt As Integer
        If ListView1.SelectedIndices.Count = 0 Then Exit Sub
        cnt = ListView1.SelectedIndices.Count - 1
        Dim delitem(cnt) As Integer


        For Each i In ListView1.SelectedIndices
            delitem(cnt) = i
            cnt = cnt - 1
        Next

        For cnt = 0 To delitem.Length - 1
            ListView1.Items.RemoveAt(delitem(cnt))
        Next


    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    '------------------------------------------------
    Private Sub ListView1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub


    '----------------------------------------------------------------------------------
    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '
        '
        'Add the entire tree at each place
        Dim bname As String
        Dim flag As String
        Dim tnode As TreeNode


        Dim s As String
        Dim f As String
        Dim w As String


        ' Adds every top-level tree node as a row, using the same label, path and duplicate rules
        ' as Button4_Click; the walk follows NextNode only, so expanded children are never added.
        If sServers.Checked = True Then
            s = "Y"
        Else
            s = "N"
        End If
        If sWorkstations.Checked = True Then
            f = "Y"
        Else
            f = "N"
        End If
        If sWindows.Checked = True Then
            w = "Y"
        Else
            w = "N"
        End If
        If TreeView1.Nodes.Count = 0 Then Exit Sub
        tnode = TreeView1.Nodes(0)

        Do
            If UCase(tnode.Text) <> UCase(tnode.Tag) Then
                'This item is a container, use it's tag as the menu name
                flag = CStr(tnode.Tag)
                bname = tnode.Text
            Else
                flag = tnode.Text
                bname = tnode.Text
            End If

            Dim fullname As String = Me.FixnameForOU(flag)


            'Don't add duplicate ou
            If Me.IsADupeOU(flag) Then
            Else

                Dim subitem(4) As String
                subitem(0) = fullname
                subitem(1) = bname
                subitem(2) = s
                subitem(3) = f
                subitem(4) = w
                Dim listobj As ListViewItem = New ListViewItem(subitem)

                listobj.Tag = tnode.Tag
                ListView1.Items.Add(listobj)

            End If

            If tnode.NextNode Is Nothing Then
                Exit Do
            Else
                tnode = tnode.NextNode
            End If

        Loop

    End Sub

    ''' <summary>
    ''' Opens the help file at the "DevDiscover.htm" topic.
    ''' </summary>
    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnhelp.Click
        System.Windows.Forms.Help.ShowHelp(Me, GLobals.Helpfile, "DevDiscover.htm")

    End Sub

    ''' <summary>
    ''' Unchecking cbinclude also clears cbnonwin, so the OK handler never records non-Windows
    ''' devices without the include option; cbo keeps its check but is disabled, and the OK handler
    ''' ignores it then.
    ''' </summary>
    Private Sub cbinclude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbinclude.CheckedChanged
        If cbinclude.Checked = True Then
            cbnonwin.Enabled = True
            cbo.Enabled = True
        Else
            cbnonwin.Enabled = False
            cbnonwin.Checked = False
            cbo.Enabled = False
        End If
    End Sub
End Class
