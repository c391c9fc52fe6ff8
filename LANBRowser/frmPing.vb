Public Class frmPing

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Raised by Start once SearchStuff holds the ping; Form1 runs it as a task (PingUtilThread1).
    ''' </summary>
    Public Event StartPing()

    Private Sub frmPing_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cbType.SelectedIndex = 0
        Try
            nTTL.Value = GLobals.DefaultTTL
            nTout.Value = GLobals.DefaultTout
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hands the ping to Form1 in SearchStuff.OtherParameters as PingUtilThread1 reads them: the
    ''' task's number (1 range, 2 device file, 3 view file, 4 resolve the devices of a file), then
    ''' for a range the first and last IP address (the first alone pings one), TTL and timeout, for
    ''' the others the file, TTL and timeout. GlobalInUse stays set until the thread has read them.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim first As String = TextBox1.Text.Trim
        Dim last As String = TextBox2.Text.Trim
        If first.Length = 0 Then Exit Sub
        Dim sp As GLobals.SearchParameters
        If cbType.SelectedIndex = 0 Then
            If last.Length = 0 Then last = first
            Dim a, b As Long
            a = IPToLong(first)
            b = IPToLong(last)
            If a < 0 Or b < 0 Or b < a Then
                MsgBox("Please enter a range of IP addresses, lowest first")
                Exit Sub
            End If
            sp.OtherParameters = New String() {"1", first, last, nTTL.Value.ToString, nTout.Value.ToString}
        Else
            sp.OtherParameters = New String() {(cbType.SelectedIndex + 1).ToString, first, nTTL.Value.ToString, nTout.Value.ToString}
        End If
        Do While GLobals.GlobalInUse
            Application.DoEvents()
        Loop
        GLobals.GlobalInUse = True
        GLobals.SearchStuff = sp
        RaiseEvent StartPing()
        Me.Close()
    End Sub

    Private Function IPToLong(ByVal s As String) As Long
        Dim p() As String = s.Split("."c)
        Dim v As Long = 0
        Dim i As Integer
        If p.Length <> 4 Then Return -1
        For i = 0 To 3
            If Not IsNumeric(p(i)) Then Return -1
            If CLng(p(i)) < 0 Or CLng(p(i)) > 255 Then Return -1
            v = v * 256 + CLng(p(i))
        Next
        Return v
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
