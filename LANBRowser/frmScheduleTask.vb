' Lets the user pick target devices from the main window's device list and define a command with a
' time of day, weekdays and days of the month. It then publishes the result as a "SCHEDULED JOBS"
' parameter set or saves it as a favorite. ListView1 is the available pool, filled by GetFromList
' from MainForm.ListView1 according to the domain and device-type dropdowns, and ListView2 is the
' chosen set; the add and remove routines move rows between them and check names so a row is not
' duplicated on the receiving side. The constructor runs FrmInit, which seeds both lists from the
' main window's current selection, fills the dropdowns and builds the pool; later dropdown changes
' rebuild the pool through SelectionChanged. On OK, GetGlobalSelectionsDev waits for the shared
' GlobalInUse flag, queues the chosen names in GlobalCollection and replaces SearchStuff, and only
' then is DialogResult set.
Option Strict Off
Option Explicit On

Public Class frmScheduleTask
    Dim Initialized As Boolean = False
    ''' <summary>
    ''' Holds the value SearchStuff had when FrmInit ran, before GetGlobalSelectionsDev replaces
    ''' SearchStuff.
    ''' </summary>
    Private SearchParms As SearchParameters
    Private SelDeviceList As Queue = New Queue
    ''' <summary>
    ''' When True the pool lists workgroups and domains instead of devices, and GetFromList adds
    ''' nothing; FrmInit sets it to False.
    ''' </summary>
    Private DoingDomains As Boolean = False
    ''' <summary>
    ''' True only after GetGlobalSelectionsDev has validated the time and stored new parameters in
    ''' SearchStuff; bnOk_Click checks it before closing with OK.
    ''' </summary>
    Private SelectionsDone As Boolean = False

    Public WithEvents FillComboBox As GetReportColumns

    ''' <summary>
    ''' FrmInit must follow InitializeComponent because it fills list views and dropdowns that the
    ''' designer code creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Set text for this form.
        Me.Text = "Schedule"

        'Add any initialization after the InitializeComponent() call
        FrmInit()
    End Sub

    ''' <summary>
    ''' Runs after the constructor, so the title set there is replaced here; the 31 day strings
    ''' added to ddbdays are what Button2 and Button3 move to and from lbdayspicked.
    ''' </summary>
    Private Sub frmDetailedQuery_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Scheduled Jobs"
        ddbdays.Items.Clear()
        Dim I As Integer
        For I = 1 To 31
            ddbdays.Items.Add(I.ToString)
        Next
    End Sub

    ''' <summary>
    ''' Index 0 of the domain dropdown is always "All", which RefreshAllDevs and SelectionChanged
    ''' treat as every domain, and which GetFromList accepts by text. Workgroups, NT domains and AD
    ''' domains follow; AD names are resolved to their fully qualified form through ADDevClass and
    ''' FixName so they can match the domain column of the main list.
    ''' </summary>
    Private Sub ShowDomainTypes()
        ' Add workgroups to domain list and load device classes and types -
        ddbDomains.Items.Clear()
        ddbDevices.Items.Clear()
        ddbDomains.Items.Add("All")
        Dim i As Integer
        For i = 0 To Win_WorkGroups.Count - 1
            ddbDomains.Items.Add(Win_WorkGroups(i).Name)
        Next
        For i = 0 To NT_DomainList.Count - 1
            ddbDomains.Items.Add(NT_DomainList.Item(i).Name)
        Next
        Dim t As New ADDevClass
        For i = 0 To AD_DomainList.Count - 1
            ddbDomains.Items.Add(FixName((t.GetDomainFQDN(AD_DomainList.Item(i).Name))))
        Next

        ' The count is at least one here because "All" was added first, so item 0 always exists.
        If ddbDomains.Items.Count > 0 Then
            ddbDomains.Text = CStr(ddbDomains.Items(0))
        End If

        ' These texts must equal Case labels in SelectionChanged or RefreshAllDevs to pull
        ' anything into the pool; "Windows" and "NON NT based Windows Devices" are matched only
        ' there.
        ddbDevices.Items.Clear()
        ddbDevices.Items.Add("All")
        ddbDevices.Items.Add("Workstations")
        ddbDevices.Items.Add("Domain Controllers")
        ddbDevices.Items.Add("Non Domain Controllers")
        ddbDevices.Items.Add("Servers")
        ddbDevices.Items.Add("NON NT based Windows Devices")
        ddbDevices.Items.Add("Windows")
        ' Starts with the "All" device type so the first rebuild includes every recognised type.
        ddbDevices.Text = CStr(ddbDevices.Items(0))
    End Sub

    ''' <summary>
    ''' Appends rows to the pool for the current filters without clearing it first, then removes
    ''' every pool row whose name is already in the chosen list. In domain mode only the "All" entry
    ''' (index 0) rebuilds the list of workgroups and domains.
    ''' </summary>
    Private Sub RefreshAllDevs()
        Dim I, p As Integer
        If DoingDomains Then
            Select Case ddbDomains.SelectedIndex
                Case 0
                    ListView1.Items.Clear()
                    For I = 0 To Win_WorkGroups.Count - 1
                        Dim lvals(1) As String
                        lvals(0) = Win_WorkGroups.Item(I).Name
                        lvals(1) = "Workgroup"
                        Dim LI As New System.Windows.Forms.ListViewItem(lvals)
                        ListView1.Items.Add(LI)
                    Next

                    For I = 0 To NT_DomainList.Count - 1
                        Dim lvals(1) As String
                        lvals(0) = NT_DomainList.Item(I).Name
                        lvals(1) = "NT Domain"
                        Dim LI As New System.Windows.Forms.ListViewItem(lvals)
                        ListView1.Items.Add(LI)
                    Next

                    Dim Temp As New ADDevClass
                    For I = 0 To AD_DomainList.Count - 1
                        Dim lvals(1) As String
                        lvals(0) = FixName((Temp.GetDomainFQDN(AD_DomainList.Item(I).Name)))
                        lvals(1) = "AD"
                        Dim LI As New System.Windows.Forms.ListViewItem(lvals)
                        ListView1.Items.Add(LI)
                    Next
                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = CStr(ddbDomains.Items(0))
                    End If

            End Select

        Else
            ' GetFromList compares types without regard to case, so "Workstation" and
            ' "WORKSTATION" pick up the same rows. A device-type text with no matching Case leaves
            ' the pool as it was.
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

        ' Now, go through and remove all devices that are selected already from available list -
        For I = 0 To ListView2.Items.Count - 1
            ' Walking the pool backward keeps the indices still to be visited valid after
            ' RemoveAt; no Exit For here, so every pool row with that name is removed.
            For p = (ListView1.Items.Count - 1) To 0 Step -1
                If ListView1.Items(p).Text = ListView2.Items(I).Text Then
                    ListView1.Items.RemoveAt(p)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Appends to the pool every row of the main list whose type column (SubItems(1)) equals S,
    ''' ignoring case. The row must also have a domain column (SubItems(2)) that equals the domain
    ''' dropdown text or the dropdown must read "All". Only the name and type are copied, into a new
    ''' two-column item. It neither clears the pool nor checks for names already present, so callers
    ''' handle clearing and removal of chosen names.
    ''' </summary>
    Private Sub GetFromList(ByVal S As String)
        ' This routine will get all items in listview1 of type 'S' -
        Dim K As Integer
        Dim DoProgress As Boolean
        If MainForm.ListView1.Items.Count = 0 Then
            Exit Sub
        End If
        ' The progress bar is shown only for more than 200 rows; Value runs from 0 to Count-1
        ' against a Maximum of Count.
        If MainForm.ListView1.Items.Count > 200 Then
            DoProgress = True
        End If
        If DoProgress = True Then
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = MainForm.ListView1.Items.Count
            ProgressBar1.Visible = True
        End If

        For K = 0 To (MainForm.ListView1.Items.Count - 1)
            If DoProgress = True Then
                ProgressBar1.Value = K
            End If
            ' Pumping messages on every row keeps the window responsive during long scans, so
            ' other handlers of this form can run before the loop finishes.
            LANBmain.DoEvents()
            If MainForm.ListView1.Items(K).SubItems(1).Text.ToUpper = S.ToUpper Then 'type
                If DoingDomains = False Then
                    If MainForm.ListView1.Items(K).SubItems(2).Text.ToUpper = ddbDomains.Text.ToUpper Or ddbDomains.Text.ToUpper = "ALL" Then 'domain
                        ' In Visual Basic the bound is the upper index, so this is a two-element
                        ' array: name in column 0, type in column 1.
                        Dim lvals(1) As String ' Note that array is 1 larger then value passed 
                        lvals(0) = MainForm.ListView1.Items(K).Text
                        lvals(1) = MainForm.ListView1.Items(K).SubItems(1).Text
                        Dim LI As New System.Windows.Forms.ListViewItem(lvals)
                        ListView1.Items.Add(LI)
                    End If
                End If
            End If
        Next

        If DoProgress = True Then
            ProgressBar1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Every row of the main list is copied: rows the user had selected in the main window go to
    ''' the chosen list, the rest to the pool. The dropdowns and the filtered pool are built
    ''' afterwards, so RefreshAllDevs can drop pool rows whose names are already chosen.
    ''' </summary>
    Private Sub FrmInit()
        Initialized = True
        'Init available devices listbox using data from mainform listview1 -
        ListView1.Items.Clear()
        ListView2.Items.Clear()
        DoingDomains = False
        Dim i, K As Integer
        If DoingDomains Then
            ListView1.Items.Clear()
            For K = 0 To Win_WorkGroups.Count - 1
                Dim lvals5(1) As String
                lvals5(0) = Win_WorkGroups.Item(K).Name
                lvals5(1) = "Workgroup"
                Dim LI5 As New System.Windows.Forms.ListViewItem(lvals5)
                ListView1.Items.Add(LI5)
            Next

            For K = 0 To NT_DomainList.Count - 1
                Dim lvals5(1) As String
                lvals5(0) = NT_DomainList.Item(K).Name
                lvals5(1) = "NT Domain"
                Dim LI5 As New System.Windows.Forms.ListViewItem(lvals5)
                ListView1.Items.Add(LI5)
            Next

            Dim t As New ADDevClass
            For K = 0 To AD_DomainList.Count - 1
                Dim lvals5(1) As String
                lvals5(0) = FixName((t.GetDomainFQDN(AD_DomainList.Item(K).Name)))
                lvals5(1) = "AD"
                Dim LI5 As New System.Windows.Forms.ListViewItem(lvals5)
                ListView1.Items.Add(LI5)
            Next
            ' In domain mode the device and domain filters do not apply, so both dropdowns are
            ' disabled.
            ddbDomains.Enabled = False
            ddbDevices.Enabled = False
        Else
            For i = 0 To (MainForm.ListView1.Items.Count - 1)
                Dim lvals5(1) As String
                lvals5(0) = MainForm.ListView1.Items(i).Text
                lvals5(1) = MainForm.ListView1.Items(i).SubItems(1).Text
                Dim LI5 As New System.Windows.Forms.ListViewItem(lvals5)
                If MainForm.ListView1.Items(i).Selected = False Then
                    ListView1.Items.Add(LI5)
                Else
                    ListView2.Items.Add(LI5)
                End If
            Next
        End If

        SearchParms = SearchStuff ' Save entry values -
        ' Init list of device types in the dropdown box -
        ShowDomainTypes()

        RefreshAllDevs()

    End Sub
    ''' <summary>
    ''' The selected indices are copied into Sel first because removing rows changes
    ''' ListView1.SelectedIndices. The copy is processed from the highest index down so each removal
    ''' leaves the lower indices still pending valid; for example, with rows 2 and 5 selected, row 5
    ''' goes first and row 2 still points at the right item. A name already chosen is not added
    ''' again but is still removed from the pool. Any exception is swallowed, which can leave a move
    ''' half done.
    ''' </summary>
    Private Sub lvAddtoSelected()
        'Add selected items to selected list -
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Try
            Dim SI As Integer
            ' Sel has exactly one slot per selected row, indices 0 to Count-1.
            Dim Sel(ListView1.SelectedIndices.Count - 1) As Integer
            Dim j, I, K As Integer
            Dim f As Boolean
            SI = 0
            For Each I In ListView1.SelectedIndices
                Sel(SI) = I
                SI = SI + 1
            Next

            For K = UBound(Sel) To 0 Step -1
                f = False
                'first check and make sure device is not on the list already --
                For j = (ListView2.Items.Count - 1) To 0 Step -1
                    ' Guards against a stored index that no longer fits the pool before it is
                    ' read.
                    If Sel(K) < ListView1.Items.Count Then
                        If ListView2.Items(j).Text = ListView1.Items(Sel(K)).Text Then
                            f = True 'it already exists...
                            Exit For
                        End If
                    End If
                    If f Then Exit For
                Next
                If (f = False) Then
                    Dim lvals(1) As String ' Note that array is 1 larger then value passed
                    lvals(0) = ListView1.Items(Sel(K)).Text
                    lvals(1) = ListView1.Items(Sel(K)).SubItems(1).Text
                    Dim LI As New System.Windows.Forms.ListViewItem(lvals)
                    ListView2.Items.Add(LI)


                End If
                ' And removes from the available list -
                ListView1.Items(Sel(K)).Remove()
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of lvAddtoSelected: it copies the chosen list's selected indices, walks them from the
    ''' highest down, and puts each name back in the pool unless it is already there. The row is
    ''' then removed from the chosen list, and errors are swallowed.
    ''' </summary>
    Private Sub lvRemoveFromSelected()
        ' Remove selected items from selected list -
        If ListView2.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim SI As Integer = 0
        Try
            Dim Sel(ListView2.SelectedItems.Count - 1) As Integer
            For Each I As Integer In ListView2.SelectedIndices
                Sel(SI) = I
                SI = SI + 1
            Next

            ' Add devices back to available list. Do it backwards so rows are removed from listview properly -
            Dim K, j As Integer
            Dim f As Boolean
            For K = UBound(Sel) To 0 Step -1
                f = False
                'first check and make sure device is not on the list already --
                For j = (ListView1.Items.Count - 1) To 0 Step -1
                    If Sel(K) < ListView2.Items.Count Then
                        If ListView1.Items(j).Text = ListView2.Items(Sel(K)).Text Then
                            f = True 'it already exists...
                            Exit For
                        End If
                    End If
                    If f Then Exit For
                Next
                If (f = False) Then
                    Dim lvals(1) As String ' Note that array is 1 larger then value passed
                    lvals(0) = ListView2.Items(Sel(K)).Text
                    lvals(1) = ListView2.Items(Sel(K)).SubItems(1).Text
                    Dim LI As New System.Windows.Forms.ListViewItem(lvals)
                    ListView1.Items.Add(LI)
                End If
                'and removes it from the selected list --
                ListView2.Items(Sel(K)).Remove()
            Next
        Catch ex As Exception
        End Try

    End Sub

    Private Sub lvAddtoSelectedO()
        ' Add selected items to selected list -
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim f As Boolean
        Dim K, p As Integer
        Dim SI As Integer = 0
        Dim Sel(ListView1.SelectedIndices.Count - 1) As Integer
        For Each I As Integer In ListView1.SelectedIndices
            Sel(SI) = I
            SI = SI + 1
        Next

        For K = UBound(Sel) To 0
            f = False
            'first check and make sure device is not on the list already --
            For p = (ListView2.Items.Count - 1) To 0 Step -1
                If Sel(K) < ListView2.Items.Count Then
                    If ListView2.Items(p).Text = ListView1.Items(Sel(K)).Text Then
                        f = True 'it already exists...
                        Exit For
                    End If
                End If
                If f Then Exit For
            Next
            'now put in the device -
            If (f = False) Then
                Dim lvals(1) As String ' Note that array is 1 larger then value passed
                lvals(0) = ListView1.Items(Sel(K)).Text
                lvals(1) = ListView1.Items(Sel(K)).SubItems(1).Text
                Dim LI As New System.Windows.Forms.ListViewItem(lvals)
                ListView2.Items.Add(LI)
            End If
            'And remove it from the available list -
            ListView1.Items(Sel(K)).Remove()
        Next

    End Sub
    Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        lvAddtoSelected()
    End Sub


    Private Sub lvRemoveFromSelectedO()
        ' Remove selected items from selected list -
        If ListView2.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim f As Boolean
        Dim K, p As Integer
        Dim Sel(ListView2.SelectedItems.Count - 1) As Integer
        Dim SI As Integer = 0
        For Each I As Integer In ListView2.SelectedIndices
            Sel(SI) = I
            SI = SI + 1
        Next

        'Add devices back to available list. Do it backwards so rows
        ' are removed from listview properly -
        For K = UBound(Sel) To 0
            f = False
            'first check and make sure device is not on the list already --
            For p = (ListView1.Items.Count - 1) To 0 Step -1
                If Sel(K) < ListView2.Items.Count Then
                    If ListView1.Items(p).Text = ListView2.Items(Sel(K)).Text Then
                        f = True 'it already exists...
                        Exit For
                    End If
                End If
                If f Then Exit For
            Next
            If (f = False) Then
                Dim lvals(1) As String ' Note that array is 1 larger then value passed
                lvals(0) = ListView2.Items(Sel(K)).Text
                lvals(1) = ListView2.Items(Sel(K)).SubItems(1).Text
                Dim LI As New System.Windows.Forms.ListViewItem(lvals)
                ListView1.Items.Add(LI)
            End If
            'and removes it from the selected list --
            ListView2.Items(Sel(K)).Remove()
        Next
    End Sub
    Private Sub bRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemove.Click
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Walks the pool from the end and adds each name not already chosen, then removes the row
    ''' whatever the outcome, so the pool is always empty afterwards.
    ''' </summary>
    Private Sub bAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAddAll.Click
        ' Go through each available device and, if it isn't already selected, add it! -
        Dim I, J, K As Integer
        Dim found As Boolean
        For J = ListView1.Items.Count - 1 To 0 Step -1
            found = False
            For I = 0 To (ListView2.Items.Count - 1)
                If ListView2.Items(I).Text = ListView1.Items(J).Text Then
                    found = True
                    Exit For
                End If
                If found Then Exit For
            Next
            If found = False Then
                Dim lvals(1) As String ' Note that array is 1 larger then value passed
                lvals(0) = ListView1.Items(J).Text
                lvals(1) = ListView1.Items(J).SubItems(1).Text
                Dim LI As New System.Windows.Forms.ListViewItem(lvals)
                ListView2.Items.Add(LI)
            End If
            ListView1.Items.RemoveAt(J)
        Next
    End Sub

    ''' <summary>
    ''' Mirror of bAddAll_Click: every chosen row goes back to the pool unless its name is already
    ''' there, and the chosen list is always emptied.
    ''' </summary>
    Private Sub bRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemoveAll.Click
        'Go through and remove all members of selected list into available list
        Dim I, J, K As Integer
        Dim found As Boolean
        For J = ListView2.Items.Count - 1 To 0 Step -1
            found = False
            For I = 0 To (ListView1.Items.Count - 1)
                If ListView2.Items(J).Text = ListView1.Items(I).Text Then
                    found = True
                    Exit For
                End If
                If found Then Exit For
            Next
            If found = False Then
                Dim lvals(1) As String ' Note that array is 1 larger then value passed
                lvals(0) = ListView2.Items(J).Text
                lvals(1) = ListView2.Items(J).SubItems(1).Text
                Dim LI As New System.Windows.Forms.ListViewItem(lvals)
                ListView1.Items.Add(LI)
            End If
            ListView2.Items.RemoveAt(J)
        Next
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Double-clicking uses the same routine as the Add button and acts on the whole current
    ''' selection, not only the clicked row.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        lvAddtoSelected()
    End Sub

    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Rebuilds the pool from scratch for the current dropdowns: it clears ListView1, appends the
    ''' matching rows, removes names already chosen and updates the count label. Its type lists are
    ''' wider than RefreshAllDevs'; for example "Domain Controllers" pulls rows typed DC, PDC,
    ''' PrimaryDC, BackupDC and BDC from the chosen domain.
    ''' </summary>
    Private Sub SelectionChanged()
        Dim I, J As Integer

        ListView1.Items.Clear()
        If DoingDomains Then
            Select Case ddbDomains.SelectedIndex
                Case 0
                    'All-
                    ListView1.Items.Clear()
                    For I = 0 To Win_WorkGroups.Count - 1
                        Dim lvals(1) As String
                        lvals(0) = Win_WorkGroups.Item(I).Name
                        lvals(1) = "Workgroup"
                        Dim LI As New System.Windows.Forms.ListViewItem(lvals)
                        ListView1.Items.Add(LI)
                    Next
                    For I = 0 To NT_DomainList.Count - 1
                        Dim lvals(1) As String
                        lvals(0) = NT_DomainList.Item(I).Name
                        lvals(1) = "NT Domain"
                        Dim LI As New System.Windows.Forms.ListViewItem(lvals)
                        ListView1.Items.Add(LI)
                    Next
                    Dim Temp As New ADDevClass
                    For I = 0 To AD_DomainList.Count - 1
                        Dim lvals(1) As String
                        lvals(0) = FixName((Temp.GetDomainFQDN(AD_DomainList.Item(I).Name)))
                        lvals(1) = "AD"
                        Dim LI As New System.Windows.Forms.ListViewItem(lvals)
                        ListView1.Items.Add(LI)
                    Next

                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = CStr(ddbDomains.Items(0))
                    End If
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
                ' The dropdown text "NON NT based Windows Devices" selects rows whose type is NON
                ' WINDOWS.
                Case "Non Windows Devices", "NON NT based Windows Devices"
                    GetFromList("NON WINDOWS")
                Case "Windows"
                    GetFromList("Windows")
                Case "Servers"
                    GetFromList("Server")
            End Select
        End If

        ' Go through selected items -
        For J = 0 To (ListView2.Items.Count - 1)
            ' Exit For removes only the first pool row matching each chosen name; the clear at the
            ' start of this method normally leaves only one.
            For I = (ListView1.Items.Count - 1) To 0 Step -1
                If ListView2.Items(J).Text = ListView1.Items(I).Text Then
                    ListView1.Items(I).Remove()
                    Exit For
                End If
            Next
        Next
        ' Counts only the rows still available after chosen names are taken out.
        AllCount.Text = "Devices:" & ListView1.Items.Count.ToString()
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


    ''' <summary>
    ''' The domain text is part of GetFromList's filter, so a domain change also rebuilds the pool.
    ''' </summary>
    Private Sub ddbDomains_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddbDomains.SelectedIndexChanged
        SelectionChanged()
    End Sub

    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Serialises access to the shared GlobalCollection and SearchStuff through GlobalInUse: it
    ''' waits while another user holds the flag, takes it, and always releases it at the end. That
    ''' release also follows the validation messages, which leave SelectionsDone False.
    ''' </summary>
    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)

        Dim GL As GlInUse
        If GlobalInUse = True Then
            GL = New GlInUse
            GL.Show()
        End If
        ' Spins while pumping messages so the wait window and the rest of the UI stay responsive
        ' until the flag clears.
        Do While GlobalInUse = True
            Application.DoEvents()
        Loop

        ' GL is created only when the flag was held, so the Try absorbs the error from reading
        ' Visible when no wait window exists.
        Try
            If GL.Visible = True Then
                GL.Close()
            End If
        Catch ex As Exception
        End Try

        GlobalInUse = True
        SelectionsDone = False

        Dim strTime, strHr, strMin, strSec As String
        ' Val reads the leading number and gives 0 for text with none, so "7a" counts as 7 and an
        ' empty box as 0; both pass the range checks.
        If Val(tbhour.Text) > 23 Or Val(tbhour.Text) < 0 Then
            MsgBox("Invalid Hour")
        ElseIf Val(tbmin.Text) > 59 Or Val(tbmin.Text) < 0 Then
            MsgBox("Invalid minute")
        ElseIf Val(tbsec.Text) > 59 Or Val(tbsec.Text) < 0 Then
            MsgBox("Invalid second")
        Else
            strHr = tbhour.Text : strMin = tbmin.Text : strSec = tbsec.Text
            ' Pads each field to two digits so the three join into HHMMSS; hour "7", minute "5"
            ' and second "0" become "070500".
            strHr = strHr.PadLeft(2, "0"c)
            strMin = strMin.PadLeft(2, "0"c)
            strSec = strSec.PadLeft(2, "0"c)
            ' Each chosen name is enqueued in the chosen list's order, in either mode.
            For I As Integer = 0 To ListView2.Items.Count - 1
                If DoingDomains Then
                    GlobalCollection.Enqueue(ListView2.Items.Item(I).Text)
                Else
                    GlobalCollection.Enqueue(ListView2.Items.Item(I).Text)
                End If
            Next

            Try
                Dim Qtype As Integer = 0
                Dim t As String

                Dim SearchP As New SearchParameters
                SearchP.QueryType = "SCHEDULED JOBS"
                ' An upper bound of 3 gives four slots: command, flags, weekdays, and time plus
                ' month days.
                SearchP.OtherParameters = New String(3) {}
                SearchP.OtherParameters(0) = tbcmd.Text
                ' Builds a three-character flag string, one "1" or "0" per checkbox in the order
                ' cbnonin, CBRUNPER, CBfIRST; with only CBRUNPER checked the result is "010".
                If cbnonin.Checked = True Then
                    t = "1"
                Else
                    t = "0"
                End If
                If CBRUNPER.Checked = True Then
                    t = t & "1"
                Else
                    t = t & "0"
                End If
                If CBfIRST.Checked = True Then
                    t = t & "1"
                Else
                    t = t & "0"
                End If
                SearchP.OtherParameters(1) = t
                t = String.Empty
                ' Weekday digits run from 1 for Monday to 7 for Sunday, always in that order;
                ' Monday, Wednesday and Sunday give "137", and no boxes give an empty string.
                If cbmon.Checked Then t = t & "1"
                If cbtue.Checked Then t = t & "2"
                If cbwed.Checked Then t = t & "3"
                If cbthu.Checked Then t = t & "4"
                If cbfri.Checked Then t = t & "5"
                If cbsat.Checked Then t = t & "6"
                If cbsun.Checked Then t = t & "7"
                SearchP.OtherParameters(2) = t ' days of the week
                t = String.Empty
                ' Joins the picked days of the month in list order with commas and no trailing
                ' comma; picks "5" then "15" give "5,15".
                For I As Integer = 0 To lbdayspicked.Items.Count - 1
                    t = CStr(t & lbdayspicked.Items(I))
                    If I < lbdayspicked.Items.Count - 1 Then
                        t = t & ","
                    End If
                Next
                ' Time and day list share slot 3, separated by a tab, such as "070500" + tab +
                ' "5,15"; GetSearchParms2 keeps them in separate slots instead.
                SearchP.OtherParameters(3) = strHr & strMin & strSec & vbTab & t

                ' Replacing SearchStuff before marking success means a failure above leaves the
                ' previous parameters in place.
                SearchStuff = SearchP
                SelectionsDone = True
            Catch ex As Exception
                MsgBox("Error in Where Statement ")
            End Try
        End If
        GlobalInUse = False
    End Sub

    ''' <summary>
    ''' Requires at least one chosen device and a non-empty command. DialogResult is set only when
    ''' the parameters were stored, and setting it closes the form when it is shown modally.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click
        If ListView2.Items.Count = 0 Then
            MsgBox("No devices selected.  Click Cancel or modify your search criterea")
            Exit Sub
        End If
        If tbcmd.Text.Length = 0 Then
            MsgBox("You must specify a command")
            Exit Sub
        End If

        GetGlobalSelectionsDev("Scheduled Jobs")
        If Not SelectionsDone Then Exit Sub
        DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Builds the parameters with GetSearchParms2, which leaves GlobalInUse, GlobalCollection and
    ''' SearchStuff alone, asks for a file name through frmAddFavs, and saves the chosen device
    ''' names with the parameters. The name dialog passes its result back through SaveFaveName.
    ''' </summary>
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        'Write Favorite file based on what we have selected in this dialogue and pass back to caller
        Dim FQwithopERSISTENCE As New LBFavs
        Dim strlist() As String
        Dim path() As String
        Dim FSP As SearchParameters = GetSearchParms2()
        If FSP.OtherParameters Is Nothing Then Return
        If ListView2.Items.Count = 0 Then Return 'Nothing to save.

        'GET NAME FOR FAVORITE AND SAVE IT HERE IF NOT CANCELED -

        Dim wwff As New frmAddFavs
        wwff.DefaultContainer = DetailedQuery
        If wwff.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim favfilename As String = SaveFaveName
        If favfilename Is Nothing Then Return
        If favfilename.Length = 0 Then Return


        Dim relativepath As String = String.Empty
        path = favfilename.Split("\")
        ' InStr is 1-based and returns 0 when "\FAVORITES" is absent, and the case of the path
        ' does not matter because both sides are uppercased.
        Dim startpos As Integer = InStr(favfilename.ToUpper, "\FAVORITES")
        If startpos = 0 Then
            MsgBox("Error saving favorites.  Invalid path!")
            Exit Sub
        End If
        ' Adding 11 skips the ten characters of "\FAVORITES" and the separator after it. For
        ' "C:\App\Favorites\Jobs\Night.xml" the match is at 7, Mid from 18 gives "Jobs\Night.xml",
        ' and cutting the name plus its separator (10 characters) leaves "Jobs".
        relativepath = favfilename
        're-size to get only the part we want - 
        relativepath = Mid(relativepath, startpos + 11, relativepath.Length)
        'Get rid of the file name, too.  We just want path minus existing favorites dir and filename
        ' A name straight under Favorites, with no folder between, is saved in Favorites itself.
        If relativepath.ToUpper <> path(path.Length - 1).ToUpper Then
            relativepath = Mid(relativepath, 1, relativepath.Length - (path(path.Length - 1).Length + 1))
        Else
            relativepath = DefDir & "Favorites"
        End If
        ' From here favfilename is the bare file name; the folder travels separately in
        ' relativepath.
        favfilename = path(path.Length - 1)
        Dim I As Integer
        ' The saved device list is the names in the chosen list, in display order.
        ReDim strlist(ListView2.Items.Count - 1)
        For I = 0 To ListView2.Items.Count - 1
            strlist(I) = ListView2.Items(I).Text
        Next
        If FQwithopERSISTENCE.SaveFavorites("SCHEDULED JOBS", strlist, FSP, favfilename, FSP.OtherParameters, relativepath) = False Then
            MsgBox("Save Favorites Failed")
        End If

    End Sub

    ''' <summary>
    ''' Applies the same checks and encoding as GetGlobalSelectionsDev but only returns the result,
    ''' with five slots. Slot 3 holds HHMMSS alone and slot 4 the comma-joined month days. On a bad
    ''' time it shows a message and leaves before OtherParameters is filled, and bnFav_Click stops
    ''' when OtherParameters is Nothing.
    ''' </summary>
    Private Function GetSearchParms2() As SearchParameters
        Dim sp As SearchParameters
        Try
            Dim timestart As Integer = 0
            Dim strTime As String
            Dim strdays As String
            If Val(tbhour.Text) > 23 Or Val(tbhour.Text) < 0 Then
                MsgBox("Invalid Hour")
                Exit Function
            ElseIf Val(tbmin.Text) > 59 Or Val(tbmin.Text) < 0 Then
                MsgBox("Invalid minute")
                Exit Function
            ElseIf Val(tbsec.Text) > 59 Or Val(tbsec.Text) < 0 Then
                MsgBox("Invalid second")
                Exit Function
            Else
                Dim strhour As String, strmin As String, strsec As String
                strhour = tbhour.Text : strmin = tbmin.Text : strsec = tbsec.Text
                strhour = strhour.PadLeft(2, "0"c)
                strmin = strmin.PadLeft(2, "0"c)
                strsec = strsec.PadLeft(2, "0"c)
                ' An upper bound of 4 gives five slots, one more than the parameters stored for
                ' OK.
                sp.OtherParameters = New String(4) {}
                sp.OtherParameters(0) = tbcmd.Text
                If cbnonin.Checked = True Then
                    strTime = "1"
                Else
                    strTime = "0"
                End If
                If CBRUNPER.Checked = True Then
                    strTime = strTime & "1"
                Else
                    strTime = strTime & "0"
                End If
                If CBfIRST.Checked = True Then
                    strTime = strTime & "1"
                Else
                    strTime = strTime & "0"
                End If
                sp.OtherParameters(1) = strTime
                strTime = String.Empty
                If cbmon.Checked Then strTime = strTime & "1"
                If cbtue.Checked Then strTime = strTime & "2"
                If cbwed.Checked Then strTime = strTime & "3"
                If cbthu.Checked Then strTime = strTime & "4"
                If cbfri.Checked Then strTime = strTime & "5"
                If cbsat.Checked Then strTime = strTime & "6"
                If cbsun.Checked Then strTime = strTime & "7"
                sp.OtherParameters(2) = strTime ' days of the week
                ' Holds the time alone, for example "233000" for 23:30:00.
                sp.OtherParameters(3) = strhour & strmin & strsec
                strdays = String.Empty
                For I As Integer = 0 To lbdayspicked.Items.Count - 1
                    strdays = CStr(strdays & lbdayspicked.Items(I))
                    If I < lbdayspicked.Items.Count - 1 Then
                        strdays = strdays & ","
                    End If
                Next
                sp.OtherParameters(4) = strdays
                Return sp

            End If
        Catch ex As Exception
            MsgBox("Error in Where Statement ")
            Return Nothing
        End Try

    End Function

    Private Sub fqtab1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fqtab1.Click

    End Sub


    Private Sub GroupBox2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Moves the day shown in ddbdays into lbdayspicked unless it is already there. Removing it
    ''' from the dropdown keeps a day from being picked twice.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'Top button, so move an item over to the selected list
        If ddbdays.Text.Length = 0 Then Exit Sub
        Dim additem As Boolean
        Dim putitem As String = ddbdays.Text
        additem = True
        Dim I As Integer
        For I = 0 To lbdayspicked.Items.Count - 1
            ' With Option Strict Off this compares the list item and the string late-bound, as
            ' text.
            If lbdayspicked.Items(I) = putitem Then
                additem = False
                Exit For
            End If
        Next
        If additem = True Then
            lbdayspicked.Items.Add(putitem)
            ddbdays.Items.Remove(putitem)
        End If

    End Sub

    ''' <summary>
    ''' Moves the first selected picked day back to the dropdown, adding it only if absent. Exit For
    ''' stops after one item, so one click returns one day. Returned days go to the end of the
    ''' dropdown, so "3" put back after "31" appears last.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'Bottom button, so move an item over to the listview
        If lbdayspicked.Items.Count = 0 Then Exit Sub
        If lbdayspicked.SelectedIndices.Count = 0 Then Exit Sub
        Dim I As Integer
        Dim additem As Boolean
        Dim itemindex As Integer

        For Each I In lbdayspicked.SelectedIndices
            Dim putitem As Object = lbdayspicked.Items(I)
            additem = True
            For itemindex = 0 To ddbdays.Items.Count - 1
                If ddbdays.Items(itemindex) = putitem Then
                    additem = False
                End If
            Next
            If additem Then
                ddbdays.Items.Add(putitem)
            End If
            lbdayspicked.Items.Remove(putitem)
            Exit For
        Next

    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub
End Class
