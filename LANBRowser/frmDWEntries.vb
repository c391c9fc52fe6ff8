' Shows monitoring entries from a service on the local machine in a list view, and keeps the
' window's position, size and column choice in the registry. A request string goes out through
' SendTCP, the reply is split into packets on character 27, and each packet's prefix picks
' AddEntry (a path to a tab-separated file of entries) or GetEntryStatus (one entry that refreshes
' an existing row). AddEntry builds rows in a second list view through ShowEntry2 and then copies
' them into the visible list, while ShowEntry writes straight into the visible list. The shared
' fields mySB, mylV, mylV2 and MyForm are assigned in the Load handler, and the shared methods
' rely on them, so Load must run before any request is sent.
Imports System.Threading
Imports System.Data.sqlclient
Imports System.Net.Sockets
Imports System.Text

Public Class frmDWEntries

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Sends one request to a fixed local port and waits for data while pumping the message loop.
    ''' It then reads until the service closes the connection and dispatches each packet. Errors
    ''' only change the status bar text, and the Finally block closes the client on every path.
    ''' </summary>
    Private Shared Sub SendTCP(ByVal Message As String)
        Dim ReceiveStr As String = String.Empty
        Dim client As TcpClient = Nothing
        Try
            Dim port As Int32 = 13000
            Dim server As String = "127.0.0.1"
            ' Create a TcpClient. Note, for this client to work you need to have a TcpServer 
            ' connected to the same address as specified by the server, port combination.
            client = New TcpClient(server, port)

            ' Translate the passed message into ASCII and store it as a Byte array.
            Dim data As [Byte]() = System.Text.Encoding.ASCII.GetBytes(Message)

            ' Get a client stream for reading and writing. 
            Dim stream As NetworkStream = client.[GetStream]()
            ' Send the message to the connected TcpServer.
            stream.Write(data, 0, data.Length)

            Dim loopCtr As Integer = 0

            ' Buffer to store the response bytes.
            data = New [Byte](2048) {}

            ' String to store the response ASCII representation.
            Dim responseData As [String] = String.[Empty]

            ' Polls every 100 ms until data arrives or the shared Ending flag is True. DoEvents
            ' keeps the form responsive, but it also lets other handlers such as Timer1_Tick run
            ' during the wait, which is why that handler guards itself with intimer.
            While stream.DataAvailable = False And Ending = False
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(100)
            End While

            ' Reading goes on until the service closes the connection, which it does once the whole
            ' reply is written, so a pause between two chunks does not cut the reply short.
            Dim bytes As Int32 = -1
            While bytes <> 0
                ' Read the first batch of the TcpServer response bytes.
                Try
                    ' Read returns 0 once the service closes the connection, and that ends the
                    ' loop. Each chunk is decoded as ASCII, so any byte above 127 becomes '?'.
                    bytes = stream.Read(data, 0, data.Length)
                    responseData = System.Text.Encoding.ASCII.GetString(data, 0, bytes)
                    ReceiveStr = ReceiveStr & responseData
                    System.Threading.Thread.Sleep(50)
                Catch e As Exception
                    mySB.Panels(1).Text = "Exception during receive " & e.Message
                    ' Forcing bytes to 0 stops reading but keeps whatever was received so far, so
                    ' the packets already in ReceiveStr are still dispatched.
                    bytes = 0
                End Try

            End While
            ' Character 27 separates packets in the reply, and the loop peels one packet off the
            ' front on each pass until nothing is left.
            Dim Term As Char
            Term = Chr(27)
            Dim pcklen As Integer
            Dim onepacket As String
            While ReceiveStr.Length > 0
                ' InStr is 1-based and returns the terminator's position. For "ABC" & Chr(27) &
                ' "DE", pcklen is 4, onepacket is "ABC" and the remainder is "DE", taken from
                ' position 5.
                pcklen = InStr(ReceiveStr, Term)
                If pcklen > 0 Then
                    onepacket = Mid(ReceiveStr, 1, pcklen - 1)
                    ' A terminator in the last position leaves nothing after it, so the string is
                    ' emptied instead of taking Mid past its end.
                    If pcklen = ReceiveStr.Length Then
                        ReceiveStr = String.Empty
                    Else
                        ReceiveStr = Mid(ReceiveStr, pcklen + 1, ReceiveStr.Length)
                    End If
                Else
                    ' With no terminator left, the whole remainder is treated as the final packet.
                    onepacket = ReceiveStr
                    ReceiveStr = String.Empty
                End If
                ' The prefix is matched case-insensitively and must start at position 1.
                ' "REQUESTENTRIES:" and "GETENTRYSTATUS:" are both 15 characters long, so Mid from
                ' 16 yields just the payload.
                If InStr(onepacket.ToUpper, "REQUESTENTRIES:") = 1 Then
                    Dim thepacket As String = Mid(onepacket, 16, onepacket.Length)
                    AddEntry(thepacket)
                ElseIf InStr(onepacket.ToUpper, "GETENTRYSTATUS:") = 1 Then
                    Dim thepacket As String = Mid(onepacket, 16, onepacket.Length)
                    GetEntryStatus(thepacket)
                Else
                    ' An unrecognised packet empties ReceiveStr, so every packet after it in the
                    ' same reply is dropped and the loop ends.
                    ReceiveStr = String.Empty
                End If
                onepacket = String.Empty
                System.Windows.Forms.Application.DoEvents()
            End While

            'Close connection
            client.Close()
            ReceiveStr = String.Empty
            MyForm.Text = "DEVWatch Entries"
        Catch e As ArgumentNullException
            mySB.Panels(1).Text = "Exception Error: " & e.Message
        Catch e As SocketException
            mySB.Panels(1).Text = "Socket Error: " & e.Message
        Catch e As System.IO.IOException
            mySB.Panels(1).Text = "IO Error: " & e.Message
        Finally
            If client IsNot Nothing Then client.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Checked by the wait loop in SendTCP; when True, the wait for data stops without pumping
    ''' further.
    ''' </summary>
    Private Shared Ending As Boolean = False

    Dim DWCols As String
    ''' <summary>
    ''' Shared copies of this form's controls, assigned in the Load handler so that the shared
    ''' methods can reach them.
    ''' </summary>
    Private Shared mySB As StatusBar
    Private Shared mylV As ListView
    Private Shared mylV2 As ListView
    Private Shared MyForm As Form
    ''' <summary>
    ''' Re-entrancy flag for Timer1_Tick, because DoEvents inside SendTCP can let another tick fire
    ''' while a request is still in progress.
    ''' </summary>
    Private intimer As Boolean
    ''' <summary>
    ''' Sends the request with an empty payload. The service's reply, routed through SendTCP,
    ''' reloads the whole list through AddEntry.
    ''' </summary>
    Private Sub ShowEntries()
        Dim mymessage As String = "REQUESTENTRIES:"
        SendTCP(mymessage)
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ShowEntries()
    End Sub
    ''' <summary>
    ''' DWEntryColumnString holds one '0' or '1' flag per name in colamt, in the same order, and
    ''' each '1' adds that column. For example, "1111000000001000000" gives Node, Procedure, Status,
    ''' Active and Action. The row builders fill the first four cells unconditionally and find the
    ''' rest by these exact names, so the names must match the strings passed to IsColVisible.
    ''' </summary>
    Private Sub ShowCOlumns()
        Dim colname As String
        Dim i As Integer

        Dim colamt() As String = _
                {"Node", "Procedure", "Status", "Active", "Param1", _
                 "Param2", "Param3", "Last Run", "Description", "Popup", _
                 "Send To", "Email", "Action", "Interval", "Time", "Start", "Stop", "Days", "ItemNumber"}
        ' ListView1 is cleared here, while columns are added through mylV. That works because Load
        ' points mylV at ListView1 before calling this method.
        ListView1.Items.Clear()
        ListView1.Columns.Clear()
        For i = 1 To GLobals.DWEntryColumnString.Length
            If Mid(GLobals.DWEntryColumnString, i, 1) = "1" Then
                Dim leftjust As HorizontalAlignment = HorizontalAlignment.Left
                colname = colamt(i - 1)
                mylV.Columns.Add(colname, 100, leftjust)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the registry values that GetFormLocationAndSize reads back, together with the column
    ''' flags, so the next opening restores the same layout.
    ''' </summary>
    Private Sub SetFormLocationAndSize()
        'Sets property in registry for this form which requires location and size

        Dim x, y, w, h As Integer
        x = MyForm.Location.X
        y = MyForm.Location.Y
        w = MyForm.Width
        h = MyForm.Height
        GLobals.SetRegValue(GLobals.AppRegParmPath, "dwemfrmx", x.ToString)
        GLobals.SetRegValue(GLobals.AppRegParmPath, "dwemfrmy", y.ToString)
        GLobals.SetRegValue(GLobals.AppRegParmPath, "dwemfrmW", w.ToString)
        GLobals.SetRegValue(GLobals.AppRegParmPath, "dwemfrmH", h.ToString)
        GLobals.SetRegValue(GLobals.AppRegParmPath, "DWEntryColumnStrng", GLobals.DWEntryColumnString)
    End Sub
    ''' <summary>
    ''' Restores the column flags first, so they are set even when the method returns early. It then
    ''' moves and resizes the form only if all four stored values exist and none is negative.
    ''' </summary>
    Private Sub GetFormLocationAndSize()
        'Gets property in registry for this form which requires location and size
        GLobals.DWEntryColumnString = GLobals.GetRegSettings("DWEntryColumnStrng")
        ' A missing or empty flag string falls back to 19 ones, which makes every column in
        ' ShowCOlumns visible.
        If GLobals.DWEntryColumnString Is Nothing Then GLobals.DWEntryColumnString = "1111111111111111111"
        If GLobals.DWEntryColumnString.Length = 0 Then GLobals.DWEntryColumnString = "1111111111111111111"
        Dim w, h As Integer
        Dim locx, locy As String
        locx = GLobals.GetRegSettings("dwemfrmx")
        locy = GLobals.GetRegSettings("dwemfrmy")
        Dim strWidth, strHeight As String
        strWidth = GLobals.GetRegSettings("dwemfrmW")
        strHeight = GLobals.GetRegSettings("dwemfrmH")
        If locx Is Nothing Then
            Return
        End If
        If locy Is Nothing Then
            Return
        End If
        If strWidth Is Nothing Then
            Return
        End If
        If strHeight Is Nothing Then
            Return
        End If

        ' These comparisons convert the strings to numbers implicitly, so a negative stored value
        ' leaves the form at its designer position and size.
        If locx < 0 Then Return
        If locy < 0 Then Return
        If strWidth < 0 Then Return
        If strHeight < 0 Then Return

        ' Val reads the leading number in the text, so a stored "120px" gives 120 and text with no
        ' leading digits gives 0.
        Dim locxy As System.Drawing.Point = New System.Drawing.Point(CInt(Val(locx)), CInt(Val(locy)))
        w = CInt(Val(strWidth))
        h = CInt(Val(strHeight))
        MyForm.Location = locxy
        MyForm.Width = w
        MyForm.Height = h
    End Sub

    ''' <summary>
    ''' The order matters here. MyForm and mySB must be set before GetFormLocationAndSize uses them,
    ''' mylV before ShowCOlumns adds columns, and the columns before ShowEntries, because each row
    ''' array is sized from the column count.
    ''' </summary>
    Private Sub frmDWEntries_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MyForm = Me
        mySB = sb1
        GetFormLocationAndSize()
        mySB.Panels(0).Text = "Auto Update:Off"
        mylV = ListView1
        mylV2 = ListView2
        ShowCOlumns()
        ShowEntries()
    End Sub
    ''' <summary>
    ''' The first character of the payload is skipped, and the rest up to any character 27 is split
    ''' on tabs. Exactly 20 fields are required; otherwise an exception is raised and caught, and
    ''' its message ends up in the status bar. The entry's row is found by matching TagID against
    ''' each item's Tag and is replaced in place. If no row has that tag, nothing changes.
    ''' </summary>
    Private Shared Sub GetEntryStatus(ByRef aline As String)
        Try
            'Returns status of a single entry
            Dim ln As String
            ln = Mid(aline, 2, aline.Length)
            Dim Term As Char
            Term = Chr(27)
            Dim pcklen As Integer
            pcklen = InStr(ln, Term)
            If pcklen > 0 Then
                ln = Mid(ln, 1, pcklen - 1)
            End If
            Dim fld() As String = ln.Split(ControlChars.Tab)
            If fld.Length = 20 Then
                Dim curEntry As DWMod.DWEntries
                curEntry.node = fld(0)
                curEntry.service = fld(1)
                curEntry.status = fld(2)
                If fld(3) = "Y" Then
                    curEntry.Isactive = True
                Else
                    curEntry.Isactive = False
                End If
                curEntry.param1 = fld(4)
                curEntry.param2 = fld(5)
                curEntry.param3 = fld(6)
                curEntry.param4 = fld(7)
                curEntry.Description = fld(8)
                If fld(9) = "Y" Then
                    curEntry.popup = True
                Else
                    curEntry.popup = False
                End If
                If fld(10) <> "-" Then
                    curEntry.SendMsgTo = fld(10)
                Else
                    curEntry.SendMsgTo = ""
                End If
                If fld(11) <> "-" Then
                    curEntry.mailuser = fld(11)
                Else
                    curEntry.mailuser = ""
                End If
                If fld(12) <> "-" Then
                    curEntry.action = fld(12)
                Else
                    curEntry.action = ""
                End If
                curEntry.interval = fld(13)
                ' An empty interval, or one Val reads as zero (such as "0", "000000" or "abc"),
                ' falls back to "000030".
                If curEntry.interval.Length = 0 Or Val(curEntry.interval) = 0 Then curEntry.interval = "000030"
                curEntry.starttime = fld(14)
                ' The time-left field goes through CInt, so non-numeric text throws here and is
                ' reported by the Catch below.
                curEntry.timeleft = CInt(fld(15))
                curEntry.endtime = fld(16)
                curEntry.DaysOfWeek = fld(17)
                curEntry.intervalCtr = 0
                If fld(18) = "1" Then
                    curEntry.CurrentlyAlerted = True
                Else
                    curEntry.CurrentlyAlerted = False
                End If
                curEntry.TagID = fld(19)

                Dim ndx As Integer
                Dim foundndx As Integer = -1
                For ndx = 0 To mylV.Items.Count - 1
                    If mylV.Items(ndx).Tag = curEntry.TagID Then
                        foundndx = ndx
                        Exit For
                    End If
                Next
                ' Passing False to ShowEntry replaces the existing item, so the ItemNumber cell
                ' shows the row's current index.
                If foundndx >= 0 Then ShowEntry(foundndx, curEntry, False)
            Else
                Throw New Exception("GetEntryStatus Error - Invalid record size")
            End If
        Catch ex As Exception
            mySB.Panels(1).Text = "Error: GetEntryStatus " & ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Case-insensitive linear search of the visible list's column headers, so "Last Run" matches
    ''' "LAST RUN".
    ''' </summary>
    Private Shared Function IsColVisible(ByVal Colname As String) As Boolean
        Dim ndx As Integer
        For ndx = 0 To mylV.Columns.Count - 1
            If mylV.Columns(ndx).Text.ToUpper = Colname.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Reads the file named by aline one line per record, clears the visible list and appends a row
    ''' through ShowEntry for each line, then deletes the file.
    ''' </summary>
    Private Shared Sub AddEntry_OLD(ByRef aline As String)
        Try
            Dim i As Integer
            Dim curEntry As DWMod.DWEntries
            Dim infil As System.IO.StreamReader
            Dim File2open As String
            File2open = aline
            If System.IO.File.Exists(File2open) = False Then
                mySB.Panels(1).Text = "LoadEntries:" & File2open & " does not exist"
                Exit Sub
            End If
            infil = New System.IO.StreamReader(File2open)
            Dim fil2 As System.IO.FileInfo
            fil2 = New System.IO.FileInfo(File2open)
            If fil2.Length = 0 Then
                mySB.Panels(1).Text = "LoadEntries:" & File2open & " is empty"
                Exit Sub
            End If
            mylV.Items.Clear()
            Dim ErrCounter As Integer = 0
            i = 0
            Dim inrec As String
            inrec = infil.ReadLine
            ' In VB, Nothing compares equal to an empty string here, so a blank line ends the read
            ' just as end of file does.
            While inrec <> Nothing
                Dim fld() As String = inrec.Split(ControlChars.Tab)
                If fld.Length = 20 Then
                    curEntry.node = fld(0)
                    curEntry.service = fld(1)
                    curEntry.status = fld(2)
                    If fld(3) = "Y" Then
                        curEntry.Isactive = True
                    Else
                        curEntry.Isactive = False
                    End If
                    curEntry.param1 = fld(4)
                    curEntry.param2 = fld(5)
                    curEntry.param3 = fld(6)
                    curEntry.param4 = fld(7)
                    curEntry.Description = fld(8)
                    If fld(9) = "Y" Then
                        curEntry.popup = True
                    Else
                        curEntry.popup = False
                    End If
                    If fld(10) <> "-" Then
                        curEntry.SendMsgTo = fld(10)
                    Else
                        curEntry.SendMsgTo = ""
                    End If
                    If fld(11) <> "-" Then
                        curEntry.mailuser = fld(11)
                    Else
                        curEntry.mailuser = ""
                    End If
                    If fld(12) <> "-" Then
                        curEntry.action = fld(12)
                    Else
                        curEntry.action = ""
                    End If
                    curEntry.interval = fld(13)
                    If curEntry.interval.Length = 0 Or Val(curEntry.interval) = 0 Then curEntry.interval = "000030"
                    curEntry.starttime = fld(14)
                    curEntry.timeleft = CInt(fld(15))
                    curEntry.endtime = fld(16)
                    curEntry.DaysOfWeek = fld(17)
                    curEntry.intervalCtr = 0
                    If fld(18) = "1" Then
                        curEntry.CurrentlyAlerted = True
                    Else
                        curEntry.CurrentlyAlerted = False
                    End If
                    curEntry.TagID = fld(19)
                Else
                    mySB.Panels(1).Text = "Record is Empty or count is incorrect"
                End If
                ShowEntry(i, curEntry, True)
                i = i + 1
                curEntry = ClearEditEntry()
                inrec = infil.ReadLine
            End While
            infil.Close()
            System.IO.File.Delete(aline)
        Catch ex As Exception
            mySB.Panels(1).Text = "LoadEntries: Error:" & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' The payload is a path to a file of tab-separated 20-field records. The file is read,
    ''' deleted, and its rows replace the visible list. Each row is built in mylV2 first and copied
    ''' to mylV only after the whole file has been read, so an exception partway through leaves the
    ''' previously shown rows in place.
    ''' </summary>
    Private Shared Sub AddEntry(ByRef aline As String)
        Dim infil As System.IO.StreamReader = Nothing
        Try
            'New routine that adds all entries that are read 3/1/08
            'Get multi-line records working
            Dim i As Integer
            Dim curEntry As DWMod.DWEntries
            Dim File2open As String
            File2open = aline
            If System.IO.File.Exists(File2open) = False Then
                mySB.Panels(1).Text = "LoadEntries:" & File2open & " does not exist"
                Exit Sub
            End If
            infil = New System.IO.StreamReader(File2open)
            Dim fil2 As System.IO.FileInfo
            fil2 = New System.IO.FileInfo(File2open)
            ' An empty file is still closed and deleted, so it is not left behind for the next
            ' request.
            If fil2.Length = 0 Then
                mySB.Panels(1).Text = "LoadEntries:" & File2open & " is empty"
                infil.Close()
                System.IO.File.Delete(File2open)
                Exit Sub
            End If
            mylV2.Items.Clear()
            Dim ErrCounter As Integer = 0
            i = 0
            Dim inrec As String
            inrec = infil.ReadLine
            While inrec IsNot Nothing
                Dim fld() As String = inrec.Split(ControlChars.Tab)
                ' A record split over two lines is rejoined once, without the line break. For
                ' example, a first line of 15 fields (14 tabs) and a next line of 6 fields (5
                ' tabs) join into 19 tabs, which is 20 fields. At end of file ReadLine returns
                ' Nothing, and appending it leaves inrec unchanged.
                If fld.Length < 20 Then
                    Dim temp As String
                    temp = infil.ReadLine
                    inrec = inrec & temp
                    fld = inrec.Split(ControlChars.Tab)
                End If
                If fld.Length = 20 Then
                    curEntry.node = fld(0)
                    curEntry.service = fld(1)
                    curEntry.status = fld(2)
                    If fld(3) = "Y" Then
                        curEntry.Isactive = True
                    Else
                        curEntry.Isactive = False
                    End If
                    curEntry.param1 = fld(4)
                    curEntry.param2 = fld(5)
                    curEntry.param3 = fld(6)
                    curEntry.param4 = fld(7)
                    curEntry.Description = fld(8)
                    If fld(9) = "Y" Then
                        curEntry.popup = True
                    Else
                        curEntry.popup = False
                    End If
                    If fld(10) <> "-" Then
                        curEntry.SendMsgTo = fld(10)
                    Else
                        curEntry.SendMsgTo = ""
                    End If
                    If fld(11) <> "-" Then
                        curEntry.mailuser = fld(11)
                    Else
                        curEntry.mailuser = ""
                    End If
                    If fld(12) <> "-" Then
                        curEntry.action = fld(12)
                    Else
                        curEntry.action = ""
                    End If
                    curEntry.interval = fld(13)
                    If curEntry.interval.Length = 0 Or Val(curEntry.interval) = 0 Then curEntry.interval = "000030"
                    curEntry.starttime = fld(14)
                    curEntry.timeleft = CInt(fld(15))
                    curEntry.endtime = fld(16)
                    curEntry.DaysOfWeek = fld(17)
                    curEntry.intervalCtr = 0
                    If fld(18) = "1" Then
                        curEntry.CurrentlyAlerted = True
                    Else
                        curEntry.CurrentlyAlerted = False
                    End If
                    curEntry.TagID = fld(19)
                Else
                    mySB.Panels(1).Text = "Record is Empty or count is incorrect"
                End If
                ' i counts the records read and becomes the value shown in the ItemNumber column.
                ShowEntry2(i, curEntry, True)
                i = i + 1
                curEntry = ClearEditEntry()
                inrec = infil.ReadLine
            End While
            infil.Close()
            System.IO.File.Delete(aline)

            ' LockWindowUpdate stops the list's window from redrawing, and BeginUpdate batches the
            ' copy. Passing 0 releases the lock, which the Catch block also does so that a failure
            ' does not leave the window frozen.
            LockWindowUpdate(mylV.Handle.ToInt32)
            mylV.BeginUpdate()
            mylV.Items.Clear()
            Dim ndx As Integer
            For ndx = 0 To mylV2.Items.Count - 1
                Dim tmpitem As ListViewItem
                ' A ListViewItem can belong to only one ListView at a time, so each item is cloned
                ' before it is added to the visible list.
                tmpitem = mylV2.Items(ndx).Clone
                mylV.Items.Add(tmpitem)
            Next
            mylV.EndUpdate()
            LockWindowUpdate(0)


            mySB.Panels(1).Text = "Ok"
        Catch ex As Exception
            mySB.Panels(1).Text = "LoadEntries: Error:" & ex.Message
            LockWindowUpdate(0)
        Finally
            If infil IsNot Nothing Then infil.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Builds one row and writes it into mylV2. The array is sized from mylV's columns, so both
    ''' lists share the visible column set.
    ''' </summary>
    Private Shared Sub ShowEntry2(ByVal index As Integer, ByRef Device As DWMod.DWEntries, ByVal NewEntry As Boolean)
        Dim myindex As Integer = index
        Dim itemind As Integer
        Dim lvItem As ListViewItem

        Dim colmax As Integer = mylV.Columns.Count - 1
        Dim itemstr(colmax) As String


        ' Node, Procedure, Status and Active always take cells 0 to 3. Each optional column then
        ' takes the next cell, with i tracking the next free position. For example, with only
        ' Description visible beyond the first four, colmax is 4, Description lands in cell 4 and
        ' i ends at 5.
        itemstr(0) = Device.node
        itemstr(1) = Device.service
        itemstr(2) = Device.status

        If Device.Isactive = True Then
            itemstr(3) = "Y"
            itemind = 0
        Else
            itemstr(3) = "N"
            itemind = 1
        End If
        Dim i As Integer = 4
        If IsColVisible("PARAM1") Then
            itemstr(i) = Device.param1
            i = i + 1
        End If
        If IsColVisible("PARAM2") Then
            itemstr(i) = Device.param2
            i = i + 1
        End If
        If IsColVisible("PARAM3") Then
            itemstr(i) = Device.param3
            i = i + 1
        End If
        If IsColVisible("LAST RUN") Then
            ' The column headed "Last Run" is filled from param4.
            itemstr(i) = Device.param4
            i = i + 1
        End If

        If IsColVisible("DESCRIPTION") Then
            itemstr(i) = Device.Description
            i = i + 1
        End If
        If IsColVisible("POPUP") Then
            If Device.popup = True Then
                itemstr(i) = "Y"
            Else
                itemstr(i) = "N"
            End If
            i = i + 1
        End If
        If IsColVisible("SEND TO") Then
            itemstr(i) = Device.SendMsgTo
            i = i + 1
        End If
        If IsColVisible("EMAIL") Then
            itemstr(i) = Device.mailuser
            i = i + 1
        End If
        If IsColVisible("ACTION") Then
            itemstr(i) = Device.action
            i = i + 1
        End If

        If IsColVisible("INTERVAL") Then
            itemstr(i) = CStr(Device.interval)
            i = i + 1
        End If
        If IsColVisible("TIME") Then
            itemstr(i) = CStr(Device.timeleft)
            i = i + 1
        End If
        If IsColVisible("START") Then
            itemstr(i) = Device.starttime
            i = i + 1
        End If
        If IsColVisible("STOP") Then
            itemstr(i) = Device.endtime
            i = i + 1
        End If
        If IsColVisible("DAYS") Then
            itemstr(i) = Device.DaysOfWeek
            i = i + 1
        End If
        If IsColVisible("ITEMNUMBER") Then
            itemstr(i) = myindex.ToString
            i = i + 1
        End If
        ' After the fills, the array's upper bound is i, which is one past the last cell written.
        ReDim Preserve itemstr(i)

        lvItem = New ListViewItem(itemstr)
        lvItem.Tag = Device.TagID
        ' The image index shows alert state: 1 when CurrentlyAlerted is set, 0 otherwise.
        If Device.CurrentlyAlerted = True Then
            itemind = 1
        Else
            itemind = 0
        End If
        lvItem.ImageIndex = itemind
        ' With NewEntry False, the item at index is replaced, so that index must already exist in
        ' the list.
        If NewEntry = False Then
            mylV2.Items.Item(index) = lvItem
        Else
            mylV2.Items.Add(lvItem)
        End If
    End Sub

    ''' <summary>
    ''' Builds one row with the same column rules as ShowEntry2, but writes into the visible list.
    ''' GetEntryStatus calls it to replace a single row in place.
    ''' </summary>
    Private Shared Sub ShowEntry(ByVal index As Integer, ByRef Device As DWMod.DWEntries, ByVal NewEntry As Boolean)
        Dim myindex As Integer = index
        Dim itemind As Integer
        Dim lvItem As ListViewItem

        Dim colmax As Integer = mylV.Columns.Count - 1
        Dim itemstr(colmax) As String


        itemstr(0) = Device.node
        itemstr(1) = Device.service
        itemstr(2) = Device.status

        If Device.Isactive = True Then
            itemstr(3) = "Y"
            itemind = 0
        Else
            itemstr(3) = "N"
            itemind = 1
        End If
        Dim i As Integer = 4
        If IsColVisible("PARAM1") Then
            itemstr(i) = Device.param1
            i = i + 1
        End If
        If IsColVisible("PARAM2") Then
            itemstr(i) = Device.param2
            i = i + 1
        End If
        If IsColVisible("PARAM3") Then
            itemstr(i) = Device.param3
            i = i + 1
        End If
        If IsColVisible("LAST RUN") Then
            itemstr(i) = Device.param4
            i = i + 1
        End If

        If IsColVisible("DESCRIPTION") Then
            itemstr(i) = Device.Description
            i = i + 1
        End If
        If IsColVisible("POPUP") Then
            If Device.popup = True Then
                itemstr(i) = "Y"
            Else
                itemstr(i) = "N"
            End If
            i = i + 1
        End If
        If IsColVisible("SEND TO") Then
            itemstr(i) = Device.SendMsgTo
            i = i + 1
        End If
        If IsColVisible("EMAIL") Then
            itemstr(i) = Device.mailuser
            i = i + 1
        End If
        If IsColVisible("ACTION") Then
            itemstr(i) = Device.action
            i = i + 1
        End If

        If IsColVisible("INTERVAL") Then
            itemstr(i) = CStr(Device.interval)
            i = i + 1
        End If
        If IsColVisible("TIME") Then
            itemstr(i) = CStr(Device.timeleft)
            i = i + 1
        End If
        If IsColVisible("START") Then
            itemstr(i) = Device.starttime
            i = i + 1
        End If
        If IsColVisible("STOP") Then
            itemstr(i) = Device.endtime
            i = i + 1
        End If
        If IsColVisible("DAYS") Then
            itemstr(i) = Device.DaysOfWeek
            i = i + 1
        End If
        If IsColVisible("ITEMNUMBER") Then
            itemstr(i) = myindex.ToString
            i = i + 1
        End If
        ReDim Preserve itemstr(i)

        lvItem = New ListViewItem(itemstr)
        lvItem.Tag = Device.TagID
        If Device.CurrentlyAlerted = True Then
            itemind = 1
        Else
            itemind = 0
        End If
        lvItem.ImageIndex = itemind
        If NewEntry = False Then
            mylV.Items.Item(index) = lvItem
        Else
            mylV.Items.Add(lvItem)
        End If
    End Sub

    ''' <summary>
    ''' Returns an entry whose string fields are empty, whose intervalCtr is 0 and whose popup is
    ''' False, ready to be filled from the next record.
    ''' </summary>
    Private Shared Function ClearEditEntry() As DWMod.DWEntries
        Dim Devicetoclear As DWMod.DWEntries
        Devicetoclear.node = ""
        Devicetoclear.service = ""
        Devicetoclear.action = ""
        Devicetoclear.DaysOfWeek = ""
        Devicetoclear.endtime = ""
        Devicetoclear.interval = ""
        Devicetoclear.intervalCtr = 0
        Devicetoclear.mailuser = ""
        Devicetoclear.param1 = ""
        Devicetoclear.param2 = ""
        Devicetoclear.param3 = ""
        Devicetoclear.param4 = ""
        Devicetoclear.popup = False
        Devicetoclear.SendMsgTo = ""
        Devicetoclear.starttime = ""
        Return Devicetoclear
    End Function

    ''' <summary>
    ''' Keeps the list 30 px narrower and 120 px shorter than the form, applying each margin only
    ''' when the form is larger than it so the sizes stay positive. It does nothing before Load
    ''' assigns MyForm.
    ''' </summary>
    Private Sub frmDWEntries_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If MyForm Is Nothing Then Exit Sub
        Try
            If MyForm.Visible = False Then Exit Sub
        Catch ex As Exception
            'Windows condition
        End Try
        Try
            If MyForm.Width > 30 Then mylV.Width = MyForm.Width - 30
            If MyForm.Height > 120 Then mylV.Height = MyForm.Height - 120
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' On OK, the columns are rebuilt from the global flags and the entries are reloaded, because
    ''' existing rows were built for the old column layout.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim colform As frmDwColSelect = New frmDwColSelect
        If colform.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ShowCOlumns()
            ShowEntries()
        End If

    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ShowEntries()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click

    End Sub

    ''' <summary>
    ''' The caption is reset each time the menu opens. mautoupdate_Click decides by looking for
    ''' "START" in its caption, so either wording of the text works.
    ''' </summary>
    Private Sub MenuItem2_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Select
        If Timer1.Enabled = True Then
            mautoupdate.Text = "Stop Timer"
        Else
            mautoupdate.Text = "Start Timer"
        End If
    End Sub

    ''' <summary>
    ''' Toggles automatic refresh on a 2000 ms timer and mirrors the state in the first status
    ''' panel.
    ''' </summary>
    Private Sub mautoupdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mautoupdate.Click
        If InStr(mautoupdate.Text.ToUpper, "START") > 0 Then
            Timer1.Interval = 2000
            Timer1.Start()
            mautoupdate.Text = "Stop Updating"
            sb1.Panels(0).Text = "Auto Update:On"
        Else
            Timer1.Interval = 2000
            Timer1.Stop()
            mautoupdate.Text = "Start Updating"
            sb1.Panels(0).Text = "Auto Update:Off"
        End If
    End Sub

    ''' <summary>
    ''' Skips a tick while a previous refresh is still running, since SendTCP pumps messages and
    ''' another tick can fire during it.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If intimer Then Exit Sub
        intimer = True
        mySB.Panels(0).Text = "Updating.."
        ShowEntries()
        intimer = False
        mySB.Panels(0).Text = "Auto Update:On"
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves the window layout and the column flags before the form closes.
    ''' </summary>
    Private Sub frmDWEntries_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        SetFormLocationAndSize()
    End Sub
End Class
