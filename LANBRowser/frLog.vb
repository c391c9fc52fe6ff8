Public Class frLog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private WithEvents b As MonDWLogfile
    Private Delegate Sub AddLineDelegate(ByVal s As String)

    ''' <summary>
    ''' The log this window shows: the system log (frmchLog shows the change log).
    ''' </summary>
    Protected Overridable Function LogFile() As String
        Return GLobals.Systemlog
    End Function

    Private Sub frLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadLog(LogFile())
    End Sub

    ''' <summary>
    ''' Shows the log, newest line first, and then follows the file for new lines.
    ''' </summary>
    Private Sub LoadLog(ByVal fileN As String)
        ListBox1.Items.Clear()
        If b IsNot Nothing Then
            b.Stopit()
            b = Nothing
        End If
        Try
            Dim sline As String
            Dim myreader As New IO.StreamReader(fileN)
            sline = myreader.ReadLine()
            While Not (sline Is Nothing)
                ListBox1.Items.Insert(0, sline)
                sline = myreader.ReadLine()
            End While
            myreader.Close()
            GLobals.LogRecords = ListBox1.Items.Count
            b = New MonDWLogfile
            b.Filename = fileN
            b.RuniT()
        Catch ex As Exception
            MsgBox("Error reading log file " & fileN & " " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' MonDWLogfile raises ShowData from its file watcher's thread.
    ''' </summary>
    Private Sub b_showdata(ByVal s As String) Handles b.ShowData
        Try
            If s Is Nothing Then Exit Sub
            If ListBox1.InvokeRequired Then
                ListBox1.BeginInvoke(New AddLineDelegate(AddressOf AddLine), New Object() {s})
            Else
                AddLine(s)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub AddLine(ByVal s As String)
        ListBox1.Items.Insert(0, s)
    End Sub

    Private Sub refresh_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles refresh_file.Click
        LoadLog(LogFile())
    End Sub

    Private Sub close_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles close_file.Click
        Me.Close()
    End Sub

    Private Sub frLog_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If b IsNot Nothing Then b.Stopit()
        b = Nothing
    End Sub

End Class
