' Runs the form's background network tasks: file comparison, WMI queries, terminal services
' sessions and scheduled jobs. Menu handlers show a dialog and, on OK, start a worker thread. Each
' worker copies GlobalCollection into a local queue and registers a task. It stores the task's
' search parameters, clears GlobalCollection, resets GLobalInUse, writes a refresh file and marks
' the task running. It then handles one machine at a time until the queue ends or the task is
' terminating, and marks it finished. FileCompThread1 can return before registering a task. Event
' handlers raised during the work filter rows with SearchOk against the task's stored parameters
' and append tab-separated lines to the task's log file.
#Region "Compares Files"
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports LANBRowser.GLobals
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Drawing
Imports System.Threading
Imports LANBRowser.WMIGLobals
Imports System.ComponentModel
Imports ActiveDs
Imports System.Collections
#End Region
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region

    ' One per task thread, so a compare task started later does not replace the one an earlier task
    ' still compares with.
    <ThreadStatic()> Private Shared W32FileComp As FileCompare

    ''' <summary>
    ''' Compares a listing from each queued machine and path against data prepared once by InitStuff
    ''' from TmpFileName. Each entry gets its own temp file, passed to InitRemote. CompareFiles runs
    ''' only when InitRemote returns True.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub FileCompThread1()


        ' The queue holds copies of the entries, so the machine loop can still run after
        ' GlobalCollection is cleared below.
        Dim QueueParms As New Queue()
        Dim WholeQparms As String = ""

        Dim Qparm As String
        Dim Qparm1 As String
        Dim x As Integer
        Dim tasknumber As Integer
        Dim SearchStuff1 As SearchParameters
        ' Sized from the collection count, so an empty collection gives a zero-length array rather
        ' than an error.
        Dim mmparms(GLobals.GlobalCollection.Count - 1) As String
        x = 0
        For Each Qparm In GLobals.GlobalCollection
            QueueParms.Enqueue(Qparm.ToString)
            mmparms(x) = Qparm
            x = x + 1
            ' Length is checked before appending, so the label can pass 50 characters. With 48
            ' characters and a next entry of "SERVER01", the result is 57 characters.
            If Len(WholeQparms) < 50 Then
                WholeQparms = WholeQparms & Qparm.ToString & " "
            End If
        Next
        showSubmit("File Compare")
        SearchStuff1 = GLobals.SearchStuff

        ' OtherParameters(0) holds tab-separated fields read by position: 0 primary device, 1
        ' paths, 2 mask, 3 recall flag, 5 record count, 6 compare flags. Too few fields throws
        ' here, and the catch clears GlobalCollection, releases GLobalInUse and returns before
        ' any task is created.
        Dim m As String() = SearchStuff1.OtherParameters(0).Split(vbTab)
        Dim FCS As GLobals.FileCompStruct
        Try
            FCS.PrimarySearchDev = m(0)
            FCS.DevicePaths = m(1)
            FCS.DeviceMask = m(2)
            ' Any text other than "true" in any case turns recall off and takes the record count
            ' from field 5. Val gives 0 for non-numeric text. Field 4 is never read. When recall
            ' is on, reconly and reccount keep the structure's default values.
            If m(3).ToUpper = "TRUE" Then
                FCS.recall = True
            Else
                FCS.recall = False
                FCS.reconly = False
                FCS.reccount = Val(m(5))
            End If
            Dim z As String = m(6)
            ' Field 6 is a flag string read by position: "10" compares dates only, and "01"
            ' compares sizes only. Mid returns an empty string past the end, so a one-character
            ' "1" leaves CompSize False.
            If Mid(z, 1, 1) = "1" Then
                FCS.CompDate = True
            Else
                FCS.CompDate = False
            End If
            If Mid(z, 2, 1) = "1" Then
                FCS.CompSize = True
            Else
                FCS.CompSize = False
            End If
        Catch ex As Exception
            MsgBox("Error parsing File comparison parameters")
            GlobalCollection.Clear()
            GLobalInUse = False
            Return
        End Try
        ' The task is registered only after parsing succeeds. The label is "FileCompare
        ' Information(" followed by the shortened entry list.
        tasknumber = AddtoTaskListLocal("FileCompare Information(" & WholeQparms & "..", "FileCompare")
        ' The entries are already copied to QueueParms and mmparms, so clearing here and releasing
        ' GLobalInUse lets the next request fill GlobalCollection without affecting this task.
        GlobalCollection.Clear()
        GLobals.SetTaskSearchParms(tasknumber, SearchStuff1)
        GLobalInUse = False
        If Debugging Then
            ZAddtolog("task " & CStr(tasknumber) & " started.")
        End If

        ' The refresh file receives the full entry list and the search parameters. mmparms is then
        ' dropped, because the loop reads QueueParms.
        GLobals.CreateRefreshFile(tasknumber, "FILECOMPARE", mmparms, SearchStuff1)
        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.running)
        mmparms = Nothing
        ' A new instance is created for each task thread, and the handlers are attached to that
        ' instance. Because the field is ThreadStatic, another thread's task gets its own
        ' instance.
        W32FileComp = New FileCompare
        AddHandler W32FileComp.FError, AddressOf W32FileComp_Ferror
        AddHandler W32FileComp.FoundFile2, AddressOf w32FileCOmp_FoundFile2
        Dim TmpFileName As String = GLobals.GetTempFileName()
        W32FileComp.InitStuff(tasknumber, TmpFileName, FCS)

        ' Each entry is a machine name, a tab, then a full path that ends in a file mask.
        For Each Qparm1 In QueueParms
            ' 1=machinename         2=file name(path!)
            Dim n As String() = Qparm1.Split(vbTab)
            Dim machinename As String = n(0)
            Dim paths As String = String.Empty
            ' With more than two fields, fields 1 onward are joined without the tabs. For example,
            ' "PC1<tab>C:\a<tab>b.txt" gives "C:\ab.txt".
            If n.Length > 2 Then
                For i As Integer = 1 To n.Length - 1
                    paths &= n(i)
                Next
            Else
                ' An entry with no tab has no n(1), so this line throws outside any Try.
                paths = n(1)
            End If
            Dim srchmask As String = String.Empty
            ' Splits the path at the last backslash. For "C:\data\*.log", the index is 7 and r
            ' becomes 8, so the mask is "*.log" and paths is "C:\data\". With no backslash, or one
            ' only at index 0, the path is unchanged and the mask is "*.*".
            Dim r As Integer = paths.LastIndexOf("\")
            If r > 0 Then
                r += 1
                srchmask = Mid(paths, r + 1, paths.Length)
                paths = Mid(paths, 1, r)
            Else
                srchmask = "*.*"
            End If
            GLobals.AddTaskinfo(tasknumber, "Running for " & machinename)
            Dim tempname As String = GLobals.GetTempFileName()
            If W32FileComp.InitRemote(tasknumber, tempname, FCS, machinename, paths, srchmask) Then
                W32FileComp.CompareFiles(TmpFileName, tempname, FCS.PrimarySearchDev, machinename, FCS)

            End If
            ' The per-machine temp file is deleted whether or not a comparison ran. Delete errors
            ' are ignored.
            Try
                File.Delete(tempname)
            Catch ex As Exception

            End Try
            GLobals.AddTaskinfo(tasknumber, "Finished " & machinename)
            ' Termination is checked only between machines, so the current machine always finishes
            ' first.
            If GLobals.GetTaskStatus(tasknumber) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If
        Next
        Try
            File.Delete(TmpFileName)

        Catch ex As Exception

        End Try

        ' Finished is set on both normal completion and a terminating break.
        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.finished)
        If GLobals.Debugging Then
            ZAddtolog("task " & CStr(tasknumber) & " started.")
        End If
    End Sub
    Private Sub LocUsers_Ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Sets the visibility of the create-users and create-groups items from the user's permissions.
    ''' With nothing selected in ListView1, every item is disabled except those named in the empty
    ''' Case branches. Menu text is compared in upper case with the "&amp;" accelerator included.
    ''' Those named items keep whatever Enabled state they had. A selection re-enables every item.
    ''' </summary>
    Private Sub Tools_Top_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tools_Top.Select
        If Haspermissions(ChangePerms.createUsers) = False Then
            createUsers_Tools.Visible = False
        Else
            createUsers_Tools.Visible = True
        End If
        If Haspermissions(ChangePerms.createGroups) = False Then
            createGroups_tools.Visible = False
        Else
            createGroups_tools.Visible = True
        End If

        If ListView1.SelectedItems.Count = 0 Then
            For i As Integer = 0 To Tools_Top.MenuItems.Count - 1
                Select Case Tools_Top.MenuItems(i).Text.ToUpper
                    Case "&PING", "MAP NETWORK DRIVE", "DISCONNECT NETWORK DRIVE"
                    Case "&INSERT A DEVICE", "&REMOVE"
                    Case "CREATE &USERS", "CREATE &GROUPS"
                    Case Else
                        Tools_Top.MenuItems(i).Enabled = False
                End Select
            Next
        Else
            For i As Integer = 0 To Tools_Top.MenuItems.Count - 1
                Tools_Top.MenuItems(i).Enabled = True
            Next
        End If
    End Sub
    ''' <summary>
    ''' Reading Handle throws if frm_Favorites is Nothing or already disposed. The catch then
    ''' creates and shows a fresh form. Timer1 is started on both paths.
    ''' </summary>
    Private Sub Dofavs()
        Try
            Dim hn As IntPtr = frm_Favorites.Handle
            If frm_Favorites.Visible = False Then
                frm_Favorites.Show()
                frm_Favorites.BringToFront()
            Else
                ' An already visible form is only restored from minimized; it is not brought to
                ' the front.
                If frm_Favorites.WindowState = FormWindowState.Minimized Then
                    frm_Favorites.WindowState = FormWindowState.Normal
                End If
            End If

        Catch ex As Exception
            frm_Favorites = New frmFavorits
            frm_Favorites.Show()
        End Try
        Timer1.Start()
    End Sub
    Private Sub MenuItem6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        Dofavs()
    End Sub
    ''' <summary>
    ''' On OK, WMIThread1 reads WMIGlobals.WMIQueryParameters itself. UseAuthentication is reset
    ''' before the thread starts.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click

        Dim wmiparms As String
        Dim wmiqu As New WMIQuery1
        DetailedQuery = "WMI"
        Dim reslt As DialogResult = wmiqu.ShowDialog(Me)
        If reslt = DialogResult.OK Then
            wmiparms = WMIGlobals.WMIQueryParameters
            ShowTaskList(GLobals.DetailedQuery)
            Dim trd As New Thread(AddressOf WMIThread1)
            WMIGlobals.UseAuthentication = False
            StartTimerIfNeeded()
            trd.Start()

        End If
    End Sub
    Private WithEvents WMIQ As WMIQueryClass
    ''' <summary>
    ''' Writes one WMI result row to the task log. The padding runs only when p1 has fewer than
    ''' NumberOfProps - 1 fields. With NumberOfProps 5 and three fields, entries 3 and 4 become " "
    ''' and the row is rejoined with tabs. With four fields, nothing is padded.
    ''' </summary>
    Private Sub WMIQ_Showdata1(ByVal Devname As String, ByVal NumberOfProps As Integer, ByVal tasknumber As Integer, ByVal p1 As Object, ByVal IsTitle As Boolean) Handles WMIQ.ShowData1
        Dim x As Integer

        Dim pp1 As String = CType(p1, String)
        Dim mystring As String = pp1

        Dim outputs() As String = pp1.Split(vbTab)
        Dim ub As Integer = outputs.Length - 1
        If outputs.Length < NumberOfProps - 1 Then
            ReDim Preserve outputs(NumberOfProps - 1)
            For SS As Integer = ub + 1 To NumberOfProps - 1
                outputs(SS) = " "
            Next
            mystring = String.Empty
            For x = 0 To outputs.Length - 1
                mystring &= outputs(x)
                If x < outputs.Length - 1 Then
                    mystring &= vbTab
                End If
            Next
        End If
        Dim str() As String = {Devname, mystring}

        Dim mynum As Integer = tasknumber

        ' Only data rows are filtered. The filter sees the unpadded fields with Devname in front,
        ' so "a<tab>b" is checked as {Devname, "a", "b"}. If the task has no stored parameters,
        ' the row is always written.
        If IsTitle = False Then
            Dim sp As SearchParameters
            If GetTaskSearchParms(mynum, sp) = True Then
                Dim searchvalues() As String = pp1.Split(vbTab)
                Dim searchvalues1(searchvalues.Length) As String
                searchvalues1(0) = Devname
                For y As Integer = 0 To searchvalues.Length - 1
                    searchvalues1(y + 1) = searchvalues(y)
                Next
                If Not SearchOk(sp, searchvalues1) Then
                    Exit Sub
                End If
            End If
        End If
        ' If opening the log in Append mode fails, a Create is attempted. A failure there
        ' propagates to the caller.
        Dim STR1 As Object = GetTaskLogFile(mynum)
        Dim FL As FileStream
        Try
            FL = New FileStream(STR1, FileMode.Append)
        Catch ex As Exception
            FL = New FileStream(STR1, FileMode.Create)
        End Try

        Dim wrt As New StreamWriter(FL)
        Dim mstring As String
        ' A title row skips Devname. mstring starts as Nothing, so the written line begins with a
        ' tab followed by the property row.
        If IsTitle = False Then
            mstring = str(0)
        End If
        For x = 1 To str.Length - 1
            mstring = mstring & vbTab & str(x)
        Next
        wrt.WriteLine(mstring)
        wrt.Close()
    End Sub

    ''' <summary>
    ''' A Devname of "-" marks a row of property names. That row is written without the SearchOk
    ''' filter and without a device column. Other rows get Devname prepended and are filtered. As in
    ''' WMIQ_Showdata1, IsTitle True drops str(0) and starts the line with a tab.
    ''' </summary>
    Private Sub WMIQOLD_Showdata1(ByVal Devname As String, ByVal NumberOfProps As Integer, ByVal tasknumber As Integer, ByVal p1 As Object, ByVal IsTitle As Boolean)
        Dim pp1 As String = CType(p1, String)
        Dim outputs() As String = pp1.Split(vbTab)
        Dim IsWMINAmes As Boolean = False

        Dim str() As String
        If outputs Is Nothing Then
            Dim parts() As String = {Devname, pp1}
            ReDim str(parts.Length - 1)
            str = parts
        Else
            If Devname = "-" Then
                Dim parts(outputs.Length - 1) As String
                IsWMINAmes = True
                For x As Integer = 0 To outputs.Length - 1
                    parts(x) = outputs(x)
                Next
                ReDim str(parts.Length - 1)
                str = parts
            Else
                Dim parts(outputs.Length) As String
                parts(0) = Devname
                For x As Integer = 0 To outputs.Length - 1
                    parts(x + 1) = outputs(x)
                Next
                ReDim str(parts.Length - 1)
                str = parts
            End If
        End If

        Dim mynum As Integer = tasknumber

        If IsWMINAmes = False Then
            Dim sp As SearchParameters
            If GetTaskSearchParms(mynum, sp) = True Then
                If Not SearchOk(sp, str) Then
                    Exit Sub
                End If
            End If
        End If
        Dim STR1 As Object = GetTaskLogFile(mynum)
        Dim FL As FileStream
        Try
            FL = New FileStream(STR1, FileMode.Append)
        Catch ex As Exception
            FL = New FileStream(STR1, FileMode.Create)
        End Try

        Dim wrt As New StreamWriter(FL)
        Dim mstring As String
        If IsTitle = False Then
            mstring = str(0)
        End If
        For x As Integer = 1 To str.Length - 1
            mstring = mstring & vbTab & str(x)
        Next
        wrt.WriteLine(mstring)
        wrt.Close()
    End Sub

    ''' <summary>
    ''' Takes the query text from WMIQueryParameters and empties it, so the next dialog starts
    ''' blank. The text is split on ";" into OtherParameters for the refresh file, while the whole
    ''' string goes to each DOWMIQuery call.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub WMIThread1()
        Dim Qparm As String
        Dim Qparm1 As String
        Dim x As Integer
        Dim tasknumber As Integer
        Dim SearchStuff As SearchParameters
        Dim line As String = WMIQueryParameters
        WMIQueryParameters = String.Empty
        Dim WholeQparms As String = ""
        Dim mmparms(GLobals.GlobalCollection.Count - 1) As String
        Dim idx As Integer = 0
        Dim QueueParms As New Queue
        For Each Qparm In GLobalCollection
            QueueParms.Enqueue(Qparm.ToString)
            mmparms(idx) = Qparm
            idx += 1
            If Len(WholeQparms) < 50 Then
                WholeQparms = WholeQparms & Qparm.ToString & " "
            End If

        Next
        tasknumber = AddtoTaskListLocal("WMI Query(" & WholeQparms & "..", "WMIQuery")
        GlobalCollection.Clear()

        SearchStuff = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(tasknumber, SearchStuff)
        GLobalInUse = False
        If Debugging Then
            ZAddtolog("task " & CStr(tasknumber) & " started.")
        End If
        Dim seperators() As Char = ";"
        Dim st() As String = line.Split(seperators)
        ReDim SearchStuff.OtherParameters(st.Length - 1)
        For x = 0 To st.Length - 1
            SearchStuff.OtherParameters(x) = st(x)
        Next
        GLobals.CreateRefreshFile(tasknumber, "WMIQUERY", mmparms, SearchStuff)
        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.running)

        mmparms = Nothing
        ' Rows from this instance reach WMIQ_Showdata1 through its ShowData1 event. The field is
        ' shared by the whole form, not per thread.
        WMIQ = New WMIQueryClass

        ' Counter is True only for the first machine's DOWMIQuery call and False for every later
        ' one.
        Dim Counter As Boolean = True

        For Each Qparm1 In QueueParms

            Dim Machn As String = Qparm1
            AddTaskinfo(tasknumber, "Running for " & Machn)
            WMIQ.DOWMIQuery(Machn, tasknumber, line, Counter)
            Counter = False
            AddTaskinfo(tasknumber, "Finished " & Machn)

            If GetTaskStatus(tasknumber) = TaskStatuses.terminating Then
                Exit For
            End If
        Next
        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.finished)
        If Debugging Then
            ZAddtolog("task " & CStr(tasknumber) & " started.")
        End If
    End Sub

    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private WithEvents WTS_UserInfo As WTS
    Private Sub Users_Enterprise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub term_serv_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    
    ''' <summary>
    ''' Builds an eight-column session row, drops it if SearchOk rejects it for the task, and
    ''' otherwise appends it tab-joined to the task log.
    ''' </summary>
    Private Sub wts_userinfo_showdata(ByVal SourceMachine As String, ByVal host As String, ByVal Sessid As String, ByVal state As String, ByVal user As String, ByVal domain As String, ByVal c As String, ByVal d As String, ByVal MyNumber As Integer) Handles WTS_UserInfo.showdata
        Dim SearchStuff As SearchParameters
        Dim value1() As String = {SourceMachine, host, Sessid, state, user, domain, c, d}
        If GetTaskSearchParms(MyNumber, SearchStuff) = True Then
            If Not SearchOk(SearchStuff, value1) Then
                Exit Sub
            End If
        End If
        Dim STR1 As Object = GetTaskLogFile(MyNumber)
        Dim FL As FileStream
        Try
            FL = New FileStream(STR1, FileMode.Append)
        Catch ex As Exception
            FL = New FileStream(STR1, FileMode.Create)
        End Try

        Dim wrt As New StreamWriter(FL)
        Dim mstring As String

        mstring = value1(0)
        For x As Integer = 1 To value1.Length - 1
            mstring = mstring & vbTab & value1(x)
        Next
        wrt.WriteLine(mstring)
        wrt.Close()
    End Sub
    ''' <summary>
    ''' For each session that a WTSClass reports, a new WTS is created and asked for details. The
    ''' arguments go in the order source machine, state, machine, session. The resulting showdata
    ''' events are handled by wts_userinfo_showdata.
    ''' </summary>
    Private Sub wtts_ShowData(ByVal SourceMachine As String, ByVal Sessid As String, ByVal Machine As String, ByVal State As String, ByVal Mynumber As Integer) Handles wtts.ShowData
        Dim value1() As String = {SourceMachine, Sessid, Machine, State}
        WTS_UserInfo = New WTS
        WTS_UserInfo.EnumerateWTSSessionInfo(SourceMachine, State, Machine, Sessid, Mynumber)

    End Sub
    Private Sub wtts_ShowData2(ByVal SourceMachine As String, ByVal Sessid1 As String, ByVal Machine As String, ByVal Processid As String, ByVal userid As String, ByVal MyNumber As Integer)
        Dim Sessid As Integer
        Dim value1() As String = {Sessid1, Machine, Processid, userid}
        Dim srchString As String = Val(Sessid1)
        WTS_UserInfo = New WTS

    End Sub
    Private WithEvents servs As WTS
    Private WithEvents wtts As WTSClass
    ''' <summary>
    ''' Each server name reported by EnumerateServers gets a new WTSClass that lists its sessions.
    ''' That instance's ShowData events go to wtts_ShowData.
    ''' </summary>
    Private Sub servs_showservs(ByVal name As String, ByVal MyNumber As Integer) Handles servs.showservs
        wtts = New WTSClass
        wtts.GetWTSSessions2(name, MyNumber)
    End Sub
    ''' <summary>
    ''' Lists sessions directly on each queued machine through WTSClass, without first enumerating
    ''' servers. The task type is "TERMINALSERVICESD".
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub TermServThread2()
        Dim WholeQparms As String = ""
        Dim QueueParms As New Queue
        Dim Qparm As String
        Dim Qparm1 As String
        Dim x As Integer
        Dim tasknumber As Integer
        Dim SearchStuff As SearchParameters
        Dim termservdparms(GLobals.GlobalCollection.Count - 1) As String
        x = 0
        For Each Qparm In GLobals.GlobalCollection
            QueueParms.Enqueue(Qparm.ToString)
            termservdparms(x) = Qparm
            x = x + 1
            If Len(WholeQparms) < 50 Then
                WholeQparms = WholeQparms & Qparm.ToString & " "
            End If
        Next
        tasknumber = AddtoTaskListLocal("TERMINALSERVICES(" & WholeQparms & "..", "TERMINALSERVICESD")

        GlobalCollection.Clear()
        SearchStuff = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(tasknumber, SearchStuff)

        GLobalInUse = False
        If Debugging Then
            ZAddtolog("task " & CStr(tasknumber) & " started.")
        End If

        GLobals.CreateRefreshFile(tasknumber, "TERMINALSERVICESD", _
         termservdparms, SearchStuff)
        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.running)
        termservdparms = Nothing
        For Each Qparm1 In QueueParms
            Dim Machn As String = Qparm1
            GLobals.AddTaskinfo(tasknumber, "Starting for " & Machn)

            wtts = New WTSClass
            wtts.GetWTSSessions2(Machn, tasknumber)
            GLobals.AddTaskinfo(tasknumber, "Finished " & Machn)

            If GLobals.GetTaskStatus(tasknumber) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If
        Next
        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.finished)
        If Debugging Then
            ZAddtolog("task " & CStr(tasknumber) & " started.")
        End If
    End Sub
    ''' <summary>
    ''' Passes each queued name to WTS.EnumerateServers. Results flow back through servs_showservs,
    ''' then wtts_ShowData, then wts_userinfo_showdata.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub TermServThread1()
        Dim WholeQparms As String = ""
        Dim QueueParms As New Queue
        Dim Qparm As String
        Dim Qparm1 As String
        Dim x As Integer
        Dim tasknumber As Integer
        Dim SearchStuff As SearchParameters
        Dim termservdparms(GLobals.GlobalCollection.Count - 1) As String
        x = 0
        For Each Qparm In GLobals.GlobalCollection
            QueueParms.Enqueue(Qparm.ToString)
            termservdparms(x) = Qparm
            x = x + 1
            If Len(WholeQparms) < 50 Then
                WholeQparms = WholeQparms & Qparm.ToString & " "
            End If
        Next
        tasknumber = AddtoTaskListLocal("TERMINALSERVICES(" & WholeQparms & "..", "TERMINALSERVICES")

        GlobalCollection.Clear()
        SearchStuff = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(tasknumber, SearchStuff)

        GLobalInUse = False
        If Debugging Then
            ZAddtolog("task " & CStr(tasknumber) & " started.")
        End If

        GLobals.CreateRefreshFile(tasknumber, "TERMINALSERVICES", _
         termservdparms, SearchStuff)
        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.running)
        termservdparms = Nothing
        For Each Qparm1 In QueueParms
            Dim Machn As String = Qparm1
            GLobals.AddTaskinfo(tasknumber, "Starting for " & Machn)
            servs = New WTS
            servs.EnumerateServers(Machn, tasknumber)
            GLobals.AddTaskinfo(tasknumber, "Finished " & Machn)
            If GLobals.GetTaskStatus(tasknumber) = GLobals.TaskStatuses.terminating Then
                Exit For
            End If
        Next
        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.finished)
        If Debugging Then
            ZAddtolog("task " & CStr(tasknumber) & " started.")
        End If
    End Sub
    Private Sub RunCopy()


    End Sub

    ''' <summary>
    ''' On OK, shows the task list and starts ScheduleJobsThread1 with authentication reset.
    ''' </summary>
    Private Sub Schedule_Job()
        DetailedQuery = "Scheduled Jobs"
        Dim schedd As New frmScheduleTask
        Dim x As DialogResult = schedd.ShowDialog
        If x = DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)
            WMIGlobals.UseAuthentication = False
            Dim thrd As New Thread(AddressOf ScheduleJobsThread1)
            StartTimerIfNeeded()
            thrd.Start()
        End If
    End Sub
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Schedule_Job()
    End Sub
    ''' <summary>
    ''' Appends the output line exactly as given, with no search filtering and no added columns.
    ''' </summary>
    Private Sub atjobs_s_ShowDatab(ByVal output As String, ByVal tasknumber As Integer) Handles atjobs_S.ShowDatab
        Dim sdf As Object = GetTaskLogFile(tasknumber)
        Dim fl As FileStream
        Try
            fl = New FileStream(sdf, FileMode.Append)
        Catch ex As Exception
            fl = New FileStream(sdf, FileMode.Create)
        End Try
        Dim wrt As New StreamWriter(fl)
        wrt.WriteLine(output)
        wrt.Close()
    End Sub

End Class
