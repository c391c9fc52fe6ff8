Partial Class frmDwEvents
    ''' <summary>
    ''' Set during load to the DEFDir registry setting followed by "Events.log", so the setting must
    ''' end with a path separator for the name to form a valid path.
    ''' </summary>
    Private fname As String = String.Empty

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Both this handler and frmdwLog_Load handle MyBase.Load and both assign DWEventForm, which
    ''' the geometry methods read instead of Me.
    ''' </summary>
    Private Sub frmDwEvents_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DWEventForm = Me
    End Sub

    ''' <summary>
    ''' Replaced by a new client on every request, so Addevents is handled only for the client from
    ''' the latest SendTCP call.
    ''' </summary>
    Private WithEvents n As TCPCli


    ''' <summary>
    ''' Receives the path of a tab-separated file from the TCP client, parses it into ListView2,
    ''' deletes the file and then copies every row into Listview1.
    ''' </summary>
    Private Sub n_Addevents(ByVal aline As String) Handles n.Addevents


        Try
            Dim a As String = aline
            Dim b As Integer
            If Not System.IO.File.Exists(a) Then
                MsgBox("Events:" + a + " does not exist")
                Exit Sub
            End If

            Using s As New System.IO.StreamReader(a)
            Dim aFile As New System.IO.FileInfo(a)
            ' A missing or empty file ends the handler before the delete below, so that file is
            ' left on disk.
            If aFile.Length = 0 Then
                MsgBox("Events:" + a + " is empty")
                Exit Sub
            End If
            ListView2.Items.Clear()

            b = 0
            Dim x As String
            x = s.ReadLine
            Do Until x Is Nothing

                ' Rows with more than 10 fields are reshaped to 12 columns: for 13 fields a0 to
                ' a12, p(10) keeps a10 and p(11) becomes a10, a11 and a12 joined with no
                ' separator. A row of 10 or fewer fields is used as is.
                Dim p() As String = x.Split(vbTab)
                Dim lvi As ListViewItem
                Dim i As Integer
                Dim extraText As String
                If p.Length > 10 Then
                    For i = 10 To p.Length - 1
                        extraText = extraText + p(i)
                    Next
                End If
                If Not p.Length <= 10 Then
                    ReDim Preserve p(11)
                    p(11) = extraText
                End If
                lvi = New ListViewItem(p)
                ListView2.Items.Add(lvi)
                x = s.ReadLine
            Loop
            End Using
            ' Runs after End Using has closed the reader, since the file cannot be deleted while
            ' it is still open.
            System.IO.File.Delete(aline)

            Dim lngHwnd As System.IntPtr
            Dim j As Integer
            ' BeginUpdate and LockWindowUpdate stop repainting while the rows are copied, and
            ' LockWindowUpdate(0) releases the lock once the copy is done.
            Listview1.BeginUpdate()
            Listview1.Items.Clear()
            lngHwnd = Me.Handle
            LockWindowUpdate(lngHwnd.ToInt32)

            For j = 0 To ListView2.Items.Count - 1
                ' Rows are cloned because a ListViewItem can belong to only one ListView at a
                ' time.
                Listview1.Items.Add(CType(ListView2.Items(j).Clone, System.Windows.Forms.ListViewItem))
            Next j
            Listview1.EndUpdate()
            LockWindowUpdate(0)
        Catch ex As Exception
            MsgBox("Events: Error:" + ex.Message)
        End Try
    End Sub


    Private Sub SendTCP(ByVal s As String)
        n = New TCPCli
        n.SendTCP(s)
    End Sub


    Private Sub SetFormLocationAndSize()
        Dim varX As Integer
        Dim varY As Integer
        Dim varWidth As Integer
        Dim varHeight As Integer

        varX = DWEventForm.Location.X
        varY = DWEventForm.Location.Y
        varWidth = DWEventForm.Width
        varHeight = DWEventForm.Height

        ' These key names must match the ones GetFormLocationAndSize reads back.
        SetRegValue(AppRegParmPath, "dwevmfrmx", varX.ToString)
        SetRegValue(AppRegParmPath, "dwevmfrmy", varY.ToString)
        SetRegValue(AppRegParmPath, "dwevmfrmW", varWidth.ToString)
        SetRegValue(AppRegParmPath, "dwevmfrmH", varHeight.ToString)
    End Sub

    Private Sub GetFormLocationAndSize()
        Dim varX As String
        Dim varY As String
        Dim varWidth As String
        Dim varHeight As String
        Dim p As Point
        Dim win As Integer
        Dim hin As Integer

        varX = GetRegSettings("dwevmfrmx")
        varY = GetRegSettings("dwevmfrmy")
        varWidth = GetRegSettings("dwevmfrmW")
        varHeight = GetRegSettings("dwevmfrmH")

        ' Any missing or negative value leaves the form at its designer position and size. Val
        ' then converts the strings to numbers.
        If varX Is Nothing Then
            Exit Sub
        End If
        If varY Is Nothing Then
            Exit Sub
        End If
        If varWidth Is Nothing Then
            Exit Sub
        End If
        If varHeight Is Nothing Then
            Exit Sub
        End If

        If varX < 0 Then
            Exit Sub
        End If
        If varY < 0 Then
            Exit Sub
        End If
        If varWidth < 0 Then
            Exit Sub
        End If
        If varHeight < 0 Then
            Exit Sub
        End If

        p = New Point(Val(varX), Val(varY))
        win = Val(varWidth)
        hin = Val(varHeight)
        DWEventForm.Location = p
        DWEventForm.Width = win
        DWEventForm.Height = hin
    End Sub

    Private Sub frmdwLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DWEventForm = Me
        GetFormLocationAndSize()
        ' Starts the request whose reply arrives later through n_Addevents.
        SendTCP("SENDEVENTS:")
        fname = GetDWRegSettings("DEFDir")
        fname = fname + "Events.log"
    End Sub

    Private Sub LoadLog(ByVal fileN As String)
        Dim x As String
        Try
            Dim s As New System.IO.StreamReader(fileN)

            x = s.ReadLine
            Do While x Is Nothing = False
                ' Inserting each line at index 0 reverses the file, so the last line read appears
                ' first.
                Listview1.Items.Insert(0, x)
                x = s.ReadLine
            Loop
            s.Close()
        Catch ex As Exception
            MsgBox("Error reading Events file " + fileN + " " + ex.Message)
        End Try
    End Sub

    Private Sub Form1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Keeps the list 30 pixels narrower and 80 pixels shorter than the form. Below those sizes
        ' the list keeps its last size.
        If Me.Width > 30 Then
            Me.Listview1.Width = Me.Width - 30
        End If
        If Me.Height > 80 Then
            Me.Listview1.Height = Me.Height - 80
        End If
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ' Drops the old client, so a late reply from it is no longer handled here, before the list
        ' is cleared and the events are requested again.
        n = Nothing
        Listview1.Items.Clear()
        SendTCP("SENDEVENTS:")
    End Sub

    Private Sub frmDwEvents_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Saves the form's geometry so that the next load can restore it.
        SetFormLocationAndSize()
    End Sub
End Class
