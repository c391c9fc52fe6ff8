Imports System.Management
''' <summary>
''' Samples the _Total processor counters of a remote machine twice and reports the load through
''' ShowCpuUtil.
''' </summary>
Class W32CpuUtil

    Event ShowCpuUtil(ByVal Devname As String, ByVal Entryid As Integer, ByVal CpuUtil As String, ByVal dw As DWGMod.DWEntries)

    Dim Devname As String
    Dim EntryID As Integer
    Dim dw As DWGMod.DWEntries
    Sub New(ByVal Dev As String, ByVal Eid As Integer, ByVal dwe As DWGMod.DWEntries)
        Devname = Dev
        EntryID = Eid
        dw = dwe
    End Sub

    ''' <summary>
    ''' The CpuUtil argument carries either whole-number percent text or an exception message. A
    ''' failed connect exits without raising anything.
    ''' </summary>
    Sub WMIUtil()

        Dim FileName As String

        Dim count As Integer

        Dim pin As Long

        Dim p1 As UInt64
        Dim p2 As UInt64
        Dim t1 As UInt64
        Dim t2 As UInt64
        Dim mobj As ManagementBaseObject
        Dim perc As Double
        Dim CpuUtil As String
        Dim zp1, zp2, zt1, zt2 As String

        Dim zoptions As ConnectionOptions
        Dim scope As ManagementScope

        Try


            'Use impersonation to get the right access from local system
            zoptions = New ConnectionOptions

            ' Raw counters are cumulative, so one sample gives no percentage and the load comes
            ' from the difference of two.
            FileName = "Win32_PerfRawData_PerfOS_Processor"

            Try
                zoptions.Username = ""
                zoptions.Password = ""
                zoptions.Impersonation = System.Management.ImpersonationLevel.Impersonate
                scope = New ManagementScope("\\" & Devname & "\root\cimv2")
            Catch ex As Exception
                RaiseEvent ShowCpuUtil(Devname, EntryID, ex.Message, dw)
            End Try


            Dim MachineOS As Object = Devname
            pin = 0

            Try
                scope.Connect()
            Catch ex As Exception
                Exit Sub
            End Try


            Dim qstring As String = "SELECT * FROM " & FileName & " Where Name='_Total'"

            Dim selquery As New SelectQuery(qstring)
            Dim GQ As New ObjectQuery(qstring)
            Dim OQSearch As New ManagementObjectSearcher(scope, selquery)

            For Each mobj In OQSearch.Get
                p1 = mobj.Properties("PercentProcessorTime").Value
                t1 = mobj.Properties("TimeStamp_Sys100NS").Value
            Next

            ' The one-second pause is the measuring window between the two samples.
            System.Threading.Thread.Sleep(1000)
            For Each mobj In OQSearch.Get
                p2 = mobj.Properties("PercentProcessorTime").Value
                t2 = mobj.Properties("TimeStamp_Sys100NS").Value
            Next

            zp1 = p1.ToString
            zt1 = t1.ToString
            zp2 = p2.ToString
            zt2 = t2.ToString

            ' The raw value counts idle time, so the busy share is one minus its rate. Example: an
            ' idle delta of 7,500,000 over a timestamp delta of 10,000,000 gives (1 - 0.75) * 100
            ' = 25.
            perc = (1 - ((Val(zp2) - Val(zp1)) / (Val(zt2) - Val(zt1)))) * 100
            If perc < 0 Then
                perc = 0
            End If
            CpuUtil = perc.ToString
            ' Truncates instead of rounding, so "37.84" becomes "37".
            count = InStr(CpuUtil, ".", CompareMethod.Binary)
            If count > 0 Then
                CpuUtil = Mid(CpuUtil, 1, count - 1)
            End If

            RaiseEvent ShowCpuUtil(Devname, EntryID, CpuUtil, dw)

        Catch ex As Exception
            RaiseEvent ShowCpuUtil(Devname, EntryID, ex.Message, dw)
        End Try

    End Sub

End Class
