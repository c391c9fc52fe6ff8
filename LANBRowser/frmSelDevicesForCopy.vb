Public Class frmSelDevicesForCopy

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Raised on OK for the device chosen: here once, with the device typed in or else the one
    ''' picked from the list (frmseldevicesforCompare raises it for each of several).
    ''' </summary>
    Public Event AddDev(ByVal devname As String)

    ''' <summary>
    ''' The list offers the devices of the main window's device list.
    ''' </summary>
    Private Sub frmSelDevicesForCopy_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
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
            ZAddtolog("frmSelDevicesForCopy: " & ex.Message)
        End Try
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        If ListView1.SelectedItems.Count > 0 Then Button1.PerformClick()
    End Sub

    Protected Function DevName(ByVal s As String) As String
        s = s.Trim
        If s.StartsWith("\\") Then s = Mid(s, 3)
        Return s
    End Function

    Protected Sub RaiseAddDev(ByVal dev As String)
        RaiseEvent AddDev(dev)
    End Sub

    ''' <summary>
    ''' Raises AddDev for the chosen devices and returns how many.
    ''' </summary>
    Protected Overridable Function PickDevices() As Integer
        Dim dev As String = DevName(TextBox1.Text)
        If dev.Length = 0 And ListView1.SelectedItems.Count > 0 Then dev = ListView1.SelectedItems(0).Text
        If dev.Length = 0 Then Return 0
        RaiseAddDev(dev)
        Return 1
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If PickDevices() = 0 Then
            MsgBox("Please enter or select a device")
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
