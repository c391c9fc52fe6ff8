' Connects the main form's device list (ListView1) and subnet list (ListView2) to query dialogs, a
' separate monitoring program and user-defined tools. User tools come from MyTools.ini in DefDir,
' one tool per line as tab-separated key=value tokens. GetToolsList and GetToolsList2 turn those
' lines into menu items, and RunMyTools looks the clicked item's text up again through
' GetToolToRun before launching it for each selected device. Handlers set shared GLobals state
' such as DetailedQuery, DWDevices and DEVWatch_Default_Parms before a dialog opens or a worker
' thread starts. Several handlers scan running processes, so a helper program is started only when
' it is absent and menu items are enabled to match.
Imports Microsoft.Win32
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.ServiceProcess

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With exactly one device selected, the query runs on that selection directly. Otherwise
    ''' frmDetailedQuery collects the targets, and Cancel returns without running anything.
    ''' </summary>
    Private Sub doinstalledprograms()
        Dim fdetailed As frmDetailedQuery
        Dim tt As String
        ' Set before either branch, so GetGlobalSelections gets it as its argument and it is
        ' already in place when the dialog opens.
        GLobals.DetailedQuery = "Installed Programs"
        If Me.ListView1.SelectedItems.Count = 1 Then
            GetGlobalSelections(DetailedQuery)
            InstalledApplications_Ent()
        Else
            GLobals.DetailedQuery = "Installed Programs"
            fdetailed = New frmDetailedQuery()
            If fdetailed.ShowDialog(Me) = DialogResult.OK Then
                ShowTaskList(GLobals.DetailedQuery)
                InstalledApplications_Ent()
            Else
                Exit Sub
            End If

        End If

    End Sub
    Private Sub installedApps_tools_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles installedApps_tools.Click
        doinstalledprograms()
    End Sub
    ''' <summary>
    ''' Opens the exclusion dialog modally without an owner; its result is not used here.
    ''' </summary>
    Private Sub Enclusions_Ent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Enclusions_Ent.Click
        Dim fExclude As New frmExclude

        fExclude.ShowDialog()
    End Sub

    ''' <summary>
    ''' Copies the selected device names into DWDevices and resets the default monitoring
    ''' parameters. It then opens the single-device or multi-device add dialog depending on how many
    ''' devices were chosen. With nothing selected it does nothing.
    ''' </summary>
    Private Sub SendToDW_tools_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendToDW_tools.Click
        If Me.ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim idx As Integer

        Dim NumItems As Integer
        Dim fdwaddMulti As frmDWAddMulti
        Dim fdwadd As frmDWAdd
        ' DWDevices is sized to the selection and filled from its last slot backward. For example,
        ' with selected indices 2, 5 and 7, DWDevices(2) gets item 2, DWDevices(1) gets item 5 and
        ' DWDevices(0) gets item 7.
        ReDim DWDevices(Me.ListView1.SelectedItems.Count - 1)
        NumItems = Me.ListView1.SelectedItems.Count - 1
        For Each idx In Me.ListView1.SelectedIndices
            DWDevices(NumItems) = Me.ListView1.Items(idx).Text
            NumItems = NumItems - 1
        Next

        ' Defaults are reset on every send, so parameters from an earlier send are not carried
        ' into the new dialog.
        DEVWatch_Default_Parms.service = "PING"
        DEVWatch_Default_Parms.parm1 = String.Empty
        DEVWatch_Default_Parms.parm2 = String.Empty
        DEVWatch_Default_Parms.parm3 = String.Empty
        DEVWatch_Default_Parms.UseDefault = True

        ' One device opens frmDWAdd and two or more open frmDWAddMulti. Neither dialog result is
        ' acted on here.
        If DWDevices.Length = 1 Then
            fdwadd = New frmDWAdd()
            If fdwadd.ShowDialog(Me) = DialogResult.OK Then

            End If
        Else
            fdwaddMulti = New frmDWAddMulti()

            If fdwaddMulti.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds an entry with only the node name filled in; every other field keeps its default
    ''' value.
    ''' </summary>
    Private Function CreateDWEntry(ByVal Devname As String) As DWEntries
        Dim dwe As New DWEntries

        dwe.node = Devname
        Return dwe
    End Function

    Private Sub View_Top_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles View_Top.Click

    End Sub


    ''' <summary>
    ''' The caption offers the other view: "By Device" while the subnet list is visible, "By Subnet"
    ''' otherwise.
    ''' </summary>
    Private Sub View_Top_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles View_Top.Select
        If Me.ListView2.Visible Then
            Me.MenuItem2.Text = "By Device"

        Else
            Me.MenuItem2.Text = "By Subnet"
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the subnet popup each time it opens. When no subnet is selected it exits before
    ''' Clear, so items from an earlier popup remain.
    ''' </summary>
    Private Sub subnetmenu_Build(ByVal sender As Object, ByVal e As System.EventArgs) Handles subnetmenu.Popup


        Dim NumItems As Integer = Me.ListView2.SelectedIndices.Count
        If NumItems = 0 Then Exit Sub
        subnetmenu.MenuItems.Clear()
        subnetmenu.MenuItems.Add("View Devices", AddressOf Me.ViewBySUbnet)

    End Sub
    ''' <summary>
    ''' Writes every ListView1 row whose column 4 starts with the selected subnet's prefix to a
    ''' tab-separated file in DefDir. It then starts another copy of this executable with a "LOAD: "
    ''' argument naming that file.
    ''' </summary>
    Private Sub ViewBySUbnet(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        Dim line As String
        Dim index As Integer
        Dim cnt As Integer
        Dim icntr As Integer
        Dim Tofind As String
        Dim n As Integer
        Dim tfname As String
        Dim oSw As System.IO.StreamWriter
        Dim ex As Exception
        Dim procInfo As System.Diagnostics.ProcessStartInfo
        Dim exInfo As System.Exception

        Tofind = Me.ListView2.SelectedItems(0).Text
        ' The prefix is the text before the first "(" in the selected subnet entry. An entry with
        ' no "(" is rejected with a message, and no file is written.
        n = InStr(Tofind, "(")

        If n > 0 Then
            Tofind = Mid(Tofind, 1, n - 1)
        Else
            MsgBox("Invalid format for subnet")
            Exit Sub
        End If

        ' Only the part after the last backslash of the returned path is kept, so the file is
        ' created in DefDir instead of where the temp name pointed.
        tfname = GetTempFileName()

        Dim temp() As String = tfname.Split("\")
        tfname = DefDir & temp(temp.Length - 1)


        oSw = New System.IO.StreamWriter(tfname)

        Try
            Dim xpos As Integer
            For icntr = 0 To Me.ListView1.Items.Count - 1
                line = String.Empty
                ' A row matches only when the prefix sits at the very start of column 4 (InStr
                ' returns 1). A prefix found later in the text does not count.
                xpos = InStr(Me.ListView1.Items(icntr).SubItems(4).Text, Tofind)
                If xpos = 1 Then
                    ' Writes one line per matching row with every column in order. A column the
                    ' row has no subitem for throws, and the catch writes a tab and a space so
                    ' later columns stay aligned.
                    For index = 0 To Me.ListView1.Columns.Count - 1
                        If index = 0 Then
                            line = Me.ListView1.Items(icntr).Text
                        Else
                            Try
                                line = line & vbTab & Me.ListView1.Items(icntr).SubItems(index).Text
                            Catch ex
                                line += vbTab & " "
                            End Try
                        End If
                    Next
                    oSw.WriteLine(line)
                End If
            Next
            ' The writer is closed on both the success and the failure path. A write failure shows
            ' the message and returns before anything is launched.
            oSw.Close()
        Catch ex
            oSw.Close()
            MsgBox("Unable to create Temporary File " & tfname & ".  " & ex.Message)
            Exit Sub
        End Try
        Try
            procInfo = New System.Diagnostics.ProcessStartInfo(Application.ExecutablePath)
            procInfo.WindowStyle = ProcessWindowStyle.Normal
            ' The new instance receives "LOAD: " followed by the file path, with backslashes
            ' swapped for the platform's separator.
            procInfo.Arguments = "LOAD: " & tfname.Replace("\"c, IO.Path.DirectorySeparatorChar)
            System.Diagnostics.Process.Start(procInfo)
        Catch exInfo
            MsgBox("Unable to Launch LANBrowser.  " & exInfo.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Starts DevWatchApp.exe from DefDir only when IsDWProcess matches no running process. The
    ''' scan stops at the first match.
    ''' </summary>
    Private Sub launchdevwatch_devwatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles launchdevwatch_devwatch.Click
        Dim ps() As System.Diagnostics.Process
        Dim p As System.Diagnostics.Process
        Dim File_Exists As Boolean
        ps = System.Diagnostics.Process.GetProcesses()
        File_Exists = False
        For Each p In ps

            If IsDWProcess(p, "DEVWATCHAPP") Then
                File_Exists = True
                Exit For
            End If
        Next
        If File_Exists = False Then
            System.Diagnostics.Process.Start((GLobals.DefDir & "DevWatchApp.exe").Replace("\"c, IO.Path.DirectorySeparatorChar))
        End If

    End Sub

    Private Sub devwatch_top_Click(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub

    ''' <summary>
    ''' Runs when the menu is selected. The launch item and MenuItem10 are enabled only while
    ''' DevWatchApp is not running, and MenuItem10 is also disabled when the device list is empty.
    ''' An exception leaves the items as they were, and the cursor is still restored because that
    ''' line sits after the Try.
    ''' </summary>
    Private Sub devwatch_top_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles devwatch_top.Select
        Me.Cursor = Cursors.WaitCursor
        Dim ps() As System.Diagnostics.Process
        Dim p As System.Diagnostics.Process
        Dim File_Exists As Boolean
        Dim ex As Exception
        Try
            ps = System.Diagnostics.Process.GetProcesses()
            File_Exists = False
            For Each p In ps

                If IsDWProcess(p, "DEVWATCHAPP") Then
                    File_Exists = True
                    Exit For
                End If
            Next
            If File_Exists = False Then
                Me.launchdevwatch_devwatch.Enabled = True
                Me.MenuItem10.Enabled = True
            Else
                Me.launchdevwatch_devwatch.Enabled = False
                Me.MenuItem10.Enabled = False
            End If
            If Me.ListView1.Items.Count = 0 Then
                Me.MenuItem10.Enabled = False
            End If
        Catch ex
        End Try
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' After the management dialog closes, the main tools menu is rebuilt from the file, and a
    ''' clone of the rebuilt menu is appended to the device popup.
    ''' </summary>
    Private Sub MgMytools_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MgMytools.Click
        Dim fmytools As New frmMyTools

        fmytools.ShowDialog(Me)
        GetToolsList()
        tpopup_Srv.MenuItems.Add(MyTools_Main.CloneMenu)

    End Sub
    ''' <summary>
    ''' Returns the CMD value of the first MyTools.ini line whose NAME equals TName, ignoring case.
    ''' A missing file, no match or a read error leaves the function's return value as Nothing,
    ''' which RunMyTools treats as "nothing to run".
    ''' </summary>
    Public Function GetToolToRun(ByVal TName As String) As String
        Dim istr As System.IO.StreamReader
        Dim line As String
        Dim x As Integer
        Dim tokens() As String
        Dim tempstr As String
        Dim name As String
        Dim cmd As String
        Dim t As Integer
        Dim scope As String
        Dim s As String
        Dim MyToolsFile As String
        Dim ex As Exception


        Dim cntr As Integer = 0
        MyToolsFile = GLobals.DefDir & "MyTools.ini"

        Try

            If System.IO.File.Exists(MyToolsFile) = False Then
                Exit Function
            End If
            istr = New System.IO.StreamReader(MyToolsFile)

            line = istr.ReadLine
            While Not line Is Nothing

                tempstr = line
                ' Each line is a set of tab-separated tokens. For example, NAME=Ping<tab>CMD=ping
                ' $DEVICE<tab>SCOPE=Devices gives name "Ping", cmd "ping $DEVICE" and scope
                ' "Devices".
                tokens = tempstr.Split(vbTab)
                scope = String.Empty
                cmd = String.Empty
                name = String.Empty

                For x = 0 To tokens.Length - 1
                    ' t is the 1-based position of the first "=". Only the key is cut at it, so a
                    ' value may contain further "=" signs; CMD=a=b gives t = 4 and the value
                    ' "a=b".
                    t = InStr(tokens(x).ToUpper, "=")

                    ' A token with no "=" gives t = 0 and an empty key, so it is skipped. An empty
                    ' line splits into one empty token and does the same.
                    s = Mid(tokens(x), 1, Math.Max(t - 1, 0))
                    Select Case s.ToUpper
                        Case "NAME"
                            ' Passing the whole token length to Mid simply takes everything after
                            ' the "=".
                            name = Mid(tokens(x), t + 1, tokens(x).Length)

                        Case "CMD"

                            cmd = Mid(tokens(x), t + 1, tokens(x).Length)

                        Case "SCOPE"
                            scope = Mid(tokens(x), t + 1, tokens(x).Length)

                    End Select
                Next

                ' The first matching line wins, and later lines with the same name are never
                ' reached.
                If TName.ToUpper = name.ToUpper Then
                    istr.Close()
                    Return cmd
                End If
                line = istr.ReadLine
            End While

            istr.Close()
        Catch ex
            ' Closes the reader on the error path as well, so the file is not left open after a
            ' failed read.
            If Not istr Is Nothing Then istr.Close()
            MsgBox("An error occurred reading MyTools.ini.  " & ex.Message)
            GLobals.ZAddtolog("An error occurred reading MyTools.ini.  " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Uses the same parsing as GetToolsList but adds tools whose scope is empty, ALL or DEVICES to
    ''' the device popup tpopup_Srv. It also resets MyTools_Main to just its management item, while
    ''' tpopup_Srv is only appended to here.
    ''' </summary>
    Public Sub GetToolsList2()
        Dim istr As System.IO.StreamReader
        Dim line As String
        Dim x As Integer
        Dim tokens() As String
        Dim tempstr As String
        Dim name As String
        Dim cmd As String
        Dim t As Integer
        Dim scope As String
        Dim s As String
        Dim MyToolsFile As String
        Dim ex As Exception
        Dim bok As Boolean

        Dim cntr As Integer = 0
        MyToolsFile = GLobals.DefDir & "MyTools.ini"
        MyTools_Main.MenuItems.Clear()
        MyTools_Main.MenuItems.Add("&Manage my tools", AddressOf Me.MgMytools_Click)

        Try

            If System.IO.File.Exists(MyToolsFile) = False Then
                Exit Sub
            End If
            istr = New System.IO.StreamReader(MyToolsFile)

            line = istr.ReadLine
            While Not line Is Nothing

                tempstr = line
                tokens = tempstr.Split(vbTab)
                scope = String.Empty
                cmd = String.Empty
                name = String.Empty

                For x = 0 To tokens.Length - 1
                    t = InStr(tokens(x).ToUpper, "=")

                    s = Mid(tokens(x), 1, Math.Max(t - 1, 0))

                    Select Case s.ToUpper
                        Case "NAME"
                            name = Mid(tokens(x), t + 1, tokens(x).Length)

                        Case "CMD"


                            cmd = Mid(tokens(x), t + 1, tokens(x).Length)

                        Case "SCOPE"
                            scope = Mid(tokens(x), t + 1, tokens(x).Length)


                    End Select


                Next
                ' Scope is compared without regard to case. A line with no SCOPE token keeps the
                ' empty string set above, so it is accepted.
                bok = False
                If scope Is Nothing Then
                    bok = True
                ElseIf scope.Length = 0 Then
                    bok = True
                Else
                    If scope.ToUpper = "ALL" Or scope.ToUpper = "DEVICES" Then
                        bok = True
                    End If

                End If
                ' Blank or whitespace-only lines add nothing, and a line whose scope is outside
                ' the accepted set is skipped.
                If bok And line.Trim.Length > 0 Then
                    ' The item's text is the tool's name. RunMyTools uses that text to find the
                    ' command again, so the name is the only link between the menu item and its
                    ' file line.
                    tpopup_Srv.MenuItems.Add(name, New EventHandler(AddressOf Me.RunMyTools))
                End If
                line = istr.ReadLine
            End While

            istr.Close()
        Catch ex
            If Not istr Is Nothing Then istr.Close()
            MsgBox("An error occurred reading MyTools.ini.  " & ex.Message)
            GLobals.ZAddtolog("An error occurred reading MyTools.ini.  " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the main tools menu from MyTools.ini. It adds tools whose scope is empty, ALL or
    ''' COMPUTERS, after a fixed "Manage my tools" item.
    ''' </summary>
    Public Sub GetToolsList()
        Dim istr As System.IO.StreamReader
        Dim line As String
        Dim x As Integer
        Dim tokens() As String
        Dim tempstr As String
        Dim name As String
        Dim cmd As String
        Dim t As Integer
        Dim scope As String
        Dim s As String
        Dim MyToolsFile As String
        Dim ex As Exception
        Dim bok As Boolean

        Dim cntr As Integer = 0
        MyToolsFile = GLobals.DefDir & "MyTools.ini"
        ' Clearing first and re-adding the management item keeps repeated rebuilds from
        ' duplicating entries. When the file is missing, that item is all the menu keeps.
        MyTools_Main.MenuItems.Clear()
        MyTools_Main.MenuItems.Add("&Manage my tools", AddressOf Me.MgMytools_Click)

        Try

            If System.IO.File.Exists(MyToolsFile) = False Then
                Exit Sub
            End If
            istr = New System.IO.StreamReader(MyToolsFile)

            line = istr.ReadLine
            While Not line Is Nothing

                tempstr = line
                tokens = tempstr.Split(vbTab)
                scope = String.Empty
                cmd = String.Empty
                name = String.Empty

                For x = 0 To tokens.Length - 1
                    t = InStr(tokens(x).ToUpper, "=")

                    s = Mid(tokens(x), 1, Math.Max(t - 1, 0))

                    Select Case s.ToUpper
                        Case "NAME"
                            name = Mid(tokens(x), t + 1, tokens(x).Length)

                        Case "CMD"


                            cmd = Mid(tokens(x), t + 1, tokens(x).Length)

                        Case "SCOPE"
                            scope = Mid(tokens(x), t + 1, tokens(x).Length)


                    End Select


                Next
                bok = False
                If scope Is Nothing Then
                    bok = True
                ElseIf scope.Length = 0 Then
                    bok = True
                Else
                    ' The accepted scopes are ALL, COMPUTERS or empty, so a tool scoped DEVICES
                    ' appears only in the popup built by GetToolsList2.
                    If scope.ToUpper = "ALL" Or scope.ToUpper = "COMPUTERS" Then
                        bok = True
                    End If

                End If
                If bok And line.Trim.Length > 0 Then

                    MyTools_Main.MenuItems.Add(name, New EventHandler(AddressOf Me.RunMyTools))
                End If
                line = istr.ReadLine
            End While

            istr.Close()
        Catch ex
            If Not istr Is Nothing Then istr.Close()
            MsgBox("An error occurred reading MyTools.ini.  " & ex.Message)
            GLobals.ZAddtolog("An error occurred reading MyTools.ini.  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sender.text is read late-bound from the clicked menu item. The command is looked up again
    ''' from the file on every click, so an edited CMD takes effect without rebuilding the menu, as
    ''' long as the name is unchanged.
    ''' </summary>
    Private Sub RunMyTools(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        Dim tName As String = Sender.text
        Dim CmdToRun As String
        Dim indx As Integer
        Dim temp As String
        Dim ex As Exception
        Dim cmd As String
        Dim args As String
        Dim dev As String
        Dim sargs As Integer
        Try
            CmdToRun = GetToolToRun(tName)

            ' A name that is not found, or a tool with an empty CMD, does nothing.
            If CmdToRun Is Nothing OrElse CmdToRun.Length = 0 Then Exit Sub
            For Each indx In Me.ListView1.SelectedIndices
                ' $DEVICE and $IPADDRESS match in any case; the rest of the command line reaches
                ' Process.Start as typed. Column 4 is read as the IP address.
                dev = Replace(CmdToRun, "$DEVICE", Me.ListView1.Items(indx).Text, Compare:=CompareMethod.Text)
                temp = Replace(dev, "$IPADDRESS", Me.ListView1.Items(indx).SubItems(4).Text, Compare:=CompareMethod.Text)

                cmd = String.Empty
                args = String.Empty


                ' A command that starts with a quote keeps both quotes in cmd, and everything
                ' after the closing quote becomes the arguments. For example, "C:\Tools\x.exe" -n
                ' $DEVICE run on pc1 gives cmd "C:\Tools\x.exe" with its quotes and args -n pc1.
                ' With no closing quote the sub exits, so devices later in the selection are not
                ' run either.
                If InStr(temp, """") = 1 Then
                    Dim icnt As Integer = InStr(2, temp, """")
                    If icnt = 0 Then
                        MsgBox("Error with Tool.  Invalid syntax " & CmdToRun)
                        Exit Sub
                    End If
                    cmd = Mid(temp, 1, icnt)
                    If icnt < temp.Length Then
                        args = Trim(Mid(temp, icnt + 1, temp.Length))

                    End If

                Else

                    ' An unquoted command is split at its first space. For example, "ping -n 2
                    ' pc1" gives cmd "ping" and args "-n 2 pc1"; with no space the whole text is
                    ' the command and there are no arguments.
                    temp = Trim(temp)
                    sargs = InStr(temp, " ")
                    If sargs > 0 Then
                        cmd = Mid(temp, 1, sargs - 1)
                        args = Mid(temp, sargs + 1, temp.Length)
                    Else
                        cmd = temp
                        args = String.Empty
                    End If

                End If
                ' Starts one process per selected device. An exception ends the loop, so devices
                ' after the failing one are not run and a single message is shown.
                System.Diagnostics.Process.Start(cmd, args)
            Next
        Catch ex
            MsgBox("Unable to execute command " & ex.Message)
        End Try

    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Sets the query type, collects targets through the dialog and, on OK, shows the task list and
    ''' runs TermServThread1 on a new thread. Authentication is switched off and the timer started
    ''' before the thread begins.
    ''' </summary>
    Private Sub Bydomain_termserv_ent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bydomain_termserv_ent.Click
        Dim fdetailed As frmDetailedQuery
        Dim tt As Thread
        GLobals.DetailedQuery = "TerminalServices"

        fdetailed = New frmDetailedQuery()
        If fdetailed.ShowDialog(Me) = DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)


            tt = New Thread(AddressOf TermServThread1)
            WMIGlobals.UseAuthentication = False
            StartTimerIfNeeded()
            tt.Start()
        End If

    End Sub
    ''' <summary>
    ''' Runs TermServThread2 on a new thread using selections already made by the caller, with the
    ''' same authentication and timer setup as the domain query.
    ''' </summary>
    Private Sub DoTermServbyDev()


        Dim t As Thread
        t = New Thread(AddressOf TermServThread2)
        WMIGlobals.UseAuthentication = False
        StartTimerIfNeeded()
        t.Start()


    End Sub
    Private Sub termserv_bydev_ent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles termserv_bydev_ent.Click
        DoTermServ()
    End Sub
    ''' <summary>
    ''' Collects targets through the dialog for the per-device query and starts the worker only when
    ''' the dialog returns OK.
    ''' </summary>
    Private Sub DoTermServ()
        Dim fdetailed As frmDetailedQuery
        GLobals.DetailedQuery = "TerminalServicesD"

        fdetailed = New frmDetailedQuery()
        If fdetailed.ShowDialog(Me) = DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)
            DoTermServbyDev()
        End If
    End Sub
    ''' <summary>
    ''' Uses the current list selection through GetGlobalSelections instead of showing a dialog,
    ''' then follows the same thread path as DoTermServ.
    ''' </summary>
    Private Sub TerminalServ_tools_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TerminalServ_tools.Click
        GLobals.DetailedQuery = "TERMINASERVICESD"
        GetGlobalSelections(DetailedQuery)
        DoTermServbyDev()
    End Sub

    ''' <summary>
    ''' Opens the domain configuration dialog modally with this form as owner.
    ''' </summary>
    Private Sub MenuItem15_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim fdomcfg As New frmDomainCfg

        fdomcfg.ShowDialog(Me)

    End Sub
    ''' <summary>
    ''' Pings every listed device and removes each one whose response contains no "REPLY", ignoring
    ''' case. It also shows a wait cursor while it runs.
    ''' </summary>
    Private Sub VerifyIt2()
        Dim idx As Integer
        Dim dbicmp As New DBICMP()
        Dim response As String
        Me.Cursor = Cursors.WaitCursor
        ' Walks from the last item down, so RemoveAt never shifts an item that has not been
        ' checked yet. Removing index 2 of 0..2 leaves indices 0 and 1 unchanged.
        idx = Me.ListView1.Items.Count - 1
        Do While idx >= 0

            Me.StatusBar1.Panels(0).Text = "Verifying " & Me.ListView1.Items(idx).Text
            ' DoEvents between pings lets the status text repaint while each blocking ping runs.
            LANBmain.DoEvents()
            response = dbicmp.PingByName(Me.ListView1.Items(idx).Text, GLobals.DefaultTout, GLobals.DefaultTTL)
            If InStr(response.ToUpper, "REPLY") = 0 Then
                Me.ListView1.Items.RemoveAt(idx)
                UpdateStatusBarCount()
            End If
            idx = idx - 1
        Loop
        dbicmp = Nothing
        Me.Cursor = Cursors.Default
        UpdateStatusBarCount()

    End Sub

    ''' <summary>
    ''' Same verification loop as VerifyIt2 but without changing the cursor. This is the version the
    ''' File menu's verify item calls.
    ''' </summary>
    Private Sub VerifyIt()
        Dim idx As Integer
        Dim dbicmp As New DBICMP()
        Dim response As String

        idx = Me.ListView1.Items.Count - 1
        Do While idx >= 0

            Me.StatusBar1.Panels(0).Text = "Verifying " & Me.ListView1.Items(idx).Text
            LANBmain.DoEvents()
            response = dbicmp.PingByName(Me.ListView1.Items(idx).Text, GLobals.DefaultTout, GLobals.DefaultTTL)
            If InStr(response.ToUpper, "REPLY") = 0 Then
                Me.ListView1.Items.RemoveAt(idx)
                UpdateStatusBarCount()
            End If
            idx = idx - 1
        Loop
        dbicmp = Nothing

        UpdateStatusBarCount()

    End Sub

    Private Sub Verify_file_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Verify_file.Click
        VerifyIt()
    End Sub

    ''' <summary>
    ''' Verify is enabled only when there are devices to check.
    ''' </summary>
    Private Sub File_top_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles File_top.Select
        If Me.ListView1.Items.Count = 0 Then
            Me.Verify_file.Enabled = False
        Else
            Me.Verify_file.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Saves the window position and size as the form closes.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        SetFormLocationAndSize()
    End Sub

    Private Sub alarms_devwatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles alarms_devwatch.Click
        Try
            Dim h As IntPtr
            ' Reading Handle throws when frma is Nothing or already disposed, which sends control
            ' to the catch, where a new alarms window is created. A hidden window is shown and
            ' brought to the front, and a minimized one is restored.
            h = frma.Handle
            If Not frma.Visible Then
                frma.Show()
                frma.BringToFront()
            Else
                If (frma.WindowState = FormWindowState.Minimized) Then
                    frma.WindowState = FormWindowState.Normal

                End If
            End If

        Catch ex As Exception
            frma = New frmDWAlarms
            frma.Show()

        End Try
    End Sub

    Private Sub events_devwatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles events_devwatch.Click
        Try
            Dim h As IntPtr
            ' Uses the same Handle check as the alarms window. A closed or never-created events
            ' window is replaced by a new one in the catch.
            h = frmev.Handle
            If Not frmev.Visible Then
                frmev.Show()
                frmev.BringToFront()
            Else
                If (frmev.WindowState = FormWindowState.Minimized) Then
                    frmev.WindowState = FormWindowState.Normal

                End If
            End If

        Catch ex As Exception
            frmev = New frmDwEvents
            frmev.Show()

        End Try
    End Sub


    Private Sub serv_settings_devwatch_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Kills any running popup process before asking the service to stop, and reports when
    ''' StopDWService returns False.
    ''' </summary>
    Private Sub stop_service_settings_devwatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles stop_service_settings_devwatch.Click
        tDWPopupKill()
        If StopDWService() = False Then
            MsgBox("Unable to stop the DEVWatch Service")
        End If
    End Sub
    ''' <summary>
    ''' Kills every process whose main module path equals DefDir &amp; "DWPOPUP.EXE", compared
    ''' without regard to case. Processes whose module cannot be read throw inside the inner Try and
    ''' are skipped, so the scan carries on.
    ''' </summary>
    Private Sub tDWPopupKill()
        Dim ps() As System.Diagnostics.Process
        Dim p As System.Diagnostics.Process
        Dim File_Exists As Boolean
        Dim pm As System.Diagnostics.ProcessModule
        Dim ex As Exception
        ps = System.Diagnostics.Process.GetProcesses()
        File_Exists = False
        Try
            For Each p In ps
                Try
                    pm = p.MainModule
                    If pm.FileName.ToUpper = DefDir.ToUpper & "DWPOPUP.EXE" Then
                        p.Kill()
                    End If
                Catch ex
                End Try

            Next
        Catch ex

        End Try
    End Sub
    ''' <summary>
    ''' Starts DWPOPUP.exe from DefDir only when no process with that full path is already running.
    ''' Processes whose module cannot be read are skipped and not counted as a match.
    ''' </summary>
    Private Sub tDWPopup()
        Dim ps() As System.Diagnostics.Process
        Dim p As System.Diagnostics.Process
        Dim File_Exists As Boolean
        Dim pm As System.Diagnostics.ProcessModule
        Dim ex As Exception
        Dim procInfo As System.Diagnostics.ProcessStartInfo

        ps = System.Diagnostics.Process.GetProcesses()
        File_Exists = False
        Try
            For Each p In ps
                Try
                    pm = p.MainModule
                    If pm.FileName.ToUpper = DefDir.ToUpper & "DWPOPUP.EXE" Then
                        File_Exists = True
                        Exit For
                    End If
                Catch ex


                End Try

            Next
            If File_Exists = False Then
                procInfo = New System.Diagnostics.ProcessStartInfo()
                procInfo.FileName = DefDir & "DWPOPUP.exe"

                System.Diagnostics.Process.Start(procInfo)

            End If

        Catch ex

        End Try
    End Sub

    ''' <summary>
    ''' The popup is started before the service, and a failed start is reported with a message.
    ''' </summary>
    Private Sub start_service_settings_devwatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles start_service_settings_devwatch.Click

        tDWPopup()
        If StartDWService() = False Then
            MsgBox("Unable to start the DEVWatch Service")
        End If

    End Sub

    ''' <summary>
    ''' Sets the service submenu from GetServiceStatus. Status 1 enables Start only when the service
    ''' is installed and DevWatchApp is not running, and disables Stop and the viewers. Status 2
    ''' turns Start off and enables Stop and the viewers when installed. Status 0 and any other
    ''' value leave the items unchanged, as does an exception.
    ''' </summary>
    Private Sub serv_settings_devwatch_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles serv_settings_devwatch.Select

        Dim sts As Integer
        Dim bInstalled As Boolean
        Dim ps() As System.Diagnostics.Process
        Dim p As System.Diagnostics.Process

        Dim File_Exists As Boolean
        Dim ex As Exception

        bInstalled = IsDWServiceEnabled()
        Try
            sts = GetServiceStatus()
            Select Case sts
                Case 0
                Case 1
                    ps = System.Diagnostics.Process.GetProcesses()
                    File_Exists = False
                    For Each p In ps

                        If IsDWProcess(p, "DEVWATCHAPP") Then
                            File_Exists = True
                            Exit For
                        End If
                    Next
                    If File_Exists = False Then
                        Me.start_service_settings_devwatch.Enabled = bInstalled
                    Else
                        Me.start_service_settings_devwatch.Enabled = False
                    End If

                    Me.stop_service_settings_devwatch.Enabled = False
                    Me.alarms_devwatch.Enabled = False
                    Me.viewentries_devwatch.Enabled = False
                    Me.events_devwatch.Enabled = False
                    Me.Log_devwatch.Enabled = False

                Case 2

                    Me.stop_service_settings_devwatch.Enabled = bInstalled
                    Me.start_service_settings_devwatch.Enabled = False
                    Me.alarms_devwatch.Enabled = bInstalled
                    Me.viewentries_devwatch.Enabled = bInstalled
                    Me.events_devwatch.Enabled = bInstalled
                    Me.Log_devwatch.Enabled = bInstalled

            End Select
        Catch ex

        End Try

    End Sub

End Class
