''' <summary>
''' Logs a user on with a name, domain and password, impersonates that user on the calling thread,
''' and can start a process as that user. ImpersonateUser and ImpersonateUserWToken both call
''' LogonUser and duplicate the token at impersonation level. They keep the resulting context in
''' moImpersonationContext, which undoImpersonation later reverts. RunProcAs relies on
''' ImpersonateUserWToken handing back the primary logon token; it loads the user's profile with it,
''' launches the command through CreateProcessAsUser, and closes that token at the end.
''' </summary>
Module modImpersonate


    ''' <summary>
    ''' Shared by both impersonation functions and undoImpersonation; a second impersonation
    ''' replaces the stored context, so only the latest one can be undone.
    ''' </summary>
    Private moImpersonationContext As Security.Principal.WindowsImpersonationContext


    Private Const LOGON32_PROVIDER_WINNT35 As Integer = 1
    Private Const LOGON32_LOGON_NETWORK As Integer = 3
    Private Const LOGON32_LOGON_SERVICE As Integer = 5
    Private Const NORMAL_PRIORITY_CLASS As Long = &H20&
    Private Const SW_SHOWNORMAL As Integer = 1
    Public Const STARTF_USESTDHANDLES As Long = &H100
    Public Const STARTF_USESHOWWINDOW As Integer = &H1
    Public Const SW_HIDE As Integer = 0
    Public Const SW_SHOW As Integer = 5

    ' Declarations for creating a process as SomeoneElse
    Public Declare Auto Function LogonUser Lib "advapi32.dll" (ByVal lpszUsername As String,
    ByVal lpszDomain As String,
    ByVal lpszPassword As String,
    ByVal dwLogonType As Integer,
    ByVal dwLogonProvider As Integer,
    ByRef phToken As IntPtr) As Integer

    Public Declare Auto Function DuplicateToken Lib "advapi32.dll" (ByVal ExistingTokenHandle As IntPtr,
      ByVal ImpersonationLevel As Integer,
      ByRef DuplicateTokenHandle As IntPtr) As Integer

    Private Declare Ansi Function LoadUserProfile Lib "userenv.dll" (ByVal hToken As Integer, ByRef lpProfileInfo As PROFILEINFO) As Integer
    Private Declare Auto Function CreateEnvironmentBlock Lib "userenv.dll" (ByRef lpEnvironment As String, ByVal hToken As Integer, ByVal bInherit As Integer) As Integer
    Private Declare Auto Function CreateEnvironmentBlock1 Lib "userenv.dll" Alias "CreateEnvironmentBlock" (ByRef lpEnvironment As IntPtr, ByVal hToken As Integer, ByVal bInherit As Integer) As Integer


    Private Declare Ansi Function CreateProcessAsUser Lib "advapi32.dll" Alias "CreateProcessAsUserA" _
    (ByVal hToken As Integer,
    ByVal lpApplicationName As String,
    ByVal lpCommandLine As String,
    ByRef lpProcessAttributes As SECURITY_ATTRIBUTES,
    ByRef lpThreadAttributes As SECURITY_ATTRIBUTES,
    ByVal bInheritHandles As Boolean,
    ByVal dwCreationFlags As Integer,
    ByRef lpEnvironment As String,
    ByVal lpCurrentDirectory As String,
    ByRef lpStartupInfo As STARTUPINFO,
    ByRef lpProcessInformation As PROCESS_INFORMATION) As Integer

    Private Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer
    Private Declare Auto Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer


    Private Structure PROCESS_INFORMATION
        Public hProcess As Integer
        Public hThread As Integer
        Public dwProcessID As Integer
        Public dwThreadID As Integer
    End Structure

    Private Structure PROFILEINFO
        Public dwSize As Integer
        Public dwFlags As Integer
        Public lpUserName As String
        Public lpProfilePath As String
        Public lpDefaultPath As String
        Public lpServerName As String
        Public lpPolicyPath As String
        Public hProfile As Integer
    End Structure

    Private Structure SECURITY_ATTRIBUTES
        Public nLength As Integer
        Public lpSecurityDescriptor As Integer
        Public bInheritHandle As Integer
    End Structure

    Private Structure STARTUPINFO
        Public cb As Integer
        Public lpReserved As String
        Public lpDesktop As String
        Public lpTitle As String
        Public dwX As Integer
        Public dwY As Integer
        Public dwXSize As Integer
        Public dwYSize As Integer
        Public dwXCountChars As Integer
        Public dwYCountChars As Integer
        Public dwFillAttribute As Integer
        Public dwFlags As Integer
        Public wShowWindow As Integer
        Public cbReserved2 As Integer
        Public lpReserved2 As Integer
        Public hStdInput As Integer
        Public hStdOutput As Integer
        Public hStdError As Integer
    End Structure


    ''' <summary>
    ''' Logon type 2 (interactive) and provider 0 (default) are what both impersonation functions
    ''' pass to LogonUser.
    ''' </summary>
    Private LOGON32_LOGON_INTERACTIVE As Integer = 2
    Private LOGON32_PROVIDER_DEFAULT As Integer = 0, LOGON32_LOGON_BATCH As Int32 = 4

    ''' <summary>
    ''' Returns True only when LogonUser, DuplicateToken and Impersonate all succeed; on success the
    ''' thread stays impersonated until undoImpersonation is called. On the normal path both token
    ''' handles are closed before returning.
    ''' </summary>
    Public Function ImpersonateUser(ByVal userName As String, ByVal domain As String, ByVal password As String) As Boolean
        Dim returnValue As Boolean

        Try

            Dim tokenHandle As IntPtr, dupeTokenHandle As IntPtr
            Dim swic As System.Security.Principal.WindowsIdentity

            ' Call the LogonUser function to obtain the user token.
            If LogonUser(userName, domain, password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, tokenHandle) = 0 Then
                returnValue = False
                ' The Win32 error from the failed logon is written to the log together with
                ' ErrText's wording for it.
                Dim errNum As Integer = Runtime.InteropServices.Marshal.GetLastWin32Error
                ZAddtolog("Error during Impersonate (" & errNum.ToString & ") " & ErrText(errNum))
                errNum = 2
            Else

                ' Call the DuplicateToken function to duplicate the access token 
                ' for the user so the WindowsIdentity class can impersonate the user.
                If DuplicateToken(tokenHandle, 2, dupeTokenHandle) Then

                    swic = New System.Security.Principal.WindowsIdentity(dupeTokenHandle)
                    moImpersonationContext = swic.Impersonate()

                    If moImpersonationContext Is Nothing Then
                        returnValue = False
                    Else
                        returnValue = True
                    End If

                Else
                    returnValue = False
                End If
            End If
            ' A handle still at IntPtr.Zero was never opened, so it is skipped.
            If Not dupeTokenHandle.Equals(IntPtr.Zero) Then CloseHandle(dupeTokenHandle.ToInt32)
            If Not tokenHandle.Equals(IntPtr.Zero) Then CloseHandle(tokenHandle.ToInt32)
        Catch ex As Exception
            ' Any exception is rethrown with its full text inside the new message.
            Throw New Exception("Error Occured in ImpersonateUser() : " & ex.ToString)
        End Try

        ImpersonateUser = returnValue

    End Function


    Public Sub undoImpersonation()

        ' wraped this in a try as it leaves with a security violation if cancelled with the cancel button
        Try
            ' undo impersonation 
            moImpersonationContext.Undo()
        Catch ex As Exception
            ' Calling Undo while no context has been stored raises a NullReferenceException, which
            ' surfaces here wrapped; call this only after a successful impersonation.
            Throw New Exception("Error Occured in undoImpersonation() : " & ex.ToString)
        End Try

    End Sub

    Public Function GetIdentity() As String
        ' While impersonating, this reports the impersonated account rather than the process
        ' account.
        Return (Security.Principal.WindowsIdentity.GetCurrent().Name)
    End Function



    ''' <summary>
    ''' Does the same logon and impersonation as ImpersonateUser, but returns the original logon
    ''' token as an Integer, or 0 on failure. The duplicate is closed here. The returned token stays
    ''' open and the caller must close it, as RunProcAs does.
    ''' </summary>
    Public Function ImpersonateUserWToken(ByVal userName As String, ByVal domain As String, ByVal password As String) As Integer

        Try

            Dim tokenHandle As IntPtr, dupeTokenHandle As IntPtr
            Dim swic As System.Security.Principal.WindowsIdentity

            ' Call the LogonUser function to obtain the user token.
            If LogonUser(userName, domain, password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, tokenHandle) Then


            Else
                Return 0
            End If


            ' Call the DuplicateToken function to duplicate the access token 
            ' for the user so the WindowsIdentity class can impersonate the user.
            If DuplicateToken(tokenHandle, 2, dupeTokenHandle) Then

                swic = New System.Security.Principal.WindowsIdentity(dupeTokenHandle)
                moImpersonationContext = swic.Impersonate()
                CloseHandle(dupeTokenHandle.ToInt32())

                If moImpersonationContext Is Nothing Then
                    Return 0
                Else
                    Return tokenHandle.ToInt32()

                End If

            Else
                CloseHandle(tokenHandle.ToInt32())
                Return 0

            End If
        Catch ex As Exception
            Throw New Exception("Error Occured in ImpersonateUser() : " & ex.ToString)
        End Try

    End Function


    ''' <summary>
    ''' Starts sFile as a command line under sUser's account and returns True once the process is
    ''' created; failures are shown in a message box and return False. It does not wait for the
    ''' process to finish and leaves the calling thread impersonating.
    ''' </summary>
    Public Function RunProcAs(ByVal sFile As String, ByVal sUser As String, ByVal sPass As String, ByVal sDomain As String, ByVal bHide As Boolean) As Boolean

        Dim hToken As Integer
        Dim li As Long


        ' Impersonate user.

        Try
            ' A zero token means logon, duplication or impersonation failed; the exception thrown
            ' here is caught just below and turned into a message box.
            hToken = ImpersonateUserWToken(sUser, sDomain, sPass)
            If hToken = 0 Then
                li = Runtime.InteropServices.Marshal.GetLastWin32Error
                Throw New System.Exception("Error starting process. Details: " & CStr(li))
            End If


        Catch ex As Exception
            MsgBox("Error running as " & sDomain & "\" & sUser & "-" & ex.Message)
            RunProcAs = False


            Exit Function
        End Try

        ' Create process.
        Try

            Dim PI As PROCESS_INFORMATION


            Dim ui As PROFILEINFO

            ' dwSize must hold the structure's marshaled size for LoadUserProfile to accept it.
            ui.dwSize = Runtime.InteropServices.Marshal.SizeOf(ui)
            ui.lpUserName = sUser
            li = LoadUserProfile(hToken, ui)
            If li = 0 Then
                li = Runtime.InteropServices.Marshal.GetLastWin32Error
                Throw New System.Exception("Error starting process. Details: " & CStr(li))
            End If


            Dim slpEnv As String

            Dim ProcessAttributes As SECURITY_ATTRIBUTES
            Dim ThreadAttributes As SECURITY_ATTRIBUTES
            Dim StartupInfo As STARTUPINFO


            slpEnv = Space(200)
            slpEnv = String.Empty
            li = 1
            If li = 0 Then
                li = Runtime.InteropServices.Marshal.GetLastWin32Error
                Throw New System.Exception("Error starting process. Details: " & CStr(li))
            End If

            ProcessAttributes.nLength = Runtime.InteropServices.Marshal.SizeOf(ProcessAttributes)
            ' Both attribute blocks ask for inheritable handles with the default security
            ' descriptor (0).
            ProcessAttributes.bInheritHandle = 1
            ProcessAttributes.lpSecurityDescriptor = 0
            ThreadAttributes.nLength = Runtime.InteropServices.Marshal.SizeOf(ThreadAttributes)
            ThreadAttributes.bInheritHandle = 1
            ThreadAttributes.lpSecurityDescriptor = 0


            ' STARTF_USESHOWWINDOW makes the new process honour wShowWindow, which bHide sets to
            ' hidden or normal.
            StartupInfo.dwFlags = STARTF_USESHOWWINDOW
            StartupInfo.cb = Runtime.InteropServices.Marshal.SizeOf(StartupInfo)

            Dim sGeneral As String
            sGeneral = System.Environment.MachineName & "\default"

            If bHide Then
                StartupInfo.wShowWindow = SW_HIDE
            Else
                StartupInfo.wShowWindow = SW_SHOWNORMAL
            End If

            ' Places the window on the default desktop of the interactive window station.
            StartupInfo.lpDesktop = "winsta0\default"


            Try
                Dim tmp As String
                tmp = System.Windows.Forms.Application.ExecutablePath
                Dim parts() As String = tmp.Split("\"c)
                ' Keeps the folder of this executable, trailing backslash included: for
                ' "C:\Apps\LANBrowser.exe" the last part is 14 of 22 characters, leaving
                ' "C:\Apps\" as the working directory.
                tmp = Mid(tmp, 1, tmp.Length - parts(parts.Length - 1).Length)
                ' With no application name, sFile is parsed as the whole command line; slpEnv is
                ' passed as an empty string for the environment.
                li = CreateProcessAsUser(hToken, Nothing, sFile, ProcessAttributes, ThreadAttributes, 1, NORMAL_PRIORITY_CLASS, slpEnv, tmp, StartupInfo, PI)


            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            If li = 0 Then
                li = Runtime.InteropServices.Marshal.GetLastWin32Error
                Throw New System.Exception("Error starting process. Details: " & CStr(li))
            End If


            ' Waits at most 10 milliseconds, so the function returns while the process keeps
            ' running; its handles are then released.
            WaitForSingleObject(PI.hProcess, 10)

            CloseHandle(PI.hProcess)
            CloseHandle(PI.hThread)

            RunProcAs = True

        Catch ex As Exception
            MsgBox("Error running as " & sDomain & "\" & sUser & "-" & ex.Message)
            RunProcAs = False

        End Try
        ' Closes the logon token from ImpersonateUserWToken whether process creation succeeded or
        ' failed.
        CloseHandle(hToken)

    End Function
End Module
