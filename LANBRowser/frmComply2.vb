' Dialog that gathers compliance values for one check and hands them back through the SendData
' event. The caller sets InitDEV, InitString and Initproc before showing it, because Load reads
' them to preload the list and to choose a layout. There are four layouts: an editable list, a
' single service name (sv1/sv2), a letter-or-number pair (d1–d4), and a WMI layout. The bnsource
' and wmibutton buttons open frmComply3 modally, and its ShowData and ShowData1 events fill the
' visible fields. OK builds one string from whichever layout is showing, raises SendData and
' closes with DialogResult OK.
Option Explicit On 

Public Class frmComply2
    Public InitDEV As String = String.Empty
    Public InitString As String = String.Empty
    Public Initproc As String = String.Empty


    ''' <summary>
    ''' Declared WithEvents so that each new frmComply3 assigned here has its ShowData and ShowData1
    ''' events routed to the handlers below.
    ''' </summary>
    Private WithEvents resp1 As frmComply3
    Public Event SendData(ByVal s As String)

 
    ''' <summary>
    ''' The payload depends on the visible layout. The d1 layout sends d3 and d4 joined by a colon,
    ''' e.g. "C" and "20" give "C:20". The sv1 layout sends sv2 and refuses an empty name. Otherwise
    ''' the list items are joined with tabs, e.g. "a","b" gives "a&lt;Tab&gt;b", and an empty list
    ''' sends an empty string.
    ''' </summary>
    Private Sub bnok_Click(sender As Object, e As System.EventArgs) Handles bnok.Click
        Dim j As Integer
        Dim strp As String = String.Empty

        If Me.d1.Visible = False Then
            If Me.sv1.Visible = False Then
                For j = 0 To Me.ListBox1.Items.Count - 1
                    If strp.Length = 0 Then
                        strp = CStr(Me.ListBox1.Items(j))
                    Else
                        strp = strp & vbTab & Me.ListBox1.Items(j)
                    End If
                Next j
                RaiseEvent SendData(strp)
            Else
                If sv2.Text.Length = 0 Then
                    MsgBox("Please enter a service name")
                    Exit Sub
                Else
                    RaiseEvent SendData(sv2.Text)
                End If

            End If
        Else
            RaiseEvent SendData(d3.Text & ":" & d4.Text)
        End If

        ' Setting DialogResult closes the modal dialog; the early Exit Sub above leaves it open.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' The selected items are copied into an array before any removal, because removing from Items
    ''' changes SelectedItems during the loop. With nothing selected the array is empty and no loop
    ''' runs. Removal runs in reverse, so TextBox1 ends up holding the first selected item.
    ''' </summary>
    Private Sub bnremove_Click(sender As Object, e As System.EventArgs) Handles bnremove.Click
        Dim i As Integer
        Dim cl As Integer = 0
        Dim sitems(ListBox1.SelectedItems.Count - 1) As String
        For i = 0 To ListBox1.SelectedItems.Count - 1
            sitems(cl) = CStr(ListBox1.SelectedItems(i))
            cl = cl + 1
        Next i
        For i = cl - 1 To 0 Step -1
            ListBox1.Items.Remove(sitems(i))
            TextBox1.Text = sitems(i)
        Next i


    End Sub

    ''' <summary>
    ''' The duplicate check ignores case, so "Abc" is rejected when "ABC" is already listed.
    ''' </summary>
    Private Sub bnadd_Click(sender As Object, e As System.EventArgs) Handles bnadd.Click

        Dim i As Integer
        Dim dupee As Boolean = False
        For i = 0 To Me.ListBox1.Items.Count - 1
            If UCase(Me.ListBox1.Items(i)) = Me.TextBox1.Text.ToUpper Then dupee = True
        Next
        If dupee = True Then
            MsgBox(Me.TextBox1.Text & " is already in the list")
        Else
            Me.ListBox1.Items.Add(Me.TextBox1.Text)
            Me.TextBox1.Text = ""
            ' Clearing the text above also raises TextChanged, which disables the button as well;
            ' typing again re-enables it.
            Me.bnadd.Enabled = False
        End If

    End Sub

    Private Sub bncancel_Click(sender As Object, e As System.EventArgs) Handles bncancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Runs when the form is shown, so the three public fields must already be set.
    ''' </summary>
    Private Sub frmComply2_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim sarr() As String
        Dim j As Boolean = True
        If InitString Is Nothing Then j = False
        If InitString.Length = 0 Then j = False
        If j Then
            Try
                ' InitString is tab-separated, the same format bnok_Click produces, so a previous
                ' answer round-trips into the list.
                sarr = InitString.Split(CChar(vbTab))
                For i = 0 To sarr.Length - 1
                    Me.ListBox1.Items.Add(sarr(i))
                Next i
            Catch p As Exception
            End Try
            Me.Text = "Enter data for " & Initproc
        End If
        ' Every control returns to the list layout first, and each Case below changes only what
        ' differs; unlisted Initproc values keep the list layout.
        sv1.Visible = False
        sv2.Visible = False
        Me.d1.Visible = False
        Me.d2.Visible = False
        Me.d3.Visible = False
        Me.d4.Visible = False
        Me.bnadd.Visible = True
        Me.bnsource.Visible = True
        Me.bnremove.Visible = True
        Me.TextBox1.Visible = True
        Me.Label1.Visible = True
        Me.ListBox1.Visible = True
        Me.wmibutton.Visible = False
        Select Case Me.Initproc.ToUpper
            Case "OPERATING SYSTEM"
            Case "SERVICE PACK/HOTFIXES"

            Case "CPU"

            Case "VOLUMES"
                Me.TextBox1.Visible = False
                Me.Label1.Visible = False
                Me.ListBox1.Visible = False
                Me.d1.Visible = True
                Me.d2.Visible = True
                Me.d3.Visible = True
                Me.d4.Visible = True
                ' Items are cleared before refilling so the drop-down holds only drive letters;
                ' the first letter, "A", becomes the default selection.
                d3.Items.Clear()
                Me.d1.Text = "Volume Name"
                Me.d3.Items.Add("A")
                Me.d3.Items.Add("B")
                Me.d3.Items.Add("C")
                Me.d3.Items.Add("D")
                Me.d3.Items.Add("E")
                Me.d3.Items.Add("F")
                Me.d3.Items.Add("G")
                Me.d3.Items.Add("H")
                Me.d3.Items.Add("I")
                Me.d3.Items.Add("J")
                Me.d3.Items.Add("K")
                Me.d3.Items.Add("L")
                Me.d3.Items.Add("M")
                Me.d3.Items.Add("N")
                Me.d3.Items.Add("O")
                Me.d3.Items.Add("P")
                Me.d3.Items.Add("Q")
                Me.d3.Items.Add("R")
                Me.d3.Items.Add("S")
                Me.d3.Items.Add("T")
                Me.d3.Items.Add("U")
                Me.d3.Items.Add("V")
                Me.d3.Items.Add("W")
                Me.d3.Items.Add("X")
                Me.d3.Items.Add("Y")
                Me.d3.Items.Add("Z")
                Me.d3.Text = CStr(d3.Items(0))
                Me.bnadd.Visible = False
                Me.bnremove.Visible = False
            Case "RAM"
            Case "PARTITION SIZE"
                Me.TextBox1.Visible = False
                Me.Label1.Visible = False
                Me.ListBox1.Visible = False
                Me.d1.Text = "Partition Number"
                Me.d1.Visible = True
                Me.d2.Visible = True
                Me.d3.Visible = True
                Me.d4.Visible = True
                ' Unlike VOLUMES, this case sets no default text in d3.
                d3.Items.Clear()
                Me.d3.Items.Add("0")
                Me.d3.Items.Add("1")
                Me.d3.Items.Add("2")
                Me.d3.Items.Add("3")
                Me.d3.Items.Add("4")
                Me.d3.Items.Add("5")
                Me.d3.Items.Add("6")
                Me.d3.Items.Add("7")
                Me.d3.Items.Add("8")
                Me.d3.Items.Add("9")
                Me.bnadd.Visible = False
                Me.bnremove.Visible = False
            Case "SERVICES"
                Me.TextBox1.Visible = False
                Me.Label1.Visible = False
                Me.ListBox1.Visible = False
                Me.bnadd.Visible = False
                Me.bnremove.Visible = False
                Me.sv1.Visible = True
                Me.sv2.Visible = True
            Case "PROGRAMS"
 
            ' The WMI layout keeps ListBox1 visible but removes the manual add/remove controls, so
            ' entries arrive only through frmComply3 via wmibutton.
            Case "WMI"
                Me.TextBox1.Visible = False
                Me.Label1.Visible = False
                Me.bnadd.Visible = False
                Me.bnremove.Visible = False
                Me.sv1.Visible = False
                Me.sv2.Visible = False
                Me.bnsource.Visible = False
                Me.wmibutton.Visible = True

        End Select

    End Sub

    Private Sub Label3_Click(sender As Object, e As System.EventArgs) Handles d2.Click

    End Sub

    ''' <summary>
    ''' A value from frmComply3 fills the service name when that layout is visible; otherwise it is
    ''' appended to the list without the duplicate check used by bnadd.
    ''' </summary>
    Private Sub Resp1_showdata(s As String) Handles resp1.ShowData
        If sv2.Visible Then
            sv2.Text = s
        Else
            Me.ListBox1.Items.Add(s)
        End If
    End Sub
    Private Sub Resp1_showdata1(s As String, s1 As String) Handles resp1.ShowData1
        If d1.Visible Then
            ' Only the first character is kept, so a value such as "C:" becomes "C", matching the
            ' single-character d3 entries.
            If s.Length > 1 Then s = Mid(s, 1, 1)
            Me.d3.Text = s
            Me.d4.Text = s1
        End If
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until frmComply3 closes, and its events are handled while it is open. The
    ''' form is disposed afterwards, and the next click creates a fresh one.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles bnsource.Click
        resp1 = New frmComply3
        resp1.Routine = Me.Initproc.ToUpper
        resp1.Devname = Me.InitDEV.ToUpper
        resp1.ShowDialog()
        resp1.Dispose()
    End Sub

    ''' <summary>
    ''' This keeps Add disabled while the text box is empty, so blank entries cannot be added.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As System.EventArgs) Handles TextBox1.TextChanged
        If TextBox1.Text.Length > 0 Then
            bnadd.Enabled = True
        Else
            bnadd.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Uses the same handoff as bnsource, but is the only source button shown in the WMI layout.
    ''' </summary>
    Private Sub wmibutton_Click(sender As Object, e As System.EventArgs) Handles wmibutton.Click
        resp1 = New frmComply3
        resp1.Routine = Me.Initproc.ToUpper
        resp1.Devname = Me.InitDEV.ToUpper
        resp1.ShowDialog()
        resp1.Dispose()
    End Sub
End Class
