Imports System.Runtime.InteropServices
''' <summary>
''' Reads the time of day of a server through NetRemoteTOD and reports it as GMT and as the
''' server's local time (GMT less the server's time zone offset).
''' </summary>
Public Class W32RemoteTOD

    Public Event SHowData(ByVal Server As String, ByVal GMTTime As String, ByVal LocalTime As String, ByVal tasknumber As Integer)

    <StructLayout(LayoutKind.Sequential)> Private Structure TIME_OF_DAY_INFO
        Dim tod_elapsedt As Integer
        Dim tod_msecs As Integer
        Dim tod_hours As Integer
        Dim tod_mins As Integer
        Dim tod_secs As Integer
        Dim tod_hunds As Integer
        Dim tod_timezone As Integer   ' minutes west of GMT, -1 when undefined
        Dim tod_tinterval As Integer
        Dim tod_day As Integer
        Dim tod_month As Integer
        Dim tod_year As Integer
        Dim tod_weekday As Integer
    End Structure

    Private Declare Unicode Function NetRemoteTOD Lib "netapi32" (ByVal UncServerName As String, ByRef BufferPtr As IntPtr) As Integer
    Private Declare Function NetApiBufferFree Lib "netapi32" (ByVal Buffer As IntPtr) As Integer

    ''' <summary>
    ''' Returns 0 or the error number. With SendData the result (or the error) is raised as
    ''' SHowData.
    ''' </summary>
    Public Function RemoteTimeOfDay(ByVal Server As String, ByVal SendData As Boolean, ByVal tasknumber As Integer) As Integer
        Dim bufptr As IntPtr = IntPtr.Zero
        Dim rc As Integer
        Dim sname As String = Server
        If InStr(sname, "\\") <> 1 Then sname = "\\" & sname
        Try
            rc = NetRemoteTOD(sname, bufptr)
            If rc <> 0 Then
                If SendData Then RaiseEvent SHowData(Server, "ERROR " & rc.ToString, ErrText(rc), tasknumber)
                Return rc
            End If
            Dim tod As TIME_OF_DAY_INFO = CType(Marshal.PtrToStructure(bufptr, GetType(TIME_OF_DAY_INFO)), TIME_OF_DAY_INFO)
            NetApiBufferFree(bufptr)
            Dim gmt As New DateTime(tod.tod_year, tod.tod_month, tod.tod_day, tod.tod_hours, tod.tod_mins, tod.tod_secs)
            Dim localt As String
            If tod.tod_timezone = -1 Then
                localt = "N/A"
            Else
                localt = gmt.AddMinutes(-tod.tod_timezone).ToString
            End If
            If SendData Then RaiseEvent SHowData(Server, gmt.ToString, localt, tasknumber)
            Return 0
        Catch ex As Exception
            If SendData Then RaiseEvent SHowData(Server, "ERROR", ex.Message, tasknumber)
            Return -1
        End Try
    End Function
End Class
