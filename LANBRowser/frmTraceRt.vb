Public Class frmTraceRt
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        AddHandler Timer1.Tick, AddressOf Timer1_Tick
    End Sub

    Dim intimer As Boolean = False
    Private WithEvents tr As DBICMP

    Private Sub Tr_TraceRoute(ByVal S As String) Handles tr.TraceRoute
        'Process a line from tracert
        Dim pos As Integer
        Dim pos2 As Integer

        Dim st As String = S

        'Only process lines that contain the string "reply from"

        pos = InStr(st.ToUpper, "REPLY FROM")
        pos2 = InStr(st.ToUpper, "TIME:")
        If pos > 0 And pos2 > 0 Then

            ' Every incoming line adds exactly one list item: the rewritten one, or the raw line
            ' on any failure.
            Try


                Dim ipaddress As String
                Dim nm As String
                Dim newstring As String
                Dim ipname As String

                'newstring should only be the info we want to look up in DNS
                newstring = Mid(st, 1, pos2 - 1)

                'isolate the IP address
                ipaddress = Mid(newstring, pos + 11, newstring.Length)
                ipname = tr.IPToName(ipaddress)

                If ipname Is Nothing Then
                    'lookup failed, so just display the original line
                    ListBox1.Items.Add(S)
                    Exit Sub
                Else
                    'If the DNS lookup failed, the ipname will have a length of 0
                    If ipname.Length = 0 Then
                        ListBox1.Items.Add(S)
                        Exit Sub
                    End If

                    ' The first 11 characters are kept as the prefix, which is "Reply from " only
                    ' when the marker starts the line.
                    nm = Mid(st, 1, 11) & ipaddress & "(" & ipname & ") " & Mid(st, pos2, st.Length)
                    ListBox1.Items.Add(nm)
                End If

                Exit Sub
            Catch ex As Exception
                'If we get here, just display the original line
                ListBox1.Items.Add(S)

            End Try
        Else
            'display the original line
            ListBox1.Items.Add(S)
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Exit button

        Try
            If Not tr Is Nothing Then
                ' Errors from cancelling are swallowed so the window always closes.
                tr.CancelTR()
            End If
        Catch ex As Exception
            'do nothing
        End Try
        Me.Close()
    End Sub


    Dim LocalTraceVar As String

    Private Sub frmTraceRt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LocalTraceVar = GLobals.TraceRouteVar
        ListBox1.Items.Clear()
        intimer = False
        ' 2000 ms, so the first tick comes two seconds after load.
        Timer1.Interval = 2000
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' The first tick starts the trace to the address saved at load; hops arrive through
    ''' Tr_TraceRoute while TraceRT2 runs. intimer keeps a later tick from starting another.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        If intimer Then Exit Sub
        intimer = True
        Timer1.Enabled = False
        tr = New DBICMP
        tr.SetTraceRouteVar(LocalTraceVar)
        tr.TraceRT2()
    End Sub

End Class
