Public Class frmProcess

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The device whose processes are shown; set before the form is made (see LaunchProcesses).
    ''' </summary>
    Public Shared DEVToView As String = String.Empty

    Private WithEvents Procs As WProcess
    Private Dev As String = String.Empty

    Private Sub frmProcess_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dev = DEVToView
        If Dev Is Nothing Then Dev = String.Empty
        If Dev.StartsWith("\\") Then Dev = Mid(Dev, 3)
        Me.Text = "Processes on " & Dev
    End Sub

    Private Sub frmProcess_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        RefreshList()
    End Sub

    ''' <summary>
    ''' Lists the device's processes through WProcess, one ProcessString per process.
    ''' </summary>
    Private Sub RefreshList()
        Me.Cursor = Cursors.WaitCursor
        StatusBar1.Text = "Reading processes on " & Dev & "..."
        Application.DoEvents()
        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        Procs = New WProcess
        Procs.Startit(Dev, -1)
        Procs = Nothing
        ListView1.EndUpdate()
        StatusBar1.Text = ListView1.Items.Count.ToString & " processes on " & Dev
        Me.Cursor = Cursors.Default
        end_process.Enabled = False
    End Sub

    Private Sub Procs_ProcessString(ByVal Devn As String, ByVal procname As String, ByVal pid As String, ByVal Cpupcnt As Object, ByVal CpuTime As String, ByVal MemUsg As String, ByVal pMemusg As String, ByVal baseprio As String, ByVal mytask As Integer) Handles Procs.ProcessString
        If procname = "ERROR" Then
            MsgBox("Unable to read the processes on " & Devn & ". " & pid)
            Exit Sub
        End If
        Dim row() As String = {procname, pid, CStr(Cpupcnt), CpuTime, MemUsg, pMemusg, baseprio}
        ListView1.Items.Add(New ListViewItem(row))
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        end_process.Enabled = ListView1.SelectedItems.Count > 0
    End Sub

    ''' <summary>
    ''' Ends the selected processes through WProcess.KillProcess, which answers with text holding
    ''' "killed" on success.
    ''' </summary>
    Private Sub EndSelected()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        If MsgBox("End the " & ListView1.SelectedItems.Count.ToString & " selected process(es) on " & Dev & "?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
        Dim p As New WProcess
        Dim li As ListViewItem
        Dim failed As String = String.Empty
        For Each li In ListView1.SelectedItems
            Dim st As String = p.KillProcess(Dev, CInt(Val(li.SubItems(1).Text)))
            If InStr(st.ToUpper, "KILLED") > 0 Then
                ZAddtoChangelog("process " & li.Text & " (" & li.SubItems(1).Text & ") killed on " & Dev)
            Else
                failed = failed & st & vbCrLf
            End If
        Next
        If failed.Length > 0 Then MsgBox(failed)
        RefreshList()
    End Sub

    Private Sub end_process_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles end_process.Click, end_context.Click
        EndSelected()
    End Sub

    Private Sub refresh_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles refresh_file.Click
        RefreshList()
    End Sub

    Private Sub close_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles close_file.Click
        Me.Close()
    End Sub

End Class
