Imports System.Diagnostics
''' <summary>
''' Reads one event log of a machine from the highest index down, filters the entries and raises one
''' event per match. Done signals progress or the end of a scan.
''' </summary>
Class W32Eventlogs

    Event SendEventLogSource(ByVal Device As String, ByVal Status As String, ByVal zdate As String, ByVal ztime As String, ByVal zsource As String, ByVal Cat As String, ByVal EventID As String, ByVal comp As String, ByVal User As String, ByVal ztext As String, ByVal tasknumber As Integer, ByVal dw As DWGMod.DWEntries)

    Event SendEventLog(ByVal Device As String, ByVal Status As String, ByVal zdate As String, ByVal ztime As String, ByVal zsource As String, ByVal Cat As String, ByVal EventID As String, ByVal comp As String, ByVal User As String, ByVal ztext As String, ByVal tasknumber As Integer, ByVal dw As DWGMod.DWEntries)

    Event Done(ByVal Id As Integer, ByVal Status As Integer, ByVal dw As DWGMod.DWEntries)

    Dim TimeAdjuster As Integer

    ''' <summary>
    ''' Inputs for ReadLogsT, which takes no parameters, so set them before starting it.
    ''' </summary>
    Public TDevice, TEventlogType As String

    Public TEventtype As String

    Public TEventDate As String

    Public Tid As Integer

    Public TEventid As String

    Public DW As DWGMod.DWEntries

    ''' <summary>
    ''' Copies the T fields into locals first, so changes after this point do not affect the run.
    ''' Done is raised after every entry: 0 when processed, 1 when older than EventDate or after a
    ''' failed entry, and 2 when the scan fails.
    ''' </summary>
    Sub ReadLogsT()
        ' Wrapper for Eventlog Thread
        Dim SaveEventDate As New Date(2000, 1, 1)
        Dim locaTime As System.DateTime
        Dim tz As System.TimeZone = System.TimeZone.CurrentTimeZone
        Dim ts As System.TimeSpan

        locaTime = tz.ToLocalTime(SaveEventDate)


        ts = tz.GetUtcOffset(locaTime)
        'Get UTC offset, note NOT ALL countries/regions support UTC Time Zone offset and some vary with Daylight Saving Time, but the above lines work for non of these zones.

        Dim EventNum As Integer = 0
        Dim ev As EventLog
        Dim eventlen As Integer
        Dim evlog As EventLogEntry
        Dim Device As String = TDevice
        Dim EventlogType As String = TEventlogType
        Dim EventType As String = TEventtype
        Dim EventDate As String = TEventDate
        Dim tasknumber As Integer = Tid
        Dim eventID As String = TEventid

        ev = New EventLog

        Dim currentTimeZone As TimeZone = TimeZone.CurrentTimeZone


        Dim utcTime As DateTime
        utcTime = Now

        Dim e As String


        e = EventType

        ' Add on things like Audit Success and failure to compare against the
        ' Enum value

        If InStr(e.ToUpper, "AUDIT SUCCESS", CompareMethod.Binary) > 0 Then
            e = e & "SuccessAudit"
        End If
        If InStr(e.ToUpper, "AUDIT FAILURE", CompareMethod.Binary) > 0 Then
            e = e & "FailureAudit"
        End If


        ev.MachineName = Device

        Dim t As DateTime

        t = Now

        ev.Log = EventlogType

        ' Takes the UTC offset hours at the fixed date in 2000 and adds one if now is in daylight
        ' saving, so a zone at -5 in January gives -4 in summer. Minutes are dropped, so +5:30
        ' gives 5.
        TimeAdjuster = ts.Hours
        If currentTimeZone.IsDaylightSavingTime(t) Then
            TimeAdjuster = TimeAdjuster + 1
        End If

        Dim myevents As EventLogEntryCollection

        myevents = ev.Entries

        Dim logrec As Boolean

        ' Read the Event Log entries ....
        Try
            ' The date cutoff below assumes times fall as the index falls.
            For eventlen = myevents.Count - 1 To 0 Step -1

                logrec = True

                evlog = myevents.Item(eventlen)

                EventNum = EventNum + 1

                Try

                    Dim tcartype As String
                    ' Category and Message fall back to fixed text if reading them throws, so one
                    ' bad entry still gets reported.
                    Try
                        tcartype = evlog.Category.ToString
                    Catch ex As Exception
                        tcartype = "None"
                    End Try

                    Dim MMessage As String
                    Try
                        MMessage = evlog.Message.ToString
                    Catch ex As Exception
                        MMessage = "N/A"

                    End Try


                    ' Compares the date as text here. Exit Try leaves only this entry's Try, so
                    ' the loop goes on to older entries and raises Done 1 for each.
                    If EventDate > evlog.TimeGenerated().ToString Then
                        RaiseEvent Done(tasknumber, 1, DW)
                        Exit Try
                    End If


                    ' Filter By eventid - Number ONLY

                    If eventID.Length > 0 Then

                        ' An empty eventID turns the filter off. The ID is compared as decimal
                        ' text, so "0100" does not match 100.
                        If evlog.EventID.ToString = eventID Then
                            logrec = True
                        Else
                            logrec = False
                        End If

                    End If

                    ' Filter By Eventway

                    If logrec Then
                        ' EventType works as a list, so "Error,Warning" passes both types, since
                        ' only containment is tested.
                        If InStr(e.ToUpper, evlog.EntryType.ToString.ToUpper) <> 0 Then
                            RaiseEvent SendEventLog(Device, evlog.EntryType.ToString, NewDateTime(evlog.TimeGenerated()), NewTime(evlog.TimeWritten()), evlog.Source.ToString, tcartype, evlog.EventID.ToString, evlog.MachineName, evlog.UserName, MMessage, tasknumber, DW)
                        End If
                    End If
                    RaiseEvent Done(tasknumber, 0, DW)

                Catch ex As Exception
                    ' Re-reads the properties without the fallbacks. If Message throws again, the
                    ' exception reaches the outer Catch and the scan ends.
                    RaiseEvent SendEventLog(Device, evlog.EntryType.ToString, NewDateTime(evlog.TimeGenerated), NewTime(evlog.TimeWritten()), evlog.Source.ToString, evlog.Category.ToString, evlog.EventID.ToString, evlog.MachineName, evlog.UserName, evlog.Message.ToString, tasknumber, DW)

                    RaiseEvent Done(tasknumber, 1, DW)

                End Try
            Next

        Catch ex As Exception
            ' Errors travel in the Status argument as "*ERROR*" plus the message, with the other
            ' text fields empty.
            RaiseEvent SendEventLog(Device, "*ERROR*" + ex.Message, "", "", "", "", "", "", "", "", tasknumber, DW)
            RaiseEvent Done(tasknumber, 2, DW)
        End Try

    End Sub

    ''' <summary>
    ''' Works like ReadLogs but filters on source name instead of event id. Always returns 0, and
    ''' results arrive only through events.
    ''' </summary>
    Function ReadLogsSource(ByVal device As String, ByVal EventlogType As String, ByVal EventType As String, ByVal EventDate As String, Optional ByVal tasknumber As Integer = 0, Optional ByVal eventsource As String = "") As Integer


        Dim SaveEventDate As New Date(2000, 1, 1)
        Dim locaTime As System.DateTime
        Dim tz As System.TimeZone = System.TimeZone.CurrentTimeZone
        Dim ts As System.TimeSpan

        locaTime = tz.ToLocalTime(SaveEventDate)


        ts = tz.GetUtcOffset(locaTime)
        'Get UTC offset, note NOT ALL countries/regions support UTC Time Zone offset and some vary with Daylight Saving Time, but the above lines work for non of these zones.

        Dim EventNum As Integer = 0
        Dim ev As EventLog
        Dim eventlen As Integer
        Dim evlog As EventLogEntry

        ev = New EventLog

        Dim currentTimeZone As TimeZone = TimeZone.CurrentTimeZone


        Dim utcTime As DateTime
        utcTime = Now

        ev.MachineName = device

        Dim t As DateTime

        t = Now

        ev.Log = EventlogType

        TimeAdjuster = ts.Hours
        If currentTimeZone.IsDaylightSavingTime(t) Then
            TimeAdjuster = TimeAdjuster + 1
        End If

        Dim myevents As EventLogEntryCollection

        myevents = ev.Entries

        Dim logrec As Boolean

        ' Read the Event Log entries ....
        Dim e As String

        ' Add on things like Audit Success and failure to compare against the
        ' Enum value
        e = EventType

        If InStr(e.ToUpper, "AUDIT SUCCESS", CompareMethod.Binary) > 0 Then
            e = e & "SuccessAudit"
        End If
        If InStr(e.ToUpper, "AUDIT FAILURE", CompareMethod.Binary) > 0 Then
            e = e & "FailureAudit"
        End If

        Try
            For eventlen = myevents.Count - 1 To 0 Step -1

                logrec = True

                evlog = myevents.Item(eventlen)

                EventNum = EventNum + 1

                Try

                    Dim tcartype As String
                    Try
                        tcartype = evlog.Category.ToString
                    Catch ex As Exception
                        tcartype = "None"
                    End Try

                    Dim MMessage As String
                    Try
                        MMessage = evlog.Message.ToString
                    Catch ex As Exception
                        MMessage = "N/A"
                    End Try

                    ' EventDate is converted to a Date for this comparison, so it must parse in
                    ' the current culture. The first older entry ends the whole scan with Done 0.
                    If EventDate > evlog.TimeGenerated() Then
                        RaiseEvent Done(tasknumber, 0, DW)
                        Exit Function
                    End If

                    ' Filter By source

                    Dim tsource As String

                    ' The source match is exact apart from case.
                    tsource = evlog.Source.ToUpper
                    If Not tsource Is Nothing Then
                        If tsource.ToUpper = eventsource.ToUpper Then
                            logrec = True
                        Else
                            logrec = False
                        End If

                    End If

                    ' Filter By Eventway

                    If logrec Then
                        If InStr(e.ToUpper, evlog.EntryType.ToString.ToUpper) <> 0 Then
                            RaiseEvent SendEventLogSource(device, evlog.EntryType.ToString, NewDateTime(evlog.TimeGenerated()), NewTime(evlog.TimeWritten), evlog.Source.ToString, tcartype, evlog.EventID.ToString, evlog.MachineName, evlog.UserName, MMessage, tasknumber, DW)
                        End If
                    End If

                Catch ex As Exception
                    RaiseEvent SendEventLogSource(device, evlog.EntryType.ToString, NewDateTime(evlog.TimeGenerated), NewTime(evlog.TimeWritten()), evlog.Source.ToString, evlog.Category.ToString, evlog.EventID.ToString, evlog.MachineName, evlog.UserName, evlog.Message.ToString, tasknumber, DW)
                End Try
            Next
            RaiseEvent Done(tasknumber, 0, DW)
        Catch ex As Exception
            ' Done 3 is raised before the error event, so a receiver that stops on Done still gets
            ' the *ERROR* event after it.
            RaiseEvent Done(tasknumber, 3, DW)
            RaiseEvent SendEventLogSource(device, "*ERROR*" + ex.Message, "", "", "", "", "", "", "", "", tasknumber, DW)
            DWGMod.Zaddtolog("Error Reading Eventlogs on " + device + " " + ex.Message)

        End Try

    End Function
    ''' <summary>
    ''' Reads entries newer than EventDate, optionally of one event id, and raises SendEventLog for
    ''' those whose type is named in EventType. Always returns 0.
    ''' </summary>
    Function ReadLogs(ByVal device As String, ByVal EventlogType As String, ByVal EventType As String, ByVal EventDate As String, Optional ByVal tasknumber As Integer = 0, Optional ByVal eventID As String = "") As Integer


        Dim SaveEventDate As New Date(2000, 1, 1)
        Dim locaTime As System.DateTime
        Dim tz As System.TimeZone = System.TimeZone.CurrentTimeZone
        Dim ts As System.TimeSpan

        locaTime = tz.ToLocalTime(SaveEventDate)


        ts = tz.GetUtcOffset(locaTime)
        'Get UTC offset, note NOT ALL countries/regions support UTC Time Zone offset and some vary with Daylight Saving Time, but the above lines work for non of these zones.

        Dim EventNum As Integer = 0
        Dim ev As EventLog
        Dim eventlen As Integer
        Dim evlog As EventLogEntry

        ev = New EventLog

        Dim currentTimeZone As TimeZone = TimeZone.CurrentTimeZone


        Dim utcTime As DateTime
        utcTime = Now

        ev.MachineName = device

        Dim t As DateTime

        t = Now

        ev.Log = EventlogType

        TimeAdjuster = ts.Hours
        If currentTimeZone.IsDaylightSavingTime(t) Then
            TimeAdjuster = TimeAdjuster + 1
        End If

        Dim myevents As EventLogEntryCollection

        myevents = ev.Entries

        Dim logrec As Boolean

        ' Read the Event Log entries ....
        Dim e As String

        ' Add on things like Audit Success and failure to compare against the
        ' Enum value
        e = EventType

        If InStr(e.ToUpper, "AUDIT SUCCESS", CompareMethod.Binary) > 0 Then
            e = e & "SuccessAudit"
        End If
        If InStr(e.ToUpper, "AUDIT FAILURE", CompareMethod.Binary) > 0 Then
            e = e & "FailureAudit"
        End If

        Try
            For eventlen = myevents.Count - 1 To 0 Step -1

                logrec = True

                evlog = myevents.Item(eventlen)

                EventNum = EventNum + 1

                Try

                    Dim tcartype As String
                    Try
                        tcartype = evlog.Category.ToString
                    Catch ex As Exception
                        tcartype = "None"
                    End Try

                    Dim MMessage As String
                    Try
                        MMessage = evlog.Message.ToString
                    Catch ex As Exception
                        MMessage = "N/A"
                    End Try

                    If EventDate > evlog.TimeGenerated() Then
                        RaiseEvent Done(tasknumber, 0, DW)
                        Exit Function
                    End If

                    ' Filter By eventid - Number ONLY

                    If eventID.Length > 0 Then
                        If evlog.EventID.ToString = eventID Then
                            logrec = True
                        Else
                            logrec = False
                        End If
                    End If

                    ' Filter By Eventway

                    If logrec Then
                        If InStr(e.ToUpper, evlog.EntryType.ToString.ToUpper) <> 0 Then
                            RaiseEvent SendEventLog(device, evlog.EntryType.ToString, NewDateTime(evlog.TimeGenerated()), NewTime(evlog.TimeWritten), evlog.Source.ToString, tcartype, evlog.EventID.ToString, evlog.MachineName, evlog.UserName, MMessage, tasknumber, DW)
                        End If
                    End If

                Catch ex As Exception
                    RaiseEvent SendEventLog(device, evlog.EntryType.ToString, NewDateTime(evlog.TimeGenerated), NewTime(evlog.TimeWritten()), evlog.Source.ToString, evlog.Category.ToString, evlog.EventID.ToString, evlog.MachineName, evlog.UserName, evlog.Message.ToString, tasknumber, DW)

                End Try
            Next

            RaiseEvent Done(tasknumber, 0, DW)

        Catch ex As Exception
            RaiseEvent Done(tasknumber, 3, DW)
            RaiseEvent SendEventLog(device, "*ERROR*" + ex.Message, "", "", "", "", "", "", "", "", tasknumber, DW)
            DWGMod.Zaddtolog("Error Reading Eventlogs on " + device)
        End Try

    End Function


    ''' <summary>
    ''' Gives the short time in the current culture, such as "14:05" or "2:05 PM".
    ''' </summary>
    Private Function NewTime(ByVal mdatetime As DateTime) As String

        Return mdatetime.ToShortTimeString

    End Function

    ''' <summary>
    ''' The Date is converted implicitly to date-and-time text in the current culture, with no
    ''' time-zone shift applied.
    ''' </summary>
    Private Function NewDateTime(ByVal mdatetime As DateTime) As String

        Dim tz As System.TimeZone = System.TimeZone.CurrentTimeZone

        Dim t1 As New DateTime


        Return mdatetime
    End Function


End Class
