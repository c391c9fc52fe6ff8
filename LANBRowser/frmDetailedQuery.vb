' Lets the user pick which devices or domains a detailed query runs against and build a where
' clause for it. FrmInit fills the left list (ListView1) with candidates and the right list
' (ListView2) with chosen names. Candidates come either from the main form's device list or from
' the workgroup, NT and AD domain lists, depending on the query kind held in DetailedQuery. The
' add and remove buttons and double-clicks move names between the two lists so that a name sits in
' only one of them. Button5 appends "'field' op 'data'" lines to TextBox2. OK parses those lines
' into a SearchParameters stored in SearchStuff, queues every chosen name in GlobalCollection and
' closes with DialogResult.OK; the favorites button parses the same text and saves it with the
' chosen names instead.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Security.Principal
Imports System.Runtime.InteropServices

Public Class frmDetailedQuery
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set to True by FrmInit.
    ''' </summary>
    Dim Initialized As Boolean = False
    ''' <summary>
    ''' Receives the shared SearchStuff at init; the two parsing routines declare a local of the
    ''' same name, so they never write to this field.
    ''' </summary>
    Dim SearchParms As SearchParameters
    Dim SelDeviceList As New Queue
    ''' <summary>
    ''' When True, ListView1 lists workgroups and domains instead of devices, and GetFromList adds
    ''' nothing.
    ''' </summary>
    Dim DoingDomains As Boolean = False
    ''' <summary>
    ''' Query class chosen in ShowDomainTypes: 0 for general queries, 1 for local user and group
    ''' queries, 2 for domain user and group queries; it decides which device filters ddbDevices
    ''' offers.
    ''' </summary>
    Dim qtype As Integer = 0
    ''' <summary>
    ''' Set by GetGlobalSelectionsDev and GetSearchParms2 when parsing the where text threw; bnOk
    ''' and bnFav check it and stop.
    ''' </summary>
    Dim WhereFailed As Boolean = False

    ''' <summary>
    ''' Declared WithEvents so that the ShowData events it raises reach fillcombobox_ShowData, which
    ''' fills the Where1 field list.
    ''' </summary>
    Public WithEvents FillComboBox As GetReportColumns
    ''' <summary>
    ''' InitializeComponent must run before FrmInit, because FrmInit reads and fills the designer's
    ''' controls; the caption is the current query name.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        Me.Text = DetailedQuery
        FrmInit()
    End Sub


    ''' <summary>
    ''' Sets the caption again from DetailedQuery when the form loads, so it reflects the query name
    ''' at that point.
    ''' </summary>
    Private Sub frmDetailedQuery_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = DetailedQuery
    End Sub
    ''' <summary>
    ''' Fills the domain combo with "All" followed by workgroups, NT domains and AD domains, in that
    ''' order, so index 0 always means "All". It then fills the device filter according to qtype.
    ''' For qtype 0 the filter offers All, Workstations, Domain Controllers, Servers and Windows.
    ''' For 1 it offers Workstations, Non Domain Controllers, Servers, NON Windows and Windows. For
    ''' 2 it offers Domain Controllers, Non Domain Controllers, NON Windows and Windows.
    ''' </summary>
    Private Sub ShowDomainTypes()
        ddbDomains.Items.Clear()
        ddbDevices.Items.Clear()
        ddbDomains.Items.Add("All")
        Dim I As Integer
        For I = 0 To Win_WorkGroups.Count - 1
            ddbDomains.Items.Add(Win_WorkGroups.Item(I).Name)
        Next
        For I = 0 To NT_DomainList.Count - 1
            ddbDomains.Items.Add(NT_DomainList.Item(I).Name)
        Next

        Dim ADevice As New ADDevClass
        For I = 0 To AD_DomainList.Count - 1
            ' AD names pass through GetDomainFQDN and then FixName here and in every list below,
            ' so the same domain shows the same text in the combo and in ListView1.
            ddbDomains.Items.Add(FixName(ADevice.GetDomainFQDN(AD_DomainList.Item(I).Name)))
        Next
        ' "All" was just added, so the combo always starts on its first entry.
        If ddbDomains.Items.Count > 0 Then
            ddbDomains.Text = ddbDomains.Items(0)
        End If

        ' For these four query names this overrides the DoingDomains value FrmInit set. Any other
        ' name keeps qtype at 0 and leaves DoingDomains as it was.
        Select Case DetailedQuery.ToUpper()

            Case "LOCALGROUPS", "LOCAL USERS"
                DoingDomains = False
                qtype = 1
            Case "DOMAIN GROUPS", "DOMAIN USERS"
                DoingDomains = True
                qtype = 2
            Case Else
        End Select
        ddbDevices.Items.Clear()
        ' Only general queries (qtype 0) get an "All" device filter.
        If qtype = 0 Then
            ddbDevices.Items.Add("All")
        End If

        If qtype <> 2 Then
            ddbDevices.Items.Add("Workstations")
        End If


        If qtype <> 1 Then
            ddbDevices.Items.Add("Domain Controllers")
        End If

        If qtype > 0 Then ddbDevices.Items.Add("Non Domain Controllers")
        If qtype <> 2 Then ddbDevices.Items.Add("Servers")
        If qtype > 0 Then
            ddbDevices.Items.Add("NON Windows")
        End If
        ddbDevices.Items.Add("Windows")
        ' Every qtype adds at least "Windows", so item 0 always exists.
        ddbDevices.Text = ddbDevices.Items(0)
    End Sub

    ''' <summary>
    ''' Rebuilds ListView1 from the current combos. In domain mode with "All" selected, it lists
    ''' workgroups and NT domains (unless the query name contains "TERMINAL") and then AD domains.
    ''' Any other domain index leaves ListView1 empty. In device mode it maps the device filter text
    ''' to one or more type names for GetFromList. Finally it drops candidates already chosen in
    ''' ListView2.
    ''' </summary>
    Private Sub RefreshAllDevs()
        Dim i As Integer
        Dim J As Integer
        Dim Thedev As String
        ListView1.Items.Clear()
        If DoingDomains Then
            Dim I_2 As Integer = ddbDomains.SelectedIndex
            Select Case I_2
                Case 0 'All
                    ListView1.Items.Clear()
                    ' InStr returns 0 when "TERMINAL" is absent, so terminal services queries list
                    ' only AD domains.
                    If InStr(DetailedQuery.ToUpper(), "TERMINAL") = 0 Then
                        For i = 0 To Win_WorkGroups.Count - 1
                            Dim item(1) As String
                            Dim listitem As ListViewItem
                            item(0) = Win_WorkGroups.Item(i).Name
                            item(1) = "Workgroup"
                            listitem = New ListViewItem(item)
                            ListView1.Items.Add(listitem)
                        Next
                        For i = 0 To NT_DomainList.Count - 1
                            Dim item(1) As String
                            Dim listitem As ListViewItem
                            item(0) = NT_DomainList.Item(i).Name
                            item(1) = "NT Domain"
                            listitem = New ListViewItem(item)
                            ListView1.Items.Add(listitem)
                        Next
                    End If
                    Dim ADevice As New ADDevClass
                    For i = 0 To AD_DomainList.Count - 1
                        Dim item(1) As String
                        Dim listitem As ListViewItem
                        item(0) = FixName(ADevice.GetDomainFQDN(AD_DomainList.Item(i).Name))
                        item(1) = "AD"
                        listitem = New ListViewItem(item)
                        ListView1.Items.Add(listitem)
                    Next
                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = ddbDomains.Items(0)
                    End If
                    GoTo FinishOff
                Case Else
            End Select

        Else
            ' Type names passed to GetFromList are compared case-insensitively, so "Workstation"
            ' and "WORKSTATION" select the same rows.
            Thedev = ddbDevices.Text
            Select Case Thedev
                Case "All"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("SERVER")
                    GetFromList("Workstation")
                    GetFromList("Windows")
                    GetFromList("NON WINDOWS")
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
                Case "NON Windows"
                    GetFromList("NON WINDOWS")
                Case "Windows Devices"
                    GetFromList("WINDOWS")
                Case "Servers"
                    GetFromList("SERVER")
            End Select
        End If
' Domain mode jumps here past the device branch, so both modes share the duplicate removal.
FinishOff:
        For i = 0 To ListView2.Items.Count - 1
            ' Walks ListView1 backwards so that RemoveAt does not shift rows not yet checked, and
            ' it keeps going after a match. For example, if ListView2 holds "SRV1" and ListView1
            ' holds "SRV1" at rows 2 and 5, row 5 and then row 2 are removed.
            For j = ListView1.Items.Count - 1 To 0 Step -1
                If ListView1.Items.Item(j).Text = ListView2.Items.Item(i).Text Then
                    ListView1.Items.RemoveAt(j)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Copies from the main form's device list every row whose column 1 (type) equals S, ignoring
    ''' case. When a specific domain is selected, the row's column 2 must also equal that domain's
    ''' text; with "All" selected, any domain passes. Each match is added to ListView1 as name plus
    ''' type. It does nothing when the main list is empty or in domain mode, and it does not check
    ''' for duplicates; the callers' final pass removes only names already in ListView2.
    ''' </summary>
    Private Sub GetFromList(ByVal S As String)
        Dim j As Integer
        Dim bUseProg As Boolean
        If LANBMain.MainForm.ListView1.Items.Count = 0 Then Exit Sub
        ' The progress bar is used only for lists of more than 200 rows; its Maximum is the row
        ' count and its Value is the current row index.
        If LANBMain.MainForm.ListView1.Items.Count > 200 Then bUseProg = True

        If bUseProg = True Then
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = LANBMain.MainForm.ListView1.Items.Count
            ProgressBar1.Visible = True
        End If
        ' Saves the combos' enabled states and restores exactly those afterwards, so combos that
        ' FrmInit disabled stay disabled.
        Dim devEnabled As Boolean = ddbDevices.Enabled
        Dim domEnabled As Boolean = ddbDomains.Enabled
        ddbDevices.Enabled = False
        ddbDomains.Enabled = False
        For j = 0 To LANBMain.MainForm.ListView1.Items.Count - 1
            If bUseProg = True Then ProgressBar1.Value = j
            ' DoEvents lets other handlers run in the middle of the scan; the filter combos stay
            ' disabled until it ends.
            LANBMain.DoEvents()
            ' For example, a row typed "Server" matches S = "SERVER", and with the domain combo on
            ' "All" it is added whatever its column 2 holds.
            If LANBMain.MainForm.ListView1.Items.Item(j).SubItems(1).Text.ToUpper = S.ToUpper Then
                If DoingDomains = False Then
                    If LANBMain.MainForm.ListView1.Items.Item(j).SubItems(2).Text.ToUpper = ddbDomains.Text.ToUpper Or ddbDomains.Text.ToUpper = "ALL" Then
                        Dim item(1) As String
                        Dim listitem As ListViewItem
                        item(0) = LANBMain.MainForm.ListView1.Items.Item(j).Text
                        item(1) = LANBMain.MainForm.ListView1.Items.Item(j).SubItems(1).Text
                        listitem = New ListViewItem(item)
                        ListView1.Items.Add(listitem)
                    End If
                End If
            End If
        Next
        ddbDevices.Enabled = devEnabled
        ddbDomains.Enabled = domEnabled
        If bUseProg = True Then
            ProgressBar1.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Prepares the form for the query named in DetailedQuery. Domain user, domain group and
    ''' terminal services queries start in domain mode, with both combos disabled. Other queries
    ''' copy the main device list: rows selected on the main form go straight to ListView2 as
    ''' preselected targets, and the rest go to ListView1. ShowDomainTypes may then change
    ''' DoingDomains and qtype, and RefreshAllDevs rebuilds ListView1 from the combos.
    ''' </summary>
    Private Sub FrmInit()
        Initialized = True
        ListView1.Items.Clear()
        ListView2.Items.Clear()
        Select Case DetailedQuery.ToUpper()
            Case "DOMAIN USERS", "DOMAIN GROUPS", "TERMINALSERVICES"
                DoingDomains = True
            Case Else
                DoingDomains = False
        End Select

        Dim I As Integer
        If DoingDomains Then
            ListView1.Items.Clear()
            For I = 0 To Win_WorkGroups.Count - 1
                Dim item(1) As String
                Dim listitem As ListViewItem
                item(0) = Win_WorkGroups.Item(I).Name
                item(1) = "Workgroup"
                listitem = New ListViewItem(item)
                ListView1.Items.Add(listitem)
            Next
            For I = 0 To NT_DomainList.Count - 1
                Dim item(1) As String
                Dim listitem As ListViewItem
                item(0) = NT_DomainList.Item(I).Name
                item(1) = "NT Domain"
                listitem = New ListViewItem(item)
                ListView1.Items.Add(listitem)
            Next

            Dim ADevice As New ADDevClass
            For I = 0 To AD_DomainList.Count - 1
                Dim item(1) As String
                Dim listitem As ListViewItem
                item(0) = FixName(ADevice.GetDomainFQDN(AD_DomainList.Item(I).Name))
                item(1) = "AD"
                listitem = New ListViewItem(item)
                ListView1.Items.Add(listitem)
            Next
            ddbDomains.Enabled = False
            ddbDevices.Enabled = False
        Else
            For I = 0 To LANBMain.MainForm.ListView1.Items.Count - 1
                Dim item(1) As String
                Dim listitem As ListViewItem
                item(0) = LANBMain.MainForm.ListView1.Items.Item(I).Text
                item(1) = LANBMain.MainForm.ListView1.Items.Item(I).SubItems(1).Text
                listitem = New ListViewItem(item)
                ' The main form's selection decides the initial targets: selected rows go to the
                ' chosen list, all others to the candidates.
                If LANBMain.MainForm.ListView1.Items.Item(I).Selected = False Then

                    ListView1.Items.Add(listitem)
                Else
                    ListView2.Items.Add(listitem)
                End If
            Next
        End If
        SearchParms = SearchStuff
        ShowDomainTypes()
        ' RefreshAllDevs clears and refills ListView1, so what survives from the loop above is the
        ' ListView2 content, which RefreshAllDevs then removes from the candidates.
        RefreshAllDevs()
        ' The texts below are written as they stand into each where line by Button5, and the
        ' parser hands them back unchanged as op1, so their spelling is part of the stored query.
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
        ' The field list is rebuilt for this query; Where1 is cleared before GetColumnsFor so only
        ' this query's columns appear.
        FillComboBox = New GetReportColumns
        Where1.Items.Clear()
        ' If the columns cannot be fetched, Where1 stays empty, and every field in the where text
        ' will then map to index -1.
        If FillComboBox.GetColumnsFor(DetailedQuery.ToUpper()) = False Then
            MsgBox("Unable To Get Report Fields for " & DetailedQuery)
        End If
    End Sub

    ''' <summary>
    ''' Appends each column name as it arrives, so arrival order fixes the index that
    ''' GetDropDownIndex stores as Field1.
    ''' </summary>
    Private Sub fillcombobox_ShowData(ByVal valdata As Object) Handles FillComboBox.ShowData
        Where1.Items.Add(valdata)
    End Sub

    ''' <summary>
    ''' Moves the selected candidates to the chosen list. The selected indices are first copied into
    ''' an array, because removing rows changes SelectedIndices. The array is then processed from
    ''' its last entry to its first. For example, selected rows 1 and 3 give {1, 3}; row 3 is
    ''' handled first, so removing it leaves row 1 in place. Any exception ends the move silently,
    ''' leaving the rows moved so far.
    ''' </summary>
    Private Sub lvAddtoSelected()
        Dim n As Integer
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim If1
        Dim I As Integer = 0
        Try
            Dim sel(ListView1.SelectedIndices.Count - 1) As Integer
            Dim X As Integer
            For Each If1 In ListView1.SelectedIndices
                sel(I) = If1
                I = I + 1
            Next
            For i = sel.Length - 1 To 0 Step -1
                Dim itemfound As Boolean = False

                'See if the selectd item is already there
                For n = ListView2.Items.Count - 1 To 0 Step -1
                    ' The bounds check guards the lookup when a stored index no longer fits the
                    ' shrinking list.
                    x = sel(i)
                    If x < ListView1.Items.Count Then
                        If ListView2.Items.Item(n).Text = ListView1.Items.Item(sel(i)).Text Then
                            itemfound = True
                            Exit For
                        End If
                    End If

                    If itemfound Then
                        Exit For
                    End If
                Next
                ' A name already in ListView2 is not added again, but the candidate is still
                ' removed below, so a duplicate collapses into one chosen entry.
                If itemfound Then
                Else
                    Dim item(1) As String
                    Dim listitem As ListViewItem
                    x = sel(i)

                    item(0) = ListView1.Items.Item(sel(i)).Text
                    item(1) = ListView1.Items.Item(sel(i)).SubItems(1).Text()
                    listitem = New ListViewItem(item)
                    ListView2.Items.Add(listitem)
                End If
                ListView1.Items.Item(sel(i)).Remove()
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        lvAddtoSelected()
    End Sub

    ''' <summary>
    ''' Mirror of lvAddtoSelected: moves the selected chosen rows back to the candidates, skipping
    ''' names already there. The stored indices are handled from last to first so that removals do
    ''' not shift the ones still to come, and errors end the loop silently.
    ''' </summary>
    Private Sub lvRemoveFromSelected()
        Dim l As Integer
        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        Dim If1
        Dim I As Integer = 0
        Try
            Dim sel(ListView2.SelectedItems.Count - 1) As Integer
            For Each If1 In ListView2.SelectedIndices
                sel(I) = If1
                I = I + 1
            Next
            Dim X As Integer
            For i = sel.Length - 1 To 0 Step -1
                Dim itemfound As Boolean = False

                'See if the selectd item is already there
                For l = ListView1.Items.Count - 1 To 0 Step -1
                    x = sel(i)
                    If x < ListView2.Items.Count Then
                        If ListView1.Items.Item(l).Text = ListView2.Items.Item(sel(i)).Text Then
                            itemfound = True
                            Exit For
                        End If
                    End If

                    If itemfound Then
                        Exit For
                    End If
                Next
                If itemfound Then
                Else
                    Dim item(1) As String
                    Dim listitem As ListViewItem
                    item(0) = ListView2.Items.Item(sel(i)).Text
                    item(1) = ListView2.Items.Item(sel(i)).SubItems(1).Text()
                    listitem = New ListViewItem(item)
                    ListView1.Items.Add(listitem)
                End If
                ListView2.Items.Item(sel(i)).Remove()
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub bRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemove.Click
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Moves every candidate to the chosen list, walking backwards so RemoveAt keeps the remaining
    ''' indices valid. Names already chosen are not added twice, and ListView1 always ends empty.
    ''' </summary>
    Private Sub bAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAddAll.Click
        Dim itemfound As Boolean
        Dim I As Integer
        Dim J As Integer
        For J = ListView1.Items.Count - 1 To 0 Step -1
            itemfound = False
            For I = 0 To ListView2.Items.Count - 1
                If ListView2.Items.Item(I).Text = ListView1.Items.Item(J).Text Then
                    itemfound = True
                    Exit For
                End If
                If itemfound Then
                    Exit For
                End If
            Next
            If itemfound Then
            Else
                Dim item(1) As String
                Dim listitem As ListViewItem
                item(0) = ListView1.Items.Item(j).Text
                item(1) = ListView1.Items.Item(j).SubItems(1).Text()
                listitem = New ListViewItem(item)
                ListView2.Items.Add(listitem)
            End If
            ListView1.Items.RemoveAt(J)
        Next
    End Sub

    ''' <summary>
    ''' Moves every chosen name back to the candidates, backwards for the same reason, skipping
    ''' names ListView1 already has; ListView2 always ends empty.
    ''' </summary>
    Private Sub bRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemoveAll.Click
        Dim itemfound As Boolean
        Dim I As Integer
        Dim J As Integer
        For J = ListView2.Items.Count - 1 To 0 Step -1
            itemfound = False
            For I = 0 To ListView1.Items.Count - 1
                If ListView2.Items.Item(J).Text = ListView1.Items.Item(I).Text Then
                    itemfound = True
                    Exit For
                End If
                If itemfound Then
                    Exit For
                End If
            Next
            If itemfound Then
            Else
                Dim item(1) As String
                Dim listitem As ListViewItem
                item(0) = ListView2.Items.Item(J).Text
                item(1) = ListView2.Items.Item(J).SubItems(1).Text()
                listitem = New ListViewItem(item)
                ListView1.Items.Add(listitem)
            End If
            ListView2.Items.RemoveAt(J)
        Next
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Double-clicking a candidate moves the selected candidates, the same as the add button.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        lvAddtoSelected()
    End Sub

    ''' <summary>
    ''' Double-clicking a chosen entry moves the selected entries back, the same as the remove
    ''' button.
    ''' </summary>
    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Runs when either combo changes and rebuilds ListView1 like RefreshAllDevs, with these
    ''' differences. It lists workgroups and NT domains for every domain-mode query. It also accepts
    ''' the type names PrimaryDC and BackupDC. It updates the AllCount label. Its duplicate pass
    ''' removes only the first matching candidate for each chosen name, scanning from the end.
    ''' </summary>
    Private Sub SelectionChanged()
        Dim I As Integer
        Dim J As Integer
        ListView1.Items.Clear()
        If DoingDomains Then
            Dim I_2 As Integer = ddbDomains.SelectedIndex
            Select Case I_2
                Case 0 'All
                    ListView1.Items.Clear()
                    For I = 0 To Win_WorkGroups.Count - 1
                        Dim item(1) As String
                        Dim listitem As ListViewItem
                        item(0) = Win_WorkGroups.Item(I).Name
                        item(1) = "Workgroup"
                        listitem = New ListViewItem(item)
                        ListView1.Items.Add(listitem)
                    Next
                    For I = 0 To NT_DomainList.Count - 1
                        Dim item(1) As String
                        Dim listitem As ListViewItem
                        item(0) = NT_DomainList.Item(I).Name
                        item(1) = "NT Domain"
                        listitem = New ListViewItem(item)
                        ListView1.Items.Add(listitem)
                    Next
                    Dim ADevice As New ADDevClass
                    For I = 0 To AD_DomainList.Count - 1
                        Dim item(1) As String
                        Dim listitem As ListViewItem
                        item(0) = FixName(ADevice.GetDomainFQDN(AD_DomainList.Item(I).Name))
                        item(1) = "AD"
                        listitem = New ListViewItem(item)
                        ListView1.Items.Add(listitem)
                    Next
                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = ddbDomains.Items(0)
                    End If
                Case Else
            End Select
            ' Domain mode skips the device branch and goes straight to the shared duplicate
            ' removal.
            GoTo FinishOff

        Else
            Dim Thedev As String
            Thedev = ddbDevices.Text
            Select Case Thedev
                ' Each GetFromList call appends to ListView1, so several calls build the union of
                ' those types.
                Case "All"
                    GetFromList("DC")
                    GetFromList("PRIMARYDC")
                    GetFromList("BACKUPDC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("Server")
                    GetFromList("WorkStation")
                    GetFromList("NON WIndows")
                    GetFromList("Windows")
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
                Case "NON Windows"
                    GetFromList("NON Windows")
                Case "Servers"
                    GetFromList("Server")
                Case "Windows"
                    GetFromList("Windows")
            End Select
        End If
FinishOff:
        ' For each chosen name, the backward scan removes the last matching candidate and then
        ' stops. For example, with "PC7" at candidate rows 0 and 4, only row 4 is removed.
        For J = 0 To ListView2.Items.Count - 1
            For I = ListView1.Items.Count - 1 To 0 Step -1
                If (ListView2.Items.Item(J).Text = ListView1.Items.Item(I).Text) Then
                    ListView1.Items.Item(I).Remove()
                    Exit For
                End If
            Next
        Next
        ' Reports how many candidates remain after the chosen names were removed.
        AllCount.Text = "Devices:" & ListView1.Items.Count.ToString

    End Sub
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

    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Waits until no other code holds the shared GlobalInUse flag, showing the GlInUse form and
    ''' pumping messages meanwhile. It then takes the flag and parses the where text into a new
    ''' SearchParameters. It queues every chosen name in GlobalCollection and stores the result in
    ''' SearchStuff. The flag is released on both the success and the failure path. TheRoutine is
    ''' not read.
    ''' </summary>
    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)
        Dim GlInUseForm As GlInUse = Nothing
        If GlobalInUse = True Then
            GlInUseForm = New GlInUse()
            GlInUseForm.Show()
        End If
        While GlobalInUse = True
            Application.DoEvents()
        End While
        ' GlInUseForm is still Nothing when no wait took place; the empty Catch absorbs what the
        ' Visible check throws then.
        Try
            If GlInUseForm.Visible = True Then
                GlInUseForm.Close()
            End If
        Catch ex As Exception

        End Try
        Dim I As Integer
        ' Claims the shared flag before touching GlobalCollection and SearchStuff, so other code
        ' using the same flag waits in turn.
        GlobalInUse = True
        WhereFailed = False
        Dim X As Integer
        Dim Y As Integer
        Dim SA() As String
        Dim SearchParms As New SearchParameters
        Dim ok As Integer
        Dim q As Integer = 0
        Dim s As String  'the current line
        Dim iResult As Integer

        Dim VField As String
        Dim vopt As String
        Dim vData As String
        Dim SInd As Integer
        Try
            ' Lines come from Button5 joined with vbNewLine, so splitting on CR leaves each later
            ' piece starting with LF, which is stripped below.
            SA = TextBox2.Text.Split(ControlChars.Cr)
            SearchParms.QueryType = DetailedQuery
            For X = 0 To SA.Length - 1
                If SA(X).Length > 0 Then
                    S = SA(X)
                    ' Read until newline
                    Y = InStr(S, ControlChars.Lf)
                    If Y > 0 Then
                        S = Mid(S, Y + 1, S.Length)
                    End If
                    S = Trim(S)
                    iResult = 0
                    ok = 0
                    ' ok records how a line joins the previous ones: 0 for none (the first line),
                    ' 1 for AND, 2 for OR. The prefix counts only at the start of the line and
                    ' only when a quote follows it.
                    Y = InStr(S.ToUpper(), "AND '")
                    If Y = 1 Then ok = 1
                    Y = InStr(S.ToUpper(), "OR '")
                    If Y = 1 Then ok = 2
                    If ok > 0 Then
                        iResult = InStr(S, " '")
                        S = Mid(S, iResult, S.Length)
                    End If
                    If ok > 0 And SA.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Sub
                    End If
                    S = Trim(S)
                    ' Worked example for "AND 'Name' Contains 'srv'". The prefix cut and trim
                    ' leave "'Name' Contains 'srv'". The second quote is at 6, so VField is
                    ' "'Name'", and what remains is "Contains 'srv'". The " '" is at 9, so vData
                    ' is "'srv'" and vopt is "Contains".
                    Y = InStr(2, S, "'")
                    If Y > 0 Then
                        VField = Mid(S, 1, Y)
                        S = Mid(S, Y + 1, S.Length)
                        S = Trim(S)
                    End If
                    Y = InStr(2, S, " '")
                    If Y > 0 Then
                        vData = Mid(S, Y, S.Length)
                        S = Mid(S, 1, Y - 1)
                        S = Trim(S)
                        vopt = Trim(S)
                        vData = Trim(vData)
                        vopt = Trim(vopt)
                        VField = Trim(VField)
                    End If
                    ' Options grows by one entry per nonblank line, keeping earlier entries; q is
                    ' both the count and the next index.
                    ReDim Preserve SearchParms.Options(q)
                    SInd = q
                    ' Field1 holds the field's position in Where1 as text, "-1" when no column
                    ' name matches.
                    SearchParms.Options(SInd).Field1 = CStr(GetDropDownIndex(VField))
                    SearchParms.Options(SInd).op1 = vopt
                    ' All quotes are removed from the data, including any inside the value itself.
                    SearchParms.Options(SInd).field2 = vData.Replace("'", "")
                    SearchParms.Options(SInd).andoroption = ok
                    VField = ""
                    vopt = ""
                    vData = ""
                    q = q + 1
                End If

            Next
            'Add all the selected devices to the queue

            For I = 0 To ListView2.Items.Count - 1
                If DoingDomains Then
                    GlobalCollection.Enqueue(ListView2.Items.Item(I).Text)
                Else
                    GlobalCollection.Enqueue(ListView2.Items.Item(I).Text)
                End If

            Next
            ' SearchStuff is replaced only when every line parsed and every name was queued; an
            ' exception leaves it unchanged.
            SearchStuff = SearchParms
        Catch ex As Exception
            MsgBox("Error in Where Statement ")
            WhereFailed = True
            GlobalInUse = False
            Exit Sub
        End Try
        GlobalInUse = False
    End Sub
    ''' <summary>
    ''' Requires at least one chosen target. A nonblank first where line must start with a quote,
    ''' because Button5 adds AND or OR only to later lines. Then it parses and queues through
    ''' GetGlobalSelectionsDev and closes with OK unless parsing failed.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click
        If ListView2.Items.Count = 0 Then
            MsgBox("No devices selected.  Click Cancel or modify your search criterea")
            Exit Sub
        End If
        Dim IsBad As Boolean = False
        Dim S() As String
        S = TextBox2.Text.Split(ControlChars.Cr)
        If S IsNot Nothing Then
            ' A blank first line means no filter, so the prefix check is skipped.
            If Trim(S(0)).Length > 0 Then
                If InStr(S(0), "'") <> 1 Then
                    MsgBox("Your query can not begin with OR or AND.  Please change it and try again")
                    Exit Sub
                End If

            End If
        End If
        GetGlobalSelectionsDev(DetailedQuery)
        If WhereFailed Then Exit Sub
        ' Setting DialogResult closes the form when it was opened with ShowDialog and hands OK to
        ' the caller.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Saves the current targets and parsed where clause as a named favorite. It parses through
    ''' GetSearchParms2, which leaves GlobalInUse, GlobalCollection and SearchStuff alone. It asks
    ''' frmAddFavs for a name and reads the resulting path from LANBMain.SaveFaveName. That path is
    ''' split into a subfolder under Favorites and a favorite name.
    ''' </summary>
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        Dim Report As New LBFavs
        Dim SelectedDevs() As String

        Dim I As Integer
        Dim FaveServer() As String
        Dim favDoQuery1 As String

        ' On a parse error this shows a message and returns Nothing, and no favorite is saved.
        Dim xParms1 As SearchParameters = GetSearchParms2()
        If WhereFailed Then Exit Sub
        ' Without chosen targets nothing is saved, and no message is shown.
        If ListView2.Items.Count = 0 Then Exit Sub
        Dim FaveForm As New frmAddFavs
        FaveForm.DefaultContainer = DetailedQuery
        If FaveForm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        Dim S_name As String
        S_name = LANBMain.SaveFaveName
        If S_name Is Nothing Then
            Exit Sub
        End If
        If S_name.Length = 0 Then
            Exit Sub
        End If

        Dim FaveFolder As String = String.Empty
        Dim sA() As String
        sA = S_name.Split("\")
        Dim PP As Integer

        ' The path must contain "\FAVORITES" in any case; PP is where that text begins.
        PP = InStr(S_name.ToUpper, "\FAVORITES")
        If PP = 0 Then
            MsgBox("Error saving favorites.  Invalid path!")
            Exit Sub
        End If
        FaveFolder = S_name
        ' PP + 11 skips the 10 characters of "\Favorites" and the backslash after them. For
        ' example, "X:\Data\Favorites\Disks\Weekly" has PP = 8 and leaves "Disks\Weekly". That
        ' differs from the last part "Weekly", so 6 + 1 characters are cut, giving "Disks". For
        ' "X:\Data\Favorites\Weekly" the remainder equals the last part, so the folder becomes
        ' DefDir & "Favorites".
        FaveFolder = Mid(FaveFolder, PP + 11, FaveFolder.Length)
        If FaveFolder.ToUpper <> sA(sA.Length - 1).ToUpper Then
            FaveFolder = Mid(FaveFolder, 1, FaveFolder.Length - (sA(sA.Length - 1).Length + 1))
        Else
            FaveFolder = DefDir & "Favorites"
        End If

        ' The favorite's own name is the last path segment.
        S_name = sA(sA.Length - 1)
        ReDim SelectedDevs(ListView2.Items.Count - 1)
        For I = 0 To ListView2.Items.Count - 1
            SelectedDevs(I) = ListView2.Items.Item(I).Text
        Next
        ' Each listed query kind makes the same SaveFavorites call, with LOCAL USERS passing its
        ' name as a literal; a query name not listed here saves nothing and shows no message.
        Select Case DetailedQuery.ToUpper
            Case "COMPUTERS"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "CPU UTILIZATION"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "SERVICES"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "EVENTLOG"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "GROUPS"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "CONNECTIONS"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "DISK INFORMATION"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "SHARES"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "HARDWARE"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "NETINFO"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "OPEN FILES"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "PRIVILEGES"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "INSTALLED PROGRAMS"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "SCHEDULED JOBS"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "PROCESSES"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "REMOTETIME"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "SEARCH FOR HOTFIX"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "DISPLAY HOTFIX"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "SHUTDOWN/RESTART"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "DOMAIN USERS"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "LOCAL USERS"
                If Report.SaveFavorites("LOCAL USERS", SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "DOMAINGROUPS"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "LOCALGROUPS"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "LOGGEDONLOCALLY"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "NTFSPERMS"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "FILEPROPS"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "FILECONTENTS"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "FILECOMPARE"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "TERMINALSERVICESD", "TERMINALSERVICES"
                If Report.SaveFavorites(DetailedQuery, SelectedDevs, xParms1, S_name, FaveServer, FaveFolder) = False Then
                    MsgBox("Save Favorites Failed")
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Parses TextBox2 the same way as GetGlobalSelectionsDev and returns the SearchParameters
    ''' without taking the shared flag, queuing names or setting SearchStuff. The two parsers must
    ''' be kept in step when the line syntax changes. When an exception is caught, the result is
    ''' never assigned, and WhereFailed is set.
    ''' </summary>
    Private Function GetSearchParms2() As SearchParameters
        Dim I As Integer
        Dim Y As Integer
        Dim SA() As String
        Dim SearchParms As New SearchParameters
        Dim ok As Integer
        Dim q As Integer = 0
        Dim s As String  'the current line
        Dim iResult As Integer

        Dim VField As String
        Dim vopt As String
        Dim vData As String
        Dim SInd As Integer
        Try
            WhereFailed = False
            ' WhereFailed is cleared first so that a failure left over from an earlier parse does
            ' not block this one.
            SA = TextBox2.Text.Split(ControlChars.Cr)
            For I = 0 To SA.Length - 1
                If SA(I).Length > 0 Then
                    S = SA(I)
                    ' Read until newline
                    Y = InStr(S, ControlChars.Lf)
                    If Y > 0 Then
                        S = Mid(S, Y + 1, S.Length)
                    End If
                    S = Trim(S)
                    iResult = 0
                    ok = 0
                    Y = InStr(S.ToUpper(), "AND '")
                    If Y = 1 Then ok = 1
                    Y = InStr(S.ToUpper(), "OR '")
                    If Y = 1 Then ok = 2
                    If ok > 0 Then
                        iResult = InStr(S, " '")
                        S = Mid(S, iResult, S.Length)
                    End If
                    ' Leaving here returns without a result, and WhereFailed stays False.
                    If ok > 0 And SA.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Function
                    End If
                    S = Trim(S)
                    Y = InStr(2, S, "'")
                    If Y > 0 Then
                        VField = Mid(S, 1, Y)
                        S = Mid(S, Y + 1, S.Length)
                        S = Trim(S)
                    End If
                    Y = InStr(2, S, " '")
                    If Y > 0 Then
                        vData = Mid(S, Y, S.Length)
                        S = Mid(S, 1, Y - 1)
                        S = Trim(S)
                        vopt = Trim(S)
                        vData = Trim(vData)
                        vopt = Trim(vopt)
                        VField = Trim(VField)
                    End If
                    ReDim Preserve SearchParms.Options(q)
                    SInd = q
                    SearchParms.Options(SInd).Field1 = CStr(GetDropDownIndex(VField))
                    SearchParms.Options(SInd).op1 = vopt
                    SearchParms.Options(SInd).field2 = vData.Replace("'", "")
                    SearchParms.Options(SInd).andoroption = ok
                    VField = ""
                    vopt = ""
                    vData = ""
                    q = q + 1
                End If

            Next
            ' The result is assigned only after every line has been parsed.
            GetSearchParms2 = SearchParms
        Catch ex As Exception
            MsgBox("Error in Where Statement ")
            WhereFailed = True
        End Try
    End Function

    ''' <summary>
    ''' Returns the index of the first Where1 entry equal to vname with its quotes removed, ignoring
    ''' case, or -1 when none matches. For example, "'name'" becomes "name" and matches "Name"; if
    ''' that is item 2, the result is 2.
    ''' </summary>
    Private Function GetDropDownIndex(ByVal vname As String) As Integer
        Dim Index As Integer
        Dim S As String
        Dim vcol As String
        vcol = vname.Replace("'", "")
        For Index = 0 To Where1.Items.Count - 1
            ' Option Strict Off lets the item object convert to String here when it is read.
            S = Where1.Items(Index)
            If S.ToUpper = vcol.ToUpper Then

                Return Index
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Appends one where line "'field' op 'data'" built from the three inputs. Once the AND/OR
    ''' buttons are visible, the line is prefixed with AND or OR. For example, Name, Contains, srv
    ''' with OR checked gives "OR 'Name' Contains 'srv'".
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim def As String = "'" & Where1.Text & "' " & Whereopts.Text & " '" & WhereData.Text & "'"
        If rband.Visible = True Then
            If rband.Checked = True Then
                def = "AND " & def
            Else
                def = "OR " & def
            End If
        End If
        If Me.TextBox2.Text.Length > 0 Then
            ' Lines are joined with vbNewLine, the CR LF pair that the parsers split on CR and
            ' then strip LF from.
            Me.TextBox2.Text = Me.TextBox2.Text & vbNewLine & def
        Else
            Me.TextBox2.Text = def
        End If
        ' After the first line is written, the AND/OR choice appears with OR checked, so only
        ' later lines carry a prefix.
        If rband.Visible = False Then
            If Me.TextBox2.Text.Length > 0 Then
                rband.Visible = True
                rbor.Visible = True
                rbor.Checked = True

            End If
        End If
        ' Only the value box is cleared, so the same field and operator can be reused.
        WhereData.Text = ""
    End Sub

    ''' <summary>
    ''' Clears the where text and hides AND/OR so that the next line written starts without a
    ''' prefix, as bnOk requires.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TextBox2.Text = ""
        rband.Visible = False
        rbor.Visible = False
    End Sub

    Private Sub fqtab1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ListView2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Toggles the chosen list's sort order: unsorted or descending becomes ascending, and
    ''' ascending becomes descending; Sort applies it at once.
    ''' </summary>
    Private Sub ListView2_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView2.ColumnClick
        If ListView2.Sorting = SortOrder.None Or ListView2.Sorting = SortOrder.Descending Then
            ListView2.Sorting = SortOrder.Ascending

        Else
            ListView2.Sorting = SortOrder.Descending
        End If
        ListView2.Sort()
    End Sub

    ''' <summary>
    ''' Same toggle for the candidate list.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick

        If ListView1.Sorting = SortOrder.None Or ListView1.Sorting = SortOrder.Descending Then
            ListView1.Sorting = SortOrder.Ascending
        Else
            ListView1.Sorting = SortOrder.Descending
        End If
        ListView1.Sort()

    End Sub

    ''' <summary>
    ''' Opens the help topic for the current query kind from Helpfile; any query name not listed
    ''' opens the general features page.
    ''' </summary>
    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click

        Select Case DetailedQuery.ToUpper
            Case "LOCAL USERS"
                Help.ShowHelp(Me, Helpfile, "lousrrpt.htm")

            Case "DOMAIN USERS"
                Help.ShowHelp(Me, Helpfile, "domusraccounts.htm")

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

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
End Class
