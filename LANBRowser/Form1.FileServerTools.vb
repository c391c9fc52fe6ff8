' The menu handlers open a query dialog and, on OK, start a worker thread for one of four
' file-server jobs: NTFS permissions and owners, file version properties, text search inside
' files, or file compare. The NTFS, properties and contents workers copy the shared
' GlobalCollection of server names and SearchStuff into locals, register a task, then clear
' GlobalCollection and reset GlobalInUse so another query can fill them. Each worker walks its
' servers in turn with an enumerator object whose events call back into this class. The handlers
' append each result as one tab-separated line to the task's log file. The enumerators sit in
' thread-static fields, so tasks running at the same time each keep their own.
#Region "Imports"
Imports System.io
Imports System.Threading
Imports Microsoft.Win32
Imports System.Net.Sockets
Imports System.DirectoryServices
Imports System.Management
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports system.globalization
Imports System.ServiceProcess
#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DetailedQuery is set before the dialog opens and is passed to ShowTaskList only when the
    ''' user confirms with OK; cancelling starts nothing.
    ''' </summary>
    Private Sub LocGroups_Groups_Ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocGroups_Groups_Ent.Click

        DetailedQuery = "LocalGroups"
        Dim frmQuery As New frmDetailedQuery
        If frmQuery.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ShowTaskList(DetailedQuery)
            LocalGroups_Ent()

        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the local-groups handler; on OK the work moves to Lol_Ent.
    ''' </summary>
    Private Sub LoggedOnLocally_Ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoggedOnLocally_Ent.Click

        DetailedQuery = "LoggedOnLocally"
        Dim frmQuery As New frmDetailedQuery
        If frmQuery.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ShowTaskList(DetailedQuery)
            Lol_Ent()
        End If
    End Sub


    ''' <summary>
    ''' UseAuthentication and the timer are set before Start, so LolThread1 sees the cleared flag
    ''' from its first line.
    ''' </summary>
    Private Sub Lol_Ent()
        Dim WorkerThread1 As New System.Threading.Thread(AddressOf LolThread1)
        UseAuthentication = False
        StartTimerIfNeeded()
        WorkerThread1.Start()

    End Sub

    ''' <summary>
    ''' The dialog fills the shared query inputs; on OK the scan runs on a separate thread, so the
    ''' form stays responsive while the servers are walked.
    ''' </summary>
    Private Sub DoNTFSPerm()
        DetailedQuery = "NTFSPerms"
        Dim frmQuery As New FileQuery1
        If frmQuery.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ShowTaskList(DetailedQuery)
            StartTimerIfNeeded()
            Dim WorkerThread As New System.Threading.Thread(AddressOf NTFSPermsThread1)
            WorkerThread.Start()
        End If

    End Sub

    Private Sub ntfsperms_fileserv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ntfsperms_fileserv.Click
        DoNTFSPerm()
    End Sub


   ''' <summary>
   ''' Reads the server list and query parameters left by the dialog, registers the task, and then
   ''' runs the permission scan for each server in turn.
   ''' </summary>
   <DebuggerStepThrough()> Private Sub NTFSPermsThread1()

        Dim items As New Collections.Queue
        Dim item As String
        Dim tstring As String = ""
        Dim i As Int32
        Dim Tstuff As NTFSPermStruct
        Dim mtasknum As Int32
        ' Sized from the count, so an empty GlobalCollection gives a zero-length array and the
        ' loop below adds nothing.
        Dim scollection(GlobalCollection.Count - 1) As String
        i = 0
        For Each item In GlobalCollection

            items.Enqueue(item.ToString)
            scollection(i) = item
            i = i + 1
            ' Builds the task label from the first few names only; with 20-character names,
            ' lengths go 21, 42, 63, so three names are taken before the 50 limit stops it.
            If Len(tstring) < 50 Then tstring = tstring & item.ToString & " "
        Next
        Dim c As SearchParameters = SearchStuff
        Dim servercurr As String

        Try
            ' OtherParameters(0) holds six tab-separated fields: paths, mask, recall, reconly,
            ' reccount and filesec. On a parse failure the message is shown, but the task still
            ' runs with whatever fields were set before the failure.
            Dim tmp As String = c.OtherParameters(0)
            Dim inf() As String = tmp.Split(vbTab)
            Tstuff.DevicePaths = inf(0)
            Tstuff.DeviceMask = inf(1)
            Tstuff.recall = CBool(inf(2))
            Tstuff.reconly = CBool(inf(3))
            Tstuff.reccount = Val(inf(4))
            Tstuff.filesec = CBool(inf(5))

        Catch ex As Exception
            MsgBox("Error parsing NTFS Parameters")
        End Try


        ' The task is registered only after the server names were copied into items and
        ' scollection, because GlobalCollection is cleared right after.
        mtasknum = AddtoTaskListLocal("FileSecurity Information(" & tstring & "..", "FileSecurity")
        GlobalCollection.Clear()
        SetTaskSearchParms(mtasknum, c)
        GlobalInUse = False
        If Debugging = True Then    ZAddtolog("task " & mtasknum & " started.")

        ' The refresh file gets the server list before scollection is released.
        CreateRefreshFile(mtasknum, "FILESECURITY", scollection, c)
        SetTaskStatus(mtasknum, TaskStatuses.running)
        scollection = Nothing
        ' A new enumerator for every task. Shares_SearchSubDir reads the thread-static field, so
        ' it finds this instance only when it is called on this thread.
        shares = New EnumerateFileS
        AddHandler shares.FError, AddressOf Shares_FError
        AddHandler shares.FoundFile, AddressOf shares_FoundFile
        AddHandler shares.SearchSubDir, AddressOf Shares_SearchSubDir
        shares.GetExclusions("FILEQUERY1")
        ' Status is checked only after a server finishes, so a terminate request takes effect
        ' between servers, not in the middle of one.
        For Each servercurr In items
            Dim server As String = servercurr
            AddTaskinfo(mtasknum, "Running for " & server)
            shares.SearchDrive(server, Tstuff.DevicePaths, Tstuff, mtasknum)
            AddTaskinfo(mtasknum, "Finished " & server)
            If GetTaskStatus(mtasknum) = TaskStatuses.terminating Then Exit For

        Next
        SetTaskStatus(mtasknum, TaskStatuses.finished)
        If Debugging = True Then   ZAddtolog("task " & mtasknum & " started.")

    End Sub

    Private Sub Shares_FError(ByVal server As String, ByVal share As String, ByVal Errormessage As String, ByVal tasknum As Integer)
        NTFSWriteToFIle(server, share, Errormessage, "-", "-", tasknum)
    End Sub

    ''' <summary>
    ''' Writes a found file's permission and owner row, unless the task's search parameters reject
    ''' it.
    ''' </summary>
    Private Sub shares_FoundFile(ByVal server As String, ByVal share As String, ByVal FileName As String, ByVal mytasknumber As Integer)

        Dim p As Int32
        Dim w As String
        ' Starting at character 3 skips the leading "\\"; for "\\SRV1\c$\x.txt" the first "\" is
        ' at 7, so w becomes "c$\x.txt". If there is no such "\", the whole name is used.
        p = InStr(3, FileName, "\")

        If p > 0 Then
            w = Mid(FileName, p + 1, Len(FileName))
        Else
            w = FileName
        End If
        Dim ntfsinf As New W32NTFSPerms
        Dim sp As String = ntfsinf.GetACLINFOF(server, w)
        Dim So As String = ntfsinf.GetFileOwner(server & "\" & w)
        ' VB string comparison treats Nothing and "" as equal, so both a null and an empty result
        ' become "N/A".
        If So = vbNullString Then So = "N/A"
        If sp = vbNullString Then sp = "N/A"
        ' This row carries the task number as a sixth column; NTFSWriteToFIle filters again with
        ' its own five-column row.
        Dim Sa() As String = {server, share, FileName, sp, So, CStr(mytasknumber)}
        Dim Tdata As SearchParameters
        ' When the task has no stored parameters, nothing is filtered and the row is written.
        If GetTaskSearchParms(mytasknumber, Tdata) Then
            If SearchOk(Tdata, Sa) = False Then
                Exit Sub
            End If
        End If

        NTFSWriteToFIle(server, share, FileName, sp, So, mytasknumber)

    End Sub

    ''' <summary>
    ''' Called for each folder the enumerator meets. It writes the folder row and then calls
    ''' SearchDrive on that folder, so recursion follows the depth of the folder tree.
    ''' </summary>
    Private Sub Shares_SearchSubDir(ByVal servername As String, ByVal filename As String, ByRef ntinfo As NTFSPermStruct, ByVal mytasknumber As Integer)

        Dim Tdata As SearchParameters
        Dim SA() As String
        Dim perm As String
        Dim owner As String
        Dim ntfsinf As New W32NTFSPerms

        perm = ntfsinf.GetACLINFOF(servername, filename)

        ' Len of Nothing is 0, so a null ACL string also becomes "N/A"; the owner is written as
        ' returned.
        If Len(perm) = 0 Then perm = "N/A"
        owner = ntfsinf.GetFileOwner(servername & "\" & filename)
        SA = {servername, filename, "FOLDER", perm, owner}

        ' A rejected folder is not written, but the folders under it are still scanned.
        If GetTaskSearchParms(mytasknumber, Tdata) Then
            If SearchOk(Tdata, sa) = False Then
                shares.SearchDrive(servername, filename, ntinfo, mytasknumber)
                Exit Sub
            End If
        End If

        NTFSWriteToFIle(servername, filename, "FOLDER", perm, owner, mytasknumber)
        shares.SearchDrive(servername, filename, ntinfo, mytasknumber)

    End Sub
    ''' <summary>
    ''' Shared writer for the NTFS task. It filters the five-column row, then opens, appends and
    ''' closes the task log on every call, so each row is on disk once the call returns.
    ''' </summary>
    Private Sub NTFSWriteToFIle(ByVal Servername As String, ByVal filename As String, ByVal ftype As String, ByVal perms As String, ByVal owner As String, ByVal mytasknumber As Integer)
        Dim j As Integer
        Dim Sa() As String = {Servername, filename, ftype, perms, owner}
        Dim Tdata As SearchParameters
        If GetTaskSearchParms(mytasknumber, Tdata) Then
            If SearchOk(Tdata, sa) = False Then
                Exit Sub
            End If
        End If
        Dim mtasknum As Int32
        Dim obj As Object
        mtasknum = mytasknumber
        obj = GetTaskLogFile(mtasknum)
        Dim lStream As IO.FileStream
        Try
            ' If opening for append throws, the file is created instead; if that also fails, the
            ' exception goes back to the enumerator event that called in here.
            lStream = New IO.FileStream(obj, FileMode.Append)
        Catch ex As Exception
            lStream = New IO.FileStream(obj, FileMode.Create)
        End Try
        Dim lResults As New IO.StreamWriter(lStream)
        ' Joins the columns with tabs, so {"SRV1","c$\x","FOLDER","N/A","o"} becomes one line of
        ' five tab-separated fields.
        Dim FullLine As String = Sa(0)
        For j = 1 To Sa.Length - 1
            FullLine = FullLine & vbTab & Sa(j)
        Next

        lResults.WriteLine(FullLine)
        lResults.Close()

    End Sub



    ''' <summary>
    ''' Same flow as DoNTFSPerm, using the file-properties dialog and worker.
    ''' </summary>
    Private Sub dofileprops()
        DetailedQuery = "FileProps"
        Dim frmQuery As New FileQuery2

        If frmQuery.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ShowTaskList(DetailedQuery)
            StartTimerIfNeeded()
            Dim WorkerThread As New System.Threading.Thread(AddressOf FilePropThread1)
            WorkerThread.Start()
        End If

    End Sub

    Private Sub fileprop_fileserv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileprop_fileserv.Click
        dofileprops()
    End Sub

   ''' <summary>
   ''' Works like NTFSPermsThread1, except the task is registered before the parameters are parsed,
   ''' and the struct has no filesec field.
   ''' </summary>
   <DebuggerStepThrough()> Private Sub FilePropThread1()
        Dim items As New Collections.Queue
        Dim item As String
        Dim tstring As String = ""
        Dim i As Int32
        Dim Tstuff As FilePropertyStruct
        Dim mtasknum As Int32
        Dim scollection(GlobalCollection.Count - 1) As String
        i = 0
        For Each item In GlobalCollection

            items.Enqueue(item.ToString)
            scollection(i) = item
            i = i + 1
            If Len(tstring) < 50 Then tstring = tstring & item.ToString & " "
        Next
        mtasknum = AddtoTaskListLocal("FileProperty Information(" & tstring & "..", "FileProperties")
        GlobalCollection.Clear()
        Dim servercurr As String

        Dim c As SearchParameters = SearchStuff
        Try
            ' Five tab-separated fields here: paths, mask, recall, reconly and reccount.
            Dim tmp As String = c.OtherParameters(0)
            Dim inf() As String = tmp.Split(vbTab)
            Tstuff.DevicePaths = inf(0)
            Tstuff.DeviceMask = inf(1)
            Tstuff.recall = CBool(inf(2))
            Tstuff.reconly = CBool(inf(3))
            Tstuff.reccount = Val(inf(4))
        Catch ex As Exception
            MsgBox("Error parsing NTFS Parameters")
        End Try
        SetTaskSearchParms(mtasknum, c)
        GlobalInUse = False
        If Debugging = True Then    ZAddtolog("task " & mtasknum & " started.")

        CreateRefreshFile(mtasknum, "FILEPROPERTIES", scollection, c)
        SetTaskStatus(mtasknum, TaskStatuses.running)
        scollection = Nothing
        ' A fresh enumerator per task, held in the thread-static field that
        ' W32FileProps_SearchSubDir reads.
        W32Fileprops = New FilePropsEnum
        AddHandler W32Fileprops.Finfo, AddressOf W32FileProps_Finfo
        AddHandler W32Fileprops.SearchSubDir, AddressOf W32FileProps_SearchSubDir
        ' Exclusions are read under the FILEQUERY2 key; the NTFS scan uses FILEQUERY1.
        W32Fileprops.GetExclusions("FILEQUERY2")
        For Each servercurr In items
            Dim server As String = servercurr
            AddTaskinfo(mtasknum, "Running for " & server)
            W32Fileprops.SearchDrive(server, Tstuff.DevicePaths, Tstuff, mtasknum)
            AddTaskinfo(mtasknum, "Finished " & server)
            If GetTaskStatus(mtasknum) = TaskStatuses.terminating Then Exit For

        Next
        SetTaskStatus(mtasknum, TaskStatuses.finished)

        If Debugging = True Then   ZAddtolog("task " & mtasknum & " started.")

    End Sub

    Private Sub W32FileProps_Finfo(ByVal server As String, ByVal Filename As String, ByVal name As String, ByVal productname As String, ByVal productversion As String, ByVal companyname As String, ByVal fileversion As String, ByVal Filedescription As String, ByVal originalfilename As String, ByVal legalCopyRight As String, ByVal internalname As String, ByVal isdebug As String, ByVal fsize As String, ByVal created As String, ByVal modified As String, ByVal tasknum As Integer)
        ' Strips "\\", the server name and the next "\" from the path. Example: server "SRV1" or
        ' "\\SRV1" and "\\SRV1\c$\x\a.dll" start at character 8, giving "c$\x\a.dll".
        Dim rfilename As String = Mid(Filename, Len(server.TrimStart("\"c)) + 4, Len(Filename))
        ' Splits on both separators so the last element is the bare file name: "c$\x\a.dll" gives
        ' "a.dll".
        Dim textline() As String = rfilename.Split("\"c, "/"c)
        Dim tfilename As String = textline(textline.GetUpperBound(0))
        ' Fifteen columns: server, share-relative path, file name, then the version fields, debug
        ' flag, size, created and modified. SearchOk sees them in this order.
        Dim Resfields() As String = {server, rfilename, tfilename, productname, productversion, companyname, fileversion, Filedescription, originalfilename, legalCopyRight, internalname, isdebug, fsize, created, modified}

        Dim Tdata As SearchParameters

        If GetTaskSearchParms(tasknum, Tdata) Then
            If SearchOk(Tdata, Resfields) = False Then
                Exit Sub
            End If
        End If
        Dim obj As Object
        obj = GetTaskLogFile(tasknum)

        ' Append, with Create as the fallback, like NTFSWriteToFIle; the log is opened and closed
        ' once per file.
        Dim lStream As IO.FileStream
        Try
            lStream = New IO.FileStream(obj, FileMode.Append)
        Catch ex As Exception
            lStream = New IO.FileStream(obj, FileMode.Create)
        End Try
        Dim lResults As New IO.StreamWriter(lStream)
        Dim FullLine As String = ResFields(0)
        For i As Integer = 1 To ResFields.Length - 1
            FullLine = FullLine & vbTab & ResFields(i)
        Next
        lresults.WriteLine(FullLine)
        lResults.Close()

    End Sub

    ''' <summary>
    ''' Recurses into the subfolder with the same struct and task number, on the calling thread's
    ''' enumerator.
    ''' </summary>
    Private Sub W32FileProps_SearchSubDir(ByVal servername As String, ByVal filename As String, ByRef ntinfo As FilePropertyStruct, ByVal mytasknumber As Integer)
        W32Fileprops.SearchDrive(servername, filename, ntinfo, mytasknumber)
    End Sub
#Region "FileContents"
    ''' <summary>
    ''' Same flow as the other scans, using the file-contents dialog and worker.
    ''' </summary>
    Private Sub DoFileContents()
        DetailedQuery = "FileContents"
        Dim frmQuery As New FileQuery3

        If frmQuery.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ShowTaskList(DetailedQuery)
            StartTimerIfNeeded()
            Dim WorkerThread As New System.Threading.Thread(AddressOf FileContThread1)
            WorkerThread.Start()
        End If

    End Sub
    Private Sub filecont_fileserv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles filecont_fileserv.Click
        DoFileContents()
    End Sub
    ''' <summary>
    ''' Writes one row per match: server, full path, file name and the string found.
    ''' </summary>
    Private Sub W32FoundFile_FoundFile(ByVal server As String, ByVal share As String, ByVal findstring As String, ByVal tasknum As Integer)
        Dim p As Int32
        Dim v() As String
        Dim w As String
        Dim SA() As String
        ' For "\\SRV1\c$\docs\a.txt", the last element v(j) is "a.txt", which becomes the third
        ' column.
        v = share.Split("\"c, "/"c)
        Dim j As Int32 = v.GetUpperBound(0)
        p = InStr(3, share, "\")

        If p > 0 Then
            w = Mid(share, p + 1, Len(share))
        Else
            w = share
        End If

        SA = {server, share, v(j), findstring}

        Dim Tdata As SearchParameters

        ' Rows the task's stored parameters reject are dropped before the log is opened.
        If GetTaskSearchParms(tasknum, Tdata) Then
            If SearchOk(Tdata, sa) = False Then
                Exit Sub
            End If
        End If

        Dim sharename As String = Mid(share, Len(server) + 2, Len(share))
        Dim mtasknum As Int32
        Dim obj As Object
        mtasknum = tasknum
        obj = GetTaskLogFile(mtasknum)
        Dim lStream As IO.FileStream
        Try
            lStream = New IO.FileStream(obj, FileMode.Append)
        Catch ex As Exception
            lStream = New IO.FileStream(obj, FileMode.Create)
        End Try
        Dim lResults As New IO.StreamWriter(lStream)
        Dim FullLine As String = Sa(0)
        For i As Integer = 1 To Sa.Length - 1
            FullLine = FullLine & vbTab & Sa(i)
        Next
        lResults.WriteLine(FullLine)
        lResults.Close()

    End Sub

    ''' <summary>
    ''' Recurses into the subfolder through the thread-static contents searcher.
    ''' </summary>
    Private Sub w32filecontents_SearchSubDir(ByVal server As String, ByVal filename As String, ByRef FPropInfo As FileContentStruct, ByVal tasknum As Integer)
        W32FileContents.SearchDrive(server, filename, FPropInfo, tasknum)
    End Sub

   ''' <summary>
   ''' Like the other workers, but it starts from TempFileContents and parses three parameter
   ''' strings instead of one.
   ''' </summary>
   <DebuggerStepThrough()> Private Sub FileContThread1()

        Dim items As New Collections.Queue
        Dim item As String
        Dim tstring As String = ""
        Dim i As Int32
        Dim Tstuff As FileContentStruct
        Dim mtasknum As Int32
        Dim scollection(GlobalCollection.Count - 1) As String
        i = 0
        For Each item In GlobalCollection

            items.Enqueue(item.ToString)
            scollection(i) = item
            i = i + 1
            If Len(tstring) < 50 Then tstring = tstring & item.ToString & " "
        Next
        Tstuff = TempFileContents
        mtasknum = AddtoTaskListLocal("FileContent Information(" & tstring & "..", "FileContent")
        GlobalCollection.Clear()
        Dim c As SearchParameters = SearchStuff
        Dim servercurr As String

        ' These parses are not in a Try, so a missing element raises an exception here, after the
        ' task was added but before it is set to running.
        Dim inf1() As String = c.OtherParameters(0).Split(vbTab)
        Dim inf2() As String = c.OtherParameters(1).Split(vbTab)
        Dim inf3() As String = c.OtherParameters(2).Split(vbTab)
        With Tstuff
            .DevicePaths = inf1(0)
            .DeviceMask = inf1(1)
            ' The tab-separated search strings are stored one per line.
            .Searchstrings = c.OtherParameters(1).Replace(vbTab, vbCr)
            .reccount = Val(inf1(4))
            ' Only one of recall or reconly is set True here; the other keeps the value it had in
            ' TempFileContents.
            If CBool(inf1(2)) Then
                .recall = True
            Else
                .reconly = True
            End If
            ' Val gives 0 for "0" or non-numeric text, so only a positive number turns the flag
            ' on; inf3(1) is stop-at-first and inf3(0) is case sensitivity.
            If Val(inf3(1)) > 0 Then
                .StopAtFirst = True
            Else
                .StopAtFirst = False
            End If
            If Val(inf3(0)) > 0 Then
                .CaseSensitive = True
            Else
                .CaseSensitive = False
            End If

        End With

        SetTaskSearchParms(mtasknum, c)
        GlobalInUse = False
        If Debugging = True Then    ZAddtolog("task " & mtasknum & " started.")

        CreateRefreshFile(mtasknum, "FILECONTENT", scollection, c)
        SetTaskStatus(mtasknum, TaskStatuses.running)
        scollection = Nothing

        W32FileContents = New FileContents
        AddHandler W32FileContents.FoundFile, AddressOf W32FoundFile_FoundFile
        AddHandler W32FileContents.SearchSubDir, AddressOf w32filecontents_SearchSubDir
        ' This searcher is prepared with InitStuff; the other two enumerators load exclusions
        ' instead.
        w32filecontents.InitStuff()
        For Each servercurr In items
            Dim server As String = servercurr
            AddTaskinfo(mtasknum, "Running for " & server)
            W32filecontents.SearchDrive(server, Tstuff.DevicePaths, Tstuff, mtasknum)
            AddTaskinfo(mtasknum, "Finished " & server)
            ' As in the other workers, a terminate request is honoured only between servers.
            If GetTaskStatus(mtasknum) = TaskStatuses.terminating Then
                Exit For
            End If


        Next
        SetTaskStatus(mtasknum, TaskStatuses.finished)
        If Debugging = True Then   ZAddtolog("task " & mtasknum & " started.")

    End Sub


#End Region
#Region "FileCompare"
    ''' <summary>
    ''' Kept as a WithEvents field, unlike the other query dialogs, which are locals.
    ''' </summary>
    Private WithEvents fcomp As frmFileCompare
    Private Sub frm_DoCompare(ByVal SourceDev As String, ByVal SourceDir As String, ByVal CompareFiles As String)


    End Sub
    ''' <summary>
    ''' Same flow as the other scans, with FileCompThread1 as the worker.
    ''' </summary>
    Private Sub dofilecompare()
        DetailedQuery = "File Compare"
        fcomp = New frmFileCompare

        If fcomp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ShowTaskList(DetailedQuery)
            StartTimerIfNeeded()
            Dim WorkerThread As New System.Threading.Thread(AddressOf FileCompThread1)
            WorkerThread.Start()
        End If

    End Sub
    Private Sub filecomp_fileserv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles filecomp_fileserv.Click
        dofilecompare()
    End Sub
    ''' <summary>
    ''' Writes an error row eight columns wide, the width of a compare result row, with "ERROR" in
    ''' the reason, size and date positions. It is not passed through SearchOk.
    ''' </summary>
    Private Sub W32FileComp_Ferror(ByVal server As String, ByVal share As String, ByVal Errormessage As String, ByVal tasknum As Integer)
        Dim p As Int32
        Dim v() As String
        Dim w As String
        v = share.Split("\")
        Dim j As Int32 = v.GetUpperBound(0)
        p = InStr(3, share, "\")

        If p > 0 Then
            w = Mid(share, p + 1, Len(share))
        Else
            w = share
        End If

        Dim sa() As String = {server, share, Errormessage, "ERROR", "ERROR", "ERROR", "-", "-"}
        Dim mtasknum As Int32
        Dim obj As Object
        mtasknum = tasknum
        obj = GetTaskLogFile(mtasknum)
        Dim lStream As IO.FileStream
        Try
            lStream = New IO.FileStream(obj, FileMode.Append)
        Catch ex As Exception
            lStream = New IO.FileStream(obj, FileMode.Create)
        End Try
        Dim lResults As New IO.StreamWriter(lStream)
        Dim FullLine As String = Sa(0)
        For i As Integer = 1 To Sa.Length - 1
            FullLine = FullLine & vbTab & Sa(i)
        Next
        lResults.WriteLine(FullLine)
        lResults.Close()
    End Sub

    ''' <summary>
    ''' Writes one compare result row: source server, destination server, share, compare path, file
    ''' name, reason, size and date. Unlike the other handlers, it writes every row without a
    ''' SearchOk check.
    ''' </summary>
    Private Sub w32FileCOmp_FoundFile2(ByVal server As String, ByVal dserver As String, ByVal share As String, ByVal comppath As String, ByVal FileName As String, ByVal reason As String, ByVal fsize As String, ByVal fdate As String, ByVal tasknum As Integer)
        Dim p As Int32
        Dim v() As String
        Dim w As String
        v = share.Split("\")
        Dim j As Int32 = v.GetUpperBound(0)
        p = InStr(3, share, "\")

        If p > 0 Then
            w = Mid(share, p + 1, Len(share))
        Else
            w = share
        End If

        Dim sa() As String = {server, dserver, share, comppath, FileName, reason, fsize, fdate}

        Dim mtasknum As Int32
        Dim obj As Object
        mtasknum = tasknum
        obj = GetTaskLogFile(mtasknum)
        Dim lStream As IO.FileStream
        Try
            lStream = New IO.FileStream(obj, FileMode.Append)
        Catch ex As Exception
            lStream = New IO.FileStream(obj, FileMode.Create)
        End Try
        Dim lResults As New IO.StreamWriter(lStream)
        Dim FullLine As String = Sa(0)
        For i As Integer = 1 To Sa.Length - 1
            FullLine = FullLine & vbTab & Sa(i)
        Next
        lResults.WriteLine(FullLine)
        lResults.Close()
    End Sub

#End Region
#Region "Shares"
    ' One per task thread, so a task started later does not replace the one an earlier task still
    ' walks with.
    <ThreadStatic()> Private Shared shares As EnumerateFileS


#End Region
#Region "FileProps"
    ' One per task thread, as shares is.
    <ThreadStatic()> Private Shared W32Fileprops As FilePropsEnum
#End Region
    ' One per task thread, as shares is.
    <ThreadStatic()> Private Shared W32FileContents As FileContents

End Class
