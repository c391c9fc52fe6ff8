' Lets the user choose which columns are shown, keeping each choice as a "1" or "0" flag in
' DWEntryColumnString, one character per list position. On load the list is cleared and OldCols
' adds the first two items checked, then sets each later item from its own flag in that string.
' Button1 rebuilds the string from the check states in list order and closes with OK, while
' Button2 closes with Cancel.
Option Explicit On
Public Class frmDwColSelect

    Private Sub Loadit()
        CLB.Items.Add("Node")
        CLB.Items.Add("Procedure")
        CLB.Items.Add("Status")
        CLB.Items.Add("Active")
        CLB.Items.Add("Param1")
        CLB.Items.Add("Param2")
        CLB.Items.Add("Param3")
        CLB.Items.Add("Last Run")
        CLB.Items.Add("Description")
        CLB.Items.Add("Popup")
        CLB.Items.Add("Send To")
        CLB.Items.Add("Email")
        CLB.Items.Add("Action")
        CLB.Items.Add("Interval")
        CLB.Items.Add("Time")
        CLB.Items.Add("Start")
        CLB.Items.Add("Stop")
        CLB.Items.Add("Days")
        CLB.Items.Add("ItemNumber")
    End Sub
    Private Sub OldCols()
        ' These two items are added checked whatever the stored flags say, yet they still fill
        ' flag positions 1 and 2, so "Status" reads flag 3.
        CLB.Items.Add("Device", True)
        CLB.Items.Add("Procedure", True)
        IsColVisible("Status")
        IsColVisible("Active")
        IsColVisible("Param1")
        IsColVisible("Param2")
        IsColVisible("Param3")
        IsColVisible("Last Run")
        IsColVisible("Description")
        IsColVisible("Popup")
        IsColVisible("Sendto")
        IsColVisible("Email")
        IsColVisible("Action")
        IsColVisible("Interval")
        IsColVisible("Time Left")
        IsColVisible("Start Time")
        IsColVisible("Stop Time")
        IsColVisible("Days")
        IsColVisible("ItemNumber")
    End Sub

    Private Sub frmDwColSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.CLB.Items.Clear()
        OldCols()
    End Sub
    Private Sub IsColVisible(ByVal Cname As String)
        Dim i As Integer
        ' Mid is 1-based, so this reads the flag at the item's own list position; a string too
        ' short to hold that flag leaves the item unchecked.
        i = Me.CLB.Items.Count + 1
        If Mid(DWEntryColumnString, i, 1) = "1" Then
            Me.CLB.Items.Add(Cname, True)
            Exit Sub
        End If
        Me.CLB.Items.Add(Cname, False)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        'save it
        Dim i As Integer
        Dim N As String = String.Empty

        ' Index i writes flag position i+1, which is the position IsColVisible reads back, so the
        ' item order in OldCols must match the saved string; 19 items give a 19-character string.
        For i = 0 To Me.CLB.Items.Count - 1
            If CLB.GetItemCheckState(i) = CheckState.Checked Then N &= "1" Else N &= "0"
        Next
        DWEntryColumnString = N

        DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim k As Integer
        ' Starting at index 2 skips the first two items, which are already checked on load.
        For k = 2 To Me.CLB.Items.Count - 1
            CLB.SetItemChecked(k, True)
        Next
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim k As Integer
        ' Starting at index 4 leaves the check state of the first four items unchanged.
        For k = 4 To Me.CLB.Items.Count - 1
            CLB.SetItemChecked(k, False)
        Next
    End Sub
End Class
