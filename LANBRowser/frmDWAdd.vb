' Builds or edits one monitoring entry: a node, a service type with its parameters, a start, end
' and interval time, the days it runs, notification targets and an optional program to run.
' Loading fills the service and action lists, then either blanks the shared EditEntry (add) or
' copies EditEntry into the controls (edit). cbServ_SelectedIndexChanged shows only the controls
' the chosen service uses, and fills drop-downs through disk, service and process lookups whose
' events add names. bnOK_Click validates the controls, packs them into a DWEntries record stored
' in EditEntry or NewEntry, and, when CheckIfRunning is True, sends it as a tab-separated ADDENTRY
' line over TCP, showing the reply in a frmResponse dialog. Times travel as six-character hhmmss
' strings, which the LostFocus handlers keep aligned by padding each box to two digits.
Imports System.Threading
Imports System.Net.Sockets
Imports System.Text
Imports System.Net
Imports System.IO
Imports System.Security
Imports System.Management
Friend Class frmDWAdd

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Dim DWDevs() As String
    ''' <summary>
    ''' Lookup helpers for DISKMONITOR, SERVICEMONITOR and PROCESSMONITOR;
    ''' cbServ_SelectedIndexChanged assigns a fresh instance each time one of those services is
    ''' chosen, and their ShowDrives, ShowData and ProcessShort events each append one name to
    ''' cbParm1.
    ''' </summary>
    Private WithEvents ddb As dWDiskInfo
    Private WithEvents srv As DWServices
    Private WithEvents proc As dWProcess
    ''' <summary>
    ''' Reply window for the ADDENTRY send; bnOK_Click creates it before calling SendInEntry because
    ''' SendTCP appends reply and error text to its TextBox1, and it is shown only after the send
    ''' returns.
    ''' </summary>
    Private WithEvents dbresp As frmResponse

    Private Shared m_Client As TcpClient
#Region "Declarations"
    Private Shared ListenerPort As Integer = 8080

    Private Shared SenderPort As Integer = 8080
    Private Shared LocalPort As Integer
    Private Shared RemotePort As Integer
    Private Shared MyLB As ListBox
    Private Shared MyLV As ListView
    Private Shared myEv As ListView
    Private Shared MyAl As ListView
    Private Shared lb3 As Label
    Private Shared m_Done As Boolean = False
    ''' <summary>
    ''' Stop flag for the reply wait in SendTCP: cleared at the start of each send and set when the
    ''' 3000 ms wait for the first reply bytes runs out. Being Shared, its value is common to every
    ''' instance of this form.
    ''' </summary>
    Private Shared Ending As Boolean = False
    Private Shared MyForm As Form
    Private Shared MyTB2 As TextBox
    Private Shared myCount As Label
    Private Shared mycap As Label
    Private Shared m_szHostName As String
    Private Shared m_LocalHost As IPHostEntry
    Private Shared m_RemoteEP As IPEndPoint
#End Region

    ''' <summary>
    ''' Raised by dWDiskInfo.GetDrivesOnly once per drive of the node; each name becomes a choice in
    ''' cbParm1, which the DISKMONITOR layout clears first so names do not pile up across
    ''' selections.
    ''' </summary>
    Private Sub ddb_ShowDrives(ByVal Drivename As String) Handles ddb.ShowDrives
        cbParm1.Items.Add(Drivename)
    End Sub

    'Form load should load previous settings and send over the form

#Region "   FORMLOADS"
    Private InTimer As Boolean = False
    ''' <summary>
    ''' Fills the fixed action and service lists, then lays the form out either for a new entry,
    ''' with defaults from DEVWatch_Default_Parms and a blank schedule, or for an edit, with values
    ''' from the shared EditEntry. The editing flag picks the branch and is read here, so it must be
    ''' set before the form loads.
    ''' </summary>
    Private Sub frmEntryAdd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Enter triggers OK and Esc triggers Cancel, so both keys take the same validation and
        ' DialogResult paths as the buttons.
        Me.AcceptButton = Me.bnOK
        Me.CancelButton = Me.bnCancel

        Me.Button3.Visible = False
        Me.tbParm1.Visible = False
        Me.cbParm1.Visible = False
        Me.cbparm2.Visible = False
        Me.cbparm2.Items.Add("cbparm2")
        ' The three action texts map by position to cbexec.SelectedIndex 0, 1 and 2, which
        ' bnOK_Click, ShowEditingFields, Button5_Click and cbexec_SelectedIndexChanged all rely
        ' on; reordering the items changes that mapping.
        Me.cbexec.Items.Clear()
        Me.cbexec.Items.Add("No action")
        Me.cbexec.Items.Add("Ran an application on this computer")
        Me.cbexec.Items.Add("Ran an application on a remote computer")
        Me.cbexec.Text = "No action"

        Me.tbparm2.Visible = False
        'add some server names
        cbServ.Items.Clear()
        ' Each text must match a Case label in cbServ_SelectedIndexChanged, ShowEditingFields and
        ' bnOK_Click to get parameter controls and values; CONNECTIONS, CUSTOM ENTRY, EVENT SOURCE
        ' and LOGGED ON LOCALLY have no case in bnOK_Click and are saved without parameters.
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


        ' Preselects the first item, CONNECTIONS, so the combo holds a service even if the Try
        ' block below fails before the default is applied.
        Me.cbServ.Text = Me.cbServ.Items(0).ToString

        ' Any exception while reading the first device or the defaults is caught and ignored, so
        ' the form still opens with whatever node text it already had.
        Try
            Me.tbnode.Text = DWDevices(0)
            If DEVWatch_Default_Parms.UseDefault = True Then
                cbServ.Text = DEVWatch_Default_Parms.service
            End If

        Catch ex As Exception

        End Try


        ' Called directly with Nothing arguments so the visible parameter controls match the
        ' service text set above, whether or not setting Text raised SelectedIndexChanged; the
        ' handler never reads sender or e.
        cbServ_SelectedIndexChanged(Nothing, Nothing)

        ' Unlike the assignment inside the Try, this applies the default service whether or not
        ' UseDefault is set.
        Me.cbServ.Text = DEVWatch_Default_Parms.service

        If editing = False Then
            Me.Text = "Add Entry"
            ' Blanks the shared EditEntry and resets the schedule controls before the per-service
            ' defaults below are written.
            ShowEmptyFields()

            ' Default parameters are written after calling the layout handler, because that
            ' handler clears cbParm1 and cbparm2 and, for EVENTLOGS, selects their first items;
            ' writing first would be overwritten. Example: a default of EVENTLOGS with parm1
            ' Application ends with cbParm1 showing Application, not System.
            Select Case DEVWatch_Default_Parms.service
                Case "DISK INFORMATION", "DISKMONITOR"
                    Me.cbParm1.Text = DEVWatch_Default_Parms.parm1

                    Me.cbParm1.Visible = True
                    Me.tbthresh.Visible = True
                    ' A new disk entry starts with a threshold of 90; bnOK_Click stores tbthresh
                    ' in param2 for DISKMONITOR.
                    Me.tbthresh.Text = "90"


                Case "CPU UTILIZATION"
                    cbServ_SelectedIndexChanged(Nothing, Nothing)
                    ' A new CPU entry starts with a threshold of 80, which bnOK_Click stores in
                    ' param1.
                    Me.tbthresh.Text = "80"
                    Exit Sub
                Case "CONNECTIONS"

                Case "EVENTLOGS"

                    cbServ_SelectedIndexChanged(Nothing, Nothing)
                    Me.cbParm1.Text = DEVWatch_Default_Parms.parm1
                    Me.cbparm2.Text = DEVWatch_Default_Parms.parm2
                Case "HTTPGET"

                    cbServ_SelectedIndexChanged(Nothing, Nothing)
                    Me.tbParm1.Text = DEVWatch_Default_Parms.parm1
                Case "PROCESSMONITOR"
                    cbServ_SelectedIndexChanged(Nothing, Nothing)
                    Me.cbParm1.Text = DEVWatch_Default_Parms.parm1
                Case "SERVICEMONITOR"
                    cbServ_SelectedIndexChanged(Nothing, Nothing)
                    Me.cbParm1.Text = DEVWatch_Default_Parms.parm1
                Case "FILE MODIFIED"
                    cbServ_SelectedIndexChanged(Nothing, Nothing)
                    Me.tbParm1.Text = DEVWatch_Default_Parms.parm1
            End Select
            ' Leaves before the Else so an added entry never runs ShowEditingFields.
            Exit Sub
        Else
            ShowEditingFields()
        End If


    End Sub
    ''' <summary>
    ''' Reverses bnOK_Click: puts EditEntry's service parameters back into the controls bnOK_Click
    ''' reads them from, splits the six-character time strings into two-character boxes, checks the
    ''' day boxes found in DaysOfWeek and decodes the notification and action fields.
    ''' </summary>
    Private Sub ShowEditingFields()

        Me.tbnode.Text = EditEntry.node
        Me.cbServ.Text = EditEntry.service
        'check the items donw under services in the schedule tab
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

        ' Parameter slots per service follow bnOK_Click: PING keeps param1 and param2 in pingttl
        ' and pingtout, DISKMONITOR keeps its threshold in param2, CPU UTILIZATION keeps its
        ' threshold in param1.
        Select Case EditEntry.service

            Case "PING"
                Me.Label6.Visible = True
                Me.Label7.Visible = True
                pingttl.Text = EditEntry.param1
                pingtout.Text = EditEntry.param2
                pingttl.Visible = True
                pingtout.Visible = True
            Case "OPEN FILES"
            Case "EVENTLOGS"
                ' The lists are refilled before Text is set so the stored log name and level can
                ' match existing items.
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
                Me.cbparm2.Text = EditEntry.param2
                Me.cbParm1.Text = EditEntry.param1
                Me.cbParm1.Visible = True
                Me.ev1.Visible = True
                Me.evt.Visible = True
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
                Me.cbparm2.Text = EditEntry.param2
                Me.cbParm1.Text = EditEntry.param1
                Me.cbParm1.Visible = True
                ' EVENT ID is the only service that uses param3, shown in tbparm2.
                Me.tbparm2.Text = EditEntry.param3
                Me.tbparm2.Visible = True
                Me.ev1.Visible = True
                Me.evt.Visible = True
                Me.EvID.Visible = True
            Case "FILE MODIFIED"
                Me.httplabel.Text = "Path to file(ie..C$\myfile.log"
                Me.httplabel.Visible = True
                Me.tbParm1.Text = EditEntry.param1
                Me.tbParm1.Visible = True
            Case "PORTSCANTCP"
                Me.httplabel.Text = "Port Number"
                Me.httplabel.Visible = True
                Me.tbParm1.Text = EditEntry.param1
                Me.tbParm1.Visible = True

            Case "HTTPGET"
                Me.httplabel.Text = "Web Page/Path"
                Me.httplabel.Visible = True
                Me.tbParm1.Text = EditEntry.param1
                Me.tbParm1.Visible = True
            Case "SAVED LIST"
                Me.httplabel.Text = "File Name:"
                Me.httplabel.Visible = True
                Me.tbParm1.Text = EditEntry.param1
                Me.tbParm1.Visible = True
            Case "PROCESSMONITOR"
                Me.cbParm1.Visible = True
                Me.cbParm1.DropDownStyle = ComboBoxStyle.DropDown
            Case "DISKMONITOR"
                Me.Label8.Visible = True
                Me.Label9.Visible = True
                Me.tbthresh.Visible = True
                Me.tbthresh.Text = EditEntry.param2
            Case "CPU UTILIZATION"
                Me.Label8.Visible = True
                Me.Label9.Visible = True
                Me.tbthresh.Visible = True
                Me.tbthresh.Text = EditEntry.param1
        End Select


        With EditEntry

            If .service <> "PING" And .service <> "HTTPGET" And .service <> "CPU UTILIZATION" Then
                If .param1 = Nothing Then
                Else
                End If
            End If


            ' Times are hhmmss strings cut at fixed offsets with the 1-based Mid; starttime 083000
            ' gives 08, 30 and 00. A string shorter than six characters leaves the later boxes
            ' empty, since Mid past the end returns an empty string.
            Me.h1.Text = Mid(.starttime, 1, 2)
            Me.m1.Text = Mid(.starttime, 3, 2)
            Me.s1.Text = Mid(.starttime, 5, 2)
            Me.h2.Text = Mid(.endtime, 1, 2)
            Me.m2.Text = Mid(.endtime, 3, 2)
            Me.s2.Text = Mid(.endtime, 5, 2)

            ' The interval uses the same layout; the add defaults of 00, 05 and 00 from
            ' ShowEmptyFields save as 000500.
            Me.h3.Text = Mid(.interval, 1, 2)
            Me.m3.Text = Mid(.interval, 3, 2)
            Me.s3.Text = Mid(.interval, 5, 2)


            ' DaysOfWeek is the run-together day codes that bnOK_Click builds, so membership is a
            ' substring test. Example: MONWEDFRI finds MON at 1, WED at 4 and FRI at 7, checking
            ' cbmon, cbwed and cbfri; the index into days picks the box.
            Dim days As String() = {"SUN", "MON", "TUE", "WED", "THU", "FRI", "SAT"}
            Dim idx As Integer
            ' see which days are selected
            Dim sDOW As String() = days
            ' All seven boxes are cleared first so only days found in the string end up checked.
            Me.cbsun.Checked = False
            Me.cbmon.Checked = False
            Me.cbtue.Checked = False
            Me.cbwed.Checked = False
            Me.cbthu.Checked = False
            Me.cbfri.Checked = False
            Me.cbsat.Checked = False
            If Not sDOW Is Nothing Or sDOW.Length > 0 Then
                For idx = 0 To sDOW.Length - 1
                    ' Both sides are upper-cased, so the match ignores case; InStr returns 0 when
                    ' the code is absent, which the If treats as False.
                    Dim dp As Integer = InStr(.DaysOfWeek.ToUpper, sDOW(idx).ToUpper)
                    If dp Then
                        'get my index
                        Select Case idx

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

            Me.cbActive.Checked = .Isactive

            ' Length greater than 1 means a one-character value, such as the - placeholder
            ' SendInEntry writes for an empty field, counts as no workstation and leaves cbSend
            ' unchecked.
            If .SendMsgTo.Length > 1 Then
                Me.cbSend.Checked = True
                Me.tbWorktoSend.Text = .SendMsgTo
            Else
                Me.cbSend.Checked = False
                Me.tbWorktoSend.Text = ""
            End If
            If .popup = True Then
                Me.cbPopUP.Checked = True
            Else
                Me.cbPopUP.Checked = False
            End If
            ' Same rule for the mail recipients: a value of one character or less leaves cbEmail
            ' unchecked.
            If .mailuser.Length > 1 Then
                Me.cbEmail.Checked = True
                Me.tbEmailtoSend.Text = .mailuser
            Else
                Me.cbEmail.Checked = False
                Me.tbEmailtoSend.Text = ""
            End If
            ' A leading double backslash marks a remote action built in bnOK_Click as
            ' \\device\path. Example: \\PC1\tools\run.cmd finds the next backslash at 6, giving
            ' PC1 for tbadev and tools\run.cmd for tbapath. Any other non-empty action is treated
            ' as a local path. Setting SelectedIndex raises cbexec_SelectedIndexChanged, which
            ' shows the matching controls.
            If .action.Length > 0 Then
                Dim pp As Integer
                Dim wkstn As String
                Dim fname As String
                Dim s As String = .action
                pp = InStr(s, "\\", CompareMethod.Binary)
                If pp = 1 Then
                    pp = InStr(3, s, "\", CompareMethod.Binary)
                    If pp > 0 Then
                        wkstn = Mid(s, 1, pp - 1)
                        fname = Mid(s, pp + 1, s.Length)
                        wkstn = Mid(wkstn, 3, wkstn.Length)
                        Me.tbadev.Text = wkstn
                        tbapath.Text = fname
                    End If
                    ' Remote mode is chosen even when no backslash follows the device name; tbadev
                    ' and tbapath then keep what they already held.
                    Me.cbexec.SelectedIndex = 2
                Else
                    'local computer
                    Me.cbexec.SelectedIndex = 1
                    Me.tbexec.Text = s
                End If
            Else
                Me.cbexec.SelectedIndex = 0
            End If
        End With

    End Sub
    ''' <summary>
    ''' Resets the shared EditEntry and the form for a new entry: every parameter control hidden,
    ''' start and end boxes all 00, interval boxes 00, 05 and 00, all seven days checked and the
    ''' entry active, so no values remain from an earlier entry.
    ''' </summary>
    Private Sub ShowEmptyFields()
        EditEntry.node = ""
        EditEntry.service = ""
        EditEntry.param1 = ""
        EditEntry.param2 = ""
        EditEntry.param3 = ""
        EditEntry.starttime = ""
        EditEntry.endtime = ""
        EditEntry.interval = 0
        EditEntry.intervalCtr = 0
        EditEntry.DaysOfWeek = ""
        EditEntry.mailuser = ""
        EditEntry.popup = False
        EditEntry.SendMsgTo = ""
        EditEntry.action = ""
        tbapath.Text = ""
        tbexec.Text = ""
        tbadev.Text = ""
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

        Me.h1.Text = "00"
        Me.m1.Text = "00"
        Me.s1.Text = "00"
        Me.h2.Text = "00"
        Me.m2.Text = "00"
        Me.s2.Text = "00"
        Me.h3.Text = "00"
        Me.m3.Text = "05"
        Me.s3.Text = "00"
        Me.cbsun.Checked = True
        Me.cbmon.Checked = True
        Me.cbtue.Checked = True
        Me.cbwed.Checked = True
        Me.cbthu.Checked = True
        Me.cbfri.Checked = True
        Me.cbsat.Checked = True
        Me.cbActive.Checked = True

    End Sub

#End Region
    ''' <summary>
    ''' Returns False for Nothing or a zero-length value and True otherwise; Len on a string is its
    ''' character count, so text made only of spaces passes.
    ''' </summary>
    Private Function checkParms(ByVal Obj As Object) As Boolean
        If Obj Is Nothing Then
            Return False
        End If
        If Len(Obj) = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds a DWEntries record from the form. Checks run in order: action, service parameters,
    ''' message target, mail target; the first failure shows a message and returns without setting
    ''' DialogResult or storing anything. On success the record goes to EditEntry or NewEntry and,
    ''' when CheckIfRunning is True, is sent over TCP.
    ''' </summary>
    Private Sub bnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOK.Click
        Dim DaysOfWeek As String

        ' Each time is its three boxes joined, so 08, 30 and 00 give 083000; the LostFocus padding
        ' keeps the six-character layout that ShowEditingFields cuts apart.
        Dim StartTime As String = Me.h1.Text & Me.m1.Text & Me.s1.Text
        Dim EndTime As String = Me.h2.Text & Me.m2.Text & Me.s2.Text
        Dim Interval As String = Me.h3.Text & Me.m3.Text & Me.s3.Text

        Dim ActionPath As String = String.Empty
        ' cbexec positions: 0 no action, 1 local executable in tbexec, 2 remote executable split
        ' into tbadev and tbapath. A missing path switches TabControl1 to the tab at index 2.
        Select Case cbexec.SelectedIndex
            Case 0
                ActionPath = String.Empty
            Case 1
                If Me.tbexec.Text.Length = 0 Then
                    MsgBox("Please select an executable or select 'No Action'")
                    Me.TabControl1.SelectedIndex = 2
                    Exit Sub

                End If
                ActionPath = Me.tbexec.Text
            Case 2
                If Me.tbapath.Text.Length = 0 Then
                    MsgBox("Please select an executable or select 'No Action'")
                    Me.TabControl1.SelectedIndex = 2

                    Exit Sub
                End If
                ' Joined as \\device\path, so PC1 and tools\run.cmd give \\PC1\tools\run.cmd,
                ' which ShowEditingFields splits back apart.
                ActionPath = "\\" & tbadev.Text & "\" & tbapath.Text

        End Select

        Dim ent As DWMod.DWEntries
        ent.node = Me.tbnode.Text
        ent.service = Me.cbServ.Text
        ' Each case copies the controls that the layout handler showed for that service into
        ' param1 to param3 and requires them non-empty through checkParms; services with no case
        ' keep their parameters unset.
        Select Case ent.service.ToUpper

            Case "PING"
                ent.param1 = Me.pingttl.Text
                ent.param2 = Me.pingtout.Text
                ' Values are assigned before the check; on failure Exit Sub discards ent, so those
                ' assignments go nowhere.
                If checkParms(pingtout.Text) = False Or checkParms(pingttl.Text) = False Then
                    MsgBox("Please enter all required fields")
                    Exit Sub
                End If
            Case "OPEN FILES"
                ent.param1 = String.Empty
                ent.param2 = String.Empty
            Case "DISKMONITOR"
                ent.param1 = Me.cbParm1.Text
                ent.param2 = Me.tbthresh.Text
                If checkParms(cbParm1.Text) = False Or checkParms(tbthresh.Text) = False Then
                    MsgBox("Please enter all required fields")
                    Exit Sub
                End If
            Case "CPU UTILIZATION"
                ent.param1 = Me.tbthresh.Text
                If checkParms(tbthresh.Text) = False Then
                    MsgBox("Please enter all required fields")
                    Exit Sub
                End If
            Case "EVENTMON", "EVENTLOGS"
                ent.param1 = Me.cbParm1.Text
                ent.param2 = Me.cbparm2.Text
                If checkParms(cbParm1.Text) = False Or checkParms(cbparm2.Text) = False Then
                    MsgBox("Please enter all required fields")
                    Exit Sub
                End If
            Case "SERVICEMONITOR"
                ent.param1 = Me.cbParm1.Text
                If checkParms(cbParm1.Text) = False Then
                    MsgBox("Please enter all required fields")
                    Exit Sub
                End If
            Case "PROCESSMONITOR"
                If checkParms(cbParm1.Text) = False Then
                    MsgBox("Please enter all required fields")
                    Exit Sub
                Else
                    ent.param1 = cbParm1.Text
                End If
            Case "SERVICEUP"
                ent.param1 = Me.cbParm1.Text
                If checkParms(cbParm1.Text) = False Then
                    MsgBox("Please enter all required fields")
                    Exit Sub
                End If
            Case "SERVICEDOWN"
                ent.param1 = Me.cbParm1.Text
                If checkParms(cbParm1.Text) = False Then
                    MsgBox("Please enter all required fields")
                    Exit Sub
                End If
            Case "EVENT ID"
                ent.param1 = Me.cbParm1.Text
                ent.param2 = Me.cbparm2.Text
                ent.param3 = Me.tbparm2.Text
                If checkParms(cbParm1.Text) = False Or checkParms(cbparm2.Text) = False Or checkParms(tbparm2.Text) = False Then
                    MsgBox("Please enter all required fields")
                    Exit Sub
                End If

            Case "FILE MODIFIED"
                If checkParms(tbParm1.Text) = False Then
                    MsgBox("Please enter all required fields")
                    Exit Sub
                Else
                    ent.param1 = Me.tbParm1.Text
                End If

            Case "PORTSCANTCP"
                If checkParms(tbParm1.Text) = False Then
                    MsgBox("Please enter all required fields")
                    Exit Sub
                Else
                    ent.param1 = Me.tbParm1.Text
                End If

            Case "HTTPGET"
                If checkParms(tbParm1.Text) = False Then
                    MsgBox("Please enter all required fields")
                    Exit Sub
                Else
                    ent.param1 = Me.tbParm1.Text
                End If

            ' The layout handler locks tbnode to the local machine name for SAVED LIST, so the
            ' node written here is that name.
            Case "SAVED LIST"
                ent.param1 = Me.tbParm1.Text
                ent.node = Me.tbnode.Text
                If checkParms(tbParm1.Text) = False Then
                    MsgBox("Please enter all required fields")
                    Exit Sub
                End If

        End Select

        ent.starttime = StartTime
        ent.endtime = EndTime
        ent.interval = Interval
        ' param4 records when the entry was saved, in the current culture's date and time format;
        ' SendInEntry does not send it.
        ent.param4 = System.DateTime.Now.ToString
        ' Day codes are appended in Sunday-to-Saturday order with no separator, so MON, WED and
        ' FRI checked give MONWEDFRI; with none checked the string is empty.
        Dim sDOW As String = ""
        If cbsun.Checked = True Then sDOW = "SUN"
        If cbmon.Checked = True Then sDOW = sDOW + "MON"
        If cbtue.Checked = True Then sDOW = sDOW + "TUE"
        If cbwed.Checked = True Then sDOW = sDOW + "WED"
        If cbthu.Checked = True Then sDOW = sDOW + "THU"
        If cbfri.Checked = True Then sDOW = sDOW + "FRI"
        If cbsat.Checked = True Then sDOW = sDOW + "SAT"
        ent.DaysOfWeek = sDOW
        If Me.cbSend.Checked = True Then
            If Me.tbWorktoSend.Text.Length = 0 Then
                MsgBox("Please supply a workstation name to send the message to ")
                Exit Sub
            Else
                ent.SendMsgTo = Me.tbWorktoSend.Text
            End If
        Else
            ent.SendMsgTo = ""
        End If
        If cbPopUP.Checked = True Then
            ent.popup = True
        Else
            ent.popup = False
        End If
        If Me.cbEmail.Checked = True Then
            If Me.tbEmailtoSend.Text.Length = 0 Then
                MsgBox("Please supply one or more email addresses to send the message to ")
                Exit Sub
            Else
                ent.mailuser = Me.tbEmailtoSend.Text
            End If
        Else
            ent.mailuser = ""
        End If
        ent.action = ActionPath
        ent.Isactive = cbActive.Checked

        ' The record lands in EditEntry when editing and in NewEntry otherwise; the form keeps no
        ' other copy.
        If editing = True Then
            EditEntry = ent
        Else
            NewEntry = ent
        End If

        ' The entry is sent only when CheckIfRunning is True. frmResponse is created first because
        ' SendTCP writes into its TextBox1, and SendInEntry blocks until the reply is read or
        ' times out, so the dialog opens with the whole reply.
        If CheckIfRunning() = True Then
            Dim dwent As DWMod.DWEntries = ent
            dbresp = New frmResponse
            Me.SendInEntry(dwent)
            dbresp.ShowDialog(Me)
        End If

        ' Setting DialogResult closes the form when it was shown with ShowDialog and hands OK
        ' back; this line is reached even when the send failed or timed out.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    ''' <summary>
    ''' Serialises an entry as one line: ADDENTRY: then node, service, active Y or N, param1,
    ''' param2, param3, Description, popup Y or N, message target, mail target, action, interval,
    ''' start time, end time and days, separated by tabs with no tab after the days. Fields are
    ''' positional, so reordering or inserting one shifts every later field.
    ''' </summary>
    Private Sub SendInEntry(ByVal dw As DWMod.DWEntries)
        Dim sMsgOut As String = "ADDENTRY:" & ControlChars.Tab

        sMsgOut &= dw.node & ControlChars.Tab
        sMsgOut &= dw.service & ControlChars.Tab
        Dim a As String
        If dw.Isactive = True Then
            a = "Y"
        Else
            a = "N"
        End If
        sMsgOut &= a & ControlChars.Tab
        sMsgOut &= dw.param1 & ControlChars.Tab
        sMsgOut &= dw.param2 & ControlChars.Tab
        sMsgOut &= dw.param3 & ControlChars.Tab

        sMsgOut &= dw.Description & ControlChars.Tab
        If dw.popup = True Then
            sMsgOut &= "Y" & ControlChars.Tab
        Else
            sMsgOut &= "N" & ControlChars.Tab
        End If
        ' Empty message target, mail target and action are sent as - so none of those fields is
        ' empty between two tabs.
        If dw.SendMsgTo = "" Then dw.SendMsgTo = "-"
        sMsgOut &= dw.SendMsgTo & ControlChars.Tab
        If dw.mailuser = "" Then dw.mailuser = "-"
        sMsgOut &= dw.mailuser & ControlChars.Tab

        If dw.action = "" Then dw.action = "-"
        sMsgOut &= dw.action & ControlChars.Tab
        ' interval is converted with ToString; entries built by bnOK_Click already hold the
        ' six-character hhmmss text.
        sMsgOut &= dw.interval.ToString & ControlChars.Tab
        sMsgOut &= dw.starttime & ControlChars.Tab
        sMsgOut &= dw.endtime & ControlChars.Tab

        sMsgOut &= dw.DaysOfWeek

        SendTCP(sMsgOut)
    End Sub

    ''' <summary>
    ''' Sends one message to the loopback address on port 13000 and reads the reply. It waits up to
    ''' 3000 ms for the first bytes, pumping the message loop with DoEvents so the window keeps
    ''' repainting, then reads until the far side closes, splits the text at character 27, and shows
    ''' and logs each piece that is not a status or list reply.
    ''' </summary>
    Private Sub SendTCP(ByVal Message As String)
        ' Connect the socket
        Ending = False
        Dim returData As String = String.Empty
        Dim client As TcpClient = Nothing
        Try

            Dim port As Int32 = 13000
            Dim Server As String = "127.0.0.1"

            client = New TcpClient(Server, port)
            ' Encoding.ASCII turns every character outside 7-bit ASCII, such as an accented letter
            ' in a path, into a question mark.
            Dim data As [Byte]() = System.Text.Encoding.ASCII.GetBytes(Message)
            Dim stream As NetworkStream = client.GetStream()

            stream.Write(data, 0, data.Length)
            Dim bytes As Int32 = -1
            ReDim data(2048)
            Dim responseData As String = String.Empty
            Dim timer As Int32 = 3000
            ' The countdown runs in 100 ms steps, about 30 passes before Ending is set; data
            ' arriving sooner ends the loop early.
            While stream.DataAvailable = False And Ending = False
                Application.DoEvents()
                Thread.Sleep(100)
                timer -= 100
                If timer <= 0 Then
                    Ending = True
                End If
            End While
            ' On timeout the reply is never read and the event is only logged; dbresp gets no
            ' text, and bnOK_Click still shows it and closes the form with OK.
            If Ending = True Then
                'Close out
                client.Close()
                ZAddtolog("Timed out while trying to send information to DEVWatch")
                Exit Sub
            End If
            ' Reading goes on until the service closes the connection, which it does once the whole
            ' reply is written, so a pause between two chunks does not cut the reply short. Each
            ' read takes up to 2049 bytes, the size that ReDim data(2048) gives.
            While bytes <> 0
                Try
                    bytes = stream.Read(data, 0, data.Length)
                    responseData = System.Text.Encoding.ASCII.GetString(data, 0, bytes)
                    returData += responseData
                    Thread.Sleep(50)
                Catch ex As Exception
                    MsgBox("Exception during receive " & ex.Message)
                    bytes = 0
                End Try
            End While
            ' A reply holds several messages joined by character 27; each piece is handled on its
            ' own.
            Dim ch As Char = Chr(27)



            ' Example: OK1, character 27, OK2 finds the separator at 4, handles OK1 and keeps OK2;
            ' the next pass finds none and takes OK2 whole. A separator as the last character
            ' empties the buffer, so no empty trailing piece is handled.
            While returData.Length > 0
                Dim p As Integer = InStr(returData, ch)
                Dim retval As String
                If p > 0 Then
                    retval = Mid(returData, 1, p - 1)
                    If p = returData.Length Then
                        returData = String.Empty
                    Else
                        returData = Mid(returData, p + 1, returData.Length)
                    End If

                Else
                    retval = returData
                    returData = String.Empty
                End If
                ' Pieces beginning with one of these four prefixes, matched upper-cased at
                ' position 1, are dropped; every other piece is added to the response box, logged
                ' and put in the form caption, so the caption ends on the last such piece.
                If InStr(retval.ToUpper, "REQUESTENTRIES:") = 1 Then
                    'dont do it!
                ElseIf InStr(retval.ToUpper, "SENDEVENTS:") = 1 Then
                    'dont do it
                ElseIf InStr(retval.ToUpper, "GETENTRYSTATUS:") = 1 Then

                ElseIf InStr(retval.ToUpper, "SENDALARMS:") = 1 Then

                Else
                    'Format event so that it looks good
                    dbresp.TextBox1.Text &= retval & vbCrLf
                    ZAddtolog(String.Format("DWADDM002A: {0}", retval))
                    Me.Text = retval

                End If
                retval = String.Empty
                System.Windows.Forms.Application.DoEvents()
            End While

            ' The connection is closed once the reply is handled; the Finally block closes it
            ' again whenever the client was created.
            client.Close()
            returData = String.Empty
            ZAddtolog("DWADDM001C:Closed")
        Catch e As ArgumentNullException
            dbresp.TextBox1.Text &= String.Format("DWADDM003E1:ArgumentNullException: {0}", e.Message)
            ZAddtolog(String.Format("DWADDM003E1:ArgumentNullException: {0}", e.Message))
        Catch e As SocketException
            dbresp.TextBox1.Text &= String.Format("DWADDM003E2:ArgumentNullException: {0}", e.Message)
            ZAddtolog(String.Format("DWADDM003E2:ArgumentNullException: {0}", e.Message))
        Catch e As IOException
            dbresp.TextBox1.Text &= String.Format("DWADDM003E3:IOException: {0}", e.Message)
            ZAddtolog(String.Format("DWADDM003E3:IOException: {0}", e.Message))
        Finally
            If client IsNot Nothing Then
                client.Close()
            End If
        End Try
    End Sub

    Private Function VerifyTimeDateStuff() As Boolean

    End Function

#Region "   timer validation routines"
    ''' <summary>
    ''' Pads the box to two digits when it loses focus: empty becomes 00 and 7 becomes 07. Text of
    ''' three or more characters is left unchanged, so only one- and two-character values keep the
    ''' six-character time layout that bnOK_Click builds.
    ''' </summary>
    Private Sub h1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles h1.LostFocus
        Select Case h1.Text.Length
            Case 0
                h1.Text = "00"
            Case 1
                h1.Text = "0" & h1.Text
        End Select
    End Sub

    ''' <summary>
    ''' Same padding for the first two characters of EndTime.
    ''' </summary>
    Private Sub h2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles h2.LostFocus
        Select Case h2.Text.Length
            Case 0
                h2.Text = "00"
            Case 1
                h2.Text = "0" & h2.Text
        End Select

    End Sub

    ''' <summary>
    ''' Same padding for the first two characters of Interval.
    ''' </summary>
    Private Sub h3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles h3.LostFocus
        Select Case h3.Text.Length
            Case 0
                h3.Text = "00"
            Case 1
                h3.Text = "0" & h3.Text
        End Select
    End Sub

    ''' <summary>
    ''' Same padding for the last two characters of StartTime.
    ''' </summary>
    Private Sub s1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles s1.LostFocus
        Select Case s1.Text.Length
            Case 0
                s1.Text = "00"
            Case 1
                s1.Text = "0" & s1.Text
        End Select
    End Sub

    ''' <summary>
    ''' Same padding for the last two characters of EndTime.
    ''' </summary>
    Private Sub s2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles s2.LostFocus
        Select Case s2.Text.Length
            Case 0
                s2.Text = "00"
            Case 1
                s2.Text = "0" & s2.Text
        End Select

    End Sub

    ''' <summary>
    ''' Same padding for the last two characters of Interval.
    ''' </summary>
    Private Sub s3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles s3.LostFocus
        Select Case s3.Text.Length
            Case 0
                s3.Text = "00"
            Case 1
                s3.Text = "0" & s3.Text
        End Select
    End Sub

    ''' <summary>
    ''' Same padding for the middle two characters of StartTime.
    ''' </summary>
    Private Sub m1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles m1.LostFocus
        Select Case m1.Text.Length
            Case 0
                m1.Text = "00"
            Case 1
                m1.Text = "0" & m1.Text
        End Select
    End Sub

    ''' <summary>
    ''' Same padding for the middle two characters of EndTime; the cases are listed in the other
    ''' order with the same result.
    ''' </summary>
    Private Sub m2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles m2.LostFocus
        Select Case m2.Text.Length
            Case 1
                m2.Text = "0" & m2.Text
            Case 0
                m2.Text = "00"
        End Select
    End Sub

    ''' <summary>
    ''' Same padding for the middle two characters of Interval, whose add default is 05.
    ''' </summary>
    Private Sub m3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles m3.LostFocus
        Select Case m3.Text.Length
            Case 1
                m3.Text = "0" & m3.Text
            Case 0
                m3.Text = "00"
        End Select

    End Sub

#End Region


    ''' <summary>
    ''' Cancel closes the dialog without building a record; on the add path EditEntry was already
    ''' blanked by ShowEmptyFields during load.
    ''' </summary>
    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click

    End Sub

    Private Sub frmEntryAdd_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

    End Sub
    ''' <summary>
    ''' Raised by DWServices.GetServices for each service found on the node; only the service name
    ''' is used, and cbParm1.Sorted keeps the list alphabetical.
    ''' </summary>
    Private Sub srv_ShowData(ByVal Devname As String, ByVal Servname As String, ByVal Status As String, ByVal Startup As String, ByVal Account As String, ByVal Tasknum As Integer, ByVal dw As DWMod.DWEntries) Handles srv.ShowData
        cbParm1.Items.Add(Servname)
    End Sub
    ''' <summary>
    ''' Raised by dWProcess.ShowProcs for each process on the node; the name becomes a cbParm1
    ''' choice.
    ''' </summary>
    Private Sub proc_ProcessShort(ByVal Devn As String, ByVal Procname As String, ByVal dw As DWMod.DWEntries) Handles proc.ProcessShort
        cbParm1.Items.Add(Procname)
    End Sub

    ''' <summary>
    ''' Lays out the parameter area for the service in cbServ: hides every parameter control,
    ''' restores tbnode and Button1, then shows only what the chosen service uses. Also called
    ''' directly with Nothing arguments from the load code; neither argument is read.
    ''' </summary>
    Private Sub cbServ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbServ.SelectedIndexChanged
        ' hide everything
        Dim localdisk As String
        Dim DefaultEntry As DWMod.DWEntries

        Me.cbParm1.Visible = False
        Me.cbparm2.Visible = False
        Me.tbparm2.Visible = False
        Me.tbParm1.Visible = False
        Me.cbParm1.Visible = False
        Me.cbparm2.Visible = False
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
        Me.EvID.Visible = False

        ' These resets undo the SAVED LIST case, which disables the node box and Button1 and shows
        ' Button2.
        Me.tbnode.Visible = True

        Me.tbnode.Enabled = True
        Me.Button1.Enabled = True
        Me.Button1.Visible = True
        Me.Button2.Visible = False

        ' The match is on upper-cased text, so a service typed in any case gets the same layout.
        Select Case cbServ.Text.ToUpper
            Case "PING"
                Me.Label6.Visible = True
                Me.Label7.Visible = True
                ' A new PING entry starts from Default_ttl and Default_tout; ShowEditingFields
                ' replaces them with the stored values.
                pingttl.Text = Default_ttl
                pingtout.Text = Default_tout
                pingttl.Visible = True
                pingtout.Visible = True
            Case "PORTSCANTCP"

                Me.httplabel.Text = "Port Number"
                Me.httplabel.Visible = True
                Me.tbParm1.Visible = True

            Case "FILE MODIFIED"
                Me.Button3.Visible = True
                Me.httplabel.Text = "Path to File"
                Me.httplabel.Visible = True
                Me.tbParm1.Visible = True
            ' Both lists are filled and preselected with their first items, System and
            ' Informational, so a new EVENTLOGS entry passes checkParms without a choice being
            ' made; EVENT ID below fills the same lists without preselecting.
            Case "EVENTLOGS"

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
                Me.cbparm2.Text = Me.cbparm2.Items(0).ToString
                Me.cbParm1.Text = Me.cbParm1.Items(0).ToString
                Me.cbparm2.Visible = True
                Me.cbParm1.Visible = True
                Me.ev1.Visible = True
                Me.evt.Visible = True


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
                Me.EvID.Visible = True
            ' Drive names come from the node in tbnode at this moment: GetDrivesOnly raises
            ' ShowDrives once per drive. Changing tbnode later does not refresh the list until the
            ' service is chosen again.
            Case "DISKMONITOR"
                Me.cbParm1.Items.Clear()
                Me.cbparm2.Items.Clear()
                Me.tbparm2.Visible = False
                Me.tbParm1.Visible = False
                localdisk = Me.tbnode.Text
                ddb = New dWDiskInfo
                Me.ddb.GetDrivesOnly(localdisk)
                Me.cbParm1.Visible = True
                Me.cbparm2.Visible = False
                Me.Label8.Visible = True
                Me.Label9.Visible = True
                Me.tbthresh.Visible = True
            ' Same pattern for services: a new DWServices is queried for the node in tbnode and
            ' srv_ShowData fills the sorted cbParm1. Assigning a WithEvents field unhooks the old
            ' instance's handlers and hooks the new one's.
            Case "SERVICEMONITOR"
                Me.cbParm1.Items.Clear()
                Me.cbParm1.Sorted = True

                Me.cbparm2.Items.Clear()

                Me.tbparm2.Visible = False
                Me.tbParm1.Visible = False
                Dim zname As String = Me.tbnode.Text
                srv = New DWServices

                srv.GetServices(zname, "", 0, DefaultEntry)
                Me.cbParm1.Visible = True

            ' Only clears the lists and hides the text boxes; no parameter control is shown for
            ' this service.
            Case "CONNECTIONS"
                Me.cbParm1.Items.Clear()
                Me.cbParm1.Sorted = True

                Me.cbparm2.Items.Clear()


                Me.tbparm2.Visible = False
                Me.tbParm1.Visible = False

                Dim netid As String = Me.tbnode.Text


            Case "HTTPGET"


                Me.httplabel.Text = "Web Page/Path"
                Me.httplabel.Visible = True
                Me.tbParm1.Visible = True

            ' A saved list is tied to the local machine: the node is set to MyMachineName and
            ' locked, and Button2 opens a picker whose file fills tbParm1.
            Case "SAVED LIST"
                Me.tbnode.Text = MyMachineName
                Me.tbnode.Enabled = False
                Me.Button1.Enabled = False
                Me.Button2.Visible = True
                Me.httplabel.Text = "File Name:"
                Me.httplabel.Visible = True
                Me.tbParm1.Visible = True

            ' cbParm1 is made visible before ShowProcs, whose ProcessShort events fill it from the
            ' node in tbnode.
            Case "PROCESSMONITOR"
                Me.cbParm1.Items.Clear()
                Me.cbParm1.Sorted = True

                Me.cbparm2.Items.Clear()


                Me.tbparm2.Visible = False
                Me.tbParm1.Visible = False
                Dim devn As String = Me.tbnode.Text
                proc = New dWProcess
                Me.cbParm1.Visible = True
                proc.ShowProcs(devn)
            ' Only the threshold box and one label are shown; bnOK_Click saves the value to
            ' param1.
            Case "CPU UTILIZATION"
                Me.Label8.Visible = True
                Me.tbthresh.Visible = True
        End Select
    End Sub

    Private Sub cbParm1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbParm1.SelectedIndexChanged
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

    End Sub

    Private Sub TabPage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage2.Click

    End Sub

    Private Sub TabPage3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage3.Click

    End Sub

    Private Sub cbPopUP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPopUP.CheckedChanged

    End Sub


    ''' <summary>
    ''' Puts the chosen .ini or other file path into tbParm1 as the SAVED LIST file name; a
    ''' cancelled dialog leaves it unchanged.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim d As New OpenFileDialog
        d.Filter = "Ini Files(*.ini)|*.ini|All files(*.*)|*.*"
        d.Title = "Select Saved List file"
        If d.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.tbParm1.Text = d.FileName

        End If

    End Sub

    ''' <summary>
    ''' Local action picker: opens in DefDir and copies the chosen path into tbexec, which
    ''' bnOK_Click requires when cbexec is at index 1.
    ''' </summary>
    Private Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim d As New OpenFileDialog
        d.Filter = "Executeable files(*.exe;*.cmd;*.bat)|*.exe;*.cmd;*.bat|All files(*.*)|*.*"
        d.InitialDirectory = DefDir
        If d.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.tbexec.Text = d.FileName


        End If


    End Sub
    ''' <summary>
    ''' Remote action picker. A UNC choice is split as in ShowEditingFields, so \\SRV\tools\run.cmd
    ''' gives SRV in tbadev and tools\run.cmd in tbapath. A non-UNC choice switches cbexec to local
    ''' mode, clears the remote boxes and moves the path to tbexec.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim d As New OpenFileDialog
        d.Filter = "Executeable files(*.exe;*.cmd;*.bat)|*.exe;*.cmd;*.bat|All files(*.*)|*.*"
        If d.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim s As String = d.FileName
            Dim a As Integer
            a = InStr(s, "\\")
            If a = 1 Then
                Dim p As Integer = InStr(3, s, "\")
                If p > 0 Then
                    ' tbapath is taken before s is cut down, since the next two lines reduce s to
                    ' the device name.
                    Me.tbapath.Text = Mid(s, p + 1, s.Length)
                    s = Mid(s, 1, p - 1)
                    s = Mid(s, 3, s.Length)
                    Me.tbadev.Text = s
                End If
            Else
                ' Changing SelectedIndex raises cbexec_SelectedIndexChanged, which hides the
                ' remote controls and shows tbexec.
                Me.cbexec.SelectedIndex = 1
                Me.tbadev.Text = ""
                Me.tbapath.Text = ""
                Me.tbexec.Text = s
            End If
        End If


    End Sub

    ''' <summary>
    ''' Shows the controls of one action mode and hides the rest: 0 none, 1 tbexec with Button4, 2
    ''' tbadev and tbapath with Button5. Hidden boxes keep their text, but bnOK_Click reads only the
    ''' boxes of the selected mode.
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
        End Select
    End Sub

    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click

    End Sub

End Class
