' Runs Form1's device menus, list and timer: entries live in the DWMain.Entries array, and each
' ListView1 row holds its array index in Tag, so the handlers turn a row position into an entry
' through Val(Tag). Adding grows the array and shows the new row. Modifying copies an entry into
' DWGMod.EditEntry for frmEntryAdd and back. Removing shifts both the array and the higher row
' tags down by one. StartTimer loads each countdown in seconds from the entry's interval; each
' one-second tick of Timer1 decrements active entries due today, runs CheckItem at zero and
' reloads the countdown. The shared Intimer flag stops ticks from overlapping and lets removal
' wait for a running tick.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Math
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets every EditEntry field and sets Editing to False before frmEntryAdd is shown for a new
    ''' entry; ModifyEntries instead fills EditEntry from an existing entry and sets Editing to
    ''' True.
    ''' </summary>
    Private Sub ClearEditEntry()
        'Clear the EditEntry struture
        With DWGMod.EditEntry
            .node = ""
            .service = ""
            .action = ""
            .DaysOfWeek = ""
            .endtime = ""
            .interval = ""
            .intervalCtr = 0
            .mailuser = ""
            .param1 = ""
            .param2 = ""
            .param3 = ""
            .param4 = ""
            .timeleft = 0
            .popup = False
            .SendMsgTo = ""
            .starttime = ""
        End With
        'We are not yet editing an entry
        DWGMod.Editing = False
    End Sub

    ''' <summary>
    ''' A column width of -1 makes the ListView size each column to its longest item text.
    ''' </summary>
    Private Sub ResizeCOlumns()
        Dim i As Integer
        For i = 0 To ListView1.Columns.Count - 1
            ListView1.Columns.Item(i).Width = -1
        Next
    End Sub
    ''' <summary>
    ''' Appends DWGMod.NewEntry as a new last element of DWMain.Entries only when the dialog returns
    ''' OK; the status count is refreshed either way.
    ''' </summary>
    Private Sub add_devices_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles add_devices.Click
        Dim f As New frmEntryAdd()
        Dim idx As Integer
        ClearEditEntry() 'Clears out any existing names - import for the first time
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' A Nothing array means no entries yet, so ReDim to upper bound 0 creates a single
            ' slot; otherwise the old Length becomes the new last index, e.g. 3 entries give idx 3
            ' and a length of 4.
            If DWMain.Entries Is Nothing Then
                idx = 0
                ReDim DWMain.Entries(0)
            Else
                idx = DWMain.Entries.Length
                ReDim Preserve DWMain.Entries(idx)
            End If

            DWMain.Entries(idx) = DWGMod.NewEntry
            'Show the new entry on the form
            ShowEntry(idx, DWMain.Entries(idx), True)
        End If
        UpdateStatusCount()
    End Sub

    ''' <summary>
    ''' Called once a second while Timer1 is enabled; when running is False (paused) it only shows
    ''' "Paused", so countdowns freeze without the timer stopping.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim i As Integer
        Dim DayName As String
        Dim EntryId, TimeLeft As Integer
        Dim LastRunIdx As Integer
        'Exit if we are already handling a timer event
        If Intimer Then
            Exit Sub
        Else
            Intimer = True
        End If
        If running Then
            StatusBar1.Panels(1).Text = "Active"
            If ListView1.Items.Count = 0 Then
                Intimer = False
                Exit Sub
            End If
            For i = 0 To ListView1.Items.Count - 1
                ' Tag holds the entry's index in DWMain.Entries, not the row position, which
                ' changes when the list is sorted.
                EntryId = Val(ListView1.Items(i).Tag)
                Try
                    TimeLeft = Val(DWMain.Entries(EntryId).timeleft)
                Catch ex As Exception

                End Try
                ' Takes the first three letters of the day name, e.g. Wednesday gives "Wed", which
                ' is matched without case against DaysOfWeek strings such as "MONWEDFRI" built by
                ' setnewtime_Devices_Click.
                DayName = Mid(System.DateTime.Now.DayOfWeek.ToString(), 1, 3)
                'Is the device active?
                If DWMain.Entries(EntryId).Isactive Then
                    'Is DAY of week enabled
                    If (InStr(DWMain.Entries(EntryId).DaysOfWeek.ToUpper, DayName.ToUpper) > 0) Then
                        'Yes, so check Time left
                        TimeLeft = TimeLeft - 1
                        DWMain.Entries(EntryId).timeleft = TimeLeft
                        ' Once the countdown reaches zero the entry is checked, the Last Run cell
                        ' gets today's date, and the countdown restarts from the full interval in
                        ' seconds.
                        If TimeLeft <= 0 Then
                            CheckItem(i)
                            LastRunIdx = GetColIndex("Last Run")
                            ' GetColIndex returns 0 when no column has that name, so 0 is treated
                            ' as missing here, which also means a "Last Run" column in the first
                            ' position is never written.
                            If LastRunIdx > 0 Then
                                ListView1.Items(i).SubItems(LastRunIdx).Text = System.DateTime.Now.ToShortDateString
                            End If
                            DWMain.Entries(EntryId).timeleft = ConvertInttoTimeLeft(DWMain.Entries(EntryId).interval)
                        End If
                        ShowTimeLeft(i, DWMain.Entries(EntryId).timeleft)
                    End If
                End If
            Next
            'Update popup window if settings specify to with timer 1 was enabled
            If ShowPopups Then
                ' ShowPopups is a one-shot flag: the popup form is shown once and the flag cleared
                ' until something sets it again.
                fPopup.Show()
                ShowPopups = False
            End If
        Else
            StatusBar1.Panels(1).Text = "Paused"
        End If

        Intimer = False
    End Sub

    ''' <summary>
    ''' Removes every selected row and its entry, keeping the Tag values in step with the array as
    ''' it shrinks.
    ''' </summary>
    Private Sub Remove_Devices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Remove_Devices.Click
        Dim i, ctr As Integer
        Dim si() As Integer
        Dim IDX As Integer
        Dim tagIdx As Integer
        If ListView1.Items.Count = 0 Then Exit Sub
        'First we'll dimension an array of selected items in selectedlist
        ctr = 0
        ' Copies the selected row positions into si, because removing rows while looping over
        ' SelectedIndices would change that collection.
        For Each i In ListView1.SelectedIndices
            ReDim Preserve si(ctr)
            si(ctr) = i
            ctr = ctr + 1
        Next
        If si Is Nothing Then Exit Sub
        Dim haspaused As Boolean
        haspaused = False
        ' If a tick is in progress, DoEvents lets it finish; Intimer is then held True so further
        ' ticks exit at once while the array is reshaped, and released after the loop.
        If Intimer Then
            haspaused = True
            'Wait for the timer event to complete
            Do Until Intimer = False
                Application.DoEvents()
            Loop
            'Stop any further Timer event calls
            Intimer = True
        End If
        ' Works from the last selected position to the first, so removing a later row does not
        ' move the earlier positions still waiting in si.
        For i = si.Length - 1 To 0 Step -1
            tagIdx = Val(ListView1.Items(si(i)).Tag)
            ' Every row whose tag is above the removed one drops by one to match the shift
            ' RemoveEntry makes, e.g. removing tag 1 from tags 0 to 3 turns tags 2 and 3 into 1
            ' and 2; an ARRAYINDEX column, if shown, is rewritten to match.
            For j As Integer = 0 To ListView1.Items.Count - 1
                If ListView1.Items(j).Tag > tagIdx Then
                    ListView1.Items(j).Tag = ListView1.Items(j).Tag - 1
                    IDX = GetColIndexof("ARRAYINDEX")
                    If IDX >= 0 Then
                        ListView1.Items(j).SubItems(IDX).Text = ListView1.Items(j).Tag
                    End If
                End If
            Next
            RemoveEntry(tagIdx)
            ListView1.Items.RemoveAt(si(i))
        Next
        If haspaused Then
            'restart timer
            Intimer = False
        End If
        UpdateStatusCount()
    End Sub

    ''' <summary>
    ''' Case-insensitive search of the column headers, returning -1 when no header matches, unlike
    ''' GetColIndex.
    ''' </summary>
    Private Function GetColIndexof(ByVal s As String) As Integer
        Dim i As Integer
        For i = 0 To ListView1.Columns.Count - 1
            If ListView1.Columns(i).Text.ToUpper = s.ToUpper Then
                Return i
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Deletes one element from DWMain.Entries by moving every later element down one place and
    ''' cutting off the last slot.
    ''' </summary>
    Private Sub RemoveEntry(ByVal Index As Integer)
        Dim j As Integer
        If DWMain.Entries Is Nothing Then
            Exit Sub
        Else
            ' With a single entry the array becomes Nothing whatever Index is, which
            ' add_devices_Click treats as empty.
            If DWMain.Entries.Length = 1 Then
                DWMain.Entries = Nothing
                Exit Sub
            End If
            If Index > DWMain.Entries.Length Then
                Exit Sub
            End If
            If DWMain.Entries.Length > 1 Then
                ' Example: 4 entries and Index 1 copy entries 2 and 3 into 1 and 2, then ReDim
                ' Preserve to upper bound 2 leaves 3 entries.
                For j = Index To DWMain.Entries.Length - 1 - 1
                    DWMain.Entries(j) = DWMain.Entries(j + 1)
                Next
                ReDim Preserve DWMain.Entries(DWMain.Entries.Length - 1 - 1)
            Else
                'OK since there is only one remove the entry
                DWMain.Entries = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the list to the file named by DWMain.CurrentDefault through DWDeviceList.SaveAs and
    ''' shows that path in the third status panel.
    ''' </summary>
    Private Sub Save_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Save_file.Click
        Dim objFile As DWDeviceList
        objFile = New DWDeviceList
        objFile.SaveAs(DWMain.CurrentDefault)
        StatusBar1.Panels(2).Text = "Current File:" & DWMain.CurrentDefault
    End Sub
    ''' <summary>
    ''' Index is the row position; the entry index comes from the row's Tag. The dialog works on
    ''' DWGMod.EditEntry, and the result is copied back only when it returns OK.
    ''' </summary>
    Private Sub ModifyEntries(ByVal Index As Integer)
        Dim idx As Integer
        Dim fentry As frmEntryAdd
        Dim srvOrig As String
        idx = Val(ListView1.Items(Index).Tag)
        DWGMod.EditEntry = DWMain.Entries(idx)
        srvOrig = DWMain.Entries(idx).service
        'Set the editing mode to true
        DWGMod.Editing = True
        fentry = New frmEntryAdd()
        If fentry.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            DWMain.Entries(idx) = DWGMod.EditEntry
            ' Only a changed service resets Description to that service's default; otherwise the
            ' existing description is kept.
            If srvOrig <> DWMain.Entries(idx).service Then
                'We have to update the description because the
                'user altered the service
                DWMain.Entries(idx).Description = DWGMod.GetDefDesc(DWMain.Entries(idx).service)
            End If
            ShowEntry(Index, DWMain.Entries(idx), False)
        End If
    End Sub

    ''' <summary>
    ''' Edits only the first selected row, even when several are selected.
    ''' </summary>
    Private Sub Modify_Devices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Modify_Devices.Click
        Dim idx, i As Integer
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        i = ListView1.SelectedItems.Item(0).Index
        idx = Val(ListView1.SelectedItems(0).Tag)
        ModifyEntries(i)

    End Sub

    ''' <summary>
    ''' Rebuilds the columns in the order held in DWMain.ColumnChange after the column dialog
    ''' returns OK; the rows are cleared and redrawn so their sub-items line up with the new
    ''' columns.
    ''' </summary>
    Private Sub Select_Columns_View_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Select_Columns_View.Click
        Dim i As Integer
        Dim newcol As ColumnHeader
        Dim dlg As frmColSelect
        dlg = New frmColSelect
        If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ListView1.Columns.Clear()
            For i = 0 To DWMain.ColumnChange.Length - 1
                newcol = New ColumnHeader
                newcol.Text = DWMain.ColumnChange(i)
                ListView1.Columns.Add(newcol)
            Next
            ListView1.Items.Clear()
            ShowAllEntries()
        End If

    End Sub

    ''' <summary>
    ''' Both branches need a minimum size. Width: the list fills the form less 10, the tab control
    ''' matches it, and the three status panels each take a third.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim si As Integer
        If Me.Width > 60 Then
            ListView1.Width = Me.Width - 10
            TabControl1.Width = ListView1.Width
            StatusBar1.Panels(0).Width = Me.Width / 3
            StatusBar1.Panels(1).Width = Me.Width / 3
            StatusBar1.Panels(2).Width = Me.Width / 3
            ListBox1.Width = TabControl1.Width - 40
            lvEvents.Width = TabControl1.Width - 40
            lvAlerts.Width = TabControl1.Width - 40
        End If
        ' Height: the list takes half the form, and the tab control starts 20 below it and fills
        ' down to 70 above the bottom. With a height of 600 and a list top of 30, the list is 300
        ' high, the tabs start at 350 and are 180 high, and the inner lists are 150.
        If Me.Height > 80 Then
            si = Me.Height
            ListView1.Height = Me.Height / 2
            TabControl1.Top = ListView1.Top + ListView1.Height + 20
            TabControl1.Height = si - 70 - TabControl1.Top
            ListBox1.Height = TabControl1.Height - 30
            lvEvents.Height = TabControl1.Height - 30
            lvAlerts.Height = TabControl1.Height - 30

        End If
    End Sub

    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpAlerts.Click

    End Sub

    Private Sub TabPage1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpAlerts.Resize

    End Sub

    ''' <summary>
    ''' Opens the dialog in DWMain.DEFDir; on OK the current rows and entries are dropped before DWE
    ''' loads the chosen file. Any exception from the dialog or the load is only shown in a message
    ''' box.
    ''' </summary>
    Private Sub open_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles open_file.Click
        Dim Dlg As System.Windows.Forms.OpenFileDialog
        Dlg = New OpenFileDialog
        Dlg.InitialDirectory = DWMain.DEFDir

        Try
            If Dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ListView1.Items.Clear()
                DWMain.Entries = Nothing
                DWE = New DWDeviceList
                DWE.LoadFile(Dlg.FileName, True)
                StatusBar1.Panels(2).Text = "Current File:" & DWMain.CurrentDefault
            End If
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Before the context menu appears, every editing item is disabled while Timer1 is enabled and
    ''' enabled otherwise. lvpopup is then cleared and refilled from Devices_top, so the popup
    ''' carries the same enabled states.
    ''' </summary>
    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp

        If Timer1.Enabled Then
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
        Dim m As MenuItem
        m = Devices_top.CloneMenu
        lvpopup.MenuItems.Clear()
        lvpopup.MergeMenu(Devices_top)
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Only clears running; Timer1 keeps ticking, so the countdowns hold their values until running
    ''' is set again.
    ''' </summary>
    Private Sub PauseTimer()
        If running Then
            running = False
        End If
        StatusBar1.Panels(1).Text = "Paused"
    End Sub
    Private Sub Pause_Devices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pause_Devices.Click
        PauseTimer()
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Same as the Modify menu: opens the editor for the first selected row.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Dim idx, i As Integer
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        i = ListView1.SelectedItems.Item(0).Index
        idx = Val(ListView1.Items(i).Tag)
        ModifyEntries(i)

    End Sub

    ''' <summary>
    ''' Escape first clears IsChecking if it is set; only when it is not set does Escape stop an
    ''' enabled timer.
    ''' </summary>
    Private Sub ListView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyUp
        Select Case e.KeyCode
            Case Keys.Escape
                If IsChecking Then
                    If e.KeyCode = Keys.Escape Then
                        IsChecking = False
                        Exit Sub
                    End If
                ElseIf Timer1.Enabled Then
                    StopTimer()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Runs CheckItem now for the selected rows whose fourth cell is "Y". That position is Active
    ''' in the full column layout, so this depends on the current column order.
    ''' </summary>
    Private Sub runselectedEntries_devices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles runselectedEntries_devices.Click
        Dim idx, cnt As Integer
        For Each idx In ListView1.SelectedIndices
            If ListView1.Items(idx).SubItems(3).Text = "Y" Then
                CheckItem(idx)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Marks the selected entries active. Cells 2 and 3 are written by position (Status and Active
    ''' in the full layout), and icon 0 is used for an active row.
    ''' </summary>
    Private Sub enable_Devices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles enable_Devices.Click
        Dim idx, EntId As Integer
        For Each idx In ListView1.SelectedIndices
            EntId = Val(ListView1.Items(idx).Tag)
            DWMain.Entries(EntId).Isactive = True
            ListView1.Items(idx).SubItems(3).Text = "Y"
            ListView1.Items(idx).SubItems(2).Text = ""
            ListView1.Items(idx).ImageIndex = 0
        Next
    End Sub

    ''' <summary>
    ''' Mirror of enable_Devices_Click: sets Isactive False, writes "N" and clears the status cell,
    ''' and takes the icon from DIsableIcon.
    ''' </summary>
    Private Sub Disable_Devices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Disable_Devices.Click
        Dim idx, EntId As Integer

        For Each idx In ListView1.SelectedIndices
            EntId = Val(ListView1.Items(idx).Tag)
            DWMain.Entries(EntId).Isactive = False
            ListView1.Items(idx).SubItems(3).Text = "N"
            ListView1.Items(idx).SubItems(2).Text = ""
            ListView1.Items(idx).ImageIndex = DIsableIcon()
        Next
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Set the ListViewItemSorter property to a new ListViewItemComparer
        ' object. Setting this property immediately sorts the
        ' ListView using the ListViewItemComparer object.
        ListView1.ListViewItemSorter = New ListViewItemComparer(e.Column)
        ListView1.Sort()
    End Sub

    ''' <summary>
    ''' Clears the events list on this form and, when the fe form exists, its list too; any error
    ''' from the second form is ignored.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        lvEvents.Items.Clear()
        Try
            If fe IsNot Nothing Then
                fe.lvEvents.Items.Clear()
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Runs when the Timer menu is opened, so exactly one of Start and Stop is enabled, chosen by
    ''' TimerEnabled.
    ''' </summary>
    Private Sub Timer_Top_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_Top.Click
        If TimerEnabled Then
            Stop_Timer.Enabled = True
            start_timer.Enabled = False
        Else
            Stop_Timer.Enabled = False
            start_timer.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Turns an interval into seconds. It accepts "HH:MM:SS" or the digits "HHMMSS" without colons;
    ''' parts that are zero, negative or non-numeric count as 0.
    ''' </summary>
    Private Function ConvertInttoTimeLeft(ByVal s As String) As Integer
        Dim i, m, ss As Integer
        Dim parts() As String
        'Convert the string to component parts
        If InStr(s, ":") > 0 Then
            parts = s.Split(":"c)
        Else
            'User didn't enter their own : - Make them into standard time
            ReDim parts(2)
            ' Mid returns an empty string past the end, so "0130" gives "01", "30" and "" and so
            ' 3600 + 1800 + 0 = 5400 seconds.
            parts(0) = Mid(s, 1, 2)
            parts(1) = Mid(s, 3, 2)
            parts(2) = Mid(s, 5, 2)
        End If

        If Val(parts(0)) > 0 Then
            i = Val(parts(0)) * 3600
        Else
            i = 0
        End If
        If Val(parts(1)) > 0 Then
            m = Val(parts(1)) * 60
        Else
            m = 0
        End If
        If Val(parts(2)) > 0 Then
            ss = Val(parts(2))
        Else
            ss = 0
        End If
        ' Example: "01:30:15" gives 3600 + 1800 + 15 = 5415 seconds.
        Return (i + m + ss)
    End Function
    ''' <summary>
    ''' Reloads every countdown from its full interval, so starting always begins each entry afresh.
    ''' The one-second interval matches the decrement of 1 per tick in Timer1_Tick.
    ''' </summary>
    Private Sub StartTimer()
        Dim i As Integer
        If DWMain.Entries IsNot Nothing Then
            For i = 0 To DWMain.Entries.Length - 1
                DWMain.Entries(i).timeleft = ConvertInttoTimeLeft(DWMain.Entries(i).interval)
            Next
        End If

        running = True
        StatusBar1.Panels(1).Text = "Active"
        Timer1.Interval = 1000
        Timer1.Enabled = True
    End Sub

    Private Sub start_timer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles start_timer.Click
        StartTimer()
    End Sub
    ''' <summary>
    ''' Unlike PauseTimer it turns Timer1 off, so no ticks arrive until StartTimer runs again and
    ''' reloads every countdown.
    ''' </summary>
    Private Sub StopTimer()
        Timer1.Enabled = False
        running = True
        StatusBar1.Panels(1).Text = "Stopped"
    End Sub

    Private Sub Stop_Timer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Stop_Timer.Click
        StopTimer()
    End Sub
    ''' <summary>
    ''' Builds a "PREFIX:value" command from the user's answer, then applies it to every selected
    ''' entry and redraws those rows. WhichOne must be "MAIL", "SEND" or "POPUP"; any other value
    ''' leaves newdata Nothing and InStr gives 0, so nothing changes.
    ''' </summary>
    Private Sub SetNewTemp(ByVal WhichOne As String)
        Dim i As Integer
        Dim EntryID As Integer
        Dim newdata As String
        Dim pos As Integer
        Dim lookfor As String
        Select Case WhichOne
            Case "MAIL"
                'Get the input box
                newdata = InputBox("Enter the email to send notification to" _
                , "Set Email Notification", "")
                ' InputBox returns an empty string when cancelled, so an empty answer, cancelled
                ' or not, asks whether to clear the setting.
                If newdata Is Nothing Then
                    If MsgBox("Click Ok to clear the email setting or NO to exit without making changes", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        newdata = "NOMAIL:"
                    Else
                        Exit Sub
                    End If
                ElseIf newdata.Length = 0 Then
                    If MsgBox("Click Ok to clear the email setting or NO to exit without making changes", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        newdata = "NOMAIL:"
                    Else
                        Exit Sub
                    End If
                Else
                    newdata = "EMAIL:" & newdata
                End If
            Case "SEND"
                'Get the input box
                newdata = InputBox("Enter the computer to send notification to" _
                , "Set Computer Notification", "")
                If newdata Is Nothing Then
                    If MsgBox("Click Ok to clear the send setting or NO to exit without making changes", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        newdata = "NOSEND:"
                    Else
                        Exit Sub
                    End If
                ElseIf newdata.Length = 0 Then
                    If MsgBox("Click Ok to clear the send setting or NO to exit without making changes", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        newdata = "NOSEND:"
                    Else
                        Exit Sub
                    End If
                Else
                    newdata = "SEND:" & newdata
                End If
            Case "POPUP"
                Select Case MsgBox("Click Yes to send popup, No to clear or cancel to not change anything", MsgBoxStyle.YesNoCancel)
                    Case MsgBoxResult.Cancel
                        Exit Sub
                    Case MsgBoxResult.Yes
                        newdata = "POPUPYES:"
                    Case MsgBoxResult.No
                        newdata = "POPUPNO:"
                End Select
        End Select
        ' lookfor keeps the colon, e.g. "SEND:host1" gives pos 5, lookfor "SEND:" and the value
        ' "host1" from Mid starting at pos + 1.
        pos = InStr(newdata, ":")
        If pos = 0 Then Exit Sub
        lookfor = Mid(newdata, 1, pos)
        For Each i In ListView1.SelectedIndices
            EntryID = Val(ListView1.Items(i).Tag)

            Select Case lookfor.ToUpper
                Case "NOMAIL:"
                    DWMain.Entries(EntryID).mailuser = String.Empty
                Case "EMAIL:"
                    Try
                        DWMain.Entries(EntryID).mailuser = Mid(newdata, pos + 1, newdata.Length)
                    Catch ex As Exception

                    End Try
                Case "NOSEND:"
                    DWMain.Entries(EntryID).SendMsgTo = String.Empty
                Case "SEND:"
                    Try
                        DWMain.Entries(EntryID).SendMsgTo = Mid(newdata, pos + 1, newdata.Length)
                    Catch ex As Exception

                    End Try
                Case "POPUPYES:"
                    DWMain.Entries(EntryID).popup = True
                Case "POPUPNO:"
                    DWMain.Entries(EntryID).popup = False
            End Select
            ShowEntry(i, DWMain.Entries(EntryID), False)
        Next
    End Sub


    ''' <summary>
    ''' Applies the new-time dialog's fields to every selected entry, but only when it returns OK
    ''' and reports a change; empty start, end and interval fields leave the old values.
    ''' </summary>
    Private Sub setnewtime_Devices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles setnewtime_Devices.Click
        DWGMod.ClearNewTime()
        Dim fmm As frmsetnewtime
        Dim idx, EntryId As Integer
        Dim d As String
        fmm = New frmsetnewtime
        fmm.ShowDialog(Me)
        If fmm.DialogResult = Windows.Forms.DialogResult.OK Then
            If DWGMod.NewTimeStructure.haschanged Then
                For Each idx In ListView1.SelectedIndices
                    d = Nothing
                    EntryId = Val(ListView1.Items(idx).Tag)
                    If DWGMod.NewTimeStructure.starttime.Length > 0 Then
                        DWMain.Entries(EntryId).starttime = DWGMod.NewTimeStructure.starttime
                    End If
                    If DWGMod.NewTimeStructure.endtime.Length > 0 Then
                        DWMain.Entries(EntryId).endtime = DWGMod.NewTimeStructure.endtime
                    End If
                    If DWGMod.NewTimeStructure.Interval.Length > 0 Then
                        DWMain.Entries(EntryId).interval = DWGMod.NewTimeStructure.Interval
                    End If
                    ' Concatenates the three-letter codes of the days flagged 1, e.g. Monday,
                    ' Wednesday and Friday give "MONWEDFRI", the form Timer1_Tick searches. With
                    ' no day flagged, d stays Nothing and DaysOfWeek is kept.
                    If DWGMod.NewTimeStructure.SUn = 1 Then
                        d = "SUN"
                    End If
                    If DWGMod.NewTimeStructure.Mon = 1 Then
                        d &= "MON"
                    End If
                    If DWGMod.NewTimeStructure.tue = 1 Then
                        d &= "TUE"
                    End If
                    If DWGMod.NewTimeStructure.wed = 1 Then
                        d &= "WED"
                    End If
                    If DWGMod.NewTimeStructure.thu = 1 Then
                        d &= "THU"
                    End If
                    If DWGMod.NewTimeStructure.fri = 1 Then
                        d &= "FRI"
                    End If
                    If DWGMod.NewTimeStructure.Sat = 1 Then
                        d &= "SAT"
                    End If
                    If d IsNot Nothing Then
                        If d.Length > 0 Then
                            DWMain.Entries(EntryId).DaysOfWeek = d
                        End If
                    End If
                    ShowEntry(idx, DWMain.Entries(EntryId), False)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Linear search for the row whose Tag equals an entry index, returning -1 when no row holds
    ''' it.
    ''' </summary>
    Private Function GetLVIndexFromTag(ByVal TagID As Integer) As Integer
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items.Item(i).Tag = TagID Then
                'Found the index
                Return (i)
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Case-insensitive header search. There is no Return after the loop, so a missing name yields
    ''' 0, the same as the first column.
    ''' </summary>
    Private Function GetColIndex(ByVal ColName As String) As Integer
        Dim i As Integer
        For i = 0 To ListView1.Columns.Count - 1
            If ListView1.Columns.Item(i).Text.ToUpper = ColName.ToUpper Then
                'found the index
                Return (i)
            End If
        Next

    End Function
    ''' <summary>
    ''' Replaces the columns with the fixed 18-column layout, the one whose positions 2 and 3 the
    ''' enable, disable and run handlers write and read, then refills every row.
    ''' </summary>
    Private Sub All_Columns_View_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles All_Columns_View.Click
        Dim colDat() As String
        Dim i As Integer
        Dim NewCol As ColumnHeader
        ListView1.Items.Clear()
        ListView1.Columns.Clear()
        ReDim colDat(17)
        colDat(0) = "Device"
        colDat(1) = "Procedure"
        colDat(2) = "Status"
        colDat(3) = "Active"
        colDat(4) = "Param1"
        colDat(5) = "Param2"
        colDat(6) = "Param3"
        colDat(7) = "Last Run"
        colDat(8) = "Description"
        colDat(9) = "Popup"
        colDat(10) = "SendTo"
        colDat(11) = "Email"
        colDat(12) = "Action"
        colDat(13) = "Interval"
        colDat(14) = "Time Left"
        colDat(15) = "Start Time"
        colDat(16) = "Stop Time"
        colDat(17) = "Days"

        For i = 0 To colDat.Length - 1
            NewCol = New ColumnHeader
            NewCol.Text = colDat(i)
            ListView1.Columns.Add(NewCol)
        Next
        ShowAllEntries()
    End Sub

    Private Sub lvEvents_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvEvents.SelectedIndexChanged

    End Sub

    Private Sub lvAlerts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAlerts.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Double-clicking the events list calls ShowEvents.
    ''' </summary>
    Private Sub lvEvents_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvEvents.DoubleClick
        ShowEvents()
    End Sub
End Class
