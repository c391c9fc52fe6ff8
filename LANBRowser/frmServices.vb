''' <summary>
''' Lists the services of one machine, named by ServiceDevName, in ListView1 and lets the user
''' start, stop, restart, pause, continue, inspect, install and delete them. RefreshServices fills
''' the rows from the WinNT directory provider and from the ServiceController status. Each action
''' re-queries ServiceController.GetServices and finds its target by the selected row's display
''' name. It then writes the new state back through UpdateServiceStatus or UpdateStatus and through
''' SetServiceButtons. A stop or start of a service with dependency links goes through
''' WithWaitDialog, which clears the shared Done and Cancelled flags before running
''' StopDependentservices or StartDependentservices; their polling loops end when the service
''' reaches its target state or when a db event sets Done. Plain starts, stops, pauses and continues
''' poll with a fixed retry count instead.
''' </summary>
Public Class frmServices
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Copied once in the constructor from ServiceDeviceName. Every GetServices call, the WinNT
	''' path and the install and delete calls use this copy, so changing the shared name later does
	''' not retarget a form that is already open.
	''' </summary>
	Dim ServiceDevName As String	'The Device whose services we are displaying	
	''' <summary>
	''' Replaced with a new swClass on each WithWaitDialog call; because the field is WithEvents,
	''' the assignment moves the Stuff2 and Stuff3 handlers below onto the new instance.
	''' </summary>
	Private WithEvents db As swClass

    ''' <summary>
    ''' Created fresh for each install in bnInstall_Click, shown with the result text appended, then
    ''' disposed.
    ''' </summary>
    Private servInstallResp As frmResponse
    ''' <summary>
    ''' Done is set by the db.Stuff2 and db.Stuff3 handlers and ends the status wait loops in
    ''' StartDependentservices and StopDependentservices.
    ''' </summary>
    Private Done As Boolean = False
    ''' <summary>
    ''' Set only by the Stuff3 handler, and cleared in WithWaitDialog together with Done.
    ''' </summary>
    Private Cancelled As Boolean = False
    ''' <summary>
    ''' Pause passed to GLobals.Sleep between status polls in the dependency start and stop loops.
    ''' Those loops have no retry limit, so how long they run depends on this value and on Done.
    ''' </summary>
    Dim SPause As Integer = 400

    ''' <summary>
    ''' Reads ServiceDeviceName at construction, so the caller must set it before creating the form.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        'Get the device name
        ServiceDevName = ServiceDeviceName
    End Sub

	''' <summary>
	''' Loading fills the list; if the device can't be reached, RefreshServices disposes the form
	''' from inside this handler.
	''' </summary>
	Private Sub frmServices_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'Populate the Listview with Services installed
        RefreshServices()
    End Sub
    ''' <summary>
    ''' Writes the status column (sub-item 1) of row Index with the same labels RefreshServices
    ''' uses; Stopped shows an empty cell. The controller's cached Status is read, so callers
    ''' Refresh it first, as ServiceButton and the pause and continue handlers do.
    ''' </summary>
    Private Sub UpdateServiceStatus(ByVal Servicename As ServiceProcess.ServiceController, ByVal Index As Integer)

        Select Case Servicename.Status
            Case ServiceProcess.ServiceControllerStatus.ContinuePending
                ListView1.Items(Index).SubItems(1).Text = "Continue Pending"

            Case ServiceProcess.ServiceControllerStatus.Paused
                ListView1.Items(Index).SubItems(1).Text = "Paused"

            Case ServiceProcess.ServiceControllerStatus.PausePending
                ListView1.Items(Index).SubItems(1).Text = "Pause Pending"

            Case ServiceProcess.ServiceControllerStatus.Running
                ListView1.Items(Index).SubItems(1).Text = "Started"

            Case ServiceProcess.ServiceControllerStatus.StartPending
                ListView1.Items(Index).SubItems(1).Text = "Start Pending"

            Case ServiceProcess.ServiceControllerStatus.Stopped
                ListView1.Items(Index).SubItems(1).Text = ""

            Case ServiceProcess.ServiceControllerStatus.StopPending
                ListView1.Items(Index).SubItems(1).Text = "Stop Pending"

        End Select

    End Sub
    ''' <summary>
    ''' Rebuilds every row. Service objects come from the ADSI WinNT provider through late binding,
    ''' and their run state is taken from the ServiceController list of the same machine, matched by
    ''' display name. The columns are display name, status, start type, account and executable path,
    ''' and the short service name is kept in Tag. Any exception shows a message and disposes the
    ''' form.
    ''' </summary>
    Private Sub RefreshServices()
        ListView1.Items.Clear()

        Dim CompMngt As Object
        Dim GetCompRsp As Object
        Dim thecomponent As ServiceProcess.ServiceController()


        Dim servstartstatus As ServiceProcess.ServiceControllerStatus

        Try
            ' GetObject with a WinNT path binds to the computer's directory object. The Filter
            ' limits enumeration to Service children, and the Class test below checks this again.
            CompMngt = GetObject("WinNT://" & ServiceDevName & ",computer")
            CompMngt.Filter = New Object() {"Service"}
            ' Fetched once before the loop and searched for each service, instead of one query per
            ' row.
            thecomponent = ServiceProcess.ServiceController.GetServices(ServiceDevName)


            For Each GetCompRsp In CompMngt
                If GetCompRsp.Class = "Service" Then
                    Dim Servicename As String = GetCompRsp.DisplayName
                    Dim svpath As String = GetCompRsp.path
                    Dim account As String = GetCompRsp.serviceaccountname
                    Dim rservicename As String = GetCompRsp.name

                    ' Nothing for this enum is 0, which no ServiceControllerStatus member has. A
                    ' service with no controller of the same display name therefore matches no
                    ' case below and gets an empty status, the same text as Stopped.
                    servstartstatus = Nothing
                    For Each c As ServiceProcess.ServiceController In thecomponent
                        ' The first controller with the same display name wins.
                        If c.DisplayName = Servicename Then
                            servstartstatus = c.Status
                            Exit For
                        End If
                    Next

                    Dim servstatus As String = String.Empty

                    Select Case servstartstatus
                        Case ServiceProcess.ServiceControllerStatus.ContinuePending
                            servstatus = "Continue Pending"

                        Case ServiceProcess.ServiceControllerStatus.Paused
                            servstatus = "Paused"

                        Case ServiceProcess.ServiceControllerStatus.PausePending
                            servstatus = "Pause Pending"

                        Case ServiceProcess.ServiceControllerStatus.Running
                            servstatus = "Started"

                        Case ServiceProcess.ServiceControllerStatus.StartPending
                            servstatus = "Start Pending"

                        Case ServiceProcess.ServiceControllerStatus.Stopped
                            servstatus = ""

                        Case ServiceProcess.ServiceControllerStatus.StopPending
                            servstatus = "Stop Pending"

                    End Select

                    ' Val turns the numeric start type into a Double. The values 2, 3 and 4 get
                    ' names; any other value, for example 0 or 1, stays in the column as its
                    ' digits.
                    Dim startup As String = GetCompRsp.starttype
                    Dim startuptype As Double = Val(startup)

                    If startuptype = 2 Then
                        startup = "Automatic"
                    ElseIf startuptype = 4 Then
                        startup = "Disabled"
                    ElseIf startuptype = 3 Then
                        startup = "Manual"
                    End If

                    Dim Row() As String

                    Row = New String() {Servicename, servstatus, startup, account, svpath}
                    Dim LVI As ListViewItem = New ListViewItem(Row)
                    ' Tag holds the short name for bnDelete_Click; the display name in column 0 is
                    ' what the other handlers match on.
                    LVI.Tag = rservicename
                    ListView1.Items.Add(LVI)
                End If
            Next

        Catch ex As Exception
            ' Dispose also closes the form, so a failed refresh called from Install or Delete
            ' closes the window too.
            MsgBox("Unable to access services for " & ServiceDevName)
            Me.Dispose()
        End Try

    End Sub
    Private Function GetStartType(ByVal Device As String, ByVal ServiceName As String) As String
        Dim retval As String


        Dim s As New ServiceProcess.ServiceController(ServiceName)
        Return retval
    End Function
    Private Function GetAccount(ByVal Device As String, ByVal ServiceName As String) As String

    End Function
    ''' <summary>
    ''' The event also fires while a selection is being cleared, when no items are selected, so only
    ''' a single selected row updates the buttons.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Try
            If ListView1.SelectedItems.Count <> 1 Then Exit Sub
            Dim SelIndex As Integer

            Dim sname As String
            SelIndex = ListView1.SelectedItems(0).Index
            sname = ListView1.SelectedItems(0).SubItems(0).Text
            ' Column 0 is the display name, which SetServiceButtons matches against the
            ' controllers.
            SetServiceButtons(sname, SelIndex)
        Catch ex As Exception
            MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Re-queries the machine. For each controller whose display name equals Servicename, it
    ''' refreshes the row's status text and sets the five action buttons from the current state and
    ''' from CanStop and CanPauseAndContinue. The loop does not stop at the first match, so with
    ''' duplicate display names the last one decides. Pending states change only the text and leave
    ''' the buttons as they were.
    ''' </summary>
    Private Sub SetServiceButtons(ByVal Servicename As String, ByVal indx As Integer)
        'Set which buttons to be used
        Dim thecomponent As ServiceProcess.ServiceController()
        Dim xComp As ServiceProcess.ServiceController
        thecomponent = ServiceProcess.ServiceController.GetServices(ServiceDevName)
        Dim canbestopped As Boolean
        Dim pauseable As Boolean
        Dim canstop As Boolean
        Dim canpause As Boolean

        For Each xComp In thecomponent
            If xComp.DisplayName = Servicename Then 'Allows for different service names with same displayname
                canstop = xComp.CanStop
                canbestopped = xComp.CanStop
                pauseable = xComp.CanPauseAndContinue
                canpause = xComp.CanPauseAndContinue
                ' Example: a Running service with CanStop true and CanPauseAndContinue false
                ' enables Stop and Restart, and disables Start, Pause and Continue.
                Select Case xComp.Status
                    Case ServiceProcess.ServiceControllerStatus.Running
                        ListView1.Items(indx).SubItems(1).Text = "Started"
                        If xComp.CanStop Then
                            bnstop.Enabled = True
                            bnRestart.Enabled = True
                            bnStart.Enabled = False
                            If xComp.CanPauseAndContinue Then
                                BnPause.Enabled = True
                                bnContinue.Enabled = False
                            Else
                                BnPause.Enabled = False
                                bnContinue.Enabled = False
                            End If
                        Else
                            bnstop.Enabled = False
                            bnRestart.Enabled = False
                            bnStart.Enabled = False
                            ' A running service that can't be stopped but can pause keeps the
                            ' Pause and Continue buttons in whatever state they last had.
                            If xComp.CanPauseAndContinue Then
                            Else
                                BnPause.Enabled = False
                                bnContinue.Enabled = False
                            End If
                        End If

                    Case ServiceProcess.ServiceControllerStatus.Stopped
                        ListView1.Items(indx).SubItems(1).Text = ""
                        bnStart.Enabled = True
                        bnRestart.Enabled = False
                        bnstop.Enabled = False
                        BnPause.Enabled = False
                        bnContinue.Enabled = False

                    Case ServiceProcess.ServiceControllerStatus.ContinuePending
                        ListView1.Items(indx).SubItems(1).Text = "Continue Pending"
                    Case ServiceProcess.ServiceControllerStatus.PausePending
                        ListView1.Items(indx).SubItems(1).Text = "Pause Pending"
                    Case ServiceProcess.ServiceControllerStatus.StartPending
                        ListView1.Items(indx).SubItems(1).Text = "Start Pending"
                    Case ServiceProcess.ServiceControllerStatus.StopPending
                        ListView1.Items(indx).SubItems(1).Text = "Stop Pending"

                    ' Paused: Start and Pause are off, Stop and Restart follow CanStop, and
                    ' Continue follows CanPauseAndContinue.
                    Case ServiceProcess.ServiceControllerStatus.Paused
                        ListView1.Items(indx).SubItems(1).Text = "Paused"
                        bnStart.Enabled = False
                        BnPause.Enabled = False
                        If xComp.CanStop Then
                            bnstop.Enabled = True
                            bnRestart.Enabled = True
                        Else
                            bnstop.Enabled = False
                            bnRestart.Enabled = False
                        End If
                        If xComp.CanPauseAndContinue Then
                            bnContinue.Enabled = True
                        Else
                            bnContinue.Enabled = False
                        End If
                End Select
            End If
        Next
    End Sub
    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click

    End Sub
    ''' <summary>
    ''' Returns True at once for a service that is already stopped. Otherwise it requests a stop and
    ''' polls every 500 ms while pumping UI messages. After 31 sleeps, about 15.5 seconds, it gives
    ''' up, and the result is whether the last refreshed status is Stopped.
    ''' </summary>
    Private Function StopServ(ByVal Serv As ServiceProcess.ServiceController) As Boolean
        'Stops the service
        Dim counter As Integer
        If Serv.Status = ServiceProcess.ServiceControllerStatus.Stopped Then Return True
        Serv.Stop()
        counter = 0
        While Not Serv.Status = ServiceProcess.ServiceControllerStatus.Stopped
            ' DoEvents keeps the form painting and accepting input during the wait, so other
            ' handlers can run inside this loop.
            Application.DoEvents()
            System.Threading.Thread.Sleep(500)
            counter = counter + 1
            If counter > 30 Then
                Exit While
            End If
            ' ServiceController caches Status until Refresh. Without this call the loop would keep
            ' seeing the old value until the counter ran out.
            Serv.Refresh()
        End While
        If Serv.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same scheme as StopServ, but for Running: True at once when already running; otherwise
    ''' start, poll every 500 ms for up to 31 sleeps, and report the final refreshed state.
    ''' </summary>
    Private Function StartServ(ByVal Serv As ServiceProcess.ServiceController) As Boolean
        'Starts the service
        Dim counter As Integer
        If Serv.Status = ServiceProcess.ServiceControllerStatus.Running Then Return True
        Serv.Start()
        counter = 0
        While Not Serv.Status = ServiceProcess.ServiceControllerStatus.Running
            Application.DoEvents()
            System.Threading.Thread.Sleep(500)
            counter = counter + 1
            If counter > 30 Then
                Exit While
            End If
            Serv.Refresh()
        End While
        If Serv.Status = ServiceProcess.ServiceControllerStatus.Running Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub WaitFor(ByVal Status As String)
    End Sub

    Private Sub db_stuff2() Handles db.Stuff2
        Done = True
    End Sub
    Private Sub db_stuff3() Handles db.Stuff3
        Done = True
        Cancelled = True
    End Sub

    ''' <summary>
    ''' Finds the row by a case-insensitive comparison of column 0 with the display name and sets
    ''' its status cell. Only the first matching row changes, and an unknown name changes nothing.
    ''' </summary>
    Private Sub UpdateStatus(ByVal Name As String, ByVal Status As String)
        Dim indx As Integer

        'Find the item
        For indx = 0 To ListView1.Items.Count - 1
            If Name.ToUpper = ListView1.Items(indx).Text.ToUpper Then
                ListView1.Items(indx).SubItems(1).Text = Status
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies DependentServices into a new array one element at a time, keeping its order. With no
    ''' dependents, svcs3 is never allocated and Nothing is returned, which ServiceButton uses as
    ''' its test for a plain stop.
    ''' </summary>
    Private Function GetDepsT(ByVal deps As ServiceProcess.ServiceController) As ServiceProcess.ServiceController()
        Dim svcs3 As ServiceProcess.ServiceController()
        Dim svcs As ServiceProcess.ServiceController()
        Dim x1 As ServiceProcess.ServiceController
        Dim count As Integer = 0
        Dim totaschecks As Integer
        Dim morestuffs As Boolean
        Dim ds1, ds2 As Integer
        Dim xxc As String = String.Empty

        svcs = deps.DependentServices
        For Each x1 In svcs
            ' ReDim Preserve grows the array by one slot each time; the first pass creates it.
            ReDim Preserve svcs3(count)
            svcs3(count) = x1
            count = count + 1
        Next x1
        morestuffs = True
        ds1 = 0
        ds2 = 0
        totaschecks = count
        Return svcs3
    End Function
    ''' <summary>
    ''' Builds the list of services this one needs running, expanding level by level through
    ''' ServicesDependedOn. Like GetDepsT, it returns Nothing when there are none. The Do loop then
    ''' runs one pass whose For range (0 To -1) is empty, so Nothing is never indexed.
    ''' </summary>
    Private Function GetDeps(ByVal deps As ServiceProcess.ServiceController) As ServiceProcess.ServiceController()
        Dim svcs3 As ServiceProcess.ServiceController()
        Dim svcs As ServiceProcess.ServiceController()
        Dim x1 As ServiceProcess.ServiceController
        Dim count As Integer = 0
        Dim totaschecks As Integer
        Dim morestuffs As Boolean
        Dim ds1, ds2 As Integer
        Dim xxc As String = String.Empty

        svcs = deps.ServicesDependedOn
        For Each x1 In svcs
            ReDim Preserve svcs3(count)
            svcs3(count) = x1
            count = count + 1
        Next x1
        morestuffs = True
        ds1 = 0
        ds2 = 0
        totaschecks = count

        ' Each pass of this loop appends the dependencies of the entries added by the previous
        ' pass, so direct dependencies come first in svcs3 and deeper ones follow. A service
        ' reached through two paths is appended once for each path. The For bounds are evaluated
        ' once on entry, and ds1 and totaschecks are moved on after it, ready for the next pass
        ' of the Do loop.
        Do While morestuffs = True
            ' Example: A needs B and C, and B needs D. The copy gives [B, C] with count 2. The
            ' first pass scans 0 to 1 and appends D, leaving ds1 = 2 and totaschecks = 3. The
            ' second pass scans D, finds nothing, and the loop ends with [B, C, D].
            morestuffs = False
            For ds2 = ds1 To totaschecks - 1
                For Each x1 In svcs3(ds2).ServicesDependedOn
                    morestuffs = True
                    ReDim Preserve svcs3(count)
                    svcs3(count) = x1
                    count = count + 1
                Next x1
            Next ds2
            ds1 = totaschecks
            totaschecks = count
        Loop

        Return svcs3

    End Function
    ''' <summary>
    ''' Starts the selected row's service after the services it needs, running through
    ''' WithWaitDialog. Dependencies are taken from the end of the GetDeps list, so the deepest come
    ''' first: for [B, C, D] the order is D, C, B, then the service itself. The first dependency
    ''' that is not Running afterwards makes the call return False. True is also returned when no
    ''' controller matches the name.
    ''' </summary>
    Private Function StartDependentservices(ByVal sname As String) As Boolean
        Dim xc1 As String = ListView1.SelectedItems(0).Text

        Dim xC As ServiceProcess.ServiceController
        Dim thecomponent As ServiceProcess.ServiceController()

        thecomponent = ServiceProcess.ServiceController.GetServices(ServiceDevName)

        For Each xC In thecomponent
            If xC.DisplayName = xc1 Then 'Get service
                'Get dependencies
                Dim dps As ServiceProcess.ServiceController()
                Dim xdps As ServiceProcess.ServiceController
                Dim inx As Integer

                dps = GetDeps(xC)

                If Not dps Is Nothing Then
                    For inx = dps.Length - 1 To 0 Step -1
                        xdps = dps(inx)
                        Try
                            db.SetdlgText("Starting " & xdps.DisplayName)
                            ' Start is requested only for a service not yet running; either way,
                            ' the loop below waits for Running.
                            If Not xdps.Status = ServiceProcess.ServiceControllerStatus.Running Then
                                xdps.Start()
                            End If
                            ' There is no retry count here: the loop ends only on Running, or once
                            ' a db event has set Done.
                            While Not xdps.Status = ServiceProcess.ServiceControllerStatus.Running
                                GLobals.Sleep(SPause)
                                Application.DoEvents()
                                If Done Then
                                    Exit While
                                End If
                                xdps.Refresh()
                            End While
                        Catch ex As Exception
                            ' The exception is reported but not returned; the status test below
                            ' still decides whether to go on.
                            MsgBox("StartDependentServices1 Error:" & ex.Message)
                        End Try

                        ' Uses the status from the last Refresh. When Done ended the wait early,
                        ' an unfinished dependency stops the whole start here.
                        If Not xdps.Status = ServiceProcess.ServiceControllerStatus.Running Then
                            Return False
                        Else
                            UpdateStatus(xdps.DisplayName, "Started")
                        End If

                    Next inx
                End If

                Try
                    db.SetdlgText("Starting " & xC.DisplayName)
                    xC.Start()
                    ' Refresh before the first test, so the loop does not read a status cached
                    ' before Start.
                    xC.Refresh()
                    While Not xC.Status = ServiceProcess.ServiceControllerStatus.Running
                        GLobals.Sleep(SPause)
                        Application.DoEvents()
                        If Done Then
                            Exit While
                        End If
                        xC.Refresh()
                    End While
                    ' CancelIT is called only when no Stuff2 or Stuff3 event has already set Done.
                    If Not Done Then
                        db.CancelIT()
                    End If

                    If Not xC.Status = ServiceProcess.ServiceControllerStatus.Running Then
                        Return False
                    Else
                        UpdateStatus(xC.DisplayName, "Started")
                    End If

                Catch ex As Exception
                    ' Any exception while starting the main service is reported and ends with
                    ' False, after the same CancelIT call.
                    db.CancelIT()
                    MsgBox("StartDependentServices2 Error:" & ex.Message)
                    Return False
                End Try
                Return True
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Stops the services that depend on the selected service, then stops the controller passed in
    ''' as sname, running through WithWaitDialog. Dependents are taken from the front of the
    ''' GetDepsT list, the reverse of the walk in StartDependentservices. A dependent that throws
    ''' makes the call return False at once. One that merely fails to reach Stopped leaves its row
    ''' unchanged, and the loop goes on.
    ''' </summary>
    Private Function StopDependentservices(ByVal sname As ServiceProcess.ServiceController) As Boolean
        Dim xc1 As String = ListView1.SelectedItems(0).Text
        Dim xC As ServiceProcess.ServiceController
        Dim thecomponent As ServiceProcess.ServiceController()

        thecomponent = ServiceProcess.ServiceController.GetServices(ServiceDevName)

        Try
            For Each xC In thecomponent
                If xC.DisplayName = xc1 Then 'Get service
                    'Get dependencies
                    Dim dps As ServiceProcess.ServiceController()
                    Dim xdps As ServiceProcess.ServiceController
                    Dim inx As Integer

                    dps = GetDepsT(xC)

                    If Not dps Is Nothing Then
                        For Each xdps In dps

                            Try
                                db.SetdlgText("Stopping " & xdps.DisplayName)
                                If Not xdps.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                                    xdps.Stop()
                                End If
                                inx = 0
                                While Not xdps.Status = ServiceProcess.ServiceControllerStatus.Stopped
                                    GLobals.Sleep(SPause)
                                    Application.DoEvents()
                                    If Done Then
                                        Exit While
                                    End If
                                    xdps.Refresh()
                                End While

                                ' Only a confirmed stop clears the row's status cell.
                                If xdps.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                                    UpdateStatus(xdps.DisplayName, "")
                                Else

                                End If
                            Catch ex As Exception
                                MsgBox("StopDependentServices1 Error:" & ex.Message)
                                If Not Done Then
                                    db.CancelIT()
                                End If
                                Return False
                            End Try
                        Next xdps
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox("StopDependentServices2 Error:" & ex.Message)
        End Try

        ' An exception here is reported and the function returns False.
        Try
            db.SetdlgText("Stopping " & sname.DisplayName)
            sname.Stop()
            ' Same open-ended wait as for the dependents: it ends on Stopped or once Done is set.
            While Not sname.Status = ServiceProcess.ServiceControllerStatus.Stopped
                GLobals.Sleep(SPause)
                Application.DoEvents()
                If Done Then
                    Exit While
                End If
                sname.Refresh()
            End While
            If Not Done Then
                db.CancelIT()
            End If
            If Not sname.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                Return False
            Else
                UpdateStatus(sname.DisplayName, "")
            End If
        Catch ex As Exception
            If Not Done Then
                db.CancelIT()
            End If
            MsgBox("StopDependentServices3 Error:" & ex.Message)
            Return False
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Stop, Start and Restart act on the selected row's service, found by DisplayName among the
    ''' controllers of ServiceDevName. A service that others depend on is stopped with them through
    ''' StopDependentservices, and one that depends on others is started after them through
    ''' StartDependentservices, each under the wait dialog; otherwise StopServ / StartServ do it.
    ''' Restart is a stop followed by a start, then, as ReportFormB's RestartDependentServices, a
    ''' start of the dependents the stop took down. The row and buttons then show the service's state.
    ''' </summary>
    Private Sub BnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BnStop.Click
        ServiceButton(True, False, "stop")
    End Sub

    Private Sub bnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnStart.Click
        ServiceButton(False, True, "start")
    End Sub

    Private Sub bnRestart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnRestart.Click
        ServiceButton(True, True, "restart")
    End Sub

    ''' <summary>
    ''' Shared body of Stop, Start and Restart. StopIt and StartIt choose the steps, and What only
    ''' words the failure messages. It acts on the first controller whose display name equals the
    ''' selected row's text. Each step runs only if the previous one succeeded, and the row and
    ''' buttons are redrawn from the refreshed controller even on failure.
    ''' </summary>
    Private Sub ServiceButton(ByVal StopIt As Boolean, ByVal StartIt As Boolean, ByVal What As String)
        Try
            If ListView1.SelectedItems.Count = 0 Then
                Exit Sub
            End If
            ' Every path after this point, in the loop, after it and in the Catch, restores the
            ' default cursor.
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Dim svName As String, SelIndex As Integer
            svName = ListView1.SelectedItems(0).Text
            SelIndex = ListView1.SelectedItems(0).Index
            'Find the services
            Dim thecomponent As ServiceProcess.ServiceController()
            Dim xComp As ServiceProcess.ServiceController

            thecomponent = ServiceProcess.ServiceController.GetServices(ServiceDevName)
            For Each xComp In thecomponent
                If xComp.DisplayName = svName Then
                    Dim ok As Boolean = True
                    If StopIt Then
                        ' GetDepsT returns Nothing when no service depends on this one, so the
                        ' timed StopServ is enough.
                        If GetDepsT(xComp) Is Nothing Then
                            ok = StopServ(xComp)
                        Else
                            ok = WithWaitDialog(Function() StopDependentservices(xComp))
                        End If
                        ' Refresh, so that GetDeps below and UpdateServiceStatus see the state
                        ' after the stop.
                        xComp.Refresh()
                    End If
                    If ok AndAlso StartIt Then
                        ' Nothing from GetDeps means the service needs no other service, so
                        ' StartServ is enough.
                        If GetDeps(xComp) Is Nothing Then
                            ok = StartServ(xComp)
                        Else
                            ok = WithWaitDialog(Function() StartDependentservices(xComp.DisplayName))
                        End If
                        xComp.Refresh()
                    End If
                    ' The dependents are listed in the reverse of their start order, so from the end.
                    If ok AndAlso StopIt AndAlso StartIt Then
                        ' The list is read again after the restart. The first dependent that fails
                        ' to start ends the loop with ok False, and later ones are not tried.
                        Dim dps As ServiceProcess.ServiceController() = GetDepsT(xComp)
                        If Not dps Is Nothing Then
                            For inx As Integer = dps.Length - 1 To 0 Step -1
                                ' StartServ returns True at once for a dependent that is already
                                ' running, so it is not started twice.
                                ok = StartServ(dps(inx))
                                If Not ok Then Exit For
                                UpdateStatus(dps(inx).DisplayName, "Started")
                            Next
                        End If
                    End If
                    UpdateServiceStatus(xComp, SelIndex)
                    SetServiceButtons(xComp.DisplayName, SelIndex)
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ' The message comes only after the list is redrawn; nothing is shown when no
                    ' controller matched the selected name.
                    If Not ok Then MsgBox("Unable to " & What & " service " & svName)
                    ' Only the first controller with this display name is acted on.
                    Exit For
                End If
            Next
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MsgBox("Failed to " & What & " Service " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs work under a new wait dialog (db); its Stuff2 (done, timed out) and Stuff3 (Cancel)
    ''' set Done, which ends the status loops of the dependency routines.
    ''' </summary>
    Private Function WithWaitDialog(ByVal work As Func(Of Boolean)) As Boolean
        ' Cleared before the new instance exists, so a Done left over from an earlier run cannot
        ' end the new loops before they wait.
        Done = False
        Cancelled = False
        db = New swClass
        Return db.RunWithDialog(work)
    End Function
    ''' <summary>
    ''' Pauses the selected service only when it supports pause and continue; otherwise nothing
    ''' happens and no notice is given. It polls every 500 ms, then redraws the row and buttons
    ''' whatever the result, and shows no message on a timeout.
    ''' </summary>
    Private Sub bnPause_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnPause.Click
		Try
			If ListView1.SelectedItems.Count = 0 Then
				Exit Sub
			End If
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

			Dim svName As String, SelIndex As Integer
			svName = ListView1.SelectedItems(0).Text
			SelIndex = ListView1.SelectedItems(0).Index
			'Find the services
            Dim thecomponent As ServiceProcess.ServiceController()
            Dim xComp As ServiceProcess.ServiceController

            thecomponent = ServiceProcess.ServiceController.GetServices(ServiceDevName)

            Dim counter As Integer
            For Each xComp In thecomponent
                If xComp.DisplayName = svName Then
                    If xComp.CanPauseAndContinue = True Then
                        xComp.Pause()
                        xComp.Refresh()
                        counter = 0
                        While Not xComp.Status = ServiceProcess.ServiceControllerStatus.Paused
                            ' The counter is raised before the sleep, so the 31st check exits
                            ' without sleeping: 30 sleeps, about 15 seconds, in all.
                            counter = counter + 1
                            If counter > 30 Then
                                Exit While
                            End If
                            Application.DoEvents()
                            System.Threading.Thread.Sleep(500)
                            xComp.Refresh()
                        End While
                        UpdateServiceStatus(xComp, SelIndex)
                        SetServiceButtons(xComp.DisplayName, SelIndex)
                        Exit For
                    End If
                End If
            Next
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            MsgBox("Failed to pause Service " & ex.Message)
		End Try
	End Sub
    ''' <summary>
    ''' Mirror of bnPause_Click for Continue, waiting for Running with the same 30-sleep limit. The
    ''' counter starts at 0 because locals are re-initialised on each call.
    ''' </summary>
    Private Sub bnContinue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnContinue.Click
        Try
            If ListView1.SelectedItems.Count = 0 Then
                Exit Sub
            End If
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Dim svName As String, SelIndex As Integer

            svName = ListView1.SelectedItems(0).Text
            SelIndex = ListView1.SelectedItems(0).Index
            'Find the services
            Dim thecomponent As ServiceProcess.ServiceController()
            Dim xComp As ServiceProcess.ServiceController

            thecomponent = ServiceProcess.ServiceController.GetServices(ServiceDevName)
            Dim counter As Integer
            For Each xComp In thecomponent
                If xComp.DisplayName = svName Then
                    If xComp.CanPauseAndContinue = True Then
                        xComp.Continue()
                        xComp.Refresh()
                        While Not xComp.Status = ServiceProcess.ServiceControllerStatus.Running
                            counter = counter + 1
                            If counter > 30 Then
                                Exit While
                            End If
                            Application.DoEvents()
                            System.Threading.Thread.Sleep(500)
                            xComp.Refresh()
                        End While
                        UpdateServiceStatus(xComp, SelIndex)
                        SetServiceButtons(xComp.DisplayName, SelIndex)
                        Exit For
                    End If
                End If
            Next
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            MsgBox("Failed to continue Service " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens frmservdepend modally for the selected service's controller. Only an OK result ends
    ''' the search; any other result lets the loop go on, so another controller with the same
    ''' display name would open its own dialog.
    ''' </summary>
    Private Sub bnDepend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnDepend.Click

        Try
            If ListView1.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Dim svName As String

            svName = ListView1.SelectedItems(0).Text
            'Find the services
            Dim thecomponent As ServiceProcess.ServiceController()
            Dim xComp As ServiceProcess.ServiceController

            thecomponent = ServiceProcess.ServiceController.GetServices(ServiceDevName)

            For Each xComp In thecomponent
                If xComp.DisplayName = svName Then
                    'Get dependencies
                    Dim tf As New frmservdepend
                    tf.TheServ = xComp
                    Dim xdirs As DialogResult
                    xdirs = tf.ShowDialog(Me)
                    If xdirs = Windows.Forms.DialogResult.OK Then
                        tf.Close()
                        Exit For
                    End If
                End If
            Next
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            MsgBox("Failed to continue Service " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shared by Button1 and by double-click. Shows FrmServDetails modally for the first controller
    ''' whose display name matches the selected row, passing the same controller as both TheServ and
    ''' ServProp. The cursor is also reset after the Try, so it returns to normal after an error.
    ''' </summary>
    Private Sub doservproperties()
        Try
            If ListView1.SelectedItems.Count = 0 Then
                Exit Sub
            End If
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Dim svName As String

            svName = ListView1.SelectedItems(0).Text
            'Find the services
            Dim thecomponent As ServiceProcess.ServiceController()
            Dim xComp As ServiceProcess.ServiceController

            thecomponent = ServiceProcess.ServiceController.GetServices(ServiceDevName)

            For Each xComp In thecomponent
                If xComp.DisplayName = svName Then
                    Dim tf As New FrmServDetails
                    tf.TheServ = xComp
                    tf.ServProp = xComp
                    tf.ShowDialog(Me)
                    Exit For
                End If
            Next
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            MsgBox("Failed to get the properties of the Service " & ex.Message)
        End Try
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        doservproperties()
    End Sub
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        doservproperties()
    End Sub

    ''' <summary>
    ''' Collects the new service's settings through frmInstallService and, on OK, passes the fields
    ''' of ServInstallXfer to ServicesMod.CreateAService for this device. The outcome, either the
    ''' success text or ServicesMod.InstallServiceErrorString, is appended to frmResponse's text box
    ''' and shown modally. The list is rebuilt whether or not creation succeeded.
    ''' </summary>
    Private Sub bnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnInstall.Click
        'This button installs a service
        Dim servui As New frmInstallService
        ' Set before the dialog opens, so anything that reads ServiceStartDevice while the dialog
        ' is shown sees this form's device.
        ServiceStartDevice = ServiceDevName
        Dim svcresult As DialogResult
        svcresult = servui.ShowDialog(Me)
        If svcresult = Windows.Forms.DialogResult.OK Then
            '1. CrEate the service
            Dim backstr As Boolean
            servInstallResp = New frmResponse
            backstr = ServicesMod.CreateAService(ServiceDevName, ServInstallXfer.Theservice, ServInstallXfer.DisplayName, ServInstallXfer.Description, 983103, ServInstallXfer.SVType, ServInstallXfer.Startype, 1, ServInstallXfer.TheExe, Nothing, 0, ServInstallXfer.Dependents, ServInstallXfer.Tuser, ServInstallXfer.TPASS)
            If backstr Then
                servInstallResp.TextBox1.Text = servInstallResp.TextBox1.Text & vbCrLf & "Service successfully created"
            Else
                servInstallResp.TextBox1.Text = servInstallResp.TextBox1.Text & vbCrLf & ServicesMod.InstallServiceErrorString
            End If
            servInstallResp.ShowDialog(Me)
            servInstallResp.Dispose()

            RefreshServices()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected service after a Yes/No confirmation that shows its display name.
    ''' </summary>
    Private Sub bnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnDelete.Click
        'Delete the current service
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim selectedIndex As Integer = ListView1.SelectedItems(0).Index
        Dim sname As String = ListView1.Items(selectedIndex).Text
        Dim res As MsgBoxResult = MsgBox("Warning - Delete Service " & sname, MsgBoxStyle.YesNo)
        If res <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        ' Tag holds the short service name stored by RefreshServices; DeleteServ receives that
        ' name, not the display name.
        Dim rservservicename As String = ListView1.Items(selectedIndex).Tag
        If ServicesMod.DeleteServ(ServiceDevName, rservservicename) Then
            MsgBox("Service Removed")
            ' The list is rebuilt only on success; on failure it stays as it was.
            RefreshServices()
        Else
            MsgBox("Unable to remove service " & rservservicename)
        End If

    End Sub

    Private Sub bnhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnhelp.Click
        ' Opens the servicesd.htm topic of the help file named in GLobals.Helpfile.
        Help.ShowHelp(Me, GLobals.Helpfile, "servicesd.htm")
    End Sub

    ''' <summary>
    ''' Keeps the first status bar panel 30 pixels narrower than the form.
    ''' </summary>
    Private Sub frmServices_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The guard keeps the computed width positive: at a form width of 50 or less nothing is
        ' resized, and any exception from setting the width is ignored.
        If Me.Width > 50 Then
            Try
                StatusBar1.Panels(0).Width = Me.Width - 30
            Catch ex As Exception

            End Try
        End If

    End Sub
End Class
