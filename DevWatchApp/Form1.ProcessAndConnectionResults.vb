' Handles status events from the port, connection and process monitors and runs configured
' actions. Each handler finds the ListView1 row whose numeric Tag equals the entry id, sets the
' status text in sub-item 2 and the row icon, and usually reports the result through
' ProcessEntrySuccess or ProcessEntryFail. RunAction splits an entry's action text into a device
' name and a command. RunaCommand then splits the command from its arguments and starts it
' locally, or on a new thread through clsRunCmd for a remote device.
Imports System.Security.Cryptography
Imports System.IO
Imports System.Threading.Thread
Imports System.web.Mail.MailMessage
Imports DevWatchApp.DWMain
Imports System.ServiceProcess

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Status words are matched only as a case-insensitive prefix, so "open" and "Open port" both
    ''' count as open. The ERROR branch only shows the raw text and calls neither
    ''' ProcessEntrySuccess nor ProcessEntryFail. The loop does not stop at the first match, so
    ''' every row with that Tag is updated.
    ''' </summary>
    Private Sub PS_ShowData(ByVal IP As String, ByVal PortNum As Integer, ByVal isopen As String, ByVal id As Integer, ByVal dwx As DWGMod.DWEntries) Handles ps.ShowData
        Dim x As Integer
        For x = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(x).Tag) = id Then
                If InStr(isopen.ToUpper, "OPEN") = 1 Then
                    ListView1.Items(x).SubItems(2).Text = "Open"
                    ProcessEntrySuccess(ListView1.Items(x).Tag, dwx, True)
                    ListView1.Items(x).ImageIndex = 0
                ElseIf InStr(isopen.ToUpper, "CLOSED") = 1 Then
                    ListView1.Items(x).SubItems(2).Text = "closed"
                    ListView1.Items(x).ImageIndex = AlertIcon()
                    ProcessEntryFail(ListView1.Items(x).Tag, dwx, Nothing)
                ElseIf InStr(isopen.ToUpper, "ERROR") = 1 Then
                    ListView1.Items(x).ImageIndex = AlertIcon()
                    ListView1.Items(x).SubItems(2).Text = isopen
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Only clears the entry's CurrentlyAlerted flag and leaves the row untouched. The flag is
    ''' cleared only when some row carries this id.
    ''' </summary>
    Private Sub cons2_noconnections(ByVal Server As String, ByVal CDevice As String, ByVal dw As DWGMod.DWEntries, ByVal id As Integer) Handles Cons2.NoConnections
        Dim x As Integer
        For x = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(x).Tag) = id Then
                DWMain.Entries(id).CurrentlyAlerted = False 'so we can be notified of another alert
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Unlike the Cons2 handler, this one also resets the row text and icon. It stops at the first
    ''' matching row.
    ''' </summary>
    Private Sub cons_noconnections(ByVal Server As String, ByVal CDevice As String, ByVal dw As DWGMod.DWEntries, ByVal id As Integer) Handles Cons.NoConnections
        Dim x As Integer
        For x = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(x).Tag) = id Then
                ListView1.Items(x).SubItems(2).Text = "no connections"
                ListView1.Items(x).ImageIndex = NormalIcon()
                DWMain.Entries(id).CurrentlyAlerted = False 'so we can be notified of another alert
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' A newly seen connection goes to ProcessEntryFail as a one-element message array of the form
    ''' "&lt;user&gt; is connected to &lt;server&gt; from &lt;device&gt;". The row then gets the
    ''' info icon instead of the alert icon.
    ''' </summary>
    Private Sub cons_ShowConnections(ByVal Server As String, ByVal CDevice As String, ByVal CUser As String, ByVal dw As DWGMod.DWEntries, ByVal id As Integer) Handles Cons.ShowConnections
        Dim x As Integer
        Dim s() As String = {Date.Now.ToString, CStr(Now), "CONNECTIONS", Server, CUser & " is connected to " & Server & " from " & CDevice}

        For x = 0 To ListView1.Items.Count - 1
            If Val(ListView1.Items(x).Tag) = id Then
                ListView1.Items(x).SubItems(2).Text = "*NEW*"
                Dim sx(0) As String
                sx(0) = CUser & " is connected to " & Server & " from " & CDevice
                ProcessEntryFail(id, dw, sx)

                ListView1.Items(x).ImageIndex = InfoIcon() 'PC
            End If
        Next

    End Sub


    Private Sub Proc_ProcessShort2(ByVal Devn As String, ByVal Procname As String, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries) Handles proc.ProcessShort2
        ' The index from GetLVIndexFromTag is used directly, with no check before indexing
        ' ListView1.Items.
        Dim x As Integer = GetLVIndexFromTag(Index)
        ListView1.Items(x).SubItems(2).Text = "Failed to Connect"
        ListView1.Items(x).ImageIndex = AlertIcon()
    End Sub

    Private Sub Proc2_ProcessShort2(ByVal Devn As String, ByVal Procname As String, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries) Handles proc2.ProcessShort2
        Dim x As Integer = GetLVIndexFromTag(Index)
        ListView1.Items(x).SubItems(2).Text = "Failed to Connect"
        ListView1.Items(x).ImageIndex = AlertIcon()
    End Sub

    ''' <summary>
    ''' A running process is reported as a success and shown as "Ok". A stopped process is shown as
    ''' "Not Running" and reported as a failure with no message lines.
    ''' </summary>
    Private Sub Proc_ProcessStatus(ByVal Devn As String, ByVal Procname As String, ByVal IsRunning As Boolean, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries) Handles proc.ProcessStatus
        Dim x As Integer
        For x = 0 To ListView1.Items.Count - 1

            If Val(ListView1.Items(x).Tag) = Index Then
                If IsRunning Then
                    ListView1.Items(x).SubItems(2).Text = "Ok"
                    ListView1.Items(x).ImageIndex = NormalIcon()
                    ProcessEntrySuccess(ListView1.Items(x).Tag, dw, True)
                Else
                    ListView1.Items(x).SubItems(2).Text = "Not Running"
                    ListView1.Items(x).ImageIndex = AlertIcon()
                    ProcessEntryFail(ListView1.Items(x).Tag, dw, Nothing)
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Shared list that GetALertIndex searches by string Tag.
    ''' </summary>
    Private Shared lv As ListView

    ''' <summary>
    ''' Returns the index of the first item whose Tag equals Alertstring, or -1. An empty list gives
    ''' -1 straight away, which is the same result the loop would give.
    ''' </summary>
    Private Shared Function GetALertIndex(ByVal Alertstring As String) As Integer


        If lv.Items.Count = 0 Then Return -1


        Dim i As Integer

        For i = 0 To lv.Items.Count - 1
            If (lv.Items(i).Tag = Alertstring) Then Return i
        Next

        Return -1
    End Function

    Private Sub Proc2_ProcessStatus(ByVal Devn As String, ByVal Procname As String, ByVal IsRunning As Boolean, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries) Handles proc2.ProcessStatus
        Dim x As Integer
        For x = 0 To ListView1.Items.Count - 1

            If Val(ListView1.Items(x).Tag) = Index Then
                If IsRunning Then
                    ListView1.Items(x).SubItems(2).Text = "Ok"
                    ListView1.Items(x).ImageIndex = NormalIcon()
                    ' False is passed where proc's handler passes True.
                    ProcessEntrySuccess(ListView1.Items(x).Tag, dw, False)
                Else
                    ListView1.Items(x).SubItems(2).Text = "Not Running"
                    ListView1.Items(x).ImageIndex = AlertIcon()
                    ProcessEntryFail(ListView1.Items(x).Tag, dw, Nothing)
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Splits Thecmd into a command and its arguments. For "notepad a.txt", the space is at 8, so
    ''' the command is "notepad" and parms is "a.txt". A leading quote keeps the quoted part, quotes
    ''' included, as the command, and the rest after the closing quote becomes parms with its
    ''' leading space. A missing closing quote is logged and nothing runs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub RunaCommand(ByVal thedev As String, ByVal Thecmd As String)
        'Thecmd contains a command and optional parameters
        Dim parms As String
        If Thecmd Is Nothing Then Exit Sub
        If Thecmd.Length = 0 Then Exit Sub
        Thecmd = Trim(Thecmd)
        Dim pos As Integer
        parms = Thecmd
        If InStr(Thecmd, Chr(34)) = 1 Then
            'we have a quote at the beginning
            pos = InStr(2, Thecmd, Chr(34))
            If pos = 0 Then
                Zaddtolog("Syntax error in command.  If entering a path with a white space, place double quotes around " & _
                          "the command, followed by any arguments to pass to this command")
                Exit Sub
            End If
            Thecmd = Mid(Thecmd, 1, pos)
            parms = Mid(parms, pos + 1, parms.Length)

        ElseIf InStr(Thecmd, " ") > 0 Then
            pos = InStr(Thecmd, " ")
            Thecmd = Mid(Thecmd, 1, pos - 1)
            parms = Mid(parms, pos + 1, parms.Length)
        Else
            parms = String.Empty
        End If


        'thecmd is the command
        'parms is the parameters
        If thedev.Length = 0 Then
            Dim psi As New System.Diagnostics.ProcessStartInfo(Thecmd)
            psi.WindowStyle = ProcessWindowStyle.Normal
            psi.Arguments = parms

            Process.Start(psi)
            Exit Sub
        End If
        ' For a remote device, clsRunCmd.Runit runs on its own thread, so this method returns
        ' without waiting for it.
        Dim ug As New clsRunCmd(thedev, Thecmd, parms)
        Dim th1 As New System.Threading.Thread(AddressOf ug.Runit)
        th1.Start()

    End Sub
    ''' <summary>
    ''' An action of "-" means none. For "\\srv1\c$\tools\run.bat /q", the next backslash is at 7,
    ''' so dev is "srv1" and sCmd is "c$\tools\run.bat /q". The "$" in the second position is then
    ''' turned into "c:\tools\run.bat /q". Text starting with "\\" but with no later backslash runs
    ''' nothing and logs nothing.
    ''' </summary>
    Private Sub RunAction(ByVal dw As DWGMod.DWEntries)
        Dim sCmd As String = dw.action
        If sCmd = "-" Then
            sCmd = String.Empty
        End If

        Dim dev As String = ""
        If sCmd.Length > 0 Then
            'parse it out. The syntax is \\DeviceName for a remote device
            ' if there is no \\ then the action is to run locally
            Dim loc As Integer = InStr(sCmd, "\\")
            If loc = 1 Then
                Dim pos As Integer = InStr(3, sCmd, "\")
                If pos > 0 Then
                    dev = Mid(sCmd, 1, pos - 1)
                    dev = Mid(dev, 3, dev.Length)
                    sCmd = Mid(sCmd, pos + 1, sCmd.Length)

                    ' Converts an administrative share prefix such as "d$" into a drive prefix
                    ' "d:".
                    If Mid(sCmd, 2, 1) = "$" Then sCmd = Mid(sCmd, 1, 1) & ":" & Mid(sCmd, 3, sCmd.Length)

                    'get the command itself.  This should be proceded by a \\devicename which we strip off
                    RunaCommand(dev, sCmd)

                    'assume that sCmd is the command to send and that dev is the name of the device
                    Zaddtolog("Running " & sCmd & " on " & dev)
                End If
            Else
                ' Local runs are logged before starting, while remote runs are logged after
                ' RunaCommand returns.
                Zaddtolog("Running " & sCmd & " locally")
                RunaCommand(dev, sCmd)
            End If

        End If
    End Sub

End Class
