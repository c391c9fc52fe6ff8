' Reads a machine's uptime from the "System Up Time" performance counter for the given device name
' and splits it into days, hours, minutes and seconds. The text, or "ERROR" plus the exception
' message, is delivered through the ShowData event along with the caller's task id. It is not
' returned by the function, so callers must handle that event.
Imports System.Management

Public Class W32Sysup

    Public Event ShowData(ByVal Devname As String, ByVal dvalue As String, ByVal MyTasknumber As Integer)

    ''' <summary>
    ''' Devname is the machine name given to the counter. Taskid is passed back unchanged so the
    ''' event handler can match each answer to its request.
    ''' </summary>
    Public Function GetUpTime(ByVal Devname As String, ByVal Taskid As Integer) As String
        Try
            Using myGetSystemTime As New System.Diagnostics.PerformanceCounter("System", "System Up Time", "", Devname)
            Dim n As New TimeSpan
            Dim t As New TimeSpan
            Dim TicksLeft As Long = 0
            Dim Days As Integer = 0
            Dim Hours As Integer = 0
            Dim Minutes As Integer = 0
            Dim Secondy As Integer = 0
            Dim myres As String = ""
            Dim Myxy As Integer

            n = TimeSpan.FromSeconds(myGetSystemTime.NextValue)
            ' The first NextValue sample is discarded because a counter's first read can return 0.
            ' The value used is the one read 100 ms later.
            System.Threading.Thread.Sleep(100)
            t = TimeSpan.FromSeconds(myGetSystemTime.NextValue)

            ' TicksLeft holds ticks, 10,000,000 per second.
            TicksLeft = t.Ticks

            '1 day = 86400 seconds = 864000000000 ticks
            Dim xxo As String
            ' Each unit is taken off in turn: the quotient's text is cut before its decimal point
            ' to keep the whole part, and that many units are subtracted from TicksLeft. For 90062
            ' seconds this gives 1 day, 1 hour, 1 minute and 2 seconds.
            If TicksLeft > 864000000000 Then
                xxo = (TicksLeft / 864000000000.0).ToString
                Myxy = InStr(xxo, ".")
                If Myxy > 0 Then
                    xxo = Mid(xxo, 1, Myxy - 1)
                End If
                Days = CInt(Val(xxo))
                TicksLeft = TicksLeft - (Days * 864000000000)
            Else
                Days = 0
            End If

            If TicksLeft > 36000000000 Then
                xxo = (TicksLeft / 36000000000.0).ToString
                Myxy = InStr(xxo, ".")
                If Myxy > 0 Then
                    xxo = Mid(xxo, 1, Myxy - 1)
                End If
                Hours = CInt(Val(xxo))
                TicksLeft = TicksLeft - (Hours * 36000000000)
            Else
                Hours = 0
            End If

            If TicksLeft > 600000000 Then
                xxo = (TicksLeft / 600000000).ToString
                Myxy = InStr(xxo, ".")
                If Myxy > 0 Then
                    xxo = Mid(xxo, 1, Myxy - 1)
                End If
                Minutes = CInt(Val(xxo))
                TicksLeft = TicksLeft - (600000000L * Minutes)
            Else
                Minutes = 0
            End If

            If TicksLeft > 10000000 Then
                xxo = (TicksLeft / 10000000).ToString
                Myxy = InStr(xxo, ".")
                If Myxy > 0 Then
                    xxo = Mid(xxo, 1, Myxy - 1)
                End If
                Secondy = CInt(Val(xxo))
                TicksLeft = TicksLeft - (Secondy * 10000000L)
            Else
                Secondy = 0
            End If

            myres = Days.ToString & " days " & Hours.ToString & " hours " & Minutes.ToString & " minutes " & Secondy.ToString & " seconds"

            RaiseEvent ShowData(Devname, myres, Taskid)
            End Using

        Catch ex As Exception
            RaiseEvent ShowData(Devname, "ERROR " & ex.Message, Taskid)
        End Try

    End Function


End Class
