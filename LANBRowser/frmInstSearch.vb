' Builds a detailed query for the shared DetailedQuery type. The user moves names between an
' available list (ListView1) and a selected list (ListView2), and writes where-clause lines into
' TextBox2. On OK those lines are parsed into a new SearchParameters stored in the shared
' SearchStuff, and the selected names are enqueued on GlobalCollection. The constructor runs
' FrmInit, which fills both lists from the main form's device list or from the workgroup, NT and
' AD domain lists, sets up the drop-downs, and requests report field names that arrive through
' GetReportColumns.ShowData into Where1. Changing either drop-down rebuilds ListView1 through
' SelectionChanged and GetFromList. The Favorites button parses the same where text through
' GetSearchParms2 and saves it through LBFavs.
Imports System.DirectoryServices
Partial Public Class frmInstSearch

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' FrmInit below reads DetailedQuery throughout, so it must already name the query type
        ' when the form is constructed.
        Me.Text = DetailedQuery
        'Add any initialization after the InitializeComponent() call
        FrmInit()
    End Sub

    Private Initialized As Boolean = False
    ''' <summary>
    ''' Holds the SearchStuff value as it was when FrmInit ran; the where parsing builds a fresh
    ''' SearchParameters instead.
    ''' </summary>
    Dim SearchParms As SearchParameters
    Dim SelDeviceList As Queue = New Queue
    ''' <summary>
    ''' True when the lists hold workgroups and domains rather than devices. FrmInit sets it from
    ''' DetailedQuery and ShowDomainTypes may set it again. RefreshAllDevs, SelectionChanged and
    ''' GetFromList branch on it.
    ''' </summary>
    Dim DoingDomains As Boolean = False
    ''' <summary>
    ''' Cleared at the start of GetGlobalSelectionsDev and set only after every where line parsed,
    ''' so bnOk_Click can tell whether to close the dialog.
    ''' </summary>
    Private WhereParsed As Boolean = False

    ''' <summary>
    ''' Declared WithEvents so fillcombobox_ShowData receives each report field; FrmInit creates it
    ''' just before calling GetColumnsFor.
    ''' </summary>
    Public WithEvents FillComboBox As GetReportColumns
    ''' <summary>
    ''' Query class set in ShowDomainTypes: 1 for local groups or users, 2 for domain groups or
    ''' users, left at 0 for any other query; it decides which categories ddbDevices offers.
    ''' </summary>
    Dim qtype As Integer = 0

    Private Sub frmInstSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = DetailedQuery
    End Sub

    ''' <summary>
    ''' Fills ddbDomains with "All" followed by workgroup names, NT domain names and AD domains
    ''' (turned into FQDNs through GetDomainFQDN and FixName), then fills ddbDevices with categories
    ''' filtered by qtype. Traced through the conditions: qtype 0 gives All, Workstations, Domain
    ''' Controllers, Servers, Windows; qtype 1 gives Workstations, Non Domain Controllers, Servers,
    ''' NON NT based Windows Devices, Windows; qtype 2 gives Domain Controllers, Non Domain
    ''' Controllers, NON NT based Windows Devices, Windows.
    ''' </summary>
    Private Sub ShowDomainTypes()
        ddbDomains.Items.Clear()
        ddbDevices.Items.Clear()
        ddbDomains.Items.Add("All")
        For i As Integer = 0 To Win_WorkGroups.Count - 1
            ddbDomains.Items.Add(Win_WorkGroups(i).Name)
        Next
        For i As Integer = 0 To NT_DomainList.Count - 1
            ddbDomains.Items.Add(NT_DomainList(i).Name)
        Next
        Dim ac As New ADDevClass
        For i As Integer = 0 To AD_DomainList.Count - 1
            ddbDomains.Items.Add(FixName(ac.GetDomainFQDN(AD_DomainList(i).Name)))
        Next
        If ddbDomains.Items.Count > 0 Then
            ddbDomains.Text = ddbDomains.Items(0)
        End If
        ' Compared on the upper-cased name, so "LOCALGROUPS" must match without a space while
        ' "LOCAL USERS" has one; any other name leaves qtype at 0 and DoingDomains as FrmInit set
        ' it.
        Select Case DetailedQuery.ToUpper
            Case "LOCALGROUPS", "LOCAL USERS"
                DoingDomains = False
                qtype = 1
            Case "DOMAIN GROUPS", "DOMAIN USERS"
                DoingDomains = True
                qtype = 2
            Case Else
        End Select

        ddbDevices.Items.Clear()
        If qtype = 0 Then
            ddbDevices.Items.Add("All")
        End If
        If qtype <> 2 Then
            ddbDevices.Items.Add("Workstations")
        End If
        If qtype <> 1 Then
            ddbDevices.Items.Add("Domain Controllers")
        End If
        If qtype > 0 Then
            ddbDevices.Items.Add("Non Domain Controllers")
        End If
        If qtype <> 2 Then
            ddbDevices.Items.Add("Servers")
        End If
        If qtype > 0 Then
            ddbDevices.Items.Add("NON NT based Windows Devices")
        End If
        ddbDevices.Items.Add("Windows")
        ' Item 0 is "All" only when qtype is 0; for qtype 1 the default becomes Workstations and
        ' for qtype 2 Domain Controllers.
        ddbDevices.Text = ddbDevices.Items(0)
    End Sub

    ''' <summary>
    ''' Rebuilds ListView1 from the current drop-down choices. In domain mode only ddbDomains index
    ''' 0 refills the list; any other index leaves it empty. In device mode each category maps to
    ''' one or more type strings passed to GetFromList, whose results accumulate. Names already
    ''' present in ListView2 are then removed so no entry appears in both lists.
    ''' </summary>
    Private Sub RefreshAllDevs()
        Dim itm As ListViewItem
        Dim lb As String()
        Dim a, i As Integer
        ListView1.Items.Clear()
        If DoingDomains Then
            Select Case ddbDomains.SelectedIndex
                Case 0
                    ListView1.Items.Clear()
                    ' Queries whose name contains "TERMINAL" list AD domains only; workgroups and
                    ' NT domains are skipped.
                    If InStr(DetailedQuery.ToUpper, "TERMINAL") = 0 Then
                        For a = 0 To Win_WorkGroups.Count - 1
                            lb = New String() {Win_WorkGroups(a).Name, "Workgroup"}
                            itm = New ListViewItem(lb)
                            ListView1.Items.Add(itm)
                        Next
                        For a = 0 To NT_DomainList.Count - 1
                            lb = New String() {NT_DomainList(a).Name, "NT Domain"}
                            itm = New ListViewItem(lb)
                            ListView1.Items.Add(itm)
                        Next
                    End If
                    Dim AD As New ADDevClass
                    For a = 0 To AD_DomainList.Count - 1
                        lb = New String() {FixName(AD.GetDomainFQDN(AD_DomainList(a).Name)), "AD"}
                        itm = New ListViewItem(lb)
                        ListView1.Items.Add(itm)
                    Next
                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = ddbDomains.Items(0)
                    End If
                Case Else

            End Select
        Else
            ' Only labels listed here load anything; a ddbDevices.Text matching none of them
            ' leaves ListView1 empty apart from the domain branch above.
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
        ' The inner loop runs backwards with no early exit, so every copy of a selected name is
        ' removed and RemoveAt never shifts an index still to be visited.
        For a = 0 To ListView2.Items.Count - 1
            For i = ListView1.Items.Count - 1 To 0 Step -1
                If ListView1.Items(i).Text = ListView2.Items(a).Text Then
                    ListView1.Items.RemoveAt(i)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Appends to ListView1 each main-form row whose second column equals S and whose third column
    ''' equals the chosen domain, or any row when the domain is "All", ignoring case throughout.
    ''' Only the name and type columns are copied. In domain mode nothing is added. Example: S =
    ''' "Server", main row {"HOST1", "SERVER", "CORP"} and ddbDomains "CORP" adds {"HOST1",
    ''' "SERVER"}.
    ''' </summary>
    Private Sub GetFromList(ByVal S As String)
        Dim l As Integer
        Dim Usebar As Boolean

        If MainForm.ListView1.Items.Count = 0 Then Exit Sub
        ' The progress bar appears only above 200 rows; Value runs 0 to Count - 1, inside the
        ' Minimum 0 to Maximum Count range.
        If MainForm.ListView1.Items.Count > 200 Then
            Usebar = True
        End If
        If Usebar Then
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = MainForm.ListView1.Items.Count
            ProgressBar1.Visible = True
        ElseIf MainForm.ListView1.Items.Count > 200 Then
        End If
        For l = 0 To MainForm.ListView1.Items.Count - 1
            If Usebar Then ProgressBar1.Value = l
            ' Lets the form repaint during long scans; other handlers of this form can run between
            ' rows while the loop is in progress.
            DoEvents()
            If MainForm.ListView1.Items(l).SubItems(1).Text.ToUpper = S.ToUpper Then
                If DoingDomains = False Then
                    ' "ALL" matches the first ddbDomains item that ShowDomainTypes adds, whatever
                    ' domain a row carries.
                    If MainForm.ListView1.Items(l).SubItems(2).Text.ToUpper = ddbDomains.Text.ToUpper Or ddbDomains.Text.ToUpper = "ALL" Then
                        Dim lb As String() = New String() {MainForm.ListView1.Items(l).Text, MainForm.ListView1.Items(l).SubItems(1).Text}
                        Dim ajt As New ListViewItem(lb)
                        ListView1.Items.Add(ajt)
                    End If
                End If
            End If
        Next l
        If Usebar Then
            ProgressBar1.Visible = False
        ElseIf MainForm.ListView1.Items.Count > 200 Then
        End If
    End Sub


    ''' <summary>
    ''' Sets DoingDomains from the query, fills the lists, then calls ShowDomainTypes (which may
    ''' change DoingDomains and sets qtype) before RefreshAllDevs, so the rebuild sees the
    ''' drop-downs already filled. The where operators and report fields are set up last.
    ''' </summary>
    Private Sub FrmInit()
        Dim DevType As String

        Initialized = True
        ListView1.Items.Clear()
        ListView2.Items.Clear()
        Select Case DetailedQuery.ToUpper
            ' "TERMINALSERVICES" enters domain mode here, and the Case Else in ShowDomainTypes
            ' leaves that setting unchanged.
            Case "DOMAIN USERS", "DOMAIN GROUPS", "TERMINALSERVICES"
                DoingDomains = True
            Case Else
                DoingDomains = False
        End Select
        If DoingDomains Then
            ListView1.Items.Clear()
            For i As Integer = 0 To Win_WorkGroups.Count - 1
                Dim lb As String() = New String() {Win_WorkGroups(i).Name, "Workgroup"}
                Dim ajt As New ListViewItem(lb)
                ListView1.Items.Add(ajt)
            Next
            For i As Integer = 0 To NT_DomainList.Count - 1
                Dim lb As String() = New String() {NT_DomainList(i).Name, "NT Domain"}
                Dim ajt As New ListViewItem(lb)
                ListView1.Items.Add(ajt)
            Next
            Dim AD As New ADDevClass

            For i As Integer = 0 To AD_DomainList.Count - 1
                Dim lb As String() = New String() {FixName(AD.GetDomainFQDN(AD_DomainList(i).Name)), "AD"}
                Dim ajt As New ListViewItem(lb)
                ListView1.Items.Add(ajt)
            Next
            ' In domain mode both drop-downs are disabled, so the user cannot trigger the
            ' selection-change rebuild.
            ddbDomains.Enabled = False
            ddbDevices.Enabled = False
        Else
            ' In device mode, rows selected on the main form start in ListView2 and the rest in
            ' ListView1, each copied as name and type only.
            For i As Integer = 0 To MainForm.ListView1.Items.Count - 1
                Dim lb As String() = New String() {MainForm.ListView1.Items(i).Text, MainForm.ListView1.Items(i).SubItems(1).Text}
                Dim ajt As New ListViewItem(lb)
                If Not MainForm.ListView1.Items(i).Selected Then
                    ListView1.Items.Add(ajt)
                Else
                    ListView2.Items.Add(ajt)
                End If
            Next
        End If
        SearchParms = SearchStuff
        ShowDomainTypes()
        ' Clears ListView1 and refills it from the drop-downs, dropping names already in
        ' ListView2, so the ListView1 entries added above are replaced by the filtered set.
        RefreshAllDevs()

        ' Button5 writes the chosen operator's text into the where line, and the parsers store
        ' that text as op1, so the wording here is what reaches SearchParameters.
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

        ' Where1 is cleared before GetColumnsFor so fields delivered through ShowData start a
        ' fresh list; a False result only shows a message.
        FillComboBox = New GetReportColumns
        Where1.Items.Clear()
        If FillComboBox.GetColumnsFor(DetailedQuery.ToUpper) = False Then
            MsgBox("Unable To Get Report Fields for " & DetailedQuery)
        Else
            If InStr(DetailedQuery.ToUpper, "INSTALLED PROGRAMS") > 0 Then
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fields are appended in arrival order, and GetDropDownIndex later uses their positions in
    ''' Where1 as Field1.
    ''' </summary>
    Private Sub fillcombobox_ShowData(ByVal valdata As Object) Handles FillComboBox.ShowData
        Where1.Items.Add(valdata)
    End Sub

    ''' <summary>
    ''' Index-array variant of lvAddtoSelected; the add button and double-click in this form call
    ''' lvAddtoSelected instead.
    ''' </summary>
    Private Sub lvAddtoSelectedO()
        Dim x As Integer
        Dim y As Integer = 0
        Dim a As Integer
        ' With no selection the bounds are 0 to -1, giving an empty array before the early exit
        ' below.
        Dim SelectedOnes(ListView1.SelectedIndices.Count - 1) As Integer
        Dim MatchFound As Boolean

        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        'get all selected items into a collection
        For i As Integer = 0 To ListView1.SelectedIndices.Count - 1
            a = ListView1.SelectedIndices(i)
            SelectedOnes(i) = a
        Next
        'now add selected ones to other list
        For i As Integer = SelectedOnes.Length - 1 To 0
            MatchFound = False
            For y = ListView2.Items.Count - 1 To 0 Step -1
                If SelectedOnes(i) < ListView2.Items.Count Then
                    If ListView2.Items(y).Text = ListView1.Items(SelectedOnes(i)).Text Then
                        'already there
                        MatchFound = True
                        Exit For
                    End If
                End If
                If MatchFound Then Exit For
            Next
            If Not MatchFound Then
                'add it
                Dim lb As String() = New String() {ListView1.Items(SelectedOnes(i)).Text, _
                            ListView1.Items(SelectedOnes(i)).SubItems(1).Text}
                Dim ajt As New ListViewItem(lb)
                ListView2.Items.Add(ajt)
            End If
            'now remove it
            ListView1.Items(SelectedOnes(i)).Remove()
        Next
    End Sub

    ''' <summary>
    ''' Moves the selected ListView1 rows into ListView2. Indices are copied into an array first,
    ''' because removing items changes SelectedIndices. They are then walked from last to first, so
    ''' removing a higher index leaves lower ones valid. Example: with rows 2 and 5 selected, 5 is
    ''' removed first and 2 still points at the right row; going forward, row 5 would have shifted
    ''' to 4.
    ''' </summary>
    Private Sub lvAddtoSelected()
        Dim x As Integer
        Dim y, a As Integer
        Dim SelectedOnes() As Integer
        Dim MatchFound As Boolean

        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        ' Any exception ends the move silently; rows already processed stay moved.
        Try

            a = 0
            ReDim SelectedOnes(0 To ListView1.SelectedIndices.Count - 1)
            x = 0
            For Each y In ListView1.SelectedIndices()
                SelectedOnes(x) = y
                x = x + 1
            Next
            'now add selected ones to other list
            For i As Integer = SelectedOnes.Length - 1 To 0 Step -1
                MatchFound = False
                For y = ListView2.Items.Count - 1 To 0 Step -1
                    If SelectedOnes(i) < ListView1.Items.Count Then
                        If ListView2.Items(y).Text = ListView1.Items(SelectedOnes(i)).Text Then
                            'already there
                            MatchFound = True
                            Exit For
                        End If
                    End If
                    If MatchFound Then Exit For
                Next
                ' A name already in ListView2 is not added again but is still removed from
                ' ListView1, so it ends up only in the selected list.
                If Not MatchFound Then
                    'add it
                    Dim lb As String() = New String() {ListView1.Items(SelectedOnes(i)).Text, _
                                ListView1.Items(SelectedOnes(i)).SubItems(1).Text}
                    Dim ajt As New ListViewItem(lb)
                    ListView2.Items.Add(ajt)
                End If
                'now remove it
                ListView1.Items(SelectedOnes(i)).Remove()
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirror of lvAddtoSelected: moves the selected ListView2 rows back into ListView1, skipping
    ''' names already there, walking the copied indices from last to first so removals keep earlier
    ''' indices valid.
    ''' </summary>
    Private Sub lvRemoveFromSelected()
        Dim y, a As Integer
        Dim SelectedOnes() As Integer
        Dim MatchFound As Boolean

        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        Try
            a = 0
            ReDim SelectedOnes(0 To ListView2.SelectedItems.Count - 1)
            For Each y In ListView2.SelectedIndices()
                SelectedOnes(a) = y
                a = a + 1
            Next
            'now add selected ones to other list
            For i As Integer = SelectedOnes.Length - 1 To 0 Step -1
                MatchFound = False
                For y = ListView1.Items.Count - 1 To 0 Step -1
                    'check if that item already exists in this list
                    If SelectedOnes(i) < ListView2.Items.Count Then
                        If ListView1.Items(y).Text = ListView2.Items(SelectedOnes(i)).Text Then
                            'already there
                            MatchFound = True
                            Exit For
                        End If
                    End If
                    If MatchFound Then Exit For
                Next
                If Not MatchFound Then
                    'add it
                    Dim lb As String() = New String() {ListView2.Items(SelectedOnes(i)).Text, _
                                ListView2.Items(SelectedOnes(i)).SubItems(1).Text}
                    Dim ajt As New ListViewItem(lb)
                    ListView1.Items.Add(ajt)
                End If
                'now remove it
                ListView2.Items(SelectedOnes(i)).Remove()
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        lvAddtoSelected()
    End Sub


    ''' <summary>
    ''' Index-array variant of lvRemoveFromSelected; the remove button and double-click in this form
    ''' call lvRemoveFromSelected instead.
    ''' </summary>
    Private Sub lvRemoveFromSelectedO()
        Dim x As Integer
        Dim y, a As Integer
        Dim SelectedOnes() As Integer
        Dim MatchFound As Boolean

        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        ReDim SelectedOnes(0 To ListView2.SelectedItems.Count - 1)
        a = 0
        For i As Integer = 0 To ListView2.SelectedIndices.Count - 1
            x = ListView2.SelectedIndices(i)
            SelectedOnes(i) = x
        Next
        'now add selected ones to other list
        For i As Integer = SelectedOnes.Length - 1 To 0
            MatchFound = False
            For y = ListView1.Items.Count - 1 To 0 Step -1
                'check if that item already exists in this list
                If SelectedOnes(i) < ListView2.Items.Count Then
                    If ListView1.Items(y).Text = ListView2.Items(SelectedOnes(i)).Text Then
                        'already there
                        MatchFound = True
                        Exit For
                    End If
                End If
                If MatchFound Then Exit For
            Next
            If Not MatchFound Then
                'add it
                Dim lb As String() = New String() {ListView2.Items(SelectedOnes(i)).Text, _
                            ListView2.Items(SelectedOnes(i)).SubItems(1).Text}
                Dim ajt As New ListViewItem(lb)
                ListView1.Items.Add(ajt)
            End If
            'now remove it
            ListView2.Items(SelectedOnes(i)).Remove()
        Next i
    End Sub

    Private Sub bRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemove.Click
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Moves every ListView1 row into ListView2, walking backwards so RemoveAt keeps the remaining
    ''' indices valid. The duplicate check compares names against ListView2 including rows added
    ''' earlier in this loop, so a name repeated in ListView1 arrives only once.
    ''' </summary>
    Private Sub bAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAddAll.Click
        Dim x As Integer
        Dim y As Integer
        Dim MatchFound As Boolean

        For y = ListView1.Items.Count - 1 To 0 Step -1
            MatchFound = False
            For x = 0 To ListView2.Items.Count - 1
                If ListView2.Items(x).Text = ListView1.Items(y).Text Then
                    'already there
                    MatchFound = True
                    Exit For
                End If
            Next
            If Not MatchFound Then
                'add it
                Dim lb As String() = New String() {ListView1.Items(y).Text, ListView1.Items(y).SubItems(1).Text}
                Dim ajt As New ListViewItem(lb)
                ListView2.Items.Add(ajt)
            End If
            'now remove it
            ListView1.Items.RemoveAt(y)
        Next
    End Sub

    ''' <summary>
    ''' Mirror of bAddAll_Click: moves every ListView2 row into ListView1, skipping names ListView1
    ''' already holds and emptying ListView2 from the end.
    ''' </summary>
    Private Sub bRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemoveAll.Click
        Dim x As Integer
        Dim y As Integer
        Dim MatchFound As Boolean

        For y = ListView2.Items.Count - 1 To 0 Step -1
            MatchFound = False
            For x = 0 To ListView1.Items.Count - 1
                If ListView2.Items(y).Text = ListView1.Items(x).Text Then
                    'already there
                    MatchFound = True
                    Exit For
                End If
            Next
            If Not MatchFound Then
                'add it
                Dim lb As String() = New String() {ListView2.Items(y).Text, ListView2.Items(y).SubItems(1).Text}
                Dim ajt As New ListViewItem(lb)
                ListView1.Items.Add(ajt)
            End If
            'now remove it
            ListView2.Items.RemoveAt(y)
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
    ''' Rebuilds ListView1 when either drop-down changes, like RefreshAllDevs, but with the category
    ''' labels ShowDomainTypes offers plus the PRIMARYDC and BACKUPDC type strings. It then removes
    ''' names already selected and updates the device count label.
    ''' </summary>
    Private Sub SelectionChanged()
        Dim ii As Integer

        Dim MatchFound As Boolean
        Dim i As Integer

        ListView1.Items.Clear()
        ' In domain mode only ddbDomains index 0 refills the list; any other index leaves
        ' ListView1 empty.
        If (DoingDomains) Then
            Select Case ddbDomains.SelectedIndex
                Case 0
                    ListView1.Items.Clear()
                    For i = 0 To Win_WorkGroups.Count - 1
                        Dim lb As String() = New String() {Win_WorkGroups(i).Name, "Workgroup"}
                        Dim ajt As New ListViewItem(lb)
                        ListView1.Items.Add(ajt)
                    Next
                    For i = 0 To NT_DomainList.Count - 1
                        Dim lb As String() = New String() {NT_DomainList(i).Name, "NT Domain"}
                        Dim ajt As New ListViewItem(lb)
                        ListView1.Items.Add(ajt)
                    Next
                    Dim AdDev As New ADDevClass
                    For i = 0 To AD_DomainList.Count - 1
                        Dim lb As String() = New String() {FixName(AdDev.GetDomainFQDN(AD_DomainList(i).Name)), "AD"}
                        Dim ajt As New ListViewItem(lb)
                        ListView1.Items.Add(ajt)
                    Next
                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = ddbDomains.Items(0)
                    End If

            End Select
        Else
            ' GetFromList compares types ignoring case, so "WorkStation" and "WORKSTATION" match
            ' the same rows. Each call appends, so "Domain Controllers" gathers rows typed DC,
            ' PDC, PrimaryDC, BackupDC or BDC.
            Select Case ddbDevices.Text
                Case "All"
                    GetFromList("DC")
                    GetFromList("PRIMARYDC")
                    GetFromList("BACKUPDC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("Server")
                    GetFromList("WorkStation")
                    GetFromList("Non WIndows")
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
                ' Both non-Windows labels load rows typed "NON WINDOWS".
                Case "Non Windows Devices", "NON NT based Windows Devices"
                    GetFromList("NON WINDOWS")
                Case "Windows"
                    GetFromList("Windows")
                Case "Servers"
                    GetFromList("Server")
            End Select
        End If
        ' The inner loop exits after the first match, so one copy is removed for each name in
        ' ListView2.
        For ii = 0 To ListView2.Items.Count - 1
            For i = ListView1.Items.Count - 1 To 0 Step -1
                If ListView2.Items(ii).Text = ListView1.Items(i).Text Then
                    ListView1.Items(i).Remove()
                    Exit For
                End If
            Next
        Next
        ' The count is taken after the filtering, so it shows only names still available.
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
    ''' Parses each TextBox2 line of the form [AND |OR ]'field' operator 'value' into
    ''' newitem.Options, with Field1 as the field's Where1 position, op1 the operator text, field2
    ''' the value without quotes, and andoroption 0, 1 or 2. Example: "AND 'Name' Contains 'Office'"
    ''' gives andoroption 1, then de = "'Name'" (closing quote at 6), j = "Contains" (" '" at 9),
    ''' and field2 = "Office".
    ''' </summary>
    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)
        Dim ic As Integer
        WhereParsed = False
        Dim newitem As New SearchParameters
        Try
            Dim I2 As Integer
            Dim j As String
            Dim de As String
            Dim dat As String
            Dim A As String()
            Dim x3 As Integer
            ' Empty pieces are skipped by the length check, and a piece that still carries a line
            ' feed has everything up to it dropped just below.
            A = TextBox2.Text.Split(vbCrLf)
            ic = 0
            newitem.QueryType = DetailedQuery
            For I2 = 0 To A.Length - 1
                If A(I2).Length > 0 Then
                    ' first check for and/or
                    Dim andoroption As Integer
                    Dim z5 As Integer
                    Dim xs As String
                    Dim R As Integer
                    xs = A(I2)
                    R = InStr(xs, vbLf)
                    If R > 0 Then
                        xs = Mid(xs, R + 1, xs.Length)
                    End If
                    xs = Trim(xs)
                    z5 = 0
                    andoroption = 0
                    ' The prefix must start the line and is checked on upper-cased text, so "and
                    ' '" also counts; a line starting with neither keeps andoroption 0.
                    R = InStr(xs.ToUpper, "AND '")
                    If R = 1 Then
                        andoroption = 1
                    End If
                    R = InStr(xs.ToUpper, "OR '")
                    If R = 1 Then
                        andoroption = 2
                    End If
                    If andoroption > 0 Then
                        Dim zz As Integer
                        ' Cuts the line back to the space before the field's opening quote,
                        ' leaving the quoted field at the start after trimming.
                        zz = InStr(xs, " '")
                        xs = Mid(xs, zz, xs.Length)
                    End If
                    If andoroption > 0 And A.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Sub
                    End If
                    xs = Trim(xs)
                    ' The search starts at position 2 to skip the field's opening quote, so R is
                    ' its closing quote and de keeps both quotes.
                    R = InStr(2, xs, "'")
                    If R > 0 Then
                        de = Mid(xs, 1, R)
                        xs = Mid(xs, R + 1, xs.Length)
                        xs = Trim(xs)
                    End If
                    ' The operator runs up to the space before the value's opening quote. A line
                    ' with no quoted value leaves dat Nothing, so the Replace below throws and the
                    ' parse ends in the error message with WhereParsed still False.
                    R = InStr(2, xs, " '")
                    If R > 0 Then
                        dat = Mid(xs, R, xs.Length)
                        xs = Mid(xs, 1, R - 1)
                        xs = Trim(xs)
                        j = Trim(xs)
                        dat = Trim(dat)
                        j = Trim(j)
                        de = Trim(de)
                    End If
                    ' Options grows by one per non-empty line, and ic counts parsed lines rather
                    ' than text lines.
                    ReDim Preserve newitem.Options(ic)
                    x3 = ic
                    ' GetDropDownIndex returns -1 when the field name is not among the Where1
                    ' items.
                    newitem.Options(x3).Field1 = GetDropDownIndex(de)
                    newitem.Options(x3).op1 = j
                    newitem.Options(x3).field2 = dat.Replace("'", "")
                    newitem.Options(x3).andoroption = andoroption
                    ' Reset so a later line cannot reuse this line's field, operator or value.
                    de = Nothing
                    j = Nothing
                    dat = Nothing
                    ic += 1
                End If
            Next

            ' The query string becomes the only OtherParameters entry.
            ReDim newitem.OtherParameters(0)
            newitem.OtherParameters(0) = tbQueryString.Text

            ' The names are queued, in the order of the Selected list, and the global replaced only
            ' when every line parsed. Any exception queues nothing, leaves the previous SearchStuff
            ' in place and just shows a message. Nothing here empties the queue first.
            For i As Integer = 0 To ListView2.Items.Count - 1
                If DoingDomains Then
                    GlobalCollection.Enqueue(ListView2.Items(i).Text)
                Else
                    GlobalCollection.Enqueue(ListView2.Items(i).Text)
                End If
            Next
            SearchStuff = newitem
            WhereParsed = True
        Catch ex As Exception
            MsgBox("Error in Where Statement ")
        End Try
    End Sub

    Private Sub removed_05sep05()

    End Sub

    ''' <summary>
    ''' Requires at least one selected entry and a non-empty query string. DetailedQueryString is
    ''' updated before parsing, so it changes even when the where text then fails. DialogResult is
    ''' set to OK only after a successful parse, which closes the modal dialog.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnOk.Click
        If ListView2.Items.Count = 0 Then
            MsgBox("No devices selected.  Click Cancel or modify your search criterea")
            Exit Sub
        End If
        If tbQueryString.Text Is Nothing Then
            MsgBox("Please enter an application to search for")
            Exit Sub
        End If
        If tbQueryString.Text.Length = 0 Then
            MsgBox("Please enter an application to search for")
            Exit Sub
        End If
        DetailedQueryString = tbQueryString.Text
        GetGlobalSelectionsDev(DetailedQuery)
        If Not WhereParsed Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        Dim B As New LBFavs
        Dim Favdlg As frmAddFavs
        Dim newitem As SearchParameters
        Dim A As String()
        Dim FQ, Fav As String

        ' This returns no OtherParameters when a where line fails to parse or an exception is caught.
        newitem = GetSearchParms2()
        ' A failed parse ends the save before any dialog is shown.
        If newitem.OtherParameters Is Nothing Then Exit Sub
        If ListView2.Items.Count = 0 Then
            Exit Sub
        End If
        Favdlg = New frmAddFavs
        Favdlg.DefaultContainer = DetailedQuery
        If Favdlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' After an OK from the dialog, the chosen path is read from the shared SaveFaveName.
        Fav = SaveFaveName
        If IsNothing(Fav) Then Exit Sub
        If Fav.Length = 0 Then Exit Sub
        FQ = String.Empty
        A = Fav.Split("\")
        Dim p As Integer
        ' The saved path must contain a \Favorites segment; text after it is split into a
        ' subfolder and the favorite name.
        p = InStr(Fav.ToUpper, "\FAVORITES")
        If p = 0 Then
            MsgBox("Error saving favorites.  Invalid path!")
            Exit Sub
        End If
        FQ = Fav
        ' p + 11 skips "\Favorites\" (ten characters plus the slash). Example:
        ' "X:\Data\Favorites\Sub\MyFav" gives p = 8 and FQ = "Sub\MyFav". That differs from the
        ' last part "MyFav", so FQ becomes "Sub". With no subfolder, FQ equals the name and the
        ' default Favorites folder under DefDir is used.
        FQ = Mid(FQ, p + 2 + 9, FQ.Length)
        If Not FQ.ToUpper = A(A.Length - 1).ToUpper Then
            FQ = Mid(FQ, 1, FQ.Length - (A(A.Length - 1).Length + 1))
        Else
            FQ = DefDir & "Favorites"
        End If
        Fav = A(A.Length - 1)
        ' Selected names go in ListView2 order.
        Dim s(0 To ListView2.Items.Count - 1) As String
        For i As Integer = 0 To ListView2.Items.Count - 1
            s(i) = ListView2.Items(i).Text
        Next
        If B.SaveFavorites(DetailedQuery, s, newitem, Fav, newitem.OtherParameters, FQ) = False Then
            MsgBox("Save Favorites Failed")
        Else
        End If
    End Sub

    ''' <summary>
    ''' Runs the same line parser as GetGlobalSelectionsDev, with FQ and Favname holding the field
    ''' and operator. It leaves SearchStuff, GlobalCollection and WhereParsed untouched. The result
    ''' is assigned only after every line parses; on an exception or the GoTo z exit, the caller
    ''' receives the function's default return value.
    ''' </summary>
    Private Function GetSearchParms2() As SearchParameters
        Dim A As String()
        Dim FQ, Favname As String
        Dim x3 As Integer

        Try
            Dim I2 As Integer
            Dim dat As String
            A = TextBox2.Text.Split(vbCrLf)
            Dim xc As Integer = 0
            Dim newitem As New SearchParameters

            For I2 = 0 To A.Length - 1
                If A(I2).Length > 0 Then
                    Dim andoroption As Integer
                    Dim z5 As Integer
                    Dim xs As String
                    Dim R As Integer
                    xs = A(I2)
                    R = InStr(xs, vbLf)
                    If R > 0 Then
                        xs = Mid(xs, R + 1, xs.Length)
                    End If
                    xs = Trim(xs)
                    z5 = 0
                    andoroption = 0
                    R = InStr(xs.ToUpper, "AND '")
                    If R = 1 Then
                        andoroption = 1
                    End If
                    R = InStr(xs.ToUpper, "OR '")
                    If R = 1 Then
                        andoroption = 2
                    End If
                    If andoroption > 0 Then
                        Dim zz As Integer
                        zz = InStr(xs, " '")
                        xs = Mid(xs, zz, xs.Length)
                    End If
                    ' GoTo z jumps to the end of the function without assigning a result.
                    If andoroption > 0 And A.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        GoTo z
                    End If
                    xs = Trim(xs)
                    R = InStr(2, xs, "'")
                    If R > 0 Then
                        FQ = Mid(xs, 1, R)
                        xs = Mid(xs, R + 1, xs.Length)
                        xs = Trim(xs)
                    End If
                    R = InStr(2, xs, " '")
                    If R > 0 Then
                        dat = Mid(xs, R, xs.Length)
                        xs = Mid(xs, 1, R - 1)
                        xs = Trim(xs)
                        Favname = Trim(xs)
                        dat = Trim(dat)
                        Favname = Trim(Favname)
                        FQ = Trim(FQ)
                    End If
                    ReDim Preserve newitem.Options(xc)
                    x3 = xc
                    newitem.Options(x3).Field1 = GetDropDownIndex(FQ)
                    newitem.Options(x3).op1 = Favname
                    newitem.Options(x3).field2 = dat.Replace("'", "")
                    newitem.Options(x3).andoroption = andoroption
                    FQ = String.Empty
                    Favname = String.Empty
                    dat = String.Empty
                    xc += 1
                End If
            Next
            ReDim newitem.OtherParameters(0)
            newitem.OtherParameters(0) = tbQueryString.Text
            GetSearchParms2 = newitem
        Catch ex As Exception
            MsgBox("Error in Where Statement ")
        End Try
z:
    End Function

    ''' <summary>
    ''' Strips every single quote from the name and compares it, ignoring case, against each Where1
    ''' item, returning the first matching position or -1. Example: "'Name'" is looked up as "Name".
    ''' </summary>
    Private Function GetDropDownIndex(ByVal vname As String) As Integer
        Dim Mstr As String
        Dim i As Integer

        Mstr = vname.Replace("'", "")
        For i = 0 To Where1.Items.Count - 1
            Dim q As String = Where1.Items(i)
            If q.ToUpper = Mstr.ToUpper Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Appends one where line, 'field' operator 'value', built from the three inputs. The first
    ''' line gets no prefix. After it, the AND/OR buttons appear with OR checked, and every later
    ''' line is prefixed by the chosen one. Example: Name, Contains, Office with AND checked gives
    ''' "AND 'Name' Contains 'Office'".
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim j As String

        j = "'" & Where1.Text & "' " & Whereopts.Text & " '" & WhereData.Text & "'"
        If rband.Visible = True Then
            If rband.Checked Then
                j = "AND " & j
            Else
                j = "OR " & j
            End If
        End If
        If TextBox2.Text.Length > 0 Then
            ' Lines are joined with vbCrLf, the separator the parsers split on.
            TextBox2.Text += vbCrLf & j
        Else
            TextBox2.Text = j
        End If
        If rband.Visible = False Then
            If TextBox2.Text.Length > 0 Then
                rband.Visible = True
                rbor.Visible = True
                rbor.Checked = True
            End If
        End If
        WhereData.Text = ""

    End Sub

    ''' <summary>
    ''' Clears the where text and hides the AND/OR buttons, so the next line added has no prefix
    ''' again.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TextBox2.Text = ""
        rband.Visible = False
        rbor.Visible = False
    End Sub

    Private Sub fqtab1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ListView2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Each column click flips between ascending and descending, with None treated as descending;
    ''' the clicked column in e is not consulted.
    ''' </summary>
    Private Sub ListView2_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView2.ColumnClick
        If ListView2.Sorting = Windows.Forms.SortOrder.Descending Or ListView2.Sorting = Windows.Forms.SortOrder.None Then
            ListView2.Sorting = Windows.Forms.SortOrder.Ascending
        Else
            ListView2.Sorting = Windows.Forms.SortOrder.Descending
        End If
        ListView2.Sort()
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        If ListView1.Sorting = Windows.Forms.SortOrder.Descending Or ListView1.Sorting = Windows.Forms.SortOrder.None Then
            ListView1.Sorting = Windows.Forms.SortOrder.Ascending
        Else
            ListView1.Sorting = Windows.Forms.SortOrder.Descending
        End If
        ListView1.Sort()
    End Sub

    ''' <summary>
    ''' Picks the help topic by query name, with a general features page for every type other than
    ''' installed programs.
    ''' </summary>
    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click
        Select Case DetailedQuery.ToUpper
            Case "INSTALLED PROGRAMS"
                Help.ShowHelp(Me, HelpFile, "InstalledApps.htm")
            Case Else
                Help.ShowHelp(Me, HelpFile, "lbfeatures.htm")
        End Select
    End Sub

End Class
