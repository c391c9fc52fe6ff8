' Collects the targets and options for a file query (file contents, file properties or NTFS
' permissions) and hands them to the rest of the program through shared globals. FrmInit fills
' ListView1 with candidate rows: either the main form's device rows or, for domain queries, the
' known workgroups and domains. ListView2 holds the chosen targets, and rows are moved between the
' two lists so that each text appears only once per list. The domain and device-type drop-downs
' rebuild ListView1 through SelectionChanged and GetFromList. OK writes the path and recursion
' depth to the registry, then fills GLobals.GlobalCollection, GLobals.TempFileContents and
' GLobals.SearchStuff while holding the GLobals.GlobalInUse flag.
Imports LANBRowser.LANBmain

Public Class FileQuery3
    Dim DUMMY As Object = "_DUMMY"
    Private Initialized As Boolean = False
    ''' <summary>
    ''' Copy of GLobals.SearchStuff taken when the form is built.
    ''' </summary>
    Dim SearchParms As GLobals.SearchParameters
    Dim SelDeviceList As New Queue
    ''' <summary>
    ''' True when the query works on workgroups and domains instead of devices. In that mode
    ''' ListView1 lists domain names and the two drop-downs are disabled.
    ''' </summary>
    Private DoingDomains As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.Text = GLobals.DetailedQuery
        ' FrmInit runs inside the constructor, before Load, so both lists are already filled when
        ' GetFileRegSetting restores the saved path and depth.
        FrmInit()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' rbrecall is set to checked first, and GetFileRegSetting then restores the saved path and
    ''' depth over it.
    ''' </summary>
    Private Sub FileQuery3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        rbrecall.Checked = True
        GetFileRegSetting()
        Me.Text = GLobals.DetailedQuery
    End Sub
    ''' <summary>
    ''' Refills both drop-downs. ddbDomains gets "All", then every workgroup, NT domain and AD
    ''' domain name in that order, so index 0 is always "All". ddbDevices gets the fixed device-type
    ''' labels that SelectionChanged switches on.
    ''' </summary>
    Private Sub ShowDomainTypes()
        Dim i As Integer
        Dim MAD As ADDevClass

        Me.ddbDomains.Items.Clear()
        Me.ddbDevices.Items.Clear()
        Me.ddbDomains.Items.Add("All")

        For i = 0 To GLobals.Win_WorkGroups.Count - 1
            Me.ddbDomains.Items.Add(GLobals.Win_WorkGroups(i).Name)
        Next i
        For i = 0 To GLobals.NT_DomainList.Count - 1
            Me.ddbDomains.Items.Add(GLobals.NT_DomainList(i).Name)
        Next i
        MAD = New ADDevClass
        ' AD domains are listed by their fully qualified name, passed through FixName. This is the
        ' same text GetFromList compares against column 2 of the main form's rows.
        For i = 0 To GLobals.AD_DomainList.Count - 1
            Me.ddbDomains.Items.Add(GLobals.FixName(MAD.GetDomainFQDN(GLobals.AD_DomainList(i).Name)))
        Next i
        ' Setting Text to an existing item selects it, which raises SelectedIndexChanged and so
        ' rebuilds ListView1 through SelectionChanged.
        If Me.ddbDomains.Items.Count > 0 Then Me.ddbDomains.Text = Me.ddbDomains.Items.Item(0)
        Me.ddbDevices.Items.Clear()
        Me.ddbDevices.Items.Add("All")
        Me.ddbDevices.Items.Add("Workstations")
        Me.ddbDevices.Items.Add("Domain Controllers")
        Me.ddbDevices.Items.Add("Non Domain Controllers")
        Me.ddbDevices.Items.Add("Servers")
        Me.ddbDevices.Items.Add("NON NT based Windows Devices")
        Me.ddbDevices.Items.Add("Windows")
        ' Selects "All", which again triggers SelectionChanged, this time with the device filter
        ' in place.
        Me.ddbDevices.Text = Me.ddbDevices.Items.Item(0)
    End Sub
    ''' <summary>
    ''' Rebuilds ListView1 like SelectionChanged, but uses a different set of device-type labels and
    ''' does not clear the list first in device mode. Rows already in ListView2 are then removed
    ''' from ListView1.
    ''' </summary>
    Private Sub RefreshAllDevs()
        Dim i, j As Integer
        Dim MD As ADDevClass
        ' In domain mode only index 0 ("All") rebuilds the list. Any other domain index leaves
        ' ListView1 as it is.
        If DoingDomains Then
            Select Case Me.ddbDomains.SelectedIndex
                Case 0
                    Me.ListView1.Items.Clear()
                    For i = 0 To GLobals.Win_WorkGroups.Count - 1
                        Dim devs(1) As String

                        devs(0) = GLobals.Win_WorkGroups(i).Name
                        devs(1) = "Workgroup"
                        Dim lvi As New ListViewItem(devs)
                        Me.ListView1.Items.Add(lvi)
                    Next i
                    For i = 0 To GLobals.NT_DomainList.Count - 1
                        Dim devs(1) As String

                        devs(0) = GLobals.NT_DomainList(i).Name
                        devs(1) = "NT Domain"
                        Dim lvi As New ListViewItem(devs)
                        Me.ListView1.Items.Add(lvi)
                    Next i
                    MD = New ADDevClass
                    For i = 0 To GLobals.AD_DomainList.Count - 1
                        Dim devs(1) As String

                        devs(0) = GLobals.FixName(MD.GetDomainFQDN(GLobals.AD_DomainList(i).Name))
                        devs(1) = "AD"
                        Dim lvi As New ListViewItem(devs)
                        Me.ListView1.Items.Add(lvi)
                    Next i
                    If Me.ddbDomains.Items.Count > 0 Then Me.ddbDomains.Text = Me.ddbDomains.Items.Item(0)
            End Select

        Else

            ' Each label maps to one or more type strings in column 1 of the main form's list.
            ' GetFromList appends the matches for each call, so "All" collects six types one after
            ' another.
            Select Case Me.ddbDevices.Text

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
        ' Removes every ListView1 row whose text is already a chosen target. The inner loop runs
        ' backwards so that RemoveAt does not shift rows that have not been checked yet.
        For i = 0 To Me.ListView2.Items.Count - 1
            For j = Me.ListView1.Items.Count - 1 To 0 Step -1
                If Me.ListView1.Items(j).Text = Me.ListView2.Items(i).Text Then
                    Me.ListView1.Items.RemoveAt(j)
                End If
            Next j

        Next i
    End Sub
    ''' <summary>
    ''' Appends to ListView1 each main-form row whose type column (subitem 1) equals S, ignoring
    ''' case. The domain column (subitem 2) must also equal the chosen domain unless "All" is
    ''' chosen. For example, S = "server" matches a row typed "SERVER", and with domain "All" that
    ''' row is added whatever its domain. Nothing is added while DoingDomains is True.
    ''' </summary>
    Private Sub GetFromList(ByVal S As String)
        Dim i As Integer
        Dim doprog As Boolean


        ' An empty main list returns at once, leaving ListView1 unchanged.
        If MainForm.ListView1.Items.Count = 0 Then Exit Sub
        ' The progress bar is only shown for lists of more than 200 rows. With 201 rows it runs
        ' from 0 to 201 and is hidden again at the end.
        If MainForm.ListView1.Items.Count > 200 Then doprog = True

        If doprog Then
            Me.ProgressBar1.Minimum = 0
            Me.ProgressBar1.Maximum = MainForm.ListView1.Items.Count
            Me.ProgressBar1.Visible = True
        Else
            If MainForm.ListView1.Items.Count > 200 Then

            End If


        End If

        For i = 0 To MainForm.ListView1.Items.Count - 1
            If doprog Then Me.ProgressBar1.Value = i

            ' Lets the form repaint and handle input between rows during long scans.
            LANBmain.DoEvents()

            ' Both sides are upper-cased, so "Workstation" and "WORKSTATION" select the same rows.
            If MainForm.ListView1.Items(i).SubItems(1).Text.ToUpper = S.ToUpper Then
                If DoingDomains = False Then
                    ' The domain test compares the row's domain text with the drop-down's text, so
                    ' a row only matches when the names are spelled the same apart from case.
                    If MainForm.ListView1.Items(i).SubItems(2).Text.ToUpper = Me.ddbDomains.Text.ToUpper Or Me.ddbDomains.Text.ToUpper = "ALL" Then
                        ' Only the name and type go into the new row; the domain column is not
                        ' copied.
                        Dim devs(1) As String

                        devs(0) = MainForm.ListView1.Items(i).Text
                        devs(1) = MainForm.ListView1.Items(i).SubItems(1).Text
                        Dim lvi As New ListViewItem(devs)
                        Me.ListView1.Items.Add(lvi)
                    End If
                End If
            End If
        Next i
        If doprog Then
            Me.ProgressBar1.Visible = False
        Else

        End If
    End Sub
    ''' <summary>
    ''' Chooses domain or device mode from GLobals.DetailedQuery, then fills the lists once.
    ''' </summary>
    Private Sub FrmInit()
        Initialized = True
        Me.ListView1.Items.Clear()
        Me.ListView2.Items.Clear()

        ' The two names are compared after upper-casing, so "Domain Users" also selects domain
        ' mode.
        If GLobals.DetailedQuery.ToUpper = "DOMAIN USERS" OrElse GLobals.DetailedQuery.ToUpper = "DOMAINGROUPS" Then DoingDomains = True Else DoingDomains = False
        ' Domain mode lists workgroups, NT domains and AD domains, each tagged with its kind in
        ' column 1, and locks both filters.
        If DoingDomains Then
            Dim MD As ADDevClass
            Dim I As Integer

            Me.ListView1.Items.Clear()
            For I = 0 To GLobals.Win_WorkGroups.Count - 1
                Dim devs(1) As String
                devs(0) = GLobals.Win_WorkGroups(I).Name
                devs(1) = "Workgroup"
                Dim lvi As New ListViewItem(devs)
                Me.ListView1.Items.Add(lvi)
            Next
            For I = 0 To GLobals.NT_DomainList.Count - 1
                Dim devs(1) As String
                devs(0) = GLobals.NT_DomainList(I).Name
                devs(1) = "NT Domain"
                Dim lvi As New ListViewItem(devs)
                Me.ListView1.Items.Add(lvi)
            Next

            MD = New ADDevClass
            For I = 0 To GLobals.AD_DomainList.Count - 1
                Dim devs(1) As String
                devs(0) = GLobals.FixName(MD.GetDomainFQDN(GLobals.AD_DomainList(I).Name))
                devs(1) = "AD"
                Dim lvi As New ListViewItem(devs)
                Me.ListView1.Items.Add(lvi)
            Next
            Me.ddbDomains.Enabled = False
            Me.ddbDevices.Enabled = False
        Else

            Dim i As Integer
            ' The same two-element array is reused for every row. The ListViewItem constructor
            ' takes the strings as subitems, so each new row keeps the values it was built from.
            Dim devs(1) As String
            For i = 0 To MainForm.ListView1.Items.Count - 1
                devs(0) = MainForm.ListView1.Items(i).Text
                devs(1) = MainForm.ListView1.Items(i).SubItems(1).Text
                Dim lvi As New ListViewItem(devs)
                ' Rows already selected in the main form start in ListView2 as chosen targets. All
                ' other rows become candidates in ListView1.
                If Not MainForm.ListView1.Items(i).Selected Then
                    Me.ListView1.Items.Add(lvi)
                Else
                    Me.ListView2.Items.Add(lvi)
                End If
            Next
        End If
        SearchParms = GLobals.SearchStuff
        ' Refilling the drop-downs here can fire SelectionChanged, which rebuilds ListView1 from
        ' the main form's list and drops any row already in ListView2.
        ShowDomainTypes()
    End Sub
    Private Sub lvAddtoSelectedo()
        Dim Found As Boolean
        Dim i As Integer
        Dim ThisEntry() As Integer
        Dim J As Integer

        If Me.ListView1.SelectedItems.Count = 0 Then Exit Sub
        'looks like this takes them out of the upper list
        ReDim ThisEntry(Me.ListView1.SelectedIndices.Count - 1)

        ' Copies the selected indices into ThisEntry before any row is moved.
        For i = 0 To Me.ListView1.SelectedIndices.Count - 1
            Dim t As Integer
            t = ListView1.SelectedIndices(i)
            ThisEntry(i) = t
        Next



        For J = ThisEntry.Length - 1 To 0
            Found = False
            For i = Me.ListView2.Items.Count - 1 To 0 Step -1
                If ThisEntry(J) < ListView2.Items.Count Then
                    If Me.ListView2.Items(i).Text = Me.ListView1.Items(ThisEntry(J)).Text Then
                        Found = True
                        Exit For
                    End If
                End If
            Next
            If Not Found Then
                Dim devs(1) As String
                devs(0) = Me.ListView1.Items(ThisEntry(J)).Text
                devs(1) = Me.ListView1.Items(ThisEntry(J)).SubItems(1).Text
                Dim lvi As New ListViewItem(devs)
                Me.ListView2.Items.Add(lvi)
            End If

            ListView1.Items(ThisEntry(J)).Remove()

        Next J
    End Sub
    Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        ' Moves the selected ListView1 rows to ListView2.
        lvAddtoSelected()

    End Sub

    ''' <summary>
    ''' Moves each selected ListView1 row to ListView2, skipping the copy when ListView2 already
    ''' holds the same text. The row is still removed from ListView1 in that case. Any exception
    ''' ends the move quietly, leaving the rows handled so far where they were put.
    ''' </summary>
    Private Sub lvAddtoSelected()
        Dim Found As Boolean
        Dim J, K As Integer
        Dim ThisEntry() As Integer
        Dim onetaken As Integer
        Dim tidname As Integer
        Dim lvi As ListViewItem
        Dim devs() As String
        ' This adds a selected item
        If Me.ListView1.SelectedItems.Count = 0 Then Exit Sub
        Try
            onetaken = 0
            ReDim ThisEntry(Me.ListView1.SelectedIndices.Count - 1)
            K = 0
            ' The selected indices are snapshotted first, because removing rows changes the live
            ' SelectedIndices collection.
            For Each tidname In Me.ListView1.SelectedIndices
                ThisEntry(K) = tidname
                K = K + 1
            Next

            'are any marked selectable
            For J = ThisEntry.Length - 1 To 0 Step -1

                'yes
                'look to see if it already exists in listview2
                Found = False

                ' Linear search of ListView2 by text. This keeps the target list free of duplicate
                ' names.
                For K = Me.ListView2.Items.Count - 1 To 0 Step -1
                    If ThisEntry(J) < ListView1.Items.Count Then
                        If Me.ListView2.Items(K).Text = Me.ListView1.Items(ThisEntry(J)).Text Then
                            Found = True
                            Exit For
                        End If
                    End If
                Next K

                'no, its not there, assume save to move it

                If Not Found Then
                    devs = New String() {Me.ListView1.Items(ThisEntry(J)).Text, Me.ListView1.Items(ThisEntry(J)).SubItems(1).Text}
                    lvi = New ListViewItem(devs)
                    Me.ListView2.Items.Add(lvi)
                End If

                ' Removal happens whether or not the row was copied, so a duplicate simply
                ' disappears from the candidate list.
                ListView1.Items(ThisEntry(J)).Remove()

            Next J
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirror of lvAddtoSelected: selected ListView2 rows go back to ListView1 unless ListView1
    ''' already has that text. Each selected row leaves ListView2 either way, highest index first.
    ''' </summary>
    Private Sub lvRemoveFromSelected()
        Dim Found As Boolean
        Dim K, J As Integer
        Dim ThisEntry() As Integer
        Dim onetaken As Integer
        Dim tidname As Integer
        Dim lvi As ListViewItem
        Dim devs() As String

        If Me.ListView2.SelectedItems.Count = 0 Then Exit Sub
        onetaken = 0
        Try
            ReDim ThisEntry(Me.ListView2.SelectedItems.Count - 1)
            ' The array is sized from SelectedItems.Count and filled from SelectedIndices; both
            ' count the same selection.
            For Each tidname In Me.ListView2.SelectedIndices
                ThisEntry(onetaken) = tidname
                onetaken = onetaken + 1
            Next

            For J = ThisEntry.Length - 1 To 0 Step -1
                Found = False
                For K = Me.ListView1.Items.Count - 1 To 0 Step -1
                    If ThisEntry(J) < ListView2.Items.Count Then
                        If Me.ListView1.Items(K).Text = Me.ListView2.Items(ThisEntry(J)).Text Then
                            Found = True
                            Exit For
                        End If
                    End If
                Next K
                If Not Found Then
                    devs = New String() {Me.ListView2.Items(ThisEntry(J)).Text, Me.ListView2.Items(ThisEntry(J)).SubItems(1).Text}
                    lvi = New ListViewItem(devs)
                    Me.ListView1.Items.Add(lvi)
                End If
                ' Removing by the snapshotted index is correct only because the loop runs
                ' downwards, so lower indices have not moved yet.
                Me.ListView2.Items(ThisEntry(J)).Remove()
            Next J
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lvRemoveFromSelectedo()
        Dim onetaken As Integer
        Dim Found As Boolean
        Dim K, J As Integer
        Dim ThisEntry() As Integer
        Dim i As Integer

        If Me.ListView2.SelectedItems.Count = 0 Then Exit Sub
        ReDim ThisEntry(Me.ListView2.SelectedItems.Count - 1)
        onetaken = 0

        For i = 0 To Me.ListView2.SelectedIndices.Count - 1
            Dim t As Integer
            t = ListView2.SelectedIndices(i)
            ThisEntry(i) = t
        Next

        For J = ThisEntry.Length - 1 To 0
            Found = False
            For K = Me.ListView1.Items.Count - 1 To 0 Step -1
                If ThisEntry(J) < ListView2.Items.Count Then
                    If Me.ListView1.Items(K).Text = Me.ListView2.Items(ThisEntry(J)).Text Then
                        Found = True
                        Exit For
                    End If
                End If
            Next K
            If Not Found Then
                Dim devs(1) As String
                devs(0) = Me.ListView2.Items(ThisEntry(J)).Text
                devs(1) = Me.ListView2.Items(ThisEntry(J)).SubItems(1).Text
                Dim lvi As New ListViewItem(devs)
                Me.ListView1.Items.Add(lvi)
            End If
            Me.ListView2.Items(ThisEntry(J)).Remove()
        Next J
    End Sub

    Private Sub bRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemove.Click
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Moves every ListView1 row to ListView2 and leaves ListView1 empty. Texts already in
    ''' ListView2 are not added twice.
    ''' </summary>
    Private Sub bAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAddAll.Click
        Dim Found As Boolean
        Dim i, j As Integer
        ' Runs backwards so that RemoveAt(j) never shifts a row not yet visited.
        For j = Me.ListView1.Items.Count - 1 To 0 Step -1
            Found = False
            For i = 0 To Me.ListView2.Items.Count - 1
                If Me.ListView2.Items(i).Text = Me.ListView1.Items(j).Text Then
                    Found = True
                    Exit For
                End If

            Next
            If Not Found Then
                Dim devs(1) As String
                devs(0) = Me.ListView1.Items(j).Text
                devs(1) = Me.ListView1.Items(j).SubItems(1).Text
                Dim lvi As New ListViewItem(devs)
                Me.ListView2.Items.Add(lvi)
            End If
            Me.ListView1.Items.RemoveAt(j)
        Next
    End Sub

    ''' <summary>
    ''' Moves every ListView2 row back to ListView1 and leaves ListView2 empty. Texts already
    ''' present in ListView1 are not added twice.
    ''' </summary>
    Private Sub bRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemoveAll.Click
        Dim Found As Boolean
        Dim i, j As Integer
        For j = Me.ListView2.Items.Count - 1 To 0 Step -1
            Found = False
            For i = 0 To Me.ListView1.Items.Count - 1
                If Me.ListView2.Items(j).Text = Me.ListView1.Items(i).Text Then
                    Found = True
                    Exit For
                End If

            Next
            If Not Found Then
                Dim devs(1) As String
                devs(0) = Me.ListView2.Items(j).Text
                devs(1) = Me.ListView2.Items(j).SubItems(1).Text
                Dim lvi As New ListViewItem(devs)
                Me.ListView1.Items.Add(lvi)
            End If
            Me.ListView2.Items.RemoveAt(j)
        Next
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Double-clicking a candidate moves the selected rows to the target list, like the Add button.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        lvAddtoSelected()
    End Sub

    ''' <summary>
    ''' Double-clicking a target moves the selected rows back to the candidate list, like the Remove
    ''' button.
    ''' </summary>
    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Rebuilds ListView1 for the current domain and device-type choices, then drops rows already
    ''' chosen. Finally it shows the remaining count in AllCount.
    ''' </summary>
    Private Sub SelectionChanged()
        Dim Found As Boolean
        Dim i, I1 As Integer

        Me.ListView1.Items.Clear()

        If DoingDomains Then
            Dim MD As ADDevClass

            ' As in RefreshAllDevs, only index 0 ("All") refills the list in domain mode. Other
            ' indices leave ListView1 cleared.
            Select Case Me.ddbDomains.SelectedIndex
                Case 0
                    Me.ListView1.Items.Clear()
                    For i = 0 To GLobals.Win_WorkGroups.Count - 1
                        Dim devs(1) As String
                        devs(0) = GLobals.Win_WorkGroups(i).Name
                        devs(1) = "Workgroup"
                        Dim lvi As New ListViewItem(devs)
                        Me.ListView1.Items.Add(lvi)
                    Next
                    For i = 0 To GLobals.NT_DomainList.Count - 1
                        Dim devs(1) As String
                        devs(0) = GLobals.NT_DomainList(i).Name
                        devs(1) = "NT Domain"
                        Dim lvi As New ListViewItem(devs)
                        Me.ListView1.Items.Add(lvi)
                    Next

                    MD = New ADDevClass
                    For i = 0 To GLobals.AD_DomainList.Count - 1
                        Dim devs(1) As String
                        devs(0) = GLobals.FixName(MD.GetDomainFQDN(GLobals.AD_DomainList(i).Name))
                        devs(1) = "AD"
                        Dim lvi As New ListViewItem(devs)
                        Me.ListView1.Items.Add(lvi)
                    Next i
                    If Me.ddbDomains.Items.Count > 0 Then Me.ddbDomains.Text = Me.ddbDomains.Items.Item(0)

            End Select
        Else

            ' Each label feeds several spellings of a type to GetFromList. Matching ignores case,
            ' so "Server" covers rows typed "SERVER" as well.
            Select Case Me.ddbDevices.Text

                ' Nine distinct type strings are requested, so a main-form row matches at most one
                ' of these calls.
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
                ' Both labels pick the same rows; "NON NT based Windows Devices" is the text that
                ' ShowDomainTypes adds.
                Case "NON Windows", "NON NT based Windows Devices"
                    GetFromList("NON WINDOWS")
                Case "Windows"
                    GetFromList("Windows")
                Case "Servers"
                    GetFromList("Server")
            End Select
        End If

        ' Unlike RefreshAllDevs, this loop stops after the first match, so for each ListView2
        ' entry only one ListView1 row with that text is removed.
        For I1 = 0 To Me.ListView2.Items.Count - 1
            For i = Me.ListView1.Items.Count - 1 To 0 Step -1
                If Me.ListView2.Items(I1).Text = Me.ListView1.Items(i).Text Then
                    Me.ListView1.Items(i).Remove()
                    Exit For
                End If
            Next i
        Next I1
        ' The count is taken after chosen targets are removed, so it shows only the devices still
        ' available to add.
        Me.AllCount.Text = "Devices:" & Me.ListView1.Items.Count.ToString
    End Sub
    ''' <summary>
    ''' Any change of device type rebuilds the candidate list.
    ''' </summary>
    Private Sub ddbDevices_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.SelectedIndexChanged
        Me.SelectionChanged()
    End Sub

    Private Sub ddbDevices_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ddbDevices.MouseUp

    End Sub

    Private Sub ddbDevices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.Click

    End Sub

    Private Sub ddbDevices_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.ContextMenuChanged

    End Sub

    ''' <summary>
    ''' Any change of domain rebuilds the candidate list with the new domain filter.
    ''' </summary>
    Private Sub ddbDomains_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDomains.SelectedIndexChanged
        Me.SelectionChanged()
    End Sub

    Private Sub bnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the shared query globals from the form: chosen names go to GlobalCollection, and the
    ''' path, mask, recursion and search strings go to TempFileContents. SearchStuff is set last.
    ''' The caller reads TempFileContents.reccount afterwards to tell whether this stopped early.
    ''' </summary>
    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)
        Dim i As Integer
        Dim j As Integer
        Dim tF As GlInUse
        Dim F() As String
        Dim Temp As String
        ' While another part of the program holds GlobalInUse, a GlInUse window is shown and this
        ' loop spins, pumping messages until the flag is released.
        If GLobals.GlobalInUse Then
            tF = New GlInUse
            tF.Show()
        End If
        Do While GLobals.GlobalInUse
            Application.DoEvents()
        Loop
        ' When no waiting window was created, tF is Nothing and the resulting exception is
        ' swallowed here.
        Try
            If tF.Visible Then
                tF.Close()
            End If
        Catch ex As Exception

        End Try

        ' Claims the shared globals before writing them. Each path that finishes this method sets
        ' the flag back to False.
        GLobals.GlobalInUse = True
        ' Both branches enqueue the row text: device names in device mode, domain names in domain
        ' mode.
        For i = 0 To Me.ListView2.Items.Count - 1
            If DoingDomains Then
                GLobals.GlobalCollection.Enqueue(Me.ListView2.Items(i).Text)
            Else
                GLobals.GlobalCollection.Enqueue(Me.ListView2.Items(i).Text)
            End If
        Next

        Temp = Me.tbQueryString.Text
        ' The last segment is a mask only if it contains "*". For "C$\Windows\*.log" the mask is
        ' "*.log", and the path is the first 16 - (5 + 1) = 10 characters, "C$\Windows". Math.Max
        ' keeps the length at 0 when the whole text is a mask, as with "*.*", giving an empty
        ' path.
        F = Temp.Split("\")
        j = F.GetUpperBound(0)   'get the last index
        If InStr(1, F(j), "*") > 0 Then
            GLobals.TempFileContents.DeviceMask = F(j) 'the mask is at the end
            'get the path now
            GLobals.TempFileContents.DevicePaths = Mid(Temp, 1, Math.Max(0, Len(Temp) - (Len(F(j)) + 1))) ' and the path is in front
        Else
            ' Text with no "*" in its last segment is taken as a folder, searched with "*.*".
            GLobals.TempFileContents.DevicePaths = Temp 'he is all path
            GLobals.TempFileContents.DeviceMask = "*.*" 'with a default mask
        End If




        ' "Recurse all" stores a count of 0. Otherwise the count comes from tbreccount through
        ' Val, so "3x" gives 3 and "abc" gives 0.
        If Me.rbrecall.Checked Then
            GLobals.TempFileContents.recall = True
            GLobals.TempFileContents.reconly = False
            GLobals.TempFileContents.reccount = 0
        Else
            GLobals.TempFileContents.reconly = True
            GLobals.TempFileContents.recall = False
            GLobals.TempFileContents.reccount = Val(Me.tbreccount.Text)
            ' A zero count empties the queue just built and releases the flag before returning.
            ' bnOk_Click then sees reccount = 0 and keeps the dialog open.
            If GLobals.TempFileContents.reccount = 0 Then
                MsgBox("The recursive count must be at least 1")
                GLobals.GlobalCollection.Clear()
                GLobals.GlobalInUse = False
                Exit Sub
            End If
        End If
        If Me.slf.Items.Count = 0 Then
            MsgBox("You must enter at least one item to search for")
            Exit Sub
        End If
        ' Search strings are joined with vbCrLf, with none after the last one. For example,
        ' "error" and "fail" give "error" & vbCrLf & "fail".
        For j = 0 To slf.Items.Count - 1
            GLobals.TempFileContents.Searchstrings = GLobals.TempFileContents.Searchstrings & slf.Items(j)
            If j < slf.Items.Count - 1 Then GLobals.TempFileContents.Searchstrings = GLobals.TempFileContents.Searchstrings & vbCrLf
        Next j

        ' Rebuilds the packed search parameters from the same controls for code that reads
        ' GLobals.SearchStuff.
        GLobals.SearchStuff = Me.GetSearchParms2()

        GLobals.GlobalInUse = False
    End Sub

    ''' <summary>
    ''' Checks that targets and search text exist, saves the path and depth, and publishes the
    ''' selections. It then closes the dialog with OK unless the recursion count was rejected.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnOk.Click
        If Me.ListView2.Items.Count = 0 Then
            MsgBox("No devices selected.  Click Cancel or modify your search criterea")
            Exit Sub
        End If
        If slf.Items.Count = 0 Then
            MsgBox("Please add text to search for")
            Exit Sub
        End If
        ' The registry is written before the count is checked, so a rejected count of 0 is still
        ' saved.
        SetFileRegSetting()
        GetGlobalSelectionsDev(GLobals.DetailedQuery)
        ' Repeats the test GetGlobalSelectionsDev made, since that method returns no result; a
        ' zero count with "only" recursion leaves the dialog open.
        If Not Me.rbrecall.Checked AndAlso GLobals.TempFileContents.reccount = 0 Then Exit Sub
        ' Setting DialogResult on a modal form closes it and returns OK to the caller.
        Me.DialogResult = DialogResult.OK


    End Sub

    Private Sub ddbDomains_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ddbDomains.MouseUp

    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)


        Select Case e.Node.ImageIndex
            Case 1  'server selected  = C world

            Case 2  'share clicked

        End Select
    End Sub

    ''' <summary>
    ''' Opens the folder picker starting at the first selected device in either list, then turns the
    ''' chosen path into a query string ending in "\*.*".
    ''' </summary>
    Private Sub bnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnBrowse.Click
        Dim i As Integer
        Dim Fs As String

        GLobals.FileSelPath = ""
        ' The candidate list is checked first, so a selection there wins over one in the target
        ' list.
        If Me.ListView1.SelectedIndices.Count > 0 Then
            GLobals.FileStartDev = Me.ListView1.SelectedItems(0).Text
        ElseIf Me.ListView2.SelectedIndices.Count > 0 Then
            GLobals.FileStartDev = Me.ListView2.SelectedItems(0).Text
        Else
            MsgBox("You have to click on a device to browse")
            Exit Sub
        End If
        Dim F1 As New fileDirSelect
        If F1.ShowDialog() = DialogResult.OK Then
            Fs = GLobals.FileSelPath
            ' Searching from position 3 skips a leading "\\". For "\\HOST\C$\Windows" the next
            ' backslash is at 7, so the text becomes "C$\Windows\*.*". Without such a backslash
            ' the whole path gets "\*.*" appended.
            i = InStr(3, GLobals.FileSelPath, "\")
            If i > 0 Then
                Me.tbQueryString.Text = Mid(GLobals.FileSelPath, i + 1, Len(GLobals.FileSelPath)) & "\*.*"
            Else
                Me.tbQueryString.Text = GLobals.FileSelPath & "\*.*"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the file exclusion dialog modally, owned by this form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim F1 As New FileExclusions

        F1.ShowDialog(Me)
    End Sub

    Private Sub tbSearchfor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.tbSearchfor.Text.Length > 0 Then
            Me.sfAdd.Enabled = True
        Else
            Me.sfAdd.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Adds the typed text as a search string and clears the box. Empty text is ignored here as
    ''' well as by the button's enabled state.
    ''' </summary>
    Private Sub sfAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sfAdd.Click
        If Me.tbSearchfor.Text.Length > 0 Then
            Me.slf.Items.Add(Me.tbSearchfor.Text)
            Me.tbSearchfor.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Removes all selected search strings. Indices are copied first and removed from the highest
    ''' down, so earlier removals do not shift later targets.
    ''' </summary>
    Private Sub sfDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sfDel.Click
        Dim i As Integer
        Dim selind() As Integer

        If Me.slf.Items.Count = 0 Then Exit Sub
        i = Me.slf.SelectedIndices.Count
        If i = 0 Then Exit Sub

        ' The array grows by one slot for each selected index. ReDim Preserve keeps the indices
        ' already stored.
        For i = 0 To Me.slf.SelectedIndices.Count - 1
            If i = 0 Then
                ReDim selind(0)
            Else
                ReDim Preserve selind(i)
            End If
            selind(i) = Me.slf.SelectedIndices(i)
        Next

        For i = selind.Length - 1 To 0 Step -1
            Me.slf.Items.RemoveAt(selind(i))
        Next
    End Sub
    ''' <summary>
    ''' Picks the registry value names for the current query type and writes the query path and the
    ''' recursion count. A count of "0" stands for "recurse all".
    ''' </summary>
    Private Sub SetFileRegSetting()
        Dim valname, valname2, pathval, reccntval As String
        Dim reccountname As String
        Dim pathname As String

        Select Case GLobals.DetailedQuery.ToUpper
            Case "NTFSPERMS"

                valname = "FileSecurityIncludeFile"
                pathname = "FileSecurityPath"
                reccountname = "FileSecurityrecurse"
            Case "FILEPROPS"
                valname = "FilePropertiesIncludeFile"

                pathname = "FilePropertyPath"
                reccountname = "FilePropertyrecurse"
            Case "FILECONTENTS"
                valname = "FileContentIncludeFile"
                pathname = "FileContentPath"
                reccountname = "FileContentrecurse"

            ' For an unknown query type only a message appears; the value names stay Nothing when
            ' SetFileRegSettings is called.
            Case Else
                MsgBox("SetFileRegSetting:Error Unknown Procedure " & GLobals.DetailedQuery)
        End Select

        ' Reading Text never yields Nothing, so this amounts to storing the box's text, empty or
        ' not.
        If Me.tbQueryString.Text.Length > 0 Then pathval = Me.tbQueryString.Text Else pathval = String.Empty
        If Me.rbrecall.Checked Then
            reccntval = "0"
        Else
            reccntval = Me.tbreccount.Text
        End If
        SetFileRegSettings(pathname, pathval)
        SetFileRegSettings(reccountname, reccntval)
    End Sub

    ''' <summary>
    ''' Writes one string value under GLobals.AppRegParmPath in HKEY_LOCAL_MACHINE. The key is
    ''' opened for writing and closed after the write.
    ''' </summary>
    Private Sub SetFileRegSettings(ByVal kname As String, ByVal kval As String)
        Dim Keyval As Microsoft.Win32.RegistryKey
        Dim tVal As String
        ' OpenSubKey returns Nothing when the key does not exist, so the key must already be
        ' there.
        Keyval = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(GLobals.AppRegParmPath, True)
        tVal = kval
        Keyval.SetValue(kname, tVal)
        Keyval.Close()
    End Sub
    ''' <summary>
    ''' Restores the saved path and recursion count for the current query type. Any failure, such as
    ''' a missing value, ends the method through the catch and leaves the controls as Load set them.
    ''' </summary>
    Private Sub GetFileRegSetting()
        Dim valname, valname2, pathval, reccntval As String
        Dim reccountname As String
        Dim pathname As String
        Dim recordcount As Integer

        Select Case GLobals.DetailedQuery.ToUpper
            Case "NTFSPERMS"

                valname = "FileSecurityIncludeFile"
                pathname = "FileSecurityPath"
                reccountname = "FileSecurityrecurse"
            Case "FILEPROPS"
                valname = "FilePropertiesIncludeFile"

                pathname = "FilePropertyPath"
                reccountname = "FilePropertyrecurse"
            Case "FILECONTENTS"
                valname = "FileContentIncludeFile"
                pathname = "FileContentPath"
                reccountname = "FileContentrecurse"

            Case Else
                MsgBox("GetFileRegSetting:Error Unknown Procedure " & GLobals.DetailedQuery)
        End Select

        Try
            pathval = ReadRegval(pathname)
            reccntval = ReadRegval(reccountname)
            ' A missing value comes back as Nothing, so Length throws and the outer Try skips the
            ' rest of the restore.
            If pathval.Length > 0 Then
                Me.tbQueryString.Text = pathval
            Else
                Me.tbQueryString.Text = String.Empty
            End If
            ' An empty stored count leaves the recursion radio buttons unchanged.
            If reccntval.Length > 0 Then
                recordcount = Val(reccntval)
                ' A stored "0" means recurse all. Any other number selects a fixed depth and puts
                ' that number back in tbreccount.
                If reccntval = 0 Then
                    Me.rbrecall.Checked = True
                Else
                    Me.rbreconly.Checked = True
                    Me.rbrecall.Checked = False
                    Me.tbreccount.Text = reccntval.ToString
                End If
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads one value from the application's parameter key. Any exception, for example when the
    ''' key is absent and Keyvall is Nothing, yields String.Empty.
    ''' </summary>
    Private Function ReadRegval(ByVal Valu As String) As String
        Dim Keyvall As Microsoft.Win32.RegistryKey
        Keyvall = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(GLobals.AppRegParmPath, False)
        Try
            ' GetValue gives Nothing, not an exception, when the value name is absent, so callers
            ' can receive Nothing as well as String.Empty.
            ReadRegval = Keyvall.GetValue(Valu)

        Catch ex As Exception
            ' Returning from here skips the Close below.
            ReadRegval = String.Empty
            Exit Function
        End Try
        Keyvall.Close()
        Return ReadRegval
    End Function

    ''' <summary>
    ''' Keeps the Add button disabled while the search box is empty.
    ''' </summary>
    Private Sub tbSearchfor_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSearchfor.TextChanged
        If Me.tbSearchfor.Text.Length > 0 Then
            Me.sfAdd.Enabled = True
        Else
            Me.sfAdd.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Saves the chosen targets and packed search parameters as a named favorite under a Favorites
    ''' folder. It needs at least one search string and one target, and a name returned through
    ''' LANBmain.SaveFaveName.
    ''' </summary>
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        Dim Fave As New LBFavs
        Dim somedevs() As String
        Dim otherstuff() As String
        Dim i As Integer

        'following variables added for faves
        Dim somepath As String
        Dim saver As String

        Dim somename() As String
        Dim stpath As Integer


        If Me.slf.Items.Count = 0 Then
            MsgBox("Please enter text to search for before continuing")
            Exit Sub
        End If
        ' Parameters are packed before the target check, so GetTempProps can still show its
        ' zero-count message here.
        Dim Sparms As GLobals.SearchParameters = Me.GetSearchParms2
        If Me.ListView2.Items.Count = 0 Then Exit Sub
        Dim F As New frmAddFavs
        F.DefaultContainer = GLobals.DetailedQuery

        If F.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

        ' The favorite's full path is read from LANBmain.SaveFaveName after the dialog closes.
        Dim g As String = LANBmain.SaveFaveName
        If g Is Nothing Then Exit Sub  ' I'm Not sure what this solves but it kept giving me runtime errors until I added it.  7-7-09
        If g.Length = 0 Then Exit Sub
        somepath = String.Empty
        somename = g.Split("\")
        ' InStr is 1-based, and 0 means not found. A path without a "\Favorites" part is rejected.
        stpath = InStr(g.ToUpper, "\FAVORITES") ' case insensitive search

        If stpath = 0 Then
            ' not there so don't create key
            MsgBox("Error saving favorites.  Invalid path!")
            Exit Sub
        Else
            somepath = g
            ' Skips the 10 characters of "\Favorites" and the backslash after them. For
            ' "X\Favorites\Team\Daily" this leaves "Team\Daily", and the trim below removes the
            ' name and its backslash to give the folder "Team".
            somepath = Mid(somepath, stpath + 11, somepath.Length)
            ' A name straight under Favorites, with no folder between, is saved in Favorites itself.
            If somepath.ToUpper <> somename(somename.Length - 1).ToUpper Then
                somepath = Mid(somepath, 1, somepath.Length - (somename(somename.Length - 1).Length + 1))
            Else
                somepath = DefDir & "Favorites"
            End If

            ' From here on g holds only the favorite's own name, the last segment of the path.
            g = somename(somename.Length - 1)
            ' The favorite stores target names only, in ListView2 order.
            ReDim somedevs(Me.ListView2.Items.Count - 1)
            For i = 0 To Me.ListView2.Items.Count - 1
                somedevs(i) = Me.ListView2.Items(i).Text
            Next
            ' Only FILEPROPS, FILECONTENTS and FILECOMPARE are saved. For any other query type,
            ' including NTFSPERMS, nothing is saved and no message is shown.
            Select Case GLobals.DetailedQuery.ToUpper
                Case "FILEPROPS"
                    If Not Fave.SaveFavorites(GLobals.DetailedQuery, somedevs, Sparms, g, Sparms.OtherParameters, somepath) Then
                        MsgBox("Save Favorites Failed")
                    End If
                Case "FILECONTENTS"
                    If Not Fave.SaveFavorites(GLobals.DetailedQuery, somedevs, Sparms, g, Sparms.OtherParameters, somepath) Then
                        MsgBox("Save Favorites Failed")
                    End If

                Case "FILECOMPARE"
                    If Not Fave.SaveFavorites(GLobals.DetailedQuery, somedevs, Sparms, g, otherstuff, somepath) Then
                        MsgBox("Save Favorites Failed")
                    End If

            End Select
        End If

    End Sub
    ''' <summary>
    ''' Returns a new parameter set that carries only OtherParameters, taken from GetTempProps. On
    ''' an exception a message is shown and the default value of the return variable is returned.
    ''' </summary>
    Private Function GetSearchParms2() As GLobals.SearchParameters
        Dim i As Integer
        Dim Sparms As New GLobals.SearchParameters
        'Devicepath\tmask\trcall\trconly\trccount
        'searchfor \t Cbsensitive \t cbStopatfirst

        Try
            i = 0
            Dim TheVals As GLobals.SearchParameters
            TheVals = Me.GetTempProps
            ' The three-slot array made here is replaced on the next line by the array from
            ' GetTempProps.
            ReDim Sparms.OtherParameters(2)
            Sparms.OtherParameters = TheVals.OtherParameters
            GetSearchParms2 = Sparms
        Catch ex As Exception
            MsgBox("Error in Where Statement ")
        End Try

        Return GetSearchParms2

    End Function
    ''' <summary>
    ''' Packs the form's settings into OtherParameters. Slot 0 is path, mask, recall, reconly and
    ''' count, tab-separated. Slot 1 holds the search strings joined by tabs. Slot 2 is "1" or "0"
    ''' for case sensitivity, a tab, then "1" or "0" for stop-at-first.
    ''' </summary>
    Private Function GetTempProps() As GLobals.SearchParameters

        Dim tempprops As New GLobals.FilePropertyStruct
        Dim i As Integer

        Dim Temp As String


        Dim F() As String

        Temp = Me.tbQueryString.Text
        F = Temp.Split("\")
        i = F.GetUpperBound(0)   'get the last index
        ' Same path and mask split as in GetGlobalSelectionsDev: a last segment containing "*" is
        ' the mask, and the text before its backslash is the path.
        If InStr(1, F(i), "*") > 0 Then
            tempprops.DeviceMask = F(i) 'the mask is at the end
            'get the path now
            tempprops.DevicePaths = Mid(Temp, 1, Len(Temp) - (Len(F(i)) + 1)) ' and the path is in front
        Else
            tempprops.DevicePaths = Temp 'he is all path
            tempprops.DeviceMask = "*.*" 'with a default mask
        End If
        If Me.rbrecall.Checked Then
            tempprops.recall = True
            tempprops.reconly = False
            tempprops.reccount = 0
        Else
            tempprops.reconly = True
            tempprops.recall = False
            tempprops.reccount = Val(Me.tbreccount.Text)
            ' A zero count shows the message and returns the function's default result, with
            ' QueryType and OtherParameters never set.
            If tempprops.reccount = 0 Then
                MsgBox("The recursive count must be at least 1")
                Exit Function
            End If
        End If
        GetTempProps.QueryType = GLobals.DetailedQuery
        ReDim GetTempProps.OtherParameters(2)
        ' Boolean.ToString gives "True" or "False". For "C$\Logs\*.txt" with recurse all, slot 0
        ' is "C$\Logs", "*.txt", "True", "False" and "0" joined by tabs.
        GetTempProps.OtherParameters(0) = tempprops.DevicePaths & vbTab & tempprops.DeviceMask & vbTab & tempprops.recall.ToString & vbTab & tempprops.reconly.ToString & vbTab & tempprops.reccount.ToString
        ' Slot 1 starts as Nothing, and concatenation treats it as empty. Strings "error" and
        ' "fail" give "error" & vbTab & "fail".
        For i = 0 To slf.Items.Count - 1
            If i < slf.Items.Count - 1 Then
                GetTempProps.OtherParameters(1) = GetTempProps.OtherParameters(1) & slf.Items(i) & vbTab
            Else
                GetTempProps.OtherParameters(1) = GetTempProps.OtherParameters(1) & slf.Items(i)
            End If
        Next i
        ' Case-sensitive checked and stop-at-first unchecked gives "1" & vbTab & "0".
        If Me.cbSensitive.Checked Then GetTempProps.OtherParameters(2) = "1" & vbTab Else GetTempProps.OtherParameters(2) = "0" & vbTab
        If Me.cbStopAtFirst.Checked Then GetTempProps.OtherParameters(2) = GetTempProps.OtherParameters(2) & "1" Else GetTempProps.OtherParameters(2) = GetTempProps.OtherParameters(2) & "0"

    End Function

    Private Sub ListView2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Clicking any column header toggles the target list between ascending and descending; the
    ''' first click after None sorts ascending. The default sorter compares the item text, which is
    ''' the first column.
    ''' </summary>
    Private Sub ListView2_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView2.ColumnClick
        If Me.ListView2.Sorting = SortOrder.None Or Me.ListView2.Sorting = SortOrder.Descending Then
            Me.ListView2.Sorting = SortOrder.Ascending
        Else
            Me.ListView2.Sorting = SortOrder.Descending
        End If

        Me.ListView2.Sort()

    End Sub

    ''' <summary>
    ''' Same toggle for the candidate list. The column clicked does not change the sort key.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        If Me.ListView1.Sorting = SortOrder.None Or Me.ListView1.Sorting = SortOrder.Descending Then
            Me.ListView1.Sorting = SortOrder.Ascending
        Else
            Me.ListView1.Sorting = SortOrder.Descending
        End If

        Me.ListView1.Sort()

    End Sub

    ''' <summary>
    ''' Opens the help page for the current query type, matching either its internal name or its
    ''' display name. Any other type falls back to the general features page.
    ''' </summary>
    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click
        Select Case GLobals.DetailedQuery.ToUpper
            Case "FILECONTENTS"
                Help.ShowHelp(Me, GLobals.Helpfile, "FileCont.htm")
            Case "FILE PROPERTIES", "FILEPROPS"
                Help.ShowHelp(Me, GLobals.Helpfile, "FileProps.htm")
            Case "FILE SECURITY", "NTFSPERMS"
                Help.ShowHelp(Me, GLobals.Helpfile, "NTFSPerms.htm")
            Case Else
                Help.ShowHelp(Me, GLobals.Helpfile, "lbfeatures.htm")
        End Select
    End Sub

End Class
