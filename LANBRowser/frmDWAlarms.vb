' Shows alarm records fetched through a TCP request: the form sends "SENDALARMS:" through a TCPClA
' and receives a file path back through the AddAlarms event. n_AddAlarms reads that tab-separated
' file into ListView1, copies the items into the visible lvAlarms and deletes the file. Window
' position and size are saved to the registry on closing and restored on load.
Imports System.IO
Imports System.Net.Sockets
Partial Public Class frmDWAlarms

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Declared WithEvents so the handlers below stay bound to whichever TCPClA instance SendTCP
    ''' last assigned.
    ''' </summary>
    Dim WithEvents n As TCPClA
    Private fname As String = String.Empty
    Private Sub frmDWAlarms_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set before the TCP request, because TCPClA writes its status text to GLobals.DWAlarmForm
        ' while it waits.
        GLobals.DWAlarmForm = Me
        GetFormLocationAndSize()
        SendTCP("SENDALARMS:")
    End Sub
    Private Sub SetFormLocationAndSize()
        Dim x As Int32
        Dim y As Int32
        Dim w As Int32
        Dim h As Int32
        x = GLobals.DWAlarmForm.Location.X
        y = GLobals.DWAlarmForm.Location.Y
        w = GLobals.DWAlarmForm.Width
        h = GLobals.DWAlarmForm.Height
        GLobals.SetRegValue(GLobals.AppRegParmPath, "dwamfrmx", x.ToString)
        GLobals.SetRegValue(GLobals.AppRegParmPath, "dwamfrmy", y.ToString)
        GLobals.SetRegValue(GLobals.AppRegParmPath, "dwamfrmW", w.ToString)
        GLobals.SetRegValue(GLobals.AppRegParmPath, "dwamfrmH", h.ToString)
    End Sub
    Private Sub GetFormLocationAndSize()
        Dim fwview As Point
        Dim fsx As String = GLobals.GetRegSettings("dwamfrmx")
        Dim fsy As String = GLobals.GetRegSettings("dwamfrmy")
        Dim fsw As String = GLobals.GetRegSettings("dwamfrmW")
        Dim fsh As String = GLobals.GetRegSettings("dwamfrmH")
        ' If any saved value is missing or negative, the designer's location and size are kept.
        If fsx Is Nothing Then Exit Sub
        If fsy Is Nothing Then Exit Sub
        If fsw Is Nothing Then Exit Sub
        If fsh Is Nothing Then Exit Sub
        If CDbl(fsx) < 0 Then Exit Sub
        If CDbl(fsy) < 0 Then Exit Sub
        If CDbl(fsw) < 0 Then Exit Sub
        If CDbl(fsh) < 0 Then Exit Sub
        fwview = New Point(CInt(Val(fsx)), CInt(Val(fsy)))
        Dim sw As Int32 = CInt(Val(fsw))
        Dim sh As Int32 = CInt(Val(fsh))
        GLobals.DWAlarmForm.Location = fwview
        GLobals.DWAlarmForm.Width = sw
        GLobals.DWAlarmForm.Height = sh
    End Sub
    Private Sub n_eventmsg(ByVal aline As String) Handles n.Eventmsg
        MsgBox(aline)
    End Sub
    ''' <summary>
    ''' aline is the reply text from its 13th character onward, treated as the path of a file that
    ''' is read once and then deleted.
    ''' </summary>
    Private Sub n_AddAlarms(ByVal aline As String) Handles n.AddAlarms
        Dim sr As System.IO.StreamReader = Nothing
        Try
            Dim fn As String = aline
            Dim fi As FileInfo
            Dim i As Int32
            Dim spt() As String
            Dim datapt As String
            Dim lvi As ListViewItem
            If System.IO.File.Exists(fn) = False Then
                MsgBox("Events:" & fn & " does not exist")
                Exit Sub
            End If
            fi = New FileInfo(fn)
            If fi.Length = 0 Then
                MsgBox("Events:" & fn & " is empty")
                ' An empty file is deleted so the next request does not find it again.
                System.IO.File.Delete(fn)
                Exit Sub
            End If
            sr = New System.IO.StreamReader(fn)
            ListView1.Items.Clear()
            Dim cnt As Int32 = 0
            Dim aline1 As String = sr.ReadLine

            Do Until aline1 Is Nothing
                spt = aline1.Split(CChar(vbTab))
                ' Fields from index 10 onward are concatenated with no separator. For a line with
                ' 13 fields a0..a12, spt becomes a0..a10 followed by a10&a11&a12, so every long
                ' line yields 12 columns.
                If spt.Length > 10 Then
                    datapt = String.Empty
                    For i = 10 To spt.Length - 1
                        datapt = datapt & spt(i)
                    Next
                End If
                If spt.Length > 10 Then
                    ReDim Preserve spt(11)
                    spt(11) = datapt
                End If
                lvi = New ListViewItem(spt)
                ListView1.Items.Add(lvi)
                aline1 = sr.ReadLine
            Loop
            sr.Close()
            lvAlarms.Items.Clear()
            ' Deleted before the display copy, so an error below still leaves the file consumed.
            System.IO.File.Delete(aline)
            lvAlarms.BeginUpdate()
            lvAlarms.Items.Clear()
            ' Freezes redrawing of the whole form while items are copied, and the 0 call below
            ' releases it.
            LockWindowUpdate(Me.Handle.ToInt32)

            For i = 0 To ListView1.Items.Count - 1
                ' Each item is cloned because a ListViewItem cannot belong to two ListViews at
                ' once.
                lvAlarms.Items.Add(CType(ListView1.Items(i).Clone(), ListViewItem))
            Next
            lvAlarms.EndUpdate()
            LockWindowUpdate(0)
        Catch ex As Exception
            MsgBox("Events: Error:" & ex.Message())
            Exit Sub
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try
    End Sub
    Private Sub SendTCP(ByVal s As String)
        ' A fresh instance resets TCPClA's per-instance timeout flag, so an earlier time-out does
        ' not end this request at once.
        n = New TCPClA()
        n.SendTCP(s)
    End Sub

    Private Sub frmDWAlarms_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Keeps a 20-pixel horizontal and a 50-pixel vertical margin, applied only when the form
        ' is larger than those margins.
        If Me.Width > 20 Then lvAlarms.Width = Me.Width - 20
        If Me.Height > 50 Then lvAlarms.Height = Me.Height - 50
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        n = Nothing
        lvAlarms.Items.Clear()
        SendTCP("SENDALARMS:")
    End Sub

    Private Sub frmDWAlarms_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Persists bounds read by GetFormLocationAndSize on the next load.
        SetFormLocationAndSize()
    End Sub
End Class
