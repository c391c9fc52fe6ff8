Imports System.Runtime.InteropServices
''' <summary>
''' WTSD with the task-numbered enumeration that Form1's terminal services jobs use: the profile
''' settings (SetTSProfileString, GetTSProfileWord, WTS_CONFIG_CLASS...) and domain controller
''' lookups come from WTSD; EnumerateServers and EnumerateWTSSessionInfo here raise showservs and
''' showdata with the source machine and the task number.
''' </summary>
Public Class WTS
    Inherits WTSD

    Public Shadows Event showservs(ByVal Name As String, ByVal MyNumber As Integer)
    Public Shadows Event showdata(ByVal SourceMachine As String, ByVal host As String, ByVal Sessid As String, ByVal state As String, ByVal user As String, ByVal domain As String, ByVal c As String, ByVal d As String, ByVal MyNumber As Integer)

    ' WTS_INFO_CLASS values of the session details that showdata reports.
    Private Const WTSUserName As Integer = 5
    Private Const WTSDomainName As Integer = 7
    Private Const WTSClientName As Integer = 10
    Private Const WTSClientDirectory As Integer = 11

    <DllImport("wtsapi32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function WTSEnumerateServers(ByVal pDomainName As String, ByVal Reserved As Integer, ByVal Version As Integer, ByRef ppServerInfo As IntPtr, ByRef pCount As Integer) As Integer
    End Function
    <DllImport("wtsapi32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function WTSOpenServer(ByVal pServerName As String) As IntPtr
    End Function
    <DllImport("wtsapi32.dll")> _
    Private Shared Sub WTSCloseServer(ByVal hServer As IntPtr)
    End Sub
    <DllImport("wtsapi32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function WTSQuerySessionInformation(ByVal hServer As IntPtr, ByVal SessionId As Integer, ByVal WTSInfoClass As Integer, ByRef ppBuffer As IntPtr, ByRef pBytesReturned As Integer) As Boolean
    End Function
    <DllImport("wtsapi32.dll")> _
    Private Shared Sub WTSFreeMemory(ByVal pMemory As IntPtr)
    End Sub

    ''' <summary>
    ''' Raises showservs once for each terminal server of the domain of Host (the current domain
    ''' when Host is empty).
    ''' </summary>
    Public Overloads Sub EnumerateServers(ByVal Host As String, ByVal MyNumber As Integer)
        Dim count As Integer
        Dim ppdata As IntPtr
        Dim i As Integer
        Dim hservname As String = Host
        If Len(hservname) = 0 Then hservname = Nothing

        ' Reserved must be 0 and Version must be 1 for this API.
        ' A failure is noted in the task (the job thread must not end on it).
        Try
            If WTSEnumerateServers(hservname, 0, 1, ppdata, count) = 0 Then
                GLobals.AddTaskinfo(MyNumber, String.Format("WTSEnumerateServers error on {0}. Error Code: {1}.", _
                    Host, Marshal.GetLastWin32Error()))
                Exit Sub
            End If
        Catch ex As Exception
            GLobals.AddTaskinfo(MyNumber, "WTSEnumerateServers error on " & Host & ". " & ex.Message)
            Exit Sub
        End Try
        ' Each WTS_SERVER_INFO holds one pointer to the server name.
        For i = 0 To count - 1
            Dim namePtr As IntPtr = Marshal.ReadIntPtr(ppdata, i * IntPtr.Size)
            RaiseEvent showservs(Marshal.PtrToStringUni(namePtr), MyNumber)
        Next
        WTSFreeMemory(ppdata)
    End Sub

    ''' <summary>
    ''' Reads user, domain, client name and client directory of session Sessid on Host and raises
    ''' showdata with the session's station name (Machine) and state.
    ''' </summary>
    Public Overloads Sub EnumerateWTSSessionInfo(ByVal Host As String, ByVal State As String, ByVal Machine As String, ByVal Sessid As String, ByVal MyNumber As Integer)
        Dim hServer As IntPtr
        Try
            hServer = WTSOpenServer(Host)
        Catch ex As Exception
            RaiseEvent showdata(Host, "ERROR " & ex.Message, Sessid, State, "", "", "", "", MyNumber)
            Exit Sub
        End Try
        If hServer = IntPtr.Zero Then
            RaiseEvent showdata(Host, "ERROR " & Marshal.GetLastWin32Error().ToString, Sessid, State, "", "", "", "", MyNumber)
            Exit Sub
        End If
        Dim sid As Integer = CInt(Val(Sessid))
        Dim user As String = QuerySessionString(hServer, sid, WTSUserName)
        Dim domain As String = QuerySessionString(hServer, sid, WTSDomainName)
        Dim client As String = QuerySessionString(hServer, sid, WTSClientName)
        Dim clientdir As String = QuerySessionString(hServer, sid, WTSClientDirectory)
        WTSCloseServer(hServer)
        RaiseEvent showdata(Host, Machine, Sessid, State, user, domain, client, clientdir, MyNumber)
    End Sub

    Private Function QuerySessionString(ByVal hServer As IntPtr, ByVal sid As Integer, ByVal infoclass As Integer) As String
        Dim buffptr As IntPtr
        Dim blen As Integer
        Dim s As String = ""
        If WTSQuerySessionInformation(hServer, sid, infoclass, buffptr, blen) Then
            If blen > 0 Then s = Marshal.PtrToStringUni(buffptr)
            WTSFreeMemory(buffptr)
        End If
        Return s
    End Function

End Class
