' Turns tab-separated report files into a ListView grid and offers several ways to view or export
' it. Column-setup methods set the window title and add ListView1 headers for one report kind
' (network, event log, connections, shares, disks). Loader methods then read ReportFile line by
' line into rows, pick an icon per row, mark the MyReportID task completed, show the form and call
' ShowCount. The event-log loader pads rows to the current column count, so its headers must exist
' before loading. The handlers that follow act on the loaded rows: sorting, a details window, a
' full-detail Notepad export, toolbar commands, and refresh or cleanup driven by the shared
' Resubmitting flag.
Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


    ''' <summary>
    ''' Adds twelve network columns to any existing ones; a width of -2 makes WinForms size each
    ''' column to its header text.
    ''' </summary>
    Private Sub Processnetinfo0()
        Text = "Network Information"

        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Network Card", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("IP Address", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("SubnetMask", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("DefaultGateway", -2, HorizontalAlignment.Center)
        ListView1.Columns.Add("DomainName", -2, HorizontalAlignment.Center)
        ListView1.Columns.Add("DHCP", -2, HorizontalAlignment.Center)
        ListView1.Columns.Add("DHCP Server", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("HostName", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Domain SearchList", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("DNS Servers", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("WINS Servers", -2, HorizontalAlignment.Left)
        ShowCount()


    End Sub

    ''' <summary>
    ''' The order of these eleven headers matters to ProcessEventLogs: it reads the status from
    ''' field 2 ("Status"), pads suspect rows to exactly this column count, and widens the last
    ''' column ("Text") to 500.
    ''' </summary>
    Private Sub ProcessEventlogs0()

        ListView1.View = View.Details
        ListView1.MultiSelect = True
        ListView1.LabelEdit = False

        Me.Text = "Eventlog Report"

        ListView1.FullRowSelect = True
        '=======================================
        'define all the headers
        '=======================================

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Eventlog", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Status", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Date", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Time", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Source", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Category", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Event", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Computer", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("User", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Text", -2, HorizontalAlignment.Left)

        Dim EventFile As Long
        Dim i As Integer

    End Sub

    ''' <summary>
    ''' Seven connection columns, with the time, idle and guest figures right-aligned; unlike the
    ''' other setups this one leaves FullRowSelect at its default.
    ''' </summary>
    Private Sub ProcessConnectionslogs0()
        Me.Text = "Connections"
        ListView1.View = View.Details
        ListView1.MultiSelect = True
        ListView1.LabelEdit = False
        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Remote Machine", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Remote User", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Opens", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Time", -2, HorizontalAlignment.Right)
        ListView1.Columns.Add("Idle Time", -2, HorizontalAlignment.Right)
        ListView1.Columns.Add("Guest", -2, HorizontalAlignment.Right)

        Dim i As Integer
    End Sub


    ''' <summary>
    ''' Each report line becomes one row whose cells follow the tab-separated fields in order, the
    ''' first field filling the Device column; every row gets icon 11 and no line is skipped, so an
    ''' empty line yields a row with one blank cell.
    ''' </summary>
    Private Sub ProcessConnections()
        Dim inputline As String
        Dim sr As IO.StreamReader
        GLobals.AddTaskinfo(MyReportID, "Reading Report File ")
        Dim i As Integer

        Dim startingline As String
        Dim SplitArray() As String
        Dim li As ListViewItem

        Try
            ' open file
            sr = New IO.StreamReader(ReportFile)

            i = 0
            inputline = sr.ReadLine

            Do While Not inputline Is Nothing
                startingline = inputline
                ' A failure on one line shows a message and the loop moves on to the next line,
                ' keeping rows already added.
                Try
                    SplitArray = startingline.Split(vbTab)
                    li = New ListViewItem(SplitArray)
                    li.ImageIndex = 11

                    ListView1.Items.Add(li)

                    i = i + 1
                Catch ex As Exception
                    MsgBox("Error enumerating Connections: " & ex.Message)
                End Try
                inputline = sr.ReadLine
            Loop
            sr.Close()
        Catch ex As Exception
            MsgBox("Connection Error: " & ex.ToString)
        End Try

        GLobals.SetTaskStatus(MyReportID, GLobals.TaskStatuses.Completed)
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()
    End Sub

    ''' <summary>
    ''' Clears existing columns first, so calling this again does not stack duplicate headers; index
    ''' 5 ("Share Permissions") is the field ProcessShareInformation reformats.
    ''' </summary>
    Private Sub ProcessShareslogs0()
        Text = "Share Information"
        ListView1.View = View.Details
        ListView1.MultiSelect = True
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        ListView1.Columns.Clear()

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Share", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Path", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Share Type", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Comment", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Share Permissions", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("NTFS Permissions", -2, HorizontalAlignment.Left)

        Dim i As Integer
    End Sub

    Private Sub ProcessShareInformation()
        Dim ShareInformationLine As String
        Dim sr As IO.StreamReader
        GLobals.AddTaskinfo(MyReportID, "Reading Report File ")
        Dim i As Integer

        Dim startingline As String
        Dim SplitArray() As String
        Dim li As ListViewItem

        Try
            ' open file
            sr = New IO.StreamReader(ReportFile)

            i = 0
            ShareInformationLine = sr.ReadLine

            Do While Not ShareInformationLine Is Nothing
                startingline = ShareInformationLine
                Try
                    SplitArray = startingline.Split(vbTab)
                    li = New ListViewItem(SplitArray)

                    ' The upper-cased first field is searched anywhere for "ERROR" (InStr returns
                    ' 0 when absent), so a device cell such as "Error: access denied" gets icon 17
                    ' and all other rows get 13.
                    If InStr(SplitArray(0).ToUpper, "ERROR") > 0 Then
                        li.ImageIndex = 17
                    Else
                        li.ImageIndex = 13
                    End If

                    ' Only lines with at least six fields have permissions to reformat; each
                    ' "Accessrights" gets a line break before it, so "Accessrights A Accessrights
                    ' B" becomes two lines. When the text began with that word, Mid from position
                    ' 3 drops the leading two-character CRLF.
                    If SplitArray.Length > 5 Then
                        Dim TempData As String
                        TempData = SplitArray(5)
                        TempData = TempData.Replace("Accessrights", vbCrLf & "Accessrights")
                        If InStr(TempData, vbCrLf) = 1 Then
                            TempData = Mid(TempData, 3, TempData.Length)
                        End If
                        SplitArray(5) = TempData
                        ' The ListViewItem was built from the array before this edit, so changing
                        ' SplitArray alone would not change the visible cell; the subitem is set
                        ' directly.
                        li.SubItems(5).Text = TempData

                    End If
                    ListView1.Items.Add(li)

                Catch ex As Exception
                    MsgBox("Sheare error: " & ex.Message)
                End Try
                ShareInformationLine = sr.ReadLine
            Loop
            sr.Close()
        Catch ex As Exception
            MsgBox(String.Format("The process failed: {0}", ex.ToString))
        End Try


        SetTaskStatus(MyReportID, TaskStatuses.Completed)
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()

        ShowCount()
    End Sub

    ''' <summary>
    ''' Whitespace-only lines are skipped. DoEvents after each kept line lets the form repaint and
    ''' respond while a large log loads.
    ''' </summary>
    Private Sub ProcessEventLogs()

        Dim EventLogLine As String
        Dim sr As IO.StreamReader
        GLobals.AddTaskinfo(MyReportID, "Reading Report File ")
        Dim i As Integer

        Dim startingline As String
        Dim SplitArray() As String
        Dim li As ListViewItem
        Dim Mcc As Integer
        Dim LI2 As ListViewItem
        Try
            ' open file
            sr = New IO.StreamReader(ReportFile)
            i = 0
            EventLogLine = sr.ReadLine
            Do While Not EventLogLine Is Nothing
                If Trim(EventLogLine).Length > 0 Then
                    Application.DoEvents()

                    startingline = EventLogLine
                    Try
                        SplitArray = startingline.Split(vbTab)
                        Dim Zzz As Boolean
                        Zzz = False
                        ' A line is treated as suspect only when it has more than five fields and
                        ' field 4 (Time) is empty, which the existing note ties to stray line
                        ' breaks splitting an entry.
                        If SplitArray.Length > 5 Then
                            Zzz = (SplitArray(4).Length = 0)
                        End If

                        If Zzz Then
                            '-may have been invalid username because to many CRLF

                            ReDim Preserve SplitArray(ListView1.Columns.Count - 1)

                            For Mcc = 0 To SplitArray.Length - 1
                                If SplitArray(Mcc) Is Nothing Then SplitArray(Mcc) = String.Empty
                            Next

                            li = New ListViewItem(SplitArray)

                            ' Suspect rows get icon 17 and are not counted in i.
                            li.ImageIndex = 17
                            ListView1.Items.Add(li)
                        Else
                            LI2 = New ListViewItem(SplitArray)

                            ' The upper-cased status picks icons 2 to 6, and both spellings of
                            ' each audit status share an icon. Any other status leaves the row
                            ' without an icon set. A line with fewer than three fields throws
                            ' here, and the inner Catch reports it and skips the line.
                            Select Case SplitArray(2).ToUpper
                                Case "ERROR"
                                    LI2.ImageIndex = 2
                                Case "WARNING"
                                    LI2.ImageIndex = 3
                                Case "INFORMATION"
                                    LI2.ImageIndex = 4
                                Case "AUDIT_FAILURE", "FAILUREAUDIT"
                                    LI2.ImageIndex = 5
                                Case "AUDIT_SUCCESS", "SUCCESSAUDIT"
                                    LI2.ImageIndex = 6
                            End Select

                            ListView1.Items.Add(LI2)
                            i = i + 1
                        End If

                    Catch ex As Exception
                        MsgBox("Error: " & ex.Message)

                    End Try

                End If

                EventLogLine = sr.ReadLine
            Loop
            sr.Close()
        Catch ex As Exception
            MsgBox(String.Format("The process failed: {0}", ex.ToString))
        End Try

        GLobals.SetTaskStatus(MyReportID, GLobals.TaskStatuses.Completed)
        GLobals.AddTaskinfo(MyReportID, "Completed")
        Me.Show()


        ' Runs after Show, so the columns are visible when resized: every column except the last
        ' becomes 200 wide and the last 500.
        For i = 0 To ListView1.Columns.Count - 2
            ListView1.Columns(i).Width = 200
        Next
        ListView1.Columns(ListView1.Columns.Count - 1).Width = 500
        ShowCount()

    End Sub
    ''' <summary>
    ''' Device gets a fixed 400 width while the other eight columns auto-size to their headers and
    ''' are right-aligned.
    ''' </summary>
    Private Sub ProcessDiskInformation0()
        Me.Text = "Disk Information"
        ListView1.View = View.Details
        ListView1.MultiSelect = True
        ListView1.LabelEdit = False
        ListView1.FullRowSelect = True
        ListView1.Columns.Add("Device", 400, HorizontalAlignment.Left)
        ListView1.Columns.Add("Drive", -2, HorizontalAlignment.Right)
        ListView1.Columns.Add("Label", -2, HorizontalAlignment.Right)
        ListView1.Columns.Add("Volume Type", -2, HorizontalAlignment.Right)
        ListView1.Columns.Add("File System", -2, HorizontalAlignment.Right)
        ListView1.Columns.Add("Total Space", -2, HorizontalAlignment.Right)
        ListView1.Columns.Add("Used Space", -2, HorizontalAlignment.Right)
        ListView1.Columns.Add("% Free", -2, HorizontalAlignment.Right)
        ListView1.Columns.Add("% Used", -2, HorizontalAlignment.Right)

        Dim i As Integer
    End Sub

    ''' <summary>
    ''' Unlike the other loaders, there is no per-line Try here. A line with fewer than two fields
    ''' throws at SplitArray(1), and the outer Catch stops reading the rest of the file while
    ''' keeping rows already added.
    ''' </summary>
    Private Sub ProcessDiskInformation()
        GLobals.AddTaskinfo(MyReportID, "Reading Report File ")
        Dim i As Integer

        Dim DiskInformationLine As String
        Dim sr As IO.StreamReader
        Dim startingline As String
        Dim SplitArray() As String
        Dim li As ListViewItem

        Try
            ' open file
            sr = New IO.StreamReader(ReportFile)
            i = 0
            DiskInformationLine = sr.ReadLine
            Do While Not DiskInformationLine Is Nothing
                startingline = DiskInformationLine

                SplitArray = startingline.Split(vbTab)

                li = New ListViewItem(SplitArray)

                ' InStr = 1 requires the Drive field to start with "ERROR" (case-insensitive),
                ' giving icon 2; a field that only contains it later keeps the disk icon 14.
                If InStr(SplitArray(1).ToUpper, "ERROR") = 1 Then
                    li.ImageIndex = 2
                Else
                    li.ImageIndex = 14
                End If
                ListView1.Items.Add(li)
                DiskInformationLine = sr.ReadLine
            Loop

            sr.Close()
        Catch ex As Exception
            ' sr is still Nothing if the constructor itself failed, so the check avoids a second
            ' exception inside the handler.
            If Not sr Is Nothing Then sr.Close()
            MsgBox(String.Format("The process failed: {0}", ex.ToString))
        End Try

        GLobals.SetTaskStatus(MyReportID, GLobals.TaskStatuses.Completed)
        GLobals.AddTaskinfo(MyReportID, "Completed")



        ' Here widths are set before Show, and every column, the Device column included, ends up
        ' 200 wide, overriding its setup width of 400.
        For i = 0 To ListView1.Columns.Count - 1
            ListView1.Columns(i).Width = 200
        Next
        Me.Show()

        ShowCount()


    End Sub

    Private Sub Process1_Exited(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub


#Region "Form Control"


    ''' <summary>
    ''' Runs only when isRefreshAvailable allows it. Resubmitting is set before closing so CloseDown
    ''' keeps the refresh file, then the task file is deleted and the status set to ReStarting. Any
    ''' exception is only logged, and the form then stays open.
    ''' </summary>
    Private Sub lbRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbRefresh.Click
        Try
            If isRefreshAvailable(MyReportID) Then
                Resubmitting = True
                DeleteTaskFile(MyReportID)
                SetTaskStatus(MyReportID, TaskStatuses.ReStarting)
                Me.Close()
            End If

        Catch exe As Exception
            GLobals.ZAddtolog("Refresh warning " & exe.Message)
        End Try

    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick

        ' Clicking the current sort column flips its direction, while clicking a new column starts
        ' it ascending; ListView1.Sort then reorders with the updated SortColumn and Order.
        If e.Column = LVwColumnsorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If (LVwColumnsorter.Order = SortOrder.Ascending) Then
                LVwColumnsorter.Order = SortOrder.Descending
            Else
                LVwColumnsorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            LVwColumnsorter.SortColumn = e.Column
            LVwColumnsorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        ListView1.Sort()
    End Sub

    ''' <summary>
    ''' Builds one "Header:Value" line per column for the first selected row. For example,
    ''' Device/Drive with PC1/C: gives "Device:PC1" then "Drive:C:". With rows but no selection,
    ''' SelectedItems(0) throws and the outer Catch shows the error message.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Dim FormD As frmDetails
        If ListView1.Items.Count = 0 Then Exit Sub

        Dim i As Integer
        Dim t As String
        Dim SelectedTextLine As String = ""
        FormD = New frmDetails
        Dim k As Integer
        Try
            k = ListView1.SelectedItems(0).Index
            For i = 0 To ListView1.Columns.Count - 1
                t = ListView1.Columns(i).Text

                ' Column 0 comes from the item's own Text and the rest from SubItems; a cell that
                ' cannot be read shows "N/A" instead of aborting the whole window.
                If i = 0 Then
                    Try
                        SelectedTextLine = ListView1.Items(k).Text
                    Catch
                        SelectedTextLine = "N/A"
                    End Try
                Else
                    Try
                        ' A column headed exactly "PERMISSIONS", in any case, starts its value on
                        ' a new line so multi-line permission text lines up below the header.
                        If t.ToUpper = "PERMISSIONS" Then
                            SelectedTextLine = vbCrLf
                        Else
                            SelectedTextLine = String.Empty
                        End If
                        SelectedTextLine = SelectedTextLine & ListView1.Items(k).SubItems(i).Text

                    Catch
                        SelectedTextLine = "N/A"
                    End Try
                End If

                FormD.TextBox2.Text = FormD.TextBox2.Text & t & ":" & SelectedTextLine & vbCrLf
            Next

            FormD.Show()
        Catch
            MsgBox("Error opening details")

        End Try

    End Sub

    ''' <summary>
    ''' The refresh-file deletion has its own Try, so a failure there still lets the task file be
    ''' deleted. When Resubmitting is set, the refresh file is kept and only the task file goes. All
    ''' errors are swallowed silently.
    ''' </summary>
    Private Sub CloseDown()
        Try
            If Not Resubmitting Then
                'we are only keeping one copy per machine/type. 
                'this prys it from the original
                Try
                    GLobals.DeleteRefreshFile(MyReportID)

                Catch ex As Exception

                End Try

            End If
            GLobals.DeleteTaskFile(MyReportID)    'remove the task file was compleled
        Catch ex As Exception

        End Try


    End Sub


#End Region


    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        Me.Close()
    End Sub

    Private Sub TB_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TB.ButtonClick

        ' Matches the upper-cased button caption with its & mnemonic. Save works with or without
        ' the ampersand, while other captions must match exactly; unmatched buttons do nothing.
        Select Case e.Button.Text.ToUpper
            Case "&SAVE", "SAVE"
                Saveit()
            Case "&EXIT"
                Me.Close()

            Case "PA&GE SETUP"
                ppageSetup()

            Case "&PRINT"

                pprint()

            Case "&FULL DETAIL"
                show_fullDetail()

            Case "PRINT PRE&VIEW"
                pprintpreview()


        End Select

    End Sub


    'allows for user to see all apps installed on all machines in report
    Private Sub ShowInstalledAppsSummary(ByVal ReportFilename As String)
        ' Appends to the file because the True flag opens it in append mode. It writes a
        ' device/application listing, then the devices for each distinct application, then a count
        ' per application. Column 1 of each row is treated as the application name. An item
        ' lacking that subitem throws and ends the summary through the Catch, which closes the
        ' writer and logs.
        Dim outfile As String = ReportFilename
        Dim sw As System.IO.StreamWriter
        Dim i As Integer
        Dim TmpSpacers As Integer
        Dim tmpStr As String

        Dim appnames() As String
        Dim appcount() As Integer

        Dim k As Integer
        Dim j As Integer

        Try

            sw = New System.IO.StreamWriter(outfile, True)
            TmpSpacers = 50
            For i = 0 To ListView1.Items.Count - 1
                Try
                    tmpStr = ListView1.Items(i).Text
                    ' Pads names to 40 characters, so "PC1" is followed by 37 spaces. Math.Max
                    ' keeps the count at zero for longer names, because Space rejects negatives.
                    ' This first value, taken from the row text, is used only to pad the header
                    ' line written for row 0.
                    TmpSpacers = Math.Max(0, 40 - tmpStr.Length)

                Catch ex As Exception
                    TmpSpacers = 20
                End Try

                If i = 0 Then sw.WriteLine(ListView1.Columns.Item(0).Text & Space(TmpSpacers) & ListView1.Columns.Item(1).Text)
                Try
                    TmpSpacers = Math.Max(0, 40 - ListView1.Items(i).Text.Length)

                Catch ex As Exception
                    TmpSpacers = 20
                End Try
                sw.WriteLine(ListView1.Items(i).Text & Space(TmpSpacers) & ListView1.Items(i).SubItems(1).Text)

            Next
            sw.WriteLine("")
            sw.WriteLine("---------   Summary of Installed Programs ---------")
            Dim NameofApps As String
            For i = 0 To ListView1.Items.Count - 1
                ' Names are compared upper-cased, so "Excel" and "EXCEL" group together in
                ' first-seen order. With no rows, appnames stays Nothing, the Length access after
                ' the loop throws, and the Catch logs it.
                NameofApps = ListView1.Items(i).SubItems(1).Text.ToUpper
                If appnames Is Nothing Then
                    ReDim appnames(0)
                    appnames(0) = NameofApps
                Else

                    Dim OldSizeOfArray As Integer = appnames.Length
                    Dim FoundApp As Boolean = False
                    For k = 0 To appnames.Length - 1
                        If appnames(k) = NameofApps Then
                            FoundApp = True
                            Exit For
                        End If
                    Next k
                    If Not FoundApp Then
                        'Resize i.e copy the old array to new array.
                        ReDim Preserve appnames(OldSizeOfArray)
                        'Assign the new values to the end of the array
                        appnames(OldSizeOfArray) = NameofApps
                    End If
                End If
            Next
            ' appcount runs parallel to appnames, so index j of each array refers to the same
            ' application.
            ReDim appcount(appnames.Length - 1)

            For j = 0 To appnames.Length - 1
                appcount(j) = 0
                sw.WriteLine("Application " & appnames(j) & " is installed on:")
                sw.WriteLine("")
                For i = 0 To ListView1.Items.Count - 1
                    If ListView1.Items(i).SubItems(1).Text.ToUpper = appnames(j).ToUpper Then
                        Dim TmpName As String
                        TmpName = ListView1.Items.Item(i).Text

                        sw.WriteLine(TmpName)
                        appcount(j) = appcount(j) + 1
                    End If
                Next
                sw.WriteLine()

            Next

            sw.WriteLine(vbCrLf)
            sw.WriteLine("********************* Totals ***************" & vbCrLf)

            For i = 0 To appnames.Length - 1
                sw.WriteLine(appcount(i) & " devices have " & appnames(i) & " installed.")
            Next
            sw.Close()
        Catch e As Exception
            If Not sw Is Nothing Then sw.Close()
            GLobals.ZAddtolog("ShowinstalledAppSummary warning " & e.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Writes the grid to a temporary text file and opens it in Notepad. Every cell of each row
    ''' appears as "Header:Value", with a blank line between rows, and unreadable cells become empty
    ''' rather than "N/A".
    ''' </summary>
    Private Sub show_fullDetail()
        Dim i As Integer
        Dim j As Integer

        Dim TempTextFile As String
        Dim sw As System.IO.StreamWriter

        Dim HeaderName As String
        Dim ListRowName As String

        Try
            TempTextFile = GLobals.GetTempTextFileName
            sw = New System.IO.StreamWriter(TempTextFile)

            ' For an InstalledApps report (any case), the new writer is closed at once, leaving
            ' the file empty for ShowInstalledAppsSummary to append its summary to.
            If ReportType.ToUpper = "INSTALLEDAPPS" Then
                sw.Close()
                ShowInstalledAppsSummary(TempTextFile)
            Else

                For j = 0 To ListView1.Items.Count - 1
                    Try
                        HeaderName = ListView1.Columns(0).Text

                    Catch ex As Exception
                        HeaderName = ""
                    End Try
                    Try
                        ListRowName = ListView1.Items(j).Text

                    Catch ex As Exception
                        ListRowName = ""
                    End Try

                    sw.WriteLine(HeaderName & ":" & ListRowName)
                    For i = 1 To ListView1.Columns.Count - 1
                        Try
                            HeaderName = ListView1.Columns(i).Text

                        Catch ex As Exception
                            HeaderName = ""
                        End Try
                        Try
                            ListRowName = ListView1.Items(j).SubItems(i).Text

                        Catch ex As Exception
                            ListRowName = ""
                        End Try

                        sw.WriteLine(HeaderName & ":" & ListRowName)
                    Next
                    sw.WriteLine("")
                Next
                ' The writer is closed before Notepad starts, so all buffered text is flushed to
                ' disk when the file opens.
                sw.Close()
            End If

            ' Starting Notepad has its own Try, so if it fails the file is already written and
            ' only this step is reported.
            Try


                Dim pStartInfo As New System.Diagnostics.ProcessStartInfo("notepad.exe")
                pStartInfo.WindowStyle = ProcessWindowStyle.Normal
                pStartInfo.Arguments = TempTextFile

                System.Diagnostics.Process.Start(pStartInfo)
            Catch ex As Exception
                MsgBox("Error starting Notepad. " & ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Error viewing full detail view.  " & ex.Message)
            GLobals.ZAddtolog("Error viewing full detail view.  " & ex.Message)
        End Try


    End Sub

End Class
