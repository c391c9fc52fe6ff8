Class WProcess
    Private Structure ProccessInfo

        Dim ProcessName As String
        Dim processID As Integer
        Dim ProcessUtil As Integer
    End Structure
    Public Shared dev As String
    Public Shared ProcessName As String
    Public Shared Index As Integer
    Public Shared dw As DWGMod.DWEntries
    Public Shared Event ProcessShort(ByVal Devn As String, ByVal Procname As String, ByVal dw As DWGMod.DWEntries)
    Public Shared Event ProcessShort2(ByVal Devn As String, ByVal Procname As String, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries)
    Public Shared Event ProcessStatus(ByVal Devn As String, ByVal Procname As String, ByVal IsRunning As Boolean, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries)
    Public Event ProcessString(ByVal Devn As String, ByVal procname As String, ByVal pid As String, ByVal Cpupcnt As String, ByVal CpuTime As String, ByVal MemUsg As String, ByVal Mods As String, ByVal mytask As Integer)
    Public Event ProcessString2(ByVal Devn As String, ByVal procname As String, ByVal pid As String, ByVal Cpupcnt As String, ByVal CpuTime As String, ByVal MemUsg As String, ByVal Mods As String, ByVal mytask As Integer)

    Public Shared Sub CheckProc2()
        Dim myproc() As System.Diagnostics.Process
        Dim x As System.Diagnostics.Process
        Dim Isok As Boolean
        Try
            myproc = System.Diagnostics.Process.GetProcesses(dev)
            Isok = False

            Dim CNT As Integer
            For Each x In myproc

                If x.ProcessName.ToUpper = ProcessName.ToUpper Then
                    Isok = True
                    Exit For

                End If
            Next
            RaiseEvent ProcessStatus(dev, ProcessName, Isok, Index, dw)

        Catch ex As Exception
            RaiseEvent ProcessShort2(dev, "ERROR " & ex.Message, Index, dw)
        End Try
    End Sub
    Public Sub CHeckProc(ByVal Devname As String, ByVal Procname As String, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries)
        Dim myproc() As System.Diagnostics.Process
        Dim x As System.Diagnostics.Process
        Dim Isok As Boolean
        Try
            myproc = System.Diagnostics.Process.GetProcesses(Devname)
            Isok = False

            Dim CNT As Integer
            For Each x In myproc

                If x.ProcessName.ToUpper = Procname.ToUpper Then
                    Isok = True
                    Exit For

                End If
            Next
            RaiseEvent ProcessStatus(Devname, Procname, Isok, Index, dw)

        Catch ex As Exception
            RaiseEvent ProcessShort2(Devname, "ERROR " & ex.Message, Index, dw)
        End Try
    End Sub
    Public Sub ShowProcs(ByVal Devname As String)
        Dim myproc() As System.Diagnostics.Process
        Dim x As System.Diagnostics.Process
        Try


            myproc = System.Diagnostics.Process.GetProcesses(Devname)
            Dim CNT As Integer
            For Each x In myproc

                RaiseEvent ProcessShort(Devname, x.ProcessName, dw)


            Next
        Catch ex As Exception
            RaiseEvent ProcessShort(Devname, "ERROR " & ex.Message, dw)
        End Try

    End Sub
    Public Function GetProcesses(ByVal DevName As String, ByVal mytask As Integer) As Boolean
        Dim myproc() As System.Diagnostics.Process
        Dim x As System.Diagnostics.Process
        Try
            myproc = System.Diagnostics.Process.GetProcesses(DevName)
            Dim CNT As Integer
            For Each x In myproc
                RaiseEvent ProcessString(DevName, x.ProcessName, x.Id.ToString, ProcTime(x, False), ProcTime(x, True), x.PrivateMemorySize.ToString, "N/A", mytask)
            Next
        Catch ex As Exception
            RaiseEvent ProcessString(DevName, "ERROR", ex.Message, "", "", "", "", mytask)
        End Try
    End Function

    Public Function GetProcessesf(ByVal DevName As String) As Boolean
        Dim myproc() As System.Diagnostics.Process
        Dim x As System.Diagnostics.Process
        Try
            myproc = System.Diagnostics.Process.GetProcesses(DevName)
            Dim CNT As Integer
            For Each x In myproc
                RaiseEvent ProcessString2(DevName, x.ProcessName, x.Id.ToString, ProcTime(x, False), ProcTime(x, True), x.PrivateMemorySize.ToString, "N/A", 0)
            Next
        Catch ex As Exception
            RaiseEvent ProcessString(DevName, "ERROR", ex.Message, "", "", "", "", 0)
        End Try
    End Function

    Private Shared Function ProcTime(ByVal p As System.Diagnostics.Process, ByVal total As Boolean) As String
        Try
            If total Then Return p.TotalProcessorTime.ToString
            Return p.PrivilegedProcessorTime.ToString
        Catch ex As Exception
            Return "N/A"
        End Try
    End Function
End Class
