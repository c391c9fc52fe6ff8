' Runs a modal dialog where the user picks target devices or domains and describes a file query: a
' path, a file mask, a recursion depth and a list of where-clauses. FrmInit runs from the
' constructor and fills the source list (ListView1) from either the domain lists or the main
' form's device list. It also fills the chosen list (ListView2), and the add and remove handlers
' move rows between the two while keeping names unique in the target. On OK, GetSearchParms2
' parses the where-clause text and GetTempProps packs the path options into one tab-separated
' string. The path and recursion settings are then written to the registry under AppRegParmPath,
' and the chosen names are queued into GlobalCollection while the GlobalInUse flag is held. The
' shared DetailedQuery value picks the titles, registry value names, favorites handling and help
' topics throughout.
Option Strict Off
Option Explicit On 
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System
Imports System.DirectoryServices
Imports ActiveDs 'ActiveDs 2.5 Type Library
Imports System.IO

Public Class FileQuery2

    ''' <summary>
    ''' Builds the controls and then runs FrmInit, so both lists are filled before Load runs; the
    ''' title set here is replaced in Load.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Text = DetailedQuery
        FrmInit()


        'Add any initialization after the InitializeComponent() call

    End Sub

    Private DUMMY = "_DUMMY" 'keep this at end of list of global dim statements
    Private Initialized As Boolean = False
    ''' <summary>
    ''' Holds the SearchStuff value that FrmInit copies when the dialog is created.
    ''' </summary>
    Private SearchParms As SearchParameters
    Private SelDeviceList As New Queue
    ''' <summary>
    ''' True when DetailedQuery is "DOMAIN USERS" or "DOMAINGROUPS"; the lists then hold workgroups
    ''' and domains instead of devices, and the device filters are disabled.
    ''' </summary>
    Private DoingDomains As Boolean = False
    ''' <summary>
    ''' Sets the title from DetailedQuery, using a readable title for "FILEPROPS", then restores
    ''' saved settings and fills the where-clause builder.
    ''' </summary>
    Private Sub FileQuery2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = GLobals.DetailedQuery
        If GLobals.DetailedQuery.ToUpper = "FILEPROPS" Then Me.Text = "File Properties"
        ' Restores the last path and recursion choice for this query type before the clause
        ' controls are filled.
        GetFileRegSetting()
        ' Order matters. GetDropDownIndex turns a clause's field name into its position in this
        ' list, and that position is stored as Options(J).Field1, so reordering or inserting names
        ' changes what stored indexes mean.
        Where1.Items.Clear()
        Where1.Items.Add("Device")
        Where1.Items.Add("Path")
        Where1.Items.Add("File")
        Where1.Items.Add("Product Name")
        Where1.Items.Add("Product Version")
        Where1.Items.Add("Company Name")
        Where1.Items.Add("File Version")
        Where1.Items.Add("File Description")
        Where1.Items.Add("Original FileName")
        Where1.Items.Add("Legal CopyRight")
        Where1.Items.Add("Internal Name")
        Where1.Items.Add("Debug")
        Where1.Items.Add("Filesize")
        Where1.Items.Add("Created")
        Where1.Items.Add("Modified")
        Where1.Text = Where1.Items(0)

        ' Button5_Click copies the operator text into each clause unchanged, and GetSearchParms2
        ' passes it on as op1, so renaming an entry changes the operator text that consumers
        ' receive.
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
    End Sub
    ''' <summary>
    ''' Fills the domain filter with "All" followed by every workgroup, NT domain and Active
    ''' Directory domain, then fills the fixed list of device-type filters.
    ''' </summary>
    Private Sub ShowDomainTypes()
        ddbDomains.Items.Clear()
        ddbDevices.Items.Clear()
        ddbDomains.Items.Add("All")
        Dim adnames As String
        Dim V As Int32
        For V = 0 To Win_WorkGroups.Count - 1
            ddbDomains.Items.Add(Win_WorkGroups(V).Name)
        Next
        For V = 0 To NT_DomainList.Count - 1
            ddbDomains.Items.Add(NT_DomainList(V).Name)
        Next
        ' Active Directory domains are shown by the fully qualified name that ADDevClass returns,
        ' passed through FixName, so they match the names FrmInit and SelectionChanged put in
        ' ListView1.
        Dim ADT As New ADDevClass
        For V = 0 To AD_DomainList.Count - 1
            adnames = ADT.GetDomainFQDN(AD_DomainList(V).Name)
            ddbDomains.Items.Add(FixName(adnames))
        Next


        ' Index 0 is always "All", which GetFromList treats as no domain restriction. Setting Text
        ' to an item can raise SelectedIndexChanged and so run SelectionChanged.
        If ddbDomains.Items.Count > 0 Then ddbDomains.Text = ddbDomains.Items(0)


        ' These labels must match the Case strings in SelectionChanged, which maps each label to
        ' one or more device-type codes.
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
    ''' Rebuilds ListView1 from the current filters, then takes out every source row whose name is
    ''' already in the chosen list.
    ''' </summary>
    Private Sub RefreshAllDevs()

        Dim V As Int32

        Dim I As Integer
        Dim lvi As ListViewItem
        If DoingDomains Then
            Dim lv(1) As String
            Dim lvii As ListViewItem
            Select Case ddbDomains.SelectedIndex
                Case 0  'all
                    ListView1.Items.Clear()
                    For V = 0 To Win_WorkGroups.Count - 1
                        lv(0) = Win_WorkGroups(V).Name
                        lv(1) = "Workgroup"
                        lvi = New ListViewItem(lv)
                        ListView1.Items.Add(lvi)

                    Next
                    For V = 0 To NT_DomainList.Count - 1
                        lv(0) = NT_DomainList(V).Name
                        lv(1) = "NT Domain"
                        lvii = New ListViewItem(lv)
                        ListView1.Items.Add(lvii)
                    Next
                    Dim ADT As New ADDevClass


                    For V = 0 To AD_DomainList.Count - 1
                        lv(0) = FixName(ADT.GetDomainFQDN(AD_DomainList(V).Name))
                        lv(1) = "AD"
                        Dim lviad As New ListViewItem(lv)
                        ListView1.Items.Add(lviad)
                    Next
                    If ddbDomains.Items.Count > 0 Then ddbDomains.Text = ddbDomains.Items(0)
            End Select
        Else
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
                Case "NON Windows"
                    GetFromList("NON WINDOWS")
                Case "Windows Devices"
                    GetFromList("WINDOWS")
                Case "Servers"
                    GetFromList("SERVER")
            End Select

        End If
        ' Names are compared by display text only. ListView1 is scanned backwards so that RemoveAt
        ' does not shift rows still to be checked, and every duplicate of a chosen name is
        ' removed.
        For V = 0 To ListView2.Items.Count - 1
            For I = ListView1.Items.Count - 1 To 0 Step -1
                If ListView1.Items(I).Text = ListView2.Items(V).Text Then
                    ListView1.Items.RemoveAt(I)
                End If
            Next I
        Next V

    End Sub
    ''' <summary>
    ''' Appends to ListView1 each main-list row whose type column (SubItem 1) equals S, ignoring
    ''' case, and whose domain column (SubItem 2) equals the selected domain, or any domain while
    ''' "All" is selected. It adds nothing in domain mode, never clears ListView1 and never checks
    ''' for duplicates, so callers clear the list first and call it once per type code.
    ''' </summary>
    Private Sub GetFromList(ByVal S As String)
        Dim V As Integer
        Dim UseProgressBar As Boolean


        ' An empty main list leaves ListView1 untouched and the progress bar hidden.
        If MainForm.ListView1.Items.Count = 0 Then Exit Sub


        ' The bar only appears for more than 200 rows; for example, 350 rows give a bar from 0 to
        ' 350 that is updated once per row.
        If MainForm.ListView1.Items.Count > 200 Then
            UseProgressBar = True
        End If

        If UseProgressBar Then
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = MainForm.ListView1.Items.Count
            ProgressBar1.Visible = True
        End If
        Dim lvi As ListViewItem


        Dim sa(1) As String

        For V = 0 To MainForm.ListView1.Items.Count - 1
            If UseProgressBar Then ProgressBar1.Value = V
            DoEvents()
            If MainForm.ListView1.Items(V).SubItems(1).Text.ToUpper = S.ToUpper Then

                If Not DoingDomains Then
                    If MainForm.ListView1.Items(V).SubItems(2).Text.ToUpper = ddbDomains.Text.ToUpper Or ddbDomains.Text.ToUpper = "ALL" Then
                        ' Only the name and the type are copied; the domain column is not carried
                        ' into ListView1.
                        sa(0) = MainForm.ListView1.Items(V).Text
                        sa(1) = MainForm.ListView1.Items(V).SubItems(1).Text
                        lvi = New ListViewItem(sa)
                        ListView1.Items.Add(lvi)
                    End If
                End If
            End If
        Next
        If UseProgressBar Then
            ProgressBar1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Picks the mode from DetailedQuery and fills both lists once, when the dialog is created.
    ''' After that, the add, remove and filter handlers keep the lists up to date.
    ''' </summary>
    Private Sub FrmInit()
        Initialized = True
        ListView1.Items.Clear()
        ListView2.Items.Clear()
        Select Case DetailedQuery.ToUpper
            Case "DOMAIN USERS", "DOMAINGROUPS"
                DoingDomains = True
            Case Else
                DoingDomains = False
        End Select

        ' Domain mode lists every workgroup, NT domain and AD domain, with the kind of entry in
        ' the second column.
        If DoingDomains Then
            ListView1.Items.Clear()
            Dim V As Int32
            Dim lv(1) As String

            Dim lvi As ListViewItem
            Dim lvii As ListViewItem
            For V = 0 To Win_WorkGroups.Count - 1
                lv(0) = Win_WorkGroups(V).Name
                lv(1) = "Workgroup"

                lvi = New ListViewItem(lv)
                ListView1.Items.Add(lvi)

            Next
            For V = 0 To NT_DomainList.Count - 1
                lv(0) = NT_DomainList(V).Name
                lv(1) = "NT Domain"
                lvii = New ListViewItem(lv)
                ListView1.Items.Add(lvii)
            Next
            Dim ADT As New ADDevClass
            Dim lv1(1) As String
            Dim lviad As ListViewItem

            For V = 0 To AD_DomainList.Count - 1
                lv1(0) = FixName(ADT.GetDomainFQDN(AD_DomainList(V).Name))
                lv1(1) = "AD"

                lviad = New ListViewItem(lv1)
                ListView1.Items.Add(lviad)
            Next
            ' Domain mode does not use the domain and device filters, so both combo boxes are
            ' locked.
            ddbDomains.Enabled = False
            ddbDevices.Enabled = False
        Else

            Dim V As Int32
            Dim sa(1) As String

            Dim lvi As ListViewItem
            ' Rows selected on the main form start out in the chosen list and the rest in the
            ' source list; selecting 3 of 40 devices opens the dialog with 3 chosen and 37
            ' available.
            For V = 0 To MainForm.ListView1.Items.Count - 1

                sa(0) = MainForm.ListView1.Items(V).Text
                sa(1) = MainForm.ListView1.Items(V).SubItems(1).Text


                lvi = New ListViewItem(sa)
                If Not MainForm.ListView1.Items(V).Selected Then
                    ListView1.Items.Add(lvi)
                Else
                    ListView2.Items.Add(lvi)
                End If
            Next
        End If

        ' ShowDomainTypes runs last, so the filter combo boxes are filled after both lists already
        ' hold their rows.
        SearchParms = SearchStuff

        ShowDomainTypes()


    End Sub


    ''' <summary>
    ''' Moves the selected source rows into the chosen list and removes them from ListView1.
    ''' </summary>
    Private Sub lvAddtoSelected()
        Dim i As Integer
        Dim j As Integer
        Dim found As Boolean
        Dim srt(0 To 0) As Integer
        Dim ii As Integer

        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        ' The Catch swallows every error, so a failure part way through leaves the rows already
        ' moved where they are.
        Try
            Dim s1 As Integer = 0
            ' srt takes a snapshot of the selected indexes before any row is removed, because
            ' removing rows changes SelectedIndices.
            ReDim srt(ListView1.SelectedIndices.Count - 1)
            ii = 0

            For Each I In ListView1.SelectedIndices
                srt(ii) = I
                ii += 1
            Next

            ' Walking the indexes backwards removes higher rows first, so the lower indexes still
            ' to be handled keep pointing at the same rows.
            For j = srt.Length - 1 To 0 Step -1
                found = False
                For i = ListView2.Items.Count - 1 To 0 Step -1
                    If srt(j) < ListView1.Items.Count Then
                        If ListView2.Items(i).Text = ListView1.Items(srt(j)).Text Then
                            found = True
                            Exit For
                        End If
                    End If
                    If found Then
                        Exit For
                    End If
                Next
                ' A name that is already chosen is not added a second time, but its source row is
                ' still removed.
                If Not found Then
                    Dim sa(1) As String
                    sa(0) = ListView1.Items(srt(j)).Text
                    sa(1) = ListView1.Items(srt(j)).SubItems(1).Text

                    Dim lvi As ListViewItem = New ListViewItem(sa)
                    ListView2.Items.Add(lvi)
                End If


                ListView1.Items(srt(j)).Remove()
            Next


        Catch ex As Exception

        End Try


    End Sub

    Private Sub lvAddtoSelectedO()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        Dim i As Integer
        Dim j As Integer
        Dim found As Boolean
        Dim srt(0 To 0) As Integer
        Dim s1 As Integer = 0
        ReDim srt(ListView1.SelectedIndices.Count - 1)
        For i = 0 To ListView1.SelectedIndices.Count - 1
            Dim y As Integer = ListView1.SelectedIndices(i)
            srt(i) = y
        Next

        For j = srt.Length - 1 To 0
            found = False
            For i = ListView2.Items.Count - 1 To 0 Step -1
                If srt(j) < ListView2.Items.Count Then
                    If ListView2.Items(i).Text = ListView1.Items(srt(j)).Text Then
                        found = True
                        Exit For
                    End If
                End If
                If found Then
                    Exit For
                End If
            Next
            If Not found Then
                Dim sa(1) As String
                sa(0) = ListView1.Items(srt(j)).Text
                sa(1) = ListView1.Items(srt(j)).SubItems(1).Text

                Dim lvi As ListViewItem = New ListViewItem(sa)
                ListView2.Items.Add(lvi)
            End If


            ListView1.Items(srt(j)).Remove()
        Next


    End Sub

    ''' <summary>
    ''' Same move as double-clicking a source row.
    ''' </summary>
    Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        lvAddtoSelected()
    End Sub

    ''' <summary>
    ''' Moves the selected chosen rows back to ListView1, adding each name only if ListView1 does
    ''' not already hold it.
    ''' </summary>
    Private Sub lvRemoveFromSelected()
        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        Dim i, j, srt(0) As Integer
        Dim v, s1 As Integer
        Dim found As Boolean
        Dim srtd As IEnumerator
        s1 = 0
        Try
            ' The indexes are read through an enumerator into srt before anything is removed, then
            ' handled from last to first, as in lvAddtoSelected.
            ReDim srt(ListView2.SelectedItems.Count - 1)
            srtd = ListView2.SelectedIndices.GetEnumerator
            Do While srtd.MoveNext
                v = srtd.Current
                srt(s1) = v
                s1 += 1
            Loop

            For i = srt.Length - 1 To 0 Step -1
                found = False

                For j = ListView1.Items.Count - 1 To 0 Step -1

                    If srt(i) < ListView2.Items.Count Then
                        If ListView1.Items(j).Text = ListView2.Items(srt(i)).Text Then
                            found = True
                            Exit For
                        End If
                    End If
                    If found Then
                        Exit For
                    End If
                Next
                ' A returned row joins ListView1 even if it does not match the current domain or
                ' device filter; the next SelectionChanged rebuilds the list from the filters.
                If Not found Then
                    Dim sa(1) As String
                    sa(0) = ListView2.Items(srt(i)).Text
                    sa(1) = ListView2.Items(srt(i)).SubItems(1).Text
                    Dim lvi As ListViewItem = New ListViewItem(sa)
                    ListView1.Items.Add(lvi)
                End If

                ListView2.Items(srt(i)).Remove()
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lvRemoveFromSelectedO()
        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        Dim i, j, srt(0 To 0) As Integer
        Dim v, s1 As Integer
        Dim found As Boolean



        ReDim srt(ListView2.SelectedItems.Count - 1)
        s1 = 0

        For v = 0 To ListView2.SelectedIndices.Count - 1
            Dim y As Integer = ListView2.SelectedIndices(v)
            srt(v) = y
        Next

        For i = srt.Length - 1 To 0
            found = False

            For j = ListView1.Items.Count - 1 To 0 Step -1

                If srt(i) < ListView2.Items.Count Then
                    If ListView1.Items(j).Text = ListView2.Items(srt(i)).Text Then
                        found = True
                        Exit For
                    End If
                End If
                If found Then
                    Exit For
                End If
            Next
            If Not found Then
                Dim sa(1) As String
                sa(0) = ListView2.Items(srt(i)).Text
                sa(1) = ListView2.Items(srt(i)).SubItems(1).Text

                Dim lvi As ListViewItem = New ListViewItem(sa)
                ListView1.Items.Add(lvi)
            End If

            ListView2.Items(srt(i)).Remove()
        Next


    End Sub

    Private Sub bRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemove.Click
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Moves every source row to the chosen list, walking backwards so RemoveAt skips nothing.
    ''' Names already chosen are removed from the source without being added again.
    ''' </summary>
    Private Sub bAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAddAll.Click
        Dim X As Integer
        Dim V As Integer
        Dim found As Boolean
        For V = ListView1.Items.Count - 1 To 0 Step -1
            found = False
            For X = 0 To ListView2.Items.Count - 1
                If ListView2.Items(X).Text = ListView1.Items(V).Text Then
                    found = True
                    Exit For
                End If
                If found Then
                    Exit For
                End If
            Next
            If Not found Then
                Dim sa(1) As String
                sa(0) = ListView1.Items(V).Text
                sa(1) = ListView1.Items(V).SubItems(1).Text

                Dim lvi As ListViewItem = New ListViewItem(sa)
                ListView2.Items.Add(lvi)
            End If

            ListView1.Items.RemoveAt(V)
        Next

    End Sub

    ''' <summary>
    ''' Moves every chosen row back to ListView1 from last to first, adding a name only if ListView1
    ''' does not already hold it.
    ''' </summary>
    Private Sub bRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemoveAll.Click
        Dim X As Integer
        Dim V As Integer
        Dim found As Boolean
        For X = ListView2.Items.Count - 1 To 0 Step -1
            found = False
            For V = 0 To ListView1.Items.Count - 1
                If ListView2.Items(X).Text = ListView1.Items(V).Text Then
                    found = True
                    Exit For
                End If
                If found Then
                    Exit For
                End If
            Next
            If Not found Then
                Dim sa(1) As String
                sa(0) = ListView2.Items(X).Text
                sa(1) = ListView2.Items(X).SubItems(1).Text

                Dim lvi As ListViewItem = New ListViewItem(sa)
                ListView1.Items.Add(lvi)
            End If

            ListView2.Items.RemoveAt(X)
        Next

    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Double-clicking a source row moves the selection into the chosen list.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        lvAddtoSelected()
    End Sub

    ''' <summary>
    ''' Double-clicking a chosen row moves the selection back to the source list.
    ''' </summary>
    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        lvRemoveFromSelected()
    End Sub
    ''' <summary>
    ''' Clears and refills ListView1 from the domain and device filters, hides names that are
    ''' already chosen, and updates the AllCount label.
    ''' </summary>
    Private Sub SelectionChanged()
        ListView1.Items.Clear()

        Dim V As Integer

        If DoingDomains Then

            Dim lv(1) As String

            Dim lvi As ListViewItem
            Dim lvii As ListViewItem

            ' In domain mode only index 0 ("All") refills the list; any other index leaves
            ' ListView1 empty after the clear above.
            Select Case ddbDomains.SelectedIndex
                Case 0  'all
                    ListView1.Items.Clear()
                    For V = 0 To Win_WorkGroups.Count - 1
                        lv(0) = Win_WorkGroups(V).Name
                        lv(1) = "Workgroup"
                        lvi = New ListViewItem(lv)
                        ListView1.Items.Add(lvi)

                    Next
                    For V = 0 To NT_DomainList.Count - 1
                        lv(0) = NT_DomainList(V).Name
                        lv(1) = "NT Domain"
                        lvii = New ListViewItem(lv)
                        ListView1.Items.Add(lvii)
                    Next
                    Dim ADT As New ADDevClass

                    For V = 0 To AD_DomainList.Count - 1
                        lv(0) = FixName(ADT.GetDomainFQDN(AD_DomainList(V).Name))
                        lv(1) = "AD"
                        Dim lviad As New ListViewItem(lv)
                        ListView1.Items.Add(lviad)
                    Next
                    If ddbDomains.Items.Count > 0 Then ddbDomains.Text = ddbDomains.Items(0)
            End Select
        Else

            ' Each filter label maps to the type codes that GetFromList matches, and different
            ' spellings of one type are all collected; "Domain Controllers", for example, gathers
            ' DC, PDC, PrimaryDC, BackupDC and BDC rows.
            Select Case ddbDevices.Text
                Case "All"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("Server")
                    GetFromList("WorkStation")
                    GetFromList("PrimaryDC")
                    GetFromList("BackupDC")
                    GetFromList("Windows")
                    GetFromList("NON WINDOWS")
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
                Case "NON Windows", "NON NT based Windows Devices"
                    GetFromList("NON WINDOWS")
                Case "Windows"
                    GetFromList("WINDOWS")
                Case "Servers"
                    GetFromList("Server")
            End Select

        End If
        ' Removes the first source row that matches each chosen name, so a device does not show in
        ' both lists. AllCount then shows what is left, for example 37 when 40 matched and 3 were
        ' chosen.
        Dim V1 As Integer
        For V1 = 0 To ListView2.Items.Count - 1
            For V = ListView1.Items.Count - 1 To 0 Step -1
                If ListView2.Items(V1).Text = ListView1.Items(V).Text Then

                    ListView1.Items(V).Remove()
                    Exit For
                End If
            Next
        Next
        AllCount.Text = "Devices:" & ListView1.Items.Count.ToString

    End Sub
    ''' <summary>
    ''' Changing either filter rebuilds the source list.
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
    ''' Closes without writing the registry, the queue or SearchStuff.
    ''' </summary>
    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the names in the chosen list into the shared GlobalCollection queue, taking the
    ''' GlobalInUse flag for the duration.
    ''' </summary>
    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)
        Dim GlIsRunning As GlInUse
        If GlobalInUse Then
            GlIsRunning = New GlInUse
            GlIsRunning.Show()
        End If

        ' Loops while another part of the program holds GlobalInUse, pumping messages so the
        ' interface and the holder can go on working.
        Do While GlobalInUse
            System.Windows.Forms.Application.DoEvents()
        Loop
        ' The Try covers the case where no waiting window was created because the flag was already
        ' free.
        Try
            If GlIsRunning.Visible Then GlIsRunning.Close()
        Catch ex As Exception

        End Try
        ' Holding the flag while enqueueing keeps other users of GlobalCollection out; the names
        ' go in ListView2's current display order.
        GlobalInUse = True
        Dim V As Int32
        For V = 0 To ListView2.Items.Count - 1
            If DoingDomains Then
                GlobalCollection.Enqueue(ListView2.Items(V).Text)

            Else
                GlobalCollection.Enqueue(ListView2.Items(V).Text)

            End If
        Next

        GlobalInUse = False
    End Sub

    ''' <summary>
    ''' Checks that something is chosen and that the query parses, then saves the settings, queues
    ''' the names, publishes the parameters and closes the dialog with OK.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click
        If ListView2.Items.Count = 0 Then
            MsgBox("No devices selected.  Click Cancel or modify your search criterea")
            Exit Sub
        End If
        Dim OkParms As SearchParameters = GetSearchParms2()
        ' A parse error or a zero recursion count leaves OtherParameters unset, so the dialog
        ' stays open for correction.
        If OkParms.OtherParameters Is Nothing Then Exit Sub
        ' The order matters: settings are saved and names queued before SearchStuff is replaced
        ' and DialogResult closes the modal dialog.
        SetFileRegSetting()
        GetGlobalSelectionsDev(DetailedQuery)

        SearchStuff = OkParms

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

  
    Private Sub ddbDomains_MouseUp(ByVal Sender As System.Object, ByVal E As System.Windows.Forms.MouseEventArgs) Handles ddbDomains.MouseUp

    End Sub

    Private Sub TreeView1_AfterSelect(ByVal Sender As System.Object, ByVal E As System.Windows.Forms.TreeViewEventArgs)

        Select Case E.Node.ImageIndex

            Case 1
                Exit Select
            Case 2
                Exit Select
        End Select

    End Sub

    ''' <summary>
    ''' Opens the folder browser on the selected device and turns the folder it returns into a path
    ''' plus "\*.*" in tbQueryString.
    ''' </summary>
    Private Sub bnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnBrowse.Click
        ' Cleared first so that a path left over from an earlier browse is not reused; a selection
        ' in the source list wins over one in the chosen list.
        GLobals.FileSelPath = ""

        If ListView1.SelectedIndices.Count > 0 Then
            GLobals.FileStartDev = ListView1.SelectedItems(0).Text
        ElseIf ListView2.SelectedIndices.Count > 0 Then
            GLobals.FileStartDev = ListView2.SelectedItems(0).Text
        Else
            MsgBox("You have to click on a device to browse")
            Exit Sub
        End If

        Dim BSD As New fileDirSelect
        If BSD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim CD As String = GLobals.FileSelPath
            Dim V As Integer
            ' The search starts at the third character, so the two leading characters are skipped.
            ' For "\\PC1\C$\Logs" the first backslash found is at 6, which gives "C$\Logs\*.*".
            V = InStr(3, GLobals.FileSelPath, "\")
            If V > 0 Then
                tbQueryString.Text = Mid(GLobals.FileSelPath, V + 1, Len(GLobals.FileSelPath)) & "\*.*"
            Else
                tbQueryString.Text = GLobals.FileSelPath & "\*.*"
            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the file exclusions dialog modally, owned by this form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim frmExcl As New FileExclusions
        frmExcl.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Saves the chosen names and the current query as a favorite, under the folder and name picked
    ''' in frmAddFavs.
    ''' </summary>
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        Dim FF As New LBFavs
        ' The where-clauses and path options are parsed before the empty-list check, so parse
        ' messages can appear even when nothing is saved.
        Dim SaveX As SearchParameters = GetSearchParms2()

        If ListView2.Items.Count = 0 Then Exit Sub
        Dim FavDlg As New frmAddFavs

        FavDlg.DefaultContainer = DetailedQuery
        If FavDlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        'call at this level so we can use compound names
        Dim name As String = LANBmain.SaveFaveName

        If name Is Nothing Then Exit Sub
        If name.Length = 0 Then Exit Sub
        Dim str() As String
        Dim favoritepath As String = String.Empty
        str = name.Split("\")
        ' n is the position of the backslash in front of "FAVORITES", found without regard to
        ' case; a name with no Favorites folder in it is refused.
        Dim n As Int32 = InStr(name.ToUpper, "\FAVORITES")
        If n = 0 Then
            MsgBox("Error saving favorites.  Invalid path!")
            Exit Sub
        End If
        favoritepath = name
        ' n + 11 skips the 11 characters of "\Favorites\". For "D:\App\Favorites\Daily\Logs1", n
        ' is 7 and the rest is "Daily\Logs1"; dropping the last segment "Logs1" and its backslash
        ' leaves the folder "Daily".
        favoritepath = Mid(favoritepath, n + 11, favoritepath.Length)
        ' A name straight under Favorites, with no folder between, is saved in Favorites itself.
        If favoritepath.ToUpper <> str(str.Length - 1).ToUpper Then
            favoritepath = Mid(favoritepath, 1, favoritepath.Length - (str(str.Length - 1).Length + 1))
        Else
            favoritepath = DefDir & "Favorites"
        End If

        ' Only the last path segment is kept as the favorite's own name.
        name = (str(str.Length - 1))
        Dim V As Int32
        ' selarr lists the chosen names in their current order.
        Dim selarr(ListView2.Items.Count - 1) As String


        For V = 0 To ListView2.Items.Count - 1

            selarr(V) = ListView2.Items(V).Text
        Next


        ' Only FILEPROPS saves the packed path options as extra data; FILECONTENTS and FILECOMPARE
        ' pass Nothing, and other query types save nothing.
        Select Case DetailedQuery.ToUpper
            Case "FILEPROPS"
                If Not FF.SaveFavorites(DetailedQuery, selarr, SaveX, name, SaveX.OtherParameters, favoritepath) Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "FILECONTENTS"
                If Not FF.SaveFavorites(DetailedQuery, selarr, SaveX, name, Nothing, favoritepath) Then
                    MsgBox("Save Favorites Failed")
                End If
            Case "FILECOMPARE"
                If Not FF.SaveFavorites(DetailedQuery, selarr, SaveX, name, Nothing, favoritepath) Then
                    MsgBox("Save Favorites Failed")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Turns the path box and the recursion controls into a result whose single OtherParameters
    ''' entry packs path, mask and recursion settings.
    ''' </summary>
    Private Function GetTempProps() As SearchParameters
        'need to retrieve other parameters
        Dim F As FilePropertyStruct
        Dim tempdevreturn As SearchParameters
        Dim S As String = tbQueryString.Text
        ' The last backslash segment is the file mask only if it contains "*". "C$\Logs\*.log"
        ' gives DevicePaths "C$\Logs" and DeviceMask "*.log". "C$\Logs" gives DevicePaths
        ' "C$\Logs" and mask "*.*". A mask alone, such as "*.dll", gives an empty path.
        Dim DevPath() As String = S.Split("\")
        Dim I As Integer = DevPath.GetUpperBound(0)

        If InStr(1, DevPath(I), "*") > 0 Then
            F.DeviceMask = DevPath(I)
            F.DevicePaths = Mid(S, 1, Math.Max(0, Len(S) - (Len(DevPath(I)) + 1)))

        Else
            F.DevicePaths = S
            F.DeviceMask = "*.*"
        End If

        ' Recurse-all stores a count of 0. Recurse-only reads the count from tbreccount through
        ' Val, so text that is not a number gives 0 and is refused.
        If rbrecall.Checked Then
            F.recall = True
            F.reconly = False
            F.reccount = 0
        Else
            F.reconly = True
            F.recall = False
            F.reccount = Val(tbreccount.Text)
            If F.reccount = 0 Then
                MsgBox("The recursive count must be at least 1")
                ' Leaving here returns a result with no OtherParameters, and GetSearchParms2 then
                ' fails when it reads element 0.
                Exit Function
            End If
        End If
        tempdevreturn.QueryType = DetailedQuery
        ReDim tempdevreturn.OtherParameters(0)
        ' Five tab-separated fields: paths, mask, recall, reconly and count. "C$\Logs\*.log" with
        ' a depth of 2 gives "C$\Logs", "*.log", "False", "True" and "2".
        tempdevreturn.OtherParameters(0) = F.DevicePaths & ControlChars.Tab & F.DeviceMask & ControlChars.Tab & F.recall.ToString & ControlChars.Tab & F.reconly.ToString & ControlChars.Tab & F.reccount.ToString

        Return tempdevreturn
    End Function

    ''' <summary>
    ''' Parses each line of TextBox2 into one entry of Options and adds the packed path options from
    ''' GetTempProps. For "OR 'Path' Contains 'Logs'" it yields Field1 1, op1 "Contains", field2
    ''' "Logs" and andoroption 2.
    ''' </summary>
    Private Function GetSearchParms2() As SearchParameters

        Dim str() As String
        Dim Tempstr As String
        Dim V As Int32
        Dim vname As String
        Dim op1 As String
        Dim field2 As String


        Dim tempresult As SearchParameters
        Dim tempanded As Integer

        Try
            ' Button5_Click separates clauses with vbCrLf, so splitting on Cr leaves a Lf at the
            ' start of every piece after the first, which the next lines remove.
            str = TextBox2.Text.Split(ControlChars.Cr)
            Dim J As Integer = 0

            For V = 0 To str.GetUpperBound(0)

                If str(V).Length > 0 Then
                    Tempstr = str(V)
                    Dim L2 As Integer = InStr(Tempstr, ControlChars.Lf)
                    If L2 > 0 Then Tempstr = Mid(Tempstr, L2 + 1, Tempstr.Length)
                    Tempstr = Trim(Tempstr)
                    Dim parmValue As Int32 = 0
                    tempanded = 0
                    ' A leading "AND '" sets andoroption to 1 and "OR '" sets it to 2; the
                    ' connector is then cut off at the first " '". A first clause keeps 0.
                    Dim N As Int32 = InStr(Tempstr.ToUpper, "AND '")
                    If N = 1 Then tempanded = 1
                    N = InStr(Tempstr.ToUpper, "OR '")
                    If N = 1 Then tempanded = 2
                    If tempanded > 0 Then
                        N = InStr(Tempstr, " '")
                        Tempstr = Mid(Tempstr, N, Tempstr.Length)
                    End If
                    If tempanded > 0 And str.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Function
                    End If
                    Tempstr = Trim(Tempstr)
                    ' The second quote closes the field name. For "'Path' Contains 'Logs'" it is
                    ' at 6, giving vname "'Path'" and leaving "Contains 'Logs'".
                    N = InStr(2, Tempstr, "'")

                    If N > 0 Then
                        vname = Mid(Tempstr, 1, N)
                        Tempstr = Mid(Tempstr, N + 1, Tempstr.Length)
                        Tempstr = Trim(Tempstr)
                    End If
                    ' The first " '" after the operator splits it from the value. Here it is at 9,
                    ' giving op1 "Contains" and field2 "'Logs'", whose quotes are then removed.
                    N = InStr(2, Tempstr, " '")
                    If N > 0 Then
                        field2 = Mid(Tempstr, N, Tempstr.Length)
                        Tempstr = Mid(Tempstr, 1, N - 1)
                        Tempstr = Trim(Tempstr)
                        op1 = Trim(Tempstr)
                        field2 = Trim(field2)

                        op1 = Trim(op1)
                        vname = Trim(vname)
                    End If


                    ' Options grows by one for each non-empty line and keeps clause order; Field1
                    ' is -1 when the field name is not in Where1.
                    ReDim Preserve tempresult.Options(J)
                    With tempresult.Options(J)
                        .Field1 = GetDropDownIndex(vname)
                        .op1 = op1
                        .field2 = field2.Replace("'", "")


                        .andoroption = tempanded
                    End With
                    ' Reset so a line that fails to split does not reuse the previous clause's
                    ' parts.
                    vname = String.Empty
                    op1 = String.Empty
                    field2 = String.Empty
                    J += 1
                End If
            Next V
            Dim TEMPPROPS As SearchParameters
            ' The single packed string from GetTempProps becomes this result's only
            ' OtherParameters entry.
            TEMPPROPS = GetTempProps()

            ReDim tempresult.OtherParameters(0)
            tempresult.OtherParameters(0) = TEMPPROPS.OtherParameters(0)

            Return tempresult

        Catch ex As Exception
            ' After any exception the message is shown and the function ends without a return
            ' value, so the caller gets a result whose OtherParameters is Nothing.
            MsgBox("Error in Where Statement ")
        End Try

    End Function
    ''' <summary>
    ''' Returns the Where1 position of a field name, ignoring quotes and case; "'file'" gives 2 and
    ''' an unknown name gives -1.
    ''' </summary>
    Private Function GetDropDownIndex(ByVal vname As String) As Integer

        Dim V As Integer
        Dim sx1 As String = vname.Replace("'", "")
        Dim sx2 As String
        For V = 0 To Where1.Items.Count - 1

            sx2 = CStr(Where1.Items.Item(V))
            If sx2.ToUpper = sx1.ToUpper Then
                Return V
            End If

        Next V
        Return -1


    End Function


    ''' <summary>
    ''' Appends one clause, built from the three builder controls, to TextBox2 and clears the value
    ''' box for the next clause.
    ''' </summary>
    Private Sub Button5_Click(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles Button5.Click

        Dim FullN As String


        ' Clauses take the form 'Field' Operator 'Value', which is the form GetSearchParms2
        ' parses.
        FullN = "'" & Where1.Text & "' " & Whereopts.Text & " '" & WhereData.Text & "'"

        ' The AND/OR buttons stay hidden until a first clause exists, so only later clauses get a
        ' connector prefix.
        If rband.Visible Then
            If rband.Checked Then
                FullN = "AND " & FullN
            Else
                FullN = "OR " & FullN
            End If
        End If

        If TextBox2.Text.Length > 0 Then
            TextBox2.Text = TextBox2.Text & vbCrLf & FullN
        Else
            TextBox2.Text = FullN
        End If

        ' After the first clause the connector buttons appear, with OR selected by default.
        If Not rband.Visible Then
            If TextBox2.Text.Length > 0 Then
                rband.Visible = True
                rbor.Visible = True
                rbor.Checked = True
            End If
        End If
        WhereData.Text = ""

    End Sub

    ''' <summary>
    ''' Clears every clause and hides the connector buttons, so the next clause is treated as the
    ''' first.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        TextBox2.Text = ""
        rband.Visible = False
        rbor.Visible = False
    End Sub
    ''' <summary>
    ''' Saves the path box and the recursion count under value names chosen by DetailedQuery; for an
    ''' unknown query type it shows a message and writes nothing.
    ''' </summary>
    Private Sub SetFileRegSetting()

        Dim incFileREG As String
        Dim incFilePath As String
        Dim Increcurse As String
        Dim path As String = String.Empty
        Dim reccount As String


        Select Case DetailedQuery.ToUpper
            Case "NTFSPERMS"
                incFileREG = "FileSecurityIncludeFile"
                incFilePath = "FileSecurityPath"
                Increcurse = "FileSecurityrecurse"
            Case "FILEPROPS"
                incFileREG = "FilePropertiesIncludeFile"
                incFilePath = "FilePropertyPath"
                Increcurse = "FilePropertyrecurse"
            Case "FILECONTENT"
                incFileREG = "FileContentIncludeFile"
                incFilePath = "FileContentPath"
                Increcurse = "FileContentrecurse"
            Case Else
                MsgBox("SetFileRegSetting:Error Unknown Procedure " & DetailedQuery)
                Exit Sub
        End Select


        ' An empty path box stores an empty string. Recurse-all stores "0", which
        ' GetFileRegSetting reads back as recurse-all.
        If tbQueryString.Text.Length > 0 Then
            path = tbQueryString.Text
        End If
        If rbrecall.Checked Then
            reccount = "0"
        Else
            reccount = tbreccount.Text
        End If

        SetFileRegSettings(incFilePath, path)

        SetFileRegSettings(Increcurse, reccount)
    End Sub


    ''' <summary>
    ''' Needs the AppRegParmPath key under HKEY_LOCAL_MACHINE to exist and be writable; failures are
    ''' not caught here and go up to the caller.
    ''' </summary>
    Private Sub SetFileRegSettings(ByVal kname As String, ByVal kval As String)
        Dim Regd As RegistryKey = Registry.LocalMachine.OpenSubKey(AppRegParmPath, True)
        Dim regval As String = kval
        Regd.SetValue(kname, regval)
        Regd.Close()
    End Sub
    ''' <summary>
    ''' Reads the saved path and recursion count for this query type back into the path box and the
    ''' recursion controls.
    ''' </summary>
    Private Sub GetFileRegSetting()
        Dim IncFileREG As String
        Dim incFilePath As String
        Dim Increcurse As String
        Dim incpath As String
        Dim increccount As String
        Dim irc As Integer

        Select Case DetailedQuery.ToUpper
            Case "NTFSPERMS"
                IncFileREG = "FileSecurityIncludeFile"
                incFilePath = "FileSecurityPath"
                Increcurse = "FileSecurityrecurse"
            Case "FILEPROPS"
                IncFileREG = "FilePropertiesIncludeFile"
                incFilePath = "FilePropertyPath"
                Increcurse = "FilePropertyrecurse"
            Case "FILECONTENT"
                IncFileREG = "FileContentIncludeFile"
                incFilePath = "FileContentPath"
                Increcurse = "FileContentrecurse"
            Case Else
                MsgBox("GetFileRegSetting:Error Unknown Procedure " & DetailedQuery)
        End Select
        Try

            incpath = ReadRegval(incFilePath)
            increccount = ReadRegval(Increcurse)

            If incpath.Length > 0 Then
                tbQueryString.Text = incpath

            Else
                tbQueryString.Text = String.Empty
            End If

            ' A stored count of 0 selects recurse-all; any other number, such as "3", selects
            ' recurse-only and restores the count. Text that is not a number makes CType throw,
            ' and the Catch leaves the controls as they are.
            If increccount.Length > 0 Then
                irc = CType(Val(increccount), Integer)
                If CType(increccount, Double) = 0 Then
                    rbrecall.Checked = True
                Else
                    rbreconly.Checked = True
                    rbrecall.Checked = False
                    tbreccount.Text = increccount.ToString
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the named value under AppRegParmPath as text, or an empty string if reading throws.
    ''' A value that does not exist comes back as Nothing, so the Length checks in GetFileRegSetting
    ''' throw and its Catch keeps the controls unchanged.
    ''' </summary>
    Private Function ReadRegval(ByVal Valu As String) As String
        Dim Regd As RegistryKey = Registry.LocalMachine.OpenSubKey(AppRegParmPath, False)
        Dim regval As String
        Try
            regval = CType(Regd.GetValue(Valu), String)
        Catch ex As Exception

            regval = String.Empty
            GoTo leave
        End Try
        Regd.Close()
        Return regval
leave:
        Return regval
    End Function

    Private Sub ListView2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Each click on a header flips the chosen list between ascending and descending order of item
    ''' text.
    ''' </summary>
    Private Sub ListView2_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView2.ColumnClick
        If ListView2.Sorting = SortOrder.None Or ListView2.Sorting = SortOrder.Descending Then
            ListView2.Sorting = SortOrder.Ascending
        Else
            ListView2.Sorting = SortOrder.Descending
        End If
        ListView2.Sort()
    End Sub

    ''' <summary>
    ''' Each click on a header flips the source list between ascending and descending order of item
    ''' text.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        If ListView1.Sorting = SortOrder.None Or ListView1.Sorting = SortOrder.Descending Then
            ListView1.Sorting = SortOrder.Ascending
        Else
            ListView1.Sorting = SortOrder.Descending
        End If
        ListView1.Sort()
    End Sub

    ''' <summary>
    ''' Opens the help page for the current query type, accepting several spellings of each type, or
    ''' the general features page for any other type.
    ''' </summary>
    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click
        Select Case DetailedQuery.ToUpper
            Case "FILE CONTENTS", "FILECONTENT", "FILECONTENTS"
                Help.ShowHelp(Me, GLobals.Helpfile, "FileCont.htm")
            Case "FILEPROPS"
                Help.ShowHelp(Me, GLobals.Helpfile, "FileProps.htm")
            Case "FILE SECURITY", "NTFSPERMS"
                Help.ShowHelp(Me, GLobals.Helpfile, "NTFSPerms.htm")
            Case Else
                Help.ShowHelp(Me, GLobals.Helpfile, "lbfeatures.htm")
        End Select

    End Sub

   
End Class
