Imports System.Runtime.InteropServices
''' <summary>
''' The AT jobs of a server through NetScheduleJobAdd, NetScheduleJobEnum and NetScheduleJobDel.
''' EnumATJobs raises SHowData once per job; SchedJobb reports its result as ShowDatab.
''' </summary>
Public Class W32Schedulejobs

    Public Event SHowData(ByVal Device As String, ByVal commnd As String, ByVal daysofmonth As String, ByVal daysofweek As String, ByVal flags As String, ByVal jobid As Integer, ByVal jobtime As String, ByVal tasknumber As Integer)
    Public Event ShowDatab(ByVal output As String, ByVal tasknumber As Integer)

    Private Const ERROR_MORE_DATA As Integer = 234
    Private Const MAX_PREFERRED_LENGTH As Integer = -1
    Private Const JOB_RUN_PERIODICALLY As Integer = &H1
    Private Const JOB_EXEC_ERROR As Integer = &H2
    Private Const JOB_RUNS_TODAY As Integer = &H4
    Private Const JOB_NONINTERACTIVE As Integer = &H10

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> Private Structure AT_INFO
        Dim JobTime As IntPtr          ' milliseconds after midnight
        Dim DaysOfMonth As Integer     ' bit 0 = day 1
        Dim DaysOfWeek As Byte         ' bit 0 = Monday
        Dim Flags As Byte
        <MarshalAs(UnmanagedType.LPWStr)> Dim Command As String
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> Private Structure AT_ENUM
        Dim JobId As Integer
        Dim JobTime As IntPtr
        Dim DaysOfMonth As Integer
        Dim DaysOfWeek As Byte
        Dim Flags As Byte
        <MarshalAs(UnmanagedType.LPWStr)> Dim Command As String
    End Structure

    Private Declare Unicode Function NetScheduleJobAdd Lib "netapi32" (ByVal Servername As String, ByRef Buffer As AT_INFO, ByRef JobId As Integer) As Integer
    Private Declare Unicode Function NetScheduleJobDel Lib "netapi32" (ByVal Servername As String, ByVal MinJobId As Integer, ByVal MaxJobId As Integer) As Integer
    Private Declare Unicode Function NetScheduleJobEnum Lib "netapi32" (ByVal Servername As String, ByRef PointerToBuffer As IntPtr, ByVal PreferredMaximumLength As Integer, ByRef EntriesRead As Integer, ByRef TotalEntries As Integer, ByRef ResumeHandle As Integer) As Integer
    Private Declare Function NetApiBufferFree Lib "netapi32" (ByVal Buffer As IntPtr) As Integer

    ''' <summary>
    ''' Adds job Command on Server. DaysOfWeek and DaysOfMonth are bit masks, Flags the AT flags,
    ''' JobTime milliseconds after midnight. Returns the job id, or -1 on error.
    ''' </summary>
    Public Function SchedJobb(ByVal Server As String, ByVal Command As String, ByVal DaysOfWeek As Integer, ByVal DaysOfMonth As Integer, ByVal Flags As Integer, ByVal JobTime As Integer, ByVal tasknumber As Integer) As Integer
        Dim ai As AT_INFO
        Dim jobid As Integer
        Dim rc As Integer
        ai.Command = Command
        ai.DaysOfMonth = DaysOfMonth
        ai.DaysOfWeek = CByte(DaysOfWeek And &H7F)
        ai.Flags = CByte(Flags And &HFF)
        ai.JobTime = New IntPtr(JobTime)
        Try
            rc = NetScheduleJobAdd(UncName(Server), ai, jobid)
        Catch ex As Exception
            RaiseEvent ShowDatab(Server & vbTab & "ERROR " & ex.Message, tasknumber)
            Return -1
        End Try
        If rc <> 0 Then
            RaiseEvent ShowDatab(Server & vbTab & "ERROR " & rc.ToString & " " & ErrText(rc), tasknumber)
            Return -1
        End If
        RaiseEvent ShowDatab(Server & vbTab & "Job " & jobid.ToString & " added: " & Command, tasknumber)
        Return jobid
    End Function

    ''' <summary>
    ''' Raises SHowData for every job on Device. A failure gives one row with "ERROR".
    ''' </summary>
    Public Sub EnumATJobs(ByVal Device As String, ByVal tasknumber As Integer)
        Dim bufptr As IntPtr
        Dim eread, total As Integer
        Dim resumeh As Integer = 0
        Dim rc, i As Integer
        Dim recsize As Integer = Marshal.SizeOf(GetType(AT_ENUM))
        Try
            Do
                bufptr = IntPtr.Zero
                rc = NetScheduleJobEnum(UncName(Device), bufptr, MAX_PREFERRED_LENGTH, eread, total, resumeh)
                If rc = 0 Or rc = ERROR_MORE_DATA Then
                    For i = 0 To eread - 1
                        Dim ae As AT_ENUM = CType(Marshal.PtrToStructure(New IntPtr(bufptr.ToInt64 + i * recsize), GetType(AT_ENUM)), AT_ENUM)
                        RaiseEvent SHowData(Device, ae.Command, MonthDays(ae.DaysOfMonth), WeekDays(ae.DaysOfWeek), FlagText(ae.Flags), ae.JobId, _
                            TimeSpan.FromMilliseconds(ae.JobTime.ToInt64).ToString, tasknumber)
                    Next
                Else
                    RaiseEvent SHowData(Device, "ERROR " & rc.ToString & " " & ErrText(rc), "", "", "", 0, "", tasknumber)
                End If
                If bufptr <> IntPtr.Zero Then NetApiBufferFree(bufptr)
            Loop While rc = ERROR_MORE_DATA
        Catch ex As Exception
            RaiseEvent SHowData(Device, "ERROR " & ex.Message, "", "", "", 0, "", tasknumber)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes job JobNo on Device. Returns 0 or the error number.
    ''' </summary>
    Public Function DeleteJob(ByVal Device As String, ByVal JobNo As Integer) As Integer
        Try
            Return NetScheduleJobDel(UncName(Device), JobNo, JobNo)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Private Function UncName(ByVal s As String) As String
        If InStr(s, "\\") = 1 Then Return s
        Return "\\" & s
    End Function

    Private Function MonthDays(ByVal mask As Integer) As String
        Dim s As String = ""
        Dim i As Integer
        For i = 0 To 30
            If (mask And (1 << i)) <> 0 Then
                If s.Length > 0 Then s = s & ","
                s = s & (i + 1).ToString
            End If
        Next
        Return s
    End Function

    Private Function WeekDays(ByVal mask As Integer) As String
        Dim names() As String = {"Mon", "Tue", "Wed", "Thu", "Fri", "Sat", "Sun"}
        Dim s As String = ""
        Dim i As Integer
        For i = 0 To 6
            If (mask And (1 << i)) <> 0 Then
                If s.Length > 0 Then s = s & ","
                s = s & names(i)
            End If
        Next
        Return s
    End Function

    Private Function FlagText(ByVal f As Integer) As String
        Dim s As String = ""
        If (f And JOB_RUN_PERIODICALLY) <> 0 Then s = s & "Periodic "
        If (f And JOB_EXEC_ERROR) <> 0 Then s = s & "Error "
        If (f And JOB_RUNS_TODAY) <> 0 Then s = s & "Today "
        If (f And JOB_NONINTERACTIVE) <> 0 Then s = s & "Noninteractive "
        Return s.Trim
    End Function
End Class
