' Builds and maintains the rows of the main monitoring list ListView1, mirrors alert rows into a
' second form's list, and turns events raised by the event-log, open-file and connection checkers
' into row status, icons and detail rows. Each monitored entry is kept in DWMain.Entries, and its
' row stores that entry's array index in Tag. UpdateStatus, UpdateFieldAndID and the event
' handlers find a row by comparing Val(Tag) with a task number, so Tag must stay in step with the
' array index. Column 2 of every row holds status text such as "-", "*NEW*", "*ERROR*", "*OPEN
' FILES*" or "Ok". An optional column is filled only when ListView1 has a header of that name.
' Handlers update status text and icons, add detail rows, and hand the entry to ProcessEntryFail
' or ProcessEntrySuccess.
Option Strict On
Imports System.Management
Imports System.ServiceProcess
Imports System.Security.Principal


Partial Public Class Form1

    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


#End Region

    ''' <summary>
    ''' Builds one ListView1 row from Device. When ADDENTRY is True the row is appended; when it is
    ''' False the row replaces the existing row at position index. In replace mode the same index
    ''' serves as both the row position and the Tag, so it must lie within the current item count.
    ''' </summary>
    Private Sub ShowEntry(ByVal index As Integer, ByRef Device As DWGMod.DWEntries, ByVal ADDENTRY As Boolean)
        Dim Theindex As Integer = index
        Dim col As Integer
        Dim lvNorm As Integer = 0


        ' Sized for the widest possible row, filled from the left, then trimmed to the cells
        ' actually used.
        Dim WorkItem(Me.MaxCols) As String

        ' Columns 0 to 3 are always present: node, service, a status cell that starts as "-" and
        ' is later rewritten by UpdateStatus, and the Y/N active flag.
        WorkItem(0) = Device.node
        WorkItem(1) = Device.service
        WorkItem(2) = "-"

        ' Inactive entries get image 1 here, while DWE_ShowDevices uses DIsableIcon for the same
        ' case.
        If Device.Isactive = True Then
            WorkItem(3) = "Y"
            lvNorm = 0
        Else
            WorkItem(3) = "N"
            lvNorm = 1
        End If
        ' col is the next free cell. Subitems map to headers by position, so these blocks must
        ' follow ListView1's column order. For example, if only PARAM2 and DAYS exist, param2
        ' lands in cell 4 and DaysOfWeek in cell 5.
        col = 4
        If Me.IsColVisible("PARAM1") = True Then
            WorkItem(col) = Device.param1
            col = col + 1
        End If

        If Me.IsColVisible("PARAM2") = True Then
            WorkItem(col) = Device.param2
            col = col + 1
        End If

        If Me.IsColVisible("PARAM3") = True Then
            WorkItem(col) = Device.param3
            col = col + 1
        End If
        ' The "LAST RUN" header shows param4.
        If Me.IsColVisible("LAST RUN") = True Then
            WorkItem(col) = Device.param4
            col = col + 1
        End If
        If Me.IsColVisible("DESCRIPTION") = True Then
            WorkItem(col) = Device.Description
            col = col + 1
        End If
        If Me.IsColVisible("POPUP") = True Then
            If Device.popup = True Then
                WorkItem(col) = "Y"
            Else
                WorkItem(col) = "N"
            End If
            col = col + 1
        End If
        If Me.IsColVisible("SENDTO") = True Then
            WorkItem(col) = Device.SendMsgTo
            col = col + 1
        End If
        If Me.IsColVisible("EMAIL") = True Then
            WorkItem(col) = Device.mailuser
            col = col + 1
        End If
        If Me.IsColVisible("ACTION") = True Then
            WorkItem(col) = Device.action
            col = col + 1
        End If
        If Me.IsColVisible("INTERVAL") = True Then
            WorkItem(col) = Device.interval
            col = col + 1
        End If
        ' Written empty so that the columns after it keep their positions.
        If Me.IsColVisible("TIME LEFT") = True Then
            WorkItem(col) = System.String.Empty
            col = col + 1
        End If
        If Me.IsColVisible("START TIME") = True Then
            WorkItem(col) = Device.starttime
            col = col + 1
        End If
        If Me.IsColVisible("STOP TIME") = True Then
            WorkItem(col) = Device.endtime
            col = col + 1
        End If
        If Me.IsColVisible("DAYS") = True Then
            WorkItem(col) = Device.DaysOfWeek
            col = col + 1
        End If

        ' Shows the same index that is stored in Tag.
        If Me.IsColVisible("ARRAYINDEX") = True Then
            WorkItem(col) = Theindex.ToString
            col = col + 1
        End If
        ' Shrinks the array to upper bound col, dropping the unused trailing slots reserved up to
        ' MaxCols.
        ReDim Preserve WorkItem(col)
        Dim dwlistviewitem As ListViewItem
        dwlistviewitem = New ListViewItem(WorkItem)
        ' The Tag is read back with Val by UpdateStatus, UpdateFieldAndID and the handlers to find
        ' this entry's row.
        dwlistviewitem.Tag = Theindex.ToString
        dwlistviewitem.ImageIndex = lvNorm
        ' On replacement the Tag becomes a boxed Integer instead of a string; Val in the lookups
        ' reads both forms to the same number.
        If ADDENTRY = False Then
            dwlistviewitem.Tag = index
            ListView1.Items(index) = dwlistviewitem
        Else
            Me.ListView1.Items.Add(dwlistviewitem)
        End If

    End Sub
    ''' <summary>
    ''' Replaces row indx of lvAlerts and puts a clone at the same position in fa's list when fa
    ''' exists, is not disposed and has been created. The clone is needed because one ListViewItem
    ''' can belong to only one ListView. Each Try stands alone, so an out-of-range index on one list
    ''' does not stop the update of the other, and any exception is discarded.
    ''' </summary>
    Private Sub LVALERTMOD(ByVal indx As Integer, ByVal li As ListViewItem)
        Try
            lvAlerts.Items(indx) = li
        Catch ex As Exception
        End Try
        Try
            If fa Is Nothing = False And fa.IsDisposed = False And fa.Created Then
                fa.lvAlerts.Items(indx) = CType(li.Clone(), ListViewItem)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Removes the same position from both alert lists; the mirror step checks only that fa exists
    ''' and is not disposed.
    ''' </summary>
    Private Sub LVALERTRemove(ByVal TheIndex As Integer)
        Try
            lvAlerts.Items.RemoveAt(TheIndex)
        Catch ex As Exception
        End Try
        Try
            If fa Is Nothing = False And fa.IsDisposed = False Then
                fa.lvAlerts.Items.RemoveAt(TheIndex)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends to both alert lists, using a clone for fa, so the two lists keep matching positions
    ''' for LVALERTMOD and LVALERTRemove.
    ''' </summary>
    Private Sub LVALERTADD(ByVal li As ListViewItem)
        Try
            lvAlerts.Items.Add(li)
        Catch ex As Exception
        End Try
        Try
            If fa Is Nothing = False And fa.IsDisposed = False And fa.Created Then
                fa.lvAlerts.Items.Add(CType(li.Clone(), ListViewItem))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles DWE.ShowDevices by appending Device to DWMain.Entries and then adding a matching row
    ''' to ListView1.
    ''' </summary>
    Private Sub DWE_ShowDevices(ByRef Device As DWGMod.DWEntries) Handles DWE.ShowDevices

        Dim NoElements As Integer
        ' The array grows by one slot. If Entries is Nothing it gets a single slot 0; with 3
        ' entries, ReDim Preserve to upper bound 3 gives 4 slots, and the new device goes in slot
        ' 3.
        If DWMain.Entries Is Nothing Then
            NoElements = 0
            ReDim DWMain.Entries(0)
        Else
            NoElements = DWMain.Entries.Length
            ReDim Preserve DWMain.Entries(NoElements)
        End If

        DWMain.Entries(NoElements) = Device
        ' The new slot number becomes the row's Tag, which links the row to its array entry.
        Dim Theindex As Integer = NoElements


        Dim lvnorm As Integer

        Dim WorkItem(Me.MaxCols) As String

        WorkItem(0) = Device.node
        WorkItem(1) = Device.service
        WorkItem(2) = "-"

        If Device.Isactive = True Then
            WorkItem(3) = "Y"
            lvnorm = 0
        Else
            WorkItem(3) = "N"
            ' Inactive entries use the form's DIsableIcon image.
            lvnorm = Me.DIsableIcon
        End If
        Dim col As Integer = 4
        If Me.IsColVisible("PARAM1") = True Then
            WorkItem(col) = Device.param1
            col = col + 1
        End If

        If Me.IsColVisible("PARAM2") = True Then
            WorkItem(col) = Device.param2
            col = col + 1
        End If

        If Me.IsColVisible("PARAM3") = True Then
            WorkItem(col) = Device.param3
            col = col + 1
        End If
        ' The lookup is case-insensitive, so "Last Run" finds the same header as "LAST RUN" does
        ' in ShowEntry.
        If Me.IsColVisible("Last Run") = True Then
            WorkItem(col) = Device.param4
            col = col + 1
        End If
        If Me.IsColVisible("DESCRIPTION") = True Then
            WorkItem(col) = Device.Description
            col = col + 1
        End If
        If Me.IsColVisible("POPUP") = True Then
            If Device.popup = True Then
                WorkItem(col) = "Y"
            Else
                WorkItem(col) = "N"
            End If
            col = col + 1
        End If
        If Me.IsColVisible("SENDTO") = True Then
            WorkItem(col) = Device.SendMsgTo
            col = col + 1
        End If
        If Me.IsColVisible("EMAIL") = True Then
            WorkItem(col) = Device.mailuser
            col = col + 1
        End If
        If Me.IsColVisible("ACTION") = True Then
            WorkItem(col) = Device.action
            col = col + 1
        End If

        If Me.IsColVisible("INTERVAL") = True Then
            WorkItem(col) = Device.interval
            col = col + 1
        End If

        If Me.IsColVisible("TIME LEFT") = True Then
            WorkItem(col) = System.String.Empty
            col = col + 1
        End If
        If Me.IsColVisible("START TIME") = True Then
            WorkItem(col) = Device.starttime
            col = col + 1
        End If
        If Me.IsColVisible("STOP TIME") = True Then
            WorkItem(col) = Device.endtime
            col = col + 1
        End If
        If Me.IsColVisible("DAYS") = True Then
            WorkItem(col) = Device.DaysOfWeek
            col = col + 1
        End If
        If Me.IsColVisible("ARRAYINDEX") = True Then
            WorkItem(col) = Theindex.ToString
            col = col + 1
        End If
        ReDim Preserve WorkItem(col)
        Dim dwlistviewitem As ListViewItem

        dwlistviewitem = New ListViewItem(WorkItem)

        dwlistviewitem.Tag = Theindex.ToString
        dwlistviewitem.ImageIndex = lvnorm

        Me.ListView1.Items.Add(dwlistviewitem)
    End Sub
    ''' <summary>
    ''' Treats a column as visible exactly when ListView1 has a header with that text. Both sides
    ''' are upper-cased, so "Last Run" matches "LAST RUN", and the function returns False when no
    ''' header matches.
    ''' </summary>
    Private Function IsColVisible(ByVal Colname As String) As Boolean
        IsColVisible = False
        Dim i As Integer
        For i = 0 To Me.ListView1.Columns.Count - 1
            If Me.ListView1.Columns(i).Text.ToUpper = Colname.ToUpper Then
                Return True
            End If
        Next
    End Function


    ''' <summary>
    ''' Opens a new settings form modally; ShowDialog blocks this handler until the dialog closes.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles options_file.Click

        Dim childForm As New frmSettings

        childForm.ShowDialog()
    End Sub




    ''' <summary>
    ''' Unlike the Evnt handlers, both Evnt2 handlers add the event to lvEvents on success and on
    ''' error, and they leave the monitored row's icon unchanged.
    ''' </summary>
    Private Sub evnt2_SendEventLogSource(ByVal Device As String, ByVal Status As String, ByVal zdate As String, ByVal ztime As String, ByVal zsource As String, ByVal Cat As String, ByVal EventID As String, ByVal comp As String, ByVal User As String, ByVal ztext As String, ByVal tasknumber As Integer, ByVal dw As DWGMod.DWEntries) Handles Evnt2.SendEventLogSource
        Dim lvi As System.Windows.Forms.ListViewItem
        ' Ten fields in lvEvents column order; field 1 is Status, which later chooses the icon.
        Dim wrkitem() As String = New String() {Device, Status, zdate, ztime, zsource, Cat, EventID, comp, User, ztext}
        ' Any Status that does not start with "*ERROR" is a real event. "*ERROR: access denied"
        ' gives InStr 1 and takes the error branch, while an event type "Error" gives 0 and counts
        ' as an event.
        If InStr(Status.ToUpper, "*ERROR") <> 1 Then
            UpdateStatus(tasknumber, "*NEW*")

            ' A single-element message for ProcessEntryFail; EventID "7036" with text "Service
            ' stopped" gives "Event ID 7036 Service stopped".
            Dim sm() As String = New String(0) {"Event ID " & EventID & " " & ztext}


            ' fe's list gets its own item, because one item cannot sit in two lists, and uses
            ' images 4 to 8. A type that matches none of the tests leaves ImageIndex unset.
            If fe Is Nothing = False Then
                Dim lvi2 As System.Windows.Forms.ListViewItem
                lvi2 = New ListViewItem(wrkitem)
                Dim lvA As String = lvi2.SubItems(1).Text.ToUpper
                If lvA = "AUDIT FAILURE" OrElse lvA = "FAILUREAUDIT" Then
                    lvi2.ImageIndex = 4
                ElseIf lvA = "AUDIT SUCCESS" OrElse lvA = "SUCCESSAUDIT" Then
                    lvi2.ImageIndex = 5
                ElseIf lvA = "ERROR" Then
                    lvi2.ImageIndex = 6
                ElseIf lvA = "INFORMATIONAL" Then
                    lvi2.ImageIndex = 7
                ElseIf lvA = "WARNING" Then
                    lvi2.ImageIndex = 8
                End If
                fe.lvEvents.Items.Add(lvi2)
            End If
            ProcessEntryFail(tasknumber, dw, sm)
        Else
            ' On error only the status cell changes. The row below is still added, but its Status
            ' matches no event type, so it gets no icon.
            UpdateStatus(tasknumber, "*ERROR*")
        End If
        ' The main lvEvents uses images 6 to 10 for the same types and sets StateImageIndex to the
        ' same value.
        lvi = New ListViewItem(wrkitem)
        Dim lva2 As String = lvi.SubItems(1).Text.ToUpper
        If lva2 = "AUDIT FAILURE" OrElse lva2 = "FAILUREAUDIT" Then
            lvi.ImageIndex = 6
            lvi.StateImageIndex = 6
        ElseIf lva2 = "AUDIT SUCCESS" OrElse lva2 = "SUCCESSAUDIT" Then
            lvi.ImageIndex = 7
            lvi.StateImageIndex = 7
        ElseIf lva2 = "ERROR" Then
            lvi.ImageIndex = 8
            lvi.StateImageIndex = 8
        ElseIf lva2 = "INFORMATIONAL" Then
            lvi.ImageIndex = 9
            lvi.StateImageIndex = 9
        ElseIf lva2 = "WARNING" Then
            lvi.ImageIndex = 10
            lvi.StateImageIndex = 10
        End If
        Me.lvEvents.Items.Add(lvi)
    End Sub
    ''' <summary>
    ''' Same flow as evnt2_SendEventLogSource, for Evnt2's SendEventLog event.
    ''' </summary>
    Private Sub evnt2_SendEventLog(ByVal Device As String, ByVal Status As String, ByVal zdate As String, ByVal ztime As String, ByVal zsource As String, ByVal Cat As String, ByVal EventID As String, ByVal comp As String, ByVal User As String, ByVal ztext As String, ByVal tasknumber As Integer, ByVal dw As DWGMod.DWEntries) Handles Evnt2.SendEventLog
        Dim lvi As System.Windows.Forms.ListViewItem
        Dim wkitem() As String = New String() {Device, Status, zdate, ztime, zsource, Cat, EventID, comp, User, ztext}
        If InStr(Status.ToUpper, "*ERROR") <> 1 Then


            UpdateStatus(tasknumber, "*NEW*")

            Dim sm() As String = New String(0) {"Event ID " & EventID & " " & ztext}


            If fe Is Nothing = False Then
                Dim lvi2 As System.Windows.Forms.ListViewItem
                lvi2 = New ListViewItem(wkitem)
                Dim lvA As String = lvi2.SubItems(1).Text.ToUpper
                If lvA = "AUDIT FAILURE" OrElse lvA = "FAILUREAUDIT" Then
                    lvi2.ImageIndex = 4
                ElseIf lvA = "AUDIT SUCCESS" OrElse lvA = "SUCCESSAUDIT" Then
                    lvi2.ImageIndex = 5
                ElseIf lvA = "ERROR" Then
                    lvi2.ImageIndex = 6
                ElseIf lvA = "INFORMATIONAL" Then
                    lvi2.ImageIndex = 7
                ElseIf lvA = "WARNING" Then
                    lvi2.ImageIndex = 8
                End If
                fe.lvEvents.Items.Add(lvi2)
            End If

            ProcessEntryFail(tasknumber, dw, sm)
        Else
            UpdateStatus(tasknumber, "*ERROR*")
        End If
        lvi = New ListViewItem(wkitem)
        Dim lva2 As String = lvi.SubItems(1).Text.ToUpper
        If lva2 = "AUDIT FAILURE" OrElse lva2 = "FAILUREAUDIT" Then
            lvi.ImageIndex = 6
            lvi.StateImageIndex = 6
        ElseIf lva2 = "AUDIT SUCCESS" OrElse lva2 = "SUCCESSAUDIT" Then
            lvi.ImageIndex = 7
            lvi.StateImageIndex = 7
        ElseIf lva2 = "ERROR" Then
            lvi.ImageIndex = 8
            lvi.StateImageIndex = 8
        ElseIf lva2 = "INFORMATIONAL" Then
            lvi.ImageIndex = 9
            lvi.StateImageIndex = 9
        ElseIf lva2 = "WARNING" Then
            lvi.ImageIndex = 10
            lvi.StateImageIndex = 10
        End If
        Me.lvEvents.Items.Add(lvi)
    End Sub

    ''' <summary>
    ''' On a real event, sets the status to "*NEW*", switches the monitored row's icon to AlertIcon,
    ''' adds the event to fe's and this form's lvEvents, then calls ProcessEntryFail. An error
    ''' Status only changes the status cell, and nothing is added to lvEvents.
    ''' </summary>
    Private Sub evnt_SendEventLogSource(ByVal Device As String, ByVal Status As String, ByVal zdate As String, ByVal ztime As String, ByVal zsource As String, ByVal Cat As String, ByVal EventID As String, ByVal comp As String, ByVal User As String, ByVal ztext As String, ByVal tasknumber As Integer, ByVal dw As DWGMod.DWEntries) Handles Evnt.SendEventLogSource

        If InStr(Status.ToUpper, "*ERROR") <> 1 Then
            UpdateStatus(tasknumber, "*NEW*")

            Dim sm() As String = New String(0) {"Event ID " & EventID & " " & ztext}
            ' Maps the task number to the row position; the result is used directly as an index
            ' into ListView1.Items.
            Dim LVIndexNum As Integer = GetLVIndexFromTag(tasknumber)

            Dim lvi As ListViewItem
            ListView1.Items(LVIndexNum).ImageIndex = Me.AlertIcon
            Dim wrkitem() As String = New String() {Device, Status, zdate, ztime, zsource, Cat, EventID, comp, User, ztext}

            lvi = New ListViewItem(wrkitem)
            If fe Is Nothing = False Then
                Dim lvi2 As System.Windows.Forms.ListViewItem
                lvi2 = New ListViewItem(wrkitem)
                Dim lvA As String = lvi2.SubItems(1).Text.ToUpper
                If lvA = "AUDIT FAILURE" OrElse lvA = "FAILUREAUDIT" Then
                    lvi2.ImageIndex = 4
                ElseIf lvA = "AUDIT SUCCESS" OrElse lvA = "SUCCESSAUDIT" Then
                    lvi2.ImageIndex = 5
                ElseIf lvA = "ERROR" Then
                    lvi2.ImageIndex = 6
                ElseIf lvA = "INFORMATIONAL" Then
                    lvi2.ImageIndex = 7
                ElseIf lvA = "WARNING" Then
                    lvi2.ImageIndex = 8
                End If
                fe.lvEvents.Items.Add(lvi2)
            End If


            Dim ATYPE As String = lvi.SubItems(1).Text.ToUpper
            If ATYPE = "AUDIT FAILURE" OrElse ATYPE = "FAILUREAUDIT" Then
                lvi.ImageIndex = 6
                lvi.StateImageIndex = 6
            ElseIf ATYPE = "AUDIT SUCCESS" OrElse ATYPE = "SUCCESSAUDIT" Then
                lvi.ImageIndex = 7
                lvi.StateImageIndex = 7
            ElseIf ATYPE = "ERROR" Then
                lvi.ImageIndex = 8
                lvi.StateImageIndex = 8
            ElseIf ATYPE = "INFORMATIONAL" Then
                lvi.ImageIndex = 9
                lvi.StateImageIndex = 9
            ElseIf ATYPE = "WARNING" Then
                lvi.ImageIndex = 10
                lvi.StateImageIndex = 10
            End If
            Me.lvEvents.Items.Add(lvi)
            ' Called only after the event rows are added, with the single "Event ID" message.
            ProcessEntryFail(tasknumber, dw, sm)
        Else
            UpdateStatus(tasknumber, "*ERROR*")
        End If
    End Sub
    ''' <summary>
    ''' Same flow as evnt_SendEventLogSource, for Evnt's SendEventLog event.
    ''' </summary>
    Private Sub evnt_SendEventLog(ByVal Device As String, ByVal Status As String, ByVal zdate As String, ByVal ztime As String, ByVal zsource As String, ByVal Cat As String, ByVal EventID As String, ByVal comp As String, ByVal User As String, ByVal ztext As String, ByVal tasknumber As Integer, ByVal dw As DWGMod.DWEntries) Handles Evnt.SendEventLog

        If InStr(Status.ToUpper, "*ERROR") <> 1 Then
            UpdateStatus(tasknumber, "*NEW*")

            Dim sm() As String = New String(0) {"Event ID " & EventID & " " & ztext}


            Dim LVIndexNum As Integer = GetLVIndexFromTag(tasknumber)

            Dim lvi As ListViewItem
            ListView1.Items(LVIndexNum).ImageIndex = Me.AlertIcon
            Dim wrkitem() As String = New String() {Device, Status, zdate, ztime, zsource, Cat, EventID, comp, User, ztext}

            lvi = New ListViewItem(wrkitem)
            If fe Is Nothing = False Then
                Dim lvi2 As System.Windows.Forms.ListViewItem
                lvi2 = New ListViewItem(wrkitem)
                Dim lvA As String = lvi2.SubItems(1).Text.ToUpper
                If lvA = "AUDIT FAILURE" OrElse lvA = "FAILUREAUDIT" Then
                    lvi2.ImageIndex = 4
                ElseIf lvA = "AUDIT SUCCESS" OrElse lvA = "SUCCESSAUDIT" Then
                    lvi2.ImageIndex = 5
                ElseIf lvA = "ERROR" Then
                    lvi2.ImageIndex = 6
                ElseIf lvA = "INFORMATIONAL" Then
                    lvi2.ImageIndex = 7
                ElseIf lvA = "WARNING" Then
                    lvi2.ImageIndex = 8
                End If
                fe.lvEvents.Items.Add(lvi2)
            End If


            Dim ATYPE As String = lvi.SubItems(1).Text.ToUpper
            If ATYPE = "AUDIT FAILURE" OrElse ATYPE = "FAILUREAUDIT" Then
                lvi.ImageIndex = 6
                lvi.StateImageIndex = 6
            ElseIf ATYPE = "AUDIT SUCCESS" OrElse ATYPE = "SUCCESSAUDIT" Then
                lvi.ImageIndex = 7
                lvi.StateImageIndex = 7
            ElseIf ATYPE = "ERROR" Then
                lvi.ImageIndex = 8
                lvi.StateImageIndex = 8
            ElseIf ATYPE = "INFORMATIONAL" Then
                lvi.ImageIndex = 9
                lvi.StateImageIndex = 9
            ElseIf ATYPE = "WARNING" Then
                lvi.ImageIndex = 10
                lvi.StateImageIndex = 10
            End If
            Me.lvEvents.Items.Add(lvi)

            ProcessEntryFail(tasknumber, dw, sm)
        Else
            UpdateStatus(tasknumber, "*ERROR*")
        End If
    End Sub

    ''' <summary>
    ''' Finds the column whose header matches FieldName, ignoring case, and writes Message into that
    ''' cell of every row whose Tag equals IdNumber. rowNum here counts columns. If no header
    ''' matches, ColNumber stays 0 and the node cell is overwritten.
    ''' </summary>
    Private Sub UpdateFieldAndID(ByVal IdNumber As Integer, ByVal FieldName As String, ByVal Message As String)
        Dim ColNumber As Integer = 0
        Dim rowNum As Integer
        Dim HotboxNumber As Integer

        For rowNum = 0 To (ListView1.Columns.Count) - 1
            If ListView1.Columns(rowNum).Text.ToUpper = FieldName.ToUpper Then
                ColNumber = rowNum
                Exit For
            End If
        Next

        ' There is no Exit For, so every row carrying this Tag is updated.
        For HotboxNumber = 0 To (ListView1.Items.Count) - 1
            If Val(ListView1.Items(HotboxNumber).Tag) = IdNumber Then
                ListView1.Items(HotboxNumber).SubItems(ColNumber).Text = Message
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes Message into status column 2 of the first row whose Tag equals TagIdNumber. Val turns
    ''' a Tag of "12" or a boxed 12 into 12.
    ''' </summary>
    Private Sub UpdateStatus(ByVal TagIdNumber As Integer, ByVal Message As String)
        Dim lvtagnumber As Integer

        For lvtagnumber = 0 To (ListView1.Items.Count) - 1
            If Val(ListView1.Items(lvtagnumber).Tag) = TagIdNumber Then
                ListView1.Items(lvtagnumber).SubItems(2).Text = Message
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' A device of "-" means the check found no open file. Otherwise an alert row is added or
    ''' refreshed, the entry's icon turns to AlertIcon and ProcessEntryFail is called. In both cases
    ''' the status cell ends as "*OPEN FILES*" or "Ok".
    ''' </summary>
    Private Sub openf_ShowOpenFIles(ByVal device As String, ByVal FileID As String, ByVal Filename As String, ByVal UserID As String, ByVal Tasknum As Integer, ByVal dw As DWGMod.DWEntries) Handles OpenF.ShowOpenFIles
        Dim msg As String
        Dim lvi As System.Windows.Forms.ListViewItem
        Dim strSubItems() As String


        Dim lvtagnumber As Integer
        If device <> "-" Then
            ' Two current-time cells, the check type, the device and a readable message.
            strSubItems = New String() {System.DateTime.Now.ToString, CStr(Now), "OPEN FILES", device, "File " & Filename & " is open on " & device & " by " & UserID}
            lvi = New ListViewItem(strSubItems)
            Dim AlertIndex As Integer
            ' Device "SRV1" with file "C:\a.txt" gives the key "SRV1OPEN FILESC:\a.txt". A repeat
            ' report for the same file on the same device replaces its alert row, while a first
            ' sighting is logged and appended.
            Dim akey As String = device & "OPEN FILES" & Filename
            AlertIndex = GetALertIndex(akey)
            ' The row's Tag holds the same key that was passed to GetALertIndex.
            lvi.Tag = akey
            If AlertIndex <> -1 Then
                LVALERTMOD(AlertIndex, lvi)
            Else
                DWGMod.Zaddtolog(System.DateTime.Now.ToString & "ALERT: Open files on " & device & " " & Filename)
                LVALERTADD((lvi))
            End If



            msg = "*OPEN FILES*"
            Dim LVIndexNum As Integer = GetLVIndexFromTag(Tasknum)
            ListView1.Items(LVIndexNum).ImageIndex = Me.AlertIcon()

            ' No message array is passed for open-file failures.
            ProcessEntryFail(Tasknum, dw, Nothing)
        Else
            msg = "Ok"
            Dim LVIndexNum As Integer = GetLVIndexFromTag(Tasknum)
            ' The success path restores NormalIcon and calls ProcessEntrySuccess with True.
            ListView1.Items(LVIndexNum).ImageIndex = Me.NormalIcon()
            ProcessEntrySuccess(Tasknum, dw, True)
        End If


        ' Writes the final status to every row whose Tag matches, with no early exit.
        For lvtagnumber = 0 To (ListView1.Items.Count) - 1
            If Val(ListView1.Items(lvtagnumber).Tag) = Tasknum Then
                ListView1.Items(lvtagnumber).SubItems(2).Text = msg
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same flow as openf_ShowOpenFIles. Here the alert row's Tag is not set, and on success the
    ''' row icon is left unchanged and ProcessEntrySuccess receives False.
    ''' </summary>
    Private Sub openf2_ShowOpenFIles(ByVal device As String, ByVal FileID As String, ByVal Filename As String, ByVal UserID As String, ByVal Tasknum As Integer, ByVal dw As DWGMod.DWEntries) Handles OpenF2.ShowOpenFIles
        Dim msg As String
        Dim lvi As System.Windows.Forms.ListViewItem
        Dim strSubItems() As String


        Dim lvtagnumber As Integer
        If device <> "-" Then
            strSubItems = New String() {System.DateTime.Now.ToString, CStr(Now), "OPEN FILES", device, "File " & Filename & " is open on " & device & " by " & UserID}
            lvi = New ListViewItem(strSubItems)
            Dim AlertIndex As Integer
            Dim akey As String = device & "OPEN FILES" & Filename
            AlertIndex = GetALertIndex(akey)
            If AlertIndex <> -1 Then
                LVALERTMOD(AlertIndex, lvi)
            Else
                DWGMod.Zaddtolog(System.DateTime.Now.ToString & "ALERT: Open files on " & device & " " & Filename)
                LVALERTADD((lvi))
            End If
            msg = "*OPEN FILES*"
            Dim LVIndexNum As Integer = GetLVIndexFromTag(Tasknum)
            ListView1.Items(LVIndexNum).ImageIndex = Me.AlertIcon()
            ProcessEntryFail(Tasknum, dw, Nothing)
        Else
            msg = "Ok"
            ProcessEntrySuccess(Tasknum, dw, False)
        End If


        For lvtagnumber = 0 To (ListView1.Items.Count) - 1
            If Val(ListView1.Items(lvtagnumber).Tag) = Tasknum Then
                ListView1.Items(lvtagnumber).SubItems(2).Text = msg
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each reported connection marks every row tagged with ID as "*NEW*", calls ProcessEntryFail
    ''' once per such row and sets InfoIcon on it.
    ''' </summary>
    Private Sub cons2_ShowConnections(ByVal Server As String, ByVal CDevice As String, ByVal CUser As String, ByVal dw As DWGMod.DWEntries, ByVal ID As Integer) Handles Cons2.ShowConnections
        Dim strSubItems() As String = New String() {System.DateTime.Now.ToString, CStr(Now), "CONNECTIONS", Server, CUser & " is connected to " & Server & " from " & CDevice}
        Dim Lvtagnumber As Integer

        For Lvtagnumber = 0 To (ListView1.Items.Count) - 1
            If Val(ListView1.Items(Lvtagnumber).Tag) = ID Then
                ListView1.Items(Lvtagnumber).SubItems(2).Text = "*NEW*"
                ' The empty array is replaced at once, so ProcessEntryFail receives all five
                ' fields of strSubItems.
                Dim sm() As String = New String(0) {}
                sm = strSubItems
                ProcessEntryFail(ID, dw, sm)
                ListView1.Items(Lvtagnumber).ImageIndex = Me.InfoIcon()
            End If
        Next
    End Sub

End Class
