Imports System.Diagnostics
''' <summary>
''' Reads one event log of a machine from the newest entry down and raises SendEventLog for every
''' entry of a wanted type that is newer than the days-back limit. The reading follows the
''' DevWatch W32Eventlogs; the event carries the log name and the task number, as Form1's
''' Evl_SendEventLog takes them.
''' </summary>
Public Class W32Eventlogs

    Public Event SendEventLog(ByVal Device As String, ByVal Eventlogtype As String, ByVal Status As String, ByVal zdate As String, ByVal ztime As String, ByVal zsource As String, ByVal Cat As String, ByVal EventID As String, ByVal comp As String, ByVal zUser As String, ByVal ztext As String, ByVal tasknumber As Integer)

    ''' <summary>
    ''' EventTypes holds the wanted type words run together as frmDetailedQuery3 builds them
    ''' ("error", "warning", "information", "audit_success", "audit_failure"); empty means every
    ''' type. DaysBack is the days-back text ("7 Days"); 0, "All Events" or -1 reads the whole log.
    ''' Returns the number of entries sent.
    ''' </summary>
    Public Function ReadLogs(ByVal device As String, ByVal EventlogType As String, ByVal EventTypes As String, ByVal DaysBack As String, ByVal tasknumber As Integer) As Integer
        Dim ev As EventLog
        Dim evlog As EventLogEntry
        Dim eventlen As Integer
        Dim sent As Integer = 0
        Dim e As String = ""
        Dim TheLimit As Date = Date.MinValue
        Dim days As Double

        If EventTypes IsNot Nothing Then e = EventTypes.ToUpper
        days = Val(DaysBack)
        If days > 0 Then TheLimit = Now.AddDays(-days)

        Try
            ev = New EventLog
            ev.MachineName = device
            ev.Log = EventlogType
            Dim myevents As EventLogEntryCollection = ev.Entries

            For eventlen = myevents.Count - 1 To 0 Step -1
                evlog = myevents.Item(eventlen)

                ' Entries are read newest first, so the first one older than the limit ends the log.
                If evlog.TimeGenerated < TheLimit Then Exit For

                If e.Length = 0 OrElse InStr(e, TypeWord(evlog.EntryType)) > 0 Then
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

                    RaiseEvent SendEventLog(device, EventlogType, evlog.EntryType.ToString, evlog.TimeGenerated.ToShortDateString, evlog.TimeGenerated.ToShortTimeString, evlog.Source.ToString, tcartype, evlog.EventID.ToString, evlog.MachineName, evlog.UserName, MMessage, tasknumber)
                    sent = sent + 1
                End If

                If (eventlen And 63) = 0 Then
                    If GLobals.GetTaskStatus(tasknumber) = GLobals.TaskStatuses.terminating Then Exit For
                End If
            Next
            ev.Close()

        Catch ex As Exception
            RaiseEvent SendEventLog(device, EventlogType, "*ERROR*" + ex.Message, "", "", "", "", "", "", "", "", tasknumber)
            GLobals.ZAddtolog("Error Reading Eventlogs on " + device)
        End Try
        Return sent
    End Function

    ''' <summary>
    ''' The word that frmDetailedQuery3 uses for each entry type.
    ''' </summary>
    Private Function TypeWord(ByVal t As EventLogEntryType) As String
        Select Case t
            Case EventLogEntryType.Error
                Return "ERROR"
            Case EventLogEntryType.Warning
                Return "WARNING"
            Case EventLogEntryType.SuccessAudit
                Return "AUDIT_SUCCESS"
            Case EventLogEntryType.FailureAudit
                Return "AUDIT_FAILURE"
            Case Else
                Return "INFORMATION"
        End Select
    End Function
End Class
