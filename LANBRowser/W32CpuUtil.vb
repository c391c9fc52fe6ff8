' Samples processor load on a named computer through WMI and reports it as a whole-number
' percentage through the ShowCpuUtil event. Both methods connect to the target's root\cimv2
' namespace and read the raw _Total processor counter and its timestamp twice, one second apart.
' They derive the busy share from the change in those values. WMICPUUTIL takes the computer and
' task number as arguments and prefixes failures with ERROR:, while WMIUtil uses the Devname and
' EntryID fields. Both results and errors go out through the event, so callers must handle
' ShowCpuUtil rather than a return value.
Imports VB = Microsoft.VisualBasic
Imports System.Management


Public Class W32CpuUtil
    ''' <summary>
    ''' Raised with the device, the caller's task number, and either a percentage such as 37 or an
    ''' error text.
    ''' </summary>
    Public Event ShowCpuUtil(ByVal Devname As String, ByVal Entryid As Integer, ByVal CpuUtil As String)
    ''' <summary>
    ''' Used only by WMIUtil, as the target computer and the event tag.
    ''' </summary>
    Private Devname As String
    Private EntryID As Integer
    ''' <summary>
    ''' Measures CPU use on Dev and raises ShowCpuUtil tagged with TaskNumber; the call blocks for
    ''' about one second between samples.
    ''' </summary>
    Sub WMICPUUTIL(ByVal Dev As String, ByVal TaskNumber As Integer)
        Try
            Dim mgmtopt As New ConnectionOptions
            Dim percentProcessorTime, prevPercentProcessorTime, timeStamp_Sys100NS, prevTimeStamp_Sys100NS As UInt64
            Dim strClass As String
            Dim mngobj As ManagementBaseObject
            Dim scope As ManagementScope
            strClass = "Win32_PerfRawData_PerfOS_Processor"
            Try
                mgmtopt.Username = ""
                mgmtopt.Password = ""
                mgmtopt.Impersonation = System.Management.ImpersonationLevel.Impersonate
                ' Builds the WMI path for the remote computer, so Dev SRV1 gives
                ' \\SRV1\root\cimv2.
                scope = New ManagementScope("\\" & Dev & "\root\cimv2")
            Catch ex As Exception
                RaiseEvent ShowCpuUtil(Dev, TaskNumber, "ERROR:" & ex.Message)
            End Try
            Try
                ' A connection failure is reported and ends the method, so no sample is taken.
                scope.Connect()
            Catch ev As Exception
                RaiseEvent ShowCpuUtil(Dev, TaskNumber, "ERROR:" & ev.Message)
                Exit Sub
            End Try
        ' The _Total instance aggregates all processors, so the query yields one object, and the
        ' loops keep its values.
        Dim oq As String = "SELECT * FROM " & strClass & " Where Name='_Total'"
        Dim sq As New SelectQuery(oq)
        Dim moq As New ObjectQuery(oq)
        Dim mosrc As New ManagementObjectSearcher(scope, sq)
        Dim moc As ManagementObjectCollection
        moc = mosrc.Get()

        For Each mngobj In moc
            ' In this raw class, PercentProcessorTime is a counter that grows with idle time, in
            ' the same 100-nanosecond units as TimeStamp_Sys100NS.
            percentProcessorTime = mngobj.Properties("PercentProcessorTime").Value
            timeStamp_Sys100NS = mngobj.Properties("TimeStamp_Sys100NS").Value
        Next
        moc.Dispose()

        ' The one-second gap gives the counter differences a measurable span.
        System.Threading.Thread.Sleep(1000) ' let's wait a moment

        ' Reruns the same searcher; this second sample goes into the prev variables, so below they
        ' hold the later readings.
        moc = mosrc.Get()
        For Each mngobj In moc
            prevPercentProcessorTime = mngobj.Properties("PercentProcessorTime").Value
            prevTimeStamp_Sys100NS = mngobj.Properties("TimeStamp_Sys100NS").Value
        Next
        moc.Dispose()
        mosrc.Dispose()

        Dim percentPrcTime As String = percentProcessorTime.ToString
        Dim timeSys As String = timeStamp_Sys100NS.ToString
        Dim prevPercentPrcTime As String = prevPercentProcessorTime.ToString
        Dim prevTimeSys As String = prevTimeStamp_Sys100NS.ToString

        Dim cp_Total As Double
        ' The busy share is one minus the idle fraction over the interval: if the counter rises by
        ' 8,000,000 while the timestamp rises by 10,000,000, the result is (1 - 0.8) * 100 = 20.
        cp_Total = (1 - ((Val(prevPercentPrcTime) - Val(percentPrcTime)) / (Val(prevTimeSys) - Val(timeSys)))) * 100
        ' A negative result, which occurs when the counter rises more than the timestamp, is
        ' clamped to 0.
        If (cp_Total < 0) Then
            cp_Total = 0
        End If
        Dim dx As String

        ' Invariant culture keeps the decimal separator a period, which the truncation below
        ' searches for.
        dx = cp_Total.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Dim zi As Integer

            zi = InStr(dx, ".")
            ' Drops the fraction instead of rounding, so 20.9 is reported as 20.
            If zi > 0 Then
                dx = Mid(dx, 1, zi - 1)
            End If
            RaiseEvent ShowCpuUtil(Dev, TaskNumber, dx)
        Catch ex As Exception
            RaiseEvent ShowCpuUtil(Dev, TaskNumber, "ERROR:" & ex.Message)
            Return
        End Try

    End Sub
    ''' <summary>
    ''' Performs the same measurement as WMICPUUTIL but for the Devname and EntryID fields. Errors
    ''' are sent without the ERROR: prefix, and a failed connection returns without raising the
    ''' event at all.
    ''' </summary>
    Sub WMIUtil()
        Try
            Dim mgmtopt As New ConnectionOptions
            Dim percentProcessorTime, prevPercentProcessorTime, timeStamp_Sys100NS, prevTimeStamp_Sys100NS As UInt64
            Dim strClass As String
            Dim mngobj As ManagementBaseObject
            Dim scope As ManagementScope
            strClass = "Win32_PerfRawData_PerfOS_Processor"
            Try
                mgmtopt.Username = ""
                mgmtopt.Password = ""
                mgmtopt.Impersonation = System.Management.ImpersonationLevel.Impersonate
                scope = New ManagementScope("\\" & Devname & "\root\cimv2")
            Catch ex As Exception
                RaiseEvent ShowCpuUtil(Devname, EntryID, ex.Message)
            End Try
            Try
                scope.Connect()
            Catch ev As Exception
                Exit Sub
            End Try
            Dim oq As String = "SELECT * FROM " & strClass & " Where Name='_Total'"
            Dim sq As New SelectQuery(oq)
            Dim moq As New ObjectQuery(oq)
            Dim mosrc As New ManagementObjectSearcher(scope, sq)
            Dim moc As ManagementObjectCollection
            moc = mosrc.Get()

            For Each mngobj In moc
                percentProcessorTime = mngobj.Properties("PercentProcessorTime").Value
                timeStamp_Sys100NS = mngobj.Properties("TimeStamp_Sys100NS").Value
            Next

            moc.Dispose()
            System.Threading.Thread.Sleep(1000) ' let's wait a moment

            moc = mosrc.Get()
            For Each mngobj In moc
                prevPercentProcessorTime = mngobj.Properties("PercentProcessorTime").Value
                prevTimeStamp_Sys100NS = mngobj.Properties("TimeStamp_Sys100NS").Value
            Next
            moc.Dispose()
            mosrc.Dispose()

            Dim percentPrcTime As String = percentProcessorTime.ToString
            Dim timeSys As String = timeStamp_Sys100NS.ToString
            Dim prevPercentPrcTime As String = prevPercentProcessorTime.ToString
            Dim prevTimeSys As String = prevTimeStamp_Sys100NS.ToString

            Dim cp_Total As Double
            ' Uses the same idle-counter formula: the later sample minus the earlier one, divided
            ' by the elapsed timestamp, subtracted from one.
            cp_Total = (1 - ((Val(prevPercentPrcTime) - Val(percentPrcTime)) / (Val(prevTimeSys) - Val(timeSys)))) * 100
            If (cp_Total < 0) Then
                cp_Total = 0
            End If
            Dim dx As String

            dx = cp_Total.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Dim zi As Integer

            zi = InStr(dx, ".")
            If zi > 0 Then
                dx = Mid(dx, 1, zi - 1)
            End If
            RaiseEvent ShowCpuUtil(Devname, EntryID, dx)
        Catch ex As Exception
            RaiseEvent ShowCpuUtil(Devname, EntryID, ex.Message)
        End Try


    End Sub
End Class
