''' <summary>
''' Lets the user choose target devices for a detailed query and build a where clause for it, then
''' passes both on through shared state. FrmInit splits the main window's device list into an
''' available list (ListView1) and a selected list (ListView2), using the main list's current
''' selection, and fills the filters and the Where1 field list. The filter drop-downs rebuild
''' ListView1 through SelectionChanged and GetFromList, and the move buttons shift rows between the
''' two lists so that a name stays in only one. Button5 adds condition lines to TextBox2, which
''' GetSearchParms2 parses; OK then publishes the selected names and parameters under the
''' GlobalInUse flag.
''' </summary>
Public Class frmDetailedQuery2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True by FrmInit once the lists and filters have been filled.
    ''' </summary>
    Private Initialized As Boolean = False
    ''' <summary>
    ''' Takes the value of the global SearchStuff in FrmInit; bnFav_Click declares a local of the
    ''' same name that hides this field there.
    ''' </summary>
    Private SearchParms As SearchParameters
    Private SelDeviceList As Queue = New Queue
    ''' <summary>
    ''' Chooses between listing domains and workgroups and listing devices when ListView1 is
    ''' rebuilt; FrmInit sets it False, which selects device mode.
    ''' </summary>
    Private DoingDomains As Boolean = False

    ''' <summary>
    ''' Declared WithEvents so that fillcombobox_ShowData receives each column value as
    ''' GetColumnsFor produces it.
    ''' </summary>
    Public WithEvents FillComboBox As GetReportColumns

    ''' <summary>
    ''' InitializeComponent must run before FrmInit, because FrmInit fills the list views and combo
    ''' boxes that InitializeComponent creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.Text = DetailedQuery
        FrmInit()

    End Sub

    ''' <summary>
    ''' Clears the shared DetailedQueryString each time the form loads; only bnOk_Click sets it
    ''' again, so a dialog closed through Cancel leaves it empty.
    ''' </summary>
    Private Sub frmDetailedQuery2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = DetailedQuery
        DetailedQueryString = ""
    End Sub

    ''' <summary>
    ''' Fills the domain filter with "All" and then the workgroup, NT domain and AD names, in that
    ''' order, so index 0 always means all domains; AD names go through GetDomainFQDN and then
    ''' FixName. The device filter gets seven fixed texts, and SelectionChanged matches on them
    ''' exactly.
    ''' </summary>
    Private Sub ShowDomainTypes()
        Dim AD As ADDevClass
        Dim i As Integer

        ddbDomains.Items.Clear()
        ddbDevices.Items.Clear()

        ddbDomains.Items.Add("All")
        For i = 0 To Win_WorkGroups.Count - 1
            ddbDomains.Items.Add(Win_WorkGroups(i).Name)
        Next
        For i = 0 To NT_DomainList.Count - 1
            ddbDomains.Items.Add(NT_DomainList(i).Name)
        Next
        AD = New ADDevClass

        For i = 0 To AD_DomainList.Count - 1
            ddbDomains.Items.Add(FixName(AD.GetDomainFQDN(AD_DomainList(i).Name)))
        Next

        If ddbDomains.Items.Count > 0 Then
            ddbDomains.Text = ddbDomains.Items(0)
        End If

        ddbDevices.Items.Clear()
        ddbDevices.Items.Add("All")
        ddbDevices.Items.Add("Workstations")
        ddbDevices.Items.Add("Domain Controllers")
        ddbDevices.Items.Add("Non Domain Controllers")
        ddbDevices.Items.Add("Servers")
        ddbDevices.Items.Add("NON Windows")
        ddbDevices.Items.Add("Windows")


        ' The device filter starts on "All", the first entry.
        ddbDevices.Text = ddbDevices.Items(0)
    End Sub

    ''' <summary>
    ''' Rebuilds ListView1 from the two filters and then removes every name already in ListView2;
    ''' SelectionChanged performs the same job for the drop-down events.
    ''' </summary>
    Private Sub RefreshAllDevs()

        Dim i, j As Integer
        Dim AD As ADDevClass


        ListView1.Items.Clear()
        If DoingDomains Then
            ' In domain mode only index 0 is handled, so any other selected domain leaves
            ' ListView1 empty.
            Select Case ddbDomains.SelectedIndex
                Case 0 ' All Domains/Workgroups...all devices types
                    ListView1.Items.Clear()

                    For i = 0 To Win_WorkGroups.Count - 1
                        Dim mi() As String = {Win_WorkGroups(i).Name, "Workgroup"}
                        Dim lvi As New ListViewItem(mi)
                        ListView1.Items.Add(lvi)
                    Next
                    For i = 0 To NT_DomainList.Count - 1
                        Dim mi() As String = {NT_DomainList(i).Name, "NT Domain"}
                        Dim lvi As New ListViewItem(mi)
                        ListView1.Items.Add(lvi)
                    Next
                    AD = New ADDevClass

                    For i = 0 To AD_DomainList.Count - 1
                        Dim mi() As String = {FixName(AD.GetDomainFQDN(AD_DomainList(i).Name)), "AD"}
                        Dim lvi As New ListViewItem(mi)
                        ListView1.Items.Add(lvi)
                    Next

                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = ddbDomains.Items(0)
                    End If

            End Select


        Else
            ' The case is chosen by the drop-down's display text; GetFromList compares type names
            ' without regard to case, so "WORKSTATION" and "Workstation" pick the same rows.
            Select Case ddbDevices.Text
                Case "All"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("Server")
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
                    GetFromList("Server")
                    GetFromList("Workstation")
                Case "NON Windows"
                    GetFromList("NON WINDOWS")
                Case "Windows Devices"
                    GetFromList("WINDOWS")
                Case "Servers"
                    GetFromList("Server")

            End Select
        End If

        'now remove the ones already selected

        For j = 0 To ListView2.Items.Count - 1
            ' The inner loop runs backward so that RemoveAt does not shift rows still to be
            ' checked, and it has no Exit For, so every copy of a selected name is removed.
            For i = ListView1.Items.Count - 1 To 0 Step -1
                If ListView1.Items(i).Text = ListView2.Items(j).Text Then
                    ListView1.Items.RemoveAt(i)
                End If
            Next i
        Next j

    End Sub

    ''' <summary>
    ''' Scans the main window's device list and appends to ListView1 each row whose type column
    ''' (subitem 1) equals S, ignoring case, and whose domain column (subitem 2) equals the chosen
    ''' domain, or any domain when "All" is chosen. It never clears ListView1, so callers clear it
    ''' first and call once per type name; calls for "DC" and then "PDC" collect both kinds.
    ''' </summary>
    Private Sub GetFromList(ByVal S As String)
        Dim i As Integer
        Dim ShowBar As Boolean

        ' The progress bar appears only for lists of more than 200 rows. For 250 rows, Maximum is
        ' 250 and Value goes from 0 to 249.
        If LANBMain.MainForm.ListView1.Items.Count > 200 Then
            ShowBar = True
        End If

        If ShowBar Then
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = LANBMain.MainForm.ListView1.Items.Count
            ProgressBar1.Visible = True
        End If

        For i = 0 To LANBMain.MainForm.ListView1.Items.Count - 1
            If ShowBar Then ProgressBar1.Value = i
            ' Pumps the message queue for each row so the window stays responsive during a long
            ' scan; this also lets other event handlers of this form run in the middle of the
            ' scan.
            LANBMain.DoEvents()
            If LANBMain.MainForm.ListView1.Items(i).SubItems(1).Text.ToUpper = S.ToUpper Then
                If Not DoingDomains Then
                    ' Rows are added only in device mode; upper-casing both sides lets any casing
                    ' of the chosen domain or of "All" match.
                    If LANBMain.MainForm.ListView1.Items(i).SubItems(2).Text.ToUpper = ddbDomains.Text.ToUpper Or ddbDomains.Text.ToUpper = "ALL" Then
                        ' Only the name and type columns are copied, which matches the two-column
                        ' rows that FrmInit builds.
                        Dim mi() As String = {LANBMain.MainForm.ListView1.Items(i).Text, _
                             LANBMain.MainForm.ListView1.Items(i).SubItems(1).Text}
                        Dim lvi As New System.Windows.Forms.ListViewItem(mi)
                        ListView1.Items.Add(lvi)

                    End If
                End If
            End If

        Next
        If ShowBar Then
            ProgressBar1.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Copies every row of the main device list, keeping only the name and type columns: selected
    ''' rows go to ListView2 and the rest to ListView1. Then it fills the domain and device filters,
    ''' the operator list and the report field list.
    ''' </summary>
    Private Sub FrmInit()
        Dim i As Integer

        Initialized = True

        ListView1.Items.Clear()
        ListView2.Items.Clear()

        DoingDomains = False

        'get list of selected machines

        For i = 0 To LANBMain.MainForm.ListView1.Items.Count - 1
            Dim mi() As String = {LANBMain.MainForm.ListView1.Items(i).Text, _
                 LANBMain.MainForm.ListView1.Items(i).SubItems(1).Text}

            Dim lvi As New ListViewItem(mi)
            If Not LANBMain.MainForm.ListView1.Items(i).Selected Then
                ListView1.Items.Add(lvi)
            Else
                ListView2.Items.Add(lvi)
            End If
        Next

        SearchParms = SearchStuff

        ShowDomainTypes()

        Whereopts.Items.Clear()

        ' These operator texts are written verbatim into condition lines by Button5_Click and read
        ' back as op1 by GetSearchParms2, so changing a text changes the stored operator value.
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

        ' Where1 is cleared before GetColumnsFor runs because the columns arrive through ShowData
        ' events. Their arrival order becomes the index that GetDropDownIndex later returns for a
        ' field.
        FillComboBox = New GetReportColumns

        Where1.Items.Clear()

        ' A failure only shows a message; the form stays usable with an empty field list, and
        ' every field in a condition then maps to -1.
        If Not FillComboBox.GetColumnsFor(DetailedQuery.ToUpper) Then
            MsgBox("Unable To Get Report Fields for " & DetailedQuery)
        End If

    End Sub

    ''' <summary>
    ''' Appends each column in arrival order, and that order defines the Where1 indices.
    ''' </summary>
    Private Sub fillcombobox_ShowData(ByVal valdata As Object) Handles FillComboBox.ShowData
        Where1.Items.Add(valdata)
    End Sub

    ''' <summary>
    ''' Moves the selected rows of ListView1 to ListView2. A name already in ListView2 is not added
    ''' twice, but its row is still removed from ListView1.
    ''' </summary>
    Private Sub lvAddtoSelected()
        Dim j, i As Integer
        Dim n As Boolean
        Dim x As Integer()
        Dim row As Integer

        If ListView1.SelectedItems.Count = 0 Then
            Return
        End If
        ' Any exception ends the move without a message and keeps the rows moved up to that point.
        Try
            i = 0
            ' The selected indices are copied first because removing rows changes SelectedIndices
            ' while the loop runs.
            ReDim x(ListView1.SelectedIndices.Count - 1)
            For Each row In ListView1.SelectedIndices
                x(i) = row
                i += 1
            Next row

            ' Indices are taken from the highest to the lowest, so each removal leaves lower
            ' indices valid. With rows 2 and 5 selected, row 5 goes first; removing row 2 first
            ' would shift row 5 to index 4.
            For i = x.Length - 1 To 0 Step -1

                n = False
                For j = ListView2.Items.Count - 1 To 0 Step -1
                    ' Skips the name comparison when a stored index is no longer inside ListView1.
                    If x(i) < ListView1.Items.Count Then
                        If ListView2.Items(j).Text = ListView1.Items(x(i)).Text Then
                            n = True
                            Exit For
                        End If
                    End If

                    If n Then Exit For
                Next
                If Not n Then
                    Dim mi() As String = {ListView1.Items(x(i)).Text, ListView1.Items(x(i)).SubItems(1).Text}

                    Dim lvi As New ListViewItem(mi)
                    ListView2.Items.Add(lvi)
                End If

                ListView1.Items(x(i)).Remove()

            Next i
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Has the same shape as lvAddtoSelected but reads SelectedIndices by position and has no
    ''' exception handling.
    ''' </summary>
    Private Sub lvAddtoSelectedO()
        Dim ix() As Integer
        Dim row, j, i As Integer
        Dim n As Boolean

        If ListView1.SelectedItems.Count = 0 Then Return
        i = 0
        ReDim ix(ListView1.SelectedIndices.Count - 1)

        For row = 0 To ListView1.SelectedIndices.Count - 1
            i = ListView1.SelectedIndices(row)
            ix(row) = i
        Next row

        For i = ix.Length - 1 To 0

            n = False
            For j = ListView2.Items.Count - 1 To 0 Step -1
                If ix(i) < ListView2.Items.Count Then
                    If ListView2.Items(j).Text = ListView1.Items(ix(i)).Text Then
                        n = True
                        Exit For
                    End If
                End If

                If n Then Exit For
            Next
            If Not n Then
                Dim mi() As String = {ListView1.Items(ix(i)).Text, ListView1.Items(ix(i)).SubItems(1).Text}

                Dim lvi As New ListViewItem(mi)
                ListView2.Items.Add(lvi)
            End If

            ListView1.Items(ix(i)).Remove()

        Next i


    End Sub

    ''' <summary>
    ''' The Add button and a double-click on ListView1 both use lvAddtoSelected.
    ''' </summary>
    Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        lvAddtoSelected()
    End Sub

    ''' <summary>
    ''' Mirrors lvAddtoSelected in the other direction. Each selected ListView2 row returns to
    ''' ListView1 unless that name is already there, and it is always removed from ListView2,
    ''' highest index first.
    ''' </summary>
    Private Sub lvRemoveFromSelected()
        Dim j, i, n As Integer
        Dim y As Boolean
        Dim x As Integer()
        Dim row As Integer


        If ListView2.SelectedItems.Count = 0 Then Return
        i = 0

        ' Any exception ends the move silently, keeping the rows moved up to that point.
        Try
            ReDim x(ListView2.SelectedItems.Count - 1)

            For Each row In ListView2.SelectedIndices()
                x(i) = row
                i += 1
            Next
            For i = x.Length - 1 To 0 Step -1

                y = False
                For j = ListView1.Items.Count - 1 To 0 Step -1
                    'this protects against inconsistant behavior from the list view box
                    'when the ctrl-A selection is made
                    If x(i) < ListView2.Items.Count Then
                        If ListView1.Items(j).Text = ListView2.Items(x(i)).Text Then
                            y = True
                            Exit For
                        End If
                    End If

                    If y Then Exit For
                Next
                If Not y Then
                    Dim mi() As String = {ListView2.Items(x(i)).Text, ListView2.Items(x(i)).SubItems(1).Text}

                    Dim lvi As New ListViewItem(mi)
                    ListView1.Items.Add(lvi)
                End If

                ListView2.Items(x(i)).Remove()
            Next

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Has the same shape as lvRemoveFromSelected but reads SelectedIndices by position and has no
    ''' exception handling.
    ''' </summary>
    Private Sub lvRemoveFromSelectedO()
        Dim j, i, n As Integer
        Dim y As Boolean
        Dim x As Integer()
        Dim row As Integer


        If ListView2.SelectedItems.Count = 0 Then Return

        ReDim x(ListView2.SelectedItems.Count - 1)
        i = 0
        For row = 0 To ListView2.SelectedIndices.Count - 1
            n = ListView2.SelectedIndices(row)
            x(row) = n
        Next
        For i = x.Length - 1 To 0

            y = False
            For j = ListView1.Items.Count - 1 To 0 Step -1
                'this protects against inconsistant behavior from the list view box
                'when the ctrl-A selection is made
                If x(i) < ListView2.Items.Count Then
                    If ListView1.Items(j).Text = ListView2.Items(x(i)).Text Then
                        y = True
                        Exit For
                    End If
                End If

                If y Then Exit For
            Next
            If Not y Then
                Dim mi() As String = {ListView2.Items(x(i)).Text, ListView2.Items(x(i)).SubItems(1).Text}

                Dim lvi As New ListViewItem(mi)
                ListView1.Items.Add(lvi)
            End If

            ListView2.Items(x(i)).Remove()
        Next
    End Sub

    ''' <summary>
    ''' The Remove button and a double-click on ListView2 both use lvRemoveFromSelected.
    ''' </summary>
    Private Sub bRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemove.Click
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Walks ListView1 from the last row to the first so that RemoveAt(i) skips nothing. Each row
    ''' is appended to ListView2 unless its name is already present, so the appended rows come out
    ''' reversed: A, B, C are added as C, B, A.
    ''' </summary>
    Private Sub bAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAddAll.Click
        Dim j, i As Integer
        Dim n As Boolean

        For i = ListView1.Items.Count - 1 To 0 Step -1

            n = False
            For j = 0 To ListView2.Items.Count - 1
                If ListView2.Items(j).Text = ListView1.Items(i).Text Then
                    n = True
                    Exit For
                End If
                If n Then Exit For
            Next
            If Not n Then
                Dim mi() As String = {ListView1.Items(i).Text, ListView1.Items(i).SubItems(1).Text}

                Dim lvi As New ListViewItem(mi)
                ListView2.Items.Add(lvi)
            End If

            ListView1.Items.RemoveAt(i)

        Next i

    End Sub


    ''' <summary>
    ''' Mirrors bAddAll_Click: every ListView2 row is returned to ListView1, last row first, with
    ''' names already in ListView1 not added again.
    ''' </summary>
    Private Sub bRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemoveAll.Click
        Dim j, i As Integer
        Dim n As Boolean

        For i = ListView2.Items.Count - 1 To 0 Step -1

            n = False
            For j = 0 To ListView1.Items.Count - 1
                If ListView2.Items(i).Text = ListView1.Items(j).Text Then
                    n = True
                    Exit For
                End If
                If n Then Exit For
            Next
            If Not n Then
                Dim mi() As String = {ListView2.Items(i).Text, ListView2.Items(i).SubItems(1).Text}

                Dim lvi As New ListViewItem(mi)
                ListView1.Items.Add(lvi)
            End If

            ListView2.Items.RemoveAt(i)
        Next i

    End Sub


    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        lvAddtoSelected()
    End Sub

    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Runs for a change in either filter. It clears ListView1, gathers rows for each type name
    ''' that the device filter implies, removes names already chosen in ListView2 and then updates
    ''' the count label.
    ''' </summary>
    Private Sub SelectionChanged()
        Dim j, i As Integer
        Dim AD As ADDevClass


        'get everything but then remove the ones in the selected device list
        ListView1.Items.Clear()

        If DoingDomains Then
            ' In domain mode only index 0 is handled; any other selected domain leaves ListView1
            ' empty.
            Select Case ddbDomains.SelectedIndex
                Case 0
                    ListView1.Items.Clear()

                    For i = 0 To Win_WorkGroups.Count - 1
                        Dim mi() As String = {Win_WorkGroups(i).Name, "Workgroup"}
                        Dim lvi As New ListViewItem(mi)
                        ListView1.Items.Add(lvi)
                    Next
                    For i = 0 To NT_DomainList.Count - 1
                        Dim mi() As String = {NT_DomainList(i).Name, "NT Domain"}
                        Dim lvi As New ListViewItem(mi)
                        ListView1.Items.Add(lvi)
                    Next
                    AD = New ADDevClass
                    For i = 0 To AD_DomainList.Count - 1
                        Dim mi() As String = {FixName(AD.GetDomainFQDN(AD_DomainList(i).Name)), "AD"}
                        Dim lvi As New ListViewItem(mi)
                        ListView1.Items.Add(lvi)
                    Next

                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = ddbDomains.Items(0)
                    End If

            End Select
        Else
            ' Matching is on the exact display text added in ShowDomainTypes, so renaming an entry
            ' there means renaming its Case label here.
            Select Case ddbDevices.Text
                ' GetFromList ignores case, so "Workstation" here and "WorkStation" under "All"
                ' collect the same rows.
                Case "Workstations"
                    GetFromList("Workstation")
                Case "Domain Controllers"
                    ' Both the short and the long spellings of the controller type names are
                    ' gathered, so rows of either form appear.
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("PrimaryDC")
                    GetFromList("BackupDC")
                    GetFromList("BDC")
                Case "Backup Domain Controllers"
                    GetFromList("BDC")
                    GetFromList("BackupDC")
                ' "Non Domain Controllers" collects both server and workstation rows.
                Case "Non Domain Controllers"
                    GetFromList("Server")
                    GetFromList("Workstation")
                ' "All" gathers nine type names, including both Windows and non-Windows rows.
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
                    GetFromList("PrimaryDC")
                    GetFromList("BackupDC")
                    GetFromList("Server")
                    GetFromList("WorkStation")
                Case "NON Windows"
                    GetFromList("NON WINDOWS")
                Case "Servers"
                    GetFromList("Server")
                Case "Windows"
                    GetFromList("Windows")
            End Select
        End If
        'now remove the ones selected on the left which are already selected on the right
        For j = 0 To ListView2.Items.Count - 1
            ' Exit For removes only one ListView1 row for each selected name, the last match
            ' found; earlier duplicates of that name stay.
            For i = ListView1.Items.Count - 1 To 0 Step -1
                If ListView2.Items(j).Text = ListView1.Items(i).Text Then
                    ListView1.Items(i).Remove()
                    Exit For
                End If
            Next i
        Next j
        ' Counts only the rows left after the subtraction, that is, the devices still available.
        AllCount.Text = "Devices:" & ListView1.Items.Count.ToString()

    End Sub

    ''' <summary>
    ''' Both drop-downs call SelectionChanged, so a change to either filter rebuilds the list with
    ''' both filters applied.
    ''' </summary>
    Private Sub ddbDevices_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.SelectedIndexChanged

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
    ''' Waits until GlobalInUse clears, showing GlInUse during the wait. It then takes the flag,
    ''' queues every selected name in GlobalCollection, replaces SearchStuff with freshly parsed
    ''' parameters and releases the flag.
    ''' </summary>
    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)
        Dim i As Integer
        Dim D As GlInUse

        If GlobalInUse Then
            D = New GlInUse

            D.Show()
        End If
        ' DoEvents lets other code and this form's events run while the loop waits; the loop has
        ' no timeout.
        Do While GlobalInUse
            System.Windows.Forms.Application.DoEvents()
        Loop

        ' When no wait took place D is Nothing, and the empty Catch absorbs the exception from
        ' reading Visible.
        Try
            If D.Visible Then D.Close()
        Catch ex As Exception

        End Try

        GlobalInUse = True

        'this was probably done already
        For i = 0 To ListView2.Items.Count - 1
            ' Both branches queue the row text, so domain mode and device mode give the same queue
            ' entries.
            If DoingDomains Then
                GlobalCollection.Enqueue(ListView2.Items(i).Text)
            Else
                GlobalCollection.Enqueue(ListView2.Items(i).Text)
            End If
        Next

        SearchStuff.QueryType = DetailedQuery

        ' GetSearchParms2 also sets QueryType to DetailedQuery, so the new SearchStuff keeps the
        ' query type set just above.
        SearchStuff = GetSearchParms2()
        ' GlobalInUse is cleared only after both GlobalCollection and SearchStuff have been
        ' written.
        GlobalInUse = False
    End Sub
    ''' <summary>
    ''' Requires at least one selected device and a where clause that parses, then stores the query
    ''' text and publishes the selections before it returns OK.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click
        If ListView2.Items.Count = 0 Then
            MsgBox("No devices selected.  Click Cancel or modify your search criterea")
            Exit Sub
        End If

        ' This parse serves only as a check; on an error GetSearchParms2 shows its own message and
        ' ends before setting OtherParameters, which stops OK here.
        If GetSearchParms2().OtherParameters Is Nothing Then Exit Sub

        ' The query string is stored before GetGlobalSelectionsDev runs, and that method parses
        ' TextBox2 a second time.
        DetailedQueryString = tbQueryString.Text

        'do this last before the close
        GetGlobalSelectionsDev(DetailedQuery)

        ' For a form shown with ShowDialog, setting DialogResult closes it and returns OK to the
        ' caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Appends one condition line of the form 'field' operator 'value'. For example, Name, Equals
    ''' and abc give 'Name' Equals 'abc', and a later line with And checked becomes AND 'Size' is
    ''' greater than '10'. Lines are joined by CRLF, and GetSearchParms2 splits on those breaks.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Dim vstring As String


        vstring = "'" & Where1.Text & "' " & Whereopts.Text & " '" & WhereData.Text & "'"

        ' The connector radio buttons are visible only after the first line exists, so the first
        ' line never has an AND or OR prefix.
        If rband.Visible Then
            If rband.Checked Then
                vstring = "AND " & vstring
            Else
                vstring = "OR " & vstring
            End If
        End If

        If TextBox2.Text.Length > 0 Then
            TextBox2.Text = TextBox2.Text & vbCrLf & vstring
        Else
            TextBox2.Text = vstring
        End If


        ' After the first line the AND/OR choice appears and defaults to OR.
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
    ''' Clears every condition and hides the connector choice, so the next line added again starts
    ''' without a prefix.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        TextBox2.Text = ""
        rband.Visible = False
        rbor.Visible = False

    End Sub

    ''' <summary>
    ''' Requires a query string, a where clause that parses and at least one selected device. It
    ''' then gets a name from frmAddFavs through LANBMain.SaveFaveName, splits that path into a
    ''' folder below Favorites and a file name, and saves through LBFavs.
    ''' </summary>
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        Dim svcs2, svcs As String()
        Dim sModality As Integer
        Dim x As Integer

        Dim LBF As LBFavs = New LBFavs
        Dim AF As frmAddFavs

        If tbQueryString.Text.Length = 0 Then
            MsgBox("Please enter a search string")
            Return
        End If


        ' This local result, not the field filled in FrmInit, is what gets saved.
        Dim SearchParms As SearchParameters = GetSearchParms2()
        If SearchParms.OtherParameters Is Nothing Then Exit Sub

        If ListView2.Items.Count = 0 Then
            Exit Sub
        End If

        AF = New frmAddFavs

        AF.DefaultContainer = DetailedQuery
        If Not AF.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Exit Sub
        Dim fpath As String
        Dim SaveFaveName As String = LANBMain.SaveFaveName

        If SaveFaveName Is Nothing Then Return
        If SaveFaveName.Length = 0 Then Return

        fpath = String.Empty
        svcs = SaveFaveName.Split("\")
        ' InStr returns the 1-based position of "\FAVORITES" in the upper-cased path, or 0 when
        ' the path lacks it.
        sModality = InStr(SaveFaveName.ToUpper, "\FAVORITES")
        If sModality = 0 Then
            MsgBox("Error saving favorites.  Invalid path!")
            Exit Sub
        End If
        ' Mid from sModality + 11 skips the ten characters of "\Favorites" and the separator after
        ' them. For "C:\App\Favorites\Reports\Daily", sModality is 7 and the rest is
        ' "Reports\Daily".
        fpath = SaveFaveName
        'now trim off the favorites
        fpath = Mid(fpath, sModality + 11, fpath.Length)
        ' A name straight under Favorites, with no folder between, is saved in Favorites itself.
        If fpath.ToUpper <> svcs(svcs.Length - 1).ToUpper Then
            ' Removes the last segment and its separator: "Reports\Daily" has length 13, and 13 -
            ' (5 + 1) = 7 leaves "Reports".
            fpath = Mid(fpath, 1, fpath.Length - (svcs(svcs.Length - 1).Length + 1))
        Else
            fpath = DefDir & "Favorites"
        End If
        ' Only the last path segment is passed on as the favorite's name.
        SaveFaveName = svcs(svcs.Length - 1)

        'get devices
        ReDim svcs2(ListView2.Items.Count - 1)
        For x = 0 To ListView2.Items.Count - 1
            svcs2(x) = ListView2.Items(x).Text
        Next

        ' On failure only a message is shown; the form stays open.
        If Not LBF.SaveFavorites(DetailedQuery, svcs2, SearchParms, SaveFaveName, SearchParms.OtherParameters, fpath) Then
            MsgBox("Save Favorites Failed")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Parses each non-empty line of TextBox2 into one Options entry holding the field index,
    ''' operator, value and connector, and stores the query string as the single OtherParameters
    ''' entry.
    ''' </summary>
    Private Function GetSearchParms2() As SearchParameters
        Dim i, j, pos As Integer
        Dim x, andor As Integer
        Dim Field1, Op1, Field2 As String
        Dim SP As SearchParameters
        Dim qtype As String

        Try
            Dim whereparms() As String

            Dim alltext As String = TextBox2.Text

            whereparms = alltext.Split(vbCrLf)

            SP.QueryType = DetailedQuery
            j = 0
            For i = 0 To whereparms.Length - 1
                If whereparms(i).Length > 0 Then
                    qtype = whereparms(i)
                    ' A piece is cut after its first LF, if it has one, so a piece that still
                    ' carries the LF of a CRLF break yields only the condition text.
                    x = InStr(qtype, vbLf)
                    If x > 0 Then qtype = Mid(qtype, x + 1, qtype.Length)
                    qtype = Trim(qtype)
                    x = 0
                    andor = 0

                    ' A connector counts only at the very start of the line: "AND '" gives 1 and
                    ' "OR '" gives 2; otherwise the value stays 0.
                    pos = InStr(qtype.ToUpper, "AND '")

                    If pos = 1 Then andor = 1

                    pos = InStr(qtype.ToUpper, "OR '")

                    If pos = 1 Then andor = 2

                    If andor > 0 Then
                        ' The line is cut at the first " '", dropping the connector word and
                        ' leaving 'field' operator 'value'.
                        x = InStr(qtype, " '")
                        qtype = Mid(qtype, x, qtype.Length)
                    End If


                    If andor > 0 And whereparms.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Function
                    End If

                    qtype = Trim(qtype)

                    ' Searching from position 2 finds the quote that closes the field. For 'Name'
                    ' Equals 'abc', pos is 6, Field1 is 'Name' and the rest is Equals 'abc'.
                    pos = InStr(2, qtype, "'")
                    If pos > 0 Then
                        Field1 = Mid(qtype, 1, pos)
                        qtype = Mid(qtype, pos + 1, qtype.Length)
                        qtype = Trim(qtype)
                    End If




                    ' The next " '" separates the operator from the value. In Equals 'abc', pos is
                    ' 7, which gives Op1 Equals and Field2 'abc'.
                    pos = InStr(2, qtype, " '")

                    If pos > 0 Then
                        Field2 = Mid(qtype, pos, qtype.Length)
                        qtype = Mid(qtype, 1, pos - 1)
                        qtype = Trim(qtype)
                        Op1 = Trim(qtype)
                        Field2 = Trim(Field2)
                        Op1 = Trim(Op1)
                        Field1 = Trim(Field1)
                    End If

                    ' Options grows by one entry for each non-empty line. Field1 becomes its
                    ' Where1 index, or -1 when the field is not listed, and every single quote is
                    ' stripped from the value.
                    ReDim Preserve SP.Options(j)
                    SP.Options(j).Field1 = GetDropDownIndex(Field1.Replace("'", ""))
                    SP.Options(j).op1 = Op1
                    SP.Options(j).field2 = Field2.Replace("'", "")
                    SP.Options(j).andoroption = andor
                    ' Reset so that a line missing a part does not reuse text from the line before
                    ' it.
                    Field1 = String.Empty
                    Op1 = String.Empty
                    Field2 = String.Empty
                    j += 1
                End If
            Next
            ' OtherParameters always holds exactly one entry, the query string, and callers test
            ' it to see that parsing finished.
            ReDim SP.OtherParameters(0)
            SP.OtherParameters(0) = tbQueryString.Text ' add it to the class so we can save it in the registry
            Return SP
        Catch ex As Exception
            ' On any exception the message is shown and the function ends without returning SP, so
            ' OtherParameters is not set.
            MsgBox("Error in Where Statement ")

        End Try
    End Function

    ''' <summary>
    ''' Does a case-insensitive linear search of Where1 and returns the index of the first match, or
    ''' -1; the index reflects the order in which ShowData added the columns.
    ''' </summary>
    Private Function GetDropDownIndex(ByVal vname As String) As Integer
        Dim i As Integer
        Dim w As String

        For i = 0 To Where1.Items.Count - 1
            w = Where1.Items(i)
            If w.ToUpper = vname.ToUpper Then Return i
        Next i
        Return -1
    End Function


    ''' <summary>
    ''' Chooses a help topic from the upper-cased query name; several names share a topic, and any
    ''' unlisted name opens the general features page.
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

End Class
