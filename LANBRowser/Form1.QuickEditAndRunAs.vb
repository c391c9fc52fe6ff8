' Menu handlers on the main form: they bring tool windows forward, run quick account edits typed
' as PREFIX\name, start file-copy jobs and an AD query as numbered tasks, and look up stored
' credentials for impersonation. GlobalCollection is the shared hand-off. GetGlobalSelections,
' frmNewCopy or a refresh file fill it, and ADQThread1, SubmitCopyJob and connectas_tools_Click
' drain it and clear it. The task number returned by AddtoTaskListLocal ties together a task's
' status, info lines, search parameters and log file. Copy jobs run on their own threads, and
' their MCOPY events update the task and append to its log.
Imports System.ServiceProcess
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private WithEvents Fcopy As frmNewCopy
    Private WithEvents ADQ As ADQueryClass

    ''' <summary>
    ''' Reading frmen.Handle throws if frmen is Nothing or has been disposed by closing it, so the
    ''' Catch branch is what rebuilds and shows a fresh window.
    ''' </summary>
    Private Sub viewentries_devwatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewentries_devwatch.Click
        Try
            Dim nhwnd As IntPtr
            nhwnd = frmen.Handle
            ' A hidden window is shown and raised. A visible but minimized one is restored. A
            ' visible, normal window is left alone.
            If frmen.Visible = False Then
                frmen.Show()
                frmen.BringToFront()
            Else
                If frmen.WindowState = FormWindowState.Minimized Then
                    frmen.WindowState = FormWindowState.Normal
                End If

            End If

        Catch ex As Exception
            frmen = New frmDWEntries()
            frmen.Show()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same probe-then-recreate pattern as the entries window, applied to frmlog.
    ''' </summary>
    Private Sub Log_devwatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Log_devwatch.Click
        Try
            Dim nhwnd As IntPtr
            nhwnd = frmlog.Handle
            If frmlog.Visible = False Then
                frmlog.Show()
                frmlog.BringToFront()
            Else
                If frmlog.WindowState = FormWindowState.Minimized Then
                    frmlog.WindowState = FormWindowState.Normal
                End If

            End If

        Catch ex As Exception
            frmlog = New frmdwLog()
            frmlog.Show()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the domain configuration dialog modally, and any exception is swallowed without a
    ''' message.
    ''' </summary>
    Private Sub newDomains_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles newDomains.Click
        Try
            Dim f As frmDomainCfg2
            f = New frmDomainCfg2
            f.ShowDialog()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns the ImpersonAte result for the first Mydomains.ini line whose DEVICE matches
    ''' DomNAME, ignoring case. Returns False if the file is missing or no line matches. After a
    ''' read error it shows and logs the message and returns the Boolean default, False.
    ''' </summary>
    Private Function RunAs2(ByVal DomNAME As String) As Boolean
        Dim i, j As Integer
        Dim pt As String
        Dim MYLogin As String
        Dim mydirect As String
        Dim mypasswd As String
        Dim sline As String
        Dim DName As String
        Dim outstr As String
        Dim k As Integer
        i = 0
        ' DefDir is joined without a separator, so it has to end with one for the path to be
        ' right.
        mydirect = GLobals.DefDir & "Mydomains.ini"
        Dim strm As System.IO.StreamReader = Nothing
        Try
            If System.IO.File.Exists(mydirect) = False Then
                Return False
            End If
            strm = New System.IO.StreamReader(mydirect)
            sline = strm.ReadLine
            Dim SA() As String
            Dim d As String
            Dim uName As String
            Dim p As String
            Dim n As String
            Dim sa1 As String
            Dim j1 As Integer
            Dim scmp As String

            While sline Is Nothing = False

                ' Each line holds tab-separated KEY=value fields in any order, for example
                ' "DEVICE=SRV1<TAB>NAME=admin<TAB>DOMAIN=CORP<TAB>PASS=pw". Unknown keys are
                ' ignored.
                SA = sline.Split(Chr(9))
                ' The fields are reset per line so values from an earlier line cannot carry into a
                ' line that lacks them. This also means that if DomNAME is empty, a line with no
                ' DEVICE field matches.
                d = String.Empty
                uName = String.Empty
                p = String.Empty
                n = String.Empty
                For j = 0 To SA.Length - 1
                    ' A field with no "=" (a blank line included) gives j1 = 0 and an empty key,
                    ' so it is skipped.
                    j1 = InStr((SA(j)).ToUpper, "=")
                    ' The key is the text before the first "=". Math.Max keeps the length at zero
                    ' or more. For "NAME=admin", j1 = 5 and the key is Mid(...,1,4) = "NAME".
                    sa1 = Mid(SA(j), 1, Math.Max(j1 - 1, 0))
                    scmp = sa1.ToUpper
                    Select Case scmp
                        Case "DEVICE"
                            ' Mid from j1 + 1, with the whole field's length, returns the rest of
                            ' the field, so a value may itself contain "=". For "NAME=admin" the
                            ' result is "admin".
                            d = Mid(SA(j), j1 + 1, SA(j).Length)
                        Case "NAME"
                            n = Mid(SA(j), j1 + 1, SA(j).Length)
                        Case "DOMAIN"
                            ' The DOMAIN value goes into uName, which ImpersonAte receives as its
                            ' domain argument.
                            uName = Mid(SA(j), j1 + 1, SA(j).Length)
                        Case "PASS"
                            p = Mid(SA(j), j1 + 1, SA(j).Length)
                    End Select
                Next

                ' The reader is closed before impersonating, and the first match ends the search.
                If d.ToUpper = DomNAME.ToUpper Then
                    strm.Close()
                    Return ImpersonAte(n, uName, p)
                End If
                sline = strm.ReadLine

            End While
            strm.Close()
            Return False
        Catch ex As Exception
            If strm IsNot Nothing Then strm.Close()
            MsgBox("An error occurred reading MyTools.ini.  " & ex.Message)
            GLobals.ZAddtolog("An error occurred reading MyTools.ini.  " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Parses the same format as RunAs2, but reads MyLogins.ini and matches DEVICE against
    ''' DEVICENAME, ignoring case.
    ''' </summary>
    Private Function RunAs(ByVal DEVICENAME As String) As Boolean
        Dim i, j As Integer
        Dim pt As String
        Dim MYLogin As String
        Dim mydirect As String
        Dim mypasswd As String
        Dim sline As String
        Dim DName As String
        Dim outstr As String
        Dim k As Integer
        i = 0
        mydirect = GLobals.DefDir & "MyLogins.ini"
        Dim strm As System.IO.StreamReader = Nothing
        Try
            If System.IO.File.Exists(mydirect) = False Then
                Return False
            End If
            strm = New System.IO.StreamReader(mydirect)
            sline = strm.ReadLine
            Dim SA() As String
            Dim d As String
            Dim uName As String
            Dim p As String
            Dim n As String
            Dim sa1 As String
            Dim j1 As Integer
            Dim scmp As String

            While sline Is Nothing = False

                SA = sline.Split(Chr(9))
                d = String.Empty
                uName = String.Empty
                p = String.Empty
                n = String.Empty
                For j = 0 To SA.Length - 1
                    j1 = InStr((SA(j)).ToUpper, "=")
                    sa1 = Mid(SA(j), 1, Math.Max(j1 - 1, 0))
                    scmp = sa1.ToUpper
                    Select Case scmp
                        Case "DEVICE"
                            d = Mid(SA(j), j1 + 1, SA(j).Length)
                        Case "NAME"
                            n = Mid(SA(j), j1 + 1, SA(j).Length)
                        Case "DOMAIN"
                            uName = Mid(SA(j), j1 + 1, SA(j).Length)
                        Case "PASS"
                            p = Mid(SA(j), j1 + 1, SA(j).Length)
                    End Select
                Next

                If d.ToUpper = DEVICENAME.ToUpper Then
                    strm.Close()
                    Return ImpersonAte(n, uName, p)
                End If
                sline = strm.ReadLine

            End While
            strm.Close()
            Return False
        Catch ex As Exception
            If strm IsNot Nothing Then strm.Close()
            MsgBox("An error occurred reading MyTools.ini.  " & ex.Message)
            GLobals.ZAddtolog("An error occurred reading MyTools.ini.  " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Ends impersonation through undoImpersonation.
    ''' </summary>
    Private Function UnImpersonate() As Boolean
        undoImpersonation()
    End Function
    ''' <summary>
    ''' Passes user name, domain and password to ImpersonateUser and returns its Boolean result
    ''' unchanged.
    ''' </summary>
    Private Function ImpersonAte(ByVal SecurityContext As String, ByVal SecurityContextDomain As String, ByVal SecurityCOntextPassword As String) As Boolean
        Dim RetVal As Boolean
        RetVal = ImpersonateUser(SecurityContext, SecurityContextDomain, SecurityCOntextPassword)
        If RetVal = True Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub UnRunas()
        undoImpersonation()
    End Sub

    Private Sub Form1_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs)

    End Sub

    ''' <summary>
    ''' Cancelling the InputBox returns an empty string, which the length check stops.
    ''' </summary>
    Private Sub QuickEditUser_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles user_qedit.Click
        Dim inputresults As String
        inputresults = InputBox("Enter the username in the form MACHINE\username or DOMAIN\Username", "Quick Edit")
        If inputresults Is Nothing Then
            Exit Sub
        End If
        If inputresults.Length = 0 Then Exit Sub
        Dim SA() As String
        Try
            Dim ii As Integer
            ' InStr returns 0 when the input has no backslash, so the prefix\name form is enforced
            ' before splitting.
            ii = InStr(inputresults, "\")
            If ii = 0 Then
                MsgBox("Please enter in the format DEVICE\username or DOMAIN\Username")
                Exit Sub
            End If
            ' Splits on Chr(92), the backslash. Only the first two parts are used, so "PC1\bob"
            ' gives SA(0) = "PC1" and SA(1) = "bob".
            SA = inputresults.Split(Chr(92))

            ' IsITAdomain on the prefix picks the path. A machine gets the local form "PC1/bob" in
            ' LoUserToModify, and the global is cleared once LoUsermain returns.
            If IsITAdomain(SA(0)) = False Then
                GLobals.LoUserToModify = SA(0) & "/" & SA(1)
                LoUserMod.LoUsermain(GLobals.LoUserToModify)
                GLobals.LoUserToModify = String.Empty

            Else
                ' A domain account is resolved from the whole input. A result that is Nothing or
                ' empty means not found.
                GLobals.DMUserToModify = GetLDAPPath(inputresults)
                If GLobals.DMUserToModify Is Nothing Then
                    MsgBox("Unable to locate " & inputresults)
                    Exit Sub
                End If
                If GLobals.DMUserToModify.Length = 0 Then
                    MsgBox("Unable to locate " & inputresults)
                    Exit Sub
                End If
                ' DomUsermain takes the path from the global, and the global is emptied afterwards
                ' so a later edit does not reuse it.
                DomUserMod.DomUsermain(GLobals.DMUserToModify)
                GLobals.DMUserToModify = ""
            End If
        Catch ex As Exception
            MsgBox("Error : " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The debugger steps over this routine. It snapshots the selected devices and query
    ''' parameters, registers a task, then queries each device in turn.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub ADQThread1()
        Dim ADQuaryNames As New Queue
        Dim keepchmod As String

        Dim adqtstr As String
        Dim Current As Boolean

        Dim hi As Integer
        Dim modsis As String
        Dim DeviceList As String
        Dim device, Dev As String
        Dim cDevice As String
        Dim jcnt, taskNumber, i, tasknum As Integer
        Dim tsearch As GLobals.SearchParameters

        ' The parameters are copied and then cleared, so the next query starts without this one's
        ' settings.
        keepchmod = ADQGlobals.ADQUERYPARAMETERS
        ADQGlobals.ADQUERYPARAMETERS = String.Empty
        DeviceList = ""

        ' The array is sized from the collection count. An empty collection gives Dim marray(-1),
        ' a zero-length array.
        Dim marray(GlobalCollection.Count - 1) As String
        jcnt = 0

        For Each Dev In GlobalCollection

            ADQuaryNames.Enqueue(Dev.ToString)

            marray(jcnt) = Dev
            jcnt = jcnt + 1

            ' Names are added to the task title while the list is under 50 characters, so the name
            ' that crosses that limit is still included. Names "AAAAA…" of 30 characters each give
            ' two names in the title.
            If Len(DeviceList) < 50 Then
                DeviceList = DeviceList & Dev.ToString & " "

            End If
        Next
        ' The returned task number keys the search parameters, status, info lines and the refresh
        ' file for this run.
        taskNumber = AddtoTaskListLocal("AD Query(" & DeviceList & "..", "ADQuery")

        ' The collection is emptied only after every name is in the queue and the array.
        ' GlobalInUse is released next, so other commands can refill it while this query runs.
        GlobalCollection.Clear()
        tsearch = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(taskNumber, tsearch)


        GlobalInUse = False


        If Debugging = True Then
            ZAddtolog("task " & taskNumber & " started.")
        End If

        ' The refresh file records the devices and the search so the task can be rerun later.
        CreateRefreshFile(taskNumber, "ADQUERY", marray, tsearch)


        GLobals.SetTaskStatus(taskNumber, TaskStatuses.running)
        marray = Nothing
        ADQ = New ADQueryClass
        ' Current is True only for the first DOADQuery call and False for every later device.
        Current = True
        For Each device In ADQuaryNames

            cDevice = device
            AddTaskinfo(taskNumber, "Running for " & cDevice)

            ADQ.DOADQuery(cDevice, taskNumber, keepchmod, Current)

            Current = False
            AddTaskinfo(taskNumber, "Finished " & cDevice)
            ' Termination is checked after each device, so a device already in progress finishes.
            ' The task is then marked finished as usual.
            If GLobals.GetTaskStatus(taskNumber) = GLobals.TaskStatuses.terminating Then Exit For
        Next

        GLobals.SetTaskStatus(taskNumber, TaskStatuses.finished)

        If Debugging = True Then
            GLobals.ZAddtolog("task " & taskNumber & " started.")
        End If
    End Sub

    ''' <summary>
    ''' Handles each ShowData1 event by appending one tab-separated row to the task's log file. A
    ''' title row leaves the device column empty: Devname "PC1" with p1 "Size" writes
    ''' "PC1&lt;TAB&gt;Size", or "&lt;TAB&gt;Size" if it is a title.
    ''' </summary>
    Private Sub ADQ_Showdata1(ByVal Devname As String, ByVal NumberOfProps As Integer, ByVal tasknumber As Integer, ByVal p1 As Object, ByVal IsTitle As Boolean) Handles ADQ.ShowData1

        Dim adq As String
        Dim Datavalues() As String
        ReDim Datavalues(1)
        Datavalues(0) = Devname
        Datavalues(1) = CStr(p1)


        Dim tf As String
        tf = GLobals.GetTaskLogFile(tasknumber)
        Dim FS As IO.FileStream
        Dim strmo As IO.StreamWriter
        Dim ex As Exception
        Try
            ' FileMode.Append already creates a missing file, and Create is tried only if Append
            ' throws.
            FS = New IO.FileStream(tf, IO.FileMode.Append)
        Catch ex
            FS = New IO.FileStream(tf, IO.FileMode.Create)
        End Try
        strmo = New System.IO.StreamWriter(FS)


        If IsTitle Then
            adq = String.Empty
        Else
            adq = Datavalues(0)
        End If
        Dim ic As Integer
        ' Column 0 is set above, so the loop starts at 1 and, with a two-element array, appends
        ' only p1.
        For ic = 1 To Datavalues.Length - 1
            adq = adq & vbTab & Datavalues(ic)

        Next

        strmo.WriteLine(adq)

        ' Closing the writer flushes it and closes FS, releasing the file for the next event.
        strmo.Close()

    End Sub

    ''' <summary>
    ''' Starts a copy task from GlobalCollection, whose entries are "source TAB device" pairs as
    ''' frmNewCopy or a task's refresh file leave them. They are written to a W32FileCopy job file,
    ''' each source copied to the same path on its device: a file over an existing one, a folder
    ''' (source ending in "\") created there. MCOPY runs the job on its own thread.
    ''' </summary>
    Private Sub SubmitCopyJob()
        ' GetTempFileName creates a unique empty file, which the StreamWriter then overwrites.
        Dim jobfile As String = IO.Path.GetTempFileName()
        Dim sw As New IO.StreamWriter(jobfile)
        ' Dequeuing until empty leaves GlobalCollection empty for the next command.
        Do While GLobals.GlobalCollection.Count > 0
            Dim f() As String = CStr(GLobals.GlobalCollection.Dequeue()).Split(Chr(9))
            ' Entries without both a source and a device are dropped.
            If f.Length >= 2 Then
                If f(0).EndsWith("\") Then
                    ' For a folder, the fourth and fifth columns are "-" then "Yes", and a file
                    ' gets them in the reverse order. "C:\Tools\<TAB>PC1" becomes
                    ' "FILE=C:\Tools\<TAB>PC1<TAB>C:\Tools\<TAB>-<TAB>Yes<TAB><TAB>".
                    sw.WriteLine("FILE=" & f(0) & vbTab & f(1) & vbTab & f(0) & vbTab & "-" & vbTab & "Yes" & vbTab & vbTab)
                Else
                    sw.WriteLine("FILE=" & f(0) & vbTab & f(1) & vbTab & f(0) & vbTab & "Yes" & vbTab & "-" & vbTab & vbTab)
                End If
            End If
        Loop
        ' The job file is closed before the thread starts, so CopyFiles reads a complete file.
        sw.Close()
        Dim taskid As Integer = AddtoTaskListLocal("Copy Files", "FILECOPY")
        ' Assigning MCOPY moves the Handles MCOPY event handlers below onto the new instance.
        MCOPY = New W32FileCopy
        ' The lambda captures jobfile and taskid, so the thread works on this job even if MCOPY is
        ' replaced later.
        Dim copythread As New System.Threading.Thread(Sub() MCOPY.CopyFiles(jobfile, taskid))
        copythread.Start()
    End Sub

    ''' <summary>
    ''' frmNewCopy's Start: the job file it saved goes to MCOPY on its own thread, as a new task.
    ''' </summary>
    Private Sub Fcopy_StartCopy(ByVal Fname As String) Handles Fcopy.StartCopy
        ' Registers a new task for the job file frmNewCopy saved and runs it on a new thread, the
        ' same way SubmitCopyJob does.
        Dim taskid As Integer = AddtoTaskListLocal("Copy Files", "FILECOPY")
        MCOPY = New W32FileCopy
        Dim copythread As New System.Threading.Thread(Sub() MCOPY.CopyFiles(Fname, taskid))
        copythread.Start()
    End Sub

    ''' <summary>
    ''' Raised from the copy thread, this stores the reported status code for the task.
    ''' </summary>
    Private Sub Mcopy_threadStatus(ByVal s As Integer, ByVal taskid As Integer) Handles MCOPY.threadStatus
        GLobals.SetTaskStatus(taskid, s)
    End Sub

    ''' <summary>
    ''' Each status message goes both to the task's info and, with a timestamp, to the end of its
    ''' log file.
    ''' </summary>
    Private Sub Mcopy_Statusmsg(ByVal s As String, ByVal taskid As Integer) Handles MCOPY.Statusmsg
        GLobals.AddTaskinfo(taskid, s)

        Dim FS As IO.FileStream
        Dim strmo As IO.StreamWriter
        Dim ex As Exception
        Dim tf As String
        tf = GLobals.GetTaskLogFile(taskid)
        Try
            FS = New IO.FileStream(tf, IO.FileMode.Append)
        Catch ex
            FS = New IO.FileStream(tf, IO.FileMode.Create)
        End Try
        strmo = New System.IO.StreamWriter(FS)

        ' Each line is the current time, a space and the message, for example "<time> Copied
        ' file".
        strmo.WriteLine(DateTime.Now.ToString & " " & s)
        strmo.Close()
    End Sub
    Private Sub docopyfiles()
        GLobals.DetailedQuery = "Copy Files"

        ' The dialog is opened through the WithEvents field Fcopy, so its StartCopy event reaches
        ' Fcopy_StartCopy.
        Fcopy = New frmNewCopy
        Fcopy.ShowDialog()

    End Sub

    Private Sub copyfiles_fileserv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles copyfiles_fileserv.Click
        docopyfiles()
    End Sub

    Private Sub DoOpenfiles()
        GLobals.DetailedQuery = "Open Files"
        ' With exactly one row selected, that selection is used directly and the query dialog is
        ' skipped.
        If ListView1.SelectedItems.Count = 1 Then
            GetGlobalSelections(GLobals.DetailedQuery)
            OpenFile_Ent()
            Exit Sub
        End If

        GLobals.DetailedQuery = "Open Files"
        Dim sh As New frmDetailedQuery
        Dim sdres As System.Windows.Forms.DialogResult
        sdres = sh.ShowDialog(Me)

        ' Any result other than OK cancels, and no task list is shown.
        If sdres <> DialogResult.OK Then Exit Sub
        ShowTaskList(GLobals.DetailedQuery)

        OpenFile_Ent()

    End Sub

    Private Sub openfiles_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles openfiles_tools.Click

        DoOpenfiles()

    End Sub

    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Uses the same probe-then-recreate pattern for the chlogview window.
    ''' </summary>
    Private Sub MenuItem16_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        Try
            Dim nhwnd As IntPtr
            nhwnd = chlogview.Handle
            If chlogview.Visible = False Then
                chlogview.Show()
                chlogview.BringToFront()
            Else
                If chlogview.WindowState = FormWindowState.Minimized Then
                    chlogview.WindowState = FormWindowState.Normal
                End If

            End If

        Catch ex As Exception
            chlogview = New frmchLog()
            chlogview.Show()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the update check modally, owned by this form.
    ''' </summary>
    Private Sub checkupdates_help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkupdates_help.Click
        Dim f As New frmchkUpdates
        f.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Splits the input the same way as user quick edit. The group dialogs read the name and
    ''' machine or domain from the globals set here, so those globals must be set before ShowDialog.
    ''' </summary>
    Private Sub QuickEditGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Group_Qedit.Click
        Dim inputresults As String
        inputresults = InputBox("Enter the Group name in the form MACHINE\groupname or DOMAIN\Groupname", "Quick Edit")
        If inputresults Is Nothing Then
            Exit Sub
        End If
        If inputresults.Length = 0 Then Exit Sub

        Dim SA() As String
        Try
            Dim ii As Integer
            ii = InStr(inputresults, "\")
            If ii = 0 Then
                MsgBox("Please enter in the format DEVICE\Groupname or DOMAIN\Groupname")
                Exit Sub
            End If
            SA = inputresults.Split(Chr(92))

            If IsITAdomain(SA(0)) = False Then

                GLobals.LoGroupStruct.GrName = SA(1)
                GLobals.LoGroupStruct.grDevice = SA(0)

                Dim lgr As New loGroups
                Dim dres As DialogResult
                dres = lgr.ShowDialog(Me)

                If dres = DialogResult.Cancel Then Exit Sub

            Else

                GLobals.mDomainGroup.GroupName = SA(1)
                GLobals.mDomainGroup.Domain = SA(0)
                Dim dme As New frmDMGroups
                Dim sdres As System.Windows.Forms.DialogResult
                sdres = dme.ShowDialog()

                If sdres = DialogResult.Cancel Then Exit Sub

            End If
        Catch ex As Exception
            MsgBox("Error : " & ex.Message)
        End Try

    End Sub
    Private Sub enable_qedit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles enable_qedit.Click
        Dim inputresults As String
        inputresults = InputBox("Enter the username in the form MACHINE\username or DOMAIN\Username", "Quick Edit")

        If inputresults Is Nothing Then
            Exit Sub
        End If
        If inputresults.Length = 0 Then Exit Sub

        Dim SA() As String
        Try
            Dim ii As Integer
            ii = InStr(inputresults, "\")
            If ii = 0 Then
                MsgBox("Please enter in the format DEVICE\username or DOMAIN\Username")
                Exit Sub
            End If
            SA = inputresults.Split(Chr(92))

            If IsITAdomain(SA(0)) = False Then
                MsgBox(EnableLocalUser("WinNT://" & SA(0) & "/" & SA(1)))

            Else
                Dim sdomain As String
                sdomain = GetLDAPPath(inputresults)
                If sdomain Is Nothing Then
                    MsgBox("Unable to locate " & inputresults)
                    Exit Sub
                End If
                If sdomain.Length = 0 Then
                    MsgBox("Unable to locate " & inputresults)
                    Exit Sub
                End If
                MsgBox(EnableDomainUser("LDAP://" & sdomain, True))
            End If
        Catch ex As Exception
            MsgBox("Error : " & ex.Message)
        End Try

    End Sub
    Private Sub resetpwd_qedit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles resetpwd_qedit.Click
        Dim inputresults As String
        inputresults = InputBox("Enter the username in the form MACHINE\username or DOMAIN\Username", "Quick Edit")

        If inputresults Is Nothing Then
            Exit Sub
        End If
        If inputresults.Length = 0 Then Exit Sub

        Dim SA() As String
        Try
            Dim ii As Integer
            ii = InStr(inputresults, "\")
            If ii = 0 Then
                MsgBox("Please enter in the format DEVICE\username or DOMAIN\Username")
                Exit Sub
            End If
            SA = inputresults.Split(Chr(92))

            Dim fpasswd As New pwdform
            Dim hrs As DialogResult
            hrs = fpasswd.ShowDialog()
            If hrs <> DialogResult.OK Then Exit Sub
            Dim newpwd As String
            newpwd = LANBmain.NewPassword

            If IsITAdomain(SA(0)) = False Then
                MsgBox(ChangeDomainUserPassword("WinNT://" & SA(0) & "/" & SA(1), newpwd))

            Else
                MsgBox(ChangeDomainUserPassword("WinNT://" & SA(0) & "/" & SA(1), newpwd))
            End If
        Catch ex As Exception
            MsgBox("Error : " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Local users go through DisableLocalUser. Domain users go through EnableDomainUser with
    ''' False, after the same path lookup that enable uses.
    ''' </summary>
    Private Sub lockacct_qedit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lockacct_qedit.Click
        Dim inputresults As String
        inputresults = InputBox("Enter the username in the form MACHINE\username or DOMAIN\Username", "Quick Edit")

        If inputresults Is Nothing Then
            Exit Sub
        End If
        If inputresults.Length = 0 Then Exit Sub

        Dim SA() As String
        Try
            Dim ii As Integer
            ii = InStr(inputresults, "\")
            If ii = 0 Then
                MsgBox("Please enter in the format DEVICE\username or DOMAIN\Username")
                Exit Sub
            End If
            SA = inputresults.Split(Chr(92))

            If IsITAdomain(SA(0)) = False Then
                MsgBox(DisableLocalUser("WinNT://" & SA(0) & "/" & SA(1)))

            Else
                Dim sdomain As String
                sdomain = GetLDAPPath(inputresults)
                If sdomain Is Nothing Then
                    MsgBox("Unable to locate " & inputresults)
                    Exit Sub
                End If
                If sdomain.Length = 0 Then
                    MsgBox("Unable to locate " & inputresults)
                    Exit Sub
                End If
                MsgBox(EnableDomainUser("LDAP://" & sdomain, False))
            End If
        Catch ex As Exception
            MsgBox("Error : " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Unlocks a local account by WinNT path or a domain account by its resolved LDAP path, and
    ''' shows the returned text.
    ''' </summary>
    Private Sub unlockqedit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles unlockqedit.Click
        Dim inputresults As String
        inputresults = InputBox("Enter the username in the form MACHINE\username or DOMAIN\Username", "Quick Edit")

        If inputresults Is Nothing Then
            Exit Sub
        End If
        If inputresults.Length = 0 Then Exit Sub

        Dim SA() As String
        Try
            Dim ii As Integer
            ii = InStr(inputresults, "\")
            If ii = 0 Then
                MsgBox("Please enter in the format DEVICE\username or DOMAIN\Username")
                Exit Sub
            End If
            SA = inputresults.Split(Chr(92))

            If IsITAdomain(SA(0)) = False Then
                MsgBox(UnlockLocalUser("WinNT://" & SA(0) & "/" & SA(1)))

            Else
                Dim sdomain As String
                sdomain = GetLDAPPath(inputresults)
                If sdomain Is Nothing Then
                    MsgBox("Unable to locate " & inputresults)
                    Exit Sub
                End If
                If sdomain.Length = 0 Then
                    MsgBox("Unable to locate " & inputresults)
                    Exit Sub
                End If
                MsgBox(UnlockDomainUser("LDAP://" & sdomain))
            End If
        Catch ex As Exception
            MsgBox("Error : " & ex.Message)
        End Try

    End Sub
    Private Sub mt_Popup(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub subnetmenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub connectas_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles connectas_tools.Click
        ' Without a selection there is nothing to connect to.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim cq As New frmConnectAs
        ' GetGlobalSelections fills GlobalCollection, which is copied out and cleared here.
        GetGlobalSelections("ConnectAs")
        Dim temparray() As String
        ReDim temparray(GlobalCollection.Count - 1)
        Dim Dev, totnames As String
        Dim jcnt As Integer
        jcnt = 0
        For Each Dev In GlobalCollection
            temparray(jcnt) = Dev
            jcnt = jcnt + 1
        Next
        GlobalCollection.Clear()
        ' The names are joined with commas, so PC1 and PC2 become "PC1,PC2" for the connect-as
        ' window.
        totnames = temparray(0)
        For jcnt = 1 To temparray.Length - 1
            totnames = totnames & "," & temparray(jcnt)
        Next
        temparray = Nothing
        cq.DevicestoAttachTo = totnames
        ' The window is shown modeless and does not block this form.
        cq.Show()

    End Sub

    Private Sub Form1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    ''' <summary>
    ''' F1 opens the main.htm topic of the configured help file.
    ''' </summary>
    Private Sub Form1_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, GLobals.Helpfile, "main.htm")
    End Sub
End Class
