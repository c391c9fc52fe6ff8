' Runs the main form's commands on the devices chosen in ListView1 or gathered into
' GlobalCollection: sending messages, running a remote command, IIS, hotfix, remote-time and
' compliance queries, and printing or saving the device list. Most query commands copy
' GlobalCollection into an array, clear it, reset GlobalInUse and register a task with its search
' parameters and refresh file. They then run the work while event handlers append result lines to
' that task's log file. For printing, ConvertToFileh lays the list out as fixed-width text,
' MakePrintDoc reads that text back into a TextDocument, and pdoc_PrintPage draws it page by page
' using the document's own offset and page counter. SaveAutoLoad writes the list to a
' tab-separated file and points the AutoLoad registry values at it.
Imports System.IO
Imports System.Threading
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports System.Management
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Raises SHowData for each IIS site found; IISInfoThread1 assigns a new instance on each run,
    ''' and because the field is WithEvents the handler follows the newest instance.
    ''' </summary>
    Private WithEvents IIS1 As W32IISInfo
    ''' <summary>
    ''' Response window for RunaCommand; frs_showdata and frs_Done write to whatever window this
    ''' field refers to at the time the event arrives.
    ''' </summary>
    Private WithEvents frs As FrmRunCmdResp

    ''' <summary>
    ''' With no row selected the machine name stays empty and one message is sent; otherwise one
    ''' message is sent per selected row. Text before the first backslash becomes the user name,
    ''' e.g. "bob\Hello" sends "Hello" to user "bob", while "Hello" alone sends with an empty user
    ''' name.
    ''' </summary>
    Private Sub sendmsg_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sendmsg_tools.Click
        'creates an object to do the message sending

        Dim nsend As New ClsNetSend
        Dim toPrint As String
        Dim GetMachineName As Boolean = False

        Try

            If ListView1.SelectedItems.Count = 0 Then
                GetMachineName = True
                toPrint = InputBox("Enter message to send. Specify User\Message or Message", "Send Message")
            Else
                'message to be sent to computer(s) from ListView1.SelectedIndices
                toPrint = InputBox("Enter message to send. Specify User\Message or Message", "Send Message")
            End If

            ' Cancel or an empty entry ends the command without sending anything.
            If toPrint Is Nothing Then
                nsend = Nothing
                Exit Sub
            End If
            If toPrint.Length = 0 Then
                nsend = Nothing
                Exit Sub
            End If

            Dim RetCode As Integer
            Dim DEvice As Integer
            If GetMachineName Then
                Dim dev As String
                Dim UserName As String
                Dim UserNAmePos As Integer
                Dim machineName As String
                Dim ToSend As String

                machineName = String.Empty
                If ListView1.SelectedItems.Count > 0 Then machineName = ListView1.SelectedItems(0).Text

                UserName = String.Empty
                ' InStr is 1-based, so for "bob\Hi" the position is 4, the user becomes Mid(1, 3)
                ' = "bob" and the message becomes Mid(5) = "Hi".
                UserNAmePos = InStr(toPrint, "\")
                If UserNAmePos > 0 Then
                    UserName = Mid(toPrint, 1, UserNAmePos - 1)
                    toPrint = Mid(toPrint, UserNAmePos + 1, toPrint.Length)
                End If
                ' A return code of 0 means success; any other code is turned into readable text by
                ' ErrText.
                RetCode = nsend.SendMessage(machineName, UserName, toPrint)
                If RetCode = 0 Then
                    MsgBox("Messages Sent.")
                Else
                    MsgBox("Error sending message " & ErrText(RetCode))

                End If
            Else
                For Each DEvice In ListView1.SelectedIndices
                    Dim dev As String
                    Dim UserName As String
                    Dim UserNAmePos As Integer
                    Dim machineName As String
                    Dim ToSend As String

                    machineName = ListView1.Items(DEvice).Text
                    UserName = String.Empty
                    ' Each device starts again from the full typed text, so the user prefix is
                    ' split off freshly per device rather than from a string already shortened on
                    ' an earlier pass.
                    ToSend = toPrint
                    UserNAmePos = InStr(ToSend, "\")

                    If UserNAmePos > 0 Then
                        UserName = Mid(ToSend, 1, UserNAmePos - 1)
                        ToSend = Mid(ToSend, UserNAmePos + 1, ToSend.Length)
                    End If
                    RetCode = nsend.SendMessage(machineName, UserName, ToSend)
                    If RetCode = 0 Then
                        ' One message box appears per selected device, each reporting only that
                        ' device's result.
                        MsgBox("Messages Sent.")
                    Else
                        MsgBox("Error sending message " & ErrText(RetCode))
                    End If
                Next
            End If
            nsend = Nothing
        Catch ex As Exception
            MsgBox("Error sending messages." & ex.Message)
            nsend = Nothing

        End Try

    End Sub
    ''' <summary>
    ''' Raised by clsRunCmd when the run ends; re-enables the button that RunaCommand disabled. Any
    ''' exception, such as one from a window that has already been closed, is swallowed.
    ''' </summary>
    Private Sub frs_Done()
        Try
            frs.Button1.Enabled = True
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Appends one result line to the response window and to the change log; any exception is
    ''' swallowed, so one failed write does not stop later lines.
    ''' </summary>
    Private Sub frs_showdata(ByVal s As String)
        Try
            frs.TextBox1.Text += s & vbCrLf
            ZAddtoChangelog(s)

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Asks for a command line and starts it on every selected device through clsRunCmd on a
    ''' worker thread. A command in double quotes may hold spaces; the rest of the line is passed
    ''' as its arguments. Each device's result line goes to the FrmRunCmdResp window, whose Ok
    ''' button is enabled when the run is done.
    ''' </summary>
    Private Sub RunaCommand()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim response As String = InputBox("Enter the command to run on the selected devices", "Run a Command")
        If response Is Nothing Then Exit Sub
        Dim Thecmd As String = Trim(response)
        If Thecmd.Length = 0 Then Exit Sub
        Dim parms As String = String.Empty
        Dim pos As Integer
        ' A leading quote marks a quoted command. For example, "a b.exe" -x finds its closing
        ' quote at position 9, so the command keeps both quotes and parms becomes "-x".
        If InStr(Thecmd, Chr(34)) = 1 Then
            pos = InStr(2, Thecmd, Chr(34))
            If pos = 0 Then
                MsgBox("Syntax error in command.  If entering a path with a white space, place double quotes around " & _
                       "the command, followed by any arguments to pass to this command")
                Exit Sub
            End If
            parms = Trim(Mid(Thecmd, pos + 1))
            Thecmd = Mid(Thecmd, 1, pos)
        ElseIf InStr(Thecmd, " ") > 0 Then
            pos = InStr(Thecmd, " ")
            parms = Mid(Thecmd, pos + 1)
            Thecmd = Mid(Thecmd, 1, pos - 1)
        End If
        ' Device names are copied into a plain array, so the worker thread receives its own list
        ' instead of reading ListView1.
        Dim devs(ListView1.SelectedItems.Count - 1) As String
        For i As Integer = 0 To devs.Length - 1
            devs(i) = ListView1.SelectedItems(i).Text
        Next
        frs = New FrmRunCmdResp
        frs.Button1.Enabled = False
        frs.Show()
        ' The events are wired before the thread starts, so Runit cannot raise showmsg or Done
        ' before a handler is attached.
        cmdrun = New clsRunCmd(devs, Thecmd, parms)
        AddHandler cmdrun.showmsg, AddressOf frs_showdata
        AddHandler cmdrun.Done, AddressOf frs_Done
        Dim runthread As New Thread(AddressOf cmdrun.Runit)
        runthread.Start()
    End Sub

    Private Sub runCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles runCommand.Click
        RunaCommand()



    End Sub
    Private Sub iisinfo_ent_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles iisinfo_ent.Click

        ' DetailedQuery is set before the dialog opens and is also the name later passed to
        ' ShowTaskList; only OK continues to the IIS run.
        DetailedQuery = "IIS"
        Dim Frm As New frmDetailedQuery
        If Frm.ShowDialog(Me) = DialogResult.OK Then
            ShowTaskList(DetailedQuery)
            IISinfo_Ent2()
        End If

    End Sub
    ''' <summary>
    ''' Runs the IIS query for the devices in GlobalCollection. It registers a task, then calls
    ''' IIS1.GetIISINFO on each device in turn, and the SHowData events from those calls feed
    ''' iis1_SHowData. DebuggerStepThrough makes the debugger step over this method.
    ''' </summary>
    <DebuggerStepThrough()> Private Sub IISInfoThread1()
        Dim MyQueue As New Queue
        Dim dev As String
        Dim taskid As Integer
        Dim searchparms As SearchParameters

        Dim DevString As String = ""
        ' Count - 1 sizes the array to hold exactly the collection's devices; an empty collection
        ' gives a zero-length array.
        Dim Devarray(GlobalCollection.Count - 1) As String
        Dim x As Integer = 0
        For Each dev In GlobalCollection
            MyQueue.Enqueue(dev.ToString)
            Devarray(x) = dev
            x += 1
            ' The task title gets device names only while it is under 50 characters, and the name
            ' that crosses the limit is still added. For example, 20-character names reach lengths
            ' 21, 42 and 63, so three names appear.
            If Len(DevString) < 50 Then
                DevString &= dev.ToString & " "
            End If
        Next
        taskid = AddtoTaskListLocal("IIS Information(" & DevString & "..", "IIS")
        ' The devices are already held in MyQueue and Devarray, so the shared collection is
        ' emptied before the per-device work begins.
        GlobalCollection.Clear()
        searchparms = SearchStuff
        SetTaskSearchParms(taskid, searchparms)

        ' Stores the device list and search parameters under the task id; after this only MyQueue
        ' is walked, so Devarray is released.
        CreateRefreshFile(taskid, "IIS", Devarray, searchparms)
        SetTaskStatus(taskid, TaskStatuses.running)
        Devarray = Nothing
        GlobalInUse = False
        If Debugging Then ZAddtolog("task " & taskid & " started.")
        IIS1 = New W32IISInfo

        For Each dev In MyQueue
            Dim currdev As String = dev
            AddTaskinfo(taskid, "Starting for " & currdev)
            IIS1.GetIISINFO(currdev, taskid)
            AddTaskinfo(taskid, "Finished " & currdev)
            ' The terminating status is checked only between devices, so a stop request takes
            ' effect once the current device finishes.
            If GetTaskStatus(taskid) = TaskStatuses.terminating Then
                Exit For
            End If

        Next
        SetTaskStatus(taskid, TaskStatuses.finished)
        If Debugging Then ZAddtolog("task " & taskid & " started.")

    End Sub
    ''' <summary>
    ''' Handles each reported IIS site. The fields are stored in the order Device, SiteName,
    ''' bindings, SiteType, SitePath, status, which puts bindings before the type, unlike the
    ''' parameter order. The row is filtered by the task's search parameters and appended to the
    ''' task log as one tab-separated line. MyNum carries the task id.
    ''' </summary>
    Private Sub iis1_SHowData(ByVal Device As String, ByVal SiteName As String, ByVal SiteType As String, ByVal SitePath As String, ByVal status As String, ByVal bindings As String, ByVal MyNum As Integer) Handles IIS1.SHowData
        Dim searchparms As SearchParameters
        Dim TAskid As Integer
        Dim SomeData(5) As String
        SomeData(0) = Device
        SomeData(1) = SiteName
        SomeData(2) = bindings
        SomeData(3) = SiteType
        SomeData(4) = SitePath
        SomeData(5) = status

        TAskid = MyNum
        ' With no stored search parameters every site is logged; otherwise a row that SearchOk
        ' rejects is dropped.
        If GetTaskSearchParms(TAskid, searchparms) Then
            If SearchOk(searchparms, SomeData) = False Then Exit Sub
        End If
        Dim logfile = GetTaskLogFile(TAskid)
        Dim fs As FileStream
        ' Append is tried first, and if opening the file fails, Create is tried instead.
        Try
            fs = New FileStream(logfile, FileMode.Append)
        Catch ex As Exception
            fs = New FileStream(logfile, FileMode.Create)
        End Try
        Dim sr As New StreamWriter(fs)
        Dim devline As String = SomeData(0)
        Dim Item As Integer

        ' Starts from the device name and adds the five remaining fields, each preceded by a tab,
        ' giving six columns per line.
        For Item = 1 To SomeData.Length - 1
            devline &= Chr(9) & SomeData(Item)
        Next
        sr.WriteLine(devline)

        ' Closing the writer also closes fs, which releases the log file for the next event.
        sr.Close()


    End Sub
    ''' <summary>
    ''' Starts the same IIS run as iisinfo_ent_Click_1 but without frmDetailedQuery, taking the
    ''' devices through GetGlobalSelections instead.
    ''' </summary>
    Private Sub IIS_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IIS_tools.Click

        DetailedQuery = "IIS"
        GetGlobalSelections("IIS")
        ShowTaskList(DetailedQuery)
        IISinfo_Ent2()
    End Sub
    Private Sub allprog_installedapps_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles allprog_installedapps_ent.Click

        doinstalledprogramsE()
    End Sub
    Private Sub searchfor_instapp_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles searchfor_instapp_ent.Click

        DetailedQuery = "Program Search"
        Dim Frm As New frmInstSearch
        If Frm.ShowDialog(Me) = DialogResult.OK Then
            ShowTaskList(DetailedQuery)
            SearchforInstalledApplications_Ent()
        End If

    End Sub
    ''' <summary>
    ''' Starts RemoteTimeThread1 for the selected devices; UseAuthentication is cleared and the
    ''' timer started before the thread begins.
    ''' </summary>
    Private Sub remotetime_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles remotetime_tools.Click
        DetailedQuery = "RemoteTime"
        GetGlobalSelections("IIS")
        ShowTaskList(DetailedQuery)
        Dim newthread As New Thread(AddressOf RemoteTimeThread1)
        UseAuthentication = False
        StartTimerIfNeeded()
        newthread.Start()

    End Sub
    ''' <summary>
    ''' Starts DispHotFixThread1 with the same sequence as the remote-time command; it does nothing
    ''' when no row is selected, and any exception while starting is swallowed.
    ''' </summary>
    Private Sub DIsplayHotfix_tools()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Try


            DetailedQuery = "Display Hotfix"
            GetGlobalSelections(DetailedQuery)
            ShowTaskList(DetailedQuery)
            Dim newthread As New Thread(AddressOf DispHotFixThread1)
            UseAuthentication = False
            StartTimerIfNeeded()
            newthread.Start()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub hotfix_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hotfix_tools.Click
        DIsplayHotfix_tools()


    End Sub

    Private Sub LicenseInfo_help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LicenseInfo_help.Click
        Dim frm As New frmLicense


        If frm.ShowDialog(Me) Then

        End If

    End Sub

    ''' <summary>
    ''' Writes ListView1 as fixed-width text to a temp file and returns its path, or an empty string
    ''' after an error message. Cells wider than their column wrap onto extra lines inside that
    ''' column.
    ''' </summary>
    Private Function ConvertToFileh() As String
        Dim TempFileName As String = GetTempFileName()
        Dim slist As String
        Try
            NumberOfCols = ListView1.Columns.Count
            Dim Writer As New StreamWriter(TempFileName)
            Dim Colwidths(NumberOfCols - 1) As Integer
            Dim MaxWidths(NumberOfCols - 1) As Integer
            Dim HeaderWidth(NumberOfCols - 1) As Integer
            Dim HeaderText(NumberOfCols - 1) As String
            Dim Cnt As Integer
            For Cnt = 0 To NumberOfCols - 1
                HeaderText(Cnt) = ListView1.Columns(Cnt).Text
                HeaderWidth(Cnt) = ListView1.Columns(Cnt).Text.Length
                Colwidths(Cnt) = 30
                MaxWidths(Cnt) = 0
            Next

            'get column sizes
            Dim i, n As Integer

            For Cnt = 0 To ListView1.Items.Count - 1         'run through rows
                For i = 0 To NumberOfCols - 1               'run through columns
                    If i = 0 Then
                        n = ListView1.Items(Cnt).Text.Length
                    Else
                        ' A row with fewer subitems than columns throws here, and the missing cell
                        ' counts as width 0.
                        Try
                            n = ListView1.Items(Cnt).SubItems(i).Text.Length
                        Catch ex As Exception
                            n = 0
                        End Try
                    End If
                    If n > MaxWidths(i) Then MaxWidths(i) = n
                Next
            Next
            'set limits on column sizes
            For Cnt = 0 To NumberOfCols - 1
                ' Width rules: if every cell is shorter than the header, the width is the header
                ' length + 1; otherwise it is the longest cell + 1 when that is under 30, else 40.
                ' For example, header "Name" (4) with a longest cell of 12 gives width 13.
                If MaxWidths(Cnt) < HeaderWidth(Cnt) Then
                    Colwidths(Cnt) = HeaderWidth(Cnt) + 1
                Else
                    'Don't allow colwidth above some maximum.
                    If MaxWidths(Cnt) < 30 Then
                        Colwidths(Cnt) = MaxWidths(Cnt) + 1
                    Else
                        Colwidths(Cnt) = 40
                    End If
                End If
            Next

            ' Set after the loop, so the last column is always 80 wide whatever its contents.
            Colwidths(NumberOfCols - 1) = 80

            slist = String.Empty

            Dim o As Integer
            For o = 0 To NumberOfCols - 1
                ' PadRight never truncates, so a header longer than its width pushes the following
                ' headers to the right.
                HeaderText(o) = HeaderText(o).PadRight(Colwidths(o))
                slist = slist & HeaderText(o)
            Next
            Writer.WriteLine(slist)
            Dim DeviceNAme As String
            Dim ii As Integer
            For o = 0 To ListView1.Items.Count - 1
                Dim ColWords(NumberOfCols - 1) As String
                Dim NewColWords(NumberOfCols - 1) As String
                Dim UsedColWords As String = String.Empty
                For ii = 0 To NumberOfCols - 1
                    If ii = 0 Then
                        DeviceNAme = ListView1.Items(o).Text
                    Else
                        Try
                            DeviceNAme = ListView1.Items(o).SubItems(ii).Text
                        Catch ex As Exception
                            DeviceNAme = ""
                        End Try
                    End If

                    ColWords(ii) = DeviceNAme
                Next

                Dim TempWord As String
                Dim y As Integer

                ' Each pass writes one physical line: every cell contributes up to its column
                ' width and keeps the rest in ColWords. The loop repeats until all the remainders
                ' are empty.
                Do

                    For ii = 0 To ColWords.Length - 1
                        TempWord = ColWords(ii)
                        'if the word is longer than the width we set for the column, break it
                        If TempWord.Length > Colwidths(ii) Then
                            Dim NewWord1 As String = TempWord
                            NewWord1 = Mid(TempWord, 1, Colwidths(ii))
                            'look for suitable place to break word
                            Dim LastBreak, LastDash, LastSlash, Lastcomma, LastSpace As Integer
                            LastSpace = NewWord1.LastIndexOf(" ")
                            Lastcomma = NewWord1.LastIndexOf(",")
                            LastDash = NewWord1.LastIndexOf("-")
                            LastSlash = NewWord1.LastIndexOf("/")

                            ' Breaks after the last space, comma, dash or slash that fits; if
                            ' there is none, or it sits at index 0, the cut falls at the full
                            ' width. E.g. width 13 and "alpha beta gamma": the last space of
                            ' "alpha beta ga" is at index 10, so "alpha beta" prints and " gamma"
                            ' carries over.
                            LastBreak = 0
                            If LastSpace > LastBreak Then LastBreak = LastSpace
                            If Lastcomma > LastBreak Then LastBreak = Lastcomma
                            If LastDash > LastBreak Then LastBreak = LastDash
                            If LastSlash > LastBreak Then LastBreak = LastSlash

                            If LastBreak = 0 Then
                                LastBreak = Colwidths(ii)
                            End If
                            ColWords(ii) = Mid(TempWord, LastBreak + 1, TempWord.Length)
                            TempWord = Mid(TempWord, 1, LastBreak)
                            TempWord = TempWord.PadRight(Colwidths(ii))
                        Else
                            ' A cell that fits is padded and its remainder cleared, so on later
                            ' wrap lines it prints only blanks.
                            TempWord = TempWord.PadRight(Colwidths(ii))
                            ColWords(ii) = String.Empty
                        End If
                        NewColWords(ii) = TempWord

                    Next
                    Dim slist2 As String = String.Empty
                    For y = 0 To NewColWords.Length - 1
                        slist2 = slist2 & NewColWords(y)
                    Next
                    Writer.WriteLine(slist2)
                    UsedColWords = String.Empty
                    For y = 0 To ColWords.Length - 1
                        UsedColWords = UsedColWords & ColWords(y)
                    Next

                Loop While UsedColWords.Length > 0
            Next

            Writer.Close()

            Dim psi As New System.Diagnostics.ProcessStartInfo("notepad.exe")
            psi.WindowStyle = ProcessWindowStyle.Normal

            psi.Arguments = TempFileName
            ' The file is left on disk; MakePrintDoc deletes it after reading it.
            ConvertToFileh = TempFileName

        Catch ex As Exception
            MsgBox("Error spooling print job.  Try saving the out put first")
            ConvertToFileh = ""
        End Try


    End Function


    ''' <summary>
    ''' Writes each row as one "Column:Value" line per column, with blank lines between rows, and
    ''' returns the temp path. On an error it shows and logs the message and returns Nothing.
    ''' </summary>
    Private Function ConvertToFile_REMOVE() As String
        Try

            Dim TempFileName As String = GetTempFileName()
            Dim print_string As String

            Dim writer As New StreamWriter(TempFileName)

            Dim i As Integer
            Dim col As Integer
            Dim header_string As String
            For i = 0 To ListView1.Items.Count - 1
                For col = 0 To ListView1.Columns.Count - 1
                    print_string = String.Empty
                    If col = 0 Then
                        header_string = ListView1.Columns(col).Text _
                            & ":" & ListView1.Items(i).Text
                        print_string = header_string
                    Else
                        header_string = ListView1.Columns(col).Text _
                            & ":" & ListView1.Items(i).SubItems(col).Text
                        print_string = print_string & vbTab & header_string
                    End If
                    writer.WriteLine(header_string)
                Next
                writer.WriteLine(vbCrLf)
                writer.WriteLine(vbCrLf)
            Next
            writer.Close()

            ConvertToFile_REMOVE = TempFileName


        Catch ex As Exception
            MsgBox("Error creating temporary print file " & ex.Message)
            ZAddtolog("Error creating temporary print file " & ex.Message)

        End Try

    End Function
    ''' <summary>
    ''' The chosen settings are kept in zDoc, which MakePrintDoc applies to each new pdoc; Cancel
    ''' leaves zDoc unchanged.
    ''' </summary>
    Private Sub pagesetup_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pagesetup_file.Click
        Dim dlgPageSetup As New PageSetupDialog
        With dlgPageSetup
            .Document = pdoc
            .PageSettings = pdoc.DefaultPageSettings

        End With


        If dlgPageSetup.ShowDialog() = DialogResult.OK Then
            zDoc = dlgPageSetup.PageSettings
        End If
    End Sub

    Private Sub ppreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppreview.Click
        ' pdoc is rebuilt from the current list before every preview, so the preview always
        ' matches what ListView1 shows now.
        If Not MakePrintDoc() Then Exit Sub

        PrintPreviewDialog1.Document = pdoc

        PrintPreviewDialog1.ShowDialog()

    End Sub

    ''' <summary>
    ''' pdoc becomes a TextDocument of the device list as ConvertToFileh lays it out, with the page
    ''' settings of Page Setup. False when the list could not be written out.
    ''' </summary>
    Private Function MakePrintDoc() As Boolean
        ' An empty path from ConvertToFileh means the list could not be written out.
        Dim temp As String = ConvertToFileh()
        If temp.Length = 0 Then Return False
        Dim Inline As String

        ' Read the file
        Dim fileReader As New System.IO.StreamReader(temp)
        Dim printReady() As String
        Inline = fileReader.ReadLine()

        ' printReady grows by one slot per line read, and ReDim Preserve keeps the lines already
        ' stored.
        While Not Inline Is Nothing

            ' I have to create the Document string array
            If printReady Is Nothing Then
                ReDim printReady(0)
            Else
                ReDim Preserve printReady(printReady.Length)
            End If

            printReady(printReady.Length - 1) = Inline
            Inline = fileReader.ReadLine()

        End While
        fileReader.Close()
        Try
            ' The temp file is only needed until its lines are in memory, so a failed delete is
            ' ignored.
            File.Delete(temp)
        Catch ex As Exception

        End Try

        Try
            pdoc = New TextDocument(printReady)   ' here I obtain the Document object
        Catch ex As Exception
            MsgBox("Error " & ex.Message)

        End Try

        ' Applies the settings last chosen in pagesetup_file_Click to the new document.
        pdoc.DefaultPageSettings = zDoc
        Return True

    End Function

    ''' <summary>
    ''' Called once per page. It draws a red band across the top margin holding the page number,
    ''' date and heading, then prints lines starting at theDocument.offset. The offset and
    ''' Pagenumber persist on the TextDocument between calls, which is how each page carries on
    ''' where the previous one stopped.
    ''' </summary>
    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdoc.PrintPage
        Dim theDocument As TextDocument
        Dim Fontsize As Single = 8
        Try
            theDocument = CType(sender, TextDocument)
        Catch ex As Exception
            MsgBox("Error printing " & ex.Message)
            Exit Sub
        End Try

        Dim actualFont As New Font("Courier New", 8)
        Dim strFormat As New StringFormat(StringFormatFlags.NoClip)
        Dim curY As Single
        Dim curX As Single
        Dim LineHeight As Single

        curX = e.MarginBounds.Left
        curY = e.MarginBounds.Top + 5
        LineHeight = actualFont.GetHeight(e.Graphics)

        theDocument.Pagenumber += 1
        Dim landscape As Integer
        If theDocument.DefaultPageSettings.Landscape Then landscape = 1

        Dim pen As New Pen(Color.OrangeRed, 4)
        e.Graphics.FillRectangle(Brushes.OrangeRed, 0, 0, e.PageBounds.Right, e.MarginBounds.Top + 4)

        e.Graphics.DrawString("Date:" & DateTime.Now.ToString, actualFont, Brushes.Black, _
        (e.PageBounds.Right) - (DateTime.Now.ToString.Length * LineHeight), 4)

        e.Graphics.DrawString("Page:" & theDocument.Pagenumber.ToString, actualFont, Brushes.Black, 5, 5)
        Dim heading As String = "LANBrowser Device List"
        e.Graphics.DrawString(heading, actualFont, Brushes.Black, _
            (e.PageBounds.Right / 2) - ((heading.Length / 2) * Fontsize) _
            , 20)
        Do
            e.Graphics.DrawString(theDocument.text(theDocument.offset), _
                actualFont, Brushes.Black, curX, curY)
            theDocument.offset += 1
            curY += LineHeight
        Loop Until ((curY + LineHeight) > e.MarginBounds.Bottom) _
            Or (theDocument.offset > theDocument.text.GetUpperBound(0))

        ' HasMorePages asks the printing system for another PrintPage call while lines remain;
        ' after the last page, both counters return to 0.
        If theDocument.offset <= theDocument.text.GetUpperBound(0) Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            ' Reset printer offset for the next document
            theDocument.offset = 0
            theDocument.Pagenumber = 0
        End If
        actualFont.Dispose()
        strFormat.Dispose()
        pen.Dispose()
    End Sub


    ''' <summary>
    ''' Saves ListView1 as tab-separated lines in DefDir, then sets the AutoLoad registry values to
    ''' point at the file. The name joins day, month, hour, minute and second without padding, so
    ''' day 3, month 11 at 14:05:09 gives "3111459.txt".
    ''' </summary>
    Private Sub SaveAutoLoad()
        If ListView1.Items.Count = 0 Then
            MsgBox("Nothing to save!")
            Exit Sub
        End If

        Dim LoadFile As String = DefDir & System.DateTime.Now.Day.ToString _
                & System.DateTime.Now.Month.ToString _
                & System.DateTime.Now.Hour.ToString _
                & System.DateTime.Now.Minute.ToString _
                & System.DateTime.Now.Second.ToString _
                & ".txt"
        Try
            Dim ld As String = LoadFile
            Dim writer As New StreamWriter(ld)
            Dim cnt As Integer
            Dim i As Integer
            Dim Linedata As String
            For cnt = 0 To ListView1.Items.Count - 1
                Linedata = ""

                For i = 0 To ListView1.Columns.Count - 1

                    If i = 0 Then
                        Linedata = ListView1.Items(cnt).Text
                    Else
                        Try
                            ' A missing subitem is written as a single space, so every line has
                            ' one field per column.
                            Linedata = Linedata & vbTab & ListView1.Items(cnt).SubItems(i).Text
                        Catch ex As Exception
                            Linedata = Linedata & vbTab & " "
                        End Try
                    End If
                Next
                writer.WriteLine(Linedata)
            Next
            writer.Close()
            ' The registry values are set only after the file has been fully written and closed; a
            ' failure before that leaves them unchanged.
            SetRegValue(AppRegParmPath, "AutoLoad", "1")
            SetRegValue(AppRegParmPath, "AutoLoadFileName", ld)

        Catch ex As Exception
            MsgBox("Error saving " & LoadFile & ".  " & ex.Message)

        End Try

    End Sub


    Private Sub autoload_save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles autoload_save.Click
        SaveAutoLoad()
    End Sub

    ''' <summary>
    ''' A tick that finds vtimer set returns at once, so VerifyIt2 is not entered again from a later
    ''' tick; the timer is then disabled.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If vtimer Then Exit Sub
        vtimer = True
        VerifyIt2()
        Timer2.Enabled = False

    End Sub
    ''' <summary>
    ''' Every ThreadStatus event marks its task finished, whatever the value of s.
    ''' </summary>
    Private Sub Comply_threadStatus(ByVal s As Integer, ByVal taskid As Integer) Handles Comply.ThreadStatus
        SetTaskStatus(taskid, LANBRowser.GLobals.TaskStatuses.finished)
    End Sub
    ''' <summary>
    ''' Appends each compliance message as one line to the task's log file; every error is
    ''' swallowed.
    ''' </summary>
    Private Sub Comply_Statusmsg(ByVal s As String, ByVal taskid As Integer) Handles Comply.MsgStatus
        Try
            Dim fs As FileStream
            Dim myNum As Integer = taskid
            Dim logfile = GetTaskLogFile(myNum)
            Try
                fs = New FileStream(logfile, FileMode.Append)
            Catch ex As Exception
                fs = New System.IO.FileStream(logfile, FileMode.Create)
            End Try
            Dim sr As New StreamWriter(fs)

            sr.WriteLine(s)
            sr.Close()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Assigned a new instance on each DoComply call; its MsgStatus and ThreadStatus events are
    ''' handled by Comply_Statusmsg and Comply_threadStatus.
    ''' </summary>
    Dim WithEvents Comply As W32Compliance
    ''' <summary>
    ''' Builds a parameter file for W32Compliance with ten KEY=value lines taken from
    ''' OtherParameters indices 0 to 9, followed by one DEVICE= line per device in upper case. It
    ''' then registers the task, calls Comply.Doit, deletes the file and marks the task finished.
    ''' </summary>
    Private Sub DoComply()
        'get the rest of the parameters
        Dim taskid As Integer

        Try
            DetailedQuery = "COMPLIANCE"
            Dim Dev As String
            Dim DevArray(GlobalCollection.Count - 1) As String
            Dim x As Integer = 0
            Dim searchstuff1 As SearchParameters = SearchStuff

            Dim tempfileName As String
            tempfileName = GetTempFileName()
            Dim sr As New StreamWriter(tempfileName)
            ' If OtherParameters has fewer than ten entries, the lines before the missing one are
            ' written and the rest are skipped, with a warning in the log.
            Try
                sr.WriteLine("OS=" & searchstuff1.OtherParameters(0))
                sr.WriteLine("SERVICEPACKS=" & searchstuff1.OtherParameters(1))
                sr.WriteLine("PARTITIONS=" & searchstuff1.OtherParameters(2))
                sr.WriteLine("PROGRAMS=" & searchstuff1.OtherParameters(3))
                sr.WriteLine("RAM=" & searchstuff1.OtherParameters(4))
                sr.WriteLine("SERVICES=" & searchstuff1.OtherParameters(5))
                sr.WriteLine("VOLUMES=" & searchstuff1.OtherParameters(6))
                sr.WriteLine("PRIMARYDEVICE=" & searchstuff1.OtherParameters(7))
                sr.WriteLine("CPU=" & searchstuff1.OtherParameters(8))
                sr.WriteLine("WMI=" & searchstuff1.OtherParameters(9))
            Catch ex As Exception
                ZAddtolog("Compliance1: Waring " & ex.Message)

            End Try

            Dim ii As Integer = 0
            For Each Dev In GlobalCollection
                Dim dev1 As String = Dev.ToUpper
                DevArray(ii) = dev1
                ii += 1
                sr.WriteLine("DEVICE=" & dev1)
            Next

            sr.Close()
            ' The devices are already in DevArray and in the file, so the shared collection is
            ' emptied and released before the run.
            GlobalCollection.Clear()
            GlobalInUse = False
            taskid = AddtoTaskListLocal("Compliance", "Compliance")

            CreateRefreshFile(taskid, "COMPLIANCE", DevArray, searchstuff1)

            Comply = New W32Compliance(tempfileName, taskid)
            ShowTaskList(DetailedQuery)
            Comply.Doit()
            Try
                System.IO.File.Delete(tempfileName)
            Catch ex As Exception

            End Try
            SetTaskStatus(taskid, TaskStatuses.finished)


        Catch ex As Exception
            ' taskid is still 0 if the failure happened before AddtoTaskListLocal.
            AddTaskinfo(taskid, "Error during compliance " & ex.Message)
            SetTaskStatus(taskid, TaskStatuses.finished)

        End Try
    End Sub


End Class
