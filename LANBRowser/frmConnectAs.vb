' Connects to a list of remote machines with one set of credentials. The Load handler splits
' DevicestoAttachTo into the list box and restores the last user and domain from the registry
' under AppRegParmPath. Edits to the user, password or domain fields re-run CheckButtons to decide
' whether Connect is enabled. On Connect, the user and domain are saved, each listed machine goes
' through Connectas to WNetAddConnection2, and each machine's outcome is gathered into a
' frmResponse dialog before this form closes or returns OK.
Partial Public Class frmConnectAs
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Passed by reference to WNetAddConnection2, so the field order follows the Win32 structure's
    ''' layout.
    ''' </summary>
    Public Structure NETRESOURCE
        Public dwScope As Integer
        Public dwType As Integer
        Public dwDisplayType As Integer
        Public dwUsage As Integer
        Public LocalName As String
        Public RemoteName As String
        Public Comment As String
        Public Provider As String
    End Structure

    ''' <summary>
    ''' Returns 0 on success, otherwise an error code; the A alias with Declare marshals the strings
    ''' as ANSI.
    ''' </summary>
    Declare Function WNetAddConnection2 Lib "mpr.dll" Alias "WNetAddConnection2A" (ByRef netResource As NETRESOURCE, ByVal password As String, ByVal Username As String, ByVal Flag As Integer) As Integer

    ''' <summary>
    ''' Comma-separated machine names that must be set before the form loads; for example "PC1, PC2"
    ''' gives two list entries, with the leading space trimmed later in Connectas.
    ''' </summary>
    Public DevicestoAttachTo As String

    Private Sub frmConnectAs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Devices() As String = DevicestoAttachTo.Split(",")
        Dim inputnum As Integer

        ListBox1.Items.Clear()
        For inputnum = 0 To Devices.Length - 1
            ListBox1.Items.Add(Devices(inputnum))
        Next

        LoadKeys()

        ' Stays disabled until a text change runs CheckButtons.
        bnconnect.Enabled = False

    End Sub

    Private Sub LoadKeys()

        Dim RegKey As Microsoft.Win32.RegistryKey
        Dim u, d As String

        RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppRegParmPath, False)

        Try
            ' A missing value gives Nothing, which leaves the matching text box unchanged.
            u = CType(RegKey.GetValue("DefConnectAsU"), String)
            d = CType(RegKey.GetValue("DefConnectAsD"), String)
            If Not u Is Nothing Then tbuser.Text = u
            If Not d Is Nothing Then tbdomain.Text = d

        Catch ex As Exception
        End Try

        RegKey.Close()

    End Sub
    Private Sub SaveKeys()
        Dim RegKey As Microsoft.Win32.RegistryKey

        RegKey = Nothing

        Try
            ' Any failure to open or write the key is swallowed, so connecting still goes ahead.
            RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppRegParmPath, True)

            RegKey.SetValue("DefConnectAsU", tbuser.Text)
            RegKey.SetValue("DefConnectAsD", tbdomain.Text)

        Catch ex As Exception
        Finally
            If Not RegKey Is Nothing Then RegKey.Close()
        End Try

    End Sub

    Private Function Connectas(ByVal dev As String, ByVal usr As String, ByVal pass As String, ByVal dom As String) As Integer

        Dim netr As New NETRESOURCE()

        Try
            netr.dwType = 0
            netr.LocalName = vbNullChar

            ' For dev " PC1 " the remote name becomes "\\PC1" plus a null, which names the machine
            ' itself rather than a share.
            netr.RemoteName = "\\" & Trim(dev) & vbNullChar

            Dim password As String = pass & ControlChars.NullChar
            Dim userName As String = usr & ControlChars.NullChar
            ' With domain "CORP" and user "bob" the name sent is "CORP\bob"; an empty domain sends
            ' the bare user name.
            If Not String.IsNullOrEmpty(dom) Then userName = dom & "\" & usr & ControlChars.NullChar

            Dim result As Long

            LANBmain.DoEvents()

            result = WNetAddConnection2(netr, password, userName, 0)
            Connectas = CInt(result)

        Catch ex As Exception

            ' Any exception is reported as -1, which bnconnect_Click handles as a plain error with
            ' no ErrText lookup.
            Connectas = -1
        End Try

    End Function

    Private Sub CheckButtons()

        Dim u As Boolean = False
        Dim p As Boolean = False
        Dim d As Boolean = False


        If ListBox1.Items.Count = 0 Then
            u = False
        Else
            u = True
        End If


        If tbuser Is Nothing Then
            p = False
        Else
            p = True
        End If
        If tbdomain Is Nothing Then
            d = False
        Else
            d = True
        End If

        If tbuser.Text.Length > 0 Then
            p = True
        Else
            p = False
        End If
        If tbdomain.Text.Length > 0 Then
            d = True
        Else
            d = False
        End If


        ' Connect is enabled only when the list has at least one entry and both user and domain
        ' are non-empty; the password may be blank.
        If Not p Or Not u Or Not d Or Not u Then
            Me.bnconnect.Enabled = False

        Else
            Me.bnconnect.Enabled = True

        End If

    End Sub

    Private Sub bnconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnconnect.Click
        ' Saved before connecting, so the user and domain persist even if every connection fails.
        SaveKeys()
        Dim f As New frmResponse()
        Dim i As Integer

        For i = 0 To ListBox1.Items.Count - 1
            Dim dev As String = ListBox1.Items.Item(i)
            Dim scode As Integer = 0
            Dim domain, password, username As String

            username = tbuser.Text
            password = tbpassword.Text
            domain = tbdomain.Text

            scode = Connectas(dev, username, password, domain)
            ' Results are added to the dialog text, one line per machine, in list order.
            Select Case scode
                Case 0
                    f.TextBox1.Text &= "Successfully connected to " & dev & vbCrLf
                Case -1
                    f.TextBox1.Text &= "Error connecting to " & dev & vbCrLf
                Case Else
                    f.TextBox1.Text &= "Error connecting to " & dev & "-" & ErrText(scode) & vbCrLf
            End Select


        Next


        f.ShowDialog(Me)

        ' A modal caller gets OK back, while a modeless form closes itself.
        If Me.Modal Then
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.Close()
        End If

    End Sub

    Private Sub tbuser_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbuser.TextChanged
        CheckButtons()
    End Sub

    Private Sub tbpassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbpassword.TextChanged
        CheckButtons()
    End Sub

    Private Sub tbdomain_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbdomain.TextChanged
        CheckButtons()
    End Sub

    Private Sub bncan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bncan.Click
        If Me.Modal Then
            DialogResult = Windows.Forms.DialogResult.Cancel
        Else
            Me.Close()
        End If
    End Sub

End Class
