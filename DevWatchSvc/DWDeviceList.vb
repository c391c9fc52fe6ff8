''' <summary>
''' Loads and saves watch entries kept as tab-separated text, one DWGMod.DWEntries record per line
''' of fifteen fields. LoadEntryList fills a caller-supplied array from any file and reports a
''' status string. LoadEntries reads DWMain.ini under DWGMod.DEFDir and hands each parsed record to
''' listeners through ShowDevices instead of storing it. SaveEntries writes the Entries array back
''' to DWMain.ini in the same field order. Both loaders derive timeleft from the interval through
''' GETTimeLeft and reset the working record with ClearEntry between lines, and "-" in the file
''' stands for an empty message target, mail user or action.
''' </summary>
Friend Class DWDeviceList
    ''' <summary>
    ''' Raised once per accepted line by LoadEntries; a handler may change the record, but the
    ''' loader clears it right after.
    ''' </summary>
    Public Event ShowDevices(ByRef Device As DWGMod.DWEntries)

    ''' <summary>
    ''' Returns "Ok" when every line was read, otherwise a message naming the file or the error; on
    ''' a missing or empty file EntryArray is left untouched.
    ''' </summary>
    Public Function LoadEntryList(ByVal Filename As String, ByRef EntryArray() As DWGMod.DWEntries) As String
        Try
            Dim FN As String
            FN = Filename
            If Not System.IO.File.Exists(FN) Then
                LoadEntryList = "LoadEntries:" & FN & " does not exist"
                Exit Function
            End If
            Using sr As New System.IO.StreamReader(FN)
            Dim fi As New System.IO.FileInfo(FN)
            ' Exit Function here still disposes the reader through the Using block.
            If fi.Length = 0 Then
                LoadEntryList = "LoadEntries:" & FN & " is empty"
                Exit Function
            End If
            Dim cntr As Integer
            Dim devctr As Integer = 0
            'Clear out current array:
            EntryArray = Nothing
            ' EntryArray is only cleared once the file is known to exist and hold data.
            Dim S As String
            S = sr.ReadLine
            Dim Entry As DWGMod.DWEntries
            Dim Strs() As String
            ' Comparing a String to Nothing with = treats Nothing as "", so the loop stops at the
            ' end of the file and also at the first blank line.
            While Not S = Nothing
                Strs = S.Split(vbTab)
                ' Any line without exactly fifteen fields ends the whole load with a "Record is
                ' Empty" message, keeping the rows already added to EntryArray.
                If Strs.Length = 15 Then
                    Entry.node = Strs(0)
                    Entry.service = Strs(1)
                    ' Only an uppercase "Y" turns the flag on; "y", "N" or anything else gives
                    ' False.
                    If Strs(2) = "Y" Then
                        Entry.Isactive = True
                    Else
                        Entry.Isactive = False
                    End If
                    Entry.param1 = Strs(3)
                    Entry.param2 = Strs(4)
                    Entry.param3 = Strs(5)
                    ' The file has no column for param4; it is stamped with the load time, and
                    ' Strs(6) is the description.
                    Entry.param4 = Date.Now.ToString
                    Entry.Description = Strs(6)
                    If Strs(7) = "Y" Then
                        Entry.popup = True
                    Else
                        Entry.popup = False
                    End If
                    If Not Strs(8) = "-" Then
                        Entry.SendMsgTo = Strs(8)
                    Else
                        Entry.SendMsgTo = ""
                    End If
                    If Not Strs(9) = "-" Then
                        Entry.mailuser = Strs(9)
                    Else
                        Entry.mailuser = ""
                    End If
                    If Not Strs(10) = "-" Then
                        Entry.action = Strs(10)
                    Else
                        Entry.action = ""
                    End If
                    Entry.interval = Strs(11)
                    ' Val stops at the first non-numeric character, so a blank, "0" or "abc" all
                    ' give 0 and the interval becomes "000030", which GETTimeLeft turns into 30
                    ' seconds.
                    If Entry.interval.Length = 0 Or Val(Entry.interval) = 0 Then
                        Entry.interval = "000030"
                    End If
                    Entry.starttime = Strs(12)

                    Entry.timeleft = GETTimeLeft(Entry.interval)


                    Entry.endtime = Strs(13)
                    Entry.DaysOfWeek = Strs(14)
                    ' itemnumber is the zero-based index the record gets in EntryArray.
                    Entry.itemnumber = devctr
                    Entry.intervalCtr = 0
                    Entry.CurrentlyAlerted = False
                    Entry.LastRun = ""
                Else
                    DWGMod.Zaddtolog(Filename & "-" & "Record is Empty")
                    LoadEntryList = Filename & "-" & "Record is Empty"
                    Exit Function
                End If
                ' The array grows by one element per accepted line, preserving the earlier
                ' records.
                ReDim Preserve EntryArray(devctr)
                EntryArray(devctr) = Entry
                devctr += 1
                ' ClearEntry leaves some fields at their defaults, but every field this loader
                ' sets is assigned again on the next accepted line.
                Entry = ClearEntry()
                S = sr.ReadLine
            End While
            sr.Close()
            LoadEntryList = "Ok"
            End Using
        Catch ex As Exception
            LoadEntryList = "Load List: Error:" & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Rewrites DWMain.ini from Entries, replacing the file's contents because the writer does not
    ''' append.
    ''' </summary>
    Public Sub SaveEntries()
        Try
            Dim FN As String
            FN = DWGMod.DEFDir & "DWMain.ini"
            Dim app As Boolean = False
            Using sw As New System.IO.StreamWriter(FN, app)
            If Not System.IO.File.Exists(FN) Then
                DWGMod.Zaddtolog("SaveEntries:" & FN & " does not exist")
                Exit Sub
            End If

            Dim cntr As Integer
            Dim S As String
            ' When Entries is Nothing the upper bound is -1, so the loop runs zero times and the
            ' file is left empty.
            For cntr = 0 To If(Entries Is Nothing, 0, Entries.Length) - 1
                Dim idx As Integer
                S = ""
                idx = cntr
                S = Entries(idx).node & vbTab
                S = S & Entries(idx).service & vbTab
                Dim yorn As String
                If Entries(idx).Isactive Then
                    yorn = "Y"
                Else
                    yorn = "N"
                End If
                S = S & yorn & vbTab
                S = S & Entries(idx).param1 & vbTab
                S = S & Entries(idx).param2 & vbTab
                S = S & Entries(idx).param3 & vbTab
                S = S & Entries(idx).Description & vbTab
                If Entries(idx).popup Then
                    S = S & "Y" & vbTab
                Else
                    S = S & "N" & vbTab
                End If
                ' The "-" placeholder is stored back into Entries as well, so after a save the
                ' in-memory record holds "-" rather than "".
                If Entries(idx).SendMsgTo = "" Then
                    Entries(idx).SendMsgTo = "-"
                End If
                S = S & Entries(idx).SendMsgTo & vbTab
                If Entries(idx).mailuser = "" Then
                    Entries(idx).mailuser = "-"
                End If
                S = S & Entries(idx).mailuser & vbTab
                If Entries(idx).action = "" Then
                    Entries(idx).action = "-"
                End If
                S = S & Entries(idx).action & vbTab
                ' Fields go out in the order the loaders read them; param4 and the run-time
                ' counters are not written.
                S = S & Entries(idx).interval.ToString & vbTab
                S = S & Entries(idx).starttime & vbTab
                S = S & Entries(idx).endtime & vbTab
                ' No tab follows the last field, so a reread line splits into exactly fifteen
                ' parts unless a field itself contains a tab.
                S = S & Entries(idx).DaysOfWeek
                sw.WriteLine(S)
                S = ""
            Next
            sw.Close()
            End Using
        Catch ex As Exception
            DWGMod.Zaddtolog("SaveEntries:" & ex.Message) 'Debug
        End Try
    End Sub

    ''' <summary>
    ''' Reads DWMain.ini and raises ShowDevices for each accepted line; with Initializing set it
    ''' also records the file path as CurrentDefault and CurrentActive.
    ''' </summary>
    Public Sub LoadEntries(Optional ByVal Initializing As Boolean = False)
        Try
            Dim FN As String
            FN = DWGMod.DEFDir & "DWMain.ini"
            If Not System.IO.File.Exists(FN) Then
                DWGMod.Zaddtolog("LoadEntries:" & FN & " does not exist")
                Exit Sub
            End If
            Using sr As New System.IO.StreamReader(FN)
            If Initializing Then
                Dim s2 As String
                s2 = FN
                CurrentDefault = s2
                CurrentActive = s2
            End If

            Dim fi As New System.IO.FileInfo(FN)
            If fi.Length = 0 Then
                DWGMod.Zaddtolog("LoadEntries:" & FN & " is empty")
                ' Closing here is in addition to the disposal done by the Using block.
                sr.Close()
                Exit Sub
            End If


            Dim cntr As Integer
            Dim devctr As Integer = 0

            'Clear out current array:
            Entries = Nothing
            ' Entries is cleared and not refilled here; records leave this method only through
            ' ShowDevices.
            Dim S As String
            S = sr.ReadLine
            Dim DW1 As DWGMod.DWEntries
            Dim Strs() As String
            ' As in LoadEntryList, a blank line ends reading just as the end of the file does.
            While Not S = Nothing
                Strs = S.Split(vbTab)
                ' Unlike LoadEntryList, a malformed line is logged and skipped, and loading goes
                ' on with the next line.
                If Strs.Length = 15 Then
                    DW1.node = Strs(0)
                    DW1.service = Strs(1)
                    If Strs(2) = "Y" Then
                        DW1.Isactive = True
                    Else
                        DW1.Isactive = False
                    End If
                    DW1.param1 = Strs(3)
                    DW1.param2 = Strs(4)
                    DW1.param3 = Strs(5)
                    DW1.param4 = Date.Now.ToString
                    DW1.Description = Strs(6)
                    If Strs(7) = "Y" Then
                        DW1.popup = True
                    Else
                        DW1.popup = False
                    End If
                    If Not Strs(8) = "-" Then
                        DW1.SendMsgTo = Strs(8)
                    Else
                        DW1.SendMsgTo = ""
                    End If
                    If Not Strs(9) = "-" Then
                        DW1.mailuser = Strs(9)
                    Else
                        DW1.mailuser = ""
                    End If
                    If Not Strs(10) = "-" Then
                        DW1.action = Strs(10)
                    Else
                        DW1.action = ""
                    End If
                    DW1.interval = Strs(11)
                    If DW1.interval.Length = 0 Or Val(DW1.interval) = 0 Then
                        DW1.interval = "000030"
                    End If
                    DW1.starttime = Strs(12)
                    DW1.timeleft = GETTimeLeft(DW1.interval)
                    DW1.endtime = Strs(13)
                    DW1.DaysOfWeek = Strs(14)
                    DW1.intervalCtr = 0
                    ' itemnumber counts only accepted lines, so skipped lines leave no gaps in the
                    ' numbering.
                    DW1.itemnumber = devctr
                    DW1.CurrentlyAlerted = False
                    devctr += 1

                    RaiseEvent ShowDevices(DW1)
                Else
                    DWGMod.Zaddtolog("Record is Empty")
                End If

                DW1 = ClearEntry()
                S = sr.ReadLine
            End While
            sr.Close()
            End Using

        Catch ex As Exception
            ' Logs the exception's message.
            DWGMod.Zaddtolog("LoadEntries: Error:" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Seconds in "hh:mm:ss" or "hhmmss" (as Form1.ConvertInttoTimeLeft): "013015" gives 5415;
    ''' missing or non-numeric parts count as 0.
    ''' </summary>
    Friend Function GETTimeLeft(ByVal Interval As String) As Integer
        Dim parts() As String
        ' ReDim Preserve pads short input and cuts long input to three parts: "1:30" gives 3600 +
        ' 1800 = 5400, and "1:2:3:4" ignores the 4.
        If InStr(Interval, ":") > 0 Then
            parts = Interval.Split(":"c)
            ReDim Preserve parts(2)
        Else
            ' Mid past the end yields "", so "0130" gives "01", "30" and "", that is 3600 + 1800 =
            ' 5400.
            parts = New String() {Mid(Interval, 1, 2), Mid(Interval, 3, 2), Mid(Interval, 5, 2)}
        End If
        ' Math.Max keeps negative parts from subtracting time: "-1:00:10" gives 0 + 0 + 10 = 10.
        GETTimeLeft = Math.Max(Val(parts(0)), 0) * 3600 + Math.Max(Val(parts(1)), 0) * 60 + Math.Max(Val(parts(2)), 0)
    End Function

    ''' <summary>
    ''' Local structure fields start at their defaults, so the fields not set here (Description,
    ''' param4, LastRun, Isactive, timeleft and others) come back as Nothing, False or 0.
    ''' </summary>
    Private Function ClearEntry() As DWGMod.DWEntries
        Dim Entry As DWGMod.DWEntries

        Entry.node = ""
        Entry.service = ""
        Entry.action = ""
        Entry.DaysOfWeek = ""
        Entry.endtime = ""
        Entry.interval = ""
        Entry.intervalCtr = 0
        Entry.mailuser = ""
        Entry.param1 = ""
        Entry.param2 = ""
        Entry.param3 = ""
        Entry.popup = False
        Entry.SendMsgTo = ""
        Entry.starttime = ""
        ClearEntry = Entry
    End Function


End Class
