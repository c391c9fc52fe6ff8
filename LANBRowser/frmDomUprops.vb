' Lets the user pick NT and Active Directory domains or directory containers as search locations,
' choose user attributes to report, and build a where clause, then hands these selections to
' shared globals. The constructor runs FrmInit, which fills the domain list, the domain combo, the
' lazily loaded directory tree and the operator list, and asks a GetReportColumns instance for
' field names that arrive through its ShowData event. Locations move between the available list
' (ListView1) and the selected list (ListView2), and text matching keeps an entry from showing in
' both. Where-clause lines are appended to TextBox2 as quoted text and parsed again on OK or when
' saving a favorite. OK waits for the GlobalInUse flag to clear, then fills GlobalCollection and
' SearchStuff and closes the dialog only if the parse succeeded.
Option Strict Off

Public Class frmdomuprops : Inherits System.Windows.Forms.Form
    Private Initialized As Boolean = False
    Private SearchParms As GLobals.SearchParameters
    Private SelDeviceList As New System.Collections.Queue
    ''' <summary>
    ''' Set True in FrmInit before any list is filled; RefreshAllDevs, SelectionChanged and
    ''' GetFromList take their domain branch only while it is True.
    ''' </summary>
    Private DoingDomains As Boolean = False
    ''' <summary>
    ''' Cleared at the start of GetGlobalSelectionsDev and set True only after it finishes without
    ''' error; bnOk_Click reads it to decide whether to close with OK.
    ''' </summary>
    Private SelectionsDone As Boolean = False
    ''' <summary>
    ''' Placeholder child added under every expandable tree node so the expand glyph shows before
    ''' any children are loaded; BeforeExpand clears it and loads the real children.
    ''' </summary>
    Private Dummy As String = "working.."
    Private Const ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP As Integer = 4
    Private Const ADS_GROUP_TYPE_GLOBAL_GROUP As Integer = 2
    Private Const ADS_GROUP_TYPE_UNIVERSAL_GROUP As Integer = 8
    Private Const ADS_GROUP_TYPE_SECURITY_ENABLED As Integer = &H80000000
    ''' <summary>
    ''' Declared WithEvents so that fillcombobox_ShowData receives each ShowData value and adds it
    ''' to the Where1 field list.
    ''' </summary>
    Public WithEvents FillComboBox As GetReportColumns

    ''' <summary>
    ''' Load runs after the constructor, so FrmInit has already run by the time ListBox1 gets these
    ''' attribute names. The items selected here are later joined with ";" into OtherParameters(0),
    ''' and they also become the where-clause field list when the second tab is opened.
    ''' </summary>
    Private Sub frmDetailedQuery_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = DetailedQuery


        ListBox1.Items.Clear()
        ListBox1.Items.Add("description")
        ListBox1.Items.Add("department")
        ListBox1.Items.Add("initials")
        ListBox1.Items.Add("givenName")
        ListBox1.Items.Add("DisplayName")
        ListBox1.Items.Add("sn")
        ListBox1.Items.Add("middleName")
        ListBox1.Items.Add("AccountDisable")
        ListBox1.Items.Add("LockedOut")
        ListBox1.Items.Add("PasswordNotRequired")
        ListBox1.Items.Add("LastLogon")
        ListBox1.Items.Add("badPasswordTime")
        ListBox1.Items.Add("badPwdCount")
        ListBox1.Items.Add("accountExpires")
        ListBox1.Items.Add("passwordExpirationDate")
        ListBox1.Items.Add("passwordLastChanged")
        ListBox1.Items.Add("homeDirectory")
        ListBox1.Items.Add("scriptPath")
        ListBox1.Items.Add("userworkstations")
        ListBox1.Items.Add("primaryGroupID")
        ListBox1.Items.Add("ProfilePath")
        ListBox1.Items.Add("maxStorage")
        ListBox1.Items.Add("manager")
        ListBox1.Items.Add("personalTitle")
        ListBox1.Items.Add("generationQualifier")
        ListBox1.Items.Add("physicalDeliveryOfficeName")
        ListBox1.Items.Add("thumbNailPhoto")
        ListBox1.Items.Add("postalAddress")
        ListBox1.Items.Add("postalCode")
        ListBox1.Items.Add("mobile")
        ListBox1.Items.Add("telephoneNumber")
        ListBox1.Items.Add("homePhone")
        ListBox1.Items.Add("telphonePager")
        ListBox1.Items.Add("title")
        ListBox1.Items.Add("wwwHomePage")
        ListBox1.Items.Add("memberOf")

    End Sub
    Sub New()
        ' InitializeComponent has to run before FrmInit because FrmInit fills controls it creates.
        MyBase.New()
        InitializeComponent()
        Me.Text = GLobals.DetailedQuery
        FrmInit()

    End Sub
    ''' <summary>
    ''' Index 0 is "All", and SelectionChanged and RefreshAllDevs test SelectedIndex 0 for it. AD
    ''' names pass through FixName of their FQDN, the same form used for ListView1 rows and tree
    ''' labels, so the uppercase text comparisons in SelectionChanged can match them.
    ''' </summary>
    Sub ShowDomainTypes()
        Dim i As Integer
        ddbDomains.Items.Clear()
        ddbDomains.Items.Add("All")
        For i = 0 To NT_DomainList.Count - 1
            ddbDomains.Items.Add(NT_DomainList.Item(i).Name)
        Next i
        Dim mydevice As New ADDevClass

        For i = 0 To AD_DomainList.Count - 1

            ddbDomains.Items.Add(GLobals.FixName(mydevice.GetDomainFQDN(AD_DomainList.Item(i).Name)))
        Next i

        If ddbDomains.Items.Count > 0 Then ddbDomains.Text = ddbDomains.Items.Item(0)

    End Sub
    ''' <summary>
    ''' Rebuilds ListView1 with every NT and AD domain only while in domain mode with "All"
    ''' selected; other selections leave ListView1 as it is. Either way, it then removes from
    ''' ListView1 any row whose text exactly matches a row in ListView2.
    ''' </summary>
    Private Sub RefreshAllDevs()
        Dim J As Integer, i As Integer
        If DoingDomains Then
            Select Case ddbDomains.SelectedIndex
                Case 0
                    ListView1.Items.Clear()
                    For i = 0 To NT_DomainList.Count - 1
                        Dim buf(1) As String
                        buf(0) = NT_DomainList.Item(i).Name
                        buf(1) = "NT Domain"
                        Dim itm As New ListViewItem(buf)
                        ListView1.Items.Add(itm)
                    Next
                    Dim mydevice As New ADDevClass
                    For i = 0 To AD_DomainList.Count - 1
                        Dim buf(1) As String
                        buf(0) = GLobals.FixName(mydevice.GetDomainFQDN(AD_DomainList.Item(i).Name))
                        buf(1) = "AD"
                        Dim itm As New ListViewItem(buf)
                        ListView1.Items.Add(itm)
                    Next i
                    If ddbDomains.Items.Count > 0 Then ddbDomains.Text = ddbDomains.Items.Item(0)
                Case Else

            End Select
        Else

        End If
        For i = 0 To ListView2.Items.Count - 1
            ' Walks ListView1 backwards so that RemoveAt does not shift rows that have not been
            ' checked yet.
            For j = ListView1.Items.Count - 1 To 0 Step -1

                If ListView1.Items.Item(j).Text = ListView2.Items.Item(i).Text Then
                    ListView1.Items.RemoveAt(j)
                End If

            Next j

        Next i
    End Sub
    ''' <summary>
    ''' Copies rows from the main form's list whose second column equals S, ignoring case, into
    ''' ListView1, and only when not in domain mode. A row must also have its third column equal to
    ''' the combo text, or the combo must read "All".
    ''' </summary>
    Private Sub GetFromList(ByVal S As String)
        Dim Showprogress As Boolean, i As Integer
        If LANBmain.MainForm.ListView1.Items.Count = 0 Then Exit Sub
        ' The progress bar is shown only for lists of more than 200 rows. Its Maximum is the row
        ' count and Value is set to the loop index, so Value stays inside the range.
        If LANBmain.MainForm.ListView1.Items.Count > 200 Then Showprogress = True
        If Showprogress Then
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = LANBmain.MainForm.ListView1.Items.Count
            ProgressBar1.Visible = True
        Else
            If LANBmain.MainForm.ListView1.Items.Count > 200 Then
            End If
        End If

        For i = 0 To LANBmain.MainForm.ListView1.Items.Count - 1
            If Showprogress Then
                ProgressBar1.Value = i
            End If
            ' DoEvents keeps the form repainting while a long list is scanned.
            DoEvents()
            If LANBmain.MainForm.ListView1.Items.Item(i).SubItems.Item(1).Text.ToUpper = S.ToUpper Then
                If Not DoingDomains Then
                    If LANBmain.MainForm.ListView1.Items.Item(i).SubItems.Item(2).Text.ToUpper = ddbDomains.Text.ToUpper Or ddbDomains.Text.ToUpper = "ALL" Then
                        Dim buf(1) As String
                        buf(0) = LANBmain.MainForm.ListView1.Items.Item(i).Text
                        buf(1) = LANBmain.MainForm.ListView1.Items.Item(i).SubItems.Item(1).Text
                        Dim itm As New ListViewItem(buf)
                        ListView1.Items.Add(itm)
                    End If
                Else

                End If
            End If
        Next i
        If Showprogress Then
            Me.ProgressBar1.Visible = False
        Else
        End If
    End Sub
    ''' <summary>
    ''' The order matters here. DoingDomains must be True before ShowDomainTypes and RefreshAllDevs
    ''' run so that they take their domain branch. The tree is built by Startit only after the
    ''' operator list is set. Where1 is cleared before GetColumnsFor so that field names delivered
    ''' through ShowData are not mixed with older entries.
    ''' </summary>
    Private Sub FrmInit()
        Initialized = True
        ListView1.Items.Clear()
        ListView2.Items.Clear()
        ' ListView1 is filled directly here as well as by RefreshAllDevs, which rebuilds it again
        ' when the combo sits on "All" and then removes rows already selected.
        DoingDomains = True
        ListView1.Items.Clear()
        Dim i As Integer
        For i = 0 To NT_DomainList.Count - 1
            Dim buf(1) As String
            buf(0) = NT_DomainList.Item(i).Name
            buf(1) = "NT Domain"
            Dim itm As New ListViewItem(buf)
            ListView1.Items.Add(itm)
        Next
        Dim mydevice As New ADDevClass
        For i = 0 To AD_DomainList.Count - 1
            Dim buf(1) As String
            buf(0) = GLobals.FixName(mydevice.GetDomainFQDN(AD_DomainList.Item(i).Name))
            buf(1) = "AD"
            Dim itm As New ListViewItem(buf)
            ListView1.Items.Add(itm)
        Next i

        ' Keeps a copy of the shared search parameters that were current when the form opened.
        SearchParms = GLobals.SearchStuff

        ShowDomainTypes()
        RefreshAllDevs()

        Whereopts.Items.Clear()

        Whereopts.Items.Add("Equals")
        Whereopts.Items.Add("Not equal to")
        Whereopts.Items.Add("Contains")
        Whereopts.Items.Add("Does not contain")
        Whereopts.Items.Add("is greater than")
        Whereopts.Items.Add("is less then")
        Whereopts.Items.Add("Begins with")
        Whereopts.Items.Add("ends with")
        Whereopts.Items.Add("is blank")
        Whereopts.Items.Add("is not blank")

        ' Defaults the operator to "Equals" so that a clause built without touching the operator
        ' list still has one.
        Whereopts.Text = Whereopts.Items.Item(0)

        FillComboBox = New GetReportColumns
        Where1.Items.Clear()
        Startit()

        ' A False result only produces a message, and the form stays usable with whatever Where1
        ' holds.
        If Not FillComboBox.GetColumnsFor(GLobals.DetailedQuery.ToUpper) Then
            MsgBox("Unable To Get Report Fields for " & GLobals.DetailedQuery)
        End If

    End Sub

    ''' <summary>
    ''' Toggles image indexes 1 and 2 on the node, then throws away its children, including the
    ''' placeholder, and reloads them from the directory. Every expand therefore queries the
    ''' directory again, and any exception is shown in a message box rather than cancelling the
    ''' expand.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) _
    Handles TreeView1.BeforeExpand



        Select Case e.Node.ImageIndex
            Case 1
                e.Node.ImageIndex = 2
                e.Node.SelectedImageIndex = 2

            Case 2
                e.Node.ImageIndex = 1
                e.Node.SelectedImageIndex = 1


        End Select
        Try
            e.Node.Nodes.Clear()
            GetSubFolders(e.Node)
        Catch ex As Exception
            MessageBox.Show(ex.ToString, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Binds to the node's LDAP path and adds one child node per organizational unit, builtinDomain
    ''' or container below it. Because bchild is always True, every other class is filtered out
    ''' before any node is added. Each new child gets the placeholder so that it can be expanded
    ''' later.
    ''' </summary>
    Private Sub GetSubFolders(ByVal nod As TreeNode)
        Dim ent As DirectoryServices.DirectoryEntry
        Dim strname As String
        Dim blret As Boolean = True
        Try
            If InStr(CStr(nod.Tag), "DC=") = 1 Then

                ent = New DirectoryServices.DirectoryEntry("LDAP://" & nod.Text)
            Else
                strname = CStr(nod.Tag)
                If nod.ImageIndex = 11 Then
                    Exit Sub
                Else
                    ent = New DirectoryServices.DirectoryEntry("LDAP://" & strname)
                End If
            End If
            Dim bchild As Boolean = True
            Dim en As DirectoryServices.DirectoryEntry
            For Each en In ent.Children
                If bchild = True Then
                    Select Case UCase(en.SchemaClassName)
                        Case "ORGANIZATIONALUNIT"
                            blret = True
                        Case "BUILTINDOMAIN"
                            blret = True
                        Case "CONTAINER"
                            blret = True
                        Case "BUILTINDOMAIN"
                        Case Else
                            blret = False
                    End Select
                Else
                    blret = True

                End If
                If blret = True Then
                    Dim strNwname, stre As String
                    strNwname = en.Name
                    ' Drops the first three characters, i.e. the RDN prefix; for example,
                    ' "OU=Sales" becomes the label "Sales".
                    strNwname = Mid(strNwname, 4, strNwname.Length)
                    Dim nwnod As TreeNode = nod.Nodes.Add(strNwname)
                    strname = nod.Tag & "/" & strNwname
                    nwnod.Tag = Mid(en.Path, 8, en.Path.Length)
                    nwnod.Nodes.Add(Dummy)
                    stre = UCase(en.SchemaClassName)
                    Select Case stre
                        Case "BUILTINDOMAIN"
                            nwnod.ImageIndex = 1
                            nwnod.SelectedImageIndex = 1
                        Case "ORGANIZATIONALUNIT"
                            nwnod.ImageIndex = 1
                            nwnod.SelectedImageIndex = 1
                        Case "CONTAINER"
                            nwnod.ImageIndex = 1
                            nwnod.SelectedImageIndex = 1
                        Case "COMPUTER"
                            nwnod.ImageIndex = 8
                            nwnod.SelectedImageIndex = 8
                        Case "USER"
                            nwnod.ImageIndex = 4
                            nwnod.SelectedImageIndex = 4
                        Case "GROUP"
                            nwnod.ImageIndex = 12
                            nwnod.SelectedImageIndex = 12
                        Case Else
                            nwnod.ImageIndex = 5
                            nwnod.SelectedImageIndex = 5
                    End Select
                    nwnod = Nothing
                End If
                ' Each child entry is disposed once its data has been copied into the node; the
                ' parent is disposed after the loop.
                en.Dispose()
            Next
            ent.Dispose()
            ent = Nothing
        Catch ex As Exception
            MsgBox("FQUG: Error " & ex.ToString)
            Exit Sub
        End Try
    End Sub
    Private Sub GetSubFoldersO(ByVal nod As TreeNode)
        Dim ent As DirectoryServices.DirectoryEntry
        Dim strname As String
        Dim blret As Boolean = True
        Try
            If InStr(CStr(nod.Tag), "DC=") = 1 Then

                ent = New DirectoryServices.DirectoryEntry("LDAP://" & nod.Text)
            Else
                strname = CStr(nod.Tag)
                If nod.ImageIndex = 11 Then
                    Exit Sub
                Else
                    ent = New DirectoryServices.DirectoryEntry("LDAP://" & strname)
                End If
            End If
            Dim bchild As Boolean = True
            Dim en As DirectoryServices.DirectoryEntry
            For Each en In ent.Children
                If bchild = True Then
                    Select Case UCase(en.SchemaClassName)
                        Case "ORGANIZATIONALUNIT"
                            blret = True
                        Case "BUILTINDOMAIN"
                            blret = True
                        Case "CONTAINER"
                            blret = True
                        Case Else
                            blret = False
                    End Select
                Else
                    blret = True

                End If
                If blret = True Then
                    Dim nwnod As TreeNode = nod.Nodes.Add(Mid(en.Name, 4, Len(en.Name)))
                    strname = Mid(en.Path, 8, Len(en.Name)) & ","
                    strname = strname & nod.Tag
                    nwnod.Tag = strname
                    nwnod.Nodes.Add(Dummy)
                    Dim stre As String
                    stre = UCase(en.SchemaClassName)
                    If stre = "ORGANIZATIONALUNIT" Then
                        nwnod.ImageIndex = 1
                        nwnod.SelectedImageIndex = 1
                    ElseIf stre = "BUILTINDOMAIN" Then
                        nwnod.ImageIndex = 1
                        nwnod.SelectedImageIndex = 1
                    ElseIf stre = "CONTAINER" Then
                        nwnod.ImageIndex = 1
                        nwnod.SelectedImageIndex = 1
                    ElseIf stre = "COMPUTER" Then
                        nwnod.ImageIndex = 8
                        nwnod.SelectedImageIndex = 8
                    ElseIf stre = "USER" Then
                        nwnod.ImageIndex = 4
                        nwnod.SelectedImageIndex = 4


                    ElseIf stre = "GROUP" Then
                        nwnod.ImageIndex = 12
                        nwnod.SelectedImageIndex = 12
                    Else
                        nwnod.ImageIndex = 5
                        nwnod.SelectedImageIndex = 5

                    End If

                    nwnod = Nothing
                End If
            Next
            ent = Nothing
        Catch ex As Exception
            MsgBox("GetSubFolders0:" & "Error " & ex.ToString)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Swaps ImageIndex between 1 and 2 to mirror BeforeExpand; SelectedImageIndex is left as it
    ''' is.
    ''' </summary>
    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) _
        Handles TreeView1.BeforeCollapse

        Select Case e.Node.ImageIndex
            Case 1
                e.Node.ImageIndex = 2
            Case 2
                e.Node.ImageIndex = 1
        End Select

    End Sub
    ''' <summary>
    ''' Creates one root node per known domain, each with a placeholder child. NT roots keep their
    ''' name as Tag and use image 11, which GetSubFolders declines to expand. AD roots keep the FQDN
    ''' from GetDomainFQDN as Tag and use image 0.
    ''' </summary>
    Private Sub Startit()
        Dim Z As CEnumDomains
        Dim i As Int32, strname, stnb As String
        Z = New CEnumDomains
        TreeView1.Nodes.Clear()
        For i = 0 To NT_DomainList.Count - 1
            Dim nod As TreeNode = TreeView1.Nodes.Add(NT_DomainList.Item(i).Name)
            nod.Nodes.Add(Dummy)
            nod.Tag = nod.Text
            nod.ImageIndex = 11
            nod.SelectedImageIndex = 11
            nod = Nothing
        Next i
        Dim mydevice As New ADDevClass
        For i = 0 To AD_DomainList.Count - 1
            strname = mydevice.GetDomainFQDN(AD_DomainList.Item(i).Name)
            stnb = strname
            ' The label removes "DC=" and turns commas into dots; for example,
            ' "DC=corp,DC=example" is shown as "corp.example".
            stnb = stnb.Replace("DC=", "")
            stnb = stnb.Replace(",", ".")
            Dim nod As TreeNode = TreeView1.Nodes.Add(stnb)
            nod.Nodes.Add(Dummy)
            nod.Tag = strname
            nod.ImageIndex = 0
            nod.SelectedImageIndex = 0
            nod = Nothing
        Next
        mydevice = Nothing


    End Sub
    ''' <summary>
    ''' Receives each value from the GetReportColumns instance and appends it to the Where1 field
    ''' list.
    ''' </summary>
    Private Sub fillcombobox_ShowData(ByVal valdata As Object) Handles FillComboBox.ShowData
        Where1.Items.Add(valdata)
    End Sub

#Region "Add and remove from controls"
    ''' <summary>
    ''' Adds the selected tree node's Tag, not its label, to ListView2 unless a row with the same
    ''' text already exists, ignoring case. Image index 0 (AD roots) is labelled "AD", and every
    ''' other node is labelled "NT". Any exception is swallowed, so a failed add does nothing.
    ''' </summary>
    Private Sub lvAddtoSelected()
        Try
            'Add the currently selected tree node
            'to the selected listview
            If (TreeView1.SelectedNode Is Nothing) Then


            Else
                Dim iidx As Integer = 0
                Dim strs, strt As String
                strt = CStr(TreeView1.SelectedNode.Tag)
                iidx = TreeView1.SelectedNode.ImageIndex
                Dim bfound As Boolean = False
                Dim i As Integer
                For i = ListView2.Items.Count - 1 To 0 Step -1

                    If ListView2.Items.Item(i).Text.ToUpper = strt.ToUpper Then
                        bfound = True
                        Exit For
                    End If

                    If bfound Then Exit For
                Next
                If bfound = False Then
                    strs = "AD"
                    If iidx = 0 Then
                        strs = "AD"
                    Else
                        strs = "NT"
                    End If
                    Dim buf(1) As String
                    buf(0) = strt
                    buf(1) = strs
                    Dim itm As New ListViewItem(buf)
                    ListView2.Items.Add(itm)
                End If
            End If
        Catch ex As Exception


        End Try


    End Sub

    Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        lvAddtoSelected()
    End Sub
    ''' <summary>
    ''' Copies the selected indices into an array first, because removing items changes the
    ''' selection collection. It then removes them in the reverse of the order SelectedIndices
    ''' reports, so that with ascending indices each removal leaves the lower ones valid.
    ''' </summary>
    Private Sub lvRemoveFromSelected()
        'just remove the selected items from listview2 
        Dim ssel() As Integer
        If ListView2.SelectedItems.Count = 0 Then

        Else
            Dim sitms As Integer
            ReDim ssel(ListView2.SelectedItems.Count - 1)
            sitms = 0
            Dim i As Integer
            For i = 0 To ListView2.SelectedIndices.Count - 1
                Dim ssx As Integer
                ssx = ListView2.SelectedIndices.Item(i)
                ssel(i) = ssx
            Next i
            For i = ssel.Length - 1 To 0 Step -1
                ListView2.Items.Item(ssel(i)).Remove()
            Next i
        End If
    End Sub
    Private Sub bRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemove.Click
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Moves every ListView1 row into ListView2, skipping text already present there, and removes
    ''' it from ListView1 either way. The backwards loop keeps RemoveAt from shifting rows not yet
    ''' visited.
    ''' </summary>
    Private Sub bAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim i, j As Integer
        Dim blfound As Boolean


        For i = ListView1.Items.Count - 1 To 0 Step -1
            blfound = False
            For j = 0 To ListView2.Items.Count - 1

                If ListView2.Items.Item(j).Text = ListView1.Items.Item(i).Text Then
                    blfound = True
                    Exit For
                End If

                If blfound Then Exit For
            Next
            If blfound = False Then
                Dim buf(1) As String
                buf(0) = ListView1.Items.Item(i).Text
                buf(1) = ListView1.Items.Item(i).SubItems.Item(1).Text
                Dim itm As New ListViewItem(buf)
                ListView2.Items.Add(itm)
            End If
            ListView1.Items.RemoveAt(i)
        Next


    End Sub
    ''' <summary>
    ''' Mirror of the add-all path: every ListView2 row returns to ListView1 unless the same text is
    ''' already there, and ListView2 ends up empty.
    ''' </summary>
    Private Sub bRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemoveAll.Click
        Dim i, j As Integer
        Dim blfound As Boolean
        For i = ListView2.Items.Count - 1 To 0 Step -1
            blfound = False
            For j = 0 To ListView1.Items.Count - 1

                If ListView2.Items.Item(i).Text = ListView1.Items.Item(j).Text Then
                    blfound = True
                    Exit For
                End If

                If blfound Then Exit For
            Next
            If blfound = False Then
                Dim buf(1) As String
                buf(0) = ListView2.Items.Item(i).Text
                buf(1) = ListView2.Items.Item(i).SubItems.Item(1).Text
                Dim itm As New ListViewItem(buf)
                ListView1.Items.Add(itm)
            End If
            ListView2.Items.RemoveAt(i)
        Next

    End Sub

#End Region

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        lvAddtoSelected()
    End Sub

    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        lvRemoveFromSelected()
    End Sub
    Private Sub SelectionChanged()
        'When the selectioncone of the ddbdomains or ddbdevices
        'changes, redefine what is included in the ListView
        'and remove any items that are in the other listview(2)
        ListView1.Items.Clear()
        Dim i, j As Integer
        Dim ujd As ADDevClass

        ' With "All" selected, the tree is rebuilt with every domain and ListView1 is refilled
        ' through RefreshAllDevs. Any other selection shows only the first domain, NT or AD, whose
        ' name matches the combo text ignoring case, in both the tree and ListView1.
        If DoingDomains Then
            Select Case ddbDomains.SelectedIndex
                Case 0
                    TreeView1.Nodes.Clear()
                    ListView1.Items.Clear()
                    For i = 0 To NT_DomainList.Count - 1
                        Dim nod As TreeNode = TreeView1.Nodes.Add(NT_DomainList.Item(i).Name)
                        nod.Nodes.Add(Dummy)
                        nod.Tag = nod.Text
                        nod.ImageIndex = 11
                        nod.SelectedImageIndex = 11
                        nod = Nothing
                    Next i
                    ujd = New ADDevClass
                    For i = 0 To AD_DomainList.Count - 1
                        Dim strname As String, stnb As String
                        strname = ujd.GetDomainFQDN(AD_DomainList.Item(i).Name)
                        ' The label is the FixName form so it matches the combo text, while Tag
                        ' keeps the raw FQDN that GetSubFolders binds to.
                        stnb = GLobals.FixName(ujd.GetDomainFQDN(AD_DomainList.Item(i).Name))
                        Dim nod As TreeNode = TreeView1.Nodes.Add(stnb)
                        nod.Nodes.Add(Dummy)
                        nod.Tag = strname
                        nod.ImageIndex = 0
                        nod.SelectedImageIndex = 0
                        nod = Nothing
                    Next
                    If ddbDomains.Items.Count > 0 Then ddbDomains.Text = ddbDomains.Items.Item(0)
                    RefreshAllDevs()
                Case Else
                    TreeView1.Nodes.Clear()
                    Dim ss As String = ddbDomains.Text.ToUpper
                    For i = 0 To NT_DomainList.Count - 1
                        If NT_DomainList.Item(i).Name.ToUpper = ss Then
                            Dim nod As TreeNode = TreeView1.Nodes.Add(NT_DomainList.Item(i).Name)
                            ListView1.Items.Add(New ListViewItem(New String() {NT_DomainList.Item(i).Name, "NT Domain"}))
                            nod.Nodes.Add(Dummy)
                            nod.Tag = nod.Text
                            nod.ImageIndex = 11
                            nod.SelectedImageIndex = 11
                            nod = Nothing
                            Exit For
                        End If
                    Next i
                    ujd = New ADDevClass
                    For i = 0 To AD_DomainList.Count - 1
                        Dim strname As String, stnb As String
                        strname = ujd.GetDomainFQDN(AD_DomainList.Item(i).Name)
                        stnb = GLobals.FixName(ujd.GetDomainFQDN(AD_DomainList.Item(i).Name))
                        If stnb.ToUpper = ss Then
                            Dim nod As TreeNode = TreeView1.Nodes.Add(stnb)
                            ListView1.Items.Add(New ListViewItem(New String() {stnb, "AD"}))
                            nod.Nodes.Add(Dummy)
                            nod.Tag = strname
                            nod.ImageIndex = 0
                            nod.SelectedImageIndex = 0
                            nod = Nothing
                            Exit For
                        End If
                    Next
            End Select
        Else


        End If

        ' For each selected location, at most one matching row is removed from ListView1 because
        ' of Exit For; the count label then reflects what is left.
        For i = 0 To ListView2.Items.Count - 1
            For j = ListView1.Items.Count - 1 To 0 Step -1

                If ListView2.Items.Item(i).Text = ListView1.Items.Item(j).Text Then
                    ListView1.Items.Item(j).Remove()
                    Exit For
                End If

            Next j

        Next i
        AllCount.Text = "Devices:" & ListView1.Items.Count.ToString

    End Sub
    Private Sub ddbDevices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SelectionChanged()
    End Sub
    Private Sub ddbDevices_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    Private Sub ddbDevices_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub ddbDevices_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub
    Private Sub ddbDomains_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddbDomains.SelectedIndexChanged
        SelectionChanged()
    End Sub
    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Takes exclusive use of the shared GlobalCollection and SearchStuff. It spins on DoEvents,
    ''' with a notice form open, until GlobalInUse is False, then sets the flag itself. It queues
    ''' every ListView2 text, parses the where clause, and clears the flag again. On a parse
    ''' exception, the queue is emptied and the flag released, so SelectionsDone stays False.
    ''' </summary>
    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)
        Dim i As Integer
        Dim GlInUseForm As GlInUse
        SelectionsDone = False

        If GlobalInUse Then
            GlInUseForm = New GlInUse
            GlInUseForm.Show()
        End If
        While GlobalInUse
            Application.DoEvents()
        End While
        Try
            ' GlInUseForm is Nothing when no wait was needed; the resulting exception is absorbed here.
            If GlInUseForm.Visible Then GlInUseForm.Close()
        Catch ex As Exception

        End Try

        ' Claimed only after the wait loop, so two callers sharing the globals do not interleave
        ' their queued locations.
        GlobalInUse = True
        For i = 0 To ListView2.Items.Count - 1
            If DoingDomains Then

                GlobalCollection.Enqueue(ListView2.Items.Item(i).Text)


            Else
                GlobalCollection.Enqueue(ListView2.Items.Item(i).Text)
            End If
        Next i
        Try
            Dim I1 As Integer, J As Integer, op1 As String
            Dim Field1 As String, s As String
            Dim sx As String, andoror As Integer, pos As Integer
            Dim j1 As Integer
            ' With Option Strict Off, the CrLf string is narrowed to its first character, so the
            ' split happens on CR only and each later line still begins with LF, which the next
            ' lines strip.
            Dim DevString() As String = TextBox2.Text.Split(ControlChars.CrLf)
            Dim sparms As New SearchParameters, n2 As Integer
            n2 = 0
            sparms.QueryType = DetailedQuery
            For i = 0 To DevString.Length - 1
                If DevString(i).Length > 0 Then
                    sx = DevString(i)
                    J = InStr(sx, ControlChars.Lf)
                    If J > 0 Then sx = Mid(sx, J + 1, sx.Length)
                    sx = Trim(sx)
                    pos = 0
                    andoror = 0
                    ' A leading "AND '" gives andoror 1 and a leading "OR '" gives 2; the first
                    ' line, which Button5 writes without a prefix, gives 0.
                    J = InStr(sx.ToUpper, "AND '")
                    If J = 1 Then
                        andoror = 1
                    End If
                    J = InStr(sx.ToUpper, "OR '")
                    If J = 1 Then
                        andoror = 2
                    End If

                    If andoror > 0 Then
                        ' Cuts off the keyword, keeping from the space before the first quote. For
                        ' example, "AND 'department' Equals 'Sales'" becomes " 'department' Equals
                        ' 'Sales'", which is trimmed below.
                        j1 = InStr(sx, " '")
                        sx = Mid(sx, j1, sx.Length)
                    End If

                    If andoror > 0 And DevString.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Sub
                    End If


                    sx = Trim(sx)
                    ' Searching from position 2 finds the closing quote of the field name. For
                    ' "'department' Equals 'Sales'", that is position 12, so Field1 =
                    ' "'department'" and the rest trims to "Equals 'Sales'".
                    j1 = InStr(2, sx, "'")

                    If j1 > 0 Then
                        Field1 = Mid(sx, 1, j1)
                        sx = Mid(sx, j1 + 1, sx.Length)
                        sx = Trim(sx)
                    End If

                    ' The first " '" after the operator splits it from the value. In "Equals
                    ' 'Sales'" this is at 7, giving op1 = "Equals" and the value "'Sales'", which
                    ' is stored without quotes as "Sales". Field1 is stored here with its quotes
                    ' still on.
                    j1 = InStr(2, sx, " '")
                    If j1 > 0 Then
                        s = Mid(sx, j1, sx.Length)
                        sx = Mid(sx, 1, j1 - 1)
                        sx = Trim(sx)

                        op1 = Trim(sx)
                        s = Trim(s)
                        op1 = Trim(op1)
                        Field1 = Trim(Field1)

                    End If

                    ' Grows Options by one entry for each non-empty clause line, keeping earlier
                    ' entries.
                    ReDim Preserve sparms.Options(n2)
                    J = n2
                    sparms.Options(J).Field1 = Field1
                    sparms.Options(J).op1 = op1
                    sparms.Options(J).field2 = s.Replace("'", "")
                    sparms.Options(J).andoroption = andoror

                    n2 = n2 + 1
                End If

            Next i
            If ListBox1.SelectedItems.Count = 0 Then
                MsgBox("You must select at least one property other than username and located in")
                Exit Sub
            End If
            Dim j2 As Integer, tmpstr As String
            ' The array is sized to the number of selected properties, but only element 0 is
            ' filled, with all names joined by ";", for example "department;mobile".
            ReDim sparms.OtherParameters(ListBox1.SelectedItems.Count - 1)
            j2 = 0
            tmpstr = String.Empty
            For Each I1 In ListBox1.SelectedIndices
                tmpstr = tmpstr & ListBox1.Items.Item(I1)
                j2 = j2 + 1
                If j2 < ListBox1.SelectedItems.Count Then tmpstr = tmpstr & ";"
            Next
            sparms.OtherParameters(0) = tmpstr

            SearchStuff = sparms
        Catch ee As Exception
            MsgBox("Error in Where Statement " & ee.Message)
            GlobalCollection.Clear()
            GlobalInUse = False
            Exit Sub
        End Try
        SelectionsDone = True
        GlobalInUse = False
    End Sub

    ''' <summary>
    ''' Both lists are checked before any shared state is touched. DialogResult is set to OK, which
    ''' closes the modal dialog, only when GetGlobalSelectionsDev reported success.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click

        If ListView2.Items.Count = 0 Then
            MsgBox("No search location was selected.  Click Cancel or modify your search criterea")
            Exit Sub
        End If
        If ListBox1.SelectedItems.Count = 0 Then
            MsgBox("No properties selected.  Click Cancel or modify your search criterea")
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        GetGlobalSelectionsDev(DetailedQuery)
        Me.Cursor = Cursors.Default
        If Not SelectionsDone Then Exit Sub
        Me.DialogResult = System.Windows.Forms.DialogResult.OK


    End Sub

    ''' <summary>
    ''' Builds the parameters with GetSearchParms2 and asks frmAddFavs for a name, which it reads
    ''' back from LANBmain.SaveFaveName. It splits that path into a folder and a file name and saves
    ''' the ListView2 texts as a favorite. Saving happens only for the "DOMAIN USER PROPERTIES"
    ''' query.
    ''' </summary>
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click


        Dim mylb As New LBFavs
        Dim i As Integer
        Dim sParms As SearchParameters
        sParms = GetSearchParms2()
        ' OtherParameters is Nothing when GetSearchParms2 left without assigning its result, so a
        ' failed parse stops the save here.
        If sParms.OtherParameters Is Nothing Then Exit Sub

        If ListView2.Items.Count = 0 Then
        Else

            Dim frm As New frmAddFavs
            frm.DefaultContainer = GLobals.DetailedQuery
            If frm.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            Dim strFaveName As String
            strFaveName = LANBmain.SaveFaveName
            If strFaveName Is Nothing Then Exit Sub
            If strFaveName.Length = 0 Then Exit Sub
            Dim strDir As String = String.Empty
            Dim strt() As String = strFaveName.Split("\")
            Dim j As Integer
            j = InStr(strFaveName.ToUpper, "\FAVORITES")
            If j = 0 Then
                MsgBox("Error saving favorites.  Invalid path!")
                Exit Sub
            End If
            strDir = strFaveName
            ' j + 11 skips the 11 characters of "\Favorites\". For
            ' "C:\App\Favorites\Users\Weekly", j is 7 and strDir becomes "Users\Weekly"; that
            ' differs from the last segment "Weekly", so it is cut to "Users". For
            ' "C:\App\Favorites\Weekly", strDir equals the last segment and the folder becomes
            ' DefDir plus "Favorites".
            strDir = Mid(strDir, j + 11, strDir.Length)
            If strDir.ToUpper <> strt(strt.Length - 1).ToUpper Then
                strDir = Mid(strDir, 1, strDir.Length - (strt(strt.Length - 1).Length + 1))

            Else
                strDir = GLobals.DefDir & "Favorites"
            End If
            strFaveName = strt(strt.Length - 1)
            Dim buf(ListView2.Items.Count - 1) As String
            For i = 0 To ListView2.Items.Count - 1
                buf(i) = ListView2.Items.Item(i).Text
            Next
            Dim strOne As String
            strOne = GLobals.DetailedQuery.ToUpper
            Select Case strOne
                Case "DOMAIN USER PROPERTIES"
                    If Not mylb.SaveFavorites(DetailedQuery, buf, sParms, strFaveName, sParms.OtherParameters, strDir) Then
                        MsgBox("Save Favorites Failed")
                    End If
            End Select

        End If
    End Sub
    ''' <summary>
    ''' Parses TextBox2 with the same rules as GetGlobalSelectionsDev, but stores each field as its
    ''' position in Where1 through GetDropDownIndex. It also resets the field, operator and value
    ''' after every line so that one line's values cannot carry into the next. On an exception or an
    ''' invalid entry, the function exits without assigning its result.
    ''' </summary>
    Private Function GetSearchParms2() As SearchParameters
        'This is used to set the basic structure for saving favorites,
        'building mainform where statement as well
        Dim s As SearchParameters


        Dim I As Integer
        Try
            Dim DevString() As String = TextBox2.Text.Split(ControlChars.CrLf)
            Dim s4 As Integer
            Dim op1 As String
            Dim field2 As String
            Dim Field1 As String
            Dim sx As String
            Dim andoror As Integer
            Dim pos As Integer
            Dim n2 As Integer

            Dim j1 As Integer
            n2 = 0
            For i = 0 To DevString.Length - 1
                If DevString(i).Length > 0 Then
                    sx = DevString(i)
                    j1 = InStr(sx, ControlChars.Lf)
                    If j1 > 0 Then sx = Mid(sx, j1 + 1, sx.Length)
                    sx = Trim(sx)
                    pos = 0
                    andoror = 0
                    s4 = InStr(sx.ToUpper, "AND '")
                    If s4 = 1 Then
                        andoror = 1
                    End If
                    s4 = InStr(sx.ToUpper, "OR '")
                    If s4 = 1 Then
                        andoror = 2
                    End If

                    If andoror > 0 Then
                        s4 = InStr(sx, " '")
                        sx = Mid(sx, s4, sx.Length)
                    End If


                    If andoror > 0 And DevString.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Function
                    End If

                    sx = Trim(sx)
                    s4 = InStr(2, sx, "'")
                    If s4 > 0 Then
                        Field1 = Mid(sx, 1, s4)
                        sx = Mid(sx, s4 + 1, sx.Length)
                        sx = Trim(sx)

                    End If


                    s4 = InStr(2, sx, " '")
                    If s4 > 0 Then
                        field2 = Mid(sx, s4, sx.Length)
                        sx = Mid(sx, 1, s4 - 1)
                        sx = Trim(sx)

                        op1 = Trim(sx)
                        field2 = Trim(field2)
                        op1 = Trim(op1)
                        Field1 = Trim(Field1)

                    End If

                    ReDim Preserve s.Options(n2)
                    s.Options(n2).Field1 = GetDropDownIndex(Field1)
                    s.Options(n2).op1 = op1
                    s.Options(n2).field2 = field2.Replace("'", "")
                    s.Options(n2).andoroption = andoror
                    Field1 = String.Empty
                    op1 = String.Empty
                    field2 = String.Empty
                    n2 = n2 + 1
                End If
            Next i
            ' With no property selected, the array is empty, so the assignment to element 0 below
            ' throws and the Catch reports a where-clause error.
            ReDim s.OtherParameters(ListBox1.SelectedItems.Count - 1)
            Dim j2 As Integer, tmpstr As String
            j2 = 0
            tmpstr = String.Empty
            For Each I In ListBox1.SelectedIndices
                tmpstr = tmpstr & ListBox1.Items.Item(I)
                j2 = j2 + 1
                If j2 < ListBox1.SelectedItems.Count Then tmpstr = tmpstr & ";"
            Next
            s.OtherParameters(0) = tmpstr

            GetSearchParms2 = s
        Catch ee As Exception
            MsgBox("Error in Where Statement ")
            Exit Function
        End Try


    End Function
    ''' <summary>
    ''' Strips quotes from the name and returns the first Where1 position whose text matches it,
    ''' ignoring case, or -1 if none does. For example, "'mobile'" matches an item "Mobile". The
    ''' index refers to whatever Where1 holds at that moment, which the tab handler rebuilds.
    ''' </summary>
    Private Function GetDropDownIndex(ByVal vname As String) As Integer
        Dim i As Integer, gv1 As String
        Dim j2 As String


        j2 = vname.Replace("'", "")
        For i = 0 To Where1.Items.Count - 1
            gv1 = Where1.Items(i)
            If gv1.ToUpper = j2.ToUpper Then
                GetDropDownIndex = i
                Exit Function
            End If
        Next i

        GetDropDownIndex = -1
    End Function

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim sWhere As String

        ' Builds one clause line in the exact quoted form the parsers expect, for example
        ' "'mobile' Contains '555'".
        sWhere = "'" & Where1.Text & "' " & Whereopts.Text & " '" & WhereData.Text & "'"

        ' The AND/OR buttons stay hidden until the first line exists, so only later lines get a
        ' prefix, for example "OR 'title' Equals 'Manager'".
        If rband.Visible = True Then
            If rband.Checked = True Then

                sWhere = "AND " & sWhere
            Else
                sWhere = "OR " & sWhere
            End If
        End If

        If Me.TextBox2.Text.Length > 0 Then
            TextBox2.Text = TextBox2.Text & vbCrLf & sWhere
        Else
            TextBox2.Text = sWhere
        End If
        ' After the first line, OR is checked by default.
        If rband.Visible <> True Then
            If TextBox2.Text.Length > 0 Then
                rband.Visible = True
                rbor.Visible = True
                rbor.Checked = True
            End If

        End If
        WhereData.Text = ""
    End Sub

    ''' <summary>
    ''' Clearing the clause also hides the AND/OR buttons, so the next line added starts again
    ''' without a prefix.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TextBox2.Text = ""
        rband.Visible = False
        rbor.Visible = False

    End Sub

    Private Sub fqtab1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fqtab1.Click

    End Sub

    ''' <summary>
    ''' Maps the uppercased query name to a help topic; unknown names open the general feature page.
    ''' </summary>
    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click
        Dim strhelp As String
        strhelp = GLobals.DetailedQuery.ToUpper
        Select Case strhelp
            Case "LOCAL USERS"
                Help.ShowHelp(Me, Helpfile, "lousrrpt.htm")
            Case "DOMAIN USER PROPERTIES"
                Help.ShowHelp(Me, Helpfile, "specuprops.htm")
            Case "DISK INFORMATION"
                Help.ShowHelp(Me, Helpfile, "DiskInformation.htm")
            Case "SHARES"
                Help.ShowHelp(Me, Helpfile, "ShareInfo.htm")
            Case "CPU UTILIZATION"
                Help.ShowHelp(Me, Helpfile, "CpuInformation.htm")
            Case "SEARCH REGISTRY"
                Help.ShowHelp(Me, Helpfile, "SearchReg.htm")
            Case "CONNECTIONS"
                Help.ShowHelp(Me, Helpfile, "connections.htm")
            Case "EVENTLOGS", "EVENTLOG"
                Help.ShowHelp(Me, Helpfile, "EventlogInfo.htm")
            Case "NETINFO"
                Help.ShowHelp(Me, Helpfile, "NetworkInfo.htm")
            Case "COMPUTERS"
                Help.ShowHelp(Me, Helpfile, "ComputerInfo.htm")
            Case "DOMAINCOMPUTERS"
                Help.ShowHelp(Me, Helpfile, "ComputerInfo.htm")
            Case "DOMAINGROUPS"
                Help.ShowHelp(Me, Helpfile, "domaingroups.htm")
            Case "LOCALGROUPS"
                Help.ShowHelp(Me, Helpfile, "localgroups.htm")
            Case "OPEN FILES"
                Help.ShowHelp(Me, Helpfile, "OpenFiles.htm")
            Case "INSTALLED PROGRAMS"
                Help.ShowHelp(Me, Helpfile, "InstalledApps.htm")
            Case "SERVICES"
                Help.ShowHelp(Me, Helpfile, "ServiceInfo.htm")
            Case "SCHEDULED JOBS"
                Help.ShowHelp(Me, Helpfile, "SchedJobs.htm")
            Case "REMOTETIME"
                Help.ShowHelp(Me, Helpfile, "RemoteTime.htm")
            Case "DISPLAY HOTFIX"
                Help.ShowHelp(Me, Helpfile, "displayhotfix.htm")
            Case "SEARCH FOR HOTFIX"
                Help.ShowHelp(Me, Helpfile, "searchhotfix.htm")
            Case "LOGGEDONLOCALLY"
                Help.ShowHelp(Me, Helpfile, "lol.htm")
            Case "FILE CONTENTS"
                Help.ShowHelp(Me, Helpfile, "FileCont.htm")
            Case "FILE PROPERTIES"
                Help.ShowHelp(Me, Helpfile, "FileProps.htm")
            Case "FILE SECURITY"
                Help.ShowHelp(Me, Helpfile, "NTFSPerms.htm")
            Case "SHUTDOWN/RESTART"
                Help.ShowHelp(Me, Helpfile, "Shutdown.htm")
            Case "TERMINALSERVICES", "TERMINALSERVICESD"
                Help.ShowHelp(Me, Helpfile, "TermServ.htm")
            Case "PROCESSES"
                Help.ShowHelp(Me, Helpfile, "ProcessInfo.htm")
            Case Else
                Help.ShowHelp(Me, Helpfile, "lbfeatures.htm")
        End Select

    End Sub

    ''' <summary>
    ''' Opening the second tab (index 1) replaces the Where1 field list with the properties
    ''' currently selected in ListBox1, so the clause can only name chosen columns. Errors are
    ''' ignored.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Dim SelectedPage As Integer, I As Integer
        Try
            SelectedPage = TabControl1.SelectedIndex
            Select Case SelectedPage
                Case 1

                    Where1.Items.Clear()
                    For Each I In ListBox1.SelectedIndices
                        Where1.Items.Add(ListBox1.Items.Item(I))
                    Next


            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub
End Class
