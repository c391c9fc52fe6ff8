Imports System.Management
''' <summary>
''' Starts a command on a device. On this machine the command is started directly; on another
''' machine it is created through WMI (Win32_Process.Create), with the stored credentials when
''' WMIGlobals.UseAuthentication is set. The returned text says "started" or "failed to start".
''' </summary>
Public Class WProcessLocal

    Public Function StartProcess(ByVal Dev As String, ByVal Cmd As String, ByVal Args As String) As String
        Dim CmdLine As String = Cmd
        If Len(Args) > 0 Then CmdLine = Cmd & " " & Args

        If IsThisMachine(Dev) Then
            Try
                Dim p As Process = Process.Start(Cmd.Trim(ControlChars.Quote), Args)
                If p Is Nothing Then Return "Process " & CmdLine & " started on " & Dev & "."
                Return "Process " & CmdLine & " started on " & Dev & ". Process id " & p.Id.ToString
            Catch ex As Exception
                Return "Process " & CmdLine & " failed to start on " & Dev & ". " & ex.Message
            End Try
        End If

        Try
            Dim mySc As ManagementScope = GetScope(Dev)
            mySc.Connect()
            Dim pclass As New ManagementClass(mySc, New ManagementPath("Win32_Process"), Nothing)
            Dim inparms As ManagementBaseObject = pclass.GetMethodParameters("Create")
            inparms("CommandLine") = CmdLine
            Dim outparms As ManagementBaseObject = pclass.InvokeMethod("Create", inparms, Nothing)
            Dim rc As Integer = CInt(outparms("ReturnValue"))
            If rc = 0 Then
                Return "Process " & CmdLine & " started on " & Dev & ". Process id " & CStr(outparms("ProcessId"))
            End If
            Return "Process " & CmdLine & " failed to start on " & Dev & ". Return code " & rc.ToString
        Catch ex As Exception
            Return "Process " & CmdLine & " failed to start on " & Dev & ". " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' True for an empty name, ".", localhost, the loopback address and this computer's name.
    ''' </summary>
    Friend Shared Function IsThisMachine(ByVal Dev As String) As Boolean
        Dim d As String = Dev
        If d Is Nothing Then Return True
        d = d.Trim.TrimStart("\"c).ToUpper
        If d.Length = 0 Or d = "." Or d = "LOCALHOST" Or d = "127.0.0.1" Then Return True
        If d = Environment.MachineName.ToUpper Then Return True
        If d = System.Net.Dns.GetHostName.ToUpper Then Return True
        Return False
    End Function

    ''' <summary>
    ''' The WMI scope of \\Dev\root\cimv2, as the other WMI classes of the program build it.
    ''' </summary>
    Friend Shared Function GetScope(ByVal Dev As String) As ManagementScope
        Dim d As String = Dev.TrimStart("\"c)
        If WMIGlobals.UseAuthentication = True Then
            Dim MyConnectionOptions As New ConnectionOptions
            MyConnectionOptions.Username = zUserName
            MyConnectionOptions.Password = zPassWord
            Return New ManagementScope("\\" & d & "\root\cimv2", MyConnectionOptions)
        End If
        Return New ManagementScope("\\" & d & "\root\cimv2")
    End Function
End Class
