''' <summary>
''' Shows a dialog for choosing which devices a shutdown or restart is applied to, with available
''' devices in ListView1 and chosen ones in ListView2. The constructor seeds both lists from the
''' main window's device list, putting rows selected there straight into ListView2, then fills the
''' domain and device-type filters. Changing either filter rebuilds ListView1 through
''' SelectionChanged, which pulls matching rows from the main list via GetFromList and drops names
''' already chosen. The add and remove methods move rows between the two lists so that a device name
''' sits in only one list. OK copies the restart and force-close choices into GLobals.ShutdownParms
''' when the query is a shutdown, then queues the chosen names into the shared GlobalCollection
''' under the GlobalInUse flag.
''' </summary>
Public Class frmShutdownRestart

    ''' <summary>
    ''' InitializeComponent has to run before FrmInit, because FrmInit fills list views and combo
    ''' boxes that InitializeComponent creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Text = DetailedQuery
        FrmInit()

    End Sub

    ''' <summary>
    ''' Set to True by FrmInit.
    ''' </summary>
    Private Initialized As Boolean = False
    ''' <summary>
    ''' Holds the SearchStuff value that was current when the form was built.
    ''' </summary>
    Private SearchParms As SearchParameters
    Private SelDeviceList As New Queue
    ''' <summary>
    ''' Picks between listing domains and listing devices. Only FrmInit assigns it, and it assigns
    ''' False, so the device branches are the ones that run here.
    ''' </summary>
    Dim DoingDomains As Boolean = False


    Private Sub frmDetailedQuery2_Load(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) _
                                       Handles MyBase.Load
        Me.Text = DetailedQuery
        ' Resets the shared query string to an empty string each time the form loads.
        GLobals.DetailedQueryString = ""
        Me.ddbHow.Items.Clear()
        Me.ddbHow.Items.Add("Restart")
        Me.ddbHow.Items.Add("Shutdown")
        ' Restart, the first item, is the default action. bnOk_Click reads this text to decide
        ' ShutdownParms.Restart.
        Me.ddbHow.Text = Me.ddbHow.Items(0)

        ' Expects ddbforceclose to already hold at least one item, since Items(0) throws on an
        ' empty list.
        Me.ddbforceclose.Text = Me.ddbforceclose.Items(0)

    End Sub

    ''' <summary>
    ''' Fills the domain filter with "All", the workgroups, the NT domains and the AD domains, in
    ''' that order. It then fills the device-type filter with fixed category names.
    ''' </summary>
    Private Sub ShowDomainTypes()
        Dim I As Integer
        Me.ddbDomains.Items.Clear()
        Me.ddbDevices.Items.Clear()

        ' "All" sits at index 0. SelectionChanged treats index 0 as every domain, and GetFromList
        ' matches the text "ALL".
        Me.ddbDomains.Items.Add("All")

        For I = 0 To GLobals.Win_WorkGroups.Count - 1
            Me.ddbDomains.Items.Add(GLobals.Win_WorkGroups.Item(I).Name)
        Next
        For I = 0 To GLobals.NT_DomainList.Count - 1
            Me.ddbDomains.Items.Add(GLobals.NT_DomainList.Item(I).Name)
        Next

        Dim AD As New ADDevClass
        For I = 0 To GLobals.AD_DomainList.Count - 1
            ' AD domains are shown as their FQDN passed through FixName. GetFromList compares this
            ' text with the main list's domain column, so both must use the same form.
            Me.ddbDomains.Items.Add(GLobals.FixName(AD.GetDomainFQDN(GLobals.AD_DomainList.Item(I).Name)))
        Next

        If Me.ddbDomains.Items.Count > 0 Then
            ' Setting Text to an existing item selects it. This can raise
            ' ddbDomains_SelectedIndexChanged and so run SelectionChanged while the form is still
            ' being built.
            Me.ddbDomains.Text = Me.ddbDomains.Items(0)
        End If

        ' These texts must match the Case labels in SelectionChanged exactly as typed. A category
        ' with no matching Case, such as "All" spelled differently, leaves ListView1 empty.
        Me.ddbDevices.Items.Clear()
        Me.ddbDevices.Items.Add("All")
        Me.ddbDevices.Items.Add("Workstations")
        Me.ddbDevices.Items.Add("Domain Controllers")
        Me.ddbDevices.Items.Add("Non Domain Controllers")
        Me.ddbDevices.Items.Add("Servers")

        Me.ddbDevices.Items.Add("NON NT based Windows Devices")
        Me.ddbDevices.Items.Add("Windows")

        Me.ddbDevices.Text = Me.ddbDevices.Items(0)

    End Sub

    ''' <summary>
    ''' In device mode it appends the rows for the chosen category to ListView1 without clearing it
    ''' first. It then strips any name already present in ListView2.
    ''' </summary>
    Private Sub RefreshAllDevs()
        ' refresh the list of Devices that match the domain and Devicetype criteria
        Dim I, J As Integer
        Dim Str As String
        If DoingDomains Then
            Select Case ddbDomains.SelectedIndex
                Case 0
                    ListView1.Items.Clear()
                    ' refresh the list of Domains that match the domain and products criteria
                    For I = 0 To GLobals.Win_WorkGroups.Count - 1
                        Dim SubItems() As String = {GLobals.Win_WorkGroups.Item(I).Name, "Workgroup"}
                        Dim lvItem As New ListViewItem(SubItems)
                        ListView1.Items.Add(lvItem)
                    Next
                    For I = 0 To GLobals.NT_DomainList.Count - 1
                        Dim SubItems() As String = {GLobals.NT_DomainList.Item(I).Name, "NT Domain"}
                        Dim lvItem As New ListViewItem(SubItems)
                        ListView1.Items.Add(lvItem)
                    Next
                    Dim AD As New ADDevClass
                    For I = 0 To GLobals.AD_DomainList.Count - 1
                        Dim SubItems() As String = {GLobals.FixName(AD.GetDomainFQDN(GLobals.AD_DomainList.Item(I).Name)), "AD"}
                        Dim lvItem As New ListViewItem(SubItems)
                        ListView1.Items.Add(lvItem)
                    Next
                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = ddbDomains.Items(0)
                    End If
            End Select
        Else
            ' Each GetFromList call adds only rows whose type column equals the given string,
            ' ignoring case. Several calls together build a category out of more than one type.
            Str = ddbDevices.Text
            Select Case (Str)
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

                Case "Non Windows Devices"
                    GetFromList("NON WINDOWS")

                Case "Windows Devices"
                    GetFromList("WINDOWS")

                Case "Servers"
                    GetFromList("SERVER")

            End Select
        End If
        ' Walks ListView1 backwards so that RemoveAt leaves the indices still to be visited
        ' unchanged.
        For I = ListView1.Items.Count - 1 To 0 Step -1
            For J = 0 To ListView2.Items.Count - 1
                If ListView2.Items.Item(J).Text = ListView1.Items.Item(I).Text Then
                    ' remove it from list 1. it is already on list 2
                    ListView1.Items.RemoveAt(I)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Copies the name and type of each main-list row whose type column (SubItems(1)) equals S,
    ''' ignoring case, into ListView1. In device mode a row also needs its domain column
    ''' (SubItems(2)) to equal the domain filter text, or the filter must be "All". For example, S
    ''' "Server" with a row {"HOST1","SERVER","CORP"} and filter "corp" adds HOST1.
    ''' </summary>
    Private Sub GetFromList(ByVal S As String)
        Dim I As Integer
        Dim Str As String
        Dim DoProgress As Boolean
        ' With an empty main list there is nothing to scan and the progress bar is not touched.
        If MainForm.ListView1.Items.Count = 0 Then
            Exit Sub
        End If

        ' The progress bar is shown only for lists over 200 rows. For 250 rows it runs from 0 to
        ' 250, and Value reaches 249 at most, so it never exceeds Maximum.
        If MainForm.ListView1.Items.Count > 200 Then
            DoProgress = True
        End If
        If DoProgress Then
            Me.ProgressBar1.Minimum = 0
            Me.ProgressBar1.Maximum = MainForm.ListView1.Items.Count
            Me.ProgressBar1.Visible = True
        Else
            If MainForm.ListView1.Items.Count > 200 Then
            End If
        End If
        For I = 0 To MainForm.ListView1.Items.Count - 1
            If DoProgress Then
                Me.ProgressBar1.Value = (I)
            End If
            ' Called once per row during the scan.
            DoEvents()

            If MainForm.ListView1.Items.Item(I).SubItems(1).Text.ToUpper = S.ToUpper Then
                If Not DoingDomains Then
                    ' Rows with fewer than three columns would throw here, so the main list is
                    ' expected to carry name, type and domain columns.
                    If MainForm.ListView1.Items.Item(I).SubItems(2).Text.ToUpper = Me.ddbDomains.Text.ToUpper _
                     Or Me.ddbDomains.Text.ToUpper = "ALL" Then
                        Dim SubItems() As String = {MainForm.ListView1.Items.Item(I).Text, MainForm.ListView1.Items.Item(I).SubItems(1).Text}

                        Dim lvItem As New ListViewItem(SubItems)
                        Me.ListView1.Items.Add(lvItem)

                    End If
                End If
            End If
        Next
        If DoProgress Then
            Me.ProgressBar1.Visible = False
        Else
            If MainForm.ListView1.Items.Count > 200 Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rows selected in the main window go to ListView2 as already chosen, and every other row goes
    ''' to ListView1. Only the name and type columns are copied, so the domain column lives only in
    ''' MainForm.ListView1.
    ''' </summary>
    Private Sub FrmInit()
        ' add all the available devices from the main listview into list1
        ' store all the search parameters
        Initialized = True
        ListView1.Items.Clear()
        ListView2.Items.Clear()

        DoingDomains = False

        Dim I As Integer
        For I = 0 To MainForm.ListView1.Items.Count - 1
            Dim SubItems() As String = {MainForm.ListView1.Items.Item(I).Text, MainForm.ListView1.Items.Item(I).SubItems(1).Text}
            Dim lvItem As New ListViewItem(SubItems)

            If MainForm.ListView1.Items.Item(I).Selected = False Then
                ListView1.Items.Add(lvItem)
            Else
                ListView2.Items.Add(lvItem)
            End If

        Next
        ' Keeps the search settings that were current when the dialog opened.
        SearchParms = SearchStuff
        ' Has to run after the lists are filled. Selecting the first filter items can trigger
        ' SelectionChanged, which rebuilds ListView1 and removes the names already in ListView2.
        ShowDomainTypes()

    End Sub
    ''' <summary>
    ''' Moves the rows selected in ListView1 into ListView2, skipping any name ListView2 already
    ''' holds. The row leaves ListView1 in either case.
    ''' </summary>
    Private Sub lvAddtoSelected()
        Dim IsOnList As Boolean
        Dim I, J As Integer
        ' add the selected items to the select listview
        ' if there are no selected items, exit sub
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub

        End If

        'count the available devices
        Dim SelArray(ListView1.SelectedIndices.Count - 1) As Integer
        ' The selected indices are copied first because removing rows below changes
        ' SelectedIndices while the loop is still running.
        For I = 0 To ListView1.SelectedIndices.Count - 1
            Dim RowCtr As Integer
            RowCtr = ListView1.SelectedIndices.Item(I)
            SelArray(I) = RowCtr
        Next
        ' Works from the last selected index down. With rows 1 and 3 selected, row 3 is removed
        ' first, so row 1 keeps its position. Going the other way, row 3 would shift to 2 and the
        ' wrong row would be removed.
        For I = SelArray.Length - 1 To 0 Step -1
            IsOnList = False
            For J = ListView2.Items.Count - 1 To 0 Step -1
                ' Guards against a stored index that no longer lies inside ListView1.
                If SelArray(I) < ListView1.Items.Count Then
                    If ListView2.Items.Item(J).Text = ListView1.Items.Item(SelArray(I)).Text Then
                        IsOnList = True
                        Exit For
                    End If
                End If
                If IsOnList Then
                    Exit For
                End If
            Next
            If Not IsOnList Then
                Dim SubItems() As String = {ListView1.Items.Item(SelArray(I)).Text, ListView1.Items.Item(SelArray(I)).SubItems(1).Text}
                Dim lvItem As New ListViewItem(SubItems)
                Me.ListView2.Items.Add(lvItem)
            End If
            ' The row is removed even when it was a duplicate, so the name stays only in
            ' ListView2.
            ListView1.Items.Item(SelArray(I)).Remove()
        Next
    End Sub
    Private Sub bAdd_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) _
                           Handles bAdd.Click
        lvAddtoSelected()

    End Sub
    ''' <summary>
    ''' Mirror of lvAddtoSelected. It moves the selected ListView2 rows back to ListView1, highest
    ''' index first, and skips names ListView1 already has.
    ''' </summary>
    Private Sub lvRemoveFromSelected()
        ' remove the selected items from the selected  listview
        ' if there are no selected items, exit sub
        Dim I As Integer
        Dim J, ctr As Integer
        Dim NotFound As Boolean

        If ListView2.SelectedItems.Count = 0 Then
            Exit Sub

        End If

        'count the selected devices
        Dim SelArray(ListView2.SelectedItems.Count - 1) As Integer
        ctr = 0
        For I = 0 To ListView2.SelectedIndices.Count - 1
            Dim RowCtr As Integer
            RowCtr = ListView2.SelectedIndices.Item(I)
            SelArray(I) = RowCtr
        Next
        For I = SelArray.Length - 1 To 0 Step -1
            ' Becomes True when the name is already in ListView1, and then no copy is added.
            NotFound = False
            For J = ListView1.Items.Count - 1 To 0 Step -1
                If SelArray(I) < ListView2.Items.Count Then
                    If ListView1.Items.Item(J).Text = ListView2.Items.Item(SelArray(I)).Text Then
                        NotFound = True
                        Exit For
                    End If
                End If
                If NotFound Then
                    Exit For
                End If
            Next
            If Not NotFound Then
                Dim SubItems() As String = {ListView2.Items.Item(SelArray(I)).Text, ListView2.Items.Item(SelArray(I)).SubItems(1).Text}
                Dim lvItem As New ListViewItem(SubItems)
                Me.ListView1.Items.Add(lvItem)
            End If
            ' Removal happens whether or not a copy was made, so the name ends up only in
            ' ListView1.
            ListView2.Items.Item(SelArray(I)).Remove()
        Next
    End Sub

    Private Sub bRemove_Click(ByVal sender As System.Object, _
         ByVal e As System.EventArgs) _
         Handles bRemove.Click
        lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Moves every row of ListView1 into ListView2, copying only names ListView2 lacks, and leaves
    ''' ListView1 empty. The walk runs backwards so that RemoveAt(I) does not shift rows still to
    ''' come.
    ''' </summary>
    Private Sub bAddAll_Click(ByVal sender As System.Object, _
                  ByVal e As System.EventArgs) _
                  Handles bAddAll.Click
        Dim IsOnList As Boolean
        Dim I, J As Integer
        ' add all devices to the select listview
        ' throws away and duplicaces
        For I = ListView1.Items.Count - 1 To 0 Step -1

            IsOnList = False
            For J = 0 To ListView2.Items.Count - 1
                If ListView2.Items.Item(J).Text = ListView1.Items.Item(I).Text Then
                    IsOnList = True
                    Exit For
                End If
                If IsOnList Then
                    Exit For
                End If
            Next
            If Not IsOnList Then
                Dim SubItems() As String = {ListView1.Items.Item(I).Text, ListView1.Items.Item(I).SubItems(1).Text}
                Dim lvItem As New ListViewItem(SubItems)
                Me.ListView2.Items.Add(lvItem)
            End If
            ' Each row is removed after the check, including duplicates.
            ListView1.Items.RemoveAt(I)

        Next

    End Sub
    ''' <summary>
    ''' Reverse of bAddAll_Click. It returns every chosen row to ListView1 unless the name is
    ''' already there, and leaves ListView2 empty.
    ''' </summary>
    Private Sub bRemoveAll_Click(ByVal sender As System.Object, _
                 ByVal e As System.EventArgs) _
                 Handles bRemoveAll.Click
        Dim IsOnList As Boolean
        Dim I, J As Integer
        ' remove all devices from the select listview
        For I = (ListView2.Items.Count - 1) To 0 Step -1

            IsOnList = False
            For J = 0 To ListView1.Items.Count - 1
                If ListView2.Items.Item(I).Text = ListView1.Items.Item(J).Text Then
                    IsOnList = True
                    Exit For
                End If

                If IsOnList Then
                    Exit For
                End If
            Next
            If Not IsOnList Then
                Dim SubItems() As String = {ListView2.Items.Item(I).Text, ListView2.Items.Item(I).SubItems(1).Text}
                Dim lvItem As New ListViewItem(SubItems)
                Me.ListView1.Items.Add(lvItem)
            End If

            ListView2.Items.RemoveAt(I)

        Next

    End Sub


    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) _
                                                Handles ListView1.SelectedIndexChanged


    End Sub

    ''' <summary>
    ''' Double-clicking a row acts like the Add button on the current selection.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles ListView1.DoubleClick
        lvAddtoSelected()

    End Sub

    ''' <summary>
    ''' Double-clicking a chosen row acts like the Remove button.
    ''' </summary>
    Private Sub ListView2_DoubleClick(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles ListView2.DoubleClick
        lvRemoveFromSelected()

    End Sub

    ''' <summary>
    ''' Rebuilds ListView1 from the main list for the current domain and device-type filters. It
    ''' then hides names already chosen and updates the count label. ListView2 is left alone, so
    ''' choices survive filter changes.
    ''' </summary>
    Private Sub SelectionChanged()
        Dim I As Integer
        Dim J As Integer

        ' Available rows that fail the new filter are dropped. They come back only when a later
        ' filter matches them again.
        Me.ListView1.Items.Clear()
        If DoingDomains Then
            Select Case ddbDomains.SelectedIndex
                Case Is = 0
                    Me.ListView1.Items.Clear()
                    ' refresh the list of Domains that match the domain and products criteria
                    For I = 0 To GLobals.Win_WorkGroups.Count - 1
                        Dim SubItems() As String = {GLobals.Win_WorkGroups.Item(I).Name, "Workgroup"}
                        Dim lvItem As New ListViewItem(SubItems)
                        Me.ListView1.Items.Add(lvItem)
                    Next
                    For I = 0 To GLobals.NT_DomainList.Count - 1
                        Dim SubItems() As String = {GLobals.NT_DomainList.Item(I).Name, "NT Domain"}
                        Dim lvItem As New ListViewItem(SubItems)
                        Me.ListView1.Items.Add(lvItem)
                    Next
                    Dim AD As New ADDevClass
                    For I = 0 To GLobals.AD_DomainList.Count - 1
                        Dim SubItems() As String = {GLobals.FixName(AD.GetDomainFQDN(GLobals.AD_DomainList.Item(I).Name)), "AD"}
                        Dim lvItem As New ListViewItem(SubItems)
                        Me.ListView1.Items.Add(lvItem)
                    Next

                    If Me.ddbDomains.Items.Count > 0 Then
                        Me.ddbDomains.Text = Me.ddbDomains.Items(0)
                    End If
            End Select
        Else
            Select Case Me.ddbDevices.Text
                Case Is = "Workstations"
                    GetFromList("Workstation")

                ' GetFromList matches types ignoring case, so this category collects every type
                ' spelling listed below. "WorkStation" and "Workstation" are treated as the same
                ' type.
                Case Is = "Domain Controllers"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("PrimaryDC")
                    GetFromList("BackupDC")
                    GetFromList("BDC")

                Case Is = "Backup Domain Controllers"
                    GetFromList("BDC")
                    GetFromList("BackupDC")

                Case Is = "Non Domain Controllers"
                    GetFromList("Server")
                    GetFromList("Workstation")

                Case Is = "All"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("PrimaryDC")
                    GetFromList("BackupDC")
                    GetFromList("Server")
                    GetFromList("WorkStation")
                    GetFromList("Windows")
                    GetFromList("NON WINDOWS")

                Case Is = "All NT Type Devices"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("PrimaryDC")
                    GetFromList("BackupDC")
                    GetFromList("Server")
                    GetFromList("WorkStation")

                ' Both labels map to the "NON WINDOWS" type. The ShowDomainTypes list offers only
                ' the second label.
                Case Is = "Non Windows Devices", "NON NT based Windows Devices"
                    GetFromList("NON WINDOWS")

                Case Is = "Windows"
                    GetFromList("Windows")

                Case Is = "Servers"
                    GetFromList("Server")
            End Select
        End If
        ' For each chosen name, the first matching available row is removed and the inner loop
        ' stops. The backward walk keeps indices valid after Remove.
        For J = 0 To Me.ListView2.Items.Count - 1
            For I = Me.ListView1.Items.Count - 1 To 0 Step -1
                If Me.ListView2.Items.Item(J).Text = Me.ListView1.Items.Item(I).Text Then
                    ' remove it from list 1. it is already on list 2
                    Me.ListView1.Items.Item(I).Remove()
                    Exit For
                End If

            Next
        Next
        ' Counts only the available rows, after chosen names have been removed.
        Me.AllCount.Text = "Devices:" & Me.ListView1.Items.Count.ToString
    End Sub

    ''' <summary>
    ''' Either filter change rebuilds ListView1 from scratch.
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

    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Puts the text of each ListView2 row into GlobalCollection while holding the shared
    ''' GlobalInUse flag. It also sets SearchStuff.QueryType to DetailedQuery.
    ''' </summary>
    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)
        Dim Gc As GlInUse
        Dim I As Integer
        ' If another caller holds the flag, a GlInUse window is shown while this method waits.
        If GlobalInUse Then
            Gc = New GlInUse
            Gc.Show()
        End If
        ' Spins with Application.DoEvents until the flag clears, which keeps the UI responsive
        ' during the wait.
        Do While GlobalInUse
            System.Windows.Forms.Application.DoEvents()
        Loop
        ' When the flag was free, Gc is never created. Reading Visible then throws, and the empty
        ' Catch absorbs it.
        Try
            If Gc.Visible Then
                Gc.Close()
            End If
        Catch ex As Exception
        End Try
        ' Takes the flag before enqueueing and releases it afterwards, so a waiting caller resumes
        ' only after the queue is filled.
        GlobalInUse = True
        For I = 0 To ListView2.Items.Count - 1
            If DoingDomains Then
                GlobalCollection.Enqueue(ListView2.Items.Item(I).Text)
            Else
                GlobalCollection.Enqueue(ListView2.Items.Item(I).Text)
            End If
        Next

        GLobals.SearchStuff.QueryType = GLobals.DetailedQuery
        GlobalInUse = False
    End Sub

    ''' <summary>
    ''' Rejects an empty choice. Otherwise it records the shutdown options and queues the chosen
    ''' names before returning OK.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) _
                           Handles bnOk.Click
        ' collect the selections and return.
        If Me.ListView2.Items.Count = 0 Then
            MsgBox("No devices selected.  Click Cancel or modify your search criterea")
            Exit Sub
        End If

        ' The options are written only when the query name contains "SHUTDOWN", ignoring case.
        If InStr(GLobals.DetailedQuery.ToUpper, "SHUTDOWN") <> 0 Then
            ' ForceClose is True only when the force-close box reads "yes" in any case.
            GLobals.ShutdownParms.ForceClose = (Me.ddbforceclose.Text.ToUpper = "YES")
            ' Restart is True when the action text contains "RESTART". Choosing "Shutdown" gives
            ' False.
            GLobals.ShutdownParms.Restart = (InStr(Me.ddbHow.Text.ToUpper, "RESTART") > 0)
        End If
        ' The names must be queued before DialogResult is set, because setting it ends a dialog
        ' shown with ShowDialog.
        GetGlobalSelectionsDev(GLobals.DetailedQuery)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Opens the "Shutdown.htm" topic in the application's help file.
    ''' </summary>
    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click
        System.Windows.Forms.Help.ShowHelp(Me, GLobals.Helpfile, "Shutdown.htm")
    End Sub

End Class
