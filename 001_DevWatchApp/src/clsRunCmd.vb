Imports System.Management
''' <summary>
''' Runs an entry's action on another device (RunAction with "\\device\command"): the command line
''' is created there through WMI (Win32_Process.Create), in the context the program runs in. The
''' outcome goes to the log.
''' </summary>
Class clsRunCmd
    Dim dev, cmd, args As String

    Public Sub New(ByVal device As String, ByVal cmdx As String, ByVal argx As String)
        dev = device
        cmd = cmdx
        args = argx
    End Sub

    Public Sub Runit()
        Dim CmdLine As String = cmd
        If Len(args) > 0 Then CmdLine = cmd & " " & args
        Try
            Dim mySc As New ManagementScope("\\" & dev & "\root\cimv2")
            mySc.Connect()
            Dim pclass As New ManagementClass(mySc, New ManagementPath("Win32_Process"), Nothing)
            Dim inparms As ManagementBaseObject = pclass.GetMethodParameters("Create")
            inparms("CommandLine") = CmdLine
            Dim outparms As ManagementBaseObject = pclass.InvokeMethod("Create", inparms, Nothing)
            Dim rc As Integer = CInt(outparms("ReturnValue"))
            If rc = 0 Then
                Zaddtolog("Action " & CmdLine & " started on " & dev & ". Process id " & CStr(outparms("ProcessId")))
            Else
                Zaddtolog("Action " & CmdLine & " failed to start on " & dev & ". Return code " & rc.ToString)
            End If
        Catch ex As Exception
            Zaddtolog("Action " & CmdLine & " failed to start on " & dev & ". " & ex.Message)
        End Try
    End Sub
End Class
