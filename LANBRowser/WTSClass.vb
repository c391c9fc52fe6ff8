' Wraps the Remote Desktop Services calls in wtsapi32 for a named server: it lists a server's
' sessions and processes, and it logs off, disconnects or messages one session. Each listing or
' session call opens its own server handle with the ANSI WTSOpenServerA, uses it, and closes it;
' handles and unmanaged addresses are carried in 32-bit Integers. The enumerations walk the array
' the API allocates by adding the record size to the address, and raise ShowData or ShowData2 once
' per record, tagged with the caller's task number. The buffer is then freed from its saved start
' address.
Imports System.Runtime.InteropServices
Imports ADODB
Public Class WTSClass


    ''' <summary>
    ''' Returns a server handle, or 0 on failure; every caller here treats any value of 0 or below
    ''' as failure.
    ''' </summary>
    Private Declare Function WTSOpenServer Lib "wtsapi32.dll" Alias "WTSOpenServerA" (ByVal servername As String) As Integer

    Private Declare Function WTSCloseServer Lib "wtsapi32.dll" (ByVal hServer As Integer) As Integer

    ''' <summary>
    ''' On success ppProcessInfo receives the address of an API-allocated array of pCount
    ''' WTS_PROCESS_INFO records, which must be released with WTSFreeMemory.
    ''' </summary>
    Private Declare Function WTSEnumerateProcesses Lib "wtsapi32.dll" Alias "WTSEnumerateProcessesA" (ByVal hServer As Integer, _
          ByVal Reserved As Integer, ByVal Version As Integer, ByRef ppProcessInfo _
           As Integer, ByRef pCount As Integer) As Integer

    ''' <summary>
    ''' On success ppSessionInfo receives the address of an API-allocated array of pCount
    ''' WTS_SESSION_INFO records, released later with WTSFreeMemory.
    ''' </summary>
    Private Declare Function WTSEnumerateSessions Lib "wtsapi32.dll" Alias "WTSEnumerateSessionsA" (ByVal hServer As Integer, _
          ByVal Reserved As Integer, ByVal Version As Integer, ByRef ppSessionInfo _
           As Integer, ByRef pCount As Integer) As Integer

    Private Declare Sub WTSFreeMemory Lib "wtsapi32.dll" (ByVal pMemory As Integer)

    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByVal ByvalDestination As Integer, _
                                   ByRef Source As Integer, ByVal length As Integer)

    Private Declare Function lstrlenA Lib "kernel32" (ByVal lpString As String) As Integer

    Private Declare Function lstrcpy Lib "kernel32" Alias "lstrcpyA" (ByVal lpString1 As String, ByVal lpString2 As Integer) As Integer


    <DllImport("wtsapi32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
        Private Shared Function WTSDisconnectSession(ByVal hServer As Integer, ByVal SessionId As Integer, ByVal bWait As Boolean) As Integer

        End Function

    <DllImport("wtsapi32.dll", SetLastError:=True)> _
        Private Shared Function WTSLogoffSession(ByVal hServer As Integer, ByVal SessionId As Integer, ByVal bWait As Boolean) As Integer
        End Function

    ''' <summary>
    ''' With bWait False the call returns at once and pResponse holds no answer from the user.
    ''' </summary>
    <DllImport("wtsapi32.dll", SetLastError:=True, CharSet:=CharSet.Unicode, EntryPoint:="WTSSendMessageW")> _
        Private Shared Function WTSSendMessage(ByVal hServer As Integer, ByVal SessionId As Integer, ByVal pTitle As String, ByVal TitleLength As Integer, _
        ByVal pMessage As String, ByVal MessageLength As Integer, ByVal Style As Integer, ByVal Timeout As Integer, ByRef pResponse As Integer, ByVal bWait As Boolean) As Integer
        End Function

    Private Declare Function WTSDisconnectSessionO Lib "wtsapi32" (ByRef hServer As Integer, ByVal SessionId As Integer, ByVal bWait As Boolean) As Boolean


    ''' <summary>
    ''' Field order must match the native record: session id, the address of the ANSI station name,
    ''' and the connect state. That makes three 4-byte fields, or 12 bytes per record, which is the
    ''' step GetWTSSessions2 uses to move through the array.
    ''' </summary>
    Private Structure WTS_SESSION_INFO
        Dim SessionID As Integer
        Dim pWinStationName As Integer
        Dim state As WTS_CONNECTSTATE_CLASS
    End Structure

    ''' <summary>
    ''' Ordinals 0 to 9 follow the native enumeration; StatusString maps these same numbers to text.
    ''' </summary>
    Private Enum WTS_CONNECTSTATE_CLASS
        WTSActive
        WTSConnected
        WTSConnectQuery
        WTSShadow
        WTSDisconnected
        WTSIdle
        WTSListen
        WTSReset
        WTSDown
        WTSInit
    End Enum


    ''' <summary>
    ''' Four 4-byte fields give 16 bytes per record; Processname holds the address of an ANSI name,
    ''' and pUserid holds the address of a binary SID or 0.
    ''' </summary>
    Private Structure WTS_PROCESS_INFO
        Dim sessionid As Integer
        Dim Processid As Integer
        Dim Processname As Integer
        Dim pUserid As Integer
    End Structure

    ''' <summary>
    ''' ShowData2 is raised once per process by GetWTSProcesses, and ShowData once per session by
    ''' GetWTSSessions2.
    ''' </summary>
    Public Event ShowData2(ByVal SourceMachine As String, ByVal Sessid As String, ByVal Machine As String, ByVal Processid As String, ByVal userid As String, ByVal mynumber As Integer)
    Public Event ShowData(ByVal sourcemachine As String, ByVal Sessid As String, ByVal Machine As String, ByVal State As String, ByVal mynumber As Integer)
    Const WTS_CURRENT_SERVER_HANDLE As Integer = 0
    Dim arrWTSSessions() As WTS_SESSION_INFO

    ''' <summary>
    ''' Logs the session off; returns 0 on success, otherwise the Win32 error code (2 on an
    ''' exception), as DisConnectSession does.
    ''' </summary>
    Public Function LogoffSession(ByVal Server As String, ByVal Sessionid As Integer) As Integer
        ' bWait True makes the call block until the logoff has finished; when the open fails, the
        ' error is returned before any close is needed.
        Try
            Dim winServer As Integer = WTSOpenServer(Server)
            If winServer <= 0 Then Return Marshal.GetLastWin32Error()
            Dim LastError As Integer = 0
            ' WTSLogoffSession returns nonzero on success, and SetLastError:=True keeps the error
            ' code readable right after a failure.
            If WTSLogoffSession(winServer, Sessionid, True) = 0 Then LastError = Marshal.GetLastWin32Error()
            WTSCloseServer(winServer)
            Return LastError
        Catch ex As Exception
            Return 2
        End Try
    End Function

    ''' <summary>
    ''' Shows a message box (OK only) in the session without waiting for the answer; returns 0 on
    ''' success, otherwise the Win32 error code (2 on an exception).
    ''' </summary>
    Public Function SendMessage(ByVal Server As String, ByVal Sessionid As Integer, ByVal Title As String, ByVal Msg As String) As Integer
        Try
            Dim winServer As Integer = WTSOpenServer(Server)
            If winServer <= 0 Then Return Marshal.GetLastWin32Error()
            Dim LastError As Integer = 0
            Dim response As Integer
            ' Lengths are in bytes; the strings go as UTF-16, two bytes per character.
            If WTSSendMessage(winServer, Sessionid, Title, Title.Length * 2, Msg, Msg.Length * 2, 0, 0, response, False) = 0 Then LastError = Marshal.GetLastWin32Error()
            WTSCloseServer(winServer)
            Return LastError
        Catch ex As Exception
            Return 2
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 when the disconnect succeeds, the Win32 error code when it fails, and 2 when an
    ''' exception is thrown after the open; bWait True makes the call wait for the disconnect to
    ''' finish.
    ''' </summary>
    Public Function DisConnectSession(Server As String, Sessionid As Integer) As Integer
        Dim winServer As Integer, Result As Integer, LastError As Integer

        Try
            winServer = WTSOpenServer(Server)
        Catch ex As Exception
            LastError = Marshal.GetLastWin32Error()
            Exit Function
        End Try

        Try
            If winServer > 0 Then
                Result = WTSDisconnectSession(winServer, Sessionid, True)
                ' A nonzero result means success; any other result takes the error code that the
                ' API recorded.
                If Result > 0 Then
                    LastError = 0
                Else
                    LastError = Marshal.GetLastWin32Error()
                End If

                Result = WTSCloseServer(winServer)
                Return LastError
            End If
        Catch ex As Exception
            Return 2
        End Try
    End Function
    ''' <summary>
    ''' Raises ShowData2 for each process on Server with its session id, process id and the owner's
    ''' SID string. A failed open does nothing, and a failed enumeration shows a message box instead
    ''' of raising events.
    ''' </summary>
    Public Sub GetWTSProcesses(Server As String, MyNumber As Integer)
        Dim winServer As Integer, Result As Integer
        Dim ppProcessInfo As Integer, pCount As Integer, procs As String

        winServer = WTSOpenServer(Server)
        Dim arrWTSProcesses() As WTS_PROCESS_INFO
        Dim rows As Integer, sroworg As Integer, srow As String, I As Integer
        Dim Strprocessname As String, sessid As String, Strprocessid As String
        Dim pname As IntPtr, UserID As String
        Dim TempProcess As WTS_PROCESS_INFO
        Dim ThisMachine As String

        If winServer > 0 Then
            'Get a pointer to the process array,  the number of sessions found
            Result = WTSEnumerateProcesses(winServer, 0, 1, ppProcessInfo, pCount)

            If Result = 0 Then
                MsgBox("An error occurred calling WTSEnumerateProcesses." & _
                    "  Check the Platform SDK error codes in the MSDN Documentation for more information.", MsgBoxStyle.Critical, "ERROR " & Err.LastDllError)
            Else
                ' The start address is kept here because ppProcessInfo is advanced inside the
                ' loop, and WTSFreeMemory needs the address the API returned.
                sroworg = ppProcessInfo
                ReDim arrWTSProcesses(pCount - 1)
                rows = pCount * Len(arrWTSProcesses(0))
                Dim arrWtsProcessestemp(pCount) As WTS_PROCESS_INFO

                For I = 0 To pCount - 1
                    Dim p As New IntPtr(ppProcessInfo)

                    ' Copies the one record that sits at the current address into a managed
                    ' structure.
                    TempProcess = CType(Marshal.PtrToStructure(p, GetType(WTS_PROCESS_INFO)), WTS_PROCESS_INFO)

                    sessid = TempProcess.sessionid

                    Strprocessid = TempProcess.Processid
                    pname = New IntPtr(TempProcess.Processname)
                    Strprocessname = Marshal.PtrToStringAnsi(pname)

                    ' SecurityIdentifier reads the binary SID at that address, and Value gives its
                    ' text form; processes with no SID report an empty string.
                    If TempProcess.pUserid <> 0 Then
                        UserID = New System.Security.Principal.SecurityIdentifier(New IntPtr(TempProcess.pUserid)).Value
                    Else
                        UserID = ""
                    End If
                    ThisMachine = Server
                    ' Both the source and the machine arguments carry Server, because a process
                    ' record has no station name.
                    RaiseEvent ShowData2(Server, sessid.ToString(), ThisMachine, Strprocessid, UserID, MyNumber)

                    ' Steps forward by one 16-byte record: with a base address of 1000, record 1
                    ' is read at 1016 and record 2 at 1032.
                    ppProcessInfo = ppProcessInfo + Len(TempProcess)
                Next

                'Release unmanaged memory
                WTSFreeMemory(sroworg)

            End If
        End If
        Dim rz As Integer


        rz = WTSCloseServer(winServer)

    End Sub

    ''' <summary>
    ''' Raises ShowData for each session on Server with its id, station name and state text; a
    ''' failed enumeration shows a message box, and a failed open does nothing.
    ''' </summary>
    Public Sub GetWTSSessions2(Server As String, MyNumber As Integer)
        Dim winServer As Integer, Result As Integer, ppSessionInfo As Integer, pCount As Integer
        Dim arrWTSSessions() As WTS_SESSION_INFO

        winServer = WTSOpenServer(Server)
        'Get a pointer to the session array, the number of sessions found

        If winServer > 0 Then
            Dim SessionID As String, State As String, WinStationName As String
            Dim rows As Integer, I As Integer, sroworg As Integer

            Result = WTSEnumerateSessions(winServer, 0, 1, ppSessionInfo, pCount)
            If Result = 0 Then
                MsgBox("An error occurred calling WTSEnumerateProcesses. " & _
                    "  ERROR " & Err.LastDllError)
            Else

                ' With zero sessions the loop is skipped, but the buffer is still freed below.
                If pCount > 0 Then
                    ' The start address is saved because ppSessionInfo is advanced in the loop and
                    ' must not be what WTSFreeMemory receives.
                    sroworg = ppSessionInfo
                    ReDim arrWTSSessions(pCount - 1)
                    rows = pCount * Len(arrWTSSessions(0))
                    For I = 0 To pCount - 1
                        Dim p As New IntPtr(ppSessionInfo)
                        Dim TmpSession As WTS_SESSION_INFO

                        TmpSession = CType(Marshal.PtrToStructure(p, GetType(WTS_SESSION_INFO)), WTS_SESSION_INFO)

                        ' The station name is read as ANSI because the sessions were listed
                        ' through the A entry point.
                        p = New IntPtr(TmpSession.pWinStationName)
                        WinStationName = Marshal.PtrToStringAnsi(p)

                        SessionID = TmpSession.SessionID
                        ' The numeric connect state becomes text, so a state of 4 is reported as
                        ' "Disconnected".
                        State = (StatusString(TmpSession.state))

                        RaiseEvent ShowData(Server, SessionID.ToString(), WinStationName, State, MyNumber)
                        ' Steps forward by one 12-byte record: with a base address of 2000,
                        ' session 1 is read at 2012.
                        ppSessionInfo = ppSessionInfo + Len(TmpSession)

                    Next
                End If

                'Release unmanaged memory
                WTSFreeMemory(sroworg)
            End If
            WTSCloseServer(winServer)
        End If
    End Sub

    ''' <summary>
    ''' Maps a connect-state ordinal from 0 to 9 to its name. Any other value matches no Case, so
    ''' the function returns Nothing and ShowData passes Nothing as the state.
    ''' </summary>
    Private Function StatusString(Statnum As Integer) As String

        Select Case Statnum
            Case 0
                Return ("Active")
            Case 1
                Return ("Connected")
            Case 2
                Return ("ConnectQuery")


                'WTSShadow  This value returned in Remote Desktop Services and Terminal Services.
            Case 3
                Return ("Shadow")
                'A Remote Desktop or terminal server session is active but the client has disconnected from it.
                'Also, a console session is in the process of disconnecting.
                'Remote Desktop Services and Terminal Services:  If a user is logged on to a disconnected session, the state returns to WTSActive.
            Case 4
                Return ("Disconnected")
                'A session is waiting for a client to connect.
            Case 5
                Return ("Idle")
                'This value returned in Windows Vista and Remote Desktop Services 
                'and Terminal Services Windows Server 2003 and Windows XP: 
                'A session is listening for connections.This state is not valid 
                'on unlicensed systems because they only allow a single session.
            Case 6
                Return ("Listen")

            Case 7
                Return ("Reset")
            Case 8
                Return ("Down")
                'WTSInit A session is initializing. 
            Case 9
                Return ("Init")
        End Select
    End Function

    Private Function GetWTSSessions() As WTS_SESSION_INFO()
        Dim winServer As Integer, Result As Integer, ppSessionInfo As Integer, pCount As Integer

        winServer = WTSOpenServer("workstation01.example")
        If winServer > 0 Then
            'Get a pointer to the session array, the number of sessions found
            Result = WTSEnumerateSessions(winServer, 0, 1, ppSessionInfo, pCount)
            If Result = 0 Then
                MsgBox("An error occurred calling WTSEnumerateProcesses." & _
                    "  Check the Platform SDK error codes in the MSDN Documentation for more information.", MsgBoxStyle.Critical, "ERROR " & Err.LastDllError)
            Else
                Dim arrWTSProcesses() As Integer
                Dim rows As Integer, p As IntPtr

                rows = pCount * GetWTSSessions.Length
                ReDim arrWTSProcesses(pCount - 1)
                p = New IntPtr(ppSessionInfo)
                Marshal.Copy(p, arrWTSProcesses, 0, rows)
                'Release unmanaged memory
                WTSFreeMemory(ppSessionInfo)
            End If
        End If

    End Function


    Public Function PointerToStringA(ByVal lpStringA As Integer) As String
        Return ("nothing")


    End Function

End Class
