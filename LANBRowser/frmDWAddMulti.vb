Imports System.Net.Sockets
Imports System.Text
Imports System.Threading


Friend Class frmDWAddMulti
    Inherits System.Windows.Forms.Form

    Private Shared ListenerPort As Integer = 8080
    Private Shared SenderPort As Integer = 8080
    'Define a TcpClient.  Note that TCPClient 
    'resides in the System.Net.Sockets namespace    
    Private Shared m_Client As TcpClient
    Private Shared LocalPort As Integer
    Private Shared RemotePort As Integer
    Private Shared MyLB As ListBox
    Private Shared MyLV As ListView, myEv As ListView, MyAl As ListView
    Private Shared lb3 As Label
    Private Shared MyForm As Form
    Private Shared MyTB2 As TextBox
    Private Shared myCount As Label
    Private Shared mycap As Label
    Private Shared m_szHostName As String
    Private Shared m_LocalHost As System.Net.IPHostEntry
    Private Shared m_Done As Boolean = False
    Private Shared m_RemoteEP As System.Net.IPEndPoint
    ''' <summary>
    ''' Shared stop flag read by SendTCP's wait loop: while it is True, SendTCP stops waiting for
    ''' the service's first reply bytes.
    ''' </summary>
    Private Shared Ending As Boolean = False
    Private InTimer As Boolean = False
    Private DWDevs() As String
    ''' <summary>
    ''' Response dialog created anew on each OK click before any entry is sent; SendTCP appends each
    ''' reply line to its TextBox1, so it must exist before SendTCP runs.
    ''' </summary>
    Private WithEvents dbresp As frmResponse

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' WithEvents helpers: assigning a new instance in cbServ_SelectedIndexChanged connects its
    ''' events to the handlers below, and those handlers add the returned drive, service or process
    ''' names to cbParm1.
    ''' </summary>
    Private WithEvents ddb As dWDiskInfo
  Private WithEvents srv As DWServices
  Private WithEvents proc As dWProcess

    ''' <summary>
    ''' Each drive reported by dWDiskInfo after GetDrivesOnly becomes one choice in cbParm1 for
    ''' DISKMONITOR.
    ''' </summary>
    Private Sub ddb_ShowDrives(ByVal Drivename As String) Handles ddb.ShowDrives
        cbParm1.Items.Add(Drivename)
    End Sub

  ''' <summary>
  ''' Load sets Enter and Esc to OK and Cancel, fills the device list and service names, then lays
  ''' out the form for adding or editing depending on DWMod.editing.
  ''' </summary>
  Private Sub frmEntryAdd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim strx As String
    Me.AcceptButton = bnOK
    Me.CancelButton = bnCancel
    ' Every device in DWMod.DWDevices becomes one ListBox1 item, and bnOK_Click sends one entry
    ' per item.
    For Each strx In DWMod.DWDevices
      ListBox1.Items.Add(strx)
    Next
    Button3.Visible = False
    tbParm1.Visible = False
    cbParm1.Visible = False
    cbparm2.Visible = False
    cbparm2.Items.Add("cbparm2")
    tbparm2.Visible = False
    cbServ.Items.Clear()
    cbServ.Items.Add("CPU UTILIZATION")
    cbServ.Items.Add("CONNECTIONS")
    cbServ.Items.Add("CUSTOM ENTRY")
    cbServ.Items.Add("DISKMONITOR")
    cbServ.Items.Add("EVENTLOGS")
    cbServ.Items.Add("EVENT ID")
    cbServ.Items.Add("EVENT SOURCE")
    cbServ.Items.Add("FILE MODIFIED")
    cbServ.Items.Add("HTTPGET")
    cbServ.Items.Add("LOGGED ON LOCALLY")
    cbServ.Items.Add("OPEN FILES")
    cbServ.Items.Add("PING")
    cbServ.Items.Add("PORTSCANTCP")
    cbServ.Items.Add("PROCESSMONITOR")
    cbServ.Items.Add("SAVED LIST")
    cbServ.Items.Add("SERVICEMONITOR")
    ' In add mode the service comes from DEVWatch_Default_Parms and cbServ is disabled, so the
    ' user can't switch to another service; only the parameters can be filled in.
    If DWMod.editing = False Then
      Text = "Add Entry"
      ShowEmptyFields()
      ' The layout is reset here before cbServ.Text is set, and the PROCESSMONITOR,
      ' SERVICEMONITOR, HTTPGET and FILE MODIFIED cases below run cbServ_SelectedIndexChanged
      ' again, so their controls match the default service.
      cbServ_SelectedIndexChanged(Nothing, Nothing)
      cbServ.Text = DEVWatch_Default_Parms.service
      cbServ.Enabled = False
      Select Case DEVWatch_Default_Parms.service
        Case "PING"

        Case "DISK INFORMATION", "DISKMONITOR"

          ' The default drive is added as the only choice and locked, and the threshold starts at
          ' 90; CPU UTILIZATION gets a starting threshold of 50 instead.
          cbParm1.Items.Add(DEVWatch_Default_Parms.parm1)
          cbParm1.Text = DEVWatch_Default_Parms.parm1
          tbthresh.Text = "90"
          cbParm1.Enabled = False
        Case "CPU UTILIZATION"
          tbthresh.Text = "50"
        Case "CONNECTIONS"
        Case "EVENTLOGS"
          cbParm1.Text = DEVWatch_Default_Parms.parm1
          cbparm2.Text = DEVWatch_Default_Parms.parm2
        Case "HTTPGET"
          cbServ_SelectedIndexChanged(Nothing, Nothing)
          tbParm1.Text = DEVWatch_Default_Parms.parm1
        Case "PROCESSMONITOR"
          cbServ_SelectedIndexChanged(Nothing, Nothing)
          cbParm1.Visible = False
        Case "SERVICEMONITOR"
          cbServ_SelectedIndexChanged(Nothing, Nothing)
          cbParm1.Visible = False
        Case "FILE MODIFIED"
          cbServ_SelectedIndexChanged(Nothing, Nothing)
          tbParm1.Enabled = False
      End Select

    Else
      Text = "Modify Entry"
      ShowEditingFields()
    End If

  End Sub
  ''' <summary>
  ''' Copies EditEntry into the controls: first hides every parameter control, then shows only those
  ''' the entry's service uses, so leftovers from an earlier layout don't appear.
  ''' </summary>
  Private Sub ShowEditingFields()
    tbnode.Text = EditEntry.node
    cbServ.Text = EditEntry.service
    cbParm1.Visible = False
    cbparm2.Visible = False
    tbparm2.Visible = False
    tbParm1.Visible = False
    tbparm2.Visible = False
    Label6.Visible = False
    Label7.Visible = False
    pingttl.Visible = False
    pingtout.Visible = False
    Label8.Visible = False
    Label9.Visible = False
    tbthresh.Visible = False
    ev1.Visible = False
    evt.Visible = False
    EvID.Visible = False

    ' The param fields are read back in the same places bnOK_Click writes them, e.g. PING keeps
    ' TTL in param1 and timeout in param2, and EVENT ID keeps the log, the type and the ID in
    ' param1, param2 and param3.
    Select Case EditEntry.service
      Case "PING"
        Label6.Visible = True
        Label7.Visible = True
        pingttl.Text = EditEntry.param1
        pingtout.Text = EditEntry.param2
        pingttl.Visible = True
        pingtout.Visible = True
      Case "OPEN FILES"

      Case "EVENTLOGS"
        cbParm1.Items.Clear()
        cbParm1.Items.Add("System")
        cbParm1.Items.Add("Security")
        cbParm1.Items.Add("Application")
        cbParm1.Items.Add("DNS Server")
        cbParm1.Items.Add("Directory Services")
        cbParm1.Items.Add("File Replication Service")
        cbparm2.Items.Clear()
        cbparm2.Items.Add("Informational")
        cbparm2.Items.Add("Warning")
        cbparm2.Items.Add("Error")
        cbparm2.Items.Add("Audit Success")
        cbparm2.Items.Add("Audit Failure")
        cbparm2.Visible = True

        cbparm2.Text = EditEntry.param2
        cbParm1.Text = EditEntry.param1
        cbParm1.Visible = True
        ev1.Visible = True
        evt.Visible = True
      Case "EVENT ID"
        cbParm1.Items.Clear()
        cbparm2.Items.Clear()
        cbParm1.Items.Clear()
        cbParm1.Items.Add("System")
        cbParm1.Items.Add("Security")
        cbParm1.Items.Add("Application")
        cbParm1.Items.Add("DNS Server")
        cbParm1.Items.Add("Directory Services")
        cbParm1.Items.Add("File Replication Service")
        cbparm2.Items.Clear()
        cbparm2.Items.Add("Informational")
        cbparm2.Items.Add("Warning")
        cbparm2.Items.Add("Error")
        cbparm2.Items.Add("Audit Success")
        cbparm2.Items.Add("Audit Failure")
        cbparm2.Visible = True

        cbparm2.Text = EditEntry.param2
        cbParm1.Text = EditEntry.param1
        cbParm1.Visible = True
        tbparm2.Text = EditEntry.param3
        tbparm2.Visible = True
        ev1.Visible = True
        evt.Visible = True
        EvID.Visible = True

      Case "FILE MODIFIED"
          httplabel.Text = "Path to file(ie..C$\myfile.log"
          httplabel.Visible = True
          tbParm1.Text = EditEntry.param1
          tbParm1.Visible = True
      Case "PORTSCANTCP"
        httplabel.Text = "Port Number"
          httplabel.Visible = True
          tbParm1.Text = EditEntry.param1
          tbParm1.Visible = True
      Case "HTTPGET"
        httplabel.Text = "Web Page/Path"
          httplabel.Visible = True
          tbParm1.Text = EditEntry.param1
          tbParm1.Visible = True
      Case "SAVED LIST"
          httplabel.Text = "File Name:"
          httplabel.Visible = True
          tbParm1.Text = EditEntry.param1
          tbParm1.Visible = True
      Case "PROCESSMONITOR"
        cbParm1.Visible = True

        cbParm1.DropDownStyle = ComboBoxStyle.DropDown
      ' DISKMONITOR keeps the drive in param1, so its threshold is read from param2; CPU
      ' UTILIZATION below keeps its threshold in param1.
      Case "DISKMONITOR"
          Label8.Visible = True
          Label9.Visible = True
          tbthresh.Visible = True
          tbthresh.Text = EditEntry.param2



      Case "CPU UTILIZATION"
        Label8.Visible = True
        Label9.Visible = True
        tbthresh.Visible = True
        tbthresh.Text = EditEntry.param1


    End Select
    ' Times are stored as six characters HHMMSS, so "083000" splits into "08", "30" and "00"; a
    ' shorter string gives empty or partial boxes.
    h1.Text = Mid(EditEntry.starttime, 1, 2)
    m1.Text = Mid(EditEntry.starttime, 3, 2)
    s1.Text = Mid(EditEntry.starttime, 5, 2)

    h2.Text = Mid(EditEntry.endtime, 1, 2)
    m2.Text = Mid(EditEntry.endtime, 3, 2)
    s2.Text = Mid(EditEntry.endtime, 5, 2)

    h3.Text = Mid(EditEntry.interval, 1, 2)
    m3.Text = Mid(EditEntry.interval, 3, 2)
    s3.Text = Mid(EditEntry.interval, 5, 2)
    Dim datesuse() As String = {"SUN", "MON", "TUE", "WED", "THU", "FRI", "SAT"}
    Dim dx As Integer

    cbsun.Checked = False
    cbmon.Checked = False
    cbtue.Checked = False
    cbwed.Checked = False
    cbthu.Checked = False
    cbfri.Checked = False
    cbsat.Checked = False
    ' Each day box is checked when its three-letter code appears anywhere in DaysOfWeek, e.g.
    ' "MONWEDFRI" checks Monday, Wednesday and Friday.
    If datesuse Is Nothing = False Or datesuse.Length > 0 Then
      For dx = 0 To datesuse.Length - 1
        If InStr(EditEntry.DaysOfWeek.ToUpper, datesuse(dx).ToUpper) Then
          Select Case dx
            Case 0
              cbsun.Checked = True
            Case 1
              cbmon.Checked = True
            Case 2
              cbtue.Checked = True
            Case 3
              cbwed.Checked = True
            Case 4
              cbthu.Checked = True
            Case 5
              cbfri.Checked = True
            Case 6
              cbsat.Checked = True
          End Select
        End If
      Next
    End If
    cbActive.Checked = EditEntry.Isactive
    'Check if Send to a workstation
    If EditEntry.SendMsgTo.Length() > 1 Then
      cbSend.Checked = True
      tbWorktoSend.Text = EditEntry.SendMsgTo
    Else
      cbSend.Checked = False
      tbWorktoSend.Text = ""
    End If
    If EditEntry.popup = True Then
      cbPopUP.Checked = True
    Else
      cbPopUP.Checked = False
    End If
    If EditEntry.mailuser.Length > 1 Then
      cbEmail.Checked = True
      tbEmailtoSend.Text = EditEntry.mailuser
    Else
      cbEmail.Checked = False
      tbEmailtoSend.Text = ""
    End If

  End Sub

  ''' <summary>
  ''' Clears every field of the shared EditEntry and resets the controls to add-mode defaults: no
  ''' parameters shown, all day boxes checked, active, midnight start and end.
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

    cbParm1.Visible = False
    cbparm2.Visible = False
    tbparm2.Visible = False
    tbParm1.Visible = False
    tbparm2.Visible = False
    Label6.Visible = False
    Label7.Visible = False
    pingttl.Visible = False
    pingtout.Visible = False
    Label8.Visible = False
    Label9.Visible = False
    tbthresh.Visible = False
    ev1.Visible = False
    evt.Visible = False
    EvID.Visible = False
    h1.Text = "00"
    m1.Text = "00"
    s1.Text = "00"
    h2.Text = "00"
    m2.Text = "00"
    s2.Text = "00"
    ' The default interval is 00:05:00, which bnOK_Click packs as "000500".
    h3.Text = "00"
    m3.Text = "05"
    s3.Text = "00"
    cbsun.Checked = True
    cbmon.Checked = True
    cbtue.Checked = True
    cbwed.Checked = True
    cbthu.Checked = True
    cbfri.Checked = True
    cbsat.Checked = True
    cbActive.Checked = True

  End Sub

  ''' <summary>
  ''' A parameter passes only when it is not Nothing and has a nonzero length; a string of spaces
  ''' still passes.
  ''' </summary>
  Private Function checkParms(ByVal Obj As Object) As Boolean
    If Obj Is Nothing Then Return False
    If Len(Obj) = 0 Then
      Return False
    End If
    Return True
  End Function
  ''' <summary>
  ''' Every failed check shows a message and returns before DialogResult is set, so the dialog stays
  ''' open with the user's input intact.
  ''' </summary>
  Private Sub bnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOK.Click
    Dim xstart As String
    Dim xend As String
    Dim xinterval As String
    ' Each box holds two digits after its LostFocus handler, so 8:30:00 becomes "083000", the
    ' layout ShowEditingFields splits back apart.
    xstart = h1.Text + m1.Text + s1.Text
    xend = h2.Text + m2.Text + s2.Text
    xinterval = h3.Text + m3.Text + s3.Text
    Dim dev As DWMod.DWEntries
    dev.node = tbnode.Text
    dev.service = cbServ.Text
    ' The service name is matched in upper case, and each case copies only the controls that
    ' service uses into param1 to param3.
    Select Case dev.service.ToUpper

      Case "PING"
        dev.param1 = pingttl.Text
        dev.param2 = pingtout.Text
        If checkParms(pingtout.Text) = False Or checkParms(pingttl.Text) = False Then
          MsgBox("Please enter all required fields")
          Return
        End If

      Case "OPEN FILES"
        dev.param1 = String.Empty
        dev.param2 = String.Empty

      Case "DISKMONITOR"
        dev.param1 = cbParm1.Text
        dev.param2 = tbthresh.Text
        If checkParms(cbParm1.Text) = False Or checkParms(tbthresh.Text) = False Then
          MsgBox("Please enter all required fields")
          Return
        End If
      Case "CPU UTILIZATION"
        dev.param1 = tbthresh.Text
        If checkParms(tbthresh.Text) = False Then
          MsgBox("Please enter all required fields")
          Return
        End If

      Case "EVENTMON", "EVENTLOGS"
        dev.param1 = cbParm1.Text
        dev.param2 = cbparm2.Text
        If checkParms(cbParm1.Text) = False Or checkParms(cbparm2.Text) = False Then
          MsgBox("Please enter all required fields")
          Return
        End If
      ' SERVICEMONITOR and PROCESSMONITOR have empty cases, so nothing is checked or set here;
      ' their param1 comes from device items of the form server/name in the send loop below.
      Case "SERVICEMONITOR"
      Case "PROCESSMONITOR"
      Case "SERVICEUP"
        dev.param1 = cbParm1.Text
        If checkParms(cbParm1.Text) = False Then
          MsgBox("Please enter all required fields")
          Return
        End If
      Case "SERVICEDOWN"
        dev.param1 = cbParm1.Text
        If checkParms(cbParm1.Text) = False Then
          MsgBox("Please enter all required fields")
          Return
        End If
      Case "EVENT ID"
        dev.param1 = cbParm1.Text
        dev.param2 = cbparm2.Text
        dev.param3 = tbparm2.Text
        If checkParms(cbParm1.Text) = False Or checkParms(cbparm2.Text) = False Or checkParms(tbparm2.Text) = False Then
          MsgBox("Please enter all required fields")
          Return
        End If
      ' FILE MODIFIED also has an empty case, so tbParm1 is neither checked nor copied;
      ' PORTSCANTCP alone uses the check that follows.
      Case "FILE MODIFIED"
      Case "PORTSCANTCP"
        If checkParms(tbParm1.Text) = False Then
          MsgBox("Please enter all required fields")
          Return
        Else
          dev.param1 = tbParm1.Text
        End If

      Case "HTTPGET"
        If checkParms(tbParm1.Text) = False Then
          MsgBox("Please enter all required fields")
          Return
        Else
          dev.param1 = tbParm1.Text
        End If
      Case "SAVED LIST"
        dev.param1 = tbParm1.Text
        dev.node = tbnode.Text
        If checkParms(tbParm1.Text) = False Then
          MsgBox("Please enter all required fields")
          Return
        End If

    End Select
    ' param4 records the local time the entry was saved, formatted by the current culture.
    dev.starttime = xstart
    dev.endtime = xend
    dev.interval = xinterval
    dev.param4 = Now().ToString

    ' Checked days are joined without separators in Sunday-to-Saturday order, e.g. Sunday and
    ' Wednesday give "SUNWED"; no boxes checked gives an empty string.
    Dim thisDays As String
    thisDays = ""
    If cbsun.Checked Then
      thisDays = "SUN"
    End If
    If cbmon.Checked Then
      thisDays = thisDays + "MON"
    End If
    If cbtue.Checked Then
      thisDays = thisDays + "TUE"
    End If
    If cbwed.Checked Then
      thisDays = thisDays + "WED"
    End If
    If cbthu.Checked Then
      thisDays = thisDays + "THU"
    End If
    If cbfri.Checked Then
      thisDays = thisDays + "FRI"
    End If
    If cbsat.Checked Then
      thisDays = thisDays + "SAT"
    End If
    dev.DaysOfWeek = thisDays

    ' Message and mail targets are required only when their box is checked; unchecked, the field
    ' is stored as an empty string.
    If cbSend.Checked Then
      If tbWorktoSend.Text.Length = 0 Then
        MsgBox("Please supply a workstation name to send the message to ")
        Return
      Else
        dev.SendMsgTo = tbWorktoSend.Text
      End If
    Else
      dev.SendMsgTo = ""
    End If
    If cbPopUP.Checked = True Then

      dev.popup = True
    Else
      dev.popup = False

    End If
    If cbEmail.Checked = True Then
      If tbEmailtoSend.Text.Length = 0 Then
        MsgBox("Please supply one or more email addresses to send the message to ")
        Return
      Else
        dev.mailuser = tbEmailtoSend.Text
      End If
    Else
      dev.mailuser = ""
    End If
    dev.action = ""
    dev.Isactive = cbActive.Checked
    ' The finished entry goes to EditEntry when editing and to NewEntry otherwise, before anything
    ' is sent.
    If editing = True Then
      EditEntry = dev
    Else
      NewEntry = dev
    End If
    ' Only when DWMod.CheckIfRunning reports True is the entry sent; otherwise the dialog closes
    ' after storing it.
    If DWMod.CheckIfRunning = True Then
      Dim mydeventry As DWEntries
      Dim Idx As Integer
      Dim work As String
      Dim Work1 As String
      Dim idx1 As Integer
      Dim work2 As String
      Dim Idx2 As Integer
      mydeventry = dev
      ' The response dialog must be created before the first SendInEntry call, because SendTCP
      ' writes replies into it.
      dbresp = New frmResponse
      Dim lstitem As String
      ' One ADDENTRY message is sent per ListBox1 item, each with node set to that item.
      For Each lstitem In ListBox1.Items
        mydeventry = dev
        mydeventry.node = lstitem
        Select Case mydeventry.service.ToUpper
          Case "PROCESSMONITOR" 'include server in parm1
            work = lstitem
            ' An item such as "SRV01/notepad.exe" gives Idx = 6, so node becomes "SRV01" and
            ' param1 "notepad.exe"; an item without "/" keeps the whole text as node and param1
            ' unchanged.
            Idx = InStr(work, "/") 'server/parm1
            If Idx > 0 Then
              lstitem = Mid(work, 1, Idx - 1)
              mydeventry.node = lstitem

              mydeventry.param1 = Mid(work, Idx + 1, work.Length)
            End If
          Case "SERVICEMONITOR" 'include server in parm1
            Work1 = lstitem
            idx1 = InStr(Work1, "/") 'server/parm1
            If idx1 > 0 Then
              lstitem = Mid(Work1, 1, idx1 - 1)
              mydeventry.node = lstitem

              mydeventry.param1 = Mid(Work1, idx1 + 1, Work1.Length)
            End If
          Case "FILE MODIFIED" 'include server in parm1
            work2 = lstitem
            Idx2 = InStr(work2, "/") 'server/parm1
            If Idx2 > 0 Then
              lstitem = Mid(work2, 1, Idx2 - 1)
              mydeventry.node = lstitem

              mydeventry.param1 = Mid(work2, Idx2 + 1, work2.Length)
            End If
        End Select
        SendInEntry(mydeventry)
      Next

      ' Shown modally only after all entries are sent, so it lists every reply collected during
      ' the loop.
      dbresp.ShowDialog(Me)
    End If
    ' MsgBoxResult.Ok has the same numeric value as DialogResult.OK, so setting it closes the
    ' dialog as accepted.
    DialogResult = MsgBoxResult.Ok
  End Sub
  ''' <summary>
  ''' Builds one tab-separated line in a fixed field order: ADDENTRY:, node, service, active Y/N,
  ''' param1 to param3, Description, popup Y/N, SendMsgTo, mailuser, action, interval, start, end,
  ''' days.
  ''' </summary>
  Private Sub SendInEntry(ByVal dw As DWEntries)
    Dim retmsg As String
    retmsg = "ADDENTRY:" + vbTab

    retmsg += dw.node + vbTab
    retmsg += dw.service + vbTab
    Dim IsActive As String
    If dw.Isactive = True Then
      IsActive = "Y"
    Else
      IsActive = "N"
    End If
    retmsg += IsActive + vbTab
    retmsg += dw.param1 + vbTab
    retmsg += dw.param2 + vbTab
    retmsg += dw.param3 + vbTab
    retmsg += dw.Description + vbTab
    If dw.popup = True Then
      retmsg += "Y" + vbTab
    Else
      retmsg += "N" + vbTab
    End If
    ' Empty text fields become "-" so each of these tab-separated fields carries text, e.g.
    ' "...\tN\t-\t-\t-\t000500\t...".
    If dw.SendMsgTo = "" Then
      dw.SendMsgTo = "-"
    End If
    retmsg += dw.SendMsgTo + vbTab
    If dw.mailuser = "" Then
      dw.mailuser = "-"
    End If
    retmsg += dw.mailuser + vbTab

    If dw.action = "" Then
      dw.action = "-"
    End If
    retmsg += dw.action + vbTab

    ' interval is written as a string, so "000500" goes out as HHMMSS just like starttime and
    ' endtime.
    retmsg += dw.interval.ToString() + vbTab
    retmsg += dw.starttime + vbTab
    retmsg += dw.endtime + vbTab
    retmsg += dw.DaysOfWeek
    SendTCP(retmsg)


  End Sub
  ''' <summary>
  ''' Opens a new connection to the service on this machine for each message, sends it as ASCII,
  ''' reads until the service closes the connection, then handles each ESC-separated reply.
  ''' </summary>
  Private Sub SendTCP(ByVal Message As String)
    Dim reply As String = String.Empty
    Dim client As TcpClient = Nothing
    Try
      Dim port As Integer
      port = 13000
      Dim server As [String]
      server = "127.0.0.1"
      client = New TcpClient(server, port)
      Dim data As [Byte]()
      Dim sendem As Char
      data = Encoding.ASCII.GetBytes(Message)
      Dim stream As NetworkStream = client.GetStream()
      stream.Write(data, 0, data.Length)
      ' The buffer holds 2049 bytes because the VB bound is the last index; longer replies arrive
      ' over several reads.
      data = New [Byte](2048) {}
      Dim retmsg As String
      retmsg = String.Empty

      ' DoEvents keeps the form responsive while waiting, polling every 100 ms until the first
      ' bytes arrive or Ending is True.
      While Not stream.DataAvailable And Ending = False
        Application.DoEvents()
        Thread.Sleep(100)
      End While
      ' Reading goes on until the service closes the connection, which it does once the whole
      ' reply is written, so a pause between two chunks does not cut the reply short.
      Dim bytes As Int32 = -1
      ' Starting at -1 only forces the first pass; the loop ends when Read returns 0 or a read
      ' throws, which shows a message and sets bytes to 0.
      While bytes <> 0
        Try
          ' Read the first batch of the TcpServer response bytes.
          bytes = stream.Read(data, 0, data.Length)
          retmsg = Encoding.ASCII.GetString(data, 0, bytes)
          reply += retmsg
          Thread.Sleep(50)
        Catch ex As Exception
          MsgBox("Exception during receive " + ex.Message)
          bytes = 0
        End Try
      End While

      ' Close everything.
      sendem = Chr(27)
      ' Replies are separated by ESC (Chr(27)), so "OK A<ESC>OK B<ESC>" yields "OK A" and "OK B";
      ' text after the last ESC is handled as a final reply.
      While reply.Length > 0
        Dim idd As Integer
        Dim onereply As String
        ' InStr is 1-based, so idd - 1 characters are the reply and the rest starts at idd + 1; a
        ' separator in the last position empties reply and ends the loop.
        idd = InStr(reply, CStr(sendem))
        If idd > 0 Then
          onereply = Mid(reply, 1, idd - 1)
          If idd = reply.Length Then
            reply = String.Empty
          Else
            reply = Mid(reply, idd + 1, reply.Length)
          End If
        Else
          onereply = reply
          reply = String.Empty
        End If
        ' Replies starting with these four prefixes are passed over; only the rest are shown,
        ' logged and written to the caption.
        If InStr(onereply.ToUpper, "REQUESTENTRIES:") = 1 Then
          'dont do anything, its coming from LCM

        ElseIf InStr(onereply.ToUpper, "SENDEVENTS:") = 1 Then
          'dont do anything, its coming from LCM
        ElseIf InStr(onereply.ToUpper, "GETENTRYSTATUS:") = 1 Then
          'dont do anything, its coming from LCM
        ElseIf InStr(onereply.ToUpper, "SENDALARMS:") = 1 Then
          'dont do anything, its coming from LCM
        Else
          ' Each shown reply adds a line to the response dialog, and the form caption ends up
          ' showing the last one.
          dbresp.TextBox1.Text = dbresp.TextBox1.Text + onereply + vbCrLf
          ZAddtolog(String.Format("DWADDM002A: {0}", onereply))
          Me.Text = onereply

        End If
        onereply = String.Empty
        Application.DoEvents()
      End While

      client.Close()
      reply = String.Empty
      ZAddtolog("DWADDM001C:Closed")
    Catch e As ArgumentNullException

      ' Only these three exception types are caught and logged; any other exception leaves SendTCP
      ' once Finally has closed the client.
      ZAddtolog(String.Format("DWADDM003E1:ArgumentNullException: {0}", e.Message))

    Catch e As SocketException

      ZAddtolog(String.Format("DWADDM003E2:ArgumentNullException: {0}", e.Message))

    Catch e As IO.IOException

      ZAddtolog(String.Format("DWADDM003E3:IOException: {0}", e.Message))

    Finally
      ' Closes the client on both the normal and the failing path; the normal path has already
      ' closed it once.
      If client IsNot Nothing Then
        client.Close()
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Pads the box to two digits, so "" becomes "00" and "5" becomes "05"; longer text is left as it
  ''' is, and every time box below does the same.
  ''' </summary>
  Private Sub h1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles h1.LostFocus
    Select Case h1.Text.Length
      Case 0
        h1.Text = "00"
      Case 1
        h1.Text = "0" & h1.Text
    End Select
    Dim xd As Integer
  End Sub

  Private Sub h2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles h2.LostFocus
    Select Case h2.Text.Length
      Case 0
        h2.Text = "00"
      Case 1
        h2.Text = "0" & h2.Text
    End Select
    Dim xd As Integer
  End Sub

  Private Sub h3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles h3.LostFocus
    Select Case h3.Text.Length
      Case 0
        h3.Text = "00"
      Case 1
        h3.Text = "0" & h3.Text
    End Select
    Dim xd As Integer
  End Sub

  Private Sub s1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles s1.LostFocus
    Select Case s1.Text.Length
      Case 0
        s1.Text = "00"
      Case 1
        s1.Text = "0" & s1.Text
    End Select
    Dim xd As Integer
  End Sub

  Private Sub s2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles s2.LostFocus
    Select Case s2.Text.Length
      Case 0
        s2.Text = "00"
      Case 1
        s2.Text = "0" & s2.Text
    End Select
    Dim xd As Integer
  End Sub

  Private Sub s3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles s3.LostFocus
    Select Case s3.Text.Length
      Case 0
        s3.Text = "00"
      Case 1
        s3.Text = "0" & s3.Text
    End Select
    Dim xd As Integer
  End Sub

  Private Sub m1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles m1.LostFocus
    Select Case m1.Text.Length
      Case 0
        m1.Text = "00"
      Case 1
        m1.Text = "0" & m1.Text
    End Select
    Dim xd As Integer
  End Sub

  Private Sub m2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles m2.LostFocus
    Select Case m2.Text.Length
      Case 1
        m2.Text = "0" & m2.Text
      Case 0
        m2.Text = "00"
    End Select
    Dim xd As Integer
  End Sub

  Private Sub m3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles m3.LostFocus
    Select Case m3.Text.Length
      Case 1
        m3.Text = "0" & m3.Text
      Case 0
        m3.Text = "00"
    End Select
    Dim xd As Integer
  End Sub

  Private Sub bnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnCancel.Click
    ' Cancel closes the dialog without touching EditEntry or NewEntry and without sending
    ' anything.
    DialogResult = MsgBoxResult.Cancel
  End Sub

  Private Sub TabPage1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage1.Click

  End Sub

  Private Sub frmEntryAdd_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

  End Sub
  Private Sub srv_ShowData(ByVal Devname As String, ByVal Servname As String, ByVal Status As String, ByVal Startup As String, ByVal Account As String, ByVal Tasknum As Integer, ByVal dw As DWEntries) Handles srv.ShowData
    cbParm1.Items.Add(Servname)
  End Sub
  Private Sub proc_ProcessShort(ByVal Devn As String, ByVal Procname As String, ByVal dw As DWEntries) Handles proc.ProcessShort
    cbParm1.Items.Add(Procname)
  End Sub
  ''' <summary>
  ''' Rebuilds the parameter area for the chosen service: hides every parameter control, restores
  ''' the node box and Button1, then shows and fills only what the service needs.
  ''' </summary>
  Private Sub cbServ_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbServ.SelectedIndexChanged
    Dim xdev As String
    Dim xservname As String
    Dim dwentry As DWMod.DWEntries
    Dim Devn As String
    cbParm1.Visible = False
    cbparm2.Visible = False
    tbparm2.Visible = False
    tbParm1.Visible = False
    cbParm1.Visible = False
    cbparm2.Visible = False
    httplabel.Visible = False
    tbparm2.Visible = False
    tbParm1.Visible = False
    Label6.Visible = False
    Label7.Visible = False
    pingttl.Visible = False
    pingtout.Visible = False
    Label8.Visible = False
    Label9.Visible = False
    tbthresh.Visible = False
    ev1.Visible = False
    evt.Visible = False
    EvID.Visible = False
    tbnode.Visible = True
    tbnode.Enabled = True
    Button1.Enabled = True
    Button1.Visible = True
    Button2.Visible = False
    Select Case cbServ.Text.ToUpper
      Case "PING"
        Label6.Visible = True
        Label7.Visible = True
            pingttl.Text = CStr(Default_ttl)
            pingtout.Text = CStr(Default_tout)
            pingttl.Visible = True
            pingtout.Visible = True
      Case "PORTSCANTCP"
        httplabel.Text = "Port Number"
        httplabel.Visible = True
          tbParm1.Visible = True
          Case "FILE MODIFIED"
              Button3.Visible = True
              httplabel.Text = "Path to File"
              httplabel.Visible = True
              tbParm1.Visible = True
      Case "EVENTLOGS"
        cbParm1.Items.Clear()
        cbparm2.Items.Clear()
        cbParm1.Items.Clear()
        cbParm1.Items.Add("System")
        cbParm1.Items.Add("Security")
        cbParm1.Items.Add("Application")
        cbParm1.Items.Add("DNS Server")
        cbParm1.Items.Add("Directory Services")
        cbParm1.Items.Add("File Replication Service")
        cbparm2.Items.Clear()
        cbparm2.Items.Add("Informational")
        cbparm2.Items.Add("Warning")
        cbparm2.Items.Add("Error")
        cbparm2.Items.Add("Audit Success")
        cbparm2.Items.Add("Audit Failure")
        ' EVENTLOGS preselects the first item of each list ("System" and "Informational"); EVENT
        ' ID below fills the same lists but leaves the text unset.
        cbparm2.Text = cbparm2.Items.Item(0)
        cbParm1.Text = cbParm1.Items.Item(0)

        cbparm2.Visible = True
        cbParm1.Visible = True
        ev1.Visible = True
        evt.Visible = True
      Case "EVENT ID"
        cbParm1.Items.Clear()
        cbparm2.Items.Clear()
        cbParm1.Items.Clear()
        cbParm1.Items.Add("System")
        cbParm1.Items.Add("Security")
        cbParm1.Items.Add("Application")
        cbParm1.Items.Add("DNS Server")
        cbParm1.Items.Add("Directory Services")
        cbParm1.Items.Add("File Replication Service")
        cbparm2.Items.Clear()
        cbparm2.Items.Add("Informational")
        cbparm2.Items.Add("Warning")
        cbparm2.Items.Add("Error")
        cbparm2.Items.Add("Audit Success")
        cbparm2.Items.Add("Audit Failure")
        cbparm2.Visible = True
        cbParm1.Visible = True

        tbparm2.Visible = True
        ev1.Visible = True
        evt.Visible = True
        EvID.Visible = True
      Case "DISKMONITOR"
        cbParm1.Items.Clear()
        cbparm2.Items.Clear()
        tbparm2.Visible = False
        tbParm1.Visible = False
        xdev = tbnode.Text
        ' Drives are read for the node currently in tbnode; each name arrives through
        ' ddb_ShowDrives, so cbParm1 is cleared first to keep one device's drives.
        ddb = New dWDiskInfo
        ddb.GetDrivesOnly(xdev)
        cbParm1.Visible = True
        cbparm2.Visible = False
        Label8.Visible = True
        Label9.Visible = True
        tbthresh.Visible = True

      Case "SERVICEMONITOR"
        cbParm1.Items.Clear()
        cbParm1.Sorted = True
        cbparm2.Items.Clear()
        tbparm2.Visible = False
        tbParm1.Visible = False
        xservname = tbnode.Text
        ' Service names for the node in tbnode arrive through srv_ShowData into the sorted
        ' cbParm1.
        srv = New DWServices
        srv.GetServices(xservname, "", 0, dwentry)
        cbParm1.Visible = True
      Case "CONNECTIONS"
        cbParm1.Items.Clear()
        cbParm1.Sorted = True
        cbparm2.Items.Clear()
        tbparm2.Visible = False
        tbParm1.Visible = False
        Devn = tbnode.Text
      Case "HTTPGET"
        httplabel.Text = "Web Page/Path"
        httplabel.Visible = True
        tbParm1.Visible = True
      Case "SAVED LIST"
        ' SAVED LIST always targets this machine: the node box and Button1 are disabled, and
        ' Button2 is shown to browse for the list file.
        tbnode.Text = MyMachineName
        tbnode.Enabled = False
            Button1.Enabled = False
            Button2.Visible = True
            httplabel.Text = "File Name:"
        httplabel.Visible = True
        tbParm1.Visible = True
      Case "PROCESSMONITOR"
        cbParm1.Items.Clear()
        cbParm1.Sorted = True
        cbparm2.Items.Clear()
        tbparm2.Visible = False
        tbParm1.Visible = False
        xdev = tbnode.Text
        ' Process names for the node in tbnode arrive through proc_ProcessShort; cbParm1 is shown
        ' before the query and sorted as names are added.
        proc = New dWProcess

        cbParm1.Visible = True
        proc.ShowProcs(xdev)
      Case "CPU UTILIZATION"
        Label8.Visible = True
        tbthresh.Visible = True
    End Select
  End Sub

  Private Sub cbParm1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbParm1.SelectedIndexChanged

  End Sub

  Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

  End Sub

  Private Sub TabPage2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage2.Click

  End Sub

  Private Sub TabPage3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage3.Click

  End Sub

  Private Sub cbPopUP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPopUP.CheckedChanged

  End Sub

  Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    'dialog open 
        Dim dlg As New OpenFileDialog
        ' The chosen path becomes param1 of a SAVED LIST entry when OK is clicked.
        dlg.Filter = "Ini Files(*.ini)|*.ini|All files(*.*)|*.*"
    dlg.Title = "Select Saved List file"
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            tbParm1.Text = dlg.FileName
        End If

  End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' With nothing selected the array has no elements, so both loops do nothing.
        Dim removeArray(ListBox1.SelectedItems.Count - 1) As Integer

        ' Place the selected indexes (one for each item) in removeArray(). 
        Dim i As Integer = ListBox1.SelectedItems.Count - 1
        For Each index As Integer In ListBox1.SelectedIndices
            ' SelectedIndices counts up, so filling from the end stores the indexes in descending
            ' order, e.g. 1, 3, 4 become {4, 3, 1}; removing the highest first keeps the lower
            ' indexes valid.
            removeArray(i) = index
            i -= 1
        Next

        ' Loop through the array, removing the items selected in ListBox1 
        ' using the array of indexes.
        Dim entry As Integer
        For entry = 0 To removeArray.Length - 1
            ListBox1.Items.RemoveAt(removeArray(entry))
        Next entry

    End Sub
End Class
