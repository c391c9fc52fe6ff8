' Runs the main window's network-query menu commands, hands some of them to worker threads, and
' watches those threads as numbered tasks on a timer. A click handler fills the shared
' GLobals.GlobalCollection with the selected ListView1 names while holding the GlobalInUse flag. A
' worker thread then copies and clears that queue, registers a task, writes its refresh file and
' releases the flag. It marks the task running, appends result rows to the task's log file and
' finally marks it finished. Timer1_Tick turns finished tasks into Completed and opens their
' report, restarts tasks flagged ReStarting, and starts Schedule_Job for AddJob tasks. The file
' also saves, prints, sorts and groups the device list by subnet.
Imports System.IO
Imports System.Threading
Imports microsoft.win32
Imports System.ServiceProcess

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Doprint gives this document to the print dialog and prints it after applying zDoc as its
    ''' default page settings.
    ''' </summary>
    Private WithEvents pdoc As System.Drawing.Printing.PrintDocument

#Region "Device BrowserStuff"

    ''' <summary>
    ''' Worker-thread body for the connections report. It snapshots the queued device names,
    ''' registers a task, and asks Connections for each device's connection count. It then reads
    ''' every connection by index into a seven-field row and appends the rows that pass the task's
    ''' search filter to the task log file. The task can be stopped between any two connections by
    ''' setting its status to terminating.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub ConnectioninfoThread1()
        '******************************************************
        '   This version of listconnections processes the global array
        '*******************************************************************

        'Collect data into queue because concurrent access to global
        '"collection" would prevent multiple threads for running.. 
        Dim DeviceQueue As Queue = New Queue
        'And now create a new device array that will hold names of all polled devices- for tasklist
        Dim idstring As String = ""
        Dim dev As String

        'Now process the devices... 
        Dim tasknum As Integer
        Dim abort As Boolean = False
        'dev variable is just a generic string variable... 
        Dim ctime As String
        Dim itime As String
        Dim univUse As String


        'Ok, get size of array. 
        Dim Prospects(GLobals.GlobalCollection.Count - 1) As String
        ' Next free slot in Prospects, which is sized to the queue count so every queued name has
        ' a place.
        Dim indx As Integer = 0

        'Build an array consising of all elements in the global collection....
        'We'll build into an array because we need to pass it as a whole to CreateRefreshFile....
        Dim foo As Object

        ' Each name goes both to the private DeviceQueue that is processed below and to Prospects
        ' for the refresh file. The label grows only while it is shorter than 50 characters, so a
        ' name added at length 48 can still push it well past 50.
        For Each foo In GLobals.GlobalCollection
            dev = foo
            DeviceQueue.Enqueue(dev.ToString)
            Prospects(indx) = dev
            indx = indx + 1
            If Len(idstring) < 50 Then
                idstring = idstring & dev.ToString & " "
            End If
        Next

        ' The returned task number keys every later status, search-parameter and log-file call for
        ' this run.
        tasknum = AddtoTaskListLocal("Connections (" & idstring & "..", "ConnectionInformation")

        ' The global queue is emptied before GlobalInUse is released, so the next selection
        ' gathered by the UI thread never mixes with this batch.
        GLobals.GlobalCollection.Clear()
        ' The current search parameters are stored against this task so they are used for it even
        ' if SearchStuff changes later.
        Dim gh As GLobals.SearchParameters = GLobals.SearchStuff

        GLobals.SetTaskSearchParms(tasknum, gh)

        ' Releases the flag that selection routines such as GetUserSelections spin on before they
        ' claim the shared queue.
        GLobals.GlobalInUse = False
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & tasknum & " started.")

        'Here, write to task-refresh file..
        GLobals.CreateRefreshFile(tasknum, "CONNECTIONINFORMATION", Prospects, gh)

        ' The task is marked running only after its refresh file has been written.
        GLobals.SetTaskStatus(tasknum, GLobals.TaskStatuses.running)

        Prospects = Nothing

        abort = False

        Dim conx As New Connections

        'Get output file and open it... 

        Dim logfile As Object = GLobals.GetTaskLogFile(tasknum)
        Dim Appendable As FileStream
        ' If opening the log in Append mode throws, the file is opened with Create instead, which
        ' starts it empty.
        Try
            Appendable = New FileStream(logfile, FileMode.Append)
        Catch excp As Exception
            Appendable = New FileStream(logfile, FileMode.Create)
        End Try
        Dim tw As New StreamWriter(Appendable)

        'OK, process each machine...

        For Each foo In DeviceQueue
            dev = foo
            Dim ldev As String
            ldev = dev.ToString

            ' An empty name ends the whole device loop, so names queued after it are not
            ' processed.
            If ldev.Length = 0 Then
                GLobals.ZAddtolog("Connections report Error: Device name is nothing")
                Exit For
            End If

            Dim numconnects As Long

            ' The index getters below are called for indexes 0 to numconnects - 1, and a count of
            ' zero skips the inner loop.
            numconnects = conx.GetConnections(ldev)
            Dim indexat As Long
            For indexat = 0 To numconnects - 1
                'claims it's idletime, is actually time connection TO share was estab... 

                ctime = CStr(DateAdd("s", Val(conx.getStime(indexat)), "00:00"))
                ' Both values are seconds turned into a time of day by adding them to midnight, so
                ' 3725 becomes 1:02:05.
                itime = CStr(DateAdd("s", Val(conx.GetItime(indexat)), "00:00"))

                ' The strings are parsed back into dates so DateStuff can format them.
                Dim dottd As Date = CDate(ctime)
                Dim ditt As Date = CDate(itime)
                ctime = DateStuff(dottd)
                itime = DateStuff(ditt)

                ' A flag value of 0 or 2 is shown as "No" and any other value, for example 1, as
                ' "Yes".
                If conx.Getuflags(indexat) = 0 Or conx.Getuflags(indexat) = 2 Then
                    univUse = "No"
                Else
                    univUse = "Yes"
                End If
                ' Row field order is device, remote machine, connection name, open count, connect
                ' time, idle time and the Yes/No flag, and SearchOk receives the row in this
                ' order.
                Dim ff As String() = New String() {ldev, conx.GetConnectionMachine(indexat), conx.GetConnectionName(indexat), CStr(conx.GetNumOpens(indexat)), ctime, itime, univUse}

                Dim gold As String
                Dim xx As Integer
                ' A row is written only when the task's parameters are found and SearchOk accepts
                ' the row, so a task whose parameters cannot be found writes nothing.
                If GLobals.GetTaskSearchParms(tasknum, gh) = True Then 'If find the searchparms- 
                    If SearchOk(gh, ff) Then
                        gold = ff(0)
                        ' Joins the fields with tabs, so a row always has six tabs.
                        For xx = 1 To ff.Length - 1
                            gold = gold & vbTab & ff(xx)
                        Next
                        tw.WriteLine(gold)
                    End If
                End If

                ' Termination is checked after every connection, and abort carries the stop out to
                ' the device loop.
                If GLobals.GetTaskStatus(tasknum) = GLobals.TaskStatuses.terminating Then
                    abort = True
                    Exit For
                End If
            Next

            If abort Then Exit For
        Next
        ' The writer is closed before the status becomes finished, so the file is complete when
        ' Timer1_Tick sees finished and opens the report.
        tw.Close()
        GLobals.SetTaskStatus(tasknum, GLobals.TaskStatuses.finished)
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & tasknum & " started.")

    End Sub

    ''' <summary>
    ''' Sets ReportTaskId before creating either report form. A report type containing FILECOMPARE
    ''' in any letter case opens ReportFormC, and every other type opens ReportFormB.
    ''' </summary>
    Private Sub ShowBReport(ByVal mytaskNumber As Integer)
        GLobals.ReportTaskId = mytaskNumber
        GLobals.AddTaskinfo(mytaskNumber, "Generating Report")
        Dim mt As String
        mt = GLobals.GetReportType(GLobals.ReportTaskId)

        If InStr(mt.ToUpper, "FILECOMPARE") > 0 Then
            Dim jj As New ReportFormC
            jj.Show()
        Else
            Dim jj As New ReportFormB
            jj.Show()
        End If
    End Sub

#End Region

#Region "Detailed Info"

    ''' <summary>
    ''' With exactly one selected row the selection is used directly, and otherwise the
    ''' detailed-query dialog must return OK before the computer query starts.
    ''' </summary>
    Private Sub docompinfoTools()
        GLobals.DetailedQuery = "Computers"

        If ListView1.SelectedItems.Count = 1 Then
            GetGlobalSelections(GLobals.DetailedQuery)
            ShowTaskList(GLobals.DetailedQuery)
            DomainComputers_Ent()
        Else
            Dim MySettings As New frmDetailedQuery
            If MySettings.ShowDialog(Me) = DialogResult.OK Then
                ShowTaskList(GLobals.DetailedQuery)
                DomainComputers_Ent()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Always asks through the detailed-query dialog, whatever is selected.
    ''' </summary>
    Private Sub docompinfo()
        GLobals.DetailedQuery = "Computers"

        Dim MySettings As New frmDetailedQuery

        If MySettings.ShowDialog(Me) = DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)
            DomainComputers_Ent()
        End If
    End Sub

    Private Sub sysinfo_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sysinfo_tools.Click
        'Computer information
        docompinfoTools()
    End Sub

    ''' <summary>
    ''' Handles one device, user and domain row raised by lol and appends it tab-separated to that
    ''' task's log file.
    ''' </summary>
    Private Sub lol_ShowDatab(ByVal Devname As String, ByVal Uname As String, ByVal ldomain As String, ByVal tasknumber As Integer) Handles lol.ShowDataB
        Dim zt As GLobals.SearchParameters
        Dim rowfields() As String = New String() {Devname, Uname, ldomain}
        Dim logg As Object = GLobals.GetTaskLogFile(tasknumber)

        ' AndAlso means the filter applies only when the task's parameters are found, so the row
        ' is still written when they are not.
        If GLobals.GetTaskSearchParms(tasknumber, zt) AndAlso Not SearchOk(zt, rowfields) Then Exit Sub

        Dim Appendable As FileStream
        Try
            Appendable = New FileStream(logg, FileMode.Append)
        Catch excp As Exception
            Appendable = New FileStream(logg, FileMode.Create)
        End Try
        Dim tw As New StreamWriter(Appendable)

        Dim zz As String = rowfields(0)
        Dim o As Integer

        For o = 1 To rowfields.Length - 1
            zz = zz + vbTab & rowfields(o)
        Next
        tw.WriteLine(zz)

        'Close it
        tw.Close()

    End Sub

    ''' <summary>
    ''' Gathers the selection for the logged-on-locally query and shows that query name in the third
    ''' status panel before starting it.
    ''' </summary>
    Private Sub loggedonLocally_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles loggedonLocally_tools.Click
        GLobals.DetailedQuery = "LoggedOnLocally"
        GetGlobalSelections("LoggedOnLocally")
        StatusBar1.Panels(2).Text = "LoggedOnLocally"
        ShowTaskList(GLobals.DetailedQuery)
        Lol_Ent()
    End Sub

#End Region

    Private Sub InsertDevice_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertDevice_tools.Click
        InsertDevice()
    End Sub

    Private Sub donetworkinfo()
        GLobals.DetailedQuery = "Netinfo"

        If ListView1.SelectedItems.Count = 1 Then
            GetGlobalSelections("Netinfo")
            Netinfo_ENT()
        Else
            Dim MySettings As New frmDetailedQuery
            If MySettings.ShowDialog(Me) = DialogResult.OK Then
                ShowTaskList(GLobals.DetailedQuery)
                Netinfo_ENT()
            End If
        End If
    End Sub

    Private Sub networkinfo_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles networkinfo_tools.Click
        donetworkinfo()
    End Sub

    'SHUTDOWNHOSTS

    Private Sub Shutdown_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Shutdown_tools.Click
        Dim g As Integer
        g = ListView1.SelectedItems.Count

        ' Several selected rows go to DoShutDown, one row opens frmshutdown for that device name,
        ' and no selection does nothing.
        If g > 1 Then
            DoShutDown()
        ElseIf g = 1 Then

            Dim fshutdown As New frmshutdown

            fshutdown.DeVtoShutDOwn = ListView1.SelectedItems(0).Text
            fshutdown.ShowDialog(Me)

        End If
    End Sub
    'GROUPS
#Region "Groups Tools"
    ''' <summary>
    ''' Only the first selected row's type column, compared in upper case, decides whether the whole
    ''' selection runs as a domain-groups or a local-groups query.
    ''' </summary>
    Private Sub Tools_Groups()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        Dim mystype As String = ListView1.SelectedItems(0).SubItems(1).Text.ToUpper
        If mystype = "DC" OrElse mystype = "PRIMARYDC" OrElse mystype = "PDC" OrElse mystype = "BDC" OrElse mystype = "BACKUPDC" Then
            GLobals.DetailedQuery = "DomainGroups"
            GetGlobalSelectionsDev(GLobals.DetailedQuery)

            ShowTaskList(GLobals.DetailedQuery)
            DomainGroups_Ent()
        Else
            GLobals.DetailedQuery = "LocalGroups"

            GetGlobalSelectionsDev(GLobals.DetailedQuery)
            ShowTaskList(GLobals.DetailedQuery)

            LocalGroups_Ent()
        End If
    End Sub
    Private Sub Groups_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Groups_tools.Click
        Tools_Groups()
    End Sub
#End Region
    'SchedJOBS
#Region "SchedJobs Tools"
    Private Sub DoschedJobs()
        GLobals.DetailedQuery = "Scheduled Jobs"

        ' The single-selection branch queues the names itself and starts the job enumeration
        ' without calling ShowTaskList.
        If ListView1.SelectedItems.Count = 1 Then
            ' The shared queue is claimed here once GlobalInUse is released. Names get the "\\"
            ' prefix that marks a single machine.
            While GLobals.GlobalInUse = True
                Application.DoEvents()
            End While
            GLobals.GlobalInUse = True
            For Each idx As Integer In ListView1.SelectedIndices
                GLobals.GlobalCollection.Enqueue("\\" + ListView1.Items(idx).Text)
            Next
            EnumJobs_ent()
        Else
            Dim MySettings As New frmDetailedQuery
            If MySettings.ShowDialog(Me) = DialogResult.OK Then
                ShowTaskList(GLobals.DetailedQuery)
                EnumJobs_ent()
            End If
        End If

    End Sub
    Private Sub schedjobs_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles schedjobs_tools.Click
        DoschedJobs()
    End Sub
#End Region

    'BATCH JOBS

#Region "Batch jobs"
    Private Sub batch_reporting_tasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
#End Region

    ''' <summary>
    ''' Any exception raised by the settings dialog is caught and ignored.
    ''' </summary>
    Private Sub settings_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles settings_file.Click
        Dim fSettings As New FrmSettings

        Try
            fSettings.ShowDialog(Me)
            fSettings.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub exit_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exit_file.Click
        CloseDown()
    End Sub

#Region "Printing and such"
    'PRINTING and such

    Private Sub Doprint()
        ' Nothing is shown when MakePrintDoc returns False.
        If Not MakePrintDoc() Then Exit Sub
        Dim printme As New PrintDialog
        printme.Document = pdoc
        If printme.ShowDialog() = DialogResult.OK Then
            pdoc.DefaultPageSettings = zDoc
            pdoc.Print()
        End If

    End Sub

    Private Sub Print_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Print_file.Click
        Doprint()
    End Sub

    ''' <summary>
    ''' Writes one tab-separated line per list item, with the item text first and then one field per
    ''' remaining column. A row with fewer subitems than columns gets a single space in each missing
    ''' field, so three columns and one subitem give "name&lt;TAB&gt;sub1&lt;TAB&gt; ".
    ''' </summary>
    Private Sub SaveFile()
        If ListView1.Items.Count = 0 Then
            MsgBox("Nothing to save!")
            Exit Sub
        End If
        Try
            Dim saveDialog As New SaveFileDialog

            Dim zDialogResult As DialogResult
            zDialogResult = saveDialog.ShowDialog(Me)

            If zDialogResult = DialogResult.OK Then

                Dim lname As String = saveDialog.FileName

                ' An exception while writing, as well as any other error in the save, is caught
                ' below and shown in a message box.
                Using sw As New StreamWriter(lname)

                Dim i As Integer
                Dim j As Integer
                Dim tLine As String

                For i = 0 To ListView1.Items.Count - 1
                    tLine = ""
                    For j = 0 To ListView1.Columns.Count - 1
                        If j = 0 Then
                            tLine = ListView1.Items(i).Text  'firstcolumn is not subitem 
                        Else
                            Try
                                tLine = tLine & vbTab & ListView1.Items(i).SubItems(j).Text
                            Catch ex As Exception
                                tLine = tLine & vbTab & " "
                            End Try
                        End If
                    Next
                    'Write the tLine string to the output file
                    sw.WriteLine(tLine)
                Next

                sw.Close()
                End Using
            End If
        Catch ex As Exception
            MsgBox("Error saving file " & ex.Message)
        End Try

    End Sub

    Private Sub save_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles save_file.Click
        SaveFile()
    End Sub
#End Region

    Private Sub view_edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Discovery method 0 runs DiscoverDevices, and method 1 or any other value only sets the
    ''' status text.
    ''' </summary>
    Private Sub Refreshit()
        Me.StatusBar1.Panels(0).Text = "Ok"
        Select Case GLobals.DiscoverMethod

            Case 0 'Network Neighborhood
                DiscoverDevices()
            Case 1
        End Select

    End Sub
    Private Sub refresh_view_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles refresh_view.Click
        Refreshit()
    End Sub

    ''' <summary>
    ''' Waits for any other user of the shared queue to release GlobalInUse and then claims it. This
    ''' routine does not clear the flag, so the thread that drains the queue must release it. Rows
    ''' typed as a domain controller, matched case-sensitively, queue the text of their third
    ''' column, and every other row queues "\\" plus the item text.
    ''' </summary>
    Private Sub GetUserSelections(ByVal TheRoutine As String)
        While GLobals.GlobalInUse = True
            Application.DoEvents()
        End While
        GLobals.GlobalInUse = True
        For Each idx As Integer In ListView1.SelectedIndices
            If ListView1.Items(idx).SubItems(1).Text = "DC" Or _
                ListView1.Items(idx).SubItems(1).Text = "PrimaryDC" Or _
                ListView1.Items(idx).SubItems(1).Text = "BackupDC" Or _
                ListView1.Items(idx).SubItems(1).Text = "PDC" Or _
                ListView1.Items(idx).SubItems(1).Text = "BDC" Then
                GLobals.GlobalCollection.Enqueue(ListView1.Items(idx).SubItems(2).Text)
            Else
                GLobals.GlobalCollection.Enqueue("\\" + ListView1.Items(idx).Text)
            End If
        Next
        GLobals.SearchStuff.QueryType = TheRoutine
    End Sub

#Region "SimpleUsers"

    ''' <summary>
    ''' Worker-thread body for the simple users report. It drains the shared queue like
    ''' ConnectioninfoThread1 and then chooses a lookup for each name. ADUsers writes the results
    ''' using the task number, and termination is checked only between devices. Here GlobalInUse is
    ''' released only after the refresh file is written and the status is set to running.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub UsersThread()

        Dim DeviceQueue As Queue = New Queue
        Dim idstring As String = ""
        Dim dev As String
        Dim indx As Integer = 0

        Dim Prospects(GLobals.GlobalCollection.Count - 1) As String

        Dim foo As Object

        For Each foo In GLobals.GlobalCollection
            dev = foo
            DeviceQueue.Enqueue(dev.ToString)
            Prospects(indx) = dev
            If Len(idstring) < 50 Then
                idstring = idstring & dev & " "
            End If
            indx = indx + 1
        Next

        Dim tasknum As Integer = AddtoTaskListLocal("Users(" & idstring & "..", "Users")

        GLobals.GlobalCollection.Clear()
        Dim gh As GLobals.SearchParameters = GLobals.SearchStuff

        GLobals.SetTaskSearchParms(tasknum, gh)

        GLobals.CreateRefreshFile(tasknum, "USERS", Prospects, gh)

        GLobals.SetTaskStatus(tasknum, GLobals.TaskStatuses.running)

        Prospects = Nothing
        GLobals.GlobalInUse = False

        If GLobals.Debugging Then GLobals.ZAddtolog("task " & tasknum & " started.")
        showSubmit("User report")

        Dim Abort As Boolean = False

        ADU = New ADUsers

        'Get output file and open it... 
        Dim logfile As Object = GLobals.GetTaskLogFile(tasknum)

        For Each foo In DeviceQueue
            dev = foo
            Dim ldev As String
            ldev = dev.ToString

            GLobals.AddTaskinfo(tasknum, "Starting for " & ldev)
            ' InStr returns 1 only when the name begins with "\\", so single machines take the
            ' local account enumeration before any domain check.
            If InStr(ldev, "\\") = 1 Then
                ADU.LocalEnumerateAccountsSimpleoLD(ldev, tasknum)
            ElseIf GLobals.IsAdDomain(ldev) Then
                ADU.GetADUsersSimple(ldev, tasknum)
            ElseIf GLobals.IsanNTDomain(ldev) Then
                ADU.EnumerateAccountsNTDSimple(ldev, tasknum)
            Else
                ' Names that are neither a machine nor a recognised AD or NT domain fall through
                ' to a directory search that receives the log file path directly.
                ADU.ADUserSimpleSearch(ldev, logfile, tasknum)
            End If

            If GLobals.GetTaskStatus(tasknum) = GLobals.TaskStatuses.terminating Then Exit For
        Next

        GLobals.SetTaskStatus(tasknum, GLobals.TaskStatuses.finished)
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & tasknum & " started.")

    End Sub

    ''' <summary>
    ''' Returns before starting a thread when GetDeviceType gives an empty string. Otherwise it
    ''' starts UsersThread, makes sure Timer1 is polling so the finished task is noticed, and blocks
    ''' the UI thread for one second.
    ''' </summary>
    Private Sub Simple_users_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Simple_users_tools.Click
        Dim MyThred As Thread

        GetGlobalSelectionsDev("USERS")

        Dim devType As String = GetDeviceType()
        If devType.Length = 0 Then Exit Sub

        MyThred = New Thread(AddressOf UsersThread)
        WMIGlobals.UseAuthentication = False

        MyThred.Start()
        StartTimerIfNeeded()  'Start timer if needed.... 
        System.Threading.Thread.Sleep(1000)
    End Sub
#End Region

    ''' <summary>
    ''' Reads the device type from the third column, compared in upper case. The domain branch
    ''' starts DomainGroups_Ent without gathering selections first.
    ''' </summary>
    Private Sub MenuItem28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mystype As String
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        mystype = ListView1.SelectedItems(0).SubItems(2).Text.ToUpper
        If mystype = "DC" OrElse mystype = "PRIMARYDC" OrElse mystype = "PDC" OrElse mystype = "BDC" OrElse mystype = "BACKUPDC" Then
            GLobals.DetailedQuery = "DomainGroups"
            ShowTaskList(GLobals.DetailedQuery)
            DomainGroups_Ent()
        Else
            GLobals.DetailedQuery = "LocalGroups"

            GetGlobalSelectionsDev(GLobals.DetailedQuery)
            ShowTaskList(GLobals.DetailedQuery)
            LocalGroups_Ent()
        End If

    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Determine whether the column is the same as the last column clicked.
        If e.Column = Me.LVwColumnsorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If Me.LVwColumnsorter.Order = SortOrder.Ascending Then
                Me.LVwColumnsorter.Order = SortOrder.Descending
            Else
                Me.LVwColumnsorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            Me.LVwColumnsorter.SortColumn = e.Column
            Me.LVwColumnsorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        Me.ListView1.ListViewItemSorter = Me.LVwColumnsorter
        Me.ListView1.Sort()
    End Sub

    ''' <summary>
    ''' Clears the stored run-as credentials before showing the login dialog, then starts this same
    ''' executable under whatever credentials GLobals.RunLBAs holds after OK. undoImpersonation runs
    ''' only when RunProcAs reports success.
    ''' </summary>
    Private Sub newWindow_File_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles newWindow_File.Click
        Dim a As String
        a = Application.ExecutablePath
        GLobals.RunLBAs.Domain = String.Empty
        GLobals.RunLBAs.Username = String.Empty
        GLobals.RunLBAs.Password = String.Empty

        Dim fRunLBas As New frmLoginAs
        If fRunLBas.ShowDialog(Me) = DialogResult.OK Then
            Dim i As Integer
            If RunProcAs(a, GLobals.RunLBAs.Username, GLobals.RunLBAs.Password, GLobals.RunLBAs.Domain, False) Then
                undoImpersonation()
            Else
                MsgBox("Error logging in as " + GLobals.RunLBAs.Username)
            End If
        End If
    End Sub

#Region "TaskListStuff"

    ''' <summary>
    ''' Setting TopMost to True and then back to False brings the task list in front of other
    ''' windows and leaves it as a normal window afterwards. If anything throws, the list is still
    ''' made visible.
    ''' </summary>
    Private Sub tasklist_view_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tasklist_view.Click
        Try
            If tasklist.TopMost = False Then
                tasklist.TopMost = True
                tasklist.Visible = True

            End If
            tasklist.Visible = True
            tasklist.TopMost = False
        Catch excep As Exception
            tasklist.Visible = True
        End Try
    End Sub


#End Region

#Region "SubnetDisplayStuff"

    ''' <summary>
    ''' Toggles between the device list and the subnet summary, rebuilding the summary from scratch
    ''' each time it is shown.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        If ListView1.Visible Then
            ListView2.Items.Clear()
            GetDevicesBySubnet()
            ListView2.Visible = True
            ListView1.Visible = False
            Tools_Top.Visible = False

        Else
            ListView1.Visible = True
            ListView2.Visible = False
            Tools_Top.Visible = True
        End If
    End Sub

    Private Sub GetDevicesBySubnet()
        Dim j As Integer
        Dim ipstring As String

        For j = 0 To ListView1.Items.Count - 1

            Dim subnetfound As Boolean = False
            ipstring = ListView1.Items(j).SubItems(4).Text

            Dim octets() As String = ipstring.Split(".")
            If octets.Length < 3 Then Continue For
            ipstring = octets(0) & "." & octets(1) & "." & octets(2)
            Dim i As Integer
            Dim abc As Integer = 0
            Dim tststr As String
            Dim cntstr As String
            For i = 0 To ListView2.Items.Count - 1
                tststr = ListView2.Items(i).Text

                ' Matching the prefix together with "(" at position 1 stops "10.1.2" from matching
                ' an existing "10.1.20(3)".
                If InStr(tststr, ipstring & "(") = 1 Then
                    subnetfound = True
                    abc = 0
                    ' Val reads the digits after "(" and stops at ")", so "10.1.2(3)" gives 3,
                    ' which becomes 4.
                    abc = Val(Mid(tststr, InStr(tststr, "(") + 1, Len(tststr) - 1))
                    abc = abc + 1
                    cntstr = abc.ToString
                    ListView2.Items(i).Text = ipstring & "(" & cntstr & ")"
                    Exit For
                End If
            Next
            If subnetfound = False Then
                Dim subnetitem As ListViewItem
                subnetitem = ListView2.Items.Add(ipstring & "(1)")
                subnetitem.ImageIndex = 0
                subnetitem = Nothing
            End If
        Next

    End Sub

    Private Sub ListView2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

#End Region

    ''' <summary>
    ''' Starts polling at 100 ms only if the timer is not already running.
    ''' </summary>
    Private Sub StartTimerIfNeeded()
        If Timer1.Enabled = False Then
            Timer1.Interval = 100
            Timer1.Enabled = True
        End If
    End Sub



    ''' <summary>
    ''' Polls the shared task array on the UI thread. The intimer flag stops ticks from overlapping,
    ''' which can happen because the restart wait calls DoEvents.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick


        Dim i As Integer
        ' After more than 100 skipped ticks, about ten seconds at the 100 ms interval, the guard
        ' is forced open and logged.
        If intimer Then
            InTimerCount = InTimerCount + 1
            If InTimerCount > 100 Then
                GLobals.ZAddtolog("Thread timer was hung and is now released.")
                intimer = False
            End If
            Exit Sub
        End If

        intimer = True

        InTimerCount = 0

        ' Without a task array the panel simply reports zero running tasks.
        If GLobals.Tasks Is Nothing Then
            Me.StatusBar1.Panels(2).Text = "Tasks Running: " & "0"
            intimer = False
            Exit Sub
        End If

        Try
            For i = 0 To GLobals.Tasks.Length - 1
                ' The status moves to Completed before the report opens, so a later tick does not
                ' open the same report again.
                If GLobals.Tasks(i).taskStatus = GLobals.TaskStatuses.finished Then
                    GLobals.SetTaskStatus(GLobals.Tasks(i).taskid, GLobals.TaskStatuses.Completed)

                    ShowBReport(GLobals.Tasks(i).taskid)

                    Me.StatusBar1.Panels(2).Text = "Job " & GLobals.Tasks(i).taskType & " Completed"

                ElseIf GLobals.Tasks(i).taskStatus = GLobals.TaskStatuses.ReStarting Then
                    'Restart task but only if there are no dialog boxes on top of this form... 

                    Try
                        Me.Cursor = Cursors.WaitCursor

                        Try
                            Dim u As Integer
                            u = 0
                            ' Waits up to 100 rounds of 30 ms for another restart to finish and
                            ' then proceeds regardless. RestartTask receives the array index, not
                            ' the task id.
                            While RestartingTask = True
                                Application.DoEvents()
                                System.Threading.Thread.Sleep(30)
                                u = u + 1
                                If u > 100 Then Exit While
                            End While
                            RestartingTask = True
                            RestartTask(i)
                            RestartingTask = False
                        Catch ex As Exception
                            RestartingTask = False 'Kinda should be.... 
                        End Try
                    Catch ex As Exception
                        Me.Cursor = Cursors.Default
                    End Try
                    Me.Cursor = Cursors.Default
                ElseIf GLobals.Tasks(i).taskStatus = GLobals.TaskStatuses.AddJob Then
                    Dim acsh As New Thread(AddressOf Schedule_Job)
                    ' The task is marked Completed before the thread starts, so the next tick
                    ' cannot start a second Schedule_Job for it.
                    GLobals.SetTaskStatus(GLobals.Tasks(i).taskid, GLobals.TaskStatuses.Completed)
                    acsh.Start()

                End If
            Next
        Catch excp As Exception
        End Try

        Try
            If Not GLobals.Tasks Is Nothing Then
                If GLobals.Tasks.Length > 0 Then
                    Dim o As Integer = 0
                    Try
                        ' Counts only tasks whose status is running, and an exception during the
                        ' count leaves the previous panel text in place.
                        For j As Integer = 0 To GLobals.Tasks.Length - 1
                            If GLobals.Tasks(j).taskStatus = GLobals.TaskStatuses.running Then
                                o = o + 1
                            End If
                        Next
                        Me.StatusBar1.Panels(2).Text = "Tasks Running: " & o.ToString
                    Catch excep As Exception

                    End Try

                End If
            End If

        Catch exc As Exception
        End Try


        ' Releases the guard so the next tick can do a full pass.
        intimer = False

    End Sub

End Class
