' Lets the user pick target domains and directory containers for a detailed query, and build a
' line-based where clause for it. The constructor runs FrmInit, which fills ListView1, the domain
' drop-down and the tree from the shared NT and AD domain lists. FrmInit also asks
' GetReportColumns to fill the field drop-down through its ShowData event. Tree nodes load lazily:
' each new node carries a placeholder child, and expanding it replaces the placeholder with LDAP
' child containers. On OK, the chosen names are queued in GLobals.GlobalCollection and the clause
' is parsed into GLobals.SearchStuff while the GLobals.GlobalInUse flag is held. The favorites
' button parses the same text into field indices and saves it with the chosen names through
' LBFavs.
#Region " Imports "

Imports System
Imports System.IO
Imports System.Management
Imports System.Windows.Forms
Imports System.DirectoryServices
Imports adodb
Imports LANBRowser.GLobals


#End Region


Public Class frmQueryUsersGroups

    ''' <summary>
    ''' The caption comes from the current query type, and FrmInit must run after
    ''' InitializeComponent because it fills the designer's controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Text = GLobals.DetailedQuery
        FrmInit()
    End Sub

#Region " Globals "
    Private Initialized As Boolean = False
    ''' <summary>
    ''' Copy of GLobals.SearchStuff taken during FrmInit.
    ''' </summary>
    Private SearchParms As GLobals.SearchParameters
    Private SelDeviceList As New Queue
    ''' <summary>
    ''' Set to True by FrmInit; RefreshAllDevs, GetFromList and SelectionChanged branch on it to
    ''' decide whether the lists show domains or rows from the main form.
    ''' </summary>
    Private DoingDomains As Boolean = False
    ''' <summary>
    ''' Set by GetGlobalSelectionsDev only when the where clause parses; bnOk_Click returns OK only
    ''' when it is True.
    ''' </summary>
    Private SelectionsDone As Boolean = False
    ''' <summary>
    ''' Set by GetSearchParms2 when parsing throws; bnFav_Click stops before saving when it is True.
    ''' </summary>
    Private WhereParseFailed As Boolean = False
    ''' <summary>
    ''' Placeholder child text placed under every new tree node so the tree draws an expand sign;
    ''' BeforeExpand clears it before loading the real children.
    ''' </summary>
    Private Dummy As String = "working.."
    ''' <summary>
    ''' ADSI group-type flag values; the security-enabled flag is the top bit of a 32-bit Integer,
    ''' so its value is negative.
    ''' </summary>
    Private Const ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP As Integer = 4
    Private Const ADS_GROUP_TYPE_GLOBAL_GROUP As Integer = 2
    Private Const ADS_GROUP_TYPE_UNIVERSAL_GROUP As Integer = 8
    Private Const ADS_GROUP_TYPE_SECURITY_ENABLED As Integer = &H80000000

    ''' <summary>
    ''' Declared WithEvents so its ShowData event reaches fillcombobox_ShowData, which appends each
    ''' raised value to Where1.
    ''' </summary>
    Public WithEvents FillComboBox As GetReportColumns

#End Region

#Region " Form Load "

    ''' <summary>
    ''' Sets the caption again on load, to the same value the constructor used.
    ''' </summary>
    Private Sub frmDetailedQuery_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = GLobals.DetailedQuery
    End Sub

#End Region

#Region " Populate the TreeView "

    ''' <summary>
    ''' Fills the domain drop-down with "All" first, then the NT domain names, then the AD domains
    ''' converted by GetDomainFQDN and FixName. SelectionChanged and RefreshAllDevs treat
    ''' SelectedIndex 0 as "All", so that entry must stay first.
    ''' </summary>
    Private Sub ShowDomainTypes()
        Dim intx As Integer
        Dim addc As ADDevClass

        ' Clearing first keeps repeated calls from duplicating entries.
        ddbDomains.Items.Clear()
        ddbDomains.Items.Add("All")
        For intx = 0 To GLobals.NT_DomainList.Count - 1
            ddbDomains.Items.Add(GLobals.NT_DomainList.Item(intx).Name)
        Next intx
        addc = New ADDevClass
        For intx = 0 To GLobals.AD_DomainList.Count - 1
            ddbDomains.Items.Add(GLobals.FixName(addc.GetDomainFQDN(GLobals.AD_DomainList(intx).Name)))
        Next intx
        If ddbDomains.Items.Count > 0 Then ddbDomains.Text = ddbDomains.Items.Item(0)
    End Sub
    ''' <summary>
    ''' When domains are shown and "All" is selected, appends every NT and AD domain to ListView1.
    ''' It then drops from ListView1 any name already in ListView2, so a name does not sit on both
    ''' sides.
    ''' </summary>
    Private Sub RefreshAllDevs()
        Dim intx As Integer
        Dim intx1 As Integer
        Dim addc As ADDevClass

        If DoingDomains Then
            Dim i As Integer
            i = ddbDomains.SelectedIndex
            If i = 0 Then
                For intx = 0 To GLobals.NT_DomainList.Count - 1
                    Dim St(1) As String
                    St(0) = GLobals.NT_DomainList.Item(intx).Name
                    St(1) = "NT Domain"
                    Dim Lvd As New ListViewItem(St)
                    ListView1.Items.Add(Lvd)
                Next intx
                addc = New ADDevClass
                For intx = 0 To GLobals.AD_DomainList.Count - 1
                    Dim sted(1) As String
                    sted(0) = GLobals.FixName(addc.GetDomainFQDN(GLobals.AD_DomainList(intx).Name))
                    sted(1) = "AD"
                    Dim Lvd As New ListViewItem(sted)
                    ListView1.Items.Add(Lvd)
                Next intx
                If ddbDomains.Items.Count > 0 Then ddbDomains.Text = ddbDomains.Items.Item(0)
            End If
        Else
        End If

        ' The inner loop runs backward so RemoveAt does not shift rows still to be compared; names
        ' must match exactly, including case.
        For intx = 0 To ListView2.Items.Count - 1
            For intx1 = ListView1.Items.Count - 1 To 0 Step -1
                If ListView1.Items(intx1).Text = ListView2.Items(intx).Text Then
                    ListView1.Items.RemoveAt(intx1)
                End If
            Next intx1
        Next intx
    End Sub

    ''' <summary>
    ''' Copies rows from the main form's list into ListView1 when their type column (SubItems(1))
    ''' equals S, ignoring case. The domain column (SubItems(2)) must also equal the drop-down text,
    ''' or the drop-down must show "All". Rows are taken only while DoingDomains is False.
    ''' </summary>
    Private Sub GetFromList(ByVal S As String)
        Dim lnglong As Integer
        Dim blnShowProgress As Boolean

        If LANBmain.MainForm.ListView1.Items.Count = 0 Then Exit Sub
        ' The progress bar appears only above 200 rows; with 250 rows Maximum is 250 and Value
        ' runs from 0 to 249.
        blnShowProgress = LANBmain.MainForm.ListView1.Items.Count > 200
        If blnShowProgress Then
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = LANBmain.MainForm.ListView1.Items.Count
            ProgressBar1.Visible = True
        ElseIf LANBmain.MainForm.ListView1.Items.Count > 200 Then
        End If




        For lnglong = 0 To LANBmain.MainForm.ListView1.Items.Count - 1
            If blnShowProgress Then
                ProgressBar1.Value = lnglong
            End If
            ' Lets the form repaint and handle input during a long scan.
            LANBmain.DoEvents()
            If LANBmain.MainForm.ListView1.Items(lnglong).SubItems(1).Text.ToUpper = S.ToUpper Then
                If DoingDomains = False Then
                    If LANBmain.MainForm.ListView1.Items(lnglong).SubItems(2).Text.ToUpper = ddbDomains.Text.ToUpper Or ddbDomains.Text.ToUpper = "ALL" Then
                        Dim St(1) As String
                        St(0) = LANBmain.MainForm.ListView1.Items(lnglong).Text
                        St(1) = LANBmain.MainForm.ListView1.Items(lnglong).SubItems(1).Text
                        Dim Lvd As New ListViewItem(St)
                        ListView1.Items.Add(Lvd)
                    End If
                End If
            End If
        Next lnglong
        If blnShowProgress Then
            ProgressBar1.Visible = False
        ElseIf LANBmain.MainForm.ListView1.Items.Count > 200 Then
        End If

    End Sub

    ''' <summary>
    ''' Builds the form in order: domain rows in ListView1, the domain drop-down, the tree, the
    ''' operator list, and the field list. DoingDomains is set to True before RefreshAllDevs runs,
    ''' because that method branches on it.
    ''' </summary>
    Private Sub FrmInit()
        Initialized = True
        ListView1.Items.Clear()
        ListView2.Items.Clear()

        DoingDomains = True
        ListView1.Items.Clear()
        Dim intx As Integer
        Dim cnt As Integer
        Dim addc As ADDevClass
        ' NT rows are labeled "NT Domain" and AD rows "AD"; AD names go through GetDomainFQDN and
        ' FixName so they match the drop-down entries.
        For intx = 0 To GLobals.NT_DomainList.Count - 1
            Dim St(1) As String
            St(0) = GLobals.NT_DomainList.Item(intx).Name
            St(1) = "NT Domain"
            Dim Lvd As New ListViewItem(St)
            ListView1.Items.Add(Lvd)
        Next intx
        addc = New ADDevClass
        For intx = 0 To GLobals.AD_DomainList.Count - 1
            Dim sted(1) As String
            sted(0) = GLobals.FixName(addc.GetDomainFQDN(GLobals.AD_DomainList(intx).Name))
            sted(1) = "AD"
            Dim Lvd As New ListViewItem(sted)
            ListView1.Items.Add(Lvd)
        Next intx

        SearchParms = GLobals.SearchStuff
        ShowDomainTypes()
        RefreshAllDevs()
        ' These operator words are what Button5_Click writes into a clause line, and the parsers
        ' later take the text between the field and the value as the operator.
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
        Whereopts.Text = Whereopts.Items.Item(0)
        ' Created before Where1 is cleared and GetColumnsFor runs, so the ShowData handler is
        ' attached and each reported column lands in the emptied Where1.
        FillComboBox = New GetReportColumns
        Where1.Items.Clear()

        Startit()

        ' The query type is passed in upper case; when GetColumnsFor returns False, only a message
        ' is shown and the form still opens.
        If FillComboBox.GetColumnsFor(GLobals.DetailedQuery.ToUpper) = False Then
            MsgBox("Unable To Get Report Fields for " + GLobals.DetailedQuery)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Swaps the node between images 1 and 2, then replaces the placeholder child with real
    ''' children from GetSubFolders. Clear runs first, so a node whose load fails or is skipped ends
    ''' up with no children.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand

        Select Case e.Node.ImageIndex
            Case 1
                e.Node.ImageIndex = 2 ' Collapsed File 
                e.Node.SelectedImageIndex = 2 ' Collapsed File 
            Case 2
                e.Node.ImageIndex = 1 ' Expanded Folder
                e.Node.SelectedImageIndex = 1 ' Expanded Folder
        End Select

        Try
            e.Node.Nodes.Clear()
            GetSubFolders(e.Node)
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.ToString, Me.Text)
        End Try
    End Sub
    Private Sub GetSubFolders(ByVal nod As TreeNode)
        Dim de As DirectoryEntry
        Dim len As String
        Dim Dvlvalue As Boolean = True
        Try
            ' InStr returns 1 only when "DC=" is at the very start, which is how the distinguished
            ' name stored on a domain root looks.
            If InStr(nod.Tag, "DC=") = 1 Then
                de = New DirectoryEntry("LDAP://" & nod.Text)
            Else
                len = nod.Tag

                If nod.ImageIndex = 11 Then
                    Exit Sub
                Else
                    de = New DirectoryEntry("LDAP://" & len)
                End If
            End If
            ' bFlag never changes, so every child goes through the class filter below.
            Dim bFlag As Boolean = True
            Dim chilNode As TreeNode
            For Each chil As DirectoryEntry In de.Children
                If bFlag Then
                    ' Only organizational units, builtin domains and containers pass; users,
                    ' groups, computers and every other class are left out of the tree.
                    Select Case UCase(chil.SchemaClassName)
                        Case "ORGANIZATIONALUNIT"
                            Dvlvalue = True
                        Case "BUILTINDOMAIN"
                            Dvlvalue = True
                        Case "CONTAINER"
                            Dvlvalue = True
                        Case "BUILTINDOMAIN"
                        Case Else
                            Dvlvalue = False
                    End Select
                Else
                    Dvlvalue = True
                End If
                If Dvlvalue Then
                    Dim stop1 As String = chil.Name
                    ' Mid from position 4 drops the three-character prefix of the relative name;
                    ' "OU=Sales" becomes "Sales" and "CN=Users" becomes "Users".
                    stop1 = Mid(stop1, 4, stop1.Length)
                    chilNode = nod.Nodes.Add(stop1)
                    len = nod.Tag & "/" & stop1
                    chilNode.Tag = Mid(chil.Path, 8, chil.Path.Length)
                    ' The placeholder makes the new node expandable; its own children load only
                    ' when the user opens it.
                    chilNode.Nodes.Add(Dummy)

                    ' Image 1 marks folder-like nodes, which BeforeExpand and BeforeCollapse swap
                    ' with image 2; the other images identify leaf classes.
                    Select Case UCase(chil.SchemaClassName())
                        Case "BUILTINDOMAIN"
                            chilNode.ImageIndex = 1 ' Collapsed File 
                            chilNode.SelectedImageIndex = 1 ' Collapsed File 
                        Case "ORGANIZATIONALUNIT"
                            chilNode.ImageIndex = 1 ' Collapsed File 
                            chilNode.SelectedImageIndex = 1 ' Collapsed File 
                        Case "CONTAINER"
                            chilNode.ImageIndex = 1 ' Collapsed File 
                            chilNode.SelectedImageIndex = 1 ' Collapsed File 
                        Case "COMPUTER"
                            chilNode.ImageIndex = 8
                            chilNode.SelectedImageIndex = 8
                        Case "USER"
                            chilNode.ImageIndex = 4
                            chilNode.SelectedImageIndex = 4
                        Case "GROUP"
                            chilNode.ImageIndex = 12
                            chilNode.SelectedImageIndex = 12
                        Case Else
                            chilNode.ImageIndex = 5
                            chilNode.SelectedImageIndex = 5
                    End Select
                    chilNode = Nothing
                End If
                ' Each child DirectoryEntry is released once read, and the parent after the loop.
                chil.Dispose()
            Next
            de.Dispose()
        Catch ex As Exception
            MsgBox("FQUG: Error " + ex.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' Same load as GetSubFolders, except each child's Tag is built from its relative name plus the
    ''' parent's Tag rather than from the stripped path. The entries here are not disposed.
    ''' </summary>
    Private Sub GetSubFoldersO(ByVal nod As TreeNode)
        Dim de As DirectoryEntry
        Dim tagPath As String
        Dim Dvlvalue As Boolean = True
        Try
            If InStr(nod.Tag, "DC=") = 1 Then
                de = New DirectoryEntry("LDAP://" & nod.Text)
            Else
                tagPath = nod.Tag

                If nod.ImageIndex = 11 Then
                    Exit Sub
                Else
                    de = New DirectoryEntry("LDAP://" & tagPath)
                End If
            End If
            Dim bFlag As Boolean = True
            For Each chil As DirectoryEntry In de.Children
                If bFlag Then
                    Select Case UCase(chil.SchemaClassName)
                        Case "ORGANIZATIONALUNIT"
                            Dvlvalue = True
                        Case "BUILTINDOMAIN"
                            Dvlvalue = True
                        Case "CONTAINER"
                            Dvlvalue = True
                        Case Else
                            Dvlvalue = False
                    End Select
                Else
                    Dvlvalue = True
                End If
                If Dvlvalue Then
                    Dim childNode As TreeNode = nod.Nodes.Add(Mid(chil.Name, 4, Len(chil.Name)))
                    tagPath = Mid(chil.Path, 8, Len(chil.Name)) & "," & nod.Tag
                    childNode.Tag = tagPath
                    childNode.Nodes.Add(Dummy)
                    Select Case UCase(chil.SchemaClassName())
                        Case "ORGANIZATIONALUNIT"
                            childNode.ImageIndex = 1 ' Collapsed File 
                            childNode.SelectedImageIndex = 1 ' Collapsed File 
                        Case "BUILTINDOMAIN"
                            childNode.ImageIndex = 1 ' Collapsed File 
                            childNode.SelectedImageIndex = 1 ' Collapsed File 
                        Case "CONTAINER"
                            childNode.ImageIndex = 1 ' Collapsed File 
                            childNode.SelectedImageIndex = 1 ' Collapsed File 
                        Case "COMPUTER"
                            childNode.ImageIndex = 8
                            childNode.SelectedImageIndex = 8
                        Case "USER"
                            childNode.ImageIndex = 4
                            childNode.SelectedImageIndex = 4
                        Case "GROUP"
                            childNode.ImageIndex = 12
                            childNode.SelectedImageIndex = 12
                        Case Else
                            childNode.ImageIndex = 5
                            childNode.SelectedImageIndex = 5
                    End Select
                    childNode = Nothing
                End If
            Next
        Catch ex As Exception
            MsgBox("GetSubFolders0:Error " + ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Swaps only ImageIndex between 1 and 2; SelectedImageIndex keeps the value set during expand.
    ''' </summary>
    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        Select Case e.Node.ImageIndex
            Case 1
                e.Node.ImageIndex = 2 ' Collapsed File 
            Case 2
                e.Node.ImageIndex = 1 ' Expanded Folder
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the tree roots: one node per NT domain, tagged with its name and given image 11,
    ''' and one per AD domain with image 0. Each root gets the placeholder child so its contents
    ''' load on demand.
    ''' </summary>
    Private Sub Startit()

        Dim i As Integer
        Dim tDomain, tDomain1 As String
        Dim enumd As New CEnumDomains
        Dim newNode As TreeNode
        Dim Tnodedom As TreeNode
        TreeView1.Nodes.Clear()
        Dim intx As Integer
        Dim cnt As Integer
        For intx = 0 To GLobals.NT_DomainList.Count - 1
            Tnodedom = TreeView1.Nodes.Add(GLobals.NT_DomainList.Item(intx).Name)
            Tnodedom.Nodes.Add(Dummy)
            Tnodedom.Tag = Tnodedom.Text
            ' Image 11 is the marker GetSubFolders uses to skip NT domains; lvAddtoSelected labels
            ' any node other than image 0 as "NT".
            Tnodedom.ImageIndex = 11
            Tnodedom.SelectedImageIndex = 11
            Tnodedom = Nothing
        Next intx
        Dim addc As ADDevClass
        addc = New ADDevClass
        For intx = 0 To GLobals.AD_DomainList.Count - 1
            tDomain1 = addc.GetDomainFQDN(GLobals.AD_DomainList.Item(intx).Name)
            tDomain = tDomain1
            ' Turns the distinguished name into dotted display text, so
            ' "DC=corp,DC=example,DC=com" becomes "corp.example.com". The Tag keeps the original
            ' so GetSubFolders can recognize the node as a domain root.
            tDomain = tDomain.Replace("DC=", "")
            tDomain = tDomain.Replace(",", ".")
            newNode = TreeView1.Nodes.Add(tDomain)
            newNode.Nodes.Add(Dummy)
            newNode.Tag = tDomain1
            newNode.ImageIndex = 0
            newNode.SelectedImageIndex = 0
            newNode = Nothing
        Next intx

        addc = Nothing

    End Sub


#End Region

    ''' <summary>
    ''' Raised by GetReportColumns during GetColumnsFor, once per report column.
    ''' </summary>
    Private Sub fillcombobox_ShowData(ByVal valdata As Object) Handles FillComboBox.ShowData
        Where1.Items.Add(valdata)
    End Sub

#Region " Add/Remove Devices "
    ''' <summary>
    ''' Adds the tree's selected node to ListView2 using its Tag, so AD nodes contribute a
    ''' distinguished name or path and NT domains their name. Duplicates are found by text, ignoring
    ''' case; any exception is swallowed with no message.
    ''' </summary>
    Private Sub lvAddtoSelected()
        Try
            If TreeView1.SelectedNode Is Nothing Then Exit Sub
            Dim x As Integer
            Dim found As Boolean
            Dim test As String
            Dim ListView2Vals As Integer() = Nothing
            Dim edi As String
            x = 0

            test = TreeView1.SelectedNode.Tag
            x = TreeView1.SelectedNode.ImageIndex

            found = False
            For i As Integer = ListView2.Items.Count - 1 To 0 Step -1
                If ListView2.Items(i).Text.ToUpper = test.ToUpper Then
                    found = True
                    Exit For
                End If
                If found Then
                    Exit For
                End If
            Next
            If found = False Then
                edi = "AD"
                ' Only image 0, an AD domain root, is labeled "AD"; every other node, including OU
                ' and container nodes with image 1 or 2, is labeled "NT".
                If x = 0 Then
                    edi = "AD"
                Else
                    edi = "NT"
                End If
                Dim St(1) As String
                St(0) = test
                St(1) = edi
                Dim Lvd As New ListViewItem(St)
                ListView2.Items.Add(Lvd)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        lvAddtoSelected()
    End Sub

    ''' <summary>
    ''' Every selected item is removed, highest index first, so the remaining indices stay
    ''' valid.
    ''' </summary>
    Private Sub lvRemoveFromSelected()
        Dim x As Integer
        Dim found As Boolean
        Dim removeIndex As Integer
        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        ' The indices are copied out first because SelectedIndices changes as soon as an item is
        ' removed.
        Dim ListView2Vals(ListView2.SelectedItems.Count - 1) As Integer
        Dim selectedindex As Integer
        x = 0
        For i As Integer = 0 To ListView2.SelectedIndices.Count - 1
            selectedindex = ListView2.SelectedIndices(i)
            ListView2Vals(i) = selectedindex
        Next i
        Array.Sort(ListView2Vals)
        For removeIndex = ListView2Vals.Length - 1 To 0 Step -1
            ListView2.Items(ListView2Vals(removeIndex)).Remove()
        Next removeIndex
    End Sub


#End Region

    Private Sub bRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemove.Click
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Moves every ListView1 row into ListView2 unless a row with the same text is already there.
    ''' Each ListView1 row is removed either way, walking backward so a removal does not disturb
    ''' indices still to visit.
    ''' </summary>
    Private Sub bAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim found As Boolean
        Dim x As Integer
        Dim i As Integer
        For i = ListView1.Items.Count - 1 To 0 Step -1
            found = False

            For x = 0 To ListView2.Items.Count - 1
                If ListView2.Items(x).Text = ListView1.Items(i).Text Then
                    found = True
                    Exit For
                End If
            Next x
            If Not found Then
                Dim St(1) As String
                St(0) = ListView1.Items(i).Text
                St(1) = ListView1.Items(i).SubItems(1).Text
                Dim Lvd As New ListViewItem(St)
                ListView2.Items.Add(Lvd)
            End If
            ListView1.Items.RemoveAt(i)
        Next i

    End Sub

    ''' <summary>
    ''' The reverse of the add-all step: every ListView2 row returns to ListView1 unless already
    ''' present there, and ListView2 ends empty.
    ''' </summary>
    Private Sub bRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemoveAll.Click
        Dim found As Boolean
        Dim x As Integer
        Dim i As Integer
        For i = ListView2.Items.Count - 1 To 0 Step -1
            found = False

            For x = 0 To ListView1.Items.Count - 1
                If ListView2.Items(i).Text = ListView1.Items(x).Text Then
                    found = True
                    Exit For
                End If
            Next x
            If Not found Then
                Dim St(1) As String
                St(0) = ListView2.Items(i).Text
                St(1) = ListView2.Items(i).SubItems(1).Text
                Dim Lvd As New ListViewItem(St)
                ListView1.Items.Add(Lvd)
            End If
            ListView2.Items.RemoveAt(i)
        Next i
    End Sub


    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Double-clicking the available list adds the tree's current selection, not a ListView1 row,
    ''' because lvAddtoSelected reads only TreeView1.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        lvAddtoSelected()
    End Sub
    Private Sub ListView2_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Rebuilds the tree for the domain chosen in ddbDomains. "All" (index 0) restores every NT and
    ''' AD root; any other entry adds only the first NT domain and the first AD domain whose names
    ''' match the text, ignoring case. ListView1 is cleared first, and the count label shows what
    ''' remains.
    ''' </summary>
    Private Sub SelectionChanged()

        ListView1.Items.Clear()

        Dim lnglong As Integer
        Dim lnglong2 As Integer
        Dim adsc As ADDevClass
        Dim adsc1 As String
        Dim adsc2 As String
        Dim longresult As Long
        If DoingDomains Then

            Dim i As Integer
            i = ddbDomains.SelectedIndex
            If i = 0 Then
                TreeView1.Nodes.Clear()
                ListView1.Items.Clear()

                For lnglong = 0 To GLobals.NT_DomainList.Count - 1
                    Dim Tnodedom As TreeNode
                    Tnodedom = TreeView1.Nodes.Add(GLobals.NT_DomainList.Item(lnglong).Name)
                    Tnodedom.Nodes.Add(Dummy)
                    Tnodedom.Tag = Tnodedom.Text
                    Tnodedom.ImageIndex = 11
                    Tnodedom.SelectedImageIndex = 11
                    Tnodedom = Nothing
                Next lnglong
                adsc = New ADDevClass
                For lnglong = 0 To GLobals.AD_DomainList.Count - 1
                    adsc1 = adsc.GetDomainFQDN(GLobals.AD_DomainList.Item(lnglong).Name)
                    ' GetDomainFQDN is called twice per domain: once for the raw value kept as the
                    ' Tag, and once for the FixName form shown as the node text.
                    adsc2 = GLobals.FixName(adsc.GetDomainFQDN(GLobals.AD_DomainList.Item(lnglong).Name))
                    Dim newNode As TreeNode
                    newNode = TreeView1.Nodes.Add(adsc2)
                    newNode.Nodes.Add(Dummy)
                    newNode.Tag = adsc1
                    newNode.ImageIndex = 0
                    newNode.SelectedImageIndex = 0
                    newNode = Nothing
                Next lnglong
                If ddbDomains.Items.Count > 0 Then ddbDomains.Text = ddbDomains.Items.Item(0)
            Else
                TreeView1.Nodes.Clear()
                Dim lookf As String
                lookf = ddbDomains.Text.ToUpper
                For lnglong = 0 To GLobals.NT_DomainList.Count - 1

                    ' The Boolean result is stored in a Long, where True becomes -1 and False
                    ' becomes 0, so the If passes only on a match.
                    longresult = GLobals.NT_DomainList.Item(lnglong).Name.ToUpper = lookf
                    If longresult Then
                        Dim Tnodedom As TreeNode
                        Tnodedom = TreeView1.Nodes.Add(GLobals.NT_DomainList.Item(lnglong).Name)
                        Tnodedom.Nodes.Add(Dummy)
                        Tnodedom.Tag = Tnodedom.Text
                        Tnodedom.ImageIndex = 11
                        Tnodedom.SelectedImageIndex = 11
                        Tnodedom = Nothing
                        ' Exit For stops at the first matching NT domain; the AD loop still runs,
                        ' so a name matching both kinds gives two roots.
                        Exit For
                    End If
                Next lnglong
                adsc = New ADDevClass
                For lnglong = 0 To GLobals.AD_DomainList.Count - 1
                    adsc1 = adsc.GetDomainFQDN(GLobals.AD_DomainList.Item(lnglong).Name)
                    adsc2 = GLobals.FixName(adsc.GetDomainFQDN(GLobals.AD_DomainList.Item(lnglong).Name))
                    If adsc2.ToUpper = lookf Then
                        Dim newNode As TreeNode
                        newNode = TreeView1.Nodes.Add(adsc2)
                        newNode.Nodes.Add(Dummy)
                        newNode.Tag = adsc1
                        newNode.ImageIndex = 0
                        newNode.SelectedImageIndex = 0
                        newNode = Nothing
                        Exit For
                    End If
                Next lnglong
            End If
        Else
        End If
        ' For each ListView2 entry, removes the first matching ListView1 row, then the label shows
        ' how many rows are left.
        For lnglong2 = 0 To ListView2.Items.Count - 1
            For lnglong = ListView1.Items.Count - 1 To 0 Step -1
                longresult = (ListView2.Items(lnglong2).Text = ListView1.Items(lnglong).Text)
                If longresult Then
                    ListView1.Items(lnglong).Remove()
                    Exit For
                End If
            Next lnglong
        Next lnglong2
        AllCount.Text = "Devices:" & ListView1.Items.Count.ToString
    End Sub
#Region "dropdowns"

    Private Sub ddbDevices_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SelectionChanged()
    End Sub
    Private Sub ddbDevices_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Private Sub ddbDevices_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ddbDevices_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Every change of domain filter rebuilds the tree through SelectionChanged.
    ''' </summary>
    Private Sub ddbDomains_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddbDomains.SelectedIndexChanged
        SelectionChanged()
    End Sub


#End Region

    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Waits until nothing else holds GLobals.GlobalInUse, showing a GlInUse window meanwhile, then
    ''' claims the flag. It queues every selected name in GLobals.GlobalCollection and parses the
    ''' where clause into GLobals.SearchStuff. SelectionsDone becomes True only when parsing
    ''' succeeds, and the flag is released on both paths.
    ''' </summary>
    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)
        Dim glg As GlInUse
        SelectionsDone = False

        If GLobals.GlobalInUse Then
            glg = New GlInUse
            glg.Show()
        End If
        ' Spins on DoEvents so the program keeps running while the current holder finishes and
        ' clears the flag.
        Do While GLobals.GlobalInUse
            System.Windows.Forms.Application.DoEvents()
        Loop
        ' When the flag was already clear, glg was never created, so glg.Visible throws and the
        ' empty Catch absorbs it.
        Try
            If glg.Visible Then glg.Close()
        Catch ex As Exception

        End Try

        ' The flag is cleared at the end of this method, or with the queue when the parse fails.
        GLobals.GlobalInUse = True
        Dim intx As Integer
        ' Both branches enqueue the row text, so the queue order matches the ListView2 order.
        For intx = 0 To ListView2.Items.Count - 1
            If DoingDomains Then
                GLobals.GlobalCollection.Enqueue(ListView2.Items.Item(intx).Text)
            Else
                GLobals.GlobalCollection.Enqueue(ListView2.Items.Item(intx).Text)
            End If
        Next intx
        Dim strs() As String
        Dim inty As Integer
        Dim blank As String
        Dim paramrecs As Integer
        Dim parms As GLobals.SearchParameters
        Dim Mfield1, mop1, mfield2 As String
        Dim spc, andor As Integer
        Dim wherestr As String
        Dim foundloc As Integer
        Try
            ' Button5_Click joins lines with CR LF, so after splitting on CR each later piece
            ' starts with LF, which the next step removes.
            strs = TextBox2.Text.Split(ControlChars.Cr)
            Dim x As Integer
            paramrecs = 0
            parms.QueryType = DetailedQuery

            For intx = 0 To strs.Length - 1
                If strs(intx).Length > 0 Then
                    wherestr = strs(intx)
                    foundloc = InStr(wherestr, ControlChars.Lf)
                    If foundloc > 0 Then
                        wherestr = Mid(wherestr, foundloc + 1, wherestr.Length)
                    End If

                    wherestr = Trim(wherestr)

                    spc = 0
                    andor = 0
                    ' A leading "AND '" sets andor to 1 and a leading "OR '" sets it to 2,
                    ' ignoring case; the first line has neither and keeps 0.
                    foundloc = InStr(wherestr.ToUpper, "AND '")
                    If foundloc = 1 Then
                        andor = 1
                    End If
                    foundloc = InStr(wherestr.ToUpper, "OR '")
                    If foundloc = 1 Then
                        andor = 2
                    End If
                    If andor > 0 Then
                        ' Cuts off the conjunction, keeping text from the space before the field's
                        ' opening quote; the Trim below removes that space.
                        spc = InStr(wherestr, " '")
                        wherestr = Mid(wherestr, spc, wherestr.Length)
                    End If
                    If andor > 0 And strs.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Sub
                    End If

                    wherestr = Trim(wherestr)
                    ' The search starts at position 2 to skip the field's opening quote and find
                    ' its closing one. Example: "AND 'Name' Contains 'abc'" becomes "'Name'
                    ' Contains 'abc'" with the closing quote at 6, so Mfield1 is "'Name'" and the
                    ' rest is "Contains 'abc'".
                    foundloc = InStr(2, wherestr, "'")

                    If foundloc > 0 Then
                        Mfield1 = Mid(wherestr, 1, foundloc)
                        wherestr = Mid(wherestr, foundloc + 1, wherestr.Length)
                        wherestr = Trim(wherestr)
                    End If
                    ' Continuing the example, " '" is found at 9, so mfield2 becomes "'abc'" after
                    ' trimming and mop1 becomes "Contains".
                    foundloc = InStr(2, wherestr, " '")
                    If foundloc > 0 Then
                        mfield2 = Mid(wherestr, foundloc, wherestr.Length)
                        wherestr = Mid(wherestr, 1, foundloc - 1)


                        wherestr = Trim(wherestr)
                        mop1 = Trim(wherestr)
                        mfield2 = Trim(mfield2)
                        mop1 = Trim(mop1)
                        Mfield1 = Trim(Mfield1)

                    End If
                    ' Options grows by one entry per non-empty line, and Field1 keeps the quoted
                    ' field text. The three parts are not reset between lines, so a line with no
                    ' value part reuses the previous line's values; on the first line mfield2 is
                    ' still Nothing, and Replace throws into the Catch.
                    ReDim Preserve parms.Options(paramrecs)
                    x = paramrecs
                    parms.Options(x).Field1 = Mfield1
                    parms.Options(x).op1 = mop1
                    parms.Options(x).field2 = mfield2.Replace("'", "")
                    parms.Options(x).andoroption = andor
                    paramrecs = paramrecs + 1
                End If
            Next intx
            GLobals.SearchStuff = parms
        Catch ex As Exception

            ' On a parse error the queued names are discarded and the flag is released.
            ' SelectionsDone stays False, so the form stays open.
            MsgBox("Error in Where Statement " + ex.Message)
            GLobals.GlobalCollection.Clear()
            GLobals.GlobalInUse = False
            Exit Sub
        End Try
        SelectionsDone = True
        GLobals.GlobalInUse = False

    End Sub
#Region "button34"
    ''' <summary>
    ''' Needs at least one selected target. DialogResult becomes OK only after the clause parses, so
    ''' a bad clause leaves the form open for correction.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click
        If ListView2.Items.Count = 0 Then
            MsgBox("No devices selected.  Click Cancel or modify your search criterea")
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        GetGlobalSelectionsDev(GLobals.DetailedQuery)
        Me.Cursor = Cursors.Default
        If Not SelectionsDone Then Exit Sub
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Parses the clause first and stops if that fails, then asks frmAddFavs for a save path that
    ''' must contain "\Favorites", in any case. The last path segment becomes the favorite's name,
    ''' and the part between "\Favorites\" and that name becomes its folder.
    ''' </summary>
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        Dim FaveName() As String
        Dim x As Integer
        Dim sc(), blankstring As String
        Dim noItems() As String
        Dim faver As LBFavs

        faver = New LBFavs()
        Dim params As GLobals.SearchParameters = GetSearchParms2()
        If WhereParseFailed Then Exit Sub
        Dim faveDir As String
        If ListView2.Items.Count = 0 Then
            Exit Sub
        End If

        Dim favef As New frmAddFavs
        favef.DefaultContainer = GLobals.DetailedQuery
        If favef.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        ' The chosen name comes back through LANBmain.SaveFaveName rather than from the dialog
        ' object; Nothing or an empty string means nothing is saved.
        Dim SaveName As String = LANBmain.SaveFaveName
        If SaveName Is Nothing Then
            Exit Sub
        End If
        If SaveName.Length = 0 Then
            Exit Sub
        End If
        Dim favpos As Integer
        faveDir = String.Empty
        FaveName = SaveName.Split("\")
        ' InStr is 1-based and returns 0 when the text is absent, so 0 means the path is outside
        ' any Favorites folder.
        favpos = InStr(SaveName.ToUpper, "\FAVORITES")
        If favpos = 0 Then
            MsgBox("Error saving favorites.  Invalid path!")
            Exit Sub
        End If


        faveDir = SaveName
        ' Index arithmetic: "\Favorites" is 10 characters, so favpos + 11 starts just after its
        ' trailing backslash. Example: "C:\App\Favorites\Disk\MyFav" gives "Disk\MyFav". That
        ' differs from the last segment "MyFav", so the folder becomes "Disk".
        ' "C:\App\Favorites\MyFav" gives just "MyFav", so the folder falls back to DefDir &
        ' "Favorites".
        faveDir = Mid(faveDir, favpos + 11, faveDir.Length)
        If faveDir.ToUpper <> FaveName(FaveName.Length - 1).ToUpper Then
            faveDir = Mid(faveDir, 1, faveDir.Length - (FaveName(FaveName.Length - 1).Length + 1))
        Else
            faveDir = GLobals.DefDir & "Favorites"

        End If
        SaveName = FaveName(FaveName.Length - 1)

        ' sc holds the selected names in ListView2 order, the same values GetGlobalSelectionsDev
        ' would queue.
        ReDim sc(ListView2.Items.Count - 1)

        For x = 0 To ListView2.Items.Count - 1
            sc(x) = ListView2.Items(x).Text

        Next x
        Dim strg As String = GLobals.DetailedQuery.ToUpper
        ' Every listed query type makes the same SaveFavorites call; "LOCAL USERS" passes a
        ' literal equal to the upper-cased query type. A query type not in this list saves nothing
        ' and shows no message.
        Select Case strg
            Case "SERVICES"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If


            Case "EVENTLOG"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "GROUPS"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If

            Case "CONNECTIONS"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "DISK INFORMATION"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If


            Case "SHARES"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "HARDWARE"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "NETINFO"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "OPEN FILES"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "PRIVILEGES"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "INSTALLED PROGRAMS"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "SCHEDULED JOBS"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "PROCESSES"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If

            Case "REMOTETIME"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If

            Case "SEARCH FOR HOTFIX"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If

            Case "DISPLAY HOTFIX"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If

            Case "SHUTDOWN/RESTART"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If


            Case "DOMAIN USERS"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                            SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If

            Case "LOCAL USERS"
                If faver.SaveFavorites("LOCAL USERS", sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If

            Case "DOMAINGROUPS"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                      SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If


            Case "LOCALGROUPS"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                      SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If


            Case "LOGGEDONLOCALLY"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                          SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "NTFSPERMS"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                      SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "FILEPROPS"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                      SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "FILECONTENTS"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                      SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "DOMAINCOMPUTERS"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                      SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "FILECOMPARE"
                If faver.SaveFavorites(GLobals.DetailedQuery, sc, params, _
                       SaveName, noItems, faveDir) = False Then
                    MsgBox("Save Favorites Failed")
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Parses the where text with the same steps as GetGlobalSelectionsDev, but stores each field
    ''' as its position in Where1 and clears the parts after every line. On an exception it shows a
    ''' message, sets WhereParseFailed and returns the default structure, so callers must test the
    ''' flag.
    ''' </summary>
    Private Function GetSearchParms2() As GLobals.SearchParameters
        Dim x, y As Integer
        Dim sc(), blankstring As String
        WhereParseFailed = False
        Try
            Dim parms As GLobals.SearchParameters
            Dim Mfield, Mop, mdata, testop As String
            Dim lp As Integer
            Dim paramrecs As Integer
            Dim spc, andor, foundloc As Integer

            sc = TextBox2.Text.Split(vbCrLf)
            paramrecs = 0
            For x = 0 To sc.Length - 1
                If sc(x).Length > 0 Then
                    testop = sc(x)
                    foundloc = InStr(testop, ControlChars.Lf)
                    If foundloc > 0 Then
                        testop = Mid(testop, foundloc + 1, testop.Length)
                    End If

                    testop = Trim(testop)

                    spc = 0
                    andor = 0
                    foundloc = InStr(testop.ToUpper, "AND '")
                    If foundloc = 1 Then
                        andor = 1
                    End If
                    foundloc = InStr(testop.ToUpper, "OR '")
                    If foundloc = 1 Then
                        andor = 2
                    End If
                    If andor > 0 Then
                        spc = InStr(testop, " '")
                        testop = Mid(testop, spc, testop.Length)
                    End If
                    If andor > 0 And sc.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Function
                    End If

                    testop = Trim(testop)
                    foundloc = InStr(2, testop, "'")

                    If foundloc > 0 Then
                        Mfield = Mid(testop, 1, foundloc)
                        testop = Mid(testop, foundloc + 1, testop.Length)
                        testop = Trim(testop)
                    End If
                    foundloc = InStr(2, testop, " '")
                    If foundloc > 0 Then
                        mdata = Mid(testop, foundloc, testop.Length)
                        testop = Mid(testop, 1, foundloc - 1)


                        testop = Trim(testop)
                        Mop = Trim(testop)
                        mdata = Trim(mdata)
                        Mop = Trim(Mop)
                        Mfield = Trim(Mfield)

                    End If
                    ReDim Preserve parms.Options(paramrecs)
                    lp = paramrecs
                    ' GetDropDownIndex gives -1 for a field name that is not in Where1, and that
                    ' -1 is stored unchanged.
                    parms.Options(lp).Field1 = GetDropDownIndex(Mfield)
                    parms.Options(lp).op1 = Mop
                    parms.Options(lp).field2 = mdata.Replace("'", "")
                    parms.Options(lp).andoroption = andor
                    Mfield = String.Empty
                    Mop = String.Empty
                    mdata = String.Empty

                    paramrecs = paramrecs + 1
                End If
            Next x
            Return parms
        Catch ex As Exception

            MsgBox("Error in Where Statement ")
            WhereParseFailed = True
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Removes every single quote, then compares with each Where1 entry, ignoring case, so "'name'"
    ''' matches an entry "Name". Returns the zero-based position, or -1 when nothing matches.
    ''' </summary>
    Private Function GetDropDownIndex(ByVal vname As String) As Integer
        Dim x As Integer
        Dim temp As String = vname.Replace("'", "")
        Dim temp1 As String
        For x = 0 To Where1.Items.Count - 1
            temp1 = Where1.Items(x)
            If temp1.ToUpper = temp.ToUpper Then
                Return x
            End If
        Next
        Return -1
    End Function

#End Region

    ''' <summary>
    ''' Appends one clause line of the form 'field' operator 'value'. The first line has no
    ''' conjunction; after it, the AND/OR buttons appear with OR preselected. Each later line is
    ''' prefixed with the chosen word, which the parsers read back as andor 1 or 2.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim ur As String
        ur = "'" + Where1.Text + "' " + Whereopts.Text + " '" + WhereData.Text + "'"
        If rband.Visible Then
            If rband.Checked Then
                ur = "AND " + ur
            Else
                ur = "OR " + ur
            End If
        End If
        If TextBox2.Text.Length > 0 Then
            ' Lines are separated by CR LF, which is why both parsers split on CR and then strip a
            ' leading LF.
            TextBox2.Text = TextBox2.Text + ControlChars.CrLf + ur
        Else
            TextBox2.Text = ur

        End If
        If Not rband.Visible Then
            If TextBox2.Text.Length > 0 Then
                rband.Visible = True
                rbor.Visible = True
                rbor.Checked = True
            End If


        End If
        ' Clears only the value box, so the field and operator stay set for the next line.
        WhereData.Text = ""
    End Sub

    ''' <summary>
    ''' Clears the clause and hides the conjunction buttons, so the next line added counts as the
    ''' first again.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TextBox2.Text = ""
        rband.Visible = False
        rbor.Visible = False

    End Sub

    Private Sub fqtab1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fqtab1.Click

    End Sub


    ''' <summary>
    ''' Maps the upper-cased query type to a topic in the help file; any type not listed opens the
    ''' general features page.
    ''' </summary>
    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click

        Dim cdt As String = GLobals.DetailedQuery.ToUpper
        Select Case cdt
            Case "LOCAL USERS"
                Help.ShowHelp(Me, GLobals.Helpfile, "lousrrpt.htm")
            Case "DOMAIN USERS"
                Help.ShowHelp(Me, GLobals.Helpfile, "domusraccounts.htm")

            Case "DISK INFORMATION"
                Help.ShowHelp(Me, GLobals.Helpfile, "DiskInformation.htm")

            Case "SHARES"
                Help.ShowHelp(Me, GLobals.Helpfile, "ShareInfo.htm")

            Case "CPU UTILIZATION"
                Help.ShowHelp(Me, GLobals.Helpfile, "CpuInformation.htm")
            Case "SEARCH REGISTRY"
                Help.ShowHelp(Me, GLobals.Helpfile, "SearchReg.htm")
            Case "CONNECTIONS"
                Help.ShowHelp(Me, GLobals.Helpfile, "connections.htm")
            Case "EVENTLOGS", "EVENTLOG"
                Help.ShowHelp(Me, GLobals.Helpfile, "EventlogInfo.htm")

            Case "NETINFO"
                Help.ShowHelp(Me, GLobals.Helpfile, "NetworkInfo.htm")

            Case "COMPUTERS"
                Help.ShowHelp(Me, GLobals.Helpfile, "ComputerInfo.htm")

            Case "DOMAINCOMPUTERS"
                Help.ShowHelp(Me, GLobals.Helpfile, "ComputerInfo.htm")

            Case "DOMAINGROUPS"
                Help.ShowHelp(Me, GLobals.Helpfile, "domaingroups.htm")

            Case "LOCALGROUPS"
                Help.ShowHelp(Me, GLobals.Helpfile, "localgroups.htm")

            Case "OPEN FILES"
                Help.ShowHelp(Me, GLobals.Helpfile, "OpenFiles.htm")

            Case "INSTALLED PROGRAMS"
                Help.ShowHelp(Me, GLobals.Helpfile, "InstalledApps.htm")

            Case "SERVICES"
                Help.ShowHelp(Me, GLobals.Helpfile, "ServiceInfo.htm")
            Case "SCHEDULED JOBS"
                Help.ShowHelp(Me, GLobals.Helpfile, "SchedJobs.htm")
            Case "REMOTETIME"
                Help.ShowHelp(Me, GLobals.Helpfile, "RemoteTime.htm")

            Case "DISPLAY HOTFIX"
                Help.ShowHelp(Me, GLobals.Helpfile, "displayhotfix.htm")

            Case "SEARCH FOR HOTFIX"
                Help.ShowHelp(Me, GLobals.Helpfile, "searchhotfix.htm")


            Case "LOGGEDONLOCALLY"
                Help.ShowHelp(Me, GLobals.Helpfile, "lol.htm")

            Case "FILE CONTENTS"
                Help.ShowHelp(Me, GLobals.Helpfile, "FileCont.htm")

            Case "FILE PROPERTIES"
                Help.ShowHelp(Me, GLobals.Helpfile, "FileProps.htm")
            Case "FILE SECURITY"
                Help.ShowHelp(Me, GLobals.Helpfile, "NTFSPerms.htm")

            Case "SHUTDOWN/RESTART"
                Help.ShowHelp(Me, GLobals.Helpfile, "Shutdown.htm")

            Case "TERMINALSERVICES", "TERMINALSERVICESD"
                Help.ShowHelp(Me, GLobals.Helpfile, "TermServ.htm")
            Case "PROCESSES"
                Help.ShowHelp(Me, GLobals.Helpfile, "ProcessInfo.htm")
            Case Else
                Help.ShowHelp(Me, GLobals.Helpfile, "lbfeatures.htm")
        End Select
    End Sub

End Class
