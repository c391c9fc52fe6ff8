Public Class frmPing

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private icmp As DBICMP
    Private Stopping As Boolean = False

    Private Sub frmPing_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            nTTL.Value = GLobals.DefaultTTL
            nTout.Value = GLobals.DefaultTout
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Pings the device, or every address from the first IP address to the second when both are
    ''' given, through DBICMP; one line per address.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim first As String = TextBox1.Text.Trim
        Dim last As String = TextBox2.Text.Trim
        If first.Length = 0 Then Exit Sub
        Dim targets As New ArrayList
        If last.Length = 0 Then
            targets.Add(first)
        Else
            Dim a, b As Long
            a = IPToLong(first)
            b = IPToLong(last)
            If a < 0 Or b < 0 Or b < a Then
                MsgBox("Please enter a range of IP addresses, lowest first")
                Exit Sub
            End If
            Dim n As Long
            For n = a To b
                targets.Add(LongToIP(n))
            Next
        End If
        Button2.Enabled = False
        Button3.Enabled = True
        Stopping = False
        icmp = New DBICMP
        Dim t As String
        For Each t In targets
            If Stopping Then Exit For
            Dim resp As String
            Try
                resp = icmp.PingByName(t, CShort(nTTL.Value), CShort(nTout.Value))
            Catch ex As Exception
                resp = "ERROR " & ex.Message
            End Try
            Dim ip As String = icmp.GetIPFromName(t)
            If ip.Length > 0 And ip <> t Then
                ListBox1.Items.Add(t & " [" & ip & "]  " & resp)
            Else
                ListBox1.Items.Add(t & "  " & resp)
            End If
            ListBox1.TopIndex = ListBox1.Items.Count - 1
            Application.DoEvents()
        Next
        icmp = Nothing
        Button2.Enabled = True
        Button3.Enabled = False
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

    Private Function LongToIP(ByVal v As Long) As String
        Return ((v >> 24) And 255).ToString & "." & ((v >> 16) And 255).ToString & "." & ((v >> 8) And 255).ToString & "." & (v And 255).ToString
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Stopping = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Stopping = True
        Me.Close()
    End Sub

End Class
