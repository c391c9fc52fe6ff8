' Loads a task's tab-separated report file into the form's list views and displays it. On Load,
' MakeTheReport1 runs only if ReportFile exists; it dispatches on ReportType to one loader per
' report kind, and most branches then call CreateUserMenu. The loaders shown read the file line by
' line, split each line on tabs into one ListViewItem and pick an icon from the row's status text.
' After dispatch, ListView1's rows are cloned into ListView2 if ListView2 is still empty. Load
' then sizes the columns and sets the refresh label from GLobals, keyed by MyReportID.
Imports System.IO

Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form

    'this sub should start the proper report generator based on reportfile type

    Private Sub MakeTheReport1()
        Dim item As ListViewItem
        ' Matching is case-insensitive because ReportType is upper-cased. Some types share a
        ' loader, such as GROUPINFORMATION and LOCALGROUPS. The DOMAINCOMPUTERS, USERINFOSHORT,
        ' group, SERVICES, FILEPROPERTIES, FILECONTENT, SCHEDULEDJOBS and FILECOPY branches do not
        ' call CreateUserMenu.
        Select Case ReportType.ToUpper
            Case "DISK INFORMATION"
                ProcessDiskInformation()
                CreateUserMenu()
            Case "COMPLIANCE"
                docompliancereport2()
                CreateUserMenu()
            Case "SHARE INFORMATION"
                ProcessShareInformation()
                CreateUserMenu()
            Case "SYSTEM UPTIME"
                Processuptime1()
                CreateUserMenu()
            Case "DOMAINCOMPUTERS", "COMPUTERS"
                ProcessDOmainComputers1()

            Case "FILESECURITY"
                processfilesec()
                CreateUserMenu()
            Case "CONNECTIONINFORMATION"
                ProcessConnections()
                CreateUserMenu()
            Case "DOMAIN USER PROPERTIES"
                Processdomuprops1()
                CreateUserMenu()
            Case "PING UTILITIES"
                processping1()
                CreateUserMenu()
            Case "EVENTLOG"
                ' Load resets PrintVertically to False before dispatching, so among these branches
                ' only an EVENTLOG report leaves it True.
                PrintVertically = True
                ProcessEventLogs()
                CreateUserMenu()
            Case "NETWORKINFORMATION"
                Processnetinfo()
                CreateUserMenu()
            Case "LOGGEDONLOCALLY"
                Processlolinfo()
                CreateUserMenu()
            Case "OPENFILES"
                ProcessOpenFiles()
                CreateUserMenu()
            Case "IIS INFORMATION", "IIS"
                ProcessIIS1()
                CreateUserMenu()
            Case "PROCESSES"
                Processinfo()
                CreateUserMenu()
            Case "USERS"
                ProcessSimpleUserlogs1()
                CreateUserMenu()
            Case "DOMAINUSERS"
                ProcessUserInfo()
                CreateUserMenu()
            Case "SEARCH REGISTRY"
                processregsearch1()
                CreateUserMenu()
            Case "LOCAL USERS"
                ProcessUserInfoL()
                CreateUserMenu()
            Case "WMIQUERY"
                ProcessWMIInfo()
                CreateUserMenu()
            Case "USERINFOSHORT"
                ProcessUserinfoShort()
            Case "GROUPINFORMATION"
                ProcessGroupinfo()
            Case "LOCALGROUPS"
                ProcessGroupinfo()
            Case "INSTALLEDAPPS"
                ProcessInstalledApps()
                CreateUserMenu()
            Case "PROGRAM SEARCH"
                ProcessInstalledApps1()
                CreateUserMenu()
            Case "SERVICES"
                ProcessServices()

            Case "FILEPROPERTIES"
                DisplayFileProps()

            Case "FILECONTENT"
                DisplayFilecont()
            Case "SCHEDULEDJOBS"
                ProcessJOBS()
            Case "CPU UTILIZATION"
                ProcessCpuUtil()
                CreateUserMenu()
            Case "DISPLAYHOTFIX"
                DisplayHotfix()
                CreateUserMenu()
            Case "SEARCHFORHOTFIX"
                Searchforhotfix()
                CreateUserMenu()
            Case "REMOTETIME"
                ProcessrTime()
                CreateUserMenu()
            Case "TERMINALSERVICES", "TERMINALSERVICESD"
                TermServShow()
                CreateUserMenu()
            Case "SHUTDOWN"
                ShutdownS()
                CreateUserMenu()
            Case "FILECOPY"
                doFileCopy()
            Case Else
                ' An unknown type only shows a message; the ListView2 copy step below still runs.
                MsgBox("Makereport1: Unknown Report Type " & ReportType)
        End Select
        ' This also runs after branches that don't fill ListView1. If ListView1 is empty, buf is
        ' declared with upper bound -1, giving a zero-length array, so nothing is copied.
        If ListView2.Items.Count = 0 Then
            'Since listview2 is new if this the first time the report is generated
            'we have to copy listview1 to listview2
            Dim buf(ListView1.Items.Count - 1) As ListViewItem
            ' Each item is cloned because a ListViewItem can belong to only one ListView, so
            ' ListView2 needs its own copies.
            ListView1.Items.CopyTo(buf, 0)
            For Each item In buf
                ListView2.Items.Add(item.Clone)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Fills ListView1 with one row per line; it adds no columns, so the columns it shows must
    ''' already exist.
    ''' </summary>
    Private Sub Processuptime1()
        GLobals.AddTaskinfo(MyReportID, "Reading Report File ")
        Dim objReader As StreamReader = Nothing
        Dim sLine As String
        Dim result() As String
        Dim i As Integer

        Dim lv As ListViewItem
        Try
            objReader = New StreamReader(ReportFile)
            i = 0
            sLine = objReader.ReadLine()
            While (Not sLine Is Nothing)
                Dim finds As String = sLine
                result = finds.Split(vbTab)
                lv = New ListViewItem(result)
                ' The second field decides the icon: "ERROR" anywhere in it, in any case, gives
                ' image 17, otherwise 25. For example, "SRV1<tab>Error: RPC unavailable" gets 17.
                ' A line with no tab has no result(1) and throws, which the Catch reports; rows
                ' added before that remain.
                If InStr(result(1).ToUpper, "ERROR") > 0 Then
                    lv.ImageIndex = 17
                Else
                    lv.ImageIndex = 25
                End If
                ListView1.Items.Add(lv)
                sLine = objReader.ReadLine()
            End While
            objReader.Close()
        Catch exp As Exception
            If objReader IsNot Nothing Then objReader.Close()
            MsgBox(String.Format("The process failed: {0}", exp.ToString()))
        End Try
        GLobals.AddTaskinfo(MyReportID, "Completed")

        ' The form is shown only after all rows are added, and ShowCount runs after the list is
        ' filled.
        Me.Show()
        ShowCount()

    End Sub

    ''' <summary>
    ''' Sets the title and two columns for the uptime view. A width of -2 makes WinForms size each
    ''' column to its header text.
    ''' </summary>
    Private Sub processuptime0()
        Me.Text = "System Up times Results"
        Dim lv As ListView = ListView1
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("System up time", -2, HorizontalAlignment.Left)

    End Sub

    Private Sub Processdomuserprops0()

    End Sub

    ''' <summary>
    ''' Writes to whichever list view is visible, so it can fill ListView2 when ListView1 is hidden.
    ''' BeginUpdate pauses redrawing, so every exit path must reach an EndUpdate.
    ''' </summary>
    Private Sub Processdomuprops1()
        Dim lv As ListView
        If ListView1.Visible Then
            lv = ListView1
        Else
            lv = ListView2
        End If
        Me.Text = "Domain User Property Report"
        lv.View = View.Details
        lv.FullRowSelect = True
        lv.LabelEdit = False
        lv.BeginUpdate()

        GLobals.AddTaskinfo(MyReportID, "Reading Report File ")
        Dim objReader As StreamReader = Nothing
        Dim sLine As String
        Dim result() As String
        Dim i As Integer
        Dim j As Integer
        Dim item As ListViewItem
        Dim Colcount As Integer
        Try
            ' A missing file gives a single "No Data Found" row with image 19. The method leaves
            ' early here, so it ends the update itself.
            If Not File.Exists(ReportFile) Then
                Dim text1 As String = "No Data Found"
                item = New ListViewItem(text1)
                item.ImageIndex = 19
                lv.Items.Add(item)
                lv.EndUpdate()
                Exit Sub
            End If
            objReader = New StreamReader(ReportFile)
            i = 0
            ' The first line is treated as a header only when the view has no columns yet, and
            ' each of its fields becomes a 300-pixel column. If columns already exist, that line
            ' is read as a data row instead.
            If lv.Columns.Count = 0 Then
                sLine = objReader.ReadLine
                Dim finds As String = sLine
                result = finds.Split(vbTab)

                Dim N As Integer
                lv.Columns.Add(result(0), 300, HorizontalAlignment.Left)
                For N = 1 To result.Length - 1
                    lv.Columns.Add(result(N), 300, HorizontalAlignment.Left)
                Next
            End If
            ' Colcount is one less than the number of columns and is used as the length that short
            ' rows are extended to.
            Colcount = lv.Columns.Count - 1
            sLine = objReader.ReadLine()
            While (Not sLine Is Nothing)
                Dim finds As String = sLine
                result = finds.Split(vbTab)'split each line into components then add each to a listview
                Dim Lastitem As Integer = result.Length - 1
                ' A row shorter than Colcount is lengthened to Colcount elements, and the loop
                ' blanks only the final slot. Example: with four columns, Colcount is 3; a
                ' two-field row grows to three elements, and the loop from 2 to 2 sets element 2
                ' to "".
                If result.Length < Colcount Then
                    ReDim Preserve result(Colcount - 1)
                    For J = Colcount - 1 To result.Length - 1
                        result(J) = ""
                    Next
                End If
                item = New ListViewItem(result)
                ' Unlike the uptime report, a row counts as an error only when its first field
                ' begins with "ERROR" (InStr returns 1). Such rows get image 17, and all others
                ' get 1.
                If InStr(result(0).ToUpper, "ERROR") = 1 Then
                    item.ImageIndex = 17
                Else
                    item.ImageIndex = 1
                End If
                lv.Items.Add(item)
                sLine = objReader.ReadLine()
            End While
            objReader.Close()
        Catch exp As Exception
            If objReader IsNot Nothing Then objReader.Close()
            MsgBox(String.Format("Processing User properties failed: {0}", exp.ToString()))
        End Try

        GLobals.AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()
        ' EndUpdate comes after Show and ShowCount, so the rows are drawn only once the whole file
        ' has been added.
        lv.EndUpdate()

    End Sub

    ''' <summary>
    ''' Resets the print orientation, builds the report only when the file exists and logs the empty
    ''' task otherwise. Column sizing and the refresh flag are set in both cases.
    ''' </summary>
    Private Sub ReportForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PrintVertically = False
        If File.Exists(ReportFile) Then
            MakeTheReport1()
        Else
            GLobals.ZAddtolog("The " & ReportType & " report file for task(" & MyReportID.ToString & ") is empty")
        End If
        alligncolumns()
        ' The refresh label is enabled only when GLobals reports that refresh is available for
        ' this task ID.
        If GLobals.isRefreshAvailable(MyReportID) Then
            lbRefresh.Enabled = True
        Else
            lbRefresh.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Defines the five fixed compliance columns. docompliancereport2 pads each row to five fields
    ''' to match them.
    ''' </summary>
    Private Sub docompliancereport1()
        Me.Text = "Compliance Results"
        Dim lv As ListView = ListView1
        listView1.View = View.Details
        listView1.FullRowSelect = True
        listView1.LabelEdit = False
        listView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        listView1.Columns.Add("Status", -2, HorizontalAlignment.Left)
        listView1.Columns.Add("Topic", -2, HorizontalAlignment.Left)
        listView1.Columns.Add("Actual Value", -2, HorizontalAlignment.Left)
        listView1.Columns.Add("Desired Value", -2, HorizontalAlignment.Left)
    End Sub

    ''' <summary>
    ''' Reads the compliance file into ListView1. The status in column 1 and the topic in column 2
    ''' pick each row's icon, and a row whose topic matches no case is not added.
    ''' </summary>
    Private Sub docompliancereport2()
        Dim result() As String
        Dim lv2 As ListViewItem, lv3 As ListViewItem, lv4 As ListViewItem, lv5 As ListViewItem  'RAM, CPU, OS, SOURCE,PARTITION
        Dim lv6 As ListViewItem, lv7 As ListViewItem, lv8 As ListViewItem, lv9 As ListViewItem
        Dim lv10 As ListViewItem, lv11 As ListViewItem, lv12 As ListViewItem, lv13 As ListViewItem
        Dim lv14 As ListViewItem, lv15 As ListViewItem, lv16 As ListViewItem, lv17 As ListViewItem
        Dim lv18 As ListViewItem, lv19 As ListViewItem, lv20 As ListViewItem, lv21 As ListViewItem

        Dim objReader As StreamReader = Nothing
        Try
            Dim i As Integer = 0
            objReader = New StreamReader(ReportFile)
            ' The first line is read once here to set deviceName. If the file is empty, sLine is
            ' Nothing and the Split throws; the Catch below ignores it, so the list stays empty.
            Dim sLine As String = objReader.ReadLine()
            Dim finds As String = sLine
            result = finds.Split(vbTab)
            Dim deviceName As String = result(0)
            Dim source As Boolean = True
            While (Not sLine Is Nothing)
                Dim find1 As String = sLine
                result = find1.Split(vbTab)
                If result(0).ToUpper <> deviceName.ToUpper Then
                    deviceName = result(0)
                End If
                ' Rows with fewer than five fields are extended to five, and the Actual/Desired
                ' slot at index 4 is set to "" so the row fills every column.
                If result.Length < 5 Then
                    ReDim Preserve result(4)
                    result(4) = ""
                End If
                ' OK and SOURCE rows use one icon set, ERROR rows always use image 17 whatever the
                ' topic, and any other status uses a second icon set. CPU gets image 34 in both
                ' sets.
                Select Case result(1).ToUpper
                    Case "OK", "SOURCE"
                        'lines that are ok or are from the source machine
                        Select Case result(2).ToUpper
                            Case "RAM"
                                lv4 = New ListViewItem(result)
                                lv4.ImageIndex = 14
                                ListView1.Items.Add(lv4)
                            Case "OS"
                                lv5 = New ListViewItem(result)
                                lv5.ImageIndex = 30
                                ListView1.Items.Add(lv5)
                            Case "CPU"
                                lv3 = New ListViewItem(result)
                                lv3.ImageIndex = 34
                                ListView1.Items.Add(lv3)
                            Case "PARTITIONS"
                                lv6 = New ListViewItem(result)
                                lv6.ImageIndex = 32
                                ListView1.Items.Add(lv6)
                            Case "SERVICEPACKS"
                                lv7 = New ListViewItem(result)
                                lv7.ImageIndex = 31
                                ListView1.Items.Add(lv7)
                            Case "VOLUMES"
                                lv8 = New ListViewItem(result)
                                lv8.ImageIndex = 29
                                ListView1.Items.Add(lv8)
                            Case "SERVICE"
                                lv9 = New ListViewItem(result)
                                lv9.ImageIndex = 12
                                ListView1.Items.Add(lv9)
                            Case "PROGRAMS"
                                lv10 = New ListViewItem(result)
                                lv10.ImageIndex = 15
                                ListView1.Items.Add(lv10)
                            Case "WMI"
                                lv21 = New ListViewItem(result)
                                lv21.ImageIndex = 42
                                ListView1.Items.Add(lv21)
                        End Select

                    Case "ERROR"
                        'is there an error item
                        lv2 = New ListViewItem(result)
                        lv2.ImageIndex = 17
                        ListView1.Items.Add(lv2)
                    Case Else
                        Select Case result(2).ToUpper
                            Case "RAM"
                                lv11 = New ListViewItem(result)
                                lv11.ImageIndex = 35
                                ListView1.Items.Add(lv11)
                            Case "OS"
                                lv12 = New ListViewItem(result)
                                lv12.ImageIndex = 38
                                ListView1.Items.Add(lv12)
                            Case "CPU"
                                lv13 = New ListViewItem(result)
                                lv13.ImageIndex = 34
                                ListView1.Items.Add(lv13)
                            Case "PARTITIONS"
                                lv18 = New ListViewItem(result)
                                lv18.ImageIndex = 41
                                ListView1.Items.Add(lv18)
                            Case "SERVICEPACKS"
                                lv19 = New ListViewItem(result)
                                lv19.ImageIndex = 36
                                ListView1.Items.Add(lv19)
                            Case "VOLUMES"
                                lv14 = New ListViewItem(result)
                                lv14.ImageIndex = 40
                                ListView1.Items.Add(lv14)
                            Case "SERVICE"
                                lv15 = New ListViewItem(result)
                                lv15.ImageIndex = 37
                                ListView1.Items.Add(lv15)
                            Case "PROGRAMS"
                                lv16 = New ListViewItem(result)
                                lv16.ImageIndex = 39
                                ListView1.Items.Add(lv16)
                            Case "WMI"
                                lv20 = New ListViewItem(result)
                                lv20.ImageIndex = 43
                                ListView1.Items.Add(lv20)
                        End Select
                End Select
                sLine = objReader.ReadLine()
                If sLine Is Nothing Then
                    Exit While
                End If
            End While
            objReader.Close()
        Catch exp As Exception
            ' Failures here are ignored without a message, unlike the other loaders. Rows added
            ' before the failure stay in the list.
            If objReader IsNot Nothing Then objReader.Close()
        End Try
        GLobals.AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()
    End Sub


    ''' <summary>
    ''' This report is not shown in a list view. It opens the report file in Notepad, marks the task
    ''' complete and closes the form.
    ''' </summary>
    Private Sub doFileCopy()
        GLobals.AddTaskinfo(MyReportID, "Reading Report File ")
        Try
            ' A missing file shows a message and returns, leaving the task status unchanged.
            If Not File.Exists(ReportFile) Then
                MsgBox("No report file found.")
                Exit Sub
            End If
        Catch exp As Exception

        End Try
        Try
            Dim pstart As New System.Diagnostics.ProcessStartInfo("notepad.exe")
            pstart.WindowStyle = ProcessWindowStyle.Normal
            pstart.Arguments = ReportFile
            System.Diagnostics.Process.Start(pstart)
            ' GLobals.Sleep(1000) pauses after Notepad starts and before the task is marked
            ' complete.
            GLobals.Sleep(1000)
            GLobals.AddTaskinfo(MyReportID, "Completed")
            GLobals.SetTaskStatus(MyReportID, GLobals.TaskStatuses.Completed)
            ' The form closes during its own Load, and MakeTheReport1's ListView2 copy step still
            ' runs after this returns. If starting Notepad throws, the empty Catch leaves the form
            ' open and the task not completed.
            Me.Close()
            Exit Sub
        Catch exp As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sizes columns only when ListView1 is visible. More than ten columns get a fixed 100 pixels
    ''' each, and fewer share the view's width equally.
    ''' </summary>
    Private Sub alligncolumns()
        Dim i As Integer
        Try
            If ListView1.Visible = True Then
                If ListView1.Columns.Count > 10 Then
                    For i = 0 To ListView1.Columns.Count - 1
                        ListView1.Columns(i).Width = 100
                    Next
                Else
                    For i = 0 To ListView1.Columns.Count - 1
                        ' Example: an 800-pixel view with 5 columns gives each column CInt(160) =
                        ' 160. With zero columns the loop body never runs, so no division by zero
                        ' is evaluated.
                        ListView1.Columns(i).Width = CInt(ListView1.Width / ListView1.Columns.Count)
                    Next
                End If
            End If
        Catch exp As Exception
            ' Sizing errors are only logged as a warning, so loading the form carries on.
            GLobals.ZAddtolog("AlignColumns: Warning " & exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds each change response on a new line to fr.TextBox1.Text and also writes it to the change
    ''' log. Returncode is not used, and exceptions are ignored.
    ''' </summary>
    Private Sub UserChanges_UserChanged(ByVal Returncode As Integer, ByVal Resp_Data As String) Handles UserChanges.UserChanged
        Try
            fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & Resp_Data
            GLobals.ZAddtoChangelog(Resp_Data)

        Catch exp As Exception
        End Try
    End Sub

End Class
