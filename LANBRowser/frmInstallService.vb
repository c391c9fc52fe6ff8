Public Class frmInstallService

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Const SERVICE_WIN32_OWN_PROCESS As Integer = &H10
    Private Const SERVICE_INTERACTIVE_PROCESS As Integer = &H100
    Private Const SERVICE_AUTO_START As Integer = 2
    Private Const SERVICE_DEMAND_START As Integer = 3
    Private Const SERVICE_DISABLED As Integer = 4

    ''' <summary>
    ''' Asks for the service to install on GLobals.ServiceStartDevice. On OK the answers are in
    ''' GLobals.ServInstallXfer, which the caller hands to ServicesMod.CreateAService for each
    ''' device.
    ''' </summary>
    Private Sub frmInstallService_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Install a service on " & DevName()
        cbstart.Items.Clear()
        cbstart.Items.AddRange(New Object() {"Automatic", "Manual", "Disabled"})
        cbstart.SelectedIndex = 0
        rblocal.Checked = True
    End Sub

    Private Function DevName() As String
        Dim d As String = GLobals.ServiceStartDevice
        If d Is Nothing Then Return String.Empty
        If d.StartsWith("\\") Then d = Mid(d, 3)
        Return d
    End Function

    ''' <summary>
    ''' The program is picked from the device's drive shares (frmInstallSrv1), which give
    ''' "\\device\C$\dir\prog.exe"; the service needs the device's own path, "C:\dir\prog.exe".
    ''' </summary>
    Private Sub bexe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bexe.Click
        GLobals.FileStartDev = DevName()
        GLobals.FileSelPath = String.Empty
        Dim f As New frmInstallSrv1
        If f.ShowDialog(Me) = DialogResult.OK Then
            If GLobals.FileSelPath.Length > 0 Then tbexe.Text = ToLocalPath(GLobals.FileSelPath)
        End If
    End Sub

    Friend Shared Function ToLocalPath(ByVal unc As String) As String
        If Not unc.StartsWith("\\") Then Return unc
        Dim p() As String = Mid(unc, 3).Split("\"c)
        If p.Length < 2 Then Return unc
        Dim sh As String = p(1)
        If sh.Length = 2 And sh.EndsWith("$") Then
            Dim s As String = sh.Substring(0, 1) & ":"
            Dim i As Integer
            For i = 2 To p.Length - 1
                s = s & "\" & p(i)
            Next
            If p.Length = 2 Then s = s & "\"
            Return s
        End If
        Return unc
    End Function

    ''' <summary>
    ''' An account and its password apply to "This account"; the desktop option to Local System.
    ''' </summary>
    Private Sub rbthisaccount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbthisaccount.CheckedChanged
        Dim named As Boolean = rbthisaccount.Checked
        tbaccount.Enabled = named
        tbpwd1.Enabled = named
        tbpwd2.Enabled = named
        bbrowse.Enabled = named
        intwithdesktop.Enabled = Not named
    End Sub

    ''' <summary>
    ''' As in FrmServDetails: an account of the device itself is written .\name.
    ''' </summary>
    Private Sub bbrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bbrowse.Click
        GLobals.ServiceSelectedUser = String.Empty
        Dim f As New frmServiceSelUser
        f.HostMachine = DevName()
        If f.ShowDialog(Me) = DialogResult.OK Then
            Dim un As String = GLobals.ServiceSelectedUser
            Dim mn As String = "\\" & DevName()
            If InStr(un.ToUpper, mn.ToUpper) = 1 Then
                Dim spl() As String = un.Split("\"c)
                un = ".\" & spl(spl.Length - 1)
            End If
            Me.tbaccount.Text = un
            Me.tbpwd1.Text = String.Empty
            Me.tbpwd2.Text = String.Empty
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If tbname.Text.Trim.Length = 0 Then
            MsgBox("Please enter the service name")
            Exit Sub
        End If
        If tbexe.Text.Trim.Length = 0 Then
            MsgBox("Please enter the program the service runs")
            Exit Sub
        End If
        If rbthisaccount.Checked Then
            If tbaccount.Text.Trim.Length = 0 Then
                MsgBox("Please enter the account the service logs on as")
                Exit Sub
            End If
            If tbpwd1.Text <> tbpwd2.Text Then
                MsgBox("The passwords do not match")
                Exit Sub
            End If
        End If

        Dim x As New GLobals.ServiceInstallStuff
        x.Theservice = tbname.Text.Trim
        x.DisplayName = tbdisplay.Text.Trim
        If x.DisplayName.Length = 0 Then x.DisplayName = x.Theservice
        x.Description = tbdesc.Text
        x.startupparms = tbparms.Text.Trim
        ' A program path with spaces is quoted so the service manager does not split it.
        Dim exe As String = tbexe.Text.Trim
        If InStr(exe, " ") > 0 And Not exe.StartsWith("""") Then exe = """" & exe & """"
        If x.startupparms.Length > 0 Then exe = exe & " " & x.startupparms
        x.TheExe = exe
        Select Case cbstart.SelectedIndex
            Case 0 : x.Startype = SERVICE_AUTO_START
            Case 1 : x.Startype = SERVICE_DEMAND_START
            Case Else : x.Startype = SERVICE_DISABLED
        End Select
        x.SVType = SERVICE_WIN32_OWN_PROCESS
        ' CreateService takes the dependencies as a list of names, each ended by a null, with an
        ' extra null at the end.
        x.Dependents = Nothing
        Dim d As String
        For Each d In tbdepends.Text.Split(";"c)
            If d.Trim.Length > 0 Then x.Dependents = x.Dependents & d.Trim & ControlChars.NullChar
        Next
        If Not x.Dependents Is Nothing Then x.Dependents = x.Dependents & ControlChars.NullChar
        If rbthisaccount.Checked Then
            x.Tuser = tbaccount.Text.Trim
            x.TPASS = tbpwd1.Text
        Else
            ' Nothing makes CreateService use the LocalSystem account.
            x.Tuser = Nothing
            x.TPASS = Nothing
            If intwithdesktop.Checked Then x.SVType = x.SVType Or SERVICE_INTERACTIVE_PROCESS
        End If
        GLobals.ServInstallXfer = x
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
