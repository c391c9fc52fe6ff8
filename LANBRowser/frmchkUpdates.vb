''' <summary>
''' A dialog offering either an update check or, for licensed users, a download of the full setup.
''' Button1_Click_1 dispatches on the combo box index: index 0 hands off to ChkUpdates.CheckUpdates1
''' and closes the form, while index 1 runs DownloadFullInstall and then shows LinkLabel1.
''' DownloadFullInstall asks the license server for a download location and stores it in
''' DownloadURL. Clicking the link later opens that stored address, so DownloadURL is the state the
''' two steps share.
''' </summary>
Public Class frmchkUpdates

    Public Sub New()
        MyBase.New()

        '  This call is required by the Windows Form Designer.
        InitializeComponent()

        '  Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub frmchkUpdates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The list is cleared before filling so that reloading the form does not duplicate items;
        ' the order must match the indexes dispatched in Button1_Click_1.
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("Check for updates")
        If LicStatus Then
            ComboBox1.Items.Add("Download the full setup")
        End If
        ComboBox1.Text = ComboBox1.Items.Item(0)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Select Case ComboBox1.SelectedIndex
            Case 0
                ChkUpdates.CheckUpdates1()
                Me.Close()
            Case 1

        End Select
    End Sub
    Private Sub DownloadFullInstall()
        Dim myurl As String
        Dim resArray() As String
        Dim myreader As System.IO.StreamReader
        Dim mystream As System.IO.Stream
        Dim res As String
        Dim mybuffer(256) As Char
        Dim bytesread As Integer
        Dim Ensure As System.Text.Encoding
        Dim I As Integer
        Dim countit As Integer
        Dim serial As String
        Dim myrequest As System.Net.WebRequest
        Dim myresponse As System.Net.WebResponse

        Try
            ' The serial comes from LicKey or, if that is Nothing, from GetLicensecode, with
            ' spaces and hyphens stripped, so "AB-12 34" becomes "AB1234".
            serial = LicModule.LicKey
            If serial Is Nothing Then
                serial = LicModule.GetLicensecode()
            End If
            serial = serial.Replace(" ", "")
            serial = serial.Replace("-", "")
            ' The presence of upgrade.dat in DefDir selects the dwelocu.pl script instead of
            ' dweloc.pl.
            If System.IO.File.Exists(DefDir & "upgrade.dat") Then
                myurl = "http://" & LicModule.LicServer() & "/cgi-bin/dwelocu.pl?"
            Else
                myurl = "http://" & LicModule.LicServer() & "/cgi-bin/dweloc.pl?"
            End If

            ' These checks test LicKey itself, not the stripped serial, so a Nothing or empty
            ' LicKey ends here with a message before any request is made.
            If LicModule.LicKey Is Nothing Then
                MsgBox("Invalid Option")
                Exit Sub
            End If
            If LicModule.LicKey.Length = 0 Then
                MsgBox("Invalid Option")
                Exit Sub
            End If
            ' The stripped serial is the whole query string after "?".
            myurl = myurl & serial
            myrequest = System.Net.WebRequest.Create(myurl)

            myresponse = myrequest.GetResponse()
            mystream = myresponse.GetResponseStream

            Ensure = System.Text.Encoding.GetEncoding("utf-8")
            ' Ensure that you explicitly specify the proper encoding necessary to read the stream if that encoding differs from the .NET Framework's default encoding (UTF8).
            myreader = New IO.StreamReader(mystream, Ensure)

            countit = 0
            ' The response is read in chunks of up to 256 characters and appended to res, so a tag
            ' split across two chunks is still found once both parts have arrived.
            bytesread = myreader.Read(mybuffer, 0, 256)
            While bytesread > 0
                ReDim Preserve resArray(countit)
                res = res & New String(mybuffer, 0, bytesread)
                If InStr(res.ToUpper, "<LC>") > 0 Then
                    Dim p, p2 As Integer
                    ' InStr is 1-based: for "xx<LC>abc</LC>", p is 3 and p2 is 10; Mid(res, 1, 9)
                    ' gives "xx<LC>abc", and Mid from p + 4 = 7 gives "abc".
                    p = InStr(res.ToUpper, "<LC>")
                    p2 = InStr(res.ToUpper, "</LC>")
                    If p > 0 And p2 > 0 Then
                        Dim tmp As String
                        tmp = Mid(res, 1, p2 - 1)
                        tmp = Mid(tmp, p + 4, tmp.Length)
                        resArray(countit) = tmp
                        countit = countit + 1
                        DownloadURL = tmp
                        ' After the first complete tag the response is closed and the GoTo leaves
                        ' both the loop and the Try block.
                        myresponse.Close()
                        GoTo jumpOut
                    End If
                End If
                bytesread = myreader.Read(mybuffer, 0, 256)
            End While
            myreader.Close()
            myresponse.Close()

            For I = 0 To resArray.Length - 1
            Next
        Catch ex As Exception
            ' On any error, whatever was opened is closed and the message is shown; DownloadURL
            ' keeps its earlier value.
            If myreader IsNot Nothing Then myreader.Close()
            If myresponse IsNot Nothing Then myresponse.Close()
            MsgBox("Error " & ex.Message)
        End Try
jumpOut:
        Try
            If DownloadURL.Length > 0 Then
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Written only by DownloadFullInstall and read by the link handler; it starts out empty.
    ''' </summary>
    Private DownloadURL As String = String.Empty
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        Try
            ' No stored address means the click does nothing.
            If DownloadURL Is Nothing Then
                Exit Sub
            End If
            If DownloadURL.Length = 0 Then
                Exit Sub
            End If
            Dim res As String
            res = DownloadURL
            Try
                If Not res.ToUpper.StartsWith("HTTP://") AndAlso Not res.ToUpper.StartsWith("HTTPS://") Then
                    res = "http://" & DownloadURL
                End If
            Catch ex As Exception
            End Try
            System.Diagnostics.Process.Start(res)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Select Case ComboBox1.SelectedIndex
            Case 0
                ChkUpdates.CheckUpdates1()
                Me.Close()
            Case 1
                ' The link is shown after any download attempt, even one that found no address,
                ' and the link handler's guards cover that case.
                If LicStatus Then
                    ' The network call blocks the UI thread, so the wait cursor shows during it.
                    Me.Cursor = Cursors.WaitCursor
                    DownloadFullInstall()
                    LinkLabel1.Visible = True
                    Me.Cursor = Cursors.Default
                Else
                    LinkLabel1.Visible = False
                End If
        End Select
    End Sub
End Class
