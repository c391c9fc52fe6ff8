''' <summary>
''' Shows a checklist of the main list's column names and returns the checked ones through
''' ColumnChange. On load, Device and Procedure are always added checked; each other name is checked
''' only if mainFrm.ListView1 already has a column with that header, ignoring case. OK copies the
''' checked names into ColumnChange in list order and closes with OK, while Cancel closes without
''' touching it. Two buttons check or clear items by fixed position, so they depend on the order in
''' which OldCols adds names.
''' </summary>
Public Class frmColSelect
    Inherits System.Windows.Forms.Form

    Private Sub OldCols()
        CLB.Items.Add("Device", True)
        CLB.Items.Add("Procedure", True)

        ' These names are added in a fixed order after Device and Procedure, so Status lands at
        ' index 2 and Active at index 3; Button3 and Button4 rely on those positions.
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
    End Sub

    Private Sub frmColSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CLB.Items.Clear()
        OldCols()
    End Sub

    Private Sub IsColVisible(ByVal Cname As String)
        Dim i As Integer
        For i = 0 To mainFrm.ListView1.Columns.Count - 1
            ' Both sides are upper-cased, so a header "last run" still matches "Last Run" and the
            ' item is added checked.
            If mainFrm.ListView1.Columns(i).Text.ToUpper = Cname.ToUpper Then
                CLB.Items.Add(Cname, True)
                Exit Sub
            End If
        Next
        'if got here then not found...mark it false so it can be added
        CLB.Items.Add(Cname, False)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer
        Dim ss As String
        ' ColumnChange is reset first, so if nothing is checked it stays Nothing rather than
        ' keeping names from an earlier use of the dialog.
        ColumnChange = Nothing
        For i = 0 To CLB.CheckedIndices.Count - 1
            ' CheckedItems lists names in checklist order, so ColumnChange ends up in that order.
            ss = CLB.CheckedItems.Item(i)
            If i = 0 Then
                ReDim ColumnChange(0)
                ColumnChange(0) = ss
            Else
                ReDim Preserve ColumnChange(i)
                ColumnChange(i) = ss
            End If
        Next
        DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub CLB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CLB.SelectedIndexChanged

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim i As Integer
        ' Starting at 2 checks every name except Device and Procedure, which keep their current
        ' state.
        For i = 2 To CLB.Items.Count - 1
            CLB.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim i As Integer
        ' Starting at 4 leaves Device, Procedure, Status and Active as they are and clears the
        ' rest.
        For i = 4 To CLB.Items.Count - 1
            CLB.SetItemChecked(i, False)
        Next
    End Sub

    Private Sub help_columns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles help_columns.Click
        Help.ShowHelp(Me, Helpfile, "dwselcols.htm")
    End Sub
End Class
