' Reads and writes the device watch list as a text file with one tab-separated line of 15 fields
' per entry: node, service, active flag, three parameters, description, popup flag, message
' recipient, mail user, action, interval, start time, end time and days of week. SaveAs and
' SaveEntries write out the shared DWMain.Entries array, SaveAs to a chosen path and SaveEntries
' to DWMain.ini under DWMain.DEFDir. LoadEntryList parses a file into an array the caller passes
' in. LoadFile and LoadEntries clear DWMain.Entries and hand each parsed entry to ShowDevices
' handlers. Flags are stored as Y/N and an empty recipient, mail user or action as "-", and
' loading reverses both.
Imports System.IO

Friend Class DWDeviceList


    ''' <summary>
    ''' Raised once per valid record by LoadFile and LoadEntries; those methods clear DWMain.Entries
    ''' and never refill it themselves, so any list built from a load comes from the handlers of
    ''' this event.
    ''' </summary>
    Public Event ShowDevices(ByRef Device As DWEntries)
    Sub New()
    End Sub

    ''' <summary>
    ''' Overwrites Filename (append is False) with every entry of DWMain.Entries in the 15-field
    ''' layout the loaders expect. Any failure, including DWMain.Entries being Nothing so its Length
    ''' cannot be read, is shown in a message box rather than thrown.
    ''' </summary>
    Public Sub SaveAs(ByVal Filename As String)
        Dim TextLine As String = ""
        Dim sw As StreamWriter = Nothing
        Dim append As Boolean
        Dim i As Integer
        Dim ActiveFlag As String, file As String

        Try
            file = Filename
            append = False
            sw = New StreamWriter(file, append)

            For i = 0 To DWMain.Entries.Length - 1
                TextLine = ""
                ' With on the array element works on the stored entry itself, so the "-"
                ' placeholders set below for empty SendMsgTo, mailuser and action remain in
                ' DWMain.Entries after saving.
                With DWMain.Entries(i)
                    TextLine = .node + vbTab
                    TextLine += .service + vbTab
                    If .Isactive Then ActiveFlag = "Y" Else ActiveFlag = "N"
                    TextLine += ActiveFlag & vbTab
                    TextLine = TextLine + .param1 + vbTab
                    TextLine = TextLine + .param2 + vbTab
                    TextLine = TextLine + .param3 + vbTab
                    TextLine = TextLine + .Description + vbTab
                    If .popup Then TextLine += "Y" & vbTab Else TextLine += "N" & vbTab
                    ' Empty values become "-" so no field is blank in the file; the loaders turn
                    ' "-" back into an empty string.
                    If .SendMsgTo = "" Then .SendMsgTo = "-"
                    TextLine = TextLine & .SendMsgTo & vbTab
                    If .mailuser = "" Then .mailuser = "-"
                    TextLine = TextLine & .mailuser & vbTab
                    If .action = "" Then .action = "-"
                    TextLine = TextLine & .action & vbTab
                    TextLine += DWMain.Entries(i).interval.ToString & vbTab
                    TextLine += (.starttime & vbTab)
                    TextLine += (.endtime & vbTab)
                    ' DaysOfWeek ends the line without a trailing tab, giving exactly 15 fields; a
                    ' tab inside any value would add a field and the line would be rejected on
                    ' load.
                    TextLine += (.DaysOfWeek)
                End With
                sw.WriteLine(TextLine)
                TextLine = ""
            Next
            sw.Close()
        Catch ex As Exception
            MsgBox("Save as failed:" & ex.Message)
        Finally
            ' Finally runs on success, failure or early exit, so the writer is closed in every
            ' case.
            If sw IsNot Nothing Then sw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Same layout and placeholder handling as SaveAs, but the target is always DWMain.ini in
    ''' DWMain.DEFDir, the file LoadEntries reads.
    ''' </summary>
    Public Sub SaveEntries()
        Dim TextLine As String = ""
        Dim sw As StreamWriter = Nothing
        Dim append As Boolean
        Dim i As Integer
        Dim ActiveFlag As String
        Dim FilePath As String

        Try
            FilePath = DWMain.DEFDir & "DWMain.ini"
            append = False
            sw = New StreamWriter(FilePath, append)
            If Not File.Exists(FilePath) Then
                Zaddtolog("SaveEntries:" & FilePath & " does not exist")
                Exit Sub
            End If

            For i = 0 To DWMain.Entries.Length - 1
                TextLine = ""
                With DWMain.Entries(i)
                    TextLine = .node & vbTab
                    TextLine &= .service & vbTab
                    If .Isactive Then ActiveFlag = "Y" Else ActiveFlag = "N"
                    TextLine &= ActiveFlag & vbTab
                    TextLine &= .param1 & vbTab
                    TextLine &= .param2 & vbTab
                    TextLine &= .param3 & vbTab
                    TextLine &= .Description & vbTab
                    If .popup Then TextLine &= "Y" & vbTab Else TextLine &= "N" & vbTab
                    If .SendMsgTo = "" Then .SendMsgTo = "-"
                    TextLine &= .SendMsgTo & vbTab
                    If .mailuser = "" Then .mailuser = "-"
                    TextLine &= .mailuser & vbTab
                    If .action = "" Then .action = "-"
                    TextLine &= .action & vbTab
                    TextLine += DWMain.Entries(i).interval.ToString & vbTab
                    TextLine &= .starttime & vbTab
                    TextLine &= .endtime & vbTab
                    TextLine += .DaysOfWeek
                End With
                sw.WriteLine(TextLine)
                TextLine = ""
            Next
            sw.Close()
        Catch ex As Exception
            MsgBox("SaveEntries:" & ex.Message)
        Finally
            If sw IsNot Nothing Then sw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Parses Filename into EntryArray and returns "Ok" or a message saying why it stopped. A
    ''' missing or empty file returns before EntryArray is touched. Otherwise the array is reset to
    ''' Nothing and grown one slot per record, so after a malformed line the caller keeps the
    ''' entries read before it along with the error text. Descriptions are stored as read, with no
    ''' service default.
    ''' </summary>
    Public Function LoadEntryList(ByVal Filename As String, ByRef EntryArray() As DWEntries) As String
        Dim FilePath As String
        Dim Entry As DWEntries
        Dim sr As StreamReader = Nothing
        Try
            FilePath = Filename
            If Not File.Exists(FilePath) Then
                LoadEntryList = "LoadEntries:" & FilePath & " does not exist"
                Exit Function
            End If
            sr = New StreamReader(FilePath)
            Dim files As New FileInfo(FilePath)
            ' The reader is already open here; Exit Function inside Try still runs Finally, which
            ' closes it.
            If files.Length = 0 Then
                LoadEntryList = "LoadEntries:" & FilePath & " is empty"
                Exit Function
            End If
            Dim i As Integer
            Dim ctr As Integer
            i = 0
            ctr = 0
            Dim line As String
            Dim strarray() As String
            EntryArray = Nothing
            Dim ams As String
            line = sr.ReadLine
            ' VB treats Nothing as equal to an empty string, so reading stops at end of file and
            ' also at the first blank line; later lines are ignored.
            While line <> Nothing
                strarray = line.Split(ControlChars.Tab)
                ' Only lines with exactly 15 tab-separated fields are accepted; here any other
                ' line ends the load with an error, whereas LoadFile and LoadEntries log it and
                ' continue.
                If strarray.Length = 15 Then
                    Entry.node = strarray(0)
                    Entry.service = strarray(1)
                    If strarray(2) = "Y" Then Entry.Isactive = True Else Entry.Isactive = False
                    Entry.param1 = strarray(3)
                    Entry.param2 = strarray(4)
                    Entry.param3 = strarray(5)
                    ' param4 is not stored in the file; each load stamps it with the current time
                    ' as text.
                    ams = Now.ToString : Entry.param4 = ams
                    Entry.Description = strarray(6)
                    If strarray(7) = "Y" Then Entry.popup = True Else Entry.popup = False
                    If strarray(8) <> "-" Then Entry.SendMsgTo = strarray(8) Else Entry.SendMsgTo = ""
                    If strarray(9) <> "-" Then Entry.mailuser = strarray(9) Else Entry.mailuser = ""
                    If strarray(10) <> "-" Then Entry.action = strarray(10) Else Entry.action = ""
                    Entry.interval = strarray(11)
                    ' Val gives 0 for an empty, zero or non-numeric interval, so "", "000000" and
                    ' "abc" all become "000030", while "000100" is kept.
                    If Entry.interval.Length = 0 Or Val(Entry.interval) = 0 Then
                        Entry.interval = "000030"
                    End If
                    Entry.starttime = strarray(12)
                    Entry.timeleft = GETTimeLeft(Entry.interval)
                    Entry.endtime = strarray(13)
                    Entry.DaysOfWeek = strarray(14)
                    Entry.intervalCtr = 0
                    Entry.CurrentlyAlerted = False
                    Entry.LastRun = ""
                Else
                    Zaddtolog(Filename & "-Record is Empty")
                    LoadEntryList = Filename & "-Record is Empty"
                    Exit Function
                End If
                ' ReDim Preserve copies the array on every record, growing it to ctr+1 slots; ctr
                ' counts the entries stored so far.
                ReDim Preserve EntryArray(ctr)
                EntryArray(ctr) = Entry
                ' Entry is reset so no value from this record carries into the next; the fields
                ' ClearEntry skips are reassigned for every accepted record.
                ctr += 1 : Entry = ClearEntry()
                line = sr.ReadLine
            End While
            sr.Close()
            LoadEntryList = "Ok"
        Catch ex As Exception
            LoadEntryList = "Load List: Error:" & ex.Message
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try
    End Function

    ''' <summary>
    ''' Loads any file. When initializing is True (the default), its path becomes
    ''' DWMain.CurrentDefault and DWMain.CurrentActive before the emptiness check, so an empty file
    ''' still becomes current while DWMain.Entries is left as it was. Otherwise DWMain.Entries is
    ''' cleared and each valid line is raised through ShowDevices, and malformed lines are logged
    ''' and skipped.
    ''' </summary>
    Public Sub LoadFile(ByVal filename As String, Optional ByVal initializing As Boolean = True)
        Dim Entry As DWEntries
        Dim FilePath As String
        Dim sr As StreamReader = Nothing
        Try
            FilePath = filename
            If Not File.Exists(FilePath) Then
                Zaddtolog("LoadEntries:" & FilePath & " does not exist")
                Exit Sub
            End If
            sr = New StreamReader(FilePath)
            If initializing Then
                DWMain.CurrentDefault = FilePath
                DWMain.CurrentActive = FilePath
            End If
            Dim files As New FileInfo(FilePath)
            If files.Length = 0 Then
                Zaddtolog("LoadEntries:" & FilePath & " is empty")
                Exit Sub
            End If
            Dim i As Integer
            i = 0
            DWMain.Entries = Nothing
            Dim line As String
            Dim strarray() As String
            Dim ams As String
            line = sr.ReadLine
            While line <> Nothing
                strarray = line.Split(ControlChars.Tab)
                If strarray.Length = 15 Then
                    Entry.node = strarray(0)
                    Entry.service = strarray(1)
                    If strarray(2) = "Y" Then Entry.Isactive = True Else Entry.Isactive = False
                    Entry.param1 = strarray(3)
                    Entry.param2 = strarray(4)
                    Entry.param3 = strarray(5)
                    ams = Now.ToString : Entry.param4 = ams
                    ' A "-" description is replaced with GetDefDesc for the entry's service;
                    ' LoadEntries applies the default to an empty description instead.
                    If strarray(6) = "-" Then strarray(6) = GetDefDesc(Entry.service)

                    Entry.Description = strarray(6)
                    If strarray(7) = "Y" Then Entry.popup = True Else Entry.popup = False
                    If strarray(8) <> "-" Then Entry.SendMsgTo = strarray(8) Else Entry.SendMsgTo = ""

                    If strarray(9) <> "-" Then Entry.mailuser = strarray(9) Else Entry.mailuser = ""
                    If strarray(10) <> "-" Then Entry.action = strarray(10) Else Entry.action = ""

                    Entry.interval = strarray(11)
                    If Entry.interval.Length = 0 Or Val(Entry.interval) = 0 Then
                        Entry.interval = "000030"
                    End If
                    Entry.starttime = strarray(12)
                    Entry.timeleft = GETTimeLeft(Entry.interval)
                    Entry.endtime = strarray(13)
                    Entry.DaysOfWeek = strarray(14)
                    Entry.intervalCtr = 0
                    Entry.CurrentlyAlerted = False
                    RaiseEvent ShowDevices(Entry)
                Else
                    Zaddtolog("Record is Empty")
                End If
                Entry = ClearEntry()
                line = sr.ReadLine
            End While
            sr.Close()
        Catch ex As Exception
            MsgBox("LoadFile: Error:" & ex.Message)
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Reads DWMain.ini from DWMain.DEFDir, the file SaveEntries writes, parsing as LoadFile does
    ''' apart from the description default. Initializing defaults to False here, so the current
    ''' paths change only when asked.
    ''' </summary>
    Public Sub LoadEntries(Optional ByVal Initializing As Boolean = False)
        Dim Entry As DWEntries
        Dim FilePath As String
        Dim sr As StreamReader = Nothing
        Try
            FilePath = DWMain.DEFDir & "DWMain.ini"
            If Not File.Exists(FilePath) Then
                Zaddtolog("LoadEntries:" & FilePath & " does not exist")
                Exit Sub
            End If
            sr = New StreamReader(FilePath)
            If Initializing Then
                DWMain.CurrentDefault = FilePath
                DWMain.CurrentActive = FilePath
            End If
            Dim files As New FileInfo(FilePath)
            If files.Length = 0 Then
                Zaddtolog("LoadEntries:" & FilePath & " is empty")
                Exit Sub
            End If
            Dim i As Integer
            i = 0
            DWMain.Entries = Nothing
            Dim line As String
            Dim strarray() As String
            Dim ams As String
            line = sr.ReadLine
            While line <> Nothing
                strarray = line.Split(ControlChars.Tab)
                If strarray.Length = 15 Then
                    Entry.node = strarray(0)
                    Entry.service = strarray(1)

                    If strarray(2) = "Y" Then Entry.Isactive = True Else Entry.Isactive = False
                    Entry.param1 = strarray(3)
                    Entry.param2 = strarray(4)
                    Entry.param3 = strarray(5)
                    ams = Now.ToString : Entry.param4 = ams
                    If strarray(6).Length = 0 Then strarray(6) = GetDefDesc(Entry.service)

                    Entry.Description = strarray(6)
                    If strarray(7) = "Y" Then Entry.popup = True Else Entry.popup = False
                    If strarray(8) <> "-" Then Entry.SendMsgTo = strarray(8) Else Entry.SendMsgTo = ""

                    If strarray(9) <> "-" Then Entry.mailuser = strarray(9) Else Entry.mailuser = ""
                    If strarray(10) <> "-" Then Entry.action = strarray(10) Else Entry.action = ""

                    Entry.interval = strarray(11)
                    If Entry.interval.Length = 0 Or Val(Entry.interval) = 0 Then
                        Entry.interval = "000030"
                    End If
                    Entry.starttime = strarray(12)
                    Entry.timeleft = GETTimeLeft(Entry.interval)
                    Entry.endtime = strarray(13)
                    Entry.DaysOfWeek = strarray(14)
                    Entry.intervalCtr = 0
                    Entry.CurrentlyAlerted = False
                    RaiseEvent ShowDevices(Entry)
                Else
                    Zaddtolog("Record is Empty")
                End If
                Entry = ClearEntry()
                line = sr.ReadLine
            End While
            sr.Close()
        Catch ex As Exception
            MsgBox("LoadEntries: Error:" & ex.Message)
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try

    End Sub

    Private Function GETTimeLeft(ByVal Interval As String) As Integer

    End Function

    ''' <summary>
    ''' Builds the blank entry the loaders assign after each line; it resets only the fields listed,
    ''' and the loaders set the other fields they use for every accepted record.
    ''' </summary>
    Private Function ClearEntry() As DWEntries

        With ClearEntry
            .node = "" : .service = "" : .action = ""
            .DaysOfWeek = "" : .endtime = "" : .interval = ""
            .intervalCtr = 0 : .mailuser = "" : .param1 = ""
            .param2 = "" : .param3 = "" : .popup = False
            .SendMsgTo = "" : .starttime = ""
        End With
    End Function
End Class
