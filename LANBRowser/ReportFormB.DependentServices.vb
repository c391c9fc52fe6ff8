' Acts on the rows selected in ListView1 of a report form. It stops Windows shares, logs machines
' off through clsRunCmd2, opens shares, drives or hosts in Explorer and files in Notepad, and
' stops or restarts a service together with its dependents. ListView2 holds the full set of
' columns and items, and column selection rebuilds ListView1 from it. The service routines walk
' dependents two levels deep through GetDepsT, write progress through db and write results back
' into ListView1 through UpdateStatus. The fields fr, frs, cmdrun, SelectColumns,
' MandatoryColumns, ReportType and Done are shared between these methods.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Management
Imports System.Data.SqlClient
Imports System.ServiceProcess
Imports Microsoft.Win32
Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
#End Region


    ''' <summary>
    ''' Any answer other than Yes, including Cancel, aborts before anything is changed. Each
    ''' selected row supplies the device from column 0 and the share name from column 1. A fresh
    ''' W32Shares is used per row, and the returned message is both logged and appended to fr, so
    ''' the dialog shows every row's result at once after the loop.
    ''' </summary>
    Private Sub StopShare(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'windows shares.
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim result As MsgBoxResult
        result = MsgBox("Are you sure you want to stop sharing the selected shares?", MsgBoxStyle.YesNoCancel, "Warning")
        If result <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        fr = New frmResponse
        Dim k As Integer

        Dim DevName, ShareName, msg As String
        Dim W32 As W32Shares

        For Each k In ListView1.SelectedIndices

            DevName = ListView1.Items.Item(k).Text
            ShareName = ListView1.Items.Item(k).SubItems(1).Text
            W32 = New W32Shares
            ' A line break is added before each message, so results from several rows stay on
            ' separate lines.
            fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf

            msg = W32.StopShare(DevName, ShareName)
            ZAddtolog(msg)
            fr.TextBox1.Text = fr.TextBox1.Text & msg
        Next

        ' The results dialog is modal and is shown only once, after all selected shares have been
        ' processed, then disposed.
        fr.ShowDialog(Me)
        fr.Dispose()
    End Sub
    ''' <summary>
    ''' Receives text raised by cmdrun and appends it, with a line break, to the response form. frs
    ''' must already exist, which Logoff ensures by creating it before any command is issued.
    ''' </summary>
    Private Sub cmdrun_msg(ByVal s As String) Handles cmdrun.showmsg
        frs.TextBox1.Text = frs.TextBox1.Text & s & vbCrLf
    End Sub

    ''' <summary>
    ''' Re-enables the response form's button that Logoff disabled, so the user can close it only
    ''' once the command object signals completion.
    ''' </summary>
    Private Sub cmdrun_done() Handles cmdrun.Done
        frs.Button1.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens the response form non-modally with its button disabled, then asks clsRunCmd2 to run
    ''' the same command line against the machine named in column 0 of each selected row. Output and
    ''' completion arrive through the cmdrun_msg and cmdrun_done handlers.
    ''' </summary>
    Private Sub Logoff(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim j, k As Integer
        Dim dev As String
        Dim such As String
        Dim sruncmd As String
        Dim WP As WProcessLocal

        ' The prefix and the command are passed separately to cmdrun.Logoff, and each machine
        ' receives the same pair.
        such = "cmd.exe /c"
        sruncmd = "RUNDLL32.exe user32.dll , ExitWindowsEx, 16"
        WP = New WProcessLocal

        frs = New FrmRunCmdResp
        frs.Button1.Enabled = False
        frs.Show()

        j = 0

        cmdrun = New clsRunCmd2

        For Each k In ListView1.SelectedIndices
            dev = ListView1.Items.Item(k).Text
            cmdrun.Logoff(dev, such, sruncmd)

        Next
        cmdrun = Nothing
        Exit Sub
    End Sub
    ''' <summary>
    ''' Starts one Notepad process per selected row, passing the text of column 1 as its argument.
    ''' Any failure in the loop stops the remaining rows and shows a single message box.
    ''' </summary>
    Private Sub Notepadit(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim k As Integer
        Dim directory As Object
        Dim mystartinfo As System.Diagnostics.ProcessStartInfo
        Try
            If ListView1.SelectedItems.Count = 0 Then Exit Sub
            For Each k In ListView1.SelectedIndices
                directory = ListView1.Items.Item(k).SubItems(1).Text
                mystartinfo = New System.Diagnostics.ProcessStartInfo("notepad.exe")
                mystartinfo.WindowStyle = ProcessWindowStyle.Normal
                mystartinfo.Arguments = CStr(directory)
                System.Diagnostics.Process.Start(mystartinfo)
            Next
        Catch ex As Exception
            MsgBox("Error launching explorer-" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a UNC path from the device in column 0 and the share in column 1 and opens it in
    ''' Explorer. For example, "SRV1" with "Public" gives \\SRV1\Public, and there is one Explorer
    ''' window per selected row.
    ''' </summary>
    Private Sub Exploreit2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim k As Integer
        Dim directory As Object
        Dim mystartinfo As System.Diagnostics.ProcessStartInfo
        Try
            If ListView1.SelectedItems.Count = 0 Then Exit Sub

            For Each k In ListView1.SelectedIndices
                directory = "\\" & ListView1.Items.Item(k).Text & "\" & ListView1.Items.Item(k).SubItems(1).Text
                mystartinfo = New System.Diagnostics.ProcessStartInfo("Explorer.exe")
                mystartinfo.WindowStyle = ProcessWindowStyle.Normal
                mystartinfo.Arguments = CStr(directory)
                System.Diagnostics.Process.Start(mystartinfo)

            Next
        Catch ex As Exception
            MsgBox("Error launching explorer-" & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The path opened depends on ReportType, compared in upper case. Report types not listed here
    ''' do nothing, so the menu item is harmless on other reports.
    ''' </summary>
    Private Sub Exploreit(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim j, k As Integer
        Dim directory As Object
        Dim drv As Object
        Dim mystartinfo As System.Diagnostics.ProcessStartInfo
        Try
            If ListView1.SelectedItems.Count = 0 Then Exit Sub
            Select Case ReportType.ToUpper
                Case "DISK INFORMATION"

                    For Each j In ListView1.SelectedIndices
                        ' Only the first character of the drive column is used, followed by "$".
                        ' For example, device "SRV1" with drive "C:" opens \\SRV1\C$.
                        directory = "\\" & ListView1.Items.Item(j).Text & "\" & Mid(ListView1.Items.Item(j).SubItems(1).Text, 1, 1) & "$"
                        mystartinfo = New System.Diagnostics.ProcessStartInfo("Explorer.exe")
                        mystartinfo.WindowStyle = ProcessWindowStyle.Normal
                        mystartinfo.Arguments = CStr(directory)
                        System.Diagnostics.Process.Start(mystartinfo)
                    Next
                Case "PING UTILITIES"
                    For Each k In ListView1.SelectedIndices
                        ' Ping reports have no path column, so only the host itself is opened, for
                        ' example \\SRV1.
                        drv = "\\" & ListView1.Items.Item(k).Text
                        mystartinfo = New System.Diagnostics.ProcessStartInfo("Explorer.exe")
                        mystartinfo.WindowStyle = ProcessWindowStyle.Normal
                        mystartinfo.Arguments = CStr(drv)
                        System.Diagnostics.Process.Start(mystartinfo)
                    Next
                Case "SHARE INFORMATION", "FILE PROPERTIES"
                    For Each j In ListView1.SelectedIndices
                        directory = "\\" & ListView1.Items.Item(j).Text & "\" & ListView1.Items.Item(j).SubItems(1).Text
                        mystartinfo = New System.Diagnostics.ProcessStartInfo("Explorer.exe")
                        mystartinfo.WindowStyle = ProcessWindowStyle.Normal
                        mystartinfo.Arguments = CStr(directory)
                        System.Diagnostics.Process.Start(mystartinfo)
                    Next
            End Select
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the first column whose header matches ColName, ignoring case, and returns that cell of
    ''' row Rowindx. If no header matches, the function returns Nothing because no value is ever
    ''' assigned. A row index outside ListView1.Items throws.
    ''' </summary>
    Private Function GetColumnData(ByVal ColName As String, ByVal Rowindx As Integer) As String

        Dim i As Integer

        For i = 0 To ListView1.Columns.Count - 1
            If ListView1.Columns(i).Text.ToUpper = ColName.ToUpper Then
                GetColumnData = ListView1.Items(Rowindx).SubItems(i).Text
                Exit For
            End If
        Next

    End Function
    ''' <summary>
    ''' The context menu is rebuilt on every mouse release over the list, so its entries can reflect
    ''' the current selection and report type.
    ''' </summary>
    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
        Call CreateUserMenu()
    End Sub
    ''' <summary>
    ''' Fills MandatoryColumns with header names for the current ReportType before the column dialog
    ''' opens. The default case copies the first two headers of ListView2, so ListView2 must have at
    ''' least two columns there.
    ''' </summary>
    Private Sub ManDCols()

        Select Case ReportType.ToUpper
            Case "IIS", "IIS INFORMATION"
                ReDim MandatoryColumns(2)
                MandatoryColumns(0) = "DEVICE"
                MandatoryColumns(1) = "NAME"
                MandatoryColumns(2) = "BINDINGS"
            Case "TERMINALSERVICESD", "TERMINALSERVICES"
                ReDim MandatoryColumns(1)
                MandatoryColumns(0) = "DEVICE"
                MandatoryColumns(1) = "SESSION ID"
            Case "USERS", "LOCAL USERS", "DOMAINUSERS", "GROUPINFROMATION"
                ReDim MandatoryColumns(1)
                MandatoryColumns(0) = "USERNAME"
                MandatoryColumns(1) = "LOCATION"

            Case "SCHEDULEDJOBS"
                ReDim MandatoryColumns(1)
                MandatoryColumns(0) = "DEVICE"
                MandatoryColumns(1) = "JOBID"
            Case "PROCESSINFORMATION"
                ReDim MandatoryColumns(1)
                MandatoryColumns(0) = "DEVICE"
                MandatoryColumns(1) = "ID"
            Case "EVENTLOG", "EVENTID"
                ReDim MandatoryColumns(2)
                MandatoryColumns(0) = "DEVICE"
                MandatoryColumns(1) = "EVENTLOG"
                MandatoryColumns(2) = "STATUS"

            Case Else
                ReDim MandatoryColumns(1)
                ZAddtolog("MandCols: Reporttype=" & ReportType & " using default")
                MandatoryColumns(0) = ListView2.Columns(0).Text
                MandatoryColumns(1) = ListView2.Columns(1).Text
        End Select

    End Sub
    ''' <summary>
    ''' Both arrays are cleared first, so nothing from a previous selection survives. GetCols then
    ''' fills SelectColumns with every ListView2 header, and after OK the contents of SelectColumns
    ''' are read as the chosen headers.
    ''' </summary>
    Private Sub mnSelectColumns_View_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnSelectColumns_View.Click
        SelectColumns = Nothing
        MandatoryColumns = Nothing

        If GetCols() Then
            ManDCols()
            Dim OrigCols As String() = SelectColumns
            Dim DC As New ReportFrmSelColumns
            Dim result As DialogResult
            result = DC.ShowDialog(Me)
            If result = Windows.Forms.DialogResult.OK Then
                Dim cnt, i, j As Integer
                Dim ColIndices() As Integer
                cnt = 0
                Cursor = Cursors.WaitCursor
                ListView1.BeginUpdate()
                ' ListView1 first gets a clone of every ListView2 column, so its column indices
                ' match ListView2's before any are removed. A width of -1 sizes each column to its
                ' longest item.
                ListView1.Columns.Clear()

                For i = 0 To ListView2.Columns.Count - 1

                    ListView1.Columns.Add(CType(ListView2.Columns(i).Clone, ColumnHeader))
                    ListView1.Columns(i).Width = -1
                Next
                ' Maps each chosen name to the index of the first ListView2 column with that
                ' header, ignoring case. Names that match no header are skipped, and cnt counts
                ' only the matches.
                For i = 0 To SelectColumns.Length - 1

                    For j = 0 To ListView2.Columns.Count - 1

                        If ListView2.Columns(j).Text.ToUpper = SelectColumns(i).ToUpper Then
                            ' The array grows by one element per match, starting at a single
                            ' element the first time.
                            If ColIndices Is Nothing Then
                                ReDim ColIndices(0)
                            Else
                                ReDim Preserve ColIndices(cnt)
                            End If
                            ColIndices(cnt) = j
                            cnt += 1
                            Exit For
                        End If
                    Next j
                Next i
                ' With no matches the array becomes empty rather than Nothing, so the keep test
                ' below finds nothing and every column is removed.
                If ColIndices Is Nothing Then ColIndices = New Integer() {}
                'remove items that are not selected.
                ListView1.Items.Clear()
                ' Items are cloned from ListView2, so ListView1 always starts from the full data
                ' set rather than from a previously filtered view.
                For i = 0 To ListView2.Items.Count - 1
                    Dim il As ListViewItem
                    il = ListView2.Items(i).Clone
                    ListView1.Items.Add(il)
                Next
                ' Columns are walked from last to first so that RemoveAt does not shift the
                ' indices still to be checked. For example, with columns 0 to 4 and kept indices
                ' {0, 2}, columns 4, 3 and 1 are removed in that order.
                For i = ListView2.Columns.Count - 1 To 0 Step -1

                    'see if its a keeper
                    Dim keep As Boolean = False
                    For j = 0 To ColIndices.Length - 1
                        If i = ColIndices(j) Then
                            keep = True
                            Exit For
                        End If
                    Next j
                    If keep = False Then ListView1.Columns.RemoveAt(i)
                Next i
                ListView1.EndUpdate()
            End If
        End If
        ' Reached whether or not the dialog returned OK, so the wait cursor set above is always
        ' cleared.
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Copies every ListView2 header text into SelectColumns and returns True. If an exception
    ''' occurs it is logged and the function returns False, its default value, so the caller skips
    ''' the dialog.
    ''' </summary>
    Private Function GetCols() As Boolean
        Dim i As Integer
        Try

            ReDim SelectColumns(ListView2.Columns.Count - 1)

            For i = 0 To ListView2.Columns.Count - 1

                SelectColumns(i) = ListView2.Columns(i).Text

            Next
            Return True
        Catch ex As Exception
            ZAddtolog("GetCols:  " & ex.Message)
        End Try
    End Function
    Private Sub ToolsMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolsMenu.Popup

    End Sub

    ''' <summary>
    ''' Restarts in this order: for each direct dependent of Sname, that dependent's own dependents
    ''' first, then the dependent itself, then Sname. Each start waits up to 20 seconds for Running,
    ''' and a timeout throws into the nearest Catch. The selected-row lookup sits outside the Try,
    ''' so calling this with no row selected throws to the caller.
    ''' </summary>
    Private Function RestartDependentServices(ByVal Sname As ServiceController) As Boolean
        Dim sc As ServiceController() = GetDepsT(Sname)
        Dim dev As String = ListView1.SelectedItems(0).Text

        Dim sv, sv2 As ServiceController

        Try
            If Not sc Is Nothing Then
                For Each sv2 In sc
                    Dim sv3 As ServiceController()
                    sv3 = GetDepsT(sv2)
                    If Not sv3 Is Nothing Then
                        For Each sv In sv3
                            Try
                                db.SetdlgText("Restarting " & sv.DisplayName)
                                ' Only second-level services that are not already running are
                                ' started, while a running one is just marked "Started" in the
                                ' list.
                                If sv.Status <> ServiceControllerStatus.Running Then
                                    sv.Start()
                                    sv.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(20))
                                End If
                                If sv.Status = ServiceControllerStatus.Running Then
                                    Call UpdateStatus(sv.MachineName, sv.DisplayName, "Started")
                                Else
                                    ' On failure the progress dialog is cancelled before the
                                    ' message box, and the whole restart stops with False.
                                    db.CancelIT()
                                    MsgBox("Unable to restart " & sv.DisplayName)
                                    Return False
                                End If
                            Catch ex As Exception
                                db.CancelIT()
                                MsgBox("RestartDependentServices Error:" & ex.Message)
                                Return False
                            End Try

                        Next
                    End If
                    ' Refresh reloads the cached status, because sv2 is checked after its
                    ' dependents may have changed state.
                    sv2.Refresh()

                    If sv2.Status = ServiceControllerStatus.Stopped Then
                        db.SetdlgText("Restarting " & sv2.DisplayName)
                        sv2.Start()
                        sv2.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(20))
                        sv2.Refresh()
                    End If
                    If sv2.Status = ServiceControllerStatus.Running Then
                        Call UpdateStatus(sv2.MachineName, sv2.DisplayName, "Started")
                    Else
                        ' Returns False without cancelling the progress dialog or showing a
                        ' message, unlike the failures above.
                        Return False
                    End If
                Next
            End If
        Catch ex As Exception
            db.CancelIT()
            MsgBox("RestartDependentServices2 Error:" & ex.Message)
            Return False
        End Try
        Try

            db.SetdlgText("Restarting " & Sname.DisplayName)

            Sname.Refresh()
            ' Sname is started only when it is Stopped. Any other state, such as a pending one,
            ' falls through to the check below and fails unless it is already Running.
            If Sname.Status = ServiceControllerStatus.Stopped Then
                Sname.Start()

                Sname.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(20))
            ElseIf Sname.Status = ServiceControllerStatus.Running Then
                Call UpdateStatus(Sname.MachineName, Sname.DisplayName, "Started")
            End If
            ' Done keeps the final outcome in the shared field, which StopDependentservices later
            ' reads to decide whether to cancel the dialog.
            Done = Sname.Status = ServiceControllerStatus.Running
            If Done = False Then
                db.CancelIT()
                Return False
            End If
            Call UpdateStatus(Sname.MachineName, Sname.DisplayName, "Started")

        Catch ex As Exception
            db.CancelIT()
            MsgBox("Error Restarting Service " & Sname.DisplayName)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Stops services in the reverse of the restart order: each direct dependent's own dependents,
    ''' then the dependent, then sname. Every stop is recorded in the change log and waits up to 20
    ''' seconds. A stopped service has its status cell cleared to an empty string.
    ''' </summary>
    Private Function StopDependentservices(ByVal sname As ServiceController) As Boolean
        Dim sc As ServiceController() = GetDepsT(sname)
        Dim dev As String = ListView1.SelectedItems(0).Text


        Dim sv2, sv As ServiceController
        Try
            If Not sc Is Nothing Then
                For Each sv2 In sc

                    Dim scs As ServiceController()
                    scs = GetDepsT(sv2)
                    If Not scs Is Nothing Then
                        For Each sv In scs
                            Try
                                db.SetdlgText("Stopping " & sv.DisplayName)
                                If sv.Status <> ServiceControllerStatus.Stopped Then
                                    sv.Stop()
                                    ZAddtoChangelog("Service " & sv.MachineName & "\" & sv.DisplayName & " stop issued.")
                                    sv.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(20))
                                    If sv.Status = ServiceControllerStatus.Stopped Then
                                        Call UpdateStatus(sv.MachineName, sv.DisplayName, "")
                                    End If
                                Else
                                    Call UpdateStatus(sv.MachineName, sv.DisplayName, "")
                                End If
                            Catch ex As Exception
                                MsgBox("StopDependentServices1 Error:" & ex.Message)
                                ' The dialog is cancelled only when Done is False, and Done still
                                ' holds whatever the previous stop or restart left in it at this
                                ' point.
                                If Done = False Then db.CancelIT()
                                Return False
                            End Try

                        Next
                    End If
                    If sv2.Status <> ServiceControllerStatus.Stopped Then
                        db.SetdlgText("Stopping " & sv2.DisplayName)
                        sv2.Stop()
                        ZAddtoChangelog("Service " & sv2.MachineName & "\" & sv2.DisplayName & " stop issued.")
                        sv2.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(20))
                        If sv2.Status = ServiceControllerStatus.Stopped Then
                            Call UpdateStatus(sv2.MachineName, sv2.DisplayName, "")
                        Else
                            ' The function stops with False if a direct dependent does not reach
                            ' Stopped, leaving sname running and the dialog open.
                            Return False
                        End If
                    Else
                        Call UpdateStatus(sv2.MachineName, sv2.DisplayName, "")
                    End If
                Next
            End If
        Catch ex As Exception
            ' An error while stopping dependents is reported but does not return, so the code
            ' still goes on to stop sname itself.
            MsgBox("StopDependentServices2 Error:" & ex.Message)
        End Try
        ' An exception from here on is reported and the function returns False.
        Try

            db.SetdlgText("Stopping " & sname.DisplayName)
            If sname.Status <> ServiceControllerStatus.Stopped Then
                sname.Stop()
                ZAddtoChangelog("Service " & sname.MachineName & "\" & sname.DisplayName & " stop issued.")
                sname.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(20))
            Else
                Call UpdateStatus(sname.MachineName, sname.DisplayName, "")
            End If
            ' Done is True only when sname actually reached Stopped, including the case where it
            ' was already stopped.
            Done = sname.Status = ServiceControllerStatus.Stopped
            If Done = False Then
                db.CancelIT()
                Return False
            End If
            Call UpdateStatus(sname.MachineName, sname.DisplayName, "")

        Catch ex As Exception
            If Done = False Then db.CancelIT()
            MsgBox("StopDependentServices3 Error:" & ex.Message)
            Return False
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Returns only the direct dependents of the given service, copied into an array that grows one
    ''' element at a time. When there are none the result is Nothing, which is why every caller
    ''' tests Is Nothing before looping.
    ''' </summary>
    Private Function GetDepsT(ByVal deps As ServiceController) As ServiceController()
        Dim sc As ServiceController()
        Dim sv2 As ServiceController
        Dim DX As Integer = 0
        Dim LastDX As Integer
        Dim do2 As Boolean
        Dim i, j As Integer
        Dim M As String = String.Empty

        For Each sv2 In deps.DependentServices
            ReDim Preserve sc(DX)
            sc(DX) = sv2
            DX += 1
        Next
        do2 = True
        i = 0
        j = 0
        LastDX = DX

        Return sc
    End Function

    ''' <summary>
    ''' Collects the services the given one depends on, across all levels, breadth first. Each pass
    ''' of the While loop scans only the entries from j to LastDX - 1, which are those added in the
    ''' previous pass. For example, if A depends on B and B on C, the first pass adds C after B, the
    ''' next finds nothing under C, and {B, C} is returned. A service reached by two paths appears
    ''' twice, and no dependencies gives Nothing.
    ''' </summary>
    Private Function GetDeps(ByVal deps As ServiceController) As ServiceController()
        Dim sc As ServiceController()
        Dim sv2 As ServiceController
        Dim DX As Integer = 0
        Dim LastDX As Integer
        Dim j, i As Integer
        Dim do2 As Boolean
        Dim M As String = String.Empty
        For Each sv2 In deps.ServicesDependedOn
            ReDim Preserve sc(DX)
            sc(DX) = sv2
            DX += 1
        Next
        do2 = True
        i = 0
        j = 0
        LastDX = DX
        While do2 = True
            do2 = False
            For i = j To LastDX - 1
                For Each sv As ServiceController In sc(i).ServicesDependedOn
                    do2 = True
                    ReDim Preserve sc(DX)
                    sc(DX) = sv
                    DX += 1
                Next
            Next
            j = LastDX
            LastDX = DX
        End While


        Return sc
    End Function
    ''' <summary>
    ''' Updates the first row whose column 0 matches the machine name and whose column 1 matches the
    ''' service display name, ignoring case, by writing Status into column 2. Rows need at least
    ''' three cells, and when no row matches nothing changes.
    ''' </summary>
    Private Function UpdateStatus(ByVal Devname As String, ByVal Servname As String, ByVal Status As String)

        Dim j As Integer
        For j = 0 To ListView1.Items().Count - 1

            If ListView1.Items(j).SubItems(1).Text.ToUpper = Servname.ToUpper And ListView1.Items(j).Text.ToUpper = Devname.ToUpper Then
                ListView1.Items(j).SubItems(2).Text = Status
                Exit For
            End If
        Next
    End Function

End Class
