Public Class zShutdown
    Private LastErrorCode As Integer
    '============Private Members
    Private TaskNumber As Integer
    Private Zcomputer As String
    Private ShutdownStatus As Integer
    '===========API DECLARATIONS
    Private Declare Function AbortSystemShutdown Lib "advapi32.dll" Alias "AbortSystemShutdownA" (ByVal lpMachineName As String) As Boolean
    Private Declare Function InitiateSystemShutdown Lib "advapi32.dll" Alias "InitiateSystemShutdownA" (ByVal lpMachineName As String, ByVal lpMessage As String, ByVal dwTimeout As Integer, ByVal bForceAppsClosed As Integer, ByVal bRebootAfterShutdown As Integer) As Boolean

    Private Declare Function OpenProcessToken Lib "advapi32.dll" (ByVal ProcessHandle As Integer, ByVal DesiredAccess As Integer, ByRef TokenHandle As Integer) As Integer
    Private Declare Function GetCurrentProcess Lib "kernel32" () As Integer
    Private Declare Function LookupPrivilegeValue Lib "advapi32.dll" Alias "LookupPrivilegeValueA" (ByVal lpSystemName As String, ByVal lpName As String, ByRef lpLuid As LUID) As Integer
    Private Declare Function AdjustTokenPrivileges Lib "advapi32.dll" (ByVal TokenHandle As Integer, ByVal DisableAllPrivileges As Integer, ByRef NewState As TP, ByVal BufferLength As Integer, ByRef PreviousState As TP, ByRef ReturnLength As Integer) As Integer


    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer

    Event ShowData1(ByVal Devicename As String, ByVal ShutdownStatus As String)
    ''' <summary>
    ''' This event carries the task number passed to InitiateShutdown so that callers can match each
    ''' result to its request.
    ''' </summary>
    Event ShowData(ByVal Devicename As String, ByVal ShutdownStatus As String, ByVal mytask As Integer)
    Private Structure LUID
        Dim lowpart As Integer
        Dim highpart As Integer
    End Structure

    Private Structure LUID_AND_ATTRIBUTES
        Dim pLuid As LUID
        Dim Attributes As Integer
    End Structure

    ''' <summary>
    ''' Matches the TOKEN_PRIVILEGES layout with room for a single privilege, so the field order and
    ''' sizes must not change.
    ''' </summary>
    Private Structure TP
        Dim Privc As Integer
        Dim Privileges As LUID_AND_ATTRIBUTES
    End Structure


    Private Tkpsaved As TP
    ReadOnly Property GetLastErrorcode() As Integer
        Get
            Return LastErrorCode
        End Get
    End Property
    Public Sub InitiateShutdown(ByVal ZCompname As String, ByVal Timeout As Integer, ByVal CloseAll As Boolean, ByVal Restrt As Boolean, ByVal tasknum As Integer)
        showmsg("Initiating Shutdown...")
        LastErrorCode = 0 'reset 

        TaskNumber = tasknum
        ' This must be set before Shutdown runs, because SetPrivilege looks up the privilege on
        ' Zcomputer and reports its events under that name.
        Zcomputer = ZCompname  'the computer being shut down
        Shutdown(ZCompname, Timeout, CloseAll, Restrt)  'Call to shut it down
    End Sub
    ReadOnly Property GetStatus() As String
        Get
            Return ShutdownStatus
        End Get
    End Property


    'Attempts to turn on the privilege needed to shut down a computer. If you don't have privilege needed, 
    'the shutdown attempt will fail if used against a remote computer.  If you attempt to shut down your own computer,
    'and this fails, you will simply have to shut it off manually.
    Public Function SetPrivilege(ByVal Priv As String) As Boolean
        Dim Success As Integer, lhProcToken As Integer, RC As Integer, TPOld As Integer
        Dim Tkp As New TP  'As TP

        showmsg("Checking Access...")
        ' Lets the form repaint before the token calls that follow.
        System.Windows.Forms.Application.DoEvents()


        'Get the process token of LB
        If OpenProcessToken(GetCurrentProcess, 40, lhProcToken) Then
            If LookupPrivilegeValue(Zcomputer, Priv, Tkp.Privileges.pLuid) > 0 Then
                Tkp.Privc = 1
                ' Attributes 2 is SE_PRIVILEGE_ENABLED, and Privc 1 says the TP holds exactly one
                ' privilege entry.
                Tkp.Privileges.Attributes = 2
                ' The token's previous privilege state is written into Tkpsaved so that
                ' ResetPrivilege can put it back later.
                Success = AdjustTokenPrivileges(lhProcToken, False, Tkp, Len(Tkpsaved), Tkpsaved, TPOld)
                ' AdjustTokenPrivileges can report success without granting the privilege, so the
                ' last error is what decides whether it took effect.
                RC = Err.LastDllError  'This returns a zero if things went OK
                If RC = 0 Then
                    System.Windows.Forms.Application.DoEvents()
                    Success = True
                    showmsg("Authorization OK.")
                Else
                    Success = False
                    RaiseEvent ShowData1(Zcomputer, "Not Authorized to shut this computer down." & Str(RC))
                End If
            End If
            CloseHandle(lhProcToken)
        Else
            showmsg("Not Authorized to shut this computer down.")
            RaiseEvent ShowData1(Zcomputer, "Not Authorized to shut this computer down." & Str(Err.LastDllError))
        End If
        ' When the privilege lookup fails, this returns False without raising any event.
        Return Success
    End Function
    'This should be run after the shutdown, or the privilege will be left turned on.
    Public Sub ResetPrivilege()

        Dim lhProcess As Integer, results As Integer, TPOld As Integer
        Dim Tkp As New TP
        ' Relies on the Tkpsaved filled in by SetPrivilege, so it only means something after
        ' SetPrivilege has run.
        OpenProcessToken(GetCurrentProcess, 40, lhProcess)
        results = AdjustTokenPrivileges(lhProcess, False, Tkpsaved, Len(Tkp), Tkp, TPOld)
        CloseHandle(lhProcess)
        If results = 0 Then
            RaiseEvent ShowData1("Error", "Return code " & Str(results) & " during reset privilege")
            showmsg("Return code " & Str(results) & " resetting Privilege.")
        End If

    End Sub

    ''' <summary>
    ''' This cancels a shutdown that is still inside its timeout and returns False if the API call
    ''' fails.
    ''' </summary>
    Public Function AbortShutdown(ByVal MachineName As String) As Boolean
        If AbortSystemShutdown(MachineName) Then
            Return True
        Else
            Return False
        End If

    End Function

    'COMMENTARY: This should be all you have to call to shut down a computer.
    Private Function Shutdown(ByRef Computer As String, ByVal Timeout As Integer, ByRef closeapps As Boolean, ByRef Reboot As Boolean) As Integer
        Dim closed As Boolean
        ' Len of Nothing is 0, so a missing name also takes the local path.
        If Len(Computer) = 0 Then
            'If there is no computer name, just shut'er down, so set the privelege level to shutdown
            closed = SetPrivilege("SeShutdownPrivilege")
            System.Windows.Forms.Application.DoEvents()
        Else
            System.Windows.Forms.Application.DoEvents()

            ' Then we're shutting down a remote computer, so set the privelege level to support remote shutdown
            closed = SetPrivilege("SeRemoteShutdownPrivilege")
            'wait 1 sec
            Sleep(1000)
        End If

        If closed Then

            System.Windows.Forms.Application.DoEvents()

            System.Windows.Forms.Application.DoEvents()

            ' The timeout is in seconds. CInt(True) is -1, which the API treats as TRUE, and False
            ' becomes 0.
            If InitiateSystemShutdown(Computer, "", Timeout, CInt(closeapps), CInt(Reboot)) Then

                System.Windows.Forms.Application.DoEvents()
                LastErrorCode = 0

                ResetPrivilege()  'turns off privilege that was turned on to do the shutdown
                RaiseEvent ShowData(Computer, "Shutdown initiated ", TaskNumber)
                RaiseEvent ShowData1(Computer, "Shutdown initiated")

            Else
                'Get the error code for the failed shutdown
                LastErrorCode = Err.LastDllError
                RaiseEvent ShowData(Computer, "shutdown Failed For " & Computer & " Code: " & Str(LastErrorCode), TaskNumber)
                System.Windows.Forms.Application.DoEvents()

                RaiseEvent ShowData1(Computer, "Shutdown failed error :" & ErrText(LastErrorCode))
            End If
        Else
            RaiseEvent ShowData(Computer, "Failed to shut down", TaskNumber)
            RaiseEvent ShowData1(Computer, "Failed to shutdown")
            System.Windows.Forms.Application.DoEvents()
        End If
    End Function

    Private Sub showmsg(ByRef s As String)
    End Sub
End Class
