' A dialog that creates or edits one monitoring entry. The entry is passed through DWGMod. On load
' it fills the service list and then branches on DWGMod.Editing: either it resets DWGMod.EditEntry
' to defaults, or it copies that entry into the controls. Picking a service in cbServ changes
' which parameter controls are shown. For the disk, service and process monitors it also fills
' cbParm1 from events raised by DiskInfo, W32Services or WProcess objects held in WithEvents
' fields. bnOK_Click checks the inputs and packs them into a DWGMod.DWEntries value: times as
' HHMMSS strings, days as three-letter codes run together, and the action as a local path or
' \\device\path. It stores that value in EditEntry when editing or in NewEntry otherwise, then
' sets DialogResult to OK.
Partial Class frmEntryAdd

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Variables"
    ''' <summary>
    ''' Custom-entry picker. Because it is WithEvents, its CusSelected event reaches
    ''' fcus_cusselected once bncustom_Click assigns a new instance.
    ''' </summary>
    Private WithEvents fcus As frmCustom
    ''' <summary>
    ''' Drive lister, created again each time DISKMONITOR is picked. Each ShowDrives event it raises
    ''' adds one drive name to cbParm1.
    ''' </summary>
    Private WithEvents ddb As DiskInfo
    ''' <summary>
    ''' Service lister, created again each time SERVICEMONITOR is picked. Each ShowData event it
    ''' raises adds one service name to cbParm1.
    ''' </summary>
    Private WithEvents srv As W32Services
    ''' <summary>
    ''' Process lister, created again each time PROCESSMONITOR is picked. Each ProcessShort event it
    ''' raises adds one process name to cbParm1.
    ''' </summary>
    Private WithEvents proc As WProcess

#End Region

#Region "ddb Routines"
    ''' <summary>
    ''' Called once per drive found on the node that was in tbnode when DISKMONITOR was picked.
    ''' Items are cleared before the lookup starts, so a second pick does not duplicate names.
    ''' </summary>
    Private Sub ddb_ShowDrives(ByVal Drivename As String) Handles ddb.ShowDrives
        cbParm1.Items.Add(Drivename)
    End Sub
#End Region


    ''' <summary>
    ''' Fills the fixed lists and hides every optional parameter control. It then either shows
    ''' defaults for a new entry or loads DWGMod.EditEntry, depending on DWGMod.Editing.
    ''' </summary>
    Private Sub frmEntryAdd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With these set, Enter runs bnOK_Click and Escape runs bnCancel_Click.
        Me.AcceptButton = bnOK
        Me.CancelButton = bnCancel

        ' The three action choices are used by index everywhere else: 0 is no action, 1 is a local
        ' program and 2 is a remote program. Their order must match cbexec_SelectedIndexChanged
        ' and bnOK_Click.
        Me.cbexec.Items.Clear()
        Me.cbexec.Items.Add("No action")
        Me.cbexec.Items.Add("Run an application on this computer")
        Me.cbexec.Items.Add("Run an application on a remote computer")
        Me.cbexec.Text = "No action"

        Me.Button3.Visible = False
        Me.tbParm1.Visible = False
        Me.cbParm1.Visible = False
        Me.cbparm2.Visible = False
        Me.cbparm2.Items.Add("cbparm2")
        Me.tbparm2.Visible = False

        ' These strings are matched exactly, after ToUpper, by the Select Case blocks in
        ' cbServ_SelectedIndexChanged, ShowEditingFields and bnOK_Click. Renaming one means
        ' changing all three places.
        Me.cbServ.Items.Clear()
        Me.cbServ.Items.Add("CONNECTIONS")
        Me.cbServ.Items.Add("CPU UTILIZATION")
        Me.cbServ.Items.Add("CUSTOM ENTRY")
        Me.cbServ.Items.Add("DISKMONITOR")
        Me.cbServ.Items.Add("EVENTLOGS")
        Me.cbServ.Items.Add("EVENT ID")
        Me.cbServ.Items.Add("EVENT SOURCE")
        Me.cbServ.Items.Add("FILE MODIFIED")
        Me.cbServ.Items.Add("HTTPGET")
        Me.cbServ.Items.Add("LOGGED ON LOCALLY")
        Me.cbServ.Items.Add("OPEN FILES")
        Me.cbServ.Items.Add("PING")
        Me.cbServ.Items.Add("PORTSCANTCP")
        Me.cbServ.Items.Add("PROCESSMONITOR")
        Me.cbServ.Items.Add("SAVED LIST")
        Me.cbServ.Items.Add("SERVICEMONITOR")
        ' Starts on the first item, CONNECTIONS. Both branches below replace this.
        Me.cbServ.Text = Me.cbServ.Items.Item(0)

        If DWGMod.Editing = False Then
            Me.Text = "Add Entry"
            ' For a new entry the shared DWGMod.EditEntry is blanked first, then PING is chosen as
            ' the starting service.
            Me.ShowEmptyFields()
            Me.cbServ.Text = "PING"
            ' The handler is called directly so the PING fields and default TTL and timeout are
            ' set up even if assigning Text raised no change event. The handler reads neither
            ' argument, so Nothing is safe to pass here.
            Me.cbServ_SelectedIndexChanged(Nothing, Nothing)
        Else
            Me.Text = "Modify Entry"
            Me.ShowEditingFields()
        End If

        Me.tbnode.Focus()
    End Sub
    ''' <summary>
    ''' Copies DWGMod.EditEntry into the controls. Service parameters go into the controls that suit
    ''' each service. HHMMSS strings are split into hour, minute and second boxes, the day codes
    ''' become checkboxes, and the action string sets the cbexec mode.
    ''' </summary>
    Private Sub ShowEditingFields()
        Dim Zstart, Zend As String
        Dim dx As String()
        Dim I, Y As Integer
        Try
            Me.tbnode.Text = DWGMod.EditEntry.node
            ' If this changes the selection, cbServ_SelectedIndexChanged runs first and applies
            ' its own defaults and lookups. The lines below then hide everything again and load
            ' the stored values, so they must stay after this assignment.
            Me.cbServ.Text = DWGMod.EditEntry.service
            Me.cbParm1.Visible = False
            Me.cbparm2.Visible = False
            Me.tbparm2.Visible = False
            Me.tbParm1.Visible = False
            Me.tbparm2.Visible = False
            Me.Label6.Visible = False
            Me.Label7.Visible = False
            Me.pingttl.Visible = False
            Me.pingtout.Visible = False
            Me.Label8.Visible = False
            Me.Label9.Visible = False
            Me.tbthresh.Visible = False
            Me.ev1.Visible = False
            Me.evt.Visible = False
            Me.EvID.Visible = False

            ' Matched without ToUpper, unlike the other two service switches, so the stored
            ' service name must be in upper case for its fields to show.
            Select Case DWGMod.EditEntry.service
                Case "PING"
                    Me.Label6.Visible = True
                    Me.Label7.Visible = True
                    Me.pingttl.Text = DWGMod.EditEntry.param1
                    Me.pingtout.Text = DWGMod.EditEntry.param2
                    Me.pingttl.Visible = True
                    Me.pingtout.Visible = True
                ' These services take no parameters, so every optional control stays hidden.
                Case "LOGGED ON LOCALLY", "CONNECTIONS", "OPEN FILES"
                    'Do nothing
                Case "CUSTOM ENTRY"
                    Me.bncustom.Visible = True
                    Me.tbParm1.Visible = True
                    Me.tbParm1.Text = DWGMod.EditEntry.param1
                Case "EVENTLOGS"

                    ' The event-log services fill cbParm1 with log names and cbparm2 with entry
                    ' types. The stored values are then shown as text, even if they are not in the
                    ' list.
                    Me.cbParm1.Items.Clear()
                    Me.cbParm1.Items.Add("System")
                    Me.cbParm1.Items.Add("Security")
                    Me.cbParm1.Items.Add("Application")
                    Me.cbParm1.Items.Add("DNS Server")
                    Me.cbParm1.Items.Add("Directory Services")
                    Me.cbParm1.Items.Add("File Replication Service")

                    Me.cbparm2.Items.Clear()
                    Me.cbparm2.Items.Add("Informational")
                    Me.cbparm2.Items.Add("Warning")
                    Me.cbparm2.Items.Add("Error")
                    Me.cbparm2.Items.Add("Audit Success")
                    Me.cbparm2.Items.Add("Audit Failure")
                    Me.cbparm2.Visible = True
                    Me.cbparm2.Text = DWGMod.EditEntry.param2
                    Me.cbParm1.Text = DWGMod.EditEntry.param1
                    Me.cbParm1.Visible = True
                    Me.ev1.Visible = True
                    Me.evt.Visible = True
                ' EVENT SOURCE and EVENT ID keep a third value, param3, in tbparm2 next to the log
                ' and type.
                Case "EVENT SOURCE"
                    Me.cbParm1.Items.Clear()
                    Me.cbparm2.Items.Clear()
                    Me.cbParm1.Items.Clear()
                    Me.cbParm1.Items.Add("System")
                    Me.cbParm1.Items.Add("Security")
                    Me.cbParm1.Items.Add("Application")
                    Me.cbParm1.Items.Add("DNS Server")
                    Me.cbParm1.Items.Add("Directory Services")
                    Me.cbParm1.Items.Add("File Replication Service")

                    Me.cbparm2.Items.Clear()
                    Me.cbparm2.Items.Add("Informational")
                    Me.cbparm2.Items.Add("Warning")
                    Me.cbparm2.Items.Add("Error")
                    Me.cbparm2.Items.Add("Audit Success")
                    Me.cbparm2.Items.Add("Audit Failure")
                    Me.cbparm2.Visible = True
                    Me.cbparm2.Text = DWGMod.EditEntry.param2
                    Me.cbParm1.Text = DWGMod.EditEntry.param1
                    Me.cbParm1.Visible = True
                    Me.tbparm2.Text = DWGMod.EditEntry.param3
                    Me.tbparm2.Visible = True
                    Me.ev1.Visible = True
                    Me.evt.Visible = True
                    Me.EvID.Visible = True
                Case "EVENT ID"
                    Me.cbParm1.Items.Clear()
                    Me.cbparm2.Items.Clear()
                    Me.cbParm1.Items.Clear()
                    Me.cbParm1.Items.Add("System")
                    Me.cbParm1.Items.Add("Security")
                    Me.cbParm1.Items.Add("Application")
                    Me.cbParm1.Items.Add("DNS Server")
                    Me.cbParm1.Items.Add("Directory Services")
                    Me.cbParm1.Items.Add("File Replication Service")

                    Me.cbparm2.Items.Clear()
                    Me.cbparm2.Items.Add("Informational")
                    Me.cbparm2.Items.Add("Warning")
                    Me.cbparm2.Items.Add("Error")
                    Me.cbparm2.Items.Add("Audit Success")
                    Me.cbparm2.Items.Add("Audit Failure")
                    Me.cbparm2.Visible = True
                    Me.cbparm2.Text = DWGMod.EditEntry.param2
                    Me.cbParm1.Text = DWGMod.EditEntry.param1
                    Me.cbParm1.Visible = True
                    Me.tbparm2.Text = DWGMod.EditEntry.param3
                    Me.tbparm2.Visible = True
                    Me.ev1.Visible = True
                    Me.evt.Visible = True
                    Me.EvID.Visible = True
                ' These four services keep a single free-text parameter in tbParm1, and httplabel
                ' is relabelled to say what it holds.
                Case "FILE MODIFIED"
                    Me.httplabel.Text = "Path to file(ie..C$\myfile.log"
                    Me.httplabel.Visible = True
                    Me.tbParm1.Text = DWGMod.EditEntry.param1
                    Me.tbParm1.Visible = True
                Case "PORTSCANTCP"
                    Me.httplabel.Text = "Port Number"
                    Me.httplabel.Visible = True
                    Me.tbParm1.Text = DWGMod.EditEntry.param1
                    Me.tbParm1.Visible = True
                Case "HTTPGET"
                    Me.httplabel.Text = "Web Page/Path"
                    Me.httplabel.Visible = True
                    Me.tbParm1.Text = DWGMod.EditEntry.param1
                    Me.tbParm1.Visible = True
                Case "SAVED LIST"
                    Me.httplabel.Text = "File Name:"
                    Me.httplabel.Visible = True
                    Me.tbParm1.Text = DWGMod.EditEntry.param1
                    Me.tbParm1.Visible = True
                ' cbParm1 is not filled here, so DropDown style lets the stored process name show
                ' and be edited as free text.
                Case "PROCESSMONITOR"
                    Me.cbParm1.Visible = True
                    Me.cbParm1.DropDownStyle = ComboBoxStyle.DropDown
                    Me.cbParm1.Text = DWGMod.EditEntry.param1
                Case "SERVICEMONITOR"
                    Me.cbParm1.Visible = True
                    Me.cbParm1.Text = DWGMod.EditEntry.param1
                ' For DISKMONITOR param1 holds the drive and param2 the threshold. CPU UTILIZATION
                ' below keeps its threshold in param1.
                Case "DISKMONITOR"
                    Me.cbParm1.Text = DWGMod.EditEntry.param1
                    Me.cbParm1.Visible = True
                    Me.Label8.Visible = True
                    Me.Label9.Visible = True
                    Me.tbthresh.Visible = True
                    Me.tbthresh.Text = DWGMod.EditEntry.param2

                Case "CPU UTILIZATION"
                    Me.Label8.Visible = True
                    Me.Label9.Visible = True
                    Me.tbthresh.Visible = True
                    Me.tbthresh.Text = DWGMod.EditEntry.param1

            End Select

            ' Times are stored as six-character HHMMSS strings. For example, a starttime of
            ' "083000" gives h1 "08", m1 "30" and s1 "00". A shorter string leaves the later boxes
            ' empty or partial.
            Me.h1.Text = Mid(DWGMod.EditEntry.starttime, 1, 2)
            Me.m1.Text = Mid(DWGMod.EditEntry.starttime, 3, 2)
            Me.s1.Text = Mid(DWGMod.EditEntry.starttime, 5, 2)
            Me.h2.Text = Mid(DWGMod.EditEntry.endtime, 1, 2)
            Me.m2.Text = Mid(DWGMod.EditEntry.endtime, 3, 2)
            Me.s2.Text = Mid(DWGMod.EditEntry.endtime, 5, 2)
            Me.h3.Text = Mid(DWGMod.EditEntry.interval, 1, 2)
            Me.m3.Text = Mid(DWGMod.EditEntry.interval, 3, 2)
            Me.s3.Text = Mid(DWGMod.EditEntry.interval, 5, 2)


            ' The day codes are indexed 0 to 6 from Sunday, and the Case numbers below rely on
            ' that order to pick the checkbox. All boxes are cleared first so only the stored days
            ' end up checked.
            dx = New String(6) {}
            dx(0) = "SUN"
            dx(1) = "MON"
            dx(2) = "TUE"
            dx(3) = "WED"
            dx(4) = "THU"
            dx(5) = "FRI"
            dx(6) = "SAT"
            Me.cbsun.Checked = False
            Me.cbmon.Checked = False
            Me.cbtue.Checked = False
            Me.cbwed.Checked = False
            Me.cbthu.Checked = False
            Me.cbfri.Checked = False
            Me.cbsat.Checked = False

            If dx Is Nothing = False Or dx.Length > 0 Then
                For I = 0 To dx.Length - 1
                    ' InStr gives the 1-based position or 0, and a nonzero value counts as True.
                    ' For DaysOfWeek "MONWEDFRI", MON, WED and FRI are found and only those three
                    ' boxes are checked.
                    If InStr(DWGMod.EditEntry.DaysOfWeek.ToUpper, dx(I).ToUpper) Then
                        Select Case I
                            Case 0
                                Me.cbsun.Checked = True
                            Case 1
                                Me.cbmon.Checked = True
                            Case 2
                                Me.cbtue.Checked = True
                            Case 3
                                Me.cbwed.Checked = True
                            Case 4
                                Me.cbthu.Checked = True
                            Case 5
                                Me.cbfri.Checked = True
                            Case 6
                                Me.cbsat.Checked = True
                        End Select
                    End If
                Next
            End If
            Me.cbActive.Checked = DWGMod.EditEntry.Isactive
            ' Only a value longer than one character counts as a recipient. A one-character value
            ' leaves the box unchecked and the text empty.
            If DWGMod.EditEntry.SendMsgTo.Length > 1 Then
                Me.cbSend.Checked = True
                Me.tbWorktoSend.Text = DWGMod.EditEntry.SendMsgTo
            Else
                Me.cbSend.Checked = False
                Me.tbWorktoSend.Text = ""
            End If
            If DWGMod.EditEntry.popup = True Then
                Me.cbPopUP.Checked = True
            Else

                Me.cbPopUP.Checked = False
            End If

            ' Same rule as the message recipient: at least two characters are needed before the
            ' email option is turned on.
            If DWGMod.EditEntry.mailuser.Length > 1 Then
                Me.cbEmail.Checked = True
                Me.tbEmailtoSend.Text = DWGMod.EditEntry.mailuser
            Else
                Me.cbEmail.Checked = False
                Me.tbEmailtoSend.Text = ""
            End If
            ' A stored "-" is treated as no action, and it is cleared on the shared entry itself,
            ' not just on screen.
            If DWGMod.EditEntry.action = "-" Then
                DWGMod.EditEntry.action = ""
            End If
            If DWGMod.EditEntry.action.Length > 0 Then
                Zstart = DWGMod.EditEntry.action
                ' A leading \\ marks a remote action. The device is the text between the \\ and
                ' the next backslash, and the path is the rest. For example,
                ' "\\srv01\tools\run.exe": Y is 8, Zend becomes "\\srv01" and then "srv01", and
                ' Zstart becomes "tools\run.exe". bnOK_Click rebuilds the same string.
                If InStr(Zstart, "\\") = 1 Then
                    Y = InStr(3, Zstart, "\")
                    If Y > 0 Then
                        Zend = Mid$(Zstart, 1, Y - 1)
                        Zstart = Mid$(Zstart, Y + 1, Zstart.Length)
                        Zend = Mid$(Zend, 3, Zend.Length)
                        Me.tbadev.Text = Zend
                        Me.tbapath.Text = Zstart
                    End If
                    ' Remote mode is chosen even when no second backslash exists (Y = 0). In that
                    ' case tbadev and tbapath keep whatever they held. Setting SelectedIndex runs
                    ' cbexec_SelectedIndexChanged, which shows the matching controls.
                    Me.cbexec.SelectedIndex = 2
                Else
                    Me.cbexec.SelectedIndex = 1
                    Me.tbexec.Text = Zstart
                End If
            Else
                Me.cbexec.SelectedIndex = 0
            End If
        Catch ex As Exception
            DWGMod.Zaddtolog("ShowEditFields:Warning " & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Clears the shared DWGMod.EditEntry and sets new-entry defaults: all times "00" except a
    ''' five-minute interval, every day checked, and the entry active. Any exception is swallowed
    ''' silently.
    ''' </summary>
    Private Sub ShowEmptyFields()
        Try
            ' These are assignments to shared state, so any other code reading DWGMod.EditEntry
            ' afterwards sees the blanked entry, not the last one edited.
            DWGMod.EditEntry.node = ""
            DWGMod.EditEntry.service = ""
            DWGMod.EditEntry.param1 = ""
            DWGMod.EditEntry.param2 = ""
            DWGMod.EditEntry.param3 = ""
            DWGMod.EditEntry.starttime = ""
            DWGMod.EditEntry.endtime = ""
            DWGMod.EditEntry.interval = 0
            DWGMod.EditEntry.intervalCtr = 0
            DWGMod.EditEntry.DaysOfWeek = ""
            DWGMod.EditEntry.mailuser = ""
            DWGMod.EditEntry.popup = False
            DWGMod.EditEntry.SendMsgTo = ""
            DWGMod.EditEntry.action = ""
            Me.tbapath.Text = ""
            Me.tbexec.Text = ""
            Me.tbadev.Text = ""
            Me.lbcustom.Visible = False
            Me.bncustom.Visible = False
            Me.cbParm1.Visible = False
            Me.cbparm2.Visible = False
            Me.tbparm2.Visible = False
            Me.tbParm1.Visible = False
            Me.tbparm2.Visible = False
            Me.Label6.Visible = False
            Me.Label7.Visible = False
            Me.pingttl.Visible = False
            Me.pingtout.Visible = False
            Me.Label8.Visible = False
            Me.Label9.Visible = False
            Me.tbthresh.Visible = False
            Me.ev1.Visible = False
            Me.evt.Visible = False
            Me.EvID.Visible = False
            ' Each time box holds a two-digit string. bnOK_Click joins them straight into HHMMSS
            ' without parsing.
            Me.h1.Text = "00"
            Me.m1.Text = "00"
            Me.s1.Text = "00"
            Me.h2.Text = "00"
            Me.m2.Text = "00"
            Me.s2.Text = "00"
            Me.h3.Text = "00"
            Me.m3.Text = "05" 'This is 5 minutes
            Me.s3.Text = "00"
            ' All seven days checked gives a DaysOfWeek of "SUNMONTUEWEDTHUFRISAT" on save.
            Me.cbsun.Checked = True
            Me.cbmon.Checked = True
            Me.cbtue.Checked = True
            Me.cbwed.Checked = True
            Me.cbthu.Checked = True
            Me.cbfri.Checked = True
            Me.cbsat.Checked = True
            Me.cbActive.Checked = True
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Returns False for Nothing or an empty value and True otherwise. Whitespace-only text passes.
    ''' </summary>
    Private Function checkParms(ByVal Obj As Object) As Boolean
        If Obj Is Nothing Then
            Return False
        End If
        ' Len of a String passed as Object gives its character count, so "" returns False here.
        If Len(Obj) = 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds a fresh DWEntries from the controls. Any failed check shows a message and returns
    ''' before DialogResult is set, so the dialog stays open and the shared entries are unchanged.
    ''' </summary>
    Private Sub bnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOK.Click
        Dim Z3, Z1, Z2 As String
        Dim Zfstart As String

        ' Z3 is the start time, Z1 the end time and Z2 the interval, each as HHMMSS. For example,
        ' h3 "00", m3 "05" and s3 "00" give an interval of "000500".
        Z3 = Me.h1.Text & Me.m1.Text & Me.s1.Text
        Z1 = Me.h2.Text & Me.m2.Text & Me.s2.Text
        Z2 = Me.h3.Text & Me.m3.Text & Me.s3.Text
        Dim dw As DWGMod.DWEntries
        Zfstart = String.Empty
        ' The action is worked out before the entry itself. A missing program path switches to tab
        ' index 2 so the user sees the empty field.
        Select Case Me.cbexec.SelectedIndex
            Case 0
                Zfstart = String.Empty
            Case 1
                If Me.tbexec.Text.Length = 0 Then
                    MsgBox("Please select an executable or select 'No Action'")
                    Me.TabControl1.SelectedIndex = 2
                    Return
                End If
                Zfstart = Me.tbexec.Text
            Case 2
                If Me.tbapath.Text.Length = 0 Then
                    MsgBox("Please select an executable or select 'No Action'")
                    Me.TabControl1.SelectedIndex = 2
                    Return
                End If
                ' Rebuilds the remote form \\device\path that ShowEditingFields and Button5_Click
                ' split apart. For example, tbadev "srv01" and tbapath "tools\run.exe" give
                ' "\\srv01\tools\run.exe".
                Zfstart = "\\" & Me.tbadev.Text & "\" & Me.tbapath.Text

        End Select
        ' dw is a local value, so fields set before a failed check are thrown away with it on
        ' Return.
        With dw
            .node = Me.tbnode.Text
            .service = Me.cbServ.Text
            ' ToUpper makes the match case-insensitive here. Services with no Case, such as
            ' CONNECTIONS, leave every param field as declared.
            Select Case .service.ToUpper
                Case "PING"
                    .param1 = Me.pingttl.Text
                    .param2 = Me.pingtout.Text
                    ' Uses Or, not OrElse, so both checks always run. Either empty field is enough
                    ' to reject.
                    If checkParms(Me.pingtout.Text) = False Or _
                        checkParms(Me.pingttl.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If
                Case "LOGGED ON LOCALLY"
                    .param1 = String.Empty
                    .param2 = String.Empty

                Case "OPEN FILES"
                    .param1 = String.Empty
                    .param2 = String.Empty
                Case "DISKMONITOR"

                    .param1 = Me.cbParm1.Text
                    .param2 = Me.tbthresh.Text
                    If checkParms(Me.cbParm1.Text) = False Or _
                         checkParms(Me.tbthresh.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If
                Case "CPU UTILIZATION"
                    .param1 = Me.tbthresh.Text
                    If checkParms(Me.tbthresh.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If

                ' EVENTMON, SERVICEUP and SERVICEDOWN are accepted here although the list filled
                ' in the Load handler does not offer them.
                Case "EVENTMON", "EVENTLOGS"
                    .param1 = Me.cbParm1.Text
                    .param2 = Me.cbparm2.Text
                    If checkParms(Me.cbParm1.Text) = False Or _
                        checkParms(Me.cbparm2.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If
                Case "CUSTOM ENTRY"

                    .param1 = Me.tbParm1.Text
                    If checkParms(Me.tbParm1.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If

                Case "SERVICEMONITOR"

                    .param1 = Me.cbParm1.Text

                    If checkParms(Me.cbParm1.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If
                ' In this case and the file, port and web cases below, the check comes before the
                ' assignment. The result is the same as assign-then-check, because dw is discarded
                ' on failure.
                Case "PROCESSMONITOR"
                    If checkParms(Me.cbParm1.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If
                    .param1 = Me.cbParm1.Text

                Case "SERVICEUP"
                    .param1 = Me.cbParm1.Text

                    If checkParms(Me.cbParm1.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If

                Case "SERVICEDOWN"
                    .param1 = Me.cbParm1.Text

                    If checkParms(Me.cbParm1.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If
                ' All three values must be present: the log in param1, the entry type in param2,
                ' and the source or event ID text in param3.
                Case "EVENT ID", "EVENT SOURCE"
                    .param1 = Me.cbParm1.Text
                    .param2 = Me.cbparm2.Text
                    .param3 = Me.tbparm2.Text
                    If checkParms(Me.cbParm1.Text) = False Or _
                        checkParms(Me.cbparm2.Text) = False Or _
                        checkParms(Me.tbparm2.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If
                Case "FILE MODIFIED"
                    If checkParms(Me.tbParm1.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If
                    .param1 = Me.tbParm1.Text

                Case "PORTSCANTCP"
                    If checkParms(Me.tbParm1.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If
                    .param1 = Me.tbParm1.Text

                Case "HTTPGET"
                    If checkParms(Me.tbParm1.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If
                    .param1 = Me.tbParm1.Text

                ' node is assigned again here, but to the same tbnode text set at the top of the
                ' block.
                Case "SAVED LIST"
                    .param1 = Me.tbParm1.Text
                    .node = Me.tbnode.Text
                    If checkParms(Me.tbParm1.Text) = False Then
                        MsgBox("Please enter all required fields")
                        Return
                    End If

            End Select

            ' The three times are stored unvalidated, so non-numeric or out-of-range box contents
            ' are saved as typed.
            .starttime = Z3
            .endtime = Z1
            .interval = Z2
            ' The time of saving is kept in param4 as text, in the current culture's date format.
            .param4 = System.DateTime.Now.ToString

            ' Day codes are appended in Sunday-to-Saturday order with no separator. Monday,
            ' Wednesday and Friday checked give "MONWEDFRI", and no days checked gives "".
            Dim x As String
            x = ""
            If Me.cbsun.Checked = True Then
                x = "SUN"
            End If
            If Me.cbmon.Checked = True Then
                x &= "MON"
            End If
            If Me.cbtue.Checked = True Then
                x &= "TUE"
            End If
            If Me.cbwed.Checked = True Then
                x &= "WED"
            End If
            If Me.cbthu.Checked = True Then
                x &= "THU"
            End If
            If Me.cbfri.Checked = True Then
                x &= "FRI"
            End If

            If Me.cbsat.Checked = True Then
                x &= "SAT"
            End If

            .DaysOfWeek = x
            ' A checked message option with no workstation rejects the save. When unchecked, any
            ' stale name is cleared.
            If Me.cbSend.Checked = True Then
                If Me.tbWorktoSend.Text.Length = 0 Then
                    MsgBox("Please supply a workstation name to send the message to ")
                    Return
                End If
                .SendMsgTo = Me.tbWorktoSend.Text
            Else
                .SendMsgTo = ""
            End If
            If Me.cbPopUP.Checked = True Then
                .popup = True
            Else
                .popup = False
            End If
            ' Same rule for email: checked needs at least one character, and unchecked stores "".
            If Me.cbEmail.Checked = True Then
                If Me.tbEmailtoSend.Text.Length = 0 Then
                    MsgBox("Please supply one or more email addresses to send the message to ")
                    Return
                End If
                .mailuser = Me.tbEmailtoSend.Text
            Else
                .mailuser = ""
            End If
            ' Empty for no action, otherwise a local path or a \\device\path string as built
            ' above.
            .action = Zfstart
            .Isactive = Me.cbActive.Checked
        End With


        ' The finished entry goes back through DWGMod: it overwrites EditEntry when editing, or
        ' becomes NewEntry when adding.
        If DWGMod.Editing = True Then
            DWGMod.EditEntry = dw
        Else
            DWGMod.NewEntry = dw
        End If
        ' Setting DialogResult on a modal form closes it and returns OK from ShowDialog.
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Function VerifyTimeDateStuff() As Boolean

    End Function

    ''' <summary>
    ''' Each time box pads to two digits when it loses focus: "" becomes "00" and "7" becomes "07".
    ''' Longer text is left as typed. The same rule is repeated for every box below.
    ''' </summary>
    Private Sub h1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles h1.LostFocus
        Select Case Me.h1.Text.Length
            Case 0
                Me.h1.Text = "00"
            Case 1
                Me.h1.Text = "0" & Me.h1.Text
        End Select

    End Sub

    Private Sub h2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles h2.LostFocus
        Select Case Me.h2.Text.Length
            Case 0
                Me.h2.Text = "00"
            Case 1
                Me.h2.Text = "0" & Me.h2.Text
        End Select
    End Sub

    Private Sub h3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles h3.LostFocus
        Select Case Me.h3.Text.Length
            Case 0
                Me.h3.Text = "00"
            Case 1
                Me.h3.Text = "0" & Me.h3.Text
        End Select

    End Sub

    Private Sub s1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles s1.LostFocus
        Select Case Me.s1.Text.Length
            Case 0
                Me.s1.Text = "00"
            Case 1
                Me.s1.Text = "0" & Me.s1.Text
        End Select
    End Sub

    Private Sub s2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles s2.LostFocus
        Select Case Me.s2.Text.Length
            Case 0
                Me.s2.Text = "00"
            Case 1
                Me.s2.Text = "0" & Me.s2.Text
        End Select
    End Sub

    Private Sub s3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles s3.LostFocus
        Select Case Me.s3.Text.Length
            Case 0
                Me.s3.Text = "00"
            Case 1
                Me.s3.Text = "0" & Me.s3.Text
        End Select
    End Sub
    Private Sub m1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles m1.LostFocus
        Select Case Me.m1.Text.Length
            Case 0
                Me.m1.Text = "00"
            Case 1
                Me.m1.Text = "0" & Me.m1.Text
        End Select
    End Sub

    ''' <summary>
    ''' The case order differs from the other boxes but the result is the same: one digit gets a
    ''' leading zero, and empty becomes "00".
    ''' </summary>
    Private Sub m2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles m2.LostFocus
        Select Case Me.m2.Text.Length
            Case 1
                Me.m2.Text = "0" & Me.m2.Text
            Case 0
                Me.m2.Text = "00"
        End Select
    End Sub

    Private Sub m3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles m3.LostFocus
        Select Case Me.m3.Text.Length
            Case 1
                Me.m3.Text = "0" & Me.m3.Text
            Case 0
                Me.m3.Text = "00"
        End Select
    End Sub

    ''' <summary>
    ''' Closes the dialog without touching DWGMod.EditEntry or NewEntry, apart from any reset done
    ''' in the Load handler.
    ''' </summary>
    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub TabPage1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage1.Click

    End Sub
    Private Sub frmEntryAdd_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

    End Sub

    ''' <summary>
    ''' Only the service name is used. The other values reported for each service are ignored.
    ''' </summary>
    Private Sub srv_ShowData(ByVal Devname As String, ByVal Servname As String, ByVal Status As String, ByVal Startup As String, ByVal Account As String, ByVal Tasknum As Integer, ByVal dw As DWGMod.DWEntries) Handles srv.ShowData
        Me.cbParm1.Items.Add(Servname)

    End Sub


    ''' <summary>
    ''' Adds each reported process name to the sorted cbParm1 list.
    ''' </summary>
    Private Sub proc_ProcessShort(ByVal Devn As String, ByVal Procname As String, ByVal dw As DWGMod.DWEntries) Handles proc.ProcessShort
        Me.cbParm1.Items.Add(Procname)

    End Sub


    ''' <summary>
    ''' Hides every optional control, restores the node box and resolve button, then shows only what
    ''' the chosen service needs. Some services also start a lookup against the node named in
    ''' tbnode.
    ''' </summary>
    Private Sub cbServ_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbServ.SelectedIndexChanged
        Dim Devname As String
        Dim SvcName As String
        Dim dw As DWGMod.DWEntries
        Dim scx As String
        Dim sproc As String
        ' Everything is reset first so switching from one service to another never leaves the
        ' previous service's controls showing.
        Me.tbnode.Enabled = True
        Me.cbParm1.Visible = False
        Me.cbparm2.Visible = False
        Me.tbparm2.Visible = False
        Me.tbParm1.Visible = False
        Me.cbParm1.Visible = False
        Me.cbparm2.Visible = False
        Me.Button3.Visible = False
        Me.httplabel.Visible = False
        Me.tbparm2.Visible = False
        Me.tbParm1.Visible = False
        Me.Label6.Visible = False
        Me.Label7.Visible = False
        Me.pingttl.Visible = False
        Me.pingtout.Visible = False
        Me.Label8.Visible = False
        Me.Label9.Visible = False
        Me.tbthresh.Visible = False
        Me.ev1.Visible = False
        Me.evt.Visible = False
        Me.ev1.Text = "Eventlog"
        Me.EvID.Visible = False
        Me.tbnode.Visible = True
        Me.tbnode.Enabled = True
        Me.Button1.Enabled = True
        Me.Button1.Visible = True
        Me.bncustom.Visible = False
        Me.Button2.Visible = False

        Me.lbcustom.Visible = False
        ' The ToUpper match here shows each service's input controls; bnOK_Click then checks they
        ' were filled.
        Select Case Me.cbServ.Text.ToUpper
            Case "PING"

                Me.Label6.Visible = True
                Me.Label7.Visible = True
                ' A new PING entry starts with the program-wide defaults from DWMain rather than
                ' blanks.
                Me.pingttl.Text = DWMain.Default_ttl
                Me.pingtout.Text = DWMain.Default_tout
                Me.pingttl.Visible = True
                Me.pingtout.Visible = True
            Case "CUSTOM ENTRY"

                ' Custom entries and saved lists always run against this machine, so the node box
                ' is filled and locked.
                Me.tbnode.Text = DWMain.ThisMachine ' getting the machine name here
                Me.tbnode.Enabled = False
                Me.tbParm1.Visible = True
                Me.lbcustom.Visible = True
                Me.bncustom.Visible = True

            Case "EVENTLOGS"
                ' cbParm1 is cleared twice and cbparm2 is cleared and then cleared again before
                ' filling. The end state is the same fixed lists either way.
                Me.cbParm1.Items.Clear()
                Me.cbparm2.Items.Clear()
                Me.cbParm1.Items.Clear()
                Me.cbParm1.Items.Add("System")
                Me.cbParm1.Items.Add("Security")
                Me.cbParm1.Items.Add("Application")
                Me.cbParm1.Items.Add("DNS Server")
                Me.cbParm1.Items.Add("Directory Services")
                Me.cbParm1.Items.Add("File Replication Service")

                Me.cbparm2.Items.Clear()
                Me.cbparm2.Items.Add("Informational")
                Me.cbparm2.Items.Add("Warning")
                Me.cbparm2.Items.Add("Error")
                Me.cbparm2.Items.Add("Audit Success")
                Me.cbparm2.Items.Add("Audit Failure")

                ' A new event-log entry starts on the first log and the first entry type, so both
                ' required fields pass checkParms unless changed.
                Me.cbparm2.Text = Me.cbparm2.Items.Item(0)
                Me.cbParm1.Text = Me.cbParm1.Items(0)
                Me.cbparm2.Visible = True
                Me.cbParm1.Visible = True
                Me.ev1.Visible = True
                Me.evt.Visible = True

            Case "EVENT SOURCE"
                Me.cbParm1.Items.Clear()
                Me.cbparm2.Items.Clear()
                Me.cbParm1.Items.Clear()
                Me.cbParm1.Items.Add("System")
                Me.cbParm1.Items.Add("Security")
                Me.cbParm1.Items.Add("Application")
                Me.cbParm1.Items.Add("DNS Server")
                Me.cbParm1.Items.Add("Directory Services")
                Me.cbParm1.Items.Add("File Replication Service")

                Me.cbparm2.Items.Clear()
                Me.cbparm2.Items.Add("Informational")
                Me.cbparm2.Items.Add("Warning")
                Me.cbparm2.Items.Add("Error")
                Me.cbparm2.Items.Add("Audit Success")
                Me.cbparm2.Items.Add("Audit Failure")
                Me.cbparm2.Visible = True
                Me.cbParm1.Visible = True
                Me.tbparm2.Visible = True
                Me.ev1.Visible = True
                Me.evt.Visible = True
                Me.EvID.Visible = True
                ' The same EvID label is reused, with its text switched between "Source" and
                ' "Event ID" to match the service.
                Me.EvID.Text = "Source"
            Case "EVENT ID"
                Me.cbParm1.Items.Clear()
                Me.cbparm2.Items.Clear()
                Me.cbParm1.Items.Clear()
                Me.cbParm1.Items.Add("System")
                Me.cbParm1.Items.Add("Security")
                Me.cbParm1.Items.Add("Application")
                Me.cbParm1.Items.Add("DNS Server")
                Me.cbParm1.Items.Add("Directory Services")
                Me.cbParm1.Items.Add("File Replication Service")

                Me.cbparm2.Items.Clear()
                Me.cbparm2.Items.Add("Informational")
                Me.cbparm2.Items.Add("Warning")
                Me.cbparm2.Items.Add("Error")
                Me.cbparm2.Items.Add("Audit Success")
                Me.cbparm2.Items.Add("Audit Failure")
                Me.cbparm2.Visible = True
                Me.cbParm1.Visible = True
                Me.tbparm2.Visible = True
                Me.ev1.Visible = True
                Me.evt.Visible = True
                Me.EvID.Text = "Event ID"
                Me.EvID.Visible = True

            Case "DISKMONITOR"
                ' Lists are cleared before the lookup so ddb_ShowDrives adds to an empty list.
                Me.cbParm1.Items.Clear()
                Me.cbparm2.Items.Clear()
                Me.tbparm2.Visible = False
                Me.tbParm1.Visible = False
                Me.ev1.Text = "Drive"
                Me.ev1.Visible = True
                Devname = Me.tbnode.Text
                ' A new DiskInfo replaces any earlier one held in ddb. Drive names come back
                ' through ShowDrives events for the node typed before picking the service.
                ddb = New DiskInfo
                ddb.GetDrivesOnly(Devname)
                Me.cbParm1.Visible = True
                Me.cbparm2.Visible = False
                Me.Label8.Visible = True
                Me.Label9.Visible = True
                Me.tbthresh.Visible = True

            Case "SERVICEMONITOR"
                Me.cbParm1.Items.Clear()
                ' Sorted makes the service names that srv_ShowData adds appear in alphabetical
                ' order.
                Me.cbParm1.Sorted = True
                Me.cbparm2.Items.Clear()
                Me.ev1.Text = "Service Name"
                Me.ev1.Visible = True
                Me.tbparm2.Visible = False
                Me.tbParm1.Visible = False
                SvcName = Me.tbnode.Text
                srv = New W32Services
                ' Passes the node name, an empty string, zero and the uninitialised local dw.
                ' Names arrive through ShowData events.
                srv.GetServices(SvcName, "", 0, dw)

                Me.cbParm1.Visible = True


            Case "CONNECTIONS"
                Me.cbParm1.Items.Clear()
                Me.cbParm1.Sorted = True
                Me.cbparm2.Items.Clear()
                Me.tbparm2.Visible = False
                Me.tbParm1.Visible = False
                ' Only the lists are cleared and the node name read. No lookup is started for
                ' CONNECTIONS.
                scx = Me.tbnode.Text

            Case "PORTSCANTCP"
                Me.httplabel.Text = "Port Number"
                Me.httplabel.Visible = True
                Me.tbParm1.Visible = True
            Case "HTTPGET"
                Me.httplabel.Text = "Web Page/Path"
                Me.httplabel.Visible = True
                Me.tbParm1.Visible = True
            Case "FILE MODIFIED"
                Me.Button3.Visible = True
                Me.httplabel.Text = "Path to File"
                Me.httplabel.Visible = True
                Me.tbParm1.Visible = True
            ' Saved lists use a local file chosen through Button2, so the node box and resolve
            ' button are locked to this machine.
            Case "SAVED LIST"
                Me.tbnode.Text = DWMain.ThisMachine ' getting the machine name here
                Me.tbnode.Enabled = False
                Me.Button1.Enabled = False
                Me.Button2.Visible = True
                Me.httplabel.Text = "File Name:"
                Me.httplabel.Visible = True
                Me.tbParm1.Visible = True
            Case "PROCESSMONITOR"
                Me.cbParm1.Items.Clear()
                Me.cbParm1.Sorted = True
                Me.cbparm2.Items.Clear()
                Me.tbparm2.Visible = False
                Me.tbParm1.Visible = False
                Me.ev1.Text = "Process Name"
                Me.ev1.Visible = True
                ' The process list is filled from the node in tbnode at the moment the service is
                ' picked, through ProcessShort events.
                sproc = Me.tbnode.Text
                proc = New WProcess()
                Me.cbParm1.Visible = True
                proc.ShowProcs(sproc)
            Case "CPU UTILIZATION"


                Me.Label8.Visible = True
                Me.tbthresh.Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' Lets the user pick a saved-list file, with INI files offered first. Cancelling leaves
    ''' tbParm1 unchanged.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim frm2 As OpenFileDialog
        frm2 = New OpenFileDialog()
        frm2.Filter = "Ini Files(*.ini)|*.ini|All files(*.*)|*.*"
        frm2.Title = "Select Saved List file"
        If frm2.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

            Me.tbParm1.Text = frm2.FileName

        End If
        Return

    End Sub

    ''' <summary>
    ''' Picks the file to watch for FILE MODIFIED and puts its full path in tbParm1. Cancelling
    ''' changes nothing.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim frm2 As OpenFileDialog
        frm2 = New OpenFileDialog()
        frm2.Filter = "All files(*.*)|*.*"
        frm2.Title = "Select File to Watch"
        If frm2.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

            Me.tbParm1.Text = frm2.FileName

        End If
        Return

    End Sub

    Private Sub cbProc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Opens the "dwentries.htm" topic from the help file named by DWMain.Helpfile.
    ''' </summary>
    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click
        Help.ShowHelp(Me, DWMain.Helpfile, "dwentries.htm")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Shows one set of action controls per mode. Index 1 shows the local program box and browse
    ''' button; index 2 shows the device and path boxes and Button5.
    ''' </summary>
    Private Sub cbexec_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbexec.SelectedIndexChanged
        Select Case Me.cbexec.SelectedIndex
            Case 0
                Me.Label10.Visible = False
                Me.tbexec.Visible = False
                Me.Button4.Visible = False
                Me.Label12.Visible = False
                Me.Label11.Visible = False
                Me.tbapath.Visible = False
                Me.Button5.Visible = False
                Me.tbadev.Visible = False
            Case 1
                Me.Label10.Visible = True
                Me.tbexec.Visible = True
                Me.Button4.Visible = True
                Me.Label12.Visible = False
                Me.Label11.Visible = False
                Me.tbapath.Visible = False
                Me.Button5.Visible = False
                Me.tbadev.Visible = False
            Case 2
                Me.Label10.Visible = False
                Me.tbexec.Visible = False
                Me.Button4.Visible = False
                Me.tbadev.Visible = True
                Me.Label12.Visible = True
                Me.Label11.Visible = True
                Me.tbapath.Visible = True
                Me.Button5.Visible = True
            ' A SelectedIndex of -1, meaning nothing selected, leaves all action controls as they
            ' were.
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Browses for a program for a remote action and splits a \\device\path name into tbadev and
    ''' tbapath. A chosen file without a leading \\ switches the mode to local instead.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim frm2 As OpenFileDialog
        Dim Zstart, Zend As String
        Dim I, Y As Integer
        frm2 = New OpenFileDialog()
        frm2.Filter = "Executeable files(*.exe;*.cmd;*.bat)|*.exe;*.cmd;*.bat|All files(*.*)|*.*"
        If frm2.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Zstart = frm2.FileName
            ' InStr returns 1 only when the path starts with \\, so a \\ found later in the name
            ' does not count as remote.
            I = InStr(Zstart, "\\")
            If I = 1 Then
                ' Y is the first backslash after the device name. For example,
                ' "\\srv01\tools\run.exe" gives Y 8, the path "tools\run.exe" and the device
                ' "srv01". A name with no later backslash leaves both boxes unchanged.
                Y = InStr(3, Zstart, "\")
                If Y > 0 Then
                    Me.tbapath.Text = Mid$(Zstart, Y + 1, Zstart.Length)
                    Zend = Mid$(Zstart, 1, Y - 1)
                    Zend = Mid$(Zend, 3, Zend.Length)
                    Me.tbadev.Text = Zend
                End If
            Else
                ' A local pick moves the path into tbexec and clears the remote boxes, so
                ' bnOK_Click saves a plain local action.
                Me.cbexec.SelectedIndex = 1
                Me.tbadev.Text = ""
                Me.tbapath.Text = ""
                Me.tbexec.Text = Zstart

            End If
        End If
        Return

    End Sub

    Private Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim frm2 As OpenFileDialog
        frm2 = New OpenFileDialog()
        frm2.Filter = "Executeable files(*.exe;*.cmd;*.bat)|*.exe;*.cmd;*.bat|All files(*.*)|*.*"
        ' The browse starts in the folder named by DWMain.DEFDir.
        frm2.InitialDirectory = DWMain.DEFDir
        If frm2.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

            Me.tbexec.Text = frm2.FileName

        End If
        Return
    End Sub
    ''' <summary>
    ''' Fires from the frmCustom dialog and puts the chosen custom entry text in tbParm1.
    ''' </summary>
    Private Sub fcus_cusselected(ByVal s As String) Handles fcus.CusSelected
        Me.tbParm1.Text = s
    End Sub

    ''' <summary>
    ''' Each click opens a new frmCustom. tbParm1 is filled through its CusSelected event, not
    ''' through the dialog result, so nothing needs doing when ShowDialog returns.
    ''' </summary>
    Private Sub bncustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bncustom.Click
        fcus = New frmCustom
        If fcus.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then


        End If

    End Sub

    ''' <summary>
    ''' Replaces the node text with the value DBIcmpS.CResolveit returns for it. An empty node box
    ''' is left as is.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Zip As String
        Dim Zdns As DBIcmpS
        Dim Zstuff As String
        If Me.tbnode.Text Is Nothing = True Then
            Return
        End If
        If Me.tbnode.Text.Length = 0 Then
            Return
        End If


        Zip = Me.tbnode.Text
        Zdns = New DBIcmpS
        ' The result overwrites tbnode directly, so whatever CResolveit returns becomes the node
        ' saved by bnOK_Click.
        Zstuff = DBIcmpS.CResolveit(Zip)

        Me.tbnode.Text = Zstuff
    End Sub
End Class
