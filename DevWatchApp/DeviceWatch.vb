''' <summary>
''' Reads a local or remote event log and reports matching entries through events. DW is passed
''' through to every event unchanged.
''' </summary>
Friend Class W32Eventlogs
  Dim TimeAdjuster As Integer
  Public TDevice As String
  Public TEventlogType As String
  Public TEventtype As String
  Public TEventDate As String
  Public Tid As Integer
  Public TEventid As String
  Public DW As DWGMod.DWEntries
  ''' <summary>
  ''' Raised once per matching entry. Error rows carry "*ERROR*" followed by the message in Status,
  ''' with every other text field empty.
  ''' </summary>
  Public Event SendEventLog(ByVal Device As String, _
                            ByVal Status As String, _
                            ByVal zdate As String, _
                            ByVal ztime As String, _
                            ByVal zsource As String, _
                            ByVal Cat As String, _
                            ByVal EventID As String, _
                            ByVal comp As String, _
                            ByVal User As String, _
                            ByVal ztext As String, _
                            ByVal tasknumber As Integer, _
                            ByVal dw As DWGMod.DWEntries)
  ''' <summary>
  ''' Status is 0 when nothing matched, 1 when a match was found, 2 when ReadLogsT failed, and 3
  ''' when ReadLogs or ReadLogsSource failed.
  ''' </summary>
  Public Event Done(ByVal Id As Integer, ByVal Status As Integer, ByVal dw As DWGMod.DWEntries)

  Public Event SendEventLogSource(ByVal Device As String, _
                                  ByVal Status As String, _
                                  ByVal zdate As String, _
                                  ByVal ztime As String, _
                                  ByVal zsource As String, _
                                  ByVal Cat As String, _
                                  ByVal EventID As String, _
                                  ByVal comp As String, _
                                  ByVal User As String, _
                                  ByVal ztext As String, _
                                  ByVal tasknumber As Integer, _
                                  ByVal dw As DWGMod.DWEntries)
  ''' <summary>
  ''' Takes no arguments and reads its inputs from the T fields, which must be set before it runs.
  ''' </summary>
  Public Sub ReadLogsT()
    Dim ReadComputer, eDev As String
    Dim eCat As String
    Dim ReadEventlogType As String
    Dim ReadEventType As String
    Dim ReadEventDate As String
    Dim ReadEventID As String
    Dim eMsg As EventLogEntry
    Dim z As Integer
    Dim EventFound As Boolean
    Dim mydate As Date
    Dim t_adjust As TimeSpan
    Dim Ndate As Date
    Dim mytimezone As System.TimeZone
    Dim myEventids As EventLogEntryCollection
    Dim mylogs As EventLog
    Dim myid As Integer
    Dim atype As String
    Dim mytz As System.TimeZone = System.TimeZone.CurrentTimeZone
    Dim ct As Integer
    mylogs = New EventLog
    myid = Tid
    mydate = New Date(2000, 1, 1)
    mytimezone = System.TimeZone.CurrentTimeZone()
    ReadComputer = TDevice
    ReadEventlogType = TEventlogType
    ReadEventType = TEventtype
    ReadEventDate = TEventDate
    ReadEventID = TEventid
    ' The offset is taken at a fixed date so the result does not depend on today. The daylight
    ' saving hour is added separately below.
    t_adjust = mytimezone.GetUtcOffset(mytimezone.ToLocalTime(mydate))
    Dim ldate As Date, t_ldate As Date
    t_ldate = New Date

    ct = 0
    t_ldate = Now
    atype = ReadEventType
    ' EntryType.ToString gives "SuccessAudit" and "FailureAudit", so the enum names are appended.
    ' For example, "Audit Success" becomes "Audit SuccessSuccessAudit", which contains
    ' "SUCCESSAUDIT".
    If InStr(atype.ToUpper, "AUDIT SUCCESS") > 0 Then atype = atype & "SuccessAudit"
    If InStr(atype.ToUpper, "AUDIT FAILURE") > 0 Then atype = atype & "FailureAudit"
    mylogs.MachineName = ReadComputer
    EventFound = False
    t_ldate = Now
    mylogs.Log = ReadEventlogType
    ' Only whole hours are kept. For example, an offset of +5:30 gives 5, and a zone at -5 becomes
    ' -4 while daylight saving time is in effect now.
    TimeAdjuster = t_adjust.Hours
    If mytz.IsDaylightSavingTime(t_ldate) Then TimeAdjuster = TimeAdjuster + 1
    myEventids = mylogs.Entries
    Try
      ' Entries are walked from the newest index down to the oldest, so the first entry older than
      ' the cutoff ends the scan and every older entry is skipped.
      For z = myEventids.Count - 1 To 0 Step -1
        Dim isValid As Boolean = True

        eMsg = myEventids.Item(z)
        ct = ct + 1
        'make sure that category and message are valid...
        Try
          Try
            eCat = eMsg.Category.ToString
          Catch ex As Exception
            eCat = "None"
          End Try
          Try
            eDev = eMsg.Message.ToString
          Catch ex As Exception
            eDev = "N/A"
          End Try
          ' Both sides here are strings, so the order follows the text of the date in the current
          ' culture's format, not the calendar.
          If ReadEventDate > eMsg.TimeGenerated.ToString Then
            If EventFound = True Then
              RaiseEvent Done(myid, 1, DW)
              Exit Sub
            Else
              RaiseEvent Done(myid, 0, DW)
              Exit Sub
            End If
          End If
          ' A Nothing or empty ID means no ID filter. Otherwise the decimal text must match
          ' exactly, for example "7036".
          If Not ReadEventID Is Nothing Then
            If ReadEventID.Length > 0 Then
              If eMsg.EventID.ToString = ReadEventID Then
                isValid = True
              Else
                isValid = False
              End If

            End If
          End If
          If isValid = True Then
            ' This is a containment test, so atype may list several types, such as "Error
            ' Warning". Any nonzero InStr position counts as a match.
            If InStr(atype.ToString.ToUpper, eMsg.EntryType.ToString.ToUpper) Then
              RaiseEvent SendEventLog(ReadComputer, _
                                      eMsg.EntryType.ToString, _
                                      NewDateTime(eMsg.TimeGenerated), _
                                      NewTime(eMsg.TimeWritten), _
                                      eMsg.Source.ToString, _
                                      eCat, _
                                      eMsg.EventID.ToString, _
                                      eMsg.MachineName, _
                                      eMsg.UserName, _
                                      eDev, _
                                      myid, DW)

              EventFound = True
            End If
          End If
          ' Done is raised after every entry and again when the scan ends, so handlers must accept
          ' repeated calls for the same task.
          If EventFound = True Then
            RaiseEvent Done(myid, 1, DW)
          Else
            RaiseEvent Done(myid, 0, DW)
          End If
        Catch ex As Exception
          RaiseEvent SendEventLog(ReadComputer, _
                                  eMsg.EntryType.ToString, _
                                  NewDateTime(eMsg.TimeGenerated), _
                                  NewTime(eMsg.TimeWritten), _
                                  eMsg.Source.ToString, _
                                  eMsg.Category.ToString, _
                                  eMsg.EventID.ToString, _
                                  eMsg.MachineName, _
                                  eMsg.UserName, _
                                  eMsg.Message.ToString, _
                                  myid, DW)
          EventFound = True
        End Try
      Next z
    Catch ex As Exception
      RaiseEvent SendEventLog(ReadComputer, _
                              "*ERROR*" & ex.Message, _
                              "", _
                              "", _
                              "", _
                              "", _
                              "", _
                              "", _
                              "", _
                              "", _
                              myid, DW)
      RaiseEvent Done(myid, 2, DW)
    End Try

    If EventFound = True Then
      RaiseEvent Done(myid, 1, DW)
    Else
      RaiseEvent Done(myid, 0, DW)
    End If
  End Sub

  ''' <summary>
  ''' Works like ReadLogs but filters on the event source instead of the ID, and reports through
  ''' SendEventLogSource.
  ''' </summary>
  Public Function ReadLogsSource(ByVal device As String,
                               ByVal EventlogType As String,
                               ByVal EventType As String,
                               ByVal EventDate As String,
                               Optional ByVal tasknumber As Integer = 0,
                               Optional ByVal eventsource As String = "") As Integer
    Dim mydate As Date
    Dim t_adjust As TimeSpan
    Dim Ndate As Date
    Dim mytimezone As System.TimeZone
    Dim myEventids As EventLogEntryCollection
    Dim mylogs As EventLog = New EventLog
    Dim atype As String
    Dim mytz As System.TimeZone = System.TimeZone.CurrentTimeZone
    Dim z As Integer
    Dim eMsg As EventLogEntry
    Dim ctitle As String
    Dim currdate As Date
    Dim EventFound As Boolean
    Dim c As Integer
    Dim modms, ctext As String
    Dim iserr As Integer
    Dim i As Integer
    mydate = New Date(2000, 1, 1)
    mytimezone = System.TimeZone.CurrentTimeZone()
    t_adjust = mytimezone.GetUtcOffset(mytimezone.ToLocalTime(mydate))

    Dim ldate As Date, t_ldate As Date
    t_ldate = New Date

    c = 0
    t_ldate = Now
    mylogs.MachineName = device

    t_ldate = Now
    mylogs.Log = EventlogType
    TimeAdjuster = t_adjust.Hours
    If mytz.IsDaylightSavingTime(t_ldate) Then TimeAdjuster = TimeAdjuster + 1
    EventFound = False
    myEventids = mylogs.Entries
    atype = EventType
    If InStr(atype.ToUpper, "AUDIT SUCCESS") > 0 Then atype = atype & "SuccessAudit"
    If InStr(atype.ToUpper, "AUDIT FAILURE") > 0 Then atype = atype & "FailureAudit"
    Try
      For z = myEventids.Count - 1 To 0 Step -1
        Dim isValid As Boolean = True
        eMsg = myEventids.Item(z)
        c = c + 1

        Try
          Try
            ctitle = eMsg.Category.ToString
          Catch ex As Exception
            ctitle = "None"
          End Try
          Try
            ctext = eMsg.Message.ToString
          Catch ex As Exception

            ctext = "N/A"
          End Try
          currdate = eMsg.TimeGenerated
          ' The String is converted to a Date for this comparison. Text that cannot be read as a
          ' date throws, and the entry is then reported through the Catch below.
          If EventDate > currdate Then
            If EventFound = True Then
              RaiseEvent Done(tasknumber, 1, DW)
              Exit Function
            Else
              RaiseEvent Done(tasknumber, 0, DW)
              Exit Function
            End If
          End If
          ' The source is matched without regard to case. With the default empty eventsource, only
          ' entries whose source is empty match.
          modms = eMsg.Source.ToUpper
          If Not modms Is Nothing Then

            If modms.ToUpper = eventsource.ToUpper Then
              isValid = True
            Else
              isValid = False
            End If

          End If
          If isValid = True Then
            If InStr(atype.ToString.ToUpper, eMsg.EntryType.ToString.ToUpper) Then
              RaiseEvent SendEventLogSource(device, _
                            eMsg.EntryType.ToString, _
                            NewDateTime(eMsg.TimeGenerated), _
                            NewTime(eMsg.TimeWritten), _
                            eMsg.Source.ToString, _
                            ctitle, _
                            eMsg.EventID.ToString, _
                            eMsg.MachineName, _
                            eMsg.UserName, _
                            ctext, _
                            tasknumber, _
                            DW)

              EventFound = True
            End If
          End If
          If EventFound = True Then
            RaiseEvent Done(tasknumber, 1, DW)
          End If
        Catch ex As Exception
          RaiseEvent SendEventLogSource(device, _
                        eMsg.EntryType.ToString, _
                        NewDateTime(eMsg.TimeGenerated), _
                        NewTime(eMsg.TimeWritten), _
                        eMsg.Source.ToString, _
                        eMsg.Category.ToString, _
                        eMsg.EventID.ToString, _
                        eMsg.MachineName, _
                        eMsg.UserName, _
                        eMsg.Message.ToString, _
                        tasknumber, _
                        DW)
          EventFound = True
        End Try
      Next z
      If EventFound = True Then
        RaiseEvent Done(tasknumber, 1, DW)
      Else
        RaiseEvent Done(tasknumber, 0, DW)
      End If
    Catch ex As Exception

      ' Here the status 3 is raised before the error row, which is the reverse of the order in
      ' ReadLogsT.
      RaiseEvent Done(tasknumber, 3, DW)

      RaiseEvent SendEventLogSource(device, _
                              "*ERROR*" & ex.Message, _
                              "", _
                              "", _
                              "", _
                              "", _
                              "", _
                              "", _
                              "", _
                              "", _
                              tasknumber, DW)
      DWGMod.Zaddtolog("Error Reading Eventlogs on " & device & " " & ex.Message)
    End Try

  End Function
  Public Function ReadLogs(ByVal device As String,
                               ByVal EventlogType As String,
                               ByVal EventType As String,
                               ByVal EventDate As String,
                               Optional ByVal tasknumber As Integer = 0,
                               Optional ByVal eventID As String = "") As Integer
    Dim mydate As Date
    Dim t_adjust As TimeSpan
    Dim Ndate As Date
    Dim mytimezone As System.TimeZone
    Dim myEventids As EventLogEntryCollection
    Dim mylogs As EventLog = New EventLog
    Dim atype As String
    Dim mytz As System.TimeZone = System.TimeZone.CurrentTimeZone
    Dim z As Integer
    Dim eMsg As EventLogEntry
    Dim ctitle As String
    Dim currdate As Date
    Dim EventFound As Boolean
    Dim c As Integer
    Dim ctext As String
    Dim iserr As Integer
    Dim i As Integer
    mydate = New Date(2000, 1, 1)
    mytimezone = System.TimeZone.CurrentTimeZone()
    t_adjust = mytimezone.GetUtcOffset(mytimezone.ToLocalTime(mydate))

    Dim ldate As Date, t_ldate As Date
    t_ldate = New Date

    c = 0
    t_ldate = Now
    EventFound = False
    mylogs.MachineName = device

    t_ldate = Now
    mylogs.Log = EventlogType
    TimeAdjuster = t_adjust.Hours
    If mytz.IsDaylightSavingTime(t_ldate) Then TimeAdjuster = TimeAdjuster + 1
    myEventids = mylogs.Entries
    atype = EventType
    If InStr(atype.ToUpper, "AUDIT SUCCESS") > 0 Then atype = atype & "SuccessAudit"
    If InStr(atype.ToUpper, "AUDIT FAILURE") > 0 Then atype = atype & "FailureAudit"
    Try
      For z = myEventids.Count - 1 To 0 Step -1
        Dim isValid As Boolean = True
        eMsg = myEventids.Item(z)
        c = c + 1

        Try
          Try
            ctitle = eMsg.Category.ToString
          Catch ex As Exception
            ctitle = "None"
          End Try
          Try
            ctext = eMsg.Message.ToString
          Catch ex As Exception

            ctext = "N/A"
          End Try
          currdate = eMsg.TimeGenerated
          ' A Nothing EventDate turns off the date cutoff. Any other value must convert to a date.
          If Not EventDate Is Nothing Then
            If EventDate > currdate Then
              If EventFound = True Then
                RaiseEvent Done(tasknumber, 1, DW)
                Exit Function
              Else
                RaiseEvent Done(tasknumber, 0, DW)
                Exit Function
              End If
            End If
          End If

          If Not eventID Is Nothing Then
            If eventID.Length > 0 Then
              If eMsg.EventID.ToString = eventID Then
                isValid = True
              Else
                isValid = False
              End If
            End If
          End If
          If isValid = True Then
            If InStr(atype.ToString.ToUpper, eMsg.EntryType.ToString.ToUpper) Then
              RaiseEvent SendEventLog(device, _
                          eMsg.EntryType.ToString, _
                          NewDateTime(eMsg.TimeGenerated), _
                          NewTime(eMsg.TimeWritten), _
                          eMsg.Source.ToString, _
                          ctitle, _
                          eMsg.EventID.ToString, _
                          eMsg.MachineName, _
                          eMsg.UserName, _
                          ctext, _
                          tasknumber, _
                          DW)

              EventFound = True
              RaiseEvent Done(tasknumber, 1, DW)
            End If
          End If
        Catch ex As Exception
          RaiseEvent SendEventLog(device, _
                      eMsg.EntryType.ToString, _
                      NewDateTime(eMsg.TimeGenerated), _
                      NewTime(eMsg.TimeWritten), _
                      eMsg.Source.ToString, _
                      eMsg.Category.ToString, _
                      eMsg.EventID.ToString, _
                      eMsg.MachineName, _
                      eMsg.UserName, _
                      eMsg.Message.ToString, _
                      tasknumber, _
                      DW)
        End Try
      Next z
      ' The final status here is always 0, even when matches were reported. Each match has already
      ' raised status 1 above.
      RaiseEvent Done(tasknumber, 0, DW)
    Catch ex As Exception
      RaiseEvent Done(tasknumber, 3, DW)
      RaiseEvent SendEventLog(device, _
                              "*ERROR*" & ex.Message, _
                              "", _
                              "", _
                              "", _
                              "", _
                              "", _
                              "", _
                              "", _
                              "", _
                              tasknumber, DW)
      DWGMod.Zaddtolog("Error Reading Eventlogs on " & device)
    End Try

  End Function

  Private Function NewTime(ByVal mdatetime As Date) As String
    ' This uses the current culture's short time format.
    Return mdatetime.ToShortTimeString
  End Function
  Private Function NewDateTime(ByVal mdatetime As Date) As String
    Dim datezone As TimeZone = System.TimeZone.CurrentTimeZone()
    Dim currentdate As New Date

    ' The Date is converted to a String implicitly, using the current culture.
    Return mdatetime
  End Function
End Class

''' <summary>
''' Reports the last write time of a file on this machine or on a remote machine through its
''' administrative share.
''' </summary>
Friend Class W32FileModified
  Public Event ShowModified(ByVal Devname As String, ByVal id As Integer, ByVal Modtime As String, ByVal dwx As DWGMod.DWEntries)
  Public Event ShowModifiedInit(ByVal Devname As String, ByVal id As Integer, ByVal Modtime As String, ByVal dwx As DWGMod.DWEntries)
  Public ModDate As String
  Public DWID As Integer
  Public DWX As DWGMod.DWEntries
  Public Devname, Filename As String
  ''' <summary>
  ''' The debugger steps over this method.
  ''' </summary>
  <DebuggerStepThrough()>
  Public Sub CheckFileMod()
    Dim attr As IO.FileAttributes
    Dim t_tm As String
    Dim s_filename As String
    Try
      If Devname.ToUpper = DWMain.ThisMachine.ToUpper Then
        s_filename = Filename
        ' On the local machine a share-style path is turned back into a drive path. For example,
        ' "C$\logs\a.txt" becomes "C:\logs\a.txt".
        If InStr(s_filename, ":") <> 2 Then s_filename = Mid(s_filename, 1, 1) & ":" & Mid(s_filename, 3, s_filename.Length)
      Else
        s_filename = Filename
        ' On a remote machine the drive becomes its administrative share. For example,
        ' "C:\logs\a.txt" becomes "\\host\C$\logs\a.txt".
        If InStr(s_filename, ":") = 2 Then s_filename = Mid(s_filename, 1, 1) & "$" & Mid(s_filename, 3, s_filename.Length)
        s_filename = "\\" & Devname & "\" & s_filename
      End If
      ' The Date result is converted to a String. A missing path does not throw; the library
      ' returns a fixed placeholder time instead.
      t_tm = System.IO.File.GetLastWriteTime(s_filename)

      ' An empty or Nothing ModDate marks the first check, which reports through ShowModifiedInit.
      ' The caller sets ModDate.
      If ModDate Is Nothing Then
        RaiseEvent ShowModifiedInit(Devname, DWID, t_tm, Me.DWX)
      ElseIf ModDate.Length = 0 Then
        RaiseEvent ShowModifiedInit(Devname, DWID, t_tm, Me.DWX)
      Else
        RaiseEvent ShowModified(Devname, DWID, t_tm, Me.DWX)
      End If
      Exit Sub
    Catch ex As Exception
      ' Errors always go through ShowModified, even on the first check, with the text prefixed by
      ' "ERROR:".
      RaiseEvent ShowModified(Devname, DWID, "ERROR:" & ex.Message, Me.DWX)
    End Try
  End Sub
End Class
''' <summary>
''' Checks whether a page answers with status 200 and reports "Ok" or "Failed" through ShowHttpGet.
''' </summary>
Friend Class W32HTTP
  Public Event ShowHttpGet(ByVal Server As String, ByVal URL As String, ByVal TaskNum As Integer, ByVal dw As DWGMod.DWEntries)
  Public hServer, hUrl As String
  Public hIDNum As Integer
  Public dWe As DWGMod.DWEntries
  Public Sub httpGetPageT()
    Dim strUrl As String
    strUrl = "http://" & hServer & hUrl
    Dim oReq As Net.HttpWebRequest
    Dim oResp As Net.HttpWebResponse
    Try
      oReq = Net.WebRequest.Create(strUrl)
      ' By default, Option is set to true
      ' If you encounter large cookies, reading them may fail with a 
      ' runtime error stating "Request Too Long"  Set this to False 
      ' when using large cookie authentication to resolve the error.
      oReq.AllowAutoRedirect = False
      ' With redirects off, a 3xx answer comes back here and is reported as "Failed". Status codes
      ' of 400 and above throw and are reported with the exception message.
      oResp = oReq.GetResponse

      ' The website must return a status of OK (200), challenging sites may
      ' be used as needed.
      If oResp.StatusCode = 200 Then
        RaiseEvent ShowHttpGet(hServer, "Ok", hIDNum, Me.dWe)
      Else
        RaiseEvent ShowHttpGet(hServer, "Failed", hIDNum, Me.dWe)
      End If
      oResp.Close()
    Catch excp As Exception
      RaiseEvent ShowHttpGet(hServer, "Failed " & excp.Message, hIDNum, Me.dWe)
    End Try

  End Sub

  Public Sub httpGetPage(ByVal Server As String, ByVal Site As String, ByVal idNum As Integer, ByVal dw As DWGMod.DWEntries)
    Dim strUrl As String
    Dim sSrv As String
    strUrl = "http://" & Server & Site
    Dim oReq As Net.HttpWebRequest
    Dim oResp As Net.HttpWebResponse
    Dim port As Integer
    Try
      oReq = Net.WebRequest.Create(strUrl)
      ' By default, Option is set to true
      ' If you encounter large cookies, reading them may fail with a 
      ' runtime error stating "Request Too Long"  Set this to False 
      ' when using large cookie authentication to resolve the error.
      oReq.AllowAutoRedirect = False
      ' The URL already includes the port. Splitting it here only changes the server name passed
      ' to the event, so "web1:8080" is reported as "web1".
      port = InStr(Server, ":")
      If port > 0 Then
        sSrv = Mid(Server, port + 1, Server.Length)
        Server = Mid(Server, 1, port - 1)
      End If
      oResp = oReq.GetResponse

      ' The website must return a status of OK (200), challenging sites may
      ' be used as needed.
      If oResp.StatusCode = 200 Then
        RaiseEvent ShowHttpGet(Server, "Ok", idNum, dw)
      Else
        RaiseEvent ShowHttpGet(Server, "Failed", idNum, dw)
      End If
      oResp.Close()
    Catch excp As Exception
      RaiseEvent ShowHttpGet(Server, "Failed " & excp.Message, idNum, dw)

    End Try
  End Sub
End Class
