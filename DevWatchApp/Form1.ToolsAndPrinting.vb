' Builds Form1's menus, the user-defined tools list, log handling, shutdown and printing. A tools
' file in DEFDir feeds two paths: GetToolsList turns its lines into items under MyTools, and when
' one is clicked RunMyTools fetches the matching command through GetToolToRun and starts it once
' for each selected device. For printing, MakePrintDoc turns ConvertToFileh2's output into pdoc,
' pprint and ppreview hand pdoc to a dialog, and pdoc_PrintPage draws one page per call, keeping
' its place in the document's offset and Pagenumber. The flags running and IsChecking and Timer1's
' enabled state decide which menu items are offered and when a check stops.
Imports System.IO
Imports System.Threading
Imports System.Drawing.Font
Imports System.Drawing.Printing
Imports System.Drawing.Point
Imports System.Drawing.Image


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps one DwEvents window in fe and reuses it while it is still alive. If it was never
    ''' created, or was closed and disposed, a new one replaces it. It is shown modelessly, so the
    ''' main form stays usable.
    ''' </summary>
    Private Sub ShowEvents()
        If Not fe Is Nothing AndAlso Not fe.IsDisposed Then
            fe.Show()
        Else
            'no form or disposed.  Create new one
            fe = New DwEvents
            fe.Show()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same reuse rule as ShowEvents for the frmAlerts window kept in fa. Both the alert
    ''' list double-click and the Alerts view menu item come here.
    ''' </summary>
    Private Sub ShowAlerts()
        If Not fa Is Nothing AndAlso Not fa.IsDisposed Then
            fa.Show()
        Else
            'no form or disposed.  Create new one
            fa = New frmAlerts
            fa.Show()
        End If
    End Sub

    Private Sub lvAlerts_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvAlerts.DoubleClick
        'the alert window is open, show it
        ShowAlerts()
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles alerts_view.Click
        'the alert window is open, show it
        ShowAlerts()
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles events_view.Click
        ShowEvents()
    End Sub

    ''' <summary>
    ''' Runs as the timer menu is selected, just before it opens, so its items match the current
    ''' state. Start and Stop are set opposite to each other from Timer1.Enabled. While the timer
    ''' runs, the running flag decides whether Pause or Resume is offered.
    ''' </summary>
    Private Sub Timer_Top_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_Top.Select
        'update menu stautes
        If Timer1.Enabled Then
            start_timer.Enabled = False
            Stop_Timer.Enabled = True
            If Not running Then
                Resume_Devices.Enabled = True
                Pause_Devices.Enabled = False
            Else
                Resume_Devices.Enabled = False
                Pause_Devices.Enabled = True
            End If
        Else
            ' With Timer1 off, nothing is being checked, so neither pause nor resume applies.
            start_timer.Enabled = True
            Stop_Timer.Enabled = False
            Pause_Devices.Enabled = False
            Resume_Devices.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The device list can be edited only while Timer1 is stopped. Every item below is disabled
    ''' when Timer1 runs and enabled when it is stopped, so both branches must name the same items.
    ''' </summary>
    Private Sub Devices_top_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles Devices_top.Select
        'enable or disable menu 

        If Timer1.Enabled Then
            'if enabled cannot add, stw times, etc
            add_devices.Enabled = False
            Remove_Devices.Enabled = False
            Modify_Devices.Enabled = False
            CheckNow_Devices.Enabled = False
            runselectedEntries_devices.Enabled = False
            enable_Devices.Enabled = False
            Disable_Devices.Enabled = False
            setnewtime_Devices.Enabled = False
            notifym.Enabled = False
        Else
            add_devices.Enabled = True
            Remove_Devices.Enabled = True
            Modify_Devices.Enabled = True
            CheckNow_Devices.Enabled = True
            runselectedEntries_devices.Enabled = True
            enable_Devices.Enabled = True
            Disable_Devices.Enabled = True
            setnewtime_Devices.Enabled = True
            notifym.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets only the status panel text and the running flag. Timer1 itself is not touched, so
    ''' resuming has an effect only when the timer is already started.
    ''' </summary>
    Private Sub resumetimer()
        StatusBar1.Panels.Item(1).Text = "Active"
        running = True
    End Sub

    Private Sub Resume_Devices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resume_Devices.Click
        'resume the timer
        Call resumetimer()

    End Sub

    ''' <summary>
    ''' Shuts down in order. The listener is told to stop, t1 is aborted, and Join waits until that
    ''' thread has ended. Only then are the service reset and the window position saved, with no
    ''' background thread still running.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Listener.KillThread()

        t1.Abort()
        t1.Join()

        DWMain.ResetService()
        Call SetFormLocationAndSize()

    End Sub

    Private Sub index_help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles index_help.Click
        'show the help 
        Help.ShowHelp(Me, DWMain.Helpfile, "Devwfeat.htm")
    End Sub


    ''' <summary>
    ''' Restarts the listener only on a tick where Intimer2 is already True. The flag is then
    ''' cleared and RestartTimer is disabled, so one enabling of the timer leads to at most one
    ''' restart.
    ''' </summary>
    Private Sub RestartTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestartTimer.Tick
        If Not Intimer2 Then
        Else
            Intimer2 = True
            StartListener() 'then start the thread
            Intimer2 = False
            RestartTimer.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Writes a new DWDeviceList to the chosen file through SaveAs. The status bar then shows
    ''' DWMain.CurrentDefault, not the file name picked in the dialog.
    ''' </summary>
    Private Sub saveas_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles saveas_file.Click
        Dim SaveFileDialog1 As New SaveFileDialog
        Dim gW As DWDeviceList
        SaveFileDialog1.DefaultExt = "*.ini"
        SaveFileDialog1.InitialDirectory = DWMain.DEFDir
        SaveFileDialog1.Filter = "Ini files(*.ini)|*.ini| All files(*.*)|*.*"
        If SaveFileDialog1.ShowDialog(Me) = DialogResult.OK Then
            gW = New DWDeviceList()
            gW.SaveAs(SaveFileDialog1.FileName)
            StatusBar1.Panels.Item(2).Text = "Current File:" & DWMain.CurrentDefault
        End If

    End Sub

    Private Sub Toc_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Toc_Help.Click
        Help.ShowHelp(Me, DWMain.Helpfile, HelpNavigator.TableOfContents)

    End Sub

    ''' <summary>
    ''' Empties ListView1 and DWMain.Entries and points CurrentDefault back at DWDefault.ini. The
    ''' file name is appended straight onto DEFDir, as it is for the tools file, so DEFDir is
    ''' expected to end with a path separator.
    ''' </summary>
    Private Sub new_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles new_file.Click
        If ListView1.Items.Count > 0 Then
            Dim t As MsgBoxResult
            t = MsgBox("Your about to clear all entries.  Are you sure?", MsgBoxStyle.YesNoCancel)
            ' No and Cancel both leave the entries in place. The prompt appears only when ListView1
            ' has items.
            If t <> MsgBoxResult.Yes Then Exit Sub
        End If
        ListView1.Items.Clear()
        DWMain.Entries = Nothing

        DWMain.CurrentDefault = DWMain.DEFDir & "DWDefault.ini"
        StatusBar1.Panels.Item(2).Text = "Current File:" & DWMain.CurrentDefault
        UpdateStatusCount()
    End Sub

    Private Sub about_help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles about_help.Click
        Dim dwA As dwAbout
        Dim T As DialogResult
        dwA = New dwAbout()

        T = dwA.ShowDialog(Me)
        If T = DialogResult.OK Then
            'your ok
        End If

    End Sub

    ''' <summary>
    ''' The tools editor is modal, so the My tools menu is rebuilt from the tools file only after it
    ''' closes. Added, renamed or removed tools then show at once.
    ''' </summary>
    Private Sub MgMytools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mgMyTools.Click
        Dim fT As frmMyTools
        fT = New frmMyTools()
        fT.ShowDialog(Me)
        Call GetToolsList()
    End Sub
    ''' <summary>
    ''' Clears and rebuilds the My tools menu, always putting the manage item first, so the menu has
    ''' that item even when no file exists. Each line of the file holds tab-separated KEY=value
    ''' fields. NAME gives the caption and SCOPE decides whether the tool is listed. CMD is parsed
    ''' but used only later, by GetToolToRun. For example, the line NAME=Ping, tab, CMD=ping
    ''' $DEVICE, tab, SCOPE=ALL adds an item captioned Ping that is wired to RunMyTools.
    ''' </summary>
    Public Sub GetToolsList()
        Dim i As Integer
        Dim y As String
        Dim toolsfile As String
        Dim tempData As System.IO.StreamReader
        Dim idx As Integer
        Dim itemdata() As String
        Dim tToolName As String
        Dim tScope As String
        Dim tCmd As String
        Dim tdata As String
        Dim tpos As Integer
        Dim runOk As Boolean
        Dim tDv As String
        Dim tJu As String
        Dim zidx As Integer
        Dim e As System.Exception
        idx = 0
        toolsfile = DWMain.DEFDir & "DWTools.ini"
        MyTools.MenuItems.Clear()
        MyTools.MenuItems.Add("&Manage my tools", New System.EventHandler(AddressOf MgMytools_Click))
        Try
            If Not System.IO.File.Exists(toolsfile) Then Exit Sub
            tempData = New System.IO.StreamReader(toolsfile)
            y = tempData.ReadLine
            Do
                If y Is Nothing Then Exit Do
                itemdata = y.Split(CType(vbTab, Char))
                tdata = String.Empty
                tCmd = String.Empty
                tToolName = String.Empty
                For idx = 0 To itemdata.Length - 1
                    ' A field with no '=' gives zidx = 0 and an empty key, so it is skipped.
                    zidx = InStr(itemdata(idx).ToUpper, "=") ' make sure its uppercase
                    ' The key is the text before the first '='. For "CMD=ping $DEVICE", zidx is 4,
                    ' so tDv is "CMD" and the value is read from position 5 as "ping $DEVICE". A
                    ' Mid length past the end simply returns the rest of the string. Keys match in
                    ' any letter case.
                    tDv = Mid(itemdata(idx), 1, Math.Max(zidx - 1, 0)) 'before finding device name
                    Select Case tDv.ToUpper
                        Case "NAME"
                            tToolName = Mid(itemdata(idx), zidx + 1, itemdata(idx).Length)
                        Case "CMD"
                            tCmd = Mid(itemdata(idx), zidx + 1, itemdata(idx).Length)
                        Case "SCOPE"
                            tdata = Mid(itemdata(idx), zidx + 1, itemdata(idx).Length)
                    End Select
                Next
                'check tdata for match
                runOk = False
                ' A tool is listed when its SCOPE is missing, empty, or "ALL" or "COMPUTERS" in
                ' any letter case. Any other scope leaves it out. tdata is reset to String.Empty
                ' for every line, so the Nothing test only guards.
                If tdata Is Nothing Then
                    runOk = True
                Else
                    If tdata.Length = 0 Then
                        runOk = True
                    Else
                        If tdata.ToUpper = "ALL" Or tdata.ToUpper = "COMPUTERS" Then
                            runOk = True
                        End If
                    End If
                End If
                ' Lines that are blank or hold only spaces add no item.
                If runOk And y.Trim.Length > 0 Then
                    'add menu
                    MyTools.MenuItems.Add(tToolName, New System.EventHandler(AddressOf RunMyTools))
                End If
                y = tempData.ReadLine
            Loop
            tempData.Close()
        Catch e
            ' On a read error the reader is closed, and the message is both shown and logged.
            ' Items added before the failure stay in the menu.
            If Not tempData Is Nothing Then tempData.Close()
            MsgBox("An error occurred reading DWTools.ini.  " & e.Message)
            DWGMod.Zaddtolog("An error occurred reading DWTools.ini.  " & e.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Scans the tools file for the first line whose NAME equals TName in any letter case, closes
    ''' the file and returns that line's CMD text; SCOPE is not checked here. A missing file, no
    ''' matching line or a read error (which is shown and logged) makes the function return Nothing.
    ''' </summary>
    Public Function GetToolToRun(ByVal TName As String) As String
        Dim i As Integer
        Dim toolsfile As String
        Dim tempData As System.IO.StreamReader
        Dim y As String
        Dim idx As Integer
        Dim itemdata() As String
        Dim tToolName As String
        Dim tScope As String
        Dim tCmd As String
        Dim tdata As String
        Dim tpos As Integer
        Dim runOk As Boolean
        Dim tDv As String
        Dim tJu As String
        Dim zidx As Integer
        Dim e As System.Exception
        idx = 0
        toolsfile = DWMain.DEFDir & "DWTools.ini"
        Try
            If Not System.IO.File.Exists(toolsfile) Then Exit Function
            tempData = New System.IO.StreamReader(toolsfile)
            y = tempData.ReadLine
            Do
                If y Is Nothing Then Exit Do
                itemdata = y.Split(CType(vbTab, Char))
                tdata = String.Empty
                tCmd = String.Empty
                tToolName = String.Empty
                For idx = 0 To itemdata.Length - 1
                    ' Same field parsing as GetToolsList.
                    zidx = InStr(itemdata(idx).ToUpper, "=") ' make sure its uppercase
                    tDv = Mid(itemdata(idx), 1, Math.Max(zidx - 1, 0)) 'before finding device name
                    Select Case tDv.ToUpper
                        Case "NAME"
                            tToolName = Mid(itemdata(idx), zidx + 1, itemdata(idx).Length)
                        Case "CMD"
                            tCmd = Mid(itemdata(idx), zidx + 1, itemdata(idx).Length)
                        Case "SCOPE"
                            tdata = Mid(itemdata(idx), zidx + 1, itemdata(idx).Length)
                    End Select
                Next
                If TName.ToUpper = tToolName.ToUpper Then
                    tempData.Close()
                    Return tCmd
                End If
                y = tempData.ReadLine
            Loop
            tempData.Close()
        Catch e
            If Not tempData Is Nothing Then tempData.Close()
            MsgBox("An error occurred reading DWTools.ini.  " & e.Message)
            DWGMod.Zaddtolog("An error occurred reading DWTools.ini.  " & e.Message)
        End Try
    End Function
    ''' <summary>
    ''' Handles every tool item that GetToolsList adds, using the clicked item's caption as the tool
    ''' name. For each selected row of ListView1, $DEVICE becomes the row's text and $IPADDRESS
    ''' becomes its SubItems(4) text. Both match in any letter case because CompareMethod.Text is
    ''' used. The expanded command is then split into a program and its arguments. With no rows
    ''' selected, nothing runs.
    ''' </summary>
    Private Sub RunMyTools(ByVal Sender As Object, ByVal e As System.EventArgs)
        'run the process associated with toolstring
        'pass the device name
        Dim tTool As String
        Dim ToolName As String
        Dim zidx As Integer
        Dim tCmdExe As String
        Dim tHold1 As String
        Dim tHold2 As String
        Dim tHold3 As String
        Dim tProcess As System.Diagnostics.Process
        Dim deviceName As String
        Dim tHold4 As String
        Dim tSplitPoss As Integer
        Dim tpos As Integer
        Dim idx As Integer
        Dim e2 As System.Exception

        ToolName = CType(Sender.text, String)

        Try
            ' now search for tool string
            tTool = GetToolToRun(ToolName)
            ' A missing or empty command ends the click quietly, with no message.
            If tTool Is Nothing OrElse Not tTool.Length > 0 Then Exit Sub

            'tool found (tTool) string
            For Each idx In ListView1.SelectedIndices
                'replace $DEVICE with devicename
                tHold1 = Replace(tTool, "$DEVICE", ListView1.Items(idx).Text, Compare:=CompareMethod.Text)
                'replace $ipaddress with selected.ipaddress 
                tHold4 = Replace(tHold1, "$IPADDRESS", ListView1.Items(idx).SubItems(4).Text, Compare:=CompareMethod.Text)
                'find executable and argument 
                tCmdExe = String.Empty
                tHold3 = String.Empty
                ' Quoted form: for "my tool" -a, the closing quote is at position 9, so tCmdExe is
                ' "my tool" with both quotes kept and the arguments are the trimmed rest, -a. With
                ' no closing quote the syntax is reported and the remaining rows are skipped.
                If InStr(tHold4, """") = 1 Then
                    'if matched quotes then everything inside the quotes is the command exe with no quotes
                    'everything outside the quotes is the argument 
                    tSplitPoss = InStr(2, tHold4, """")
                    If tSplitPoss = 0 Then
                        MsgBox("Error with Tool.  Invalid syntax " & tTool)
                        Exit Sub
                    End If
                    tCmdExe = Mid(tHold4, 1, tSplitPoss)
                    If tSplitPoss < tHold4.Length Then tHold3 = Trim(Mid(tHold4, tSplitPoss + 1, tHold4.Length))
                Else
                    'if there is no quotes then we can assume everything before the first space 
                    'is the commandex
                    tHold2 = Trim(tHold4)
                    ' Unquoted form: the first space after trimming splits the string, so "ping
                    ' host1" gives the program ping and the argument host1. With no space the
                    ' whole string is the program and there are no arguments.
                    tpos = InStr(tHold2, " ")
                    If tpos > 0 Then
                        tCmdExe = Mid(tHold2, 1, tpos - 1)
                        tHold3 = Mid(tHold2, tpos + 1, tHold2.Length)
                    Else
                        tCmdExe = tHold2 : tHold3 = String.Empty

                    End If
                End If
                'start the process and pass agument
                tProcess = New System.Diagnostics.Process()
                With tProcess
                    ' Starts one process per selected row. The first failure goes to the Catch,
                    ' which shows the message and skips the rows still left.
                    .Start(tCmdExe, tHold3)

                End With
            Next
        Catch e2
            MsgBox("Unable to execute command " & e2.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Escape during a check clears IsChecking, the same flag that stop_devices_Click clears. Any
    ''' other key, or Escape when no check is running, changes nothing.
    ''' </summary>
    Private Sub Form1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Dim ch As Char
        If IsChecking Then
            If e.KeyCode = Keys.Escape Then
                'reset checknow
                IsChecking = False
            Else
            End If
        Else
        End If
    End Sub

    Private Sub stop_devices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'abort any current checking 
        IsChecking = False
    End Sub

    ''' <summary>
    ''' Writes each ListBox1 entry as one line to a file named by DWGMod.GetTempFileName, then opens
    ''' that file in Notepad. Each item is cast to String on the way.
    ''' </summary>
    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        'open listbox1 log in notepad
        Dim WR As System.IO.StreamWriter
        Dim i As Integer
        Dim tData As String
        Dim fn As String
        Dim PSi As ProcessStartInfo

        fn = DWGMod.GetTempFileName
        WR = New StreamWriter(fn)
        For i = 0 To ListBox1.Items.Count - 1
            tData = CType(Me.ListBox1.Items(i), String)
            WR.WriteLine(tData)
        Next
        WR.Close()

        PSi = New ProcessStartInfo("notepad.exe")
        PSi.WindowStyle = ProcessWindowStyle.Normal
        PSi.Arguments = fn
        System.Diagnostics.Process.Start(PSi)
    End Sub

    ''' <summary>
    ''' Cancel, at either the prompt or the save dialog, keeps the log, and No clears it without
    ''' saving. Yes writes each entry as one line and clears the log only if the write succeeded,
    ''' because a write error exits before the clear.
    ''' </summary>
    Private Sub clearlog_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clearlog_file.Click
        Dim TResult As MsgBoxResult
        Dim i As Integer
        Dim WR As StreamWriter
        Dim TDAT As String
        Dim Tname As String
        Dim dsave As SaveFileDialog
        Dim e2 As System.Exception

        TResult = MsgBox("Do you want to save the log file before clearing?", MsgBoxStyle.YesNoCancel)
        If TResult = MsgBoxResult.Cancel Then Exit Sub
        If TResult = MsgBoxResult.Yes Then
            dsave = New SaveFileDialog
            dsave.Title = "Save logfile"
            dsave.DefaultExt = ".TXT"
            dsave.Filter = "Text files(*.txt)|*.txt|All files(*.*)|*.*"
            If dsave.ShowDialog(Me) = DialogResult.Cancel Then
                Exit Sub
            End If
            Tname = dsave.FileName
            Try
                WR = New StreamWriter(Tname)
                For i = 0 To ListBox1.Items.Count - 1
                    TDAT = CType(Me.ListBox1.Items(i), String)
                    WR.WriteLine(TDAT)
                Next
                WR.Close()
            Catch e2
                If Not WR Is Nothing Then WR.Close()
                MsgBox("Error saving file " & e2.Message)
                Exit Sub
            End Try

            'export list1 to file
        End If
        ListBox1.Items.Clear()

    End Sub

    Private Sub print_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles print_file.Click
        Call pprint()
        'show the print dialog 

    End Sub

    Private Sub alertmenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles alertmenu.Popup
        If (lvAlerts.Items.Count = 0) Then
        End If

    End Sub

    ''' <summary>
    ''' tb is filled from its end, so it holds the selected indices highest first. Selecting rows 1,
    ''' 3 and 4 gives tb = 4, 3, 1, and LVALERTRemove is called in that order. If each call deletes
    ''' one row, the indices still waiting stay valid. With nothing selected tb is empty, and errors
    ''' are ignored.
    ''' </summary>
    Private Sub ClearAlerts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAlerts.Click
        Dim tb() As Integer
        Dim i2 As Integer
        Dim z2 As Integer
        Dim e2 As System.Exception

        Try
            ReDim tb(lvAlerts.SelectedItems.Count - 1)
            i2 = lvAlerts.SelectedItems.Count - 1
            For Each z2 In lvAlerts.SelectedIndices
                tb(i2) = z2
                i2 = i2 - 1
            Next

            For i2 = 0 To tb.Length - 1
                LVALERTRemove(tb(i2))
            Next
        Catch e2

        End Try

    End Sub

    Private Sub evMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles evMenu.Popup
    End Sub

    Private Sub MyTools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyTools.Click

    End Sub

    Private Sub MyTools_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyTools.Select
    End Sub


    ''' <summary>
    ''' Each preview builds a fresh pdoc through MakePrintDoc, so it shows the list as it is now.
    ''' </summary>
    Private Sub ppreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ppreview.Click
        If Not MakePrintDoc() Then Exit Sub
        PrintPreviewDialog1.Document = pdoc
        PrintPreviewDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' pdoc becomes a TextDocument of the list as ConvertToFileh2 lays it out, with the page
    ''' settings of Page Setup. False when the list could not be written out or read back.
    ''' </summary>
    Private Function MakePrintDoc() As Boolean
        'open and print the HTML file 
        Dim tFn As String
        Dim printvalues() As String
        Dim e2 As System.Exception

        Try
            tFn = ConvertToFileh2()
        Catch e2
            MsgBox("Unable to create temporary file. " & e2.Message)
            Return False
        End Try
        ' An empty name from ConvertToFileh2 means no file was made, so the function returns False
        ' without a message.
        If tFn.Length = 0 Then
            Return False
        End If

        ' read in the file to varible
        Dim tdata As String
        Dim tread As System.IO.StreamReader
        Try
            tread = New StreamReader(tFn)
            tdata = tread.ReadLine

            Do
                If tdata Is Nothing Then
                    Exit Do
                Else
                    ' Grows printvalues by one element per line read, so after the loop it holds
                    ' every line of the file in order. An empty file leaves it Nothing.
                    If printvalues Is Nothing Then
                        ReDim printvalues(0)
                    Else
                        ReDim Preserve printvalues(printvalues.Length)
                    End If
                End If

                printvalues(printvalues.Length - 1) = tdata
                tdata = tread.ReadLine
            Loop
            tread.Close()
        Catch e2
            MsgBox("Unable to read print temporary file. " & e2.Message)
            Return False
        End Try

        Try
            pdoc = New TextDocument(printvalues)
        Catch e2
            MsgBox("Error " & e2.Message)
        End Try
        ' The preview and the print use the page settings held in zDoc.
        pdoc.DefaultPageSettings = zDoc
        Return True
    End Function
    ''' <summary>
    ''' Called once per page for as long as HasMorePages is True. The TextDocument keeps offset, the
    ''' next line to draw, and Pagenumber across calls, so each page carries on where the last
    ''' stopped. Each page gets an orange-red band from the top down to four units below the top
    ''' margin, with the date, the page number and a title drawn over it.
    ''' </summary>
    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdoc.PrintPage
        Dim doc As TextDocument
        Dim sFormat As StringFormat
        Dim font As Font
        Dim charsFitted As Int32
        Dim PageLine As Integer
        Dim lineFeed As Single
        Dim linesPrinted As Single
        Dim df As DateTime
        Dim dotFont As Single = 8
        Dim e2 As System.Exception

        Try
            doc = CType(sender, TextDocument)
        Catch e2
            MsgBox("Error printing " & e2.Message)
            Exit Sub
        End Try

        font = New System.Drawing.Font("Courier New", 8)
        sFormat = New StringFormat(StringFormatFlags.LineLimit)


        Dim leftMargin As Single = e.MarginBounds.Left
        Dim topMargin As Single = e.MarginBounds.Top + 5

        lineFeed = font.GetHeight(e.Graphics)
        ' Pagenumber is reset to 0 after a finished run, so adding one here before the header is
        ' drawn makes the next first page show 1.
        doc.Pagenumber += 1
        If doc.DefaultPageSettings.Landscape Then PageLine = 1

        Dim drawPen As New Pen(Color.OrangeRed, 4)
        e.Graphics.FillRectangle(Brushes.OrangeRed, 0, 0, e.PageBounds.Right, e.MarginBounds.Top + 4)

        ' Places the date in from the right edge by the date text's length times the line height.
        ' The title below is roughly centred by treating each character as 8 units wide.
        e.Graphics.DrawString("Date:" & Date.Now.ToString, font, Brushes.Black, e.PageBounds.Right - Date.Now.ToString.Length * lineFeed, 4)
        e.Graphics.DrawString("Page:" & doc.Pagenumber.ToString, font, Brushes.Black, 5, 5)
        Dim TitleText As String = "LANBrowser Report for test"

        e.Graphics.DrawString(TitleText, font, Brushes.Black, e.PageBounds.Right / 2 - TitleText.Length / 2 * dotFont, 20)

        ' Draws lines one line height apart, starting five units below the top margin. The loop
        ' stops once the following line would pass MarginBounds.Bottom or the text runs out, and
        ' it always draws at least one line. With Top 100, Bottom 1000 and a line height of 13, it
        ' stops after 68 lines, since 105 + 68 × 13 + 13 = 1002.
        Do
            e.Graphics.DrawString(doc.text(doc.offset), font, Brushes.Black, leftMargin, topMargin)
            doc.offset += 1
            topMargin += lineFeed
            linesPrinted = topMargin + lineFeed
        Loop Until linesPrinted > e.MarginBounds.Bottom Or doc.offset > doc.text.GetUpperBound(0)
        ' More pages are requested while offset still points at an undrawn line.
        If doc.offset <= doc.text.GetUpperBound(0) Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            ' Setting offset and Pagenumber back to 0 after the last page makes a later print or
            ' preview of the same document start again at the first line and first page.
            doc.offset = 0
            doc.Pagenumber = 0
        End If

    End Sub
    ''' <summary>
    ''' Builds a fresh pdoc and lets the user pick a printer. On OK, Print raises pdoc_PrintPage
    ''' once per page. Any other result prints nothing.
    ''' </summary>
    Private Sub pprint()
        Dim PS As PrintDialog

        If Not MakePrintDoc() Then Exit Sub
        PS = New PrintDialog()
        PS.Document = Me.pdoc
        If PS.ShowDialog = DialogResult.OK Then
            Me.pdoc.Print()
        End If

    End Sub

End Class
