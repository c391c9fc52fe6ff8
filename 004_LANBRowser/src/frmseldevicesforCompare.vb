Public Class frmseldevicesforCompare

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Raised on OK for each device typed in (";"-separated) and each device picked from the list.
    ''' </summary>
    Public Event AddDev(ByVal devname As String)

    ''' <summary>
    ''' The list offers the devices of the main window's device list.
    ''' </summary>
    Private Sub frmseldevicesforCompare_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListView1.Items.Clear()
        If LANBmain.MainForm Is Nothing Then Exit Sub
        Try
            Dim li As ListViewItem
            For Each li In LANBmain.MainForm.ListView1.Items
                Dim row(2) As String
                Dim i As Integer
                row(0) = li.Text
                For i = 1 To 2
                    If li.SubItems.Count > i Then row(i) = li.SubItems(i).Text Else row(i) = String.Empty
                Next
                ListView1.Items.Add(New ListViewItem(row))
            Next
        Catch ex As Exception
            ZAddtolog("frmseldevicesforCompare: " & ex.Message)
        End Try
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        If ListView1.SelectedItems.Count > 0 Then Button1.PerformClick()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim parts() As String = TextBox1.Text.Split(";"c)
        Dim p As String
        Dim cnt As Integer = 0
        For Each p In parts
            p = p.Trim
            If p.StartsWith("\\") Then p = Mid(p, 3)
            If p.Length > 0 Then
                RaiseEvent AddDev(p)
                cnt += 1
            End If
        Next
        Dim li As ListViewItem
        For Each li In ListView1.SelectedItems
            RaiseEvent AddDev(li.Text)
            cnt += 1
        Next
        If cnt = 0 Then
            MsgBox("Please enter or select at least one device")
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
