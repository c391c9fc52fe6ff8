' Starts three per-device background jobs (scheduled jobs, registry search and CPU utilization)
' and handles a set of menu, drag and list-view events on the main form. Each job method copies
' the device names from the shared GLobals.GlobalCollection into a local queue and registers a
' task number. It then clears the shared collection, decodes GLobals.SearchStuff, and calls a
' worker object once per device, checking the task status between devices. Registry and CPU
' workers are WithEvents fields, so their result events reach ShowRegData and ShowCpuUtil. Those
' handlers filter each row through the task's stored search parameters and append it as a
' tab-separated line to the task log file. The job methods read GlobalCollection and SearchStuff
' first thing, so callers must fill them before starting the thread.
Imports System.IO
Imports System.Threading

Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.ServiceProcess
Imports System.DirectoryServices
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so its ShowCpuUtil event runs CPUUTIL_ShowCpuUtil; cpuUtilThread1
    ''' assigns a new instance at the start of each run.
    ''' </summary>
    Private WithEvents CPUUtil As W32CpuUtil
    ''' <summary>
    ''' Declared WithEvents so its ShowRegData event runs searchreg_ShowRegData; searchRegThread1
    ''' assigns a new instance at the start of each run.
    ''' </summary>
    Private WithEvents SearchReg As W32SearchReg
    ''' <summary>
    ''' ScheduleJobsThread1 assigns a new instance at the start of each run and calls SchedJobb on
    ''' it for every queued device.
    ''' </summary>
    Private WithEvents atjobs_S As W32Schedulejobs
    ''' <summary>
    ''' Decodes the scheduled-job request from SearchStuff.OtherParameters into bit flags and a
    ''' millisecond time, then calls SchedJobb for each selected device in turn until the list ends
    ''' or the task is marked terminating.
    ''' </summary>
    Private Sub ScheduleJobsThread1()

        Dim UseSeconds, DeviceFlags As Integer
        Dim Secondsstr, minutesStr, hoursStr As String
        Dim Daysum As Long
        Dim TimeSpan As Integer
        Dim Whentogo As Integer
        Dim aqueue As New Queue
        Dim i, j, k As Integer
        Dim sp As GLobals.SearchParameters
        Dim tservice As String
        Dim Tmpstring As String = ""
        Dim Whattodo As String
        Dim TmpServer As String
        Dim showflags As Integer
        Dim TaskNumber As Integer
        ' Sized from the collection count before the loop fills it; an empty collection gives a
        ' zero-length array and an empty queue, so no device is processed.
        Dim serverstring(GLobals.GlobalCollection.Count - 1) As String
        i = 0
        For Each thisserver As String In GLobals.GlobalCollection
            aqueue.Enqueue(thisserver.ToString)
            serverstring(i) = thisserver
            i += 1

            ' Names are added only while the label is under 50 characters, so the last name added
            ' can carry it past 50; for example, 48 characters plus a 10-character name gives 59.
            If Len(Tmpstring) < 50 Then
                Tmpstring = Tmpstring & thisserver.ToString & " "
            End If
        Next
        TaskNumber = AddtoTaskListLocal("Scheduled Jobs(" & Tmpstring & "..", "ScheduledJobs")
        ' Cleared only after every name has been copied; from here on the local queue, not the
        ' shared collection, drives the device loop.
        GLobals.GlobalCollection.Clear()

        sp = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(TaskNumber, sp)
        Whattodo = sp.OtherParameters(0) ' what to do
        Dim tmparg1 As String = sp.OtherParameters(1) ' job flags

        ' The first three characters are separate on/off switches. Only "1" sets a bit: first
        ' gives &H10, second &H1, third &H8, so "101" yields &H18. A short string leaves the
        ' missing bits clear because Mid returns an empty string.
        If Mid(tmparg1, 1, 1) = "1" Then
            showflags = showflags Or &H10
        End If
        If Mid(tmparg1, 2, 1) = "1" Then
            showflags = showflags Or &H1
        End If
        If Mid(tmparg1, 3, 1) = "1" Then
            showflags = showflags Or &H8
        End If
        Dim Tmparg2 As String = sp.OtherParameters(2) ' days of week

        ' InStr returns the position found, or 0, which VB treats as False. Each digit 1 to 7
        ' anywhere in the string sets bit 2^(digit-1), so "135" gives &H1 Or &H4 Or &H10 = &H15;
        ' other characters and repeats change nothing.
        If InStr(Tmparg2, "1") Then
            DeviceFlags = DeviceFlags Or &H1
        End If
        If InStr(Tmparg2, "2") Then
            DeviceFlags = DeviceFlags Or &H2
        End If
        If InStr(Tmparg2, "3") Then
            DeviceFlags = DeviceFlags Or &H4
        End If
        If InStr(Tmparg2, "4") Then
            DeviceFlags = DeviceFlags Or &H8
        End If
        If InStr(Tmparg2, "5") Then
            DeviceFlags = DeviceFlags Or &H10
        End If
        If InStr(Tmparg2, "6") Then
            DeviceFlags = DeviceFlags Or &H20
        End If
        If InStr(Tmparg2, "7") Then
            DeviceFlags = DeviceFlags Or &H40
        End If

        Tmparg2 = sp.OtherParameters(3) ' scheduled time

        ' The first six characters are read as HHMMSS. For example, "013005" gives 1*3600 + 30*60
        ' + 5 = 5405 seconds, which becomes 5,405,000 ms. Val returns 0 for an empty or
        ' non-numeric part, so a missing part counts as zero.
        Secondsstr = Mid(Tmparg2, 1, 6)
        hoursStr = Mid(Secondsstr, 1, 2)
        minutesStr = Mid(Secondsstr, 3, 2)
        Secondsstr = Mid(Secondsstr, 5, 2)
        UseSeconds = (Val(hoursStr) * 3600) + (Val(minutesStr) * 60) + Val(Secondsstr)
        UseSeconds = UseSeconds * 1000
        TimeSpan = UseSeconds

        ' Everything after the sixth character is a tab-separated list of day-of-month numbers.
        Tmpstring = Mid(Tmparg2, 7, Tmparg2.Length)
        Dim tmp() As String = Tmpstring.Split(ControlChars.Tab)

        Daysum = 0
        Dim Twotopower As Long = 1

        ' Bit (i-1) is set when any token's Val equals day i. For example, tokens "1" and "15"
        ' give 1 + 2^14 = 16385. Numbers outside 1 to 31 are ignored and duplicates set the same
        ' bit once. All 31 days give 2^31-1, which still fits the Integer conversion below.
        For i = 1 To 31
            For j = 0 To tmp.Length - 1
                If Val(tmp(j)) = i Then
                    Daysum = Daysum Or Twotopower
                    Exit For
                End If
            Next
            Twotopower = Twotopower * 2
        Next

        Whentogo = CInt(Daysum)

        ' Cleared only once GlobalCollection and SearchStuff have been read into locals; nothing
        ' below reads those shared values again.
        GLobals.GlobalInUse = False

        If Debugging Then ZAddtolog("task " & TaskNumber & " started.")

        ' The refresh file receives the full device list and parameters before the task is marked
        ' running. The array is then released, because the queue already holds the names.
        GLobals.CreateRefreshFile(TaskNumber, "SCHEDULED JOBS", serverstring, sp)
        GLobals.SetTaskStatus(TaskNumber, GLobals.TaskStatuses.running)
        serverstring = Nothing

        atjobs_S = New W32Schedulejobs

        ' The terminating status is checked only after a device's call returns, so a stop request
        ' takes effect between devices, never during one.
        For Each TmpServer In aqueue
            tservice = TmpServer
            GLobals.AddTaskinfo(TaskNumber, "Starting for " & tservice)
            k = atjobs_S.SchedJobb(tservice, Whattodo, DeviceFlags, Whentogo, showflags, TimeSpan, TaskNumber)
            GLobals.AddTaskinfo(TaskNumber, "Finished " & tservice)
            If GLobals.GetTaskStatus(TaskNumber) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If
        Next


        ' Set whether the loop ran to the end or left early because the task was terminating.
        GLobals.SetTaskStatus(TaskNumber, GLobals.TaskStatuses.Completed)
        If Debugging Then ZAddtolog("task " & TaskNumber & " started.")
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        DoschedJobs()
    End Sub

    Private Sub createUsers_Tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles createUsers_Tools.Click
        Dim cu As New FrmCreateUsers
        cu.ShowDialog()
    End Sub

    Private Sub createGroups_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles createGroups_tools.Click
        Dim fcg As New frmCreateGroups
        fcg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Collects the Text of every selected item into a string array; DragEnter accepts that array
    ''' through its "System.String[]" data format.
    ''' </summary>
    Private Sub ListView1_ItemDrag(ByVal sender As Object, ByVal e1 As System.Windows.Forms.ItemDragEventArgs) Handles ListView1.ItemDrag

        Dim SelectedAct(ListView1.SelectedItems.Count - 1) As String
        Dim local As System.Windows.Forms.ListViewItem
        Dim i As Integer = 0
        For Each local In ListView1.SelectedItems
            SelectedAct(i) = local.Text
            i += 1
        Next

        ' Do the drag and drop, moving the selected items
        ListView1.DoDragDrop(SelectedAct, DragDropEffects.Move)
    End Sub

    Private Sub ListView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragEnter
        ' Accept only a list of strings.
        If (e.Data.GetDataPresent("System.String[]")) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' DetailedQuery is set before the dialog opens and is reused as the task-list key after OK;
    ''' Cancel leaves the task list and the query run untouched.
    ''' </summary>
    Private Sub searchbyou_computer_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles searchbyou_computer_ent.Click
        GLobals.DetailedQuery = "DomainComputers"

        Dim fdq As New frmQueryUsersGroups
        Dim dret As DialogResult
        dret = fdq.ShowDialog(Me)
        If dret = Windows.Forms.DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)
            DomainComputers_Ent()
        End If

    End Sub

    Private Sub Computer_searchbyComp_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Computer_searchbyComp_ent.Click
        docompinfo()
    End Sub

    ''' <summary>
    ''' Follows the same dialog-then-query flow as the computer search, using the password-age query
    ''' name and frmDetailedQuery; both paths end in DomainComputers_Ent.
    ''' </summary>
    Private Sub Comp_pwd_age_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GLobals.DetailedQuery = "DomainComputerPasswordAge"
        Dim fdq As New frmDetailedQuery
        Dim dret As DialogResult
        dret = fdq.ShowDialog(Me)
        If dret = Windows.Forms.DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)
            DomainComputers_Ent()
        End If

    End Sub

    Private Sub ShowServ_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowServ_tools.Click
        OpenServices()
    End Sub

    ''' <summary>
    ''' The first selected name is stored in ServiceStartDevice before the install dialog opens.
    ''' After OK, the service described by ServInstallXfer is created on every selected device. One
    ''' result line per device is collected into a single response dialog.
    ''' </summary>
    Private Sub InstServ_Tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstServ_Tools.Click
        Dim zt As Integer
        Dim ztstr As String
        Dim fis As frmInstallService

        ' Without a selection there is no device for the dialog or the install loop, so nothing is
        ' shown.
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        GLobals.ServiceStartDevice = ListView1.SelectedItems(0).Text

        Dim rv As DialogResult

        fis = New frmInstallService
        rv = fis.ShowDialog(Me)
        If rv = Windows.Forms.DialogResult.OK Then
            servInstallResp = New frmResponse
            For Each zt In ListView1.SelectedIndices
                ztstr = ListView1.Items(zt).Text

                If CreateAService(ztstr, GLobals.ServInstallXfer.Theservice, GLobals.ServInstallXfer.DisplayName, _
                                GLobals.ServInstallXfer.Description, &HF003F, GLobals.ServInstallXfer.SVType, _
                                GLobals.ServInstallXfer.Startype, 1, GLobals.ServInstallXfer.TheExe, Nothing, 0, _
                                GLobals.ServInstallXfer.Dependents, GLobals.ServInstallXfer.Tuser, GLobals.ServInstallXfer.TPASS) Then
                    ' Lines are appended in SelectedIndices order, each after a CrLf, so the
                    ' success or error text for each device reads top to bottom in selection
                    ' order.
                    servInstallResp.TextBox1.Text = servInstallResp.TextBox1.Text & ControlChars.CrLf & "Service successfully created"
                Else
                    servInstallResp.TextBox1.Text = servInstallResp.TextBox1.Text & ControlChars.CrLf & InstallServiceErrorString
                End If
            Next

            servInstallResp.ShowDialog(Me)
        End If
    End Sub
    Private Sub mnNewshare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnNewshare.Click
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        ' Only the first selected item's name is handed to the share dialog, even when several
        ' items are selected.
        Dim fns As New frmNewShare
        fns.DeviceName = ListView1.SelectedItems(0).Text
        Dim rv As DialogResult
        rv = fns.ShowDialog(Me)
        If rv = Windows.Forms.DialogResult.OK Then
        End If
    End Sub

    ''' <summary>
    ''' Shows the Windows connect-network-drive dialog owned by this form, limited to disk
    ''' resources.
    ''' </summary>
    Private Sub MenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem22.Click
        Dim tt As Integer
        tt = W32MapDrives.WNetConnectionDialog(Me.Handle.ToInt32, CEnumDomains.RESOURCE_TYPE.RESOURCETYPE_DISK)

    End Sub
    ''' <summary>
    ''' Shows the matching Windows disconnect-drive dialog, also limited to disk resources.
    ''' </summary>
    Private Sub MenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem23.Click
        Dim tp As Integer
        tp = W32MapDrives.WNetDisconnectDialog(Me.Handle.ToInt32, CEnumDomains.RESOURCE_TYPE.RESOURCETYPE_DISK)
    End Sub

    Private Sub disShares_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles disShares.Click
        OpenShares()
    End Sub
    ''' <summary>
    ''' Handles one CPU result row, made of the device name and the utilization text. The row is
    ''' dropped when the task has stored search parameters and SearchOk rejects it. Otherwise it is
    ''' appended as one tab-separated line, such as "PC1&lt;tab&gt;12", to the task's log file.
    ''' </summary>
    Private Sub CPUUTIL_ShowCpuUtil(ByVal Devname As String, ByVal Entryid As Integer, ByVal CpuUtiliz As String) Handles CPUUtil.ShowCpuUtil
        Dim i As Integer
        Dim strm As StreamWriter
        Dim fs As FileStream
        Dim tmp, Atmpstr As String
        Dim tse As SearchParameters
        Dim values(1) As String
        values(0) = Devname
        values(1) = CpuUtiliz

        ' If no parameters are stored for this task number, the row is written without filtering.
        If GetTaskSearchParms(Entryid, tse) Then
            If Not SearchOk(tse, values) Then
                Exit Sub
            End If
        End If


        Dim tfout As Object

        tfout = GLobals.GetTaskLogFile(Entryid)

        ' FileMode.Append already creates a missing file, so the Create branch runs only when
        ' Append throws for another reason, and it starts the file empty.
        Try
            fs = New FileStream(tfout, FileMode.Append)
        Catch ex As Exception
            fs = New FileStream(tfout, FileMode.Create)
        End Try

        ' The file is opened, written and closed for every event, so each row is on disk before
        ' the next result arrives.
        strm = New StreamWriter(fs)
        Atmpstr = values(0)
        For i = 1 To values.Length - 1
            Atmpstr = Atmpstr & ControlChars.Tab & values(i)
        Next

        strm.WriteLine(Atmpstr)

        strm.Close()


    End Sub

    ''' <summary>
    ''' The registry counterpart of the CPU handler, writing three columns: device, registry path
    ''' and value. It uses the same SearchOk filter and the same append-to-task-log steps.
    ''' </summary>
    Private Sub searchreg_ShowRegData(ByVal Devname As String, ByVal regpath As String, ByVal Regvalue As String, ByVal TaskNum As Integer) Handles SearchReg.ShowRegData
        Dim i As Integer
        Dim tfout As Object
        Dim Tmpregpath As String = regpath
        Dim strm As StreamWriter
        Dim fs As FileStream
        Dim tmp, Atmpstr As String
        Dim tse As SearchParameters
        Dim values(2) As String
        Dim TaskNumber As Integer = TaskNum

        ' Only a path that begins with "ERROR", in any case, has its CrLf pairs turned into
        ' spaces. This keeps a multi-line error message on a single tab-separated log line.
        If InStr(Tmpregpath.ToUpper, "ERROR") = 1 Then
            Tmpregpath = Tmpregpath.Replace(ControlChars.CrLf, " ")
        End If

        values(0) = Devname
        values(1) = Tmpregpath
        values(2) = Regvalue

        If GetTaskSearchParms(TaskNumber, tse) Then
            If Not SearchOk(tse, values) Then
                Exit Sub
            End If
        End If

        tfout = GLobals.GetTaskLogFile(TaskNumber)

        Try
            fs = New FileStream(tfout, FileMode.Append)
        Catch ex As Exception
            fs = New FileStream(tfout, FileMode.Create)

        End Try

        strm = New StreamWriter(fs)
        Atmpstr = values(0)
        For i = 1 To values.Length - 1
            Atmpstr = Atmpstr & ControlChars.Tab & values(i)
        Next

        strm.WriteLine(Atmpstr)

        strm.Close()

    End Sub
    ''' <summary>
    ''' Uses the same queue, task-registration and status steps as the scheduled-jobs method, then
    ''' passes the search path, report code and five boolean switches to SearchReg for each device.
    ''' </summary>
    Private Sub searchRegThread1()
        Dim startflags() As Boolean
        Dim TaskNumber As Integer
        Dim aqueue As New Queue
        Dim i, j As Integer
        Dim sp As GLobals.SearchParameters
        Dim tservice, Tmpstring As String
        ' will need 5 flags for search reg

        Tmpstring = ""

        Dim serverstring(GLobals.GlobalCollection.Count - 1) As String
        i = 0
        For Each thisserver As String In GLobals.GlobalCollection
            aqueue.Enqueue(thisserver.ToString)
            serverstring(i) = thisserver
            i += 1

            If Len(Tmpstring) < 50 Then
                Tmpstring = Tmpstring & thisserver.ToString & " "
            End If
        Next

        TaskNumber = AddtoTaskListLocal("Search Registry(" & Tmpstring & "..", "Search Registry")
        GLobals.GlobalCollection.Clear()


        sp = GLobals.SearchStuff
        ' Stored against the task number so that searchreg_ShowRegData can fetch them through
        ' GetTaskSearchParms and filter each reported row.
        GLobals.SetTaskSearchParms(TaskNumber, sp)
        GLobals.CreateRefreshFile(TaskNumber, "Search Registry", serverstring, sp)

        GLobals.SetTaskStatus(TaskNumber, GLobals.TaskStatuses.running)
        serverstring = Nothing

        GLobals.GlobalInUse = False
        If Debugging Then ZAddtolog("task " & TaskNumber & " started.")

        SearchReg = New W32SearchReg

        ReDim startflags(4)

        Dim Search_flags As String = sp.OtherParameters(0)
        Dim Search_Path As String = sp.OtherParameters(1)
        Dim Search_ReportCode As String = sp.OtherParameters(2)
        Dim tval As Integer
        ' Each of the first five characters of the flag string becomes one switch. Any digit other
        ' than 0 gives True, while "0", a non-digit or a missing character gives False because Val
        ' returns 0. For example, "10100" gives True, False, True, False, False.
        For i = 1 To 5
            tval = Val(Mid(Search_flags, i, 1))
            If tval = 0 Then
                startflags(i - 1) = False
            Else
                startflags(i - 1) = True
            End If
        Next

        For Each TmpServer As String In aqueue
            tservice = TmpServer
            GLobals.AddTaskinfo(TaskNumber, "Starting for " & tservice)
            ' The path and report code go through unchanged for every device; result rows come
            ' back through the ShowRegData event rather than a return value.
            SearchReg.SearchReg(tservice, Search_Path, TaskNumber, Search_ReportCode, startflags(0), startflags(1), startflags(2), startflags(3), startflags(4))
            GLobals.AddTaskinfo(TaskNumber, "Finished " & tservice)
            If GLobals.GetTaskStatus(TaskNumber) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If
        Next

        ' Marked finished whether every device was searched or the loop stopped on a terminating
        ' request.
        GLobals.SetTaskStatus(TaskNumber, GLobals.TaskStatuses.finished)
        If Debugging Then ZAddtolog("task " & TaskNumber & " started.")

    End Sub
    ''' <summary>
    ''' Uses the same setup as the registry search, with no extra parameters; rows produced for each
    ''' device are reported through CPUUtil's ShowCpuUtil event and written by CPUUTIL_ShowCpuUtil.
    ''' </summary>
    Private Sub cpuUtilThread1()
        Dim TaskNumber As Integer
        Dim aqueue As New Queue
        Dim i, j As Integer
        Dim sp As GLobals.SearchParameters
        Dim tservice As String
        Dim Tmpstring As String = ""
        Dim TmpServer As String
        Dim serverstring(GLobals.GlobalCollection.Count - 1) As String
        i = 0
        For Each thisDevice As String In GLobals.GlobalCollection
            TmpServer = thisDevice
            aqueue.Enqueue(TmpServer.ToString)
            serverstring(i) = TmpServer
            i += 1

            If Len(Tmpstring) < 50 Then
                Tmpstring = Tmpstring & TmpServer.ToString & " "
            End If
        Next

        TaskNumber = AddtoTaskListLocal("CPU Utilization(" & Tmpstring & "..", "CPU UTILIZATION")
        GLobals.GlobalCollection.Clear()


        sp = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(TaskNumber, sp)
        GLobals.CreateRefreshFile(TaskNumber, "CPU UTILIZATION", serverstring, sp)

        GLobals.SetTaskStatus(TaskNumber, GLobals.TaskStatuses.running)
        serverstring = Nothing

        GLobals.GlobalInUse = False
        If Debugging Then ZAddtolog("task " & TaskNumber & " started.")

        CPUUtil = New W32CpuUtil


        For Each TmpServer In aqueue
            tservice = TmpServer
            GLobals.AddTaskinfo(TaskNumber, "Starting for " & tservice)
            CPUUtil.WMICPUUTIL(tservice, TaskNumber)
            GLobals.AddTaskinfo(TaskNumber, "Finished " & tservice)
            If GLobals.GetTaskStatus(TaskNumber) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If
        Next

        GLobals.SetTaskStatus(TaskNumber, GLobals.TaskStatuses.finished)
        If Debugging Then ZAddtolog("task " & TaskNumber & " started.")
    End Sub

    ''' <summary>
    ''' The task list and timer are set up on the UI thread before the worker starts. The worker
    ''' reads GlobalCollection and SearchStuff straight away, so both must already hold this
    ''' request's data.
    ''' </summary>
    Private Sub mnCPu_util_Ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnCPu_util_Ent.Click

        GLobals.DetailedQuery = "CPU UTILIZATION"
        Dim fdq As New frmDetailedQuery
        Dim dret As DialogResult
        dret = fdq.ShowDialog(Me)
        If dret = Windows.Forms.DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)
            StartTimerIfNeeded()
            Dim cputhread As Thread = New Thread(AddressOf cpuUtilThread1)
            cputhread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Follows the same start sequence without a dialog; GetGlobalSelections is called with the
    ''' query name before the task list is shown and the worker starts.
    ''' </summary>
    Private Sub CpuUtil_Tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CpuUtil_Tools.Click
        GLobals.DetailedQuery = "CPU UTILIZATION"
        GetGlobalSelections(GLobals.DetailedQuery)
        ShowTaskList(GLobals.DetailedQuery)
        StartTimerIfNeeded()
        Dim cputhread As Thread = New Thread(AddressOf cpuUtilThread1)
        cputhread.Start()
    End Sub

    Private Sub searchReg_registry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles searchReg_registry.Click
        GLobals.DetailedQuery = "SEARCH REGISTRY"
        Dim fdq As New frmRegSearch

        Dim dret As DialogResult
        dret = fdq.ShowDialog(Me)
        If dret = Windows.Forms.DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)

            StartTimerIfNeeded()

            ' Started only after OK; Cancel starts no thread and creates no task.
            Dim searchthread As Thread = New Thread(AddressOf searchRegThread1)
            searchthread.Start()
        End If
    End Sub
    ''' <summary>
    ''' Writes one line per selected item in SelectedIndices order, with one tab-separated field per
    ''' list column. A column the item has no subitem for is written as a single space, so every
    ''' line has Columns.Count fields; for example, three columns and one subitem give
    ''' "PC1&lt;tab&gt;Workstation&lt;tab&gt; ".
    ''' </summary>
    Private Sub SaveSelected()
        Dim i, j As Integer
        Dim tst As String
        If ListView1.Items.Count = 0 Then
            MsgBox("Nothing to save!")
            Exit Sub
        End If
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select items on this display first.")
            Exit Sub
        End If
        Try
            Dim filedia As New SaveFileDialog
            If filedia.ShowDialog(Me) = DialogResult.OK Then
                Dim strm As New StreamWriter(filedia.FileName)
                For Each j In ListView1.SelectedIndices
                    tst = ""
                    For i = 0 To ListView1.Columns.Count - 1
                        If i = 0 Then
                            tst = ListView1.Items(j).Text
                        Else
                            Try
                                tst = tst & ControlChars.Tab & ListView1.Items(j).SubItems(i).Text
                            Catch ex As Exception
                                tst = tst & ControlChars.Tab & " "
                            End Try
                        End If
                    Next

                    strm.WriteLine(tst)
                Next

                strm.Close()
            End If
        Catch ex As Exception
            MsgBox("Error saving file " & ex.Message)
        End Try
    End Sub
    Private Sub saveselect_File_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles saveselect_File.Click
        SaveSelected()
    End Sub

    ''' <summary>
    ''' Edits exactly one row. Its first six columns are copied into GLobals.ManDEVInfo, and any
    ''' missing column becomes "-" because reading it throws. After OK, a row rebuilt from
    ''' ManDEVInfo replaces the original at the same index.
    ''' </summary>
    Private Sub manedit_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles manedit_tools.Click
        If ListView1.SelectedItems.Count > 1 Then
            MsgBox("You can only update one entry at a time")
            Exit Sub
        End If
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer = ListView1.SelectedItems(0).Index


        Try
            GLobals.ManDEVInfo.dname = ListView1.SelectedItems(0).Text
        Catch ex As Exception
            GLobals.ManDEVInfo.dname = "-"

        End Try

        Try
            GLobals.ManDEVInfo.dtype = ListView1.SelectedItems(0).SubItems(1).Text
        Catch ex As Exception
            GLobals.ManDEVInfo.dtype = "-"
        End Try

        Try
            GLobals.ManDEVInfo.ddomain = ListView1.SelectedItems(0).SubItems(2).Text
        Catch ex As Exception
            GLobals.ManDEVInfo.ddomain = "-"
        End Try

        Try
            GLobals.ManDEVInfo.dversion = ListView1.SelectedItems(0).SubItems(3).Text
        Catch ex As Exception
            GLobals.ManDEVInfo.dversion = "-"
        End Try

        Try
            GLobals.ManDEVInfo.dipa = ListView1.SelectedItems(0).SubItems(4).Text
        Catch ex As Exception
            GLobals.ManDEVInfo.dipa = "-"
        End Try

        Try
            GLobals.ManDEVInfo.dpath = ListView1.SelectedItems(0).SubItems(5).Text
        Catch ex As Exception
            GLobals.ManDEVInfo.dpath = "-"
        End Try

        Dim tman As New frmManEdit
        Dim dret As DialogResult

        dret = tman.ShowDialog(Me)
        If dret = Windows.Forms.DialogResult.OK Then
            Dim taa As ListViewItem
            Dim SelectedAct(5) As String
            SelectedAct(0) = GLobals.ManDEVInfo.dname
            SelectedAct(1) = GLobals.ManDEVInfo.dtype
            SelectedAct(2) = GLobals.ManDEVInfo.ddomain
            SelectedAct(3) = GLobals.ManDEVInfo.dversion
            SelectedAct(4) = GLobals.ManDEVInfo.dipa
            SelectedAct(5) = GLobals.ManDEVInfo.dpath


            taa = New ListViewItem(SelectedAct)
            taa.ImageIndex = GLobals.ManDEVInfo.IconIndex
            ListView1.BeginUpdate()
            ' Inserting at i pushes the old item to i+1, which is then removed, so the new row
            ' keeps the original position and the item count is unchanged; BeginUpdate and
            ' EndUpdate suppress redrawing in between.
            ListView1.Items.Insert(i, taa)
            ListView1.Items.RemoveAt(i + 1)
            ListView1.EndUpdate()
        End If

    End Sub

    ''' <summary>
    ''' Randomize reseeds from the system timer, and Int(Rnd() * 7254) gives 0 to 7253. A draw of
    ''' 0.5, for example, gives DefDir &amp; "~tmp3627.tmp".
    ''' </summary>
    Private Function MakeRandomFileName() As String

        Randomize()
        Dim tfile As String = DefDir & "~tmp" & Int(Rnd() * 7254).ToString & ".tmp"
        Return tfile
    End Function
    ''' <summary>
    ''' Writes every list item, selected or not, to a temporary file as a fixed 15-field
    ''' tab-separated line. It then starts the executable in DefDir with that file's path as its
    ''' argument.
    ''' </summary>
    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        Dim i, j As Integer
        Dim ptsubkey As String
        Dim ptreg As RegistryKey
        Dim firsthalf As String
        Dim secondhalf As String
        Dim tfile As String = MakeRandomFileName()

        Dim strm As New StreamWriter(tfile)

        Dim customTTL As Integer
        Dim customttl_Out As Integer

        ptsubkey = "Software\MelreNor\Devwatch\Settings"


        ' These defaults remain when the settings key or a value is absent. If OpenSubKey returns
        ' Nothing, GetValue throws, the empty Catch swallows the error, and 30 is kept.
        customTTL = 30
        customttl_Out = 30
        ' Return a handle to the selected machine.
        ptreg = Registry.LocalMachine.OpenSubKey(ptsubkey, False)

        Try
            customTTL = ptreg.GetValue("DefaultTTL", 30)
        Catch ex As Exception

        End Try
        Try
            customttl_Out = ptreg.GetValue("DefaultTout", 30)
        Catch ex As Exception

        End Try


        If ptreg IsNot Nothing Then ptreg.Close()
        Dim tststr As String
        For j = 0 To ListView1.Items.Count - 1

            tststr = String.Empty

            tststr = ListView1.Items(j).Text & ControlChars.Tab

            ' The fields are written in order: name, "PING", "Y", TTL, timeout, two empty fields,
            ' "N", three "-", "000030", "000000", "000000" and the day string. With defaults, that
            ' gives
            ' "PC1<tab>PING<tab>Y<tab>30<tab>30<tab><tab><tab>N<tab>-<tab>-<tab>-<tab>000030<tab>000000<tab>000000<tab>MONTUEWEDTHUFRISATSUN".
            tststr = tststr & "PING" & ControlChars.Tab ' device type
            tststr = tststr & "Y" & ControlChars.Tab  ' don't check
            tststr = tststr & customTTL.ToString & ControlChars.Tab & customttl_Out.ToString & ControlChars.Tab
            tststr = tststr & ControlChars.Tab & ControlChars.Tab
            tststr = tststr & "N" & ControlChars.Tab & "-" & ControlChars.Tab & "-" & ControlChars.Tab & "-" & ControlChars.Tab ' device flags
            tststr = tststr & "000030" & ControlChars.Tab & "000000" & ControlChars.Tab & "000000" & ControlChars.Tab & "MONTUEWEDTHUFRISATSUN"


            strm.WriteLine(tststr)
        Next
        ' The file must be closed before the process starts so that it is complete when read. It
        ' is not deleted here, so it remains for the started program.
        strm.Close()

        ' Backslashes in both the program path and the argument are turned into the platform
        ' directory separator. Process.Start returns without waiting for the program.
        Dim tstart As New System.Diagnostics.ProcessStartInfo((DefDir & "DevWatchApp.exe").Replace("\"c, Path.DirectorySeparatorChar))
        tstart.WindowStyle = ProcessWindowStyle.Normal
        tstart.Arguments = tfile.Replace("\"c, Path.DirectorySeparatorChar)
        Process.Start(tstart)

    End Sub

    Private Sub TOC_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TOC_Help.Click
        Help.ShowHelp(Me, GLobals.Helpfile, HelpNavigator.TableOfContents)
    End Sub

    Private Sub index_help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles index_help.Click
        Help.ShowHelp(Me, GLobals.Helpfile, HelpNavigator.Index)
    End Sub

    ''' <summary>
    ''' Follows the same dialog pattern as the other detailed queries, under the "Installed
    ''' Programs" name; only OK shows the task list and runs InstalledApplications_Ent.
    ''' </summary>
    Private Sub doinstalledprogramsE()
        Dim i As Integer
        Dim tstr, tvers, tpath, tsource As String
        GLobals.DetailedQuery = "Installed Programs"
        Dim fdq As New frmDetailedQuery
        Dim dret As DialogResult
        dret = fdq.ShowDialog(Me)

        If dret = Windows.Forms.DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)
            InstalledApplications_Ent()
        End If


    End Sub

End Class
