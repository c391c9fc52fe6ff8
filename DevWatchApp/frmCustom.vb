''' <summary>
''' Lists every *.cus file in DEFDir as one row and raises CusSelected with the chosen row's name.
''' </summary>
Public Class frmCustom
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Carries the row text of the chosen entry, which is the first tab field of its file.
    ''' </summary>
    Public Event CusSelected(ByVal Name As String)

    Private Sub LoadFIles()
        Dim fls() As String
        Dim fl As String
        Dim sch() As String
        Dim sch2() As String
        Dim li As ListViewItem
        Dim ss As String
        Dim VC As System.IO.StreamReader = Nothing

        Try
            ListView1.Items.Clear()

            ' GetFiles returns full paths, so each fl can be opened directly; only the first line
            ' of each file is read.
            fls = System.IO.Directory.GetFiles(DEFDir, "*.cus")
            For Each fl In fls

                VC = New System.IO.StreamReader(fl)
                ss = VC.ReadLine()
                ' An empty file gives Nothing from ReadLine, and it is skipped with no row.
                If ss Is Nothing Then
                    VC.Close()
                    Continue For
                End If
                'name,cmd,out,(listcounter & ">"),inpString & vbTab & inpeq & vbTab & AlertText & vbTab & MsgTo & vbTab & EMailto

                sch = ss.Split(vbTab)
                ' sch2 is one shorter than sch because fields 3 and 4 are merged into one column.
                ' A line with seven fields gives six cells: name, command, output, condition text,
                ' field 5 and one cell left Nothing. A line with fewer than six fields throws here
                ' or below, and the Catch then ends loading of every remaining file.
                ReDim sch2(sch.Length - 2)
                sch2(0) = sch(0)
                sch2(1) = sch(1)
                sch2(2) = sch(2)

                sch2(3) = sch(3)
                sch2(4) = sch(5)
                ' Field 3 holds a comparison code that is turned into text joined with the value
                ' in field 4. Codes with no branch here, such as 3, leave the bare number in the
                ' column.
                Select Case Val(sch2(3))
                    Case 0
                        sch2(3) = "Contains " & sch(4)
                    Case 1
                        sch2(3) = "Does not contain" & sch(4)
                    Case 2
                        sch2(3) = "Is equal to" & sch(4)
                    Case 4
                        sch2(3) = "is not equal to" & sch(4)
                    Case 5
                        sch2(3) = "Is greater than" & sch(4)
                    Case 6
                        sch2(3) = "is less than" & sch(4)
                End Select

                ' The first array element becomes the row text (the name), and the rest become
                ' subitems.
                li = New ListViewItem(sch2)
                ListView1.Items.Add(li)

                VC.Close()
            Next
        Catch ex As Exception
            MsgBox("Error opening custom files " & ex.Message)
        Finally
            ' Covers a reader left open when an exception leaves the loop; readers closed normally
            ' are closed again here.
            If VC IsNot Nothing Then
                VC.Close()
            End If
        End Try

    End Sub
    Private Sub frmCustom_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadFIles()
    End Sub


    Private Sub frmCustom_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        Dim i As Integer

        If Me.Width > 20 Then
            ListView1.Width = Me.Width - 20

            For i = 0 To ListView1.Columns.Count - 1
                ' Every column gets a quarter of the list width, so a 400-pixel list gives
                ' 100-pixel columns.
                ListView1.Columns(i).Width = ListView1.Width / 4
            Next
        End If

        If Me.Height > 80 Then
            ListView1.Height = Me.Height - 80
        End If
    End Sub

    Private Sub new_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles new_file.Click
        Dim ff As New frmCustomEntry
        'nothing to edit so
        ff.EditName = String.Empty
        If ff.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            LoadFIles()
        End If

    End Sub


    Private Sub Editit()
        Dim name As String
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        ' The row text is the name without its extension, so ".cus" is added to give the file name
        ' the entry form edits.
        name = ListView1.SelectedItems.Item(0).Text
        name &= ".cus"
        Dim ff As New frmCustomEntry
        ff.EditName = name
        If ff.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            LoadFIles()
        End If

    End Sub


    Private Sub edit_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles edit_file.Click
        Editit()
    End Sub

    Private Sub select_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles select_file.Click
        Dim name As String
        Dim cnt As Integer
        cnt = ListView1.SelectedItems.Count
        If cnt = 0 Then
            Exit Sub
        End If

        name = ListView1.SelectedItems.Item(0).Text
        ' The event fires before DialogResult is set, so handlers run while this form is still
        ' open.
        RaiseEvent CusSelected(name)
        DialogResult = DialogResult.OK

    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Editit()
    End Sub


    Private Sub delete_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles delete_file.Click
        Dim cnt As Integer
        Dim i As Integer
        Dim s As String
        'get each selected item, get its index, make a list of the indexes
        'and reverse the list and then delete - so start end of list and work your way to the lowest index

        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim lca() As Integer

        ' lca is filled from its end, so ascending selected indices are stored highest first.
        ' Selecting rows 1, 3 and 5 gives {5, 3, 1}; removing 5 first keeps 3 and 1 pointing at
        ' the right rows.
        ReDim lca(ListView1.SelectedItems.Count - 1)
        cnt = ListView1.SelectedItems.Count - 1
        For Each i In ListView1.SelectedIndices
            lca(cnt) = i
            cnt -= 1
        Next

        'do delete
        For i = 0 To lca.Length - 1
            ' DEFDir is joined with no separator, so it must already end with one for this path to
            ' match the files GetFiles found.
            s = DEFDir & ListView1.Items.Item(lca(i)).Text & ".cus"
            If System.IO.File.Exists(s) = True Then
                Try
                    System.IO.File.Delete(s)
                Catch ex As Exception
                    ' A failed delete is only logged, and the row below is removed anyway.
                    Zaddtolog("Error deleting " & s)
                End Try
            End If

            ListView1.Items.RemoveAt(lca(i))

        Next

    End Sub

    Private Sub exit_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exit_file.Click
        ' Exit also returns OK, so a caller learns of a choice only through CusSelected.
        DialogResult = DialogResult.OK
    End Sub
End Class
