Imports System.Management
''' <summary>
''' Lists, starts and ends the processes of a device. The processes of this machine are read
''' through System.Diagnostics.Process, as the DevWatch WProcess reads them; those of another
''' machine through WMI (Win32_Process), which gives the processor times and memory sizes that
''' Process cannot read remotely. Startit raises one ProcessString per process; a failure gives one
''' row with "ERROR" and the message.
''' </summary>
Public Class WProcess

    Public Event ProcessString(ByVal Devn As String, ByVal procname As String, ByVal pid As String, ByVal Cpupcnt As Object, ByVal CpuTime As String, ByVal MemUsg As String, ByVal pMemusg As String, ByVal baseprio As String, ByVal mytask As Integer)

    ''' <summary>
    ''' Row fields: total processor time, user processor time, private memory, base priority,
    ''' handle.
    ''' </summary>
    Public Sub Startit(ByVal DevName As String, ByVal mytask As Integer)
        Try
            If WProcessLocal.IsThisMachine(DevName) Then
                Dim pro As Process
                For Each pro In Process.GetProcesses()
                    Dim tot, usr, hnd As String
                    Try
                        tot = pro.TotalProcessorTime.ToString
                        usr = pro.UserProcessorTime.ToString
                        hnd = pro.Handle.ToString
                    Catch ex As Exception
                        tot = "N/A"
                        usr = "N/A"
                        hnd = "N/A"
                    End Try
                    RaiseEvent ProcessString(DevName, pro.ProcessName, pro.Id.ToString, tot, usr, pro.PrivateMemorySize64.ToString, pro.BasePriority.ToString, hnd, mytask)
                Next
                Exit Sub
            End If

            Dim mySc As ManagementScope = WProcessLocal.GetScope(DevName)
            mySc.Connect()
            Dim searcher As New ManagementObjectSearcher(mySc, New SelectQuery("Win32_Process"))
            Dim mo As ManagementObject
            For Each mo In searcher.Get()
                ' Kernel and user times come in 100-nanosecond units.
                Dim kern As Long = CLng(Val(CStr(mo("KernelModeTime"))))
                Dim usr As Long = CLng(Val(CStr(mo("UserModeTime"))))
                RaiseEvent ProcessString(DevName, CStr(mo("Name")), CStr(mo("ProcessId")), New TimeSpan(kern + usr).ToString, New TimeSpan(usr).ToString, CStr(mo("PrivatePageCount")), CStr(mo("Priority")), CStr(mo("Handle")), mytask)
            Next
        Catch ex As Exception
            RaiseEvent ProcessString(DevName, "ERROR", ex.Message, "", "", "", "", "", mytask)
        End Try
    End Sub

    ''' <summary>
    ''' Starts Cmd with Args on the device (see WProcessLocal).
    ''' </summary>
    Public Function StartProcess(ByVal Dev As String, ByVal Cmd As String, ByVal Args As String) As String
        Dim wp As New WProcessLocal
        Return wp.StartProcess(Dev, Cmd, Args)
    End Function

    ''' <summary>
    ''' Ends process Pid on the machine. The returned text holds "killed" on success.
    ''' </summary>
    Public Function KillProcess(ByVal MachineName As String, ByVal Pid As Integer) As String
        Try
            If WProcessLocal.IsThisMachine(MachineName) Then
                Process.GetProcessById(Pid).Kill()
                Return "Process " & Pid.ToString & " killed on " & MachineName
            End If

            Dim mySc As ManagementScope = WProcessLocal.GetScope(MachineName)
            mySc.Connect()
            Dim mo As New ManagementObject(mySc, New ManagementPath("Win32_Process.Handle=""" & Pid.ToString & """"), Nothing)
            Dim rc As Integer = CInt(mo.InvokeMethod("Terminate", New Object() {0}))
            If rc = 0 Then Return "Process " & Pid.ToString & " killed on " & MachineName
            Return "Unable to end process " & Pid.ToString & " on " & MachineName & ". Return code " & rc.ToString
        Catch ex As Exception
            Return "Unable to end process " & Pid.ToString & " on " & MachineName & ". " & ex.Message
        End Try
    End Function
End Class
