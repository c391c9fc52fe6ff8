' Shows a log file in a list box, newest line at the top, and keeps it updated while the form is
' open. On load the log's directory and optional file name are read from a registry key under
' HKEY_LOCAL_MACHINE, and a missing or empty name falls back to a fixed default name. LoadLog then
' fills ListBox1 and starts a MonDWLogfile watcher whose ShowData lines b_showdata inserts at the
' top.
Imports Microsoft.Win32

Partial Public Class frmdwLog
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private WithEvents b As MonDWLogfile
    Private TheFileName As String, fname As String = String.Empty
    Private Sub frmdwLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim myreg As RegistryKey
        Dim DefDir As String
        myreg = Registry.LocalMachine.OpenSubKey("Software\MelreNor\Devwatch\Settings", False)

        Try
            ' OpenSubKey returns Nothing when the key is absent, so GetValue then throws and
            ' loading stops after the message.
            DefDir = CType(myreg.GetValue("DEFDir"), String)
        Catch ex As Exception
            MsgBox("Unable to find log file " & ex.Message)
            If myreg IsNot Nothing Then myreg.Close()
            Exit Sub
        End Try
        Try
            TheFileName = CType(myreg.GetValue("Deflogfile"), String)
            If TheFileName Is Nothing Then
                ' DefDir is joined directly, so it needs its own trailing backslash for the
                ' default name to land inside that folder.
                TheFileName = DefDir & "Devwatch20.log"
            ElseIf TheFileName.Length = 0 Then
                TheFileName = DefDir & "Devwatch20.log"

            End If
        Catch ex As Exception ' does not exist ?
            TheFileName = DefDir & "Devwatch20.log"
        End Try
        myreg.Close()
        GLobals.LogRecords = Me.ListBox1.Items.Count
        LoadLog(TheFileName)

    End Sub

    Private Sub LoadLog(ByVal fileN As String)
        Try
            Dim sline As String
            Dim myreader As New IO.StreamReader(fileN)
            sline = myreader.ReadLine()
            While Not (sline Is Nothing)
                ' Inserting at index 0 reverses file order, so the newest line is shown first,
                ' matching how b_showdata adds later lines.
                ListBox1.Items.Insert(0, sline)
                sline = myreader.ReadLine()
            End While
            myreader.Close()
            b = New MonDWLogfile

            b.Filename = fileN
            b.RuniT()
        Catch ex As Exception
            MsgBox("Error reading log file " & fileN & " " & ex.Message)
        End Try

    End Sub

    Private Sub Form1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged

        If Me.Width > 30 Then
            Me.ListBox1.Width = Me.Width - 30
        End If

        If Me.Height > 80 Then
            Me.ListBox1.Height = Me.Height - 80
        End If
    End Sub

    Private Sub b_showdata(ByVal s As String) Handles b.ShowData
        Try
            If Not (s Is Nothing) Then ListBox1.Items.Insert(0, s)
        Catch ex As Exception

        End Try
    End Sub
End Class
