' A Windows Forms dialog that shows and edits one Windows service. It reads and writes most
' settings through the ADSI WinNT provider, status and control through ServiceController, and the
' description, account and recovery actions through the ServicesMod wrappers over the Service
' Control Manager. On load it fills the option lists, lists the services this one depends on and
' those that depend on it, reads the current configuration into the controls, then snapshots every
' control into the SV fields. WriteSettings compares the controls with that snapshot, writes only
' what differs, then takes a new snapshot, so the snapshot must be taken after the controls are
' filled. The start, stop, pause and continue buttons act on the ServiceController directly and
' recompute which buttons are enabled, and the combo handlers enable the recovery fields that
' match the chosen actions.
Imports System.Runtime.InteropServices
Imports ActiveDs
Imports System.ServiceProcess
Public Class FrmServDetails
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'This call is required by the Windows Form Designer.
    Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Declarations"
    ''' <summary>
    ''' The controller whose machine and service name drive the ADSI lookups, the status text and
    ''' the start and stop buttons; the Load handler reads it at once, so it must be assigned before
    ''' the form is shown.
    ''' </summary>
    Public TheServ As ServiceProcess.ServiceController
    Private Const SERVICE_KERNEL_DRIVER As Integer = &H1
    Private Const SERVICE_FILE_SYSTEM_DRIVER As Integer = &H2
    Private Const SERVICE_WIN32_OWN_PROCESS As Integer = &H10
    Private Const SERVICE_WIN32_SHARE_PROCESS As Integer = &H20
    ''' <summary>
    ''' Bit of the ADSI ServiceType value that the load code tests to tick intwithdesktop and that
    ''' WriteSettings sets or flips. Example: a type of &amp;H110 And &amp;H100 gives &amp;H100, so
    ''' the box is ticked; &amp;H10 gives 0, so it is cleared.
    ''' </summary>
    Private Const SERVICE_INTERACTIVE_PROCESS As Integer = &H100
    Private Const SERVICETYPE_NO_CHANGE As Integer = -1
    ''' <summary>
    ''' Supplies the machine and service names for the description, account and recovery calls and
    ''' the name shown in load error messages; the Load handler uses it too, so it must be assigned
    ''' alongside TheServ.
    ''' </summary>
    Public ServProp As System.ServiceProcess.ServiceController

    Private haschanged As Boolean = False
    ''' <summary>
    ''' Cleared when WriteSettings starts and set only when it reaches its end, so the OK handler
    ''' can tell a full write from an early return.
    ''' </summary>
    Private writeComplete As Boolean = False
    ''' <summary>
    ''' The fields from here to svSendMessage hold the values last read from or written to the
    ''' service; WriteSettings compares each control against them to decide what to write, and
    ''' SaveServiceSettings refreshes them.
    ''' </summary>
    Private SVDisplayName As String
    Private SVDescription As String
    Private SVStartupParams As String
    Private SVLogonAs As String
    Private SVInteractwithDesktop As Boolean
    ''' <summary>
    ''' Selected indexes of ff, sf and ssf, 0 to 3 in the order the Load handler adds the action
    ''' names; they correspond to action slots 0, 1 and 2.
    ''' </summary>
    Private SVRecovery1 As Int32
    Private SVRecovery2 As Int32
    Private SVRecovery3 As Int32
    ''' <summary>
    ''' Day count from rsetFailCount and minute count from sDelay, both stored after conversion
    ''' through Val.
    ''' </summary>
    Private SVResetFailCountDays As Int32
    Private SVResetFailCountMinutes As Int32
    Private SVRunProgram As String
    Private SVCommandLineParameters As String
    Private SVAppendFailCount As Boolean
    Private SVStartuptype As Int32
    Private SVRestartComputerAfter As Int32
    Private svSendMessage As String
    Private OldName, OldDesc, OldUser, NewPassword As String
#End Region

#End Region

    ''' <summary>
    ''' Finds the service among the machine's ADSI children, then writes each changed setting in
    ''' turn: display name, description, start type, start parameters, logon account or interactive
    ''' flag, and finally the recovery actions. Each write stands on its own, so a failure part way
    ''' leaves the earlier changes applied on the service while the snapshot still holds the old
    ''' values. Errors are rethrown to the caller, and writeComplete becomes True only when every
    ''' step passes.
    ''' </summary>
    Private Sub WriteSettings()
        ' The ",computer" suffix binds the WinNT path as a computer object, whose enumeration
        ' yields its services among other children.
        Dim objMachine As Object = GetObject("WinNT://" & TheServ.MachineName & ",computer")
        Dim bFound As Boolean = False
        Dim changed As Boolean
        Dim objService As ActiveDs.IADsService
        Dim objItem As IADs
        Dim ServiceName As String
        Dim exit_sub As Boolean
        writeComplete = False
        Try
            For Each objItem In objMachine
                ' Only children whose ADSI class is Service are compared; the name match below is
                ' exact, including case.
                If objItem.Class.ToUpper = "SERVICE" Then
                    ServiceName = objItem.Name
                    If ServiceName = TheServ.ServiceName Then
                        objService = objItem
                        bFound = True
                        Exit For
                    End If
                End If
            Next
            ' Without a match objService is never set, so stopping here keeps the property writes
            ' below from running.
            If bFound = False Then Throw New Exception("WriteSettings: Unable to locate Service")
            ' Both sides are upper-cased, so a change of letter case alone counts as no change and
            ' nothing is written.
            If tbdisplayName.Text.ToUpper <> SVDisplayName.ToUpper = True Then
                Try
                    objService.DisplayName = tbDisplayName.Text
                    objService.SetInfo()
                Catch myEx As Exception
                    Throw New Exception("Unable to set display name " & myEx.Message)
                End Try
            End If

            If SVDescription.ToUpper <> tbdesc.Text.ToUpper Then
                ' The description goes through SetServiceDesc rather than ADSI, keyed by
                ' ServProp's machine and service name.
                If Not SetServiceDesc(ServProp.MachineName, ServProp.ServiceName, tbdesc.Text) Then
                    Throw New Exception("WriteSettings: Unable to set the Description")
                End If
            End If
            If SVStartuptype <> Me.cbstartup.SelectedIndex Then
                ' The combo index maps back to the ADSI start type by adding 2: Automatic at 0
                ' gives 2, Manual at 1 gives 3, Disabled at 2 gives 4, the same mapping the load
                ' code reads.
                objService.StartType = Me.cbstartup.SelectedIndex + 2
                objService.SetInfo()
            End If

            If SVStartupParams.ToUpper <> tbStartupParms.Text.ToUpper Then
                objService.StartupParameters = tbStartupParms.Text
                objService.SetInfo()
            End If

            ' With the LocalSystem option, only the account name and the interactive flag are
            ' written; no password is sent.
            If rblsa.Checked Then
                exit_sub = False
                If SVLogonAs.ToUpper <> "LOCALSYSTEM" Then
                    objService.ServiceAccountName = "LocalSystem"
                    objService.SetInfo()
                End If
                If SVInteractwithDesktop <> Me.intwithdesktop.Checked Then
                    exit_sub = True
                    ' The current type is read back from the service so that the other bits of the
                    ' type value are carried over.
                    Dim newcheckval As Int32 = objService.ServiceType
                    If intwithdesktop.Checked Then
                        ' Or sets the interactive bit; the Xor below flips it, which clears it
                        ' when the service has it set.
                        newcheckval = newcheckval Or SERVICE_INTERACTIVE_PROCESS
                    Else
                        newcheckval = newcheckval Xor SERVICE_INTERACTIVE_PROCESS
                    End If
                    objService.ServiceType = newcheckval
                    objService.SetInfo()
                End If
            Else

                ' This branch writes account and password only when the account changed or a
                ' password was typed. Both password boxes must match.
                Dim pwd As String = Me.tbpwd1.Text
                Dim accnt As String = Me.tbaccount.Text
                ' Checked before any account write, so a mismatch throws and leaves the logon
                ' settings untouched.
                If pwd <> Me.tbpwd2.Text Then
                    Throw New Exception("WriteSettings: The passwords do not match")
                End If
                ' Or evaluates both sides; the write happens if the account text differs ignoring
                ' case or if any password was typed, so keeping the same account with empty
                ' password boxes sends nothing.
                If accnt.ToUpper <> SVLogonAs.ToUpper Or pwd.Length > 0 Then
                    If Not SeTServiceUserAndPassword(ServProp.MachineName, ServProp.ServiceName, accnt, pwd) Then
                        Throw New Exception("WriteSettings: Unable to set the user and password")
                    End If
                End If
            End If
            changed = False

            ' A difference in any of the three action indexes, the reset days, either delay, the
            ' program, its parameters, the afc box or the reboot message rebuilds and writes all
            ' three actions together. Numeric texts go through Val, so an empty box and "0" both
            ' compare equal to a stored 0.
            If (SVRecovery1 <> Me.ff.SelectedIndex Or _
            SVRecovery2 <> Me.sf.SelectedIndex Or _
            SVRecovery3 <> Me.ssf.SelectedIndex) Or _
            SVResetFailCountDays <> Val(rsetFailCount.Text) Or _
            SVResetFailCountMinutes <> Val(sDelay.Text) Or _
            SVRunProgram.ToUpper <> Me.tbprogram.text.ToUpper Or _
            SVCommandLineParameters.ToUpper <> Me.clp.Text.ToUpper Or _
            SVAppendFailCount <> Me.afc.Checked Or _
            SVRestartComputerAfter <> Val(Me.recompafter.Text) Or _
            svSendMessage.ToUpper <> Me.brsendmessage.text.ToUpper Then
                ' build the recovery object and call SetServiceFailureActions()
                Dim actions As ServicesMod.SC_ACTION() = New ServicesMod.SC_ACTION(2) {}
                Dim sfa As ServicesMod.SERVICE_FAILURE_ACTIONS_S
                Dim strCommand As String = String.Empty
                Dim strMessage As String
                Dim intSec As Integer
                ' Three actions, matching the three-element actions array and the three combos.
                sfa.cActions = 3
                ' set the recovery options in actions:
                If Me.tbprogram.Enabled Then
                    ' tbprogram is enabled only while some combo is set to Run a program (see
                    ' CheckGui), so otherwise the command stays empty.
                    strCommand = Me.tbprogram.Text
                End If
                ' Returning here skips SaveServiceSettings and leaves writeComplete False, so the
                ' OK handler keeps the dialog open; settings written above this point are already
                ' applied on the service.
                If Me.tbprogram.Enabled And (Me.tbprogram.Text Is Nothing) Then
                    MsgBox("Please enter a filename to run")
                    Exit Sub
                End If
                If Me.tbprogram.Enabled And Me.tbprogram.Text.Length = 0 Then
                    MsgBox("Please enter a filename to run")
                    Exit Sub
                End If
                If Me.clp.Enabled And Me.clp.Text.Length > 0 Then
                    strCommand = strCommand & " " & Me.clp.Text
                End If

                If Me.afc.Enabled And Me.afc.Checked Then
                    ' GetServiceRecoveryOption looks for this marker, as /FAIL=%1 ignoring case,
                    ' to tick afc again on the next load. Example: program C:\t\r.exe, parameters
                    ' -q and afc ticked give the command C:\t\r.exe -q /fail=%1%.
                    strCommand = strCommand & " /fail=%1%"
                End If

                sfa.lpCommand = strCommand

                ' The reboot message is taken from brsendmessage as it stands.
                strMessage = Me.brsendmessage.Text
                sfa.lpRebootMsg = strMessage
                intSec = Val(Me.rsetFailCount.Text)
                ' Days become seconds: 2 days give 2 * 86400 = 172800, which
                ' GetServiceRecoveryOption divides by 86400 to show 2 again.
                intSec = intSec * 86400
                sfa.dwResetPeriod = intSec
                ' An array is a reference, so the elements filled in the loop below are the ones
                ' sfa carries.
                sfa.lpsaActions = actions
                ' now fill the parameters of sfa with this information
                Dim c As Integer
                Dim resact As Integer
                Dim combval As Integer
                ' Slot c takes the selected index of ff, sf or ssf, in that order.
                For c = 0 To 2
                    Select Case c
                        Case 0
                            combval = Me.ff.SelectedIndex
                        Case 1
                            combval = Me.sf.SelectedIndex
                        Case 2
                            combval = Me.ssf.SelectedIndex
                    End Select
                    ' The indexes follow the item order added in the Load handler: 0 no action, 1
                    ' restart the service, 2 run a program, 3 restart the computer.
                    Select Case combval
                        Case 0
                            resact = ServicesMod.SC_ACTION_TYPE.SC_ACTION_NONE
                        Case 1
                            resact = ServicesMod.SC_ACTION_TYPE.SC_ACTION_RESTART
                        Case 2
                            resact = ServicesMod.SC_ACTION_TYPE.SC_ACTION_RUN_COMMAND
                        Case 3
                            resact = ServicesMod.SC_ACTION_TYPE.SC_ACTION_REBOOT
                    End Select

                    actions(c).SCActionType = resact
                    Select Case resact
                        Case ServicesMod.SC_ACTION_TYPE.SC_ACTION_NONE
                            ' No delay required
                            actions(c).Delay = 0
                        Case ServicesMod.SC_ACTION_TYPE.SC_ACTION_RESTART
                            ' Minutes become milliseconds: 2 in sDelay gives 2 * 1000 * 60 =
                            ' 120000, which GetDelayTime turns back into 2.
                            actions(c).Delay = (Val(sDelay.Text) * 1000) * 60
                        Case ServicesMod.SC_ACTION_TYPE.SC_ACTION_RUN_COMMAND
                            actions(c).Delay = 0
                        Case ServicesMod.SC_ACTION_TYPE.SC_ACTION_REBOOT
                            ' Same conversion from recompafter: 1 minute gives 60000.
                            actions(c).Delay = (Val(recompafter.Text) * 1000) * 60
                    End Select
                Next
                Try
                    ' The whole structure goes in one call, so all three actions, the reset
                    ' period, the command and the reboot message are replaced together.
                    If Not ServicesMod.SetServiceFailureActions(ServProp.MachineName, ServProp.ServiceName, sfa) Then
                        Throw New Exception("Error setting failure Actions")
                    End If
                Catch we As Exception
                    Throw we
                End Try
            End If
        Catch ee As Exception
            Throw ee
        End Try
        ' The snapshot is taken only after every write has passed, so the next write compares
        ' against what the service now holds.
        SaveServiceSettings()
        writeComplete = True
    End Sub
    ''' <summary>
    ''' Copies each control into its SV field, making the current form state the baseline for
    ''' WriteSettings. The Load handler calls it after every control is filled, and WriteSettings
    ''' after a full write; a call before the controls hold the service's values would hide real
    ''' changes from the next write.
    ''' </summary>
    Private Sub SaveServiceSettings()

        SVDisplayName = tbDisplayName.Text
        SVDescription = tbdesc.Text
        SVStartuptype = Me.cbstartup.SelectedIndex
        SVStartupParams = tbStartupParms.Text
        If rblsa.Checked Then
            ' Stored by name so the upper-cased comparison with "LOCALSYSTEM" in WriteSettings
            ' matches and no account write follows.
            SVLogonAs = "LocalSystem"
        Else
            SVLogonAs = tbaccount.Text
        End If
        SVInteractwithDesktop = intwithdesktop.Checked
        SVRecovery1 = Me.ff.SelectedIndex
        SVRecovery2 = Me.sf.SelectedIndex
        SVRecovery3 = Me.ssf.SelectedIndex
        ' These two convert the text through Val, so empty or non-numeric text becomes 0.
        SVResetFailCountDays = Val(Me.rsetFailCount.Text)
        SVResetFailCountMinutes = Val(Me.sDelay.Text)
        SVRunProgram = tbprogram.Text
        SVCommandLineParameters = clp.Text
        SVAppendFailCount = Me.afc.Checked
        SVRestartComputerAfter = Val(recompafter.Text)
        svSendMessage = Me.brsendmessage.Text
    End Sub


    ''' <summary>
    ''' Copies the direct DependentServices into a new array grown one element at a time. With no
    ''' dependents the array is never dimensioned and Nothing is returned, which the Load handler
    ''' checks before listing.
    ''' </summary>
    Private Function GetDepsT(ByVal deps As ServiceProcess.ServiceController) As ServiceProcess.ServiceController()
        Dim myResults As ServiceProcess.ServiceController() = deps.DependentServices
        Dim myResults2() As ServiceProcess.ServiceController
        Dim sc As ServiceProcess.ServiceController

        Dim inc As Integer = 0
        For Each sc In myResults
            ReDim Preserve myResults2(inc)
            myResults2(inc) = sc
            inc = inc + 1
        Next

        Dim continueLoop As Boolean = True
        Dim startindex As Integer = 0
        Dim startpos As Integer = 0
        Dim endIndex As Integer = inc
        Dim strServices As String = String.Empty

        Return myResults2
    End Function
    ''' <summary>
    ''' Collects the services this one depends on, directly and through further dependencies. The
    ''' direct ones are copied first; each pass of the While loop then walks the entries the
    ''' previous pass appended, from startpos to endIndex - 1, and appends their own dependencies,
    ''' ending after a pass that adds nothing. Example: if A depends on B and B on C, the copy gives
    ''' [B], the first pass adds C, the second finds nothing, and [B, C] is returned. With no
    ''' dependencies at all the result is Nothing.
    ''' </summary>
    Private Function GetDeps(ByVal deps As ServiceProcess.ServiceController) As ServiceProcess.ServiceController()
        Dim myResults As ServiceProcess.ServiceController() = deps.ServicesDependedOn
        Dim myResults2() As ServiceProcess.ServiceController
        Dim sc As ServiceProcess.ServiceController

        Dim inc As Integer = 0
        Dim ctr As Integer
        For Each sc In myResults
            ReDim Preserve myResults2(inc)
            myResults2(inc) = sc
            inc = inc + 1
        Next

        ' now check each service for dependencies

        Dim continueLoop As Boolean = True
        Dim startindex As Integer = 0
        Dim startpos As Integer = 0
        Dim endIndex As Integer = inc
        Dim strServices As String = String.Empty
        Dim newsvc As ServiceProcess.ServiceController

        While continueLoop
            continueLoop = False
            For ctr = startpos To endIndex - 1
                For Each newsvc In myResults2(ctr).ServicesDependedOn

                    continueLoop = True
                    ReDim Preserve myResults2(inc)
                    myResults2(inc) = newsvc
                    inc = inc + 1
                Next
            Next
            ' Moves the window onto the entries just appended, so each service is expanded in the
            ' pass after it was added.
            startpos = endIndex
            endIndex = inc
        End While
        Return myResults2
    End Function

    ''' <summary>
    ''' Fills the start-type and recovery combos, lists dependencies, reads the configuration
    ''' through ADSI and then the recovery actions, and snapshots the result. A failure anywhere in
    ''' the read shows a message box and skips the snapshot; the buttons are set in every case.
    ''' </summary>
    Private Sub FrmServDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Item order matters: index plus 2 is the ADSI start type that WriteSettings writes.
        cbstartup.Items.Add("Automatic")
        cbstartup.Items.Add("Manual")
        cbstartup.Items.Add("Disabled")
        Dim deps2() As ServiceProcess.ServiceController
        Dim dep As ServiceProcess.ServiceController

        deps2 = Me.GetDeps(TheServ)
        Dim deps3() As ServiceProcess.ServiceController
        deps3 = Me.GetDepsT(TheServ)
        Me.ListBox1.Items.Clear()
        Me.ListBox2.Items.Clear()
        Dim deps As ServiceProcess.ServiceController
        ' Both dependency helpers return Nothing when they find no services, so these checks leave
        ' the lists empty instead of failing.
        If Not (deps2 Is Nothing) Then
            For Each deps In deps2
                Me.ListBox1.Items.Add(deps.DisplayName)
            Next
        End If
        If Not (deps3 Is Nothing) Then
            For Each dep In deps3
                Me.ListBox2.Items.Add(dep.DisplayName)
            Next
        End If
        ff.Items.Clear()
        ' These four names are the text GetServiceRecoveryOption assigns, and their positions 0 to
        ' 3 are the indexes WriteSettings and CheckGui read, so the order must match in all three
        ' combos.
        ff.Items.Add("Take no action")
        ff.Items.Add("Restart the Service")
        ff.Items.Add("Run a program")
        ff.Items.Add("Restart the Computer")
        ff.Text = ff.Items(0)
        sf.Items.Add("Take no action")
        sf.Items.Add("Restart the Service")
        sf.Items.Add("Run a program")
        sf.Items.Add("Restart the Computer")
        sf.Text = sf.Items(0)
        ssf.Items.Add("Take no action")
        ssf.Items.Add("Restart the Service")
        ssf.Items.Add("Run a program")
        ssf.Items.Add("Restart the Computer")
        ssf.Text = ssf.Items(0)
        Try
            ' Without a class suffix the path binds the machine; its children are filtered by
            ' class Service and by a name match that ignores case.
            Dim objMachine = GetObject("WinNT://" & TheServ.MachineName)
            Dim objService As ActiveDs.IADsService
            Dim objItem As IADs
            For Each objItem In objMachine
                If objItem.Class.ToUpper = "SERVICE" Then
                    If objItem.Name.ToUpper = TheServ.ServiceName.ToUpper Then
                        objService = objItem
                        Me.lbservname.Text = objService.Name
                        tbdisplayName.Text = objService.DisplayName
                        Dim servdesc As String
                        Try
                            ' A failure reading the description shows N/A rather than aborting the
                            ' whole load.
                            servdesc = GetServiceDesc(TheServ.MachineName, objService.Name)
                            Me.tbdesc.Text = servdesc
                        Catch ex As Exception
                            Me.tbdesc.Text = "N/A"
                        End Try

                        Me.tbexepath.Text = objService.Path
                        ' ADSI start types 2, 3 and 4 map to the combo's items 0, 1 and 2; any
                        ' other value shows an error message and leaves the combo text as it was.
                        Select Case objService.StartType
                            Case 2
                                Me.cbstartup.Text = Me.cbstartup.Items.Item(0)
                            Case 3
                                Me.cbstartup.Text = Me.cbstartup.Items.Item(1)
                            Case 4
                                Me.cbstartup.Text = Me.cbstartup.Items.Item(2)
                            Case Else
                                MsgBox("Error getting service information")
                        End Select
                        Try
                            Me.tbStartupParms.Text = objService.StartupParameters
                        Catch ex As Exception
                            tbStartupParms.Text = String.Empty
                        End Try


                        ' SetServiceButtons, called at the end of the Load handler, overwrites
                        ' this text for the states it handles; Running, for instance, becomes
                        ' Started.
                        Me.svstatus.Text = GetServiceStatus(TheServ.MachineName, TheServ.ServiceName)
                        Dim sa As String
                        Try
                            ' If reading the account throws, the empty string falls through to the
                            ' "this account" branch below with an empty account box.
                            sa = objService.ServiceAccountName
                        Catch myex As Exception
                            sa = String.Empty
                        End Try
                        If sa.ToUpper = "LOCALSYSTEM" Then
                            Me.bbrowse.Enabled = False
                            ' The interactive box is set from the type's interactive bit only for
                            ' LocalSystem; otherwise it keeps its current state.
                            If (objService.ServiceType And SERVICE_INTERACTIVE_PROCESS) = SERVICE_INTERACTIVE_PROCESS Then
                                Me.intwithdesktop.Checked = True
                            Else
                                Me.intwithdesktop.Checked = False
                            End If
                        End If
                        Dim sap As String
                        Try
                            sap = objService.ServiceAccountPath
                        Catch myex As Exception
                            sap = String.Empty
                        End Try
                        If sa.ToUpper <> "LOCALSYSTEM" Then
                            ' Checking this radio raises rbthisaccount_CheckedChanged, which also
                            ' disables intwithdesktop and enables bbrowse.
                            Me.rbthisaccount.Checked = True
                            Me.tbaccount.Text = sa
                            Me.tbaccount.Enabled = True
                            Me.tbpwd1.Enabled = True
                            Me.tbpwd2.Enabled = True
                        Else
                            Me.rblsa.Checked = True
                            Me.tbaccount.Enabled = False
                            Me.tbpwd1.Enabled = False
                            Me.tbpwd2.Enabled = False
                        End If
                    End If
                End If
            Next
            ' Fills the recovery tab; it runs before the snapshot below so its values become part
            ' of the baseline.
            GetServiceRecoveryOption(ServProp.MachineName, ServProp.ServiceName)
            SaveServiceSettings()
        Catch ex2 As Exception
            MsgBox("Unable to get properties of service " & ServProp.DisplayName)
        End Try
        ' Runs even after a failed read, since it needs only TheServ's status.
        SetServiceButtons()
    End Sub
    ''' <summary>
    ''' Refreshes the controller's cached status and enables the start, stop, pause and continue
    ''' buttons that fit it. Pending states change only the status text, leaving the buttons as the
    ''' previous call set them.
    ''' </summary>
    Private Sub SetServiceButtons()
        ' Without Refresh the controller reports the status it cached when last read, not the
        ' service's current state.
        TheServ.Refresh()
        Dim bCanStop As Boolean = TheServ.CanStop
        Dim bCanStop2 As Boolean = TheServ.CanStop
        Dim bCanPause As Boolean = TheServ.CanPauseAndContinue
        Dim bCanPause2 As Boolean = TheServ.CanPauseAndContinue
        Select Case TheServ.Status
            Case ServiceControllerStatus.Running
                svstatus.Text = "Started"
                If TheServ.CanStop Then
                    bnStop.Enabled = True
                    bnStart.Enabled = False
                    If TheServ.CanPauseAndContinue Then
                        bnPause.Enabled = True
                        bnContinue.Enabled = False
                    Else
                        bnPause.Enabled = False
                        bnContinue.Enabled = False
                    End If
                Else
                    bnStop.Enabled = False
                    bnStart.Enabled = False
                    ' When the service cannot stop but can pause, the pause and continue buttons
                    ' are left as they were.
                    If TheServ.CanPauseAndContinue Then
                        ' do nothing
                    Else
                        bnPause.Enabled = False
                        bnContinue.Enabled = False
                    End If

                End If
            Case ServiceControllerStatus.Stopped
                svstatus.Text = "Stopped"
                bnStart.Enabled = True
                bnStop.Enabled = False
                bnPause.Enabled = False
                bnContinue.Enabled = False
            Case ServiceControllerStatus.ContinuePending
                svstatus.Text = "Continue Pending"

            Case ServiceControllerStatus.PausePending
                svstatus.Text = "Pause Pending"
            Case ServiceControllerStatus.StartPending
                svstatus.Text = "Start Pending"
            Case ServiceControllerStatus.StopPending
                svstatus.Text = "Stop Pending"
            ' Paused: pause is disabled, stop follows CanStop, continue follows
            ' CanPauseAndContinue, and start is left unchanged.
            Case ServiceControllerStatus.Paused
                svstatus.Text = "Paused"
                bnPause.Enabled = False
                If TheServ.CanStop Then
                    bnStop.Enabled = True
                Else
                    bnStop.Enabled = False
                End If
                If TheServ.CanPauseAndContinue Then
                    bnContinue.Enabled = True
                Else
                    bnContinue.Enabled = False
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Repeats the read part of the Load handler without refilling the combos or the dependency
    ''' lists, so cbstartup must already hold its three items; otherwise the Items lookup throws and
    ''' the outer handler shows the error message.
    ''' </summary>
    Private Sub GetServInfo()
        Try

            Dim objMachine = GetObject("WinNT://" & TheServ.MachineName)
            Dim objService As ActiveDs.IADsService
            Dim objItem As IADs
            For Each objItem In objMachine
                If objItem.Class.ToUpper = "SERVICE" Then
                    If objItem.Name.ToUpper = TheServ.ServiceName.ToUpper Then
                        objService = objItem
                        Me.lbservname.Text = objService.Name
                        tbdisplayName.Text = objService.DisplayName
                        Dim servdesc As String
                        Try
                            servdesc = GetServiceDesc(TheServ.MachineName, objService.Name)
                            Me.tbdesc.Text = servdesc
                        Catch ex As Exception
                            Me.tbdesc.Text = "N/A"
                        End Try

                        Me.tbexepath.Text = objService.Path
                        Select Case objService.StartType
                            Case 2
                                Me.cbstartup.Text = Me.cbstartup.Items.Item(0)
                            Case 3
                                Me.cbstartup.Text = Me.cbstartup.Items.Item(1)
                            Case 4
                                Me.cbstartup.Text = Me.cbstartup.Items.Item(2)
                            Case Else
                                MsgBox("Error getting service information")
                        End Select
                        Try
                            Me.tbStartupParms.Text = objService.StartupParameters
                        Catch ex As Exception
                            tbStartupParms.Text = String.Empty
                        End Try


                        Me.svstatus.Text = GetServiceStatus(TheServ.MachineName, TheServ.ServiceName)
                        Dim sa As String
                        Try
                            sa = objService.ServiceAccountName
                        Catch myex As Exception
                            sa = String.Empty
                        End Try
                        If sa.ToUpper = "LOCALSYSTEM" Then
                            Me.bbrowse.Enabled = False
                            If (objService.ServiceType And SERVICE_INTERACTIVE_PROCESS) = SERVICE_INTERACTIVE_PROCESS Then
                                Me.intwithdesktop.Checked = True
                            Else
                                Me.intwithdesktop.Checked = False
                            End If
                        End If
                        Dim sap As String
                        Try
                            sap = objService.ServiceAccountPath
                        Catch myex As Exception
                            sap = String.Empty
                        End Try
                        If sa.ToUpper <> "LOCALSYSTEM" Then
                            Me.rbthisaccount.Checked = True
                            Me.tbaccount.Text = sa
                            Me.tbaccount.Enabled = True
                            Me.tbpwd1.Enabled = True
                            Me.tbpwd2.Enabled = True
                        Else
                            Me.rblsa.Checked = True
                            Me.tbaccount.Enabled = False
                            Me.tbpwd1.Enabled = False
                            Me.tbpwd2.Enabled = False
                        End If
                    End If
                End If
            Next
            GetServiceRecoveryOption(ServProp.MachineName, ServProp.ServiceName)
            SaveServiceSettings()
        Catch ex2 As Exception
            MsgBox("Unable to get properties of service " & ServProp.DisplayName)
        End Try

    End Sub
    ''' <summary>
    ''' Reads the service's failure actions through the Service Control Manager and spreads them
    ''' over the recovery tab: reset period, program and parameters, the afc box, the action of each
    ''' slot, the delays and the reboot message. The handles and the unmanaged buffer are released
    ''' on both the normal and the error path. Callers in this file ignore the return value and use
    ''' the filled controls.
    ''' </summary>
    Public Function GetServiceRecoveryOption(ByVal UNCDevname As String, ByVal ServiceName As String) As String
        Dim myReturnValue As String
        Dim bResult As Boolean
        Dim bScClosed As Boolean
        Dim SvClosed As Boolean
        Dim scmhandle As Integer
        Dim svhandle As Integer
        Dim actions() As ServicesMod.SC_ACTION = New ServicesMod.SC_ACTION(2) {}
        Dim hfd As IntPtr = New IntPtr(0)
        Dim sfa As ServicesMod.SERVICE_FAILURE_ACTIONS
        Dim actAddr As Integer
        Dim cmd As String
        Dim sfaptr As Integer
        Dim ze As String
        Dim comline2 As String
        Dim resetafter As Integer

        Dim hmem As IntPtr = New IntPtr(0)
        Try
            ' A handle below 1 counts as failure, for the manager and for the service alike.
            scmhandle = ServicesMod.OpenSCManager(UNCDevname, Nothing, ServicesMod.ServiceControlManagerType.SC_MANAGER_ALL_ACCESS)
            If scmhandle < 1 Then Throw New Exception("Unable to open the Services Manager.")
            svhandle = ServicesMod.OpenService(scmhandle, ServiceName, ServicesMod.ACCESS_TYPE.SERVICE_ALL_ACCESS)
            If svhandle < 1 Then Throw New Exception("Unable to open the Service for modification.")
            Dim cbbuf As Integer
            Dim bytesneeded As Integer
            Dim outofmemory As Integer

            ' The first query uses a 10-byte buffer; when it fails, cbbuf is taken as the size
            ' needed and the query is repeated with a buffer of that size.
            cbbuf = 10

            outofmemory = 255
            hmem = Marshal.AllocHGlobal(cbbuf)
            bytesneeded = cbbuf
            bResult = ServicesMod.QueryServiceRecovery(svhandle, ServicesMod.InfoLevel.SERVICE_CONFIG_FAILURE_ACTIONS, hmem, bytesneeded, cbbuf)

            If bResult = False And cbbuf > 0 Then
                Marshal.FreeHGlobal(hmem)
                hmem = New IntPtr(0)
                System.GC.Collect()

                cbbuf = cbbuf
                hmem = Marshal.AllocHGlobal(cbbuf)
                Dim cbneed As Integer
                cbneed = cbbuf
                cbbuf = 0
                bResult = ServicesMod.QueryServiceRecovery(svhandle, ServicesMod.InfoLevel.SERVICE_CONFIG_FAILURE_ACTIONS, hmem, cbneed, cbbuf)
                ' An exception here reaches the outer Catch, which frees the buffer, closes both
                ' handles and rethrows.
                If Not bResult Then
                    Throw New Exception("Unable to obtain the Description")
                End If
            End If
            Dim hmem2 As Integer
            hmem2 = hmem.ToInt32
            Try

                ' The strings and actions are read through pointers held in this structure, so
                ' hmem is freed only after they have been read below.
                sfa = Marshal.PtrToStructure(hmem, GetType(ServicesMod.SERVICE_FAILURE_ACTIONS))

            Catch ex As Exception
                MsgBox("Unable to Get service information " & ex.Message)
                Marshal.FreeHGlobal(hmem)
                ' On a marshalling failure the buffer and handles are released here and the
                ' function returns without filling the recovery tab.
                If svhandle > 0 Then SvClosed = ServicesMod.CloseServiceHandle(svhandle)
                If scmhandle > 0 Then bScClosed = ServicesMod.CloseServiceHandle(scmhandle)

                Exit Function
            End Try
            resetafter = sfa.dwResetPeriod
            ' Seconds become days. 172800 becomes 2, and 129600 (1.5 days) rounds to 2 on
            ' assignment to Integer. Shorter periods may round to 0.
            resetafter = resetafter / 86400
            Me.rsetFailCount.Text = resetafter
            actAddr = sfa.lpsaActions
            cmd = String.Empty
            ' A null command pointer gives Nothing, and Trim turns that into an empty string,
            ' which the unquoted branch below handles by clearing tbprogram.
            cmd = Runtime.InteropServices.Marshal.PtrToStringAuto(sfa.lpCommand)
            cmd = Trim(cmd)

            ' A command that starts with a quote is split at the next quote. Example: "C:\x
            ' y\a.exe" -v /fail=%1% gives the program C:\x y\a.exe with the quotes removed, and ze
            ' = -v /fail=%1%.
            Dim frequot As Integer = InStr(cmd, """")
            If frequot = 1 Then
                Dim secondquot As Integer = InStr(2, cmd, """")
                If secondquot > 0 Then
                    Dim ProgToRun As String = Mid(cmd, 1, secondquot)
                    ProgToRun = ProgToRun.Replace("""", "")
                    Me.tbprogram.Text = ProgToRun
                    ze = Trim(Mid(cmd, secondquot + 1, cmd.Length))

                End If
            Else
                ' Without a leading quote the split is at the first space: a.exe -v gives the
                ' program a.exe and ze = -v; with no space the whole text is the program and ze is
                ' empty.
                Dim spos As Integer = InStr(cmd, " ")
                Dim slen As Integer = cmd.Length

                If spos > 0 Then
                    Me.tbprogram.Text = Mid(cmd, 1, spos - 1)
                    ze = Mid(cmd, spos, cmd.Length)
                    cmd = String.Empty
                    ze = Trim(ze)
                Else
                    Me.tbprogram.Text = cmd
                    cmd = String.Empty
                    ze = cmd
                End If

            End If
            If ze.Length > 0 Then
                ' The search runs on upper-cased text, so the marker matches in any case. At
                ' position 1 there are no other parameters and clp is cleared; otherwise the text
                ' before it, trimmed, goes to clp. Example: -v /fail=%1% finds it at 4, so clp
                ' becomes -v.
                sfaptr = InStr(ze.ToUpper, "/FAIL=%1", 0)
                If sfaptr > 0 Then
                    If sfaptr = 1 Then
                        Me.clp.Text = String.Empty
                        Me.afc.Checked = True
                    Else
                        Me.clp.Text = Trim(Mid(ze, 1, sfaptr - 1))
                        Me.afc.Checked = True
                    End If
                Else
                    Me.clp.Text = ze
                    Me.afc.Checked = False

                End If
            Else
                Me.afc.Checked = False
                Me.clp.Text = String.Empty
            End If


            ' A null message pointer gives Nothing, replaced by an empty string so the Length test
            ' below works.
            comline2 = Runtime.InteropServices.Marshal.PtrToStringAuto(sfa.lpRebootMsg)
            If comline2 Is Nothing Then comline2 = ""

            Me.sDelay.Enabled = False
            Dim actFound As Boolean = False
            Dim sac As ServicesMod.SC_ACTION
            Dim ptr2 As IntPtr
            Dim restofcom As String
            Dim recmap As Integer
            ' Each SC_ACTION is read at actAddr, and its slot number recmap chooses ff, sf or ssf.
            For recmap = 0 To sfa.cActions - 1
                ptr2 = New System.IntPtr(actAddr)
                sac = Marshal.PtrToStructure(ptr2, GetType(ServicesMod.SC_ACTION))
                restofcom = "Take no action"
                Select Case sac.SCActionType
                    Case ServicesMod.SC_ACTION_TYPE.SC_ACTION_NONE
                        restofcom = "Take no action"
                    Case ServicesMod.SC_ACTION_TYPE.SC_ACTION_RESTART
                        restofcom = "Restart the Service"
                        ' The restart delay appears in sDelay through GetDelayTime; when several
                        ' slots restart, the last one read sets the box.
                        Me.sDelay.Text = GetDelayTime(sac.Delay)
                    Case ServicesMod.SC_ACTION_TYPE.SC_ACTION_RUN_COMMAND
                        restofcom = "Run a program"
                    Case ServicesMod.SC_ACTION_TYPE.SC_ACTION_REBOOT
                        restofcom = "Restart the Computer"
                        Me.recompafter.Text = Me.GetDelayTime(sac.Delay)
                        ' cbbr is ticked only when a reboot slot exists and its message is not
                        ' empty.
                        If comline2.Length > 0 Then
                            Me.brsendmessage.Text = comline2
                            Me.cbbr.Checked = True
                        Else
                            Me.cbbr.Checked = False
                            Me.brsendmessage.Text = ""
                        End If
                End Select

                Select Case recmap
                    Case 0
                        Me.ff.Text = restofcom
                    Case 1
                        Me.sf.Text = restofcom
                    Case 2
                        Me.ssf.Text = restofcom
                End Select
                ' Len of the structure variable is its size in bytes, so actAddr moves to the next
                ' element of the action array.
                actAddr = actAddr + Len(sac)
            Next

            ' recompafter is held to at least 1 minute, so an empty or zero delay shows as 1.
            If Not (Me.recompafter.Text Is Nothing) Then
                If Val(Me.recompafter.Text) < 1 Then
                    Me.recompafter.Text = "1"
                End If
            Else
                Me.recompafter.Text = "1"
            End If

            Marshal.FreeHGlobal(hmem)
            If svhandle > 0 Then SvClosed = ServicesMod.CloseServiceHandle(svhandle)
            ' scmhandle already passed the test for a value of at least 1 above, so it is closed
            ' without a check.
            bScClosed = ServicesMod.CloseServiceHandle(scmhandle)

            Return myReturnValue

        Catch ee As Exception
            ' The buffer is freed only if one was allocated; IntPtr.Zero marks none.
            If Not hmem.Equals(IntPtr.Zero) Then Marshal.FreeHGlobal(hmem)
            If svhandle > 0 Then SvClosed = ServicesMod.CloseServiceHandle(svhandle)
            If scmhandle > 0 Then bScClosed = ServicesMod.CloseServiceHandle(scmhandle)
            Throw ee
        End Try

    End Function

    ''' <summary>
    ''' Turns a delay in milliseconds into minutes as text by two divisions, each rounded to the
    ''' nearest integer on assignment. Example: 120000 gives 2000 and then 2; 90000 gives 1500 and
    ''' then 1.5, which rounds to 2.
    ''' </summary>
    Private Function GetDelayTime(ByVal z As Integer) As String
        Dim delay As String
        Try
            If z > 60 Then
                ' need to change delay to minutes
                Dim minutes As Integer
                minutes = z / 60
                minutes = minutes / 1000
                delay = minutes.ToString
            End If
        Catch ee As Exception
            delay = "0"
        End Try
        Return delay
    End Function
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub TabPage4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage4.Click

    End Sub

    ''' <summary>
    ''' An exception from WriteSettings leaves the dialog open. A normal return closes it with OK,
    ''' except the early return when no program is entered, which also leaves it open.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        WriteSettings()
        If Not writeComplete Then Exit Sub
        DialogResult = DialogResult.OK
    End Sub
    ''' <summary>
    ''' Refreshes TheServ and maps its status to display text; an exception from Refresh or the read
    ''' gives Unknown.
    ''' </summary>
    Private Function GetServiceStatus(ByVal zcomp As String, ByVal zserv As String) As String
        Dim myReturnValue As String
        Try
            With TheServ
                .Refresh()
                Select Case .Status
                    Case ServiceControllerStatus.Stopped
                        myReturnValue = "Stopped"
                    Case ServiceControllerStatus.StartPending
                        myReturnValue = "Start pending"
                    Case ServiceControllerStatus.StopPending
                        myReturnValue = "Stop pending"
                    Case ServiceControllerStatus.Running
                        myReturnValue = "Running"
                    Case ServiceControllerStatus.ContinuePending
                        myReturnValue = "Continue pending"
                    Case ServiceControllerStatus.PausePending
                        myReturnValue = "Pause pending"
                    Case ServiceControllerStatus.Paused
                        myReturnValue = "Paused"
                    Case Else
                        myReturnValue = "Unknown(" & .Status.ToString & ")"
                End Select
            End With
        Catch ex As Exception
            myReturnValue = "Unknown"

        End Try
        Return myReturnValue
    End Function
    ''' <summary>
    ''' Closes the modal dialog without writing; anything already written through Button4 stays on
    ''' the service.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Runs both when this radio is checked and when it loses its check. intwithdesktop is enabled
    ''' only when it is off, in line with WriteSettings, which writes the interactive flag only in
    ''' the LocalSystem branch.
    ''' </summary>
    Private Sub rbthisaccount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbthisaccount.CheckedChanged
        If rbthisaccount.Checked Then
            Me.tbaccount.Enabled = True
            Me.tbpwd1.Enabled = True
            Me.tbpwd2.Enabled = True
            Me.intwithdesktop.Enabled = False
            Me.bbrowse.Enabled = True
        Else
            Me.tbaccount.Enabled = False
            Me.tbpwd1.Enabled = False
            Me.tbpwd2.Enabled = False
            Me.intwithdesktop.Enabled = True
            Me.bbrowse.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Opens frmServiceSelUser for TheServ's machine and reads the choice from
    ''' GLobals.ServiceSelectedUser, which is cleared first so a value left from an earlier pick is
    ''' not taken.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bbrowse.Click
        ' browse for user
        ' if the users chosen is the local machine, prefix the name with .\
        GLobals.ServiceSelectedUser = String.Empty
        Dim f As New frmServiceSelUser
        f.HostMachine = TheServ.MachineName

        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim un As String = GLobals.ServiceSelectedUser
            Dim mn As String = "\\" & TheServ.MachineName
            ' A name that starts with \\ and this machine's name, ignoring case, is rewritten to
            ' the local form: \\HOST\svc becomes .\svc, keeping only the last backslash-separated
            ' part.
            If InStr(un.ToUpper, mn.ToUpper) = 1 Then
                ' change the user name to be a dot
                Dim spl() As String = un.Split("\"c)
                un = ".\" & spl(spl.Length - 1)
            End If
            Me.tbaccount.Text = un
            ' The password boxes are cleared so a password has to be typed again for the new
            ' account.
            Me.tbpwd1.Text = String.Empty
            Me.tbpwd2.Text = String.Empty
        End If
    End Sub

    Private Sub TabPage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage2.Click

    End Sub
    Private Sub bnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnStart.Click
        ' Start does not wait for the service to run, so SetServiceButtons often sees a pending
        ' state and leaves the buttons unchanged.
        Me.TheServ.Start()
        SetServiceButtons()
    End Sub

    Private Sub bnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnStop.Click
        Me.TheServ.Stop()
        SetServiceButtons()
    End Sub

    Private Sub bnPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnPause.Click
        TheServ.Pause()
        SetServiceButtons()
    End Sub

    Private Sub bnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnContinue.Click
        Me.TheServ.Continue()
        SetServiceButtons()
    End Sub

    ''' <summary>
    ''' Writes without closing; exceptions from WriteSettings reach this handler, and writeComplete
    ''' is not checked.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        WriteSettings()
    End Sub

    Private Sub bnbrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnbrowse.Click
        Dim ofd As New OpenFileDialog
        ' The first filter entry offers executables and scripts, the second every file.
        ofd.Filter = "Executable Files(*.exe;*.com;*.bat;*.cmd)|*.exe;*.com;*.bat;*.cmd| All files(*.*)|*.*"
        If ofd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.tbprogram.Text = ofd.FileName
        End If
    End Sub

    Private Sub ff_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ff.SelectedIndexChanged
        CheckGui()
    End Sub
    Private Sub sf_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sf.SelectedIndexChanged
        CheckGui()
    End Sub
    Private Sub ssf_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ssf.SelectedIndexChanged
        CheckGui()
    End Sub
    ''' <summary>
    ''' Builds one string from the three combo indexes and enables each field group whose action
    ''' appears anywhere in it. Example: ff at 1, sf at 2 and ssf at 0 give "120", enabling the
    ''' restart delay and the program fields and disabling the reboot fields. WriteSettings relies
    ''' on tbprogram's enabled state to decide whether a program is required.
    ''' </summary>
    Private Sub CheckGui()
        Dim x As String = String.Empty
        Dim x1 As Integer = Me.ff.SelectedIndex
        Dim x2 As Integer = Me.sf.SelectedIndex
        Dim x3 As Integer = Me.ssf.SelectedIndex
        Dim xx1 As String = x1.ToString
        Dim xx2 As String = x2.ToString
        Dim xx3 As String = x3.ToString
        x = xx1 & xx2 & xx3


        If InStr(x, "1") > 0 Then
            Me.sDelay.Enabled = True
        Else
            Me.sDelay.Enabled = False
        End If
        If InStr(x, "2") > 0 Then
            Me.tbprogram.Enabled = True
            Me.bnbrowse.Enabled = True
            Me.clp.Enabled = True
            Me.afc.Enabled = True
        Else
            Me.tbprogram.Enabled = False
            Me.bnbrowse.Enabled = False
            Me.clp.Enabled = False
            Me.afc.Enabled = False

        End If
        If InStr(x, "3") > 0 Then
            Me.recompafter.Enabled = True
            Me.cbbr.Enabled = True
            Me.brsendmessage.Enabled = True
        Else
            Me.recompafter.Enabled = False
            Me.cbbr.Enabled = False
            Me.brsendmessage.Enabled = False
        End If

    End Sub

End Class
