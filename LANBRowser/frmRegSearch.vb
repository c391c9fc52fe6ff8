' Lets the user pick a registry key or value from a tree that is filled one level at a time as
' nodes expand. It also picks target devices or domains by moving names between an available list
' (ListView1) and a selected list (ListView2), and builds where-conditions as text lines. The
' constructor runs FrmInit, which decides between domain mode and device mode, fills both lists,
' sets up the filter and operator boxes and requests report columns; Load then adds the hive roots
' and restores the checkbox defaults. After each refill of the available list, names already in
' the selected list are taken out of it. On OK, GetGlobalSelectionsDev waits for the shared
' GlobalInUse flag, parses the condition lines into a SearchParameters value, saves the checkbox
' flags and publishes the result through SearchStuff and GlobalCollection. GetSearchParms2 repeats
' the same parsing without touching the shared state, for saving favorites.
Option Strict Off
Option Explicit On
Imports System.DirectoryServices
Imports System.IO
Imports Microsoft.Win32
Imports LANBrowser.GLobals
Imports System.Data.SqlClient

Public Class frmRegSearch

    ''' <summary>
    ''' Raises ShowData once per report column, and each value is appended to Where1; the order of
    ''' those events fixes the indices that GetDropDownIndex later returns.
    ''' </summary>
    Public WithEvents FillComboBox As GetReportColumns

    ''' <summary>
    ''' FrmInit runs here, after InitializeComponent has built the controls it fills and before
    ''' Load, so the lists are ready when the form first appears.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Text = DetailedQuery
        FrmInit()
    End Sub

    Private Initialized As Boolean = False
    ''' <summary>
    ''' Holds a copy of SearchStuff taken in FrmInit; GetGlobalSelectionsDev declares a local of the
    ''' same name, so inside that function this field is hidden.
    ''' </summary>
    Private SearchParms As GLOBALS.SearchParameters
    Private SelDeviceList As New Queue
    ''' <summary>
    ''' True when DetailedQuery, upper-cased, is one of the three domain-level query names; it makes
    ''' the available list hold workgroups and domains instead of devices from MainForm.ListView1.
    ''' </summary>
    Private DoingDomains As Boolean = False
    ''' <summary>
    ''' Placeholder child text that gives an unexpanded key its expand indicator; BeforeExpand
    ''' clears it before EnumKeys reads the real children.
    ''' </summary>
    Private dummy As String = "working..."

    ''' <summary>
    ''' Restores the five checkboxes from the "RegSearchDef" setting, one digit per box in the order
    ''' cbchild, cbcs, cbk, cbv, cbd, which is the same order GetGlobalSelectionsDev writes; for
    ''' example "10110" checks cbchild, cbk and cbv and clears the other two.
    ''' </summary>
    Private Sub frmDetailedQuery_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = DetailedQuery
        LoadTreeView()
        Dim dt As String = GetRegSettings("RegSearchDef")
        Dim c As Integer
        Dim v As Integer
        ' LoadTreeView has already run, so a missing setting or one that is not exactly five
        ' characters still leaves a usable tree and keeps the designer's checkbox states.
        If dt Is Nothing Then Exit Sub
        If Not dt.Length = 5 Then Exit Sub
        For c = 1 To 5
            ' Val of a character that is not a digit gives 0, so any character other than "1"
            ' clears its box.
            v = Val(Mid(dt, c, 1))
            Select Case c
                Case 1
                    If v = 1 Then cbchild.Checked = True Else cbchild.Checked = False
                Case 2
                    If v = 1 Then cbcs.Checked = True Else cbcs.Checked = False
                Case 3
                    If v = 1 Then cbk.Checked = True Else cbk.Checked = False
                Case 4
                    If v = 1 Then cbv.Checked = True Else cbv.Checked = False
                Case 5
                    If v = 1 Then cbd.Checked = True Else cbd.Checked = False
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Each root Tag holds the bare hive name, which EnumKeys splits on "\" to choose the base
    ''' registry key; image 0 marks a key that is closed or not yet read.
    ''' </summary>
    Private Sub LoadTreeView()
        'Add 1st level root nodes
        Dim ClassesRoot As TreeNode = TreeView1.Nodes.Add("HKEY_CLASSES_ROOT")
        ClassesRoot.Nodes.Add(dummy) 'Add a dummy node so that parent node has expand indicator
        ClassesRoot.Tag = "HKEY_CLASSES_ROOT" 'Tag to save path of this root node
        ClassesRoot.ImageIndex = 0
        ClassesRoot.SelectedImageIndex = 0
        ' Only the local reference is dropped; the node stays in the tree.
        ClassesRoot = Nothing

        Dim CurrentUser As TreeNode = TreeView1.Nodes.Add("HKEY_CURRENT_USER")
        CurrentUser.Nodes.Add(dummy) 'Add a dummy node so that parent node has expand indicator
        CurrentUser.Tag = "HKEY_CURRENT_USER" 'Tag to save path of this root node
        CurrentUser.ImageIndex = 0
        CurrentUser.SelectedImageIndex = 0
        CurrentUser = Nothing

        Dim LocalMachine As TreeNode = TreeView1.Nodes.Add("HKEY_LOCAL_MACHINE")
        LocalMachine.Nodes.Add(dummy) 'Add a dummy node so that parent node has expand indicator
        LocalMachine.Tag = "HKEY_LOCAL_MACHINE" 'Tag to save path of this root node
        LocalMachine.ImageIndex = 0
        LocalMachine.SelectedImageIndex = 0
        LocalMachine = Nothing

        Dim Users As TreeNode = TreeView1.Nodes.Add("HKEY_USERS")
        Users.Nodes.Add(dummy) 'Add a dummy node so that parent node has expand indicator
        Users.Tag = "HKEY_USERS" 'Tag to save path of this root node
        Users.ImageIndex = 0
        Users.SelectedImageIndex = 0
        Users = Nothing

        Dim CurrentConfig As TreeNode = TreeView1.Nodes.Add("HKEY_CURRENT_CONFIG")
        CurrentConfig.Nodes.Add(dummy) 'Add a dummy node so that parent node has expand indicator
        CurrentConfig.Tag = "HKEY_CURRENT_CONFIG" 'Tag to save path of this root node
        CurrentConfig.ImageIndex = 0
        CurrentConfig.SelectedImageIndex = 0
        CurrentConfig = Nothing

        ' Leaving nothing selected keeps Label7 empty until the user clicks a node, and bnFav
        ' rejects an empty path.
        TreeView1.SelectedNode = Nothing
    End Sub

    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        ' Both cases reset a key to image 0, so the next BeforeExpand treats it as unread and
        ' enumerates it again; value nodes with image 2 are left alone.
        Select Case e.Node.ImageIndex
            Case 1
                e.Node.ImageIndex = 0
            Case 0
                e.Node.ImageIndex = 0
        End Select
    End Sub

    ''' <summary>
    ''' A node at image 0 is marked open with image 1, its dummy or stale children are discarded and
    ''' the registry is read again, so every expansion after a collapse shows current contents.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        Select Case e.Node.ImageIndex
            Case 0
                e.Node.ImageIndex = 1
                e.Node.SelectedImageIndex = 1
                e.Node.Nodes.Clear()
                EnumKeys(e.Node)
            Case 1
                e.Node.ImageIndex = 0
                e.Node.SelectedImageIndex = 0
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds a node's children from the registry. A Tag of "HKEY_LOCAL_MACHINE\SOFTWARE\Foo"
    ''' splits into the hive and the subkey path "SOFTWARE\Foo", while a bare hive gives an empty
    ''' subkey path, and OpenSubKey then opens the hive itself. Keys are opened read-only. Any
    ''' exception, such as access denied or a key that no longer exists (OpenSubKey then returns
    ''' Nothing), is swallowed, and the node keeps whatever children were added before the failure.
    ''' </summary>
    Private Sub EnumKeys(ByVal node As TreeNode)
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            Dim subKeys, valuenames As String()
            Dim path As String = CType(node.Tag, String)
            Dim i, counter As Integer

            ' BeforeExpand has already cleared the node; clearing here as well keeps a direct call
            ' from adding children a second time.
            node.Nodes.Clear()

            Dim nodes As String() = path.Split("\")
            Dim key As String = String.Empty
            If nodes.Length = 1 Then
                key = ""
            Else
                ' Rejoins every segment after the hive with "\", without a trailing separator.
                For counter = 1 To nodes.Length - 1
                    key += nodes(counter)
                    If counter < nodes.Length - 1 Then key += "\"
                Next
            End If
            ' A first segment that is not one of the five hive names leaves regKey Nothing, and
            ' the next call throws into the catch, so the node ends up empty.
            Select Case nodes(0)
                Case "HKEY_LOCAL_MACHINE"
                    regKey = Registry.LocalMachine.OpenSubKey(key, False)

                Case "HKEY_USERS"
                    regKey = Registry.Users.OpenSubKey(key, False)

                Case "HKEY_CURRENT_USER"
                    regKey = Registry.CurrentUser.OpenSubKey(key, False)

                Case "HKEY_CURRENT_CONFIG"
                    regKey = Registry.CurrentConfig.OpenSubKey(key, False)

                Case "HKEY_CLASSES_ROOT"
                    regKey = Registry.ClassesRoot.OpenSubKey(key, False)
            End Select

            ' Add subkeys(folders) to treeview
            Dim childNode As TreeNode
            i = 0
            Dim dk As String = path
            ' Subkeys are added before values, so key nodes list above value nodes under each
            ' parent.
            subKeys = regKey.GetSubKeyNames 'Get subkeys of selected key
            For i = 0 To subKeys.Length - 1
                childNode = node.Nodes.Add(subKeys(i)) 'Add key
                childNode.ImageIndex = 0            'Set key image
                childNode.SelectedImageIndex = 0
                ' The child Tag extends the parent path, so a later EnumKeys on the child can
                ' rebuild its full subkey path.
                childNode.Tag = path & "\" & subKeys(i)    'Tag to save Path of this key
                childNode.Nodes.Add(dummy)          'Add a dummy node so that this node can be expanded
                childNode = Nothing
            Next

            Dim valueName As String
            valuenames = regKey.GetValueNames 'Get names of subkeys values under selected registry key
            For i = 0 To valuenames.Length - 1
                'Add values of selected key to Treeview as child nodes
                If valuenames(i).Length = 0 Then valueName = "(Default)" Else valueName = valuenames(i)
                childNode = node.Nodes.Add(valueName)
                ' Image 2 marks a value; no dummy child is added, so value nodes never show an
                ' expand indicator.
                childNode.ImageIndex = 2
                childNode.SelectedImageIndex = 2
                childNode.Tag = path & "\" & valueName
                childNode = Nothing
            Next
            ' The key is closed only when enumeration finishes; after an exception this line is
            ' skipped.
            regKey.Close()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Label7 shows the full path of the picked node; that text becomes OtherParameters(1) of
        ' the search and must contain "\" before a favorite can be saved, so a bare hive root is
        ' refused there.
        Label7.Text = CType(TreeView1.SelectedNode.Tag, String)
        ' Swaps the unselected image by expansion state: an image-1 node that is expanded takes
        ' image 2, and an image-2 node that is expanded takes image 1; collapsed nodes keep 1 or 2
        ' respectively.
        Select Case e.Node.ImageIndex
            Case 1
                If e.Node.IsExpanded = True Then
                    e.Node.ImageIndex = 2
                Else
                    e.Node.ImageIndex = 1
                End If
            Case 2
                If e.Node.IsExpanded = False Then
                    e.Node.ImageIndex = 2
                Else
                    e.Node.ImageIndex = 1
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Fills ddbDomains with "All" first, then workgroups, NT domains and AD domain names resolved
    ''' through GetDomainFQDN and FixName; RefreshAllDevs and SelectionChanged rely on "All" being
    ''' at index 0. The ddbDevices texts are matched by exact string in the Select Case blocks of
    ''' those two methods.
    ''' </summary>
    Private Sub ShowDomainTypes()
        Dim Iw, Inn, IAD As Integer
        Dim adwk As ADDevClass
        ddbDomains.Items.Clear()
        ddbDevices.Items.Clear()
        ddbDomains.Items.Add("All")
        For Iw = 0 To Win_WorkGroups.Count - 1
            ddbDomains.Items.Add(Win_WorkGroups.Item(Iw).Name)
        Next
        For Inn = 0 To NT_DomainList.Count - 1
            ddbDomains.Items.Add(NT_DomainList.Item(Inn).Name)
        Next
        adwk = New ADDevClass
        For IAD = 0 To AD_DomainList.Count - 1
            ddbDomains.Items.Add(FixName(adwk.GetDomainFQDN((AD_DomainList(IAD).Name))))
        Next
        ' Setting Text to an existing item selects it, which may raise SelectedIndexChanged and so
        ' run SelectionChanged.
        If ddbDomains.Items.Count > 0 Then ddbDomains.Text = ddbDomains.Items(0)

        ddbDevices.Items.Clear()
        ddbDevices.Items.Add("All")
        ddbDevices.Items.Add("Workstations")
        ddbDevices.Items.Add("Domain Controllers")
        ddbDevices.Items.Add("Non Domain Controllers")
        ddbDevices.Items.Add("Servers")
        ddbDevices.Items.Add("NON NT based Windows Devices")
        ddbDevices.Items.Add("Windows")
        ddbDevices.Text = ddbDevices.Items(0)
    End Sub

    ''' <summary>
    ''' In domain mode with "All" picked, rebuilds the available list from the three domain sources.
    ''' In device mode, the matches from GetFromList are appended to whatever ListView1 already
    ''' holds, without clearing it first.
    ''' </summary>
    Private Sub RefreshAllDevs()
        Dim Iw, Inn, IAD, II As Integer
        Dim adwk As ADDevClass
        If DoingDomains Then
            Dim HLine As ListViewItem
            Dim HLineArr() As String

            Select Case ddbDomains.SelectedIndex
                Case 0       'All
                    Me.ListView1.Items.Clear()
                    For Iw = 0 To Win_WorkGroups.Count - 1
                        ReDim HLineArr(1)
                        HLineArr(0) = Win_WorkGroups.Item(Iw).Name
                        HLineArr(1) = "Workgroup"
                        HLine = New ListViewItem(HLineArr)
                        ListView1.Items.Add(HLine)
                    Next
                    For Inn = 0 To NT_DomainList.Count - 1
                        ReDim HLineArr(1)
                        HLineArr(0) = NT_DomainList.Item(Inn).Name
                        HLineArr(1) = "NT Domain"
                        HLine = New ListViewItem(HLineArr)
                        ListView1.Items.Add(HLine)
                    Next
                    adwk = New ADDevClass
                    For IAD = 0 To AD_DomainList.Count - 1
                        ReDim HLineArr(1)
                        HLineArr(0) = FixName(adwk.GetDomainFQDN((AD_DomainList(IAD).Name)))
                        HLineArr(1) = "AD"
                        HLine = New ListViewItem(HLineArr)
                        ListView1.Items.Add(HLine)
                    Next
                    If ddbDomains.Items.Count > 0 Then ddbDomains.Text = ddbDomains.Items(0)
            End Select
        Else
            ' Each category passes one or more type strings to GetFromList, which compares them
            ' with the type column of the main list regardless of case.
            Select Case ddbDevices.Text
                Case "All"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("SERVER")
                    GetFromList("Workstation")
                    GetFromList("Windows")
                Case "Workstations"
                    GetFromList("WORKSTATION")
                Case "Primary Domain Controllers"
                    GetFromList("DC")
                    GetFromList("PDC")
                Case "Backup Domain Controllers"
                    GetFromList("BDC")
                Case "Non Domain Controllers"
                    GetFromList("SERVER")
                Case "All NT Type Devices"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("SERVER")
                    GetFromList("Workstation")
                Case "Non Windows Devices"
                    GetFromList("NON WINDOWS")
                Case "Windows Devices"
                    GetFromList("WINDOWS")
                Case "Servers"
                    GetFromList("SERVER")
            End Select
        End If
        ' The inner loop walks backward so that RemoveAt does not shift rows not yet checked, and
        ' it has no Exit For, so every copy of a selected name is removed.
        For Iw = 0 To ListView2.Items.Count - 1
            For II = ListView1.Items.Count - 1 To 0 Step -1
                If ListView1.Items(II).Text = ListView2.Items(Iw).Text Then
                    ListView1.Items.RemoveAt(II)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Copies name and type from each row of MainForm.ListView1 whose type column (subitem 1)
    ''' equals S regardless of case, and, in device mode, whose domain column (subitem 2) equals the
    ''' ddbDomains text or when "All" is picked; in domain mode nothing is added. Matching rows need
    ''' at least three columns, since subitem 2 is read.
    ''' </summary>
    Private Sub GetFromList(ByVal S As String)
        Dim I As Integer
        Dim ShowProgress As Boolean
        Dim HLine As ListViewItem
        Dim HLineArr() As String

        If MainForm.ListView1.Items.Count = 0 Then Exit Sub

        ' The progress bar is used only above 200 rows; with 250 rows, Maximum is 250 and Value
        ' steps from 0 to 249.
        Select Case MainForm.ListView1.Items.Count
            Case Is > 200
                ShowProgress = True
        End Select
        If ShowProgress Then
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = MainForm.ListView1.Items.Count
            ProgressBar1.Visible = True
        Else
            Select Case MainForm.ListView1.Items.Count
                Case Is > 200
            End Select
        End If
        For I = 0 To MainForm.ListView1.Items.Count - 1
            If ShowProgress Then ProgressBar1.Value = I
            DoEvents()

            If MainForm.ListView1.Items(I).SubItems.Item(1).Text.ToUpper = S.ToUpper Then
                If DoingDomains = False Then

                    If (MainForm.ListView1.Items(I).SubItems.Item(2).Text.ToUpper = ddbDomains.Text.ToUpper) Or (ddbDomains.Text.ToUpper = "ALL") Then
                        ReDim HLineArr(1)
                        HLineArr(0) = MainForm.ListView1.Items(I).Text
                        HLineArr(1) = MainForm.ListView1.Items(I).SubItems.Item(1).Text
                        HLine = New ListViewItem(HLineArr)
                        Me.ListView1.Items.Add(HLine)
                    End If
                End If
            End If
        Next
        If ShowProgress Then ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Order matters here: the mode is set first because the list filling, ShowDomainTypes and
    ''' RefreshAllDevs all branch on DoingDomains, and Where1 is cleared before GetColumnsFor so
    ''' that the ShowData events refill it from empty.
    ''' </summary>
    Private Sub FrmInit()
        Initialized = True
        ListView1.Items.Clear()
        ListView2.Items.Clear()
        ' Only an exact match on these three upper-case names turns on domain mode; any other
        ' query works on devices.
        Select Case DetailedQuery.ToUpper
            Case "DOMAIN USERS", "DOMAINGROUPS", "TERMINALSERVICES"
                DoingDomains = True
            Case Else
                DoingDomains = False
        End Select

        Dim Iw, jj As Integer
        Dim j As Integer
        Dim adwk As ADDevClass

        Dim HLine As ListViewItem
        Dim HLineArr() As String

        If DoingDomains Then
            Me.ListView1.Items.Clear()
            For Iw = 0 To Win_WorkGroups.Count - 1
                ReDim HLineArr(1)
                HLineArr(0) = Win_WorkGroups.Item(Iw).Name
                HLineArr(1) = "Workgroup"
                HLine = New ListViewItem(HLineArr)
                ListView1.Items.Add(HLine)
            Next
            For jj = 0 To NT_DomainList.Count - 1
                ReDim HLineArr(1)
                HLineArr(0) = NT_DomainList.Item(jj).Name
                HLineArr(1) = "NT Domain"
                HLine = New ListViewItem(HLineArr)
                ListView1.Items.Add(HLine)
            Next
            adwk = New ADDevClass
            For j = 0 To AD_DomainList.Count - 1
                ReDim HLineArr(1)
                HLineArr(0) = FixName(adwk.GetDomainFQDN((AD_DomainList(j).Name)))
                HLineArr(1) = "AD"
                HLine = New ListViewItem(HLineArr)
                ListView1.Items.Add(HLine)
            Next
            ' Both filters are disabled in domain mode, so the full domain list built above stays
            ' as the available list.
            ddbDomains.Enabled = False
            ddbDevices.Enabled = False
        Else
            For Iw = 0 To MainForm.ListView1.Items.Count - 1
                ReDim HLineArr(1)
                HLineArr(0) = MainForm.ListView1.Items.Item(Iw).Text
                HLineArr(1) = MainForm.ListView1.Items.Item(Iw).SubItems.Item(1).Text
                HLine = New ListViewItem(HLineArr)
                ' Rows already selected in the main window start in the selected list, and the
                ' rest start as available.
                If Not MainForm.ListView1.Items.Item(Iw).Selected Then
                    ListView1.Items.Add(HLine)
                Else
                    ListView2.Items.Add(HLine)
                End If
            Next
        End If

        SearchParms = SearchStuff
        ShowDomainTypes()
        RefreshAllDevs()

        ' Button5 copies the chosen text into the condition line as it stands, and the parsers
        ' store it in op1, so these exact spellings are what a saved search carries.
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
        Whereopts.Text = Whereopts.Items(0)
        FillComboBox = New GetReportColumns

        Where1.Items.Clear()

        ' On failure Where1 may stay empty, and GetDropDownIndex then gives -1 for every column.
        If Not FillComboBox.GetColumnsFor(DetailedQuery.ToUpper) Then
            MsgBox("Unable To Get Report Fields for " & DetailedQuery)
        End If
    End Sub

    Private Sub fillcombobox_ShowData(ByVal valdata As Object) Handles FillComboBox.ShowData
        Me.Where1.Items.Add(valdata)
    End Sub

    ''' <summary>
    ''' Copies SelectedIndices into an array first, because removing items changes the live
    ''' collection. SelectedIndices is in ascending order, so walking the array from its end removes
    ''' higher rows first and leaves lower indices valid. A name already in ListView2 is not added
    ''' again, but it is still removed from ListView1, so moving never creates a duplicate.
    ''' </summary>
    Private Sub lvAddtoSelected()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim HLine As ListViewItem
        Dim HLineArr() As String
        Dim hb As Boolean
        Dim ind As Integer

        Dim x01 As Integer
        Dim x02 As Integer
        Dim xArr(ListView1.SelectedIndices.Count - 1) As Integer
        For x02 = 0 To ListView1.SelectedIndices.Count - 1
            x01 = ListView1.SelectedIndices(x02)
            xArr(x02) = x01
        Next

        For ind = xArr.Length - 1 To 0 Step -1
            hb = False
            For x02 = ListView2.Items.Count - 1 To 0 Step -1
                ' Guards against an index that no longer points inside ListView1.
                If xArr(ind) < ListView1.Items.Count Then
                    If ListView2.Items.Item(x02).Text = ListView1.Items.Item(xArr(ind)).Text Then
                        hb = True
                        Exit For
                    End If
                End If
                If hb Then Exit For
            Next
            If Not hb Then
                ReDim HLineArr(1)
                HLineArr(0) = ListView1.Items.Item(xArr(ind)).Text
                HLineArr(1) = ListView1.Items.Item(xArr(ind)).SubItems.Item(1).Text
                HLine = New ListViewItem(HLineArr)
                ListView2.Items.Add(HLine)
            End If
            ListView1.Items.Item(xArr(ind)).Remove()
        Next

    End Sub

    Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        lvAddtoSelected()
    End Sub

    ''' <summary>
    ''' Mirror of lvAddtoSelected: moves the selected rows of ListView2 back to ListView1, highest
    ''' index first, skipping names already present there.
    ''' </summary>
    Private Sub lvRemoveFromSelected()
        Dim xArr() As Integer
        Dim x01 As Integer
        Dim x02 As Integer
        Dim HLine As ListViewItem
        Dim HLineArr() As String
        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        ReDim xArr(ListView2.SelectedItems.Count - 1)
        x01 = 0
        Dim j As Integer
        Dim x3 As Integer
        For j = 0 To ListView2.SelectedIndices.Count - 1
            x3 = ListView2.SelectedIndices(j)
            xArr(j) = x3
        Next

        For x02 = xArr.Length - 1 To 0 Step -1
            Dim hb As Boolean = False
            For j = ListView1.Items.Count - 1 To 0 Step -1
                If xArr(x02) < ListView2.Items.Count Then
                    If ListView1.Items.Item(j).Text = ListView2.Items.Item(xArr(x02)).Text Then
                        hb = True
                        Exit For
                    End If
                End If
                If hb Then Exit For
            Next
            If Not hb Then
                ReDim HLineArr(1)
                HLineArr(0) = ListView2.Items.Item(xArr(x02)).Text
                HLineArr(1) = ListView2.Items.Item(xArr(x02)).SubItems.Item(1).Text
                HLine = New ListViewItem(HLineArr)
                ListView1.Items.Add(HLine)
            End If
            ListView2.Items.Item(xArr(x02)).Remove()
        Next
    End Sub

    Private Sub bRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemove.Click
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Moves every available row, last to first so that RemoveAt keeps the remaining indices valid;
    ''' a name already selected is dropped rather than added twice.
    ''' </summary>
    Private Sub bAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAddAll.Click
        Dim HLine As ListViewItem
        Dim HLineArr() As String
        Dim hb As Boolean
        Dim c As Integer
        Dim x As Integer
        For x = ListView1.Items.Count - 1 To 0 Step -1
            hb = False
            For c = 0 To ListView2.Items.Count - 1
                If ListView2.Items.Item(c).Text = ListView1.Items.Item(x).Text Then
                    hb = True
                    Exit For
                End If
                If hb Then Exit For
            Next
            If Not hb Then
                ReDim HLineArr(1)
                HLineArr(0) = ListView1.Items.Item(x).Text
                HLineArr(1) = ListView1.Items.Item(x).SubItems.Item(1).Text
                HLine = New ListViewItem(HLineArr)
                ListView2.Items.Add(HLine)
            End If
            ListView1.Items.RemoveAt(x)       'Remove the device that matches the name from the Available list
        Next
    End Sub

    ''' <summary>
    ''' Mirror of bAddAll_Click, returning every selected row to the available list without
    ''' duplicating names.
    ''' </summary>
    Private Sub bRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemoveAll.Click
        Dim HLine As ListViewItem
        Dim HLineArr() As String
        Dim hb As Boolean
        Dim c As Integer
        Dim x As Integer
        For x = ListView2.Items.Count - 1 To 0 Step -1
            hb = False
            For c = 0 To ListView1.Items.Count - 1
                If ListView2.Items.Item(x).Text = ListView1.Items.Item(c).Text Then
                    hb = True
                    Exit For
                End If
                If hb Then Exit For
            Next
            If Not hb Then
                ReDim HLineArr(1)
                HLineArr(0) = ListView2.Items.Item(x).Text
                HLineArr(1) = ListView2.Items.Item(x).SubItems.Item(1).Text
                HLine = New ListViewItem(HLineArr)
                ListView1.Items.Add(HLine)
            End If
            ListView2.Items.RemoveAt(x)
        Next
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        lvAddtoSelected()
    End Sub

    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        lvRemoveFromSelected()

    End Sub

    ''' <summary>
    ''' Clears the available list and rebuilds it from the current filters, then takes out names
    ''' already selected and updates the count. Several spellings are passed for one role, such as
    ''' "DC", "PDC" and "PrimaryDC", because GetFromList matches the type text exactly apart from
    ''' case.
    ''' </summary>
    Private Sub SelectionChanged()
        Dim I, j As Integer
        Dim adwk As ADDevClass
        Dim HLine As ListViewItem
        Dim HLineArr() As String
        ListView1.Items.Clear()
        If DoingDomains Then
            ' Only index 0 ("All") refills in domain mode; any other index leaves ListView1 empty
            ' after the Clear above.
            Select Case Me.ddbDomains.SelectedIndex
                Case 0       'All
                    Me.ListView1.Items.Clear()
                    For I = 0 To Win_WorkGroups.Count - 1
                        ReDim HLineArr(1)
                        HLineArr(0) = Win_WorkGroups.Item(I).Name
                        HLineArr(1) = "Workgroup"
                        HLine = New ListViewItem(HLineArr)
                        ListView1.Items.Add(HLine)
                    Next
                    For j = 0 To NT_DomainList.Count - 1
                        ReDim HLineArr(1)
                        HLineArr(0) = NT_DomainList.Item(j).Name
                        HLineArr(1) = "NT Domain"
                        HLine = New ListViewItem(HLineArr)
                        ListView1.Items.Add(HLine)
                    Next
                    adwk = New ADDevClass
                    For I = 0 To AD_DomainList.Count - 1
                        ReDim HLineArr(1)
                        HLineArr(0) = FixName(adwk.GetDomainFQDN((AD_DomainList(I).Name)))
                        HLineArr(1) = "AD"
                        HLine = New ListViewItem(HLineArr)
                        ListView1.Items.Add(HLine)
                    Next
                    If ddbDomains.Items.Count > 0 Then ddbDomains.Text = ddbDomains.Items(0)
            End Select

        Else
            Select Case ddbDevices.Text
                Case "All"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("PrimaryDC")
                    GetFromList("BackupDC")
                    GetFromList("Server")
                    GetFromList("WorkStation")
                    GetFromList("Windows")
                    GetFromList("NON WINDOWS")
                Case "All NT Type Devices"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("Server")
                    GetFromList("WorkStation")
                Case "Workstations"
                    GetFromList("Workstation")
                Case "Domain Controllers"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("PrimaryDC")
                    GetFromList("BackupDC")
                    GetFromList("BDC")
                Case "Backup Domain Controllers"
                    GetFromList("BDC")
                    GetFromList("BackupDC")
                Case "Non Domain Controllers"
                    GetFromList("Server")
                    GetFromList("Workstation")
                Case "All NT Devices"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("PrimaryDC")
                    GetFromList("BackupDC")
                    GetFromList("Server")
                    GetFromList("WorkStation")
                ' Both labels share this branch, and "NON NT based Windows Devices" is the text
                ' ShowDomainTypes adds to ddbDevices.
                Case "Non Windows Devices", "NON NT based Windows Devices"
                    GetFromList("NON WINDOWS")
                Case "Windows"
                    GetFromList("Windows")
                Case "Servers"
                    GetFromList("Server")
            End Select
        End If

        ' Exit For stops after the first matching copy, so each selected name removes one row
        ' here.
        For I = 0 To ListView2.Items.Count - 1
            For j = ListView1.Items.Count - 1 To 0 Step -1

                If ListView2.Items(I).Text = ListView1.Items(j).Text Then
                    ListView1.Items(j).Remove()
                    Exit For
                End If
            Next
        Next
        AllCount.Text = "Devices:" & ListView1.Items.Count.ToString
    End Sub

    ''' <summary>
    ''' Both filter boxes route to SelectionChanged, so changing either one rebuilds the available
    ''' list from scratch.
    ''' </summary>
    Private Sub ddbDevices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddbDevices.SelectedIndexChanged
        SelectionChanged()
    End Sub

    Private Sub ddbDevices_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ddbDevices.MouseUp
    End Sub

    Private Sub ddbDevices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.Click
    End Sub

    Private Sub ddbDevices_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.ContextMenuChanged
    End Sub

    Private Sub ddbDomains_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddbDomains.SelectedIndexChanged
        SelectionChanged()
    End Sub

    ''' <summary>
    ''' Closing here leaves SearchStuff, GlobalCollection and the saved checkbox setting unchanged.
    ''' </summary>
    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Requires search text. It waits while another part of the program holds GlobalInUse, showing
    ''' a GlInUse window and pumping messages, then takes the flag for itself. It parses the
    ''' condition lines, saves the checkbox flags, enqueues the selected names and publishes
    ''' SearchStuff. The flag is cleared on both the success path and the error path; the empty-text
    ''' check returns before the flag is taken.
    ''' </summary>
    Private Function GetGlobalSelectionsDev(ByVal TheRoutine As String) As Boolean
        Dim GlInUse As GlInUse
        Dim II As Integer
        Dim SearchParms As GLOBALS.SearchParameters
        If sfor.Text.Length = 0 Then
            MsgBox("Please enter search data")
            Return False
        End If
        If GlobalInUse Then
            GlInUse = New GlInUse
            GlInUse.Show()
        End If
        While GlobalInUse
            Application.DoEvents()
        End While
        ' When the flag was already clear on entry, GlInUse is still Nothing; reading Visible then
        ' throws, and the empty catch absorbs it.
        Try
            If GlInUse.Visible Then
                GlInUse.Close()
            End If
        Catch ex As Exception
        End Try
        GlobalInUse = True
        Dim sbits As Array
        Dim i As Integer
        Dim s As String
        Dim br As Integer
        Dim r_ind As Integer
        Dim andoror As Integer
        Dim inb As Integer
        Dim nwherec As String
        Dim whereb As String
        Dim whereq As String
        Dim colname As String
        Dim op1 As String
        Dim COrder As String
        Dim objOrder As String
        Dim SearchType As String
        Dim qtype As String
        Dim field1 As String
        Dim field2 As String

        Try
            ' Lines are joined with CRLF, so splitting on CR leaves a leading LF on every piece
            ' after the first, which the next step strips; a line looks like "AND 'Col' Equals
            ' 'x'".
            sbits = TextBox2.Text.Split(ControlChars.Cr)
            r_ind = 0
            SearchParms.QueryType = DetailedQuery

            For i = 0 To sbits.Length - 1
                If sbits(i).Length > 0 Then
                    s = sbits(i)
                    br = InStr(s, ControlChars.Lf)
                    If br > 0 Then
                        s = Mid(s, br + 1, s.Length)
                    End If
                    s = Trim(s)
                    inb = 0
                    andoror = 0
                    ' A line starting with "AND '" gives andoror 1, and one starting with "OR '"
                    ' gives 2; the first condition has no prefix and gets 0.
                    br = InStr(s.ToUpper, "AND '")
                    If br = 1 Then andoror = 1
                    br = InStr(s.ToUpper, "OR '")
                    If br = 1 Then andoror = 2

                    If andoror > 0 Then
                        ' Cuts the keyword off, keeping the text from the space before the
                        ' column's opening quote.
                        br = InStr(s, " '")
                        s = Mid(s, br, s.Length)
                    End If
                    If andoror > 0 And sbits.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Return False
                    End If
                    s = Trim(s)
                    ' The column runs from the first character through the second quote. Tracing
                    ' "'Name' Contains 'abc'": br is 6, colname is "'Name'" and s becomes
                    ' "Contains 'abc'". Then " '" is found at 9, so op1 is "Contains" and whereq
                    ' is "'abc'", which becomes field2 "abc". A first line with no second quote
                    ' leaves colname Nothing, and GetDropDownIndex then throws into the catch.
                    br = InStr(2, s, "'")
                    If br > 0 Then
                        colname = Mid(s, 1, br)
                        s = Mid(s, br + 1, s.Length)
                        s = Trim(s)
                    End If
                    ' Button5 always closes a line with " '...'", even when the data is empty;
                    ' "'Name' is blank ''" therefore still yields op1 "is blank" and an empty
                    ' field2.
                    br = InStr(2, s, " '")
                    If br > 0 Then
                        whereq = Mid(s, br, s.Length)
                        s = Mid(s, 1, br - 1)
                        s = Trim(s)
                        op1 = Trim(s)
                        whereq = Trim(whereq)
                        op1 = Trim(op1)
                        colname = Trim(colname)
                    End If
                    ' Options grows by one slot per non-empty line, so r_ind counts only real
                    ' conditions; with no conditions Options stays Nothing.
                    ReDim Preserve SearchParms.Options(r_ind)
                    With SearchParms.Options(r_ind)
                        .Field1 = GetDropDownIndex(colname)
                        .op1 = op1
                        ' Every quote is stripped, including any quote that the user typed inside
                        ' the value.
                        .field2 = whereq.Replace("'", "")
                        .andoroption = andoror
                    End With
                    ' Reset so that a later line missing a part does not reuse the previous line's
                    ' column, operator or value.
                    colname = String.Empty
                    op1 = String.Empty
                    whereq = String.Empty
                    r_ind = r_ind + 1
                End If
            Next
            ' Builds the same five-digit flag string that Load reads back; with every box checked
            ' except cbcs, it is "10111".
            Dim settings As Object
            settings = String.Empty
            If cbchild.Checked Then
                settings &= "1"
            Else
                settings &= "0"
            End If
            If cbcs.Checked Then
                settings &= "1"
            Else
                settings &= "0"
            End If
            If cbk.Checked Then
                settings &= "1"
            Else
                settings &= "0"
            End If
            If cbv.Checked Then
                settings &= "1"
            Else
                settings &= "0"
            End If
            If cbd.Checked Then
                settings &= "1"
            Else
                settings &= "0"
            End If
            SetRegValue(AppRegParmPath, "RegSearchDef", settings)
            ' The three slots hold the flag string, the registry path from Label7 and the search
            ' text, in that order.
            ReDim SearchParms.OtherParameters(2)
            SearchParms.OtherParameters(0) = settings
            SearchParms.OtherParameters(1) = Label7.Text
            SearchParms.OtherParameters(2) = sfor.Text
            ' The selected names go onto the shared GlobalCollection queue in list order, only once
            ' every line has parsed.
            For II = 0 To ListView2.Items.Count - 1
                If DoingDomains Then
                    GlobalCollection.Enqueue(ListView2.Items.Item(II).Text)
                Else
                    GlobalCollection.Enqueue(ListView2.Items.Item(II).Text)
                End If
            Next
            ' The parameters are published before the flag is released, so any code waiting on
            ' GlobalInUse sees the complete SearchStuff.
            SearchStuff = SearchParms
            GlobalInUse = False
            Return True
        Catch ex As Exception
            MsgBox("Error in Where Statement ")
            GlobalInUse = False
            Return False
        End Try

    End Function

    ''' <summary>
    ''' At least one selected name is required; DialogResult is set only when parsing succeeds, so a
    ''' bad condition keeps the form open for editing.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click
        If ListView2.Items.Count = 0 Then
            MsgBox("No devices selected.  Click Cancel or modify your search criterea")
        Else
            If GetGlobalSelectionsDev(DetailedQuery) Then DialogResult = DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Saves the current search as a favorite: it parses the conditions without touching the shared
    ''' state, then asks frmAddFavs for a name under a Favorites path. It splits that path into a
    ''' folder and a name and passes both, with the selected names, to SaveFavorites.
    ''' </summary>
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        Dim LBfave As New LBFavs
        Dim SearchParms As New GLOBALS.SearchParameters
        Dim s As String
        Dim SParms As GLOBALS.SearchParameters
        SParms = GetSearchParms2()
        ' GetSearchParms2 returns a default structure after a parse error, and its OtherParameters
        ' is then Nothing.
        If SParms.OtherParameters Is Nothing Then Exit Sub
        If ListView2.Items.Count = 0 Then Exit Sub
        Dim fd As Integer
        Dim Ilist() As String
        Dim fcontext As String
        Dim ff As frmAddFavs
        Dim qq As Boolean = False
        ' A favorite needs a path below a hive (it must contain "\"), some search text and at
        ' least one of cbv, cbk and cbd checked.
        If (Label7.Text Is Nothing) Or Label7.Text.Length = 0 Then qq = True
        If InStr(Label7.Text, "\") = 0 Then qq = True
        If (sfor.Text Is Nothing) Or sfor.Text.Length = 0 Then qq = True
        If (Not cbv.Checked) And (Not cbk.Checked) And (Not cbd.Checked) Then qq = True
        If qq Then
            MsgBox("You must enter all required parameters before saving a favorite")
            Exit Sub
        End If
        Dim gdc As String = GLOBALS.DetailedQuery
        ff = New frmAddFavs
        ff.DefaultContainer = gdc
        If ff.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        ' After the dialog returns OK, the chosen path is read from the shared SaveFaveName.
        Dim ssave As String = SaveFaveName
        If ssave Is Nothing Then Exit Sub
        If ssave.Length = 0 Then Exit Sub
        fcontext = String.Empty
        Dim rarr() As String
        rarr = ssave.Split("\")
        ' The path must contain "\Favorites"; fd + 11 skips that text and the backslash after it.
        ' For "Root\Favorites\Work\MyFav", fd is 5, the remainder is "Work\MyFav", and removing
        ' the last name and its separator leaves the folder "Work".
        fd = InStr(ssave.ToUpper, "\FAVORITES")
        If fd = 0 Then
            MsgBox("Error saving favorites.  Invalid path!")
            Exit Sub
        Else
            fcontext = ssave
            fcontext = Mid(fcontext, fd + 11, fcontext.Length)
            ' A name straight under Favorites, with no folder between, is saved in Favorites itself.
            If fcontext.ToUpper <> rarr(rarr.Length - 1).ToUpper Then
                ' The remainder's length minus the name and one separator gives the folder part:
                ' 10 - (5 + 1) = 4 characters, "Work".
                fcontext = Mid(fcontext, 1, fcontext.Length - (rarr(rarr.Length - 1).Length + 1))
            Else
                fcontext = DefDir & "Favorites"
            End If
            ' Only the final segment is kept as the favorite's name.
            ssave = rarr(rarr.Length - 1)
        End If
        ' Collects the selected names in list order; the earlier check guarantees at least one.
        ReDim Ilist(Me.ListView2.Items.Count - 1)
        For fd = 0 To ListView2.Items.Count - 1
            Ilist(fd) = ListView2.Items(fd).Text
        Next
        If Not LBfave.SaveFavorites(GLOBALS.DetailedQuery, Ilist, SParms, ssave, SParms.OtherParameters, fcontext) Then
            MsgBox("Save Favorites Failed")
        End If
    End Sub

    ''' <summary>
    ''' Same line parsing as GetGlobalSelectionsDev, without waiting on GlobalInUse, checking the
    ''' search text, writing the registry or enqueuing names. On any exception it shows a message
    ''' and returns a default SearchParameters.
    ''' </summary>
    Private Function GetSearchParms2() As GLOBALS.SearchParameters
        Dim sbits As Array
        Dim i As Integer
        Dim s As String
        Dim br As Integer
        Dim r_ind As Integer
        Dim andoror As Integer
        Dim inb As Integer
        Dim nwherec As String
        Dim whereb As String
        Dim whereq As String
        Dim colname As String
        Dim op1 As String
        Dim COrder As String
        Dim objOrder As String
        Dim SearchType As String
        Dim qtype As String
        Dim field1 As String
        Dim field2 As String
        Dim SParms As GLOBALS.SearchParameters
        Dim OtherParams As Object
        Try
            sbits = TextBox2.Text.Split(ControlChars.Cr)
            r_ind = 0
            For i = 0 To sbits.Length - 1
                If sbits(i).Length > 0 Then
                    s = sbits(i)
                    br = InStr(s, ControlChars.Lf)
                    If br > 0 Then
                        s = Mid(s, br + 1, s.Length)
                    End If
                    s = Trim(s)
                    inb = 0
                    andoror = 0
                    br = InStr(s.ToUpper, "AND '")
                    If br = 1 Then andoror = 1
                    br = InStr(s.ToUpper, "OR '")
                    If br = 1 Then andoror = 2
                    If andoror > 0 Then
                        br = InStr(s, " '")
                        s = Mid(s, br, s.Length)
                    End If
                    If andoror > 0 And sbits.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Function
                    End If
                    s = Trim(s)
                    br = InStr(2, s, "'")
                    If br > 0 Then
                        colname = Mid(s, 1, br)
                        s = Mid(s, br + 1, s.Length)
                        s = Trim(s)
                    End If
                    br = InStr(2, s, " '")
                    If br > 0 Then
                        whereq = Mid(s, br, s.Length)
                        s = Mid(s, 1, br - 1)
                        s = Trim(s)
                        op1 = Trim(s)
                        whereq = Trim(whereq)
                        op1 = Trim(op1)
                        colname = Trim(colname)
                    End If
                    ReDim Preserve SParms.Options(r_ind)
                    With SParms.Options(r_ind)
                        .Field1 = GetDropDownIndex(colname)
                        .op1 = op1
                        .field2 = whereq.Replace("'", "")
                        .andoroption = andoror
                    End With

                    colname = String.Empty
                    op1 = String.Empty
                    whereq = String.Empty
                    r_ind = r_ind + 1
                End If
            Next
            OtherParams = String.Empty
            If cbchild.Checked Then
                OtherParams &= "1"
            Else
                OtherParams &= "0"
            End If
            If cbcs.Checked Then
                OtherParams &= "1"
            Else
                OtherParams &= "0"
            End If
            If cbk.Checked Then
                OtherParams &= "1"
            Else
                OtherParams &= "0"
            End If
            If cbv.Checked Then
                OtherParams &= "1"
            Else
                OtherParams &= "0"
            End If
            If cbd.Checked Then
                OtherParams &= "1"
            Else
                OtherParams &= "0"
            End If
            ReDim SParms.OtherParameters(2)
            SParms.OtherParameters(0) = OtherParams
            SParms.OtherParameters(1) = Label7.Text
            SParms.OtherParameters(2) = sfor.Text
            Return SParms
        Catch ex As Exception
            MsgBox("Error in Where Statement ")
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Strips quotes and returns the first Where1 position whose text matches regardless of case;
    ''' "'name'" matches an item "NAME". It returns -1 when no item matches, including when Where1
    ''' is empty.
    ''' </summary>
    Private Function GetDropDownIndex(ByVal vname As String) As Integer
        Dim I As Integer
        Dim col As String = vname.Replace("'", "")
        For I = 0 To Where1.Items.Count - 1
            Dim s As String = Where1.Items(I)
            If s.ToUpper = col.ToUpper Then
                Return I
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Appends one condition line "'column' operator 'data'". Once rband is visible, which is from
    ''' the second condition on, the line is prefixed with AND or OR; for example "OR 'Size' is
    ''' greater than '10'". After the first line the radio buttons appear with OR checked, and
    ''' WhereData is cleared for the next entry.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim wstring As String
        wstring = "'" & Where1.Text & "' " & Whereopts.Text & " '" & WhereData.Text & "'"
        If rband.Visible Then
            If rband.Checked Then
                wstring = "AND " & wstring
            Else
                wstring = "OR " & wstring
            End If
        End If
        If TextBox2.Text.Length > 0 Then
            ' CRLF is the separator the parsers split on, so lines must be joined this way.
            TextBox2.Text = TextBox2.Text & vbCrLf & wstring
        Else
            TextBox2.Text = wstring
        End If
        If Not rband.Visible Then
            If TextBox2.Text.Length > 0 Then
                rband.Visible = True
                rbor.Visible = True
                rbor.Checked = True
            End If
        End If
        WhereData.Text = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Clearing the text and hiding the radio buttons means the next condition is added without
        ' an AND or OR prefix, as the parsers expect for the first line.
        TextBox2.Text = ""
        rband.Visible = False
        rbor.Visible = False
    End Sub

    Private Sub fqtab1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fqtab1.Click

    End Sub

    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click
        ' Opens the "RegSearch.htm" topic in Helpfile.
        Help.ShowHelp(Me, Helpfile, "RegSearch.htm")
    End Sub
End Class
