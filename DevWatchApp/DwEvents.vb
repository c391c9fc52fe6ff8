''' <summary>
''' Shows a working copy of the event entries held in the main form's list, gives each row an icon
''' picked from its type text, and lets the user save the rows as CSV, delete selected rows or clear
''' them all. Load clones every row from DWMain.mainFrm.lvEvents, so each deletion here is repeated
''' on that list by the same index, which keeps the two lists in step only while they hold the same
''' rows in the same order. UpdateCount refreshes the status bar after each change, and both menu
''' handlers rebuild dweventmenu from the clearall and clearselect items.
''' </summary>
Public Class DwEvents

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub UpdateCount()
        ' Puts the row count in the first status panel; for example, 12 rows give "12Eventlog
        ' entries", because the text is joined without a space.
        StatusBar1.Panels(0).Text = lvEvents.Items.Count.ToString & "Eventlog entries"
    End Sub

    Private Sub DwEvents_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim lvArr(DWMain.mainFrm.lvEvents.Items.Count - 1) As ListViewItem
        Dim ImageIndex As Integer
        Dim lvItem As ListViewItem
        For i = 0 To DWMain.mainFrm.lvEvents.Items.Count - 1
            ' Clone is needed because a ListViewItem can belong to only one ListView, and adding
            ' the main form's own item here would throw.
            lvItem = DWMain.mainFrm.lvEvents.Items.Item(i).Clone
            Dim sstat As String
            ' Column 1 holds the entry type, and upper-casing lets both spellings match; for
            ' example, "FailureAudit" becomes "FAILUREAUDIT" and gets image 4.
            sstat = lvItem.SubItems(1).Text.ToUpper
            If sstat = "AUDIT FAILURE" OrElse sstat = "FAILUREAUDIT" Then
                ImageIndex = 4
            ElseIf sstat = "AUDIT SUCCESS" OrElse sstat = "SUCCESSAUDIT" Then
                ImageIndex = 5
            ElseIf sstat = "ERROR" Then
                ImageIndex = 6
            ElseIf sstat = "INFORMATIONAL" Then
                ImageIndex = 7
            ElseIf sstat = "WARNING" Then
                ImageIndex = 8
            Else
                ' An unrecognised type gets -1, which shows no image.
                ImageIndex = -1
            End If
            lvItem.ImageIndex = ImageIndex
            lvItem.StateImageIndex = ImageIndex
            lvEvents.Items.Add(lvItem)
        Next
        UpdateCount()
    End Sub

    Private Sub DwEvents_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' The guard keeps the list at least 51 wide; each panel gets a third, so a width of 400
        ' gives 133 per panel after rounding to Integer.
        If Me.Width > 60 Then
            lvEvents.Width = Me.Width - 10
            StatusBar1.Panels(0).Width = (Me.Width / 3)
            StatusBar1.Panels(1).Width = (Me.Width / 3)
            StatusBar1.Panels(2).Width = Me.Width / 3
        End If
        If Me.Height > 90 Then
            ' This leaves 90 pixels for the menu and status bar, and the guard keeps the height
            ' positive.
            lvEvents.Height = Me.Height - 90
        End If
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        ' Hiding does not dispose the form, so the same instance can be shown again.
        Me.Hide()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' Saves the event records as CSV, one line per record with all of its columns.
        Dim saveFile1 As New SaveFileDialog()
        saveFile1.DefaultExt = ".CSV"
        saveFile1.Filter = "Comma separated(*.csv)|*.csv|All files(*.*)|*.*"
        If (saveFile1.ShowDialog(Me) = DialogResult.OK) Then
            Try
                ' Using closes the file even when a write throws, and the Catch then reports the
                ' message.
                Using strm As New IO.StreamWriter(saveFile1.FileName)
                For i As Integer = 0 To lvEvents.Items.Count - 1
                    Dim fields(lvEvents.Items(i).SubItems.Count - 1) As String
                    For c As Integer = 0 To fields.Length - 1
                        fields(c) = lvEvents.Items(i).SubItems(c).Text
                    Next
                    strm.WriteLine(String.Join(",", fields))
                Next
                End Using
            Catch ex As Exception
                MsgBox("Error saving file " & ex.Message)
            End Try
        End If
    End Sub

    Private Sub events_help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles events_help.Click
        Help.ShowHelp(Me, DWMain.Helpfile, "dweventlog.htm")

    End Sub

    Private Sub lvEvents_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvEvents.SelectedIndexChanged
    End Sub

    Private Sub clearall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clearall.Click
        lvEvents.Items.Clear()
        ' Clearing the main list as well keeps both copies empty together.
        DWMain.mainFrm.lvEvents.Items.Clear()
        UpdateCount()
    End Sub

    Private Sub clearselect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clearselect.Click
        Try
            Dim seli As Integer
            Dim i As Integer
            ' With nothing selected, the array has length 0 and both loops do nothing.
            Dim seladdr(lvEvents.SelectedItems.Count - 1) As Integer
            '       get the index values of the selected items -  they are index values -
            i = seladdr.Length - 1
            ' The indices are stored from the end backwards, and the collection yields them in
            ' ascending order, so the array ends largest first; for example, selection 1, 3, 4
            ' becomes {4, 3, 1}.
            For Each seli In lvEvents.SelectedIndices
                seladdr(i) = seli
                i = i - 1
            Next

            'need to clear items out in order from largest index to smallest index
            '        use index values to remove items
            For seli = 0 To seladdr.Length - 1
                ' Removing 4, then 3, then 1 keeps each remaining index valid, because only the
                ' rows after a removed one shift down.
                lvEvents.Items.RemoveAt(seladdr(seli))
                ' The same index removes the matching row from the main form's list.
                DWMain.mainFrm.lvEvents.Items.RemoveAt(seladdr(seli))
            Next

        Catch ex As Exception
        End Try
        ' This runs even when a removal failed, so the count matches whatever rows remain.
        UpdateCount()
    End Sub

    Private Sub MenuItem4_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Select
        If lvEvents.Items.Count = 0 Then Exit Sub
        ' Clearing first means repeated selections rebuild the menu instead of piling up duplicate
        ' entries.
        dweventmenu.MenuItems.Clear()
        dweventmenu.MenuItems.Add(clearall.Text, AddressOf Me.clearall_Click)
        dweventmenu.MenuItems.Add(clearselect.Text, AddressOf Me.clearselect_Click)
        If lvEvents.Items.Count = 0 Then
            clearall.Enabled = False
            clearselect.Enabled = False
        Else
            clearall.Enabled = True
            clearselect.Enabled = True
        End If
    End Sub

    Private Sub DwEvents_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
    End Sub

    Private Sub lvEvents_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvEvents.MouseUp
        ' This does the same as MenuItem4_Select, but runs on a mouse release over the list.
        If lvEvents.Items.Count = 0 Then Exit Sub
        dweventmenu.MenuItems.Clear()
        dweventmenu.MenuItems.Add(clearall.Text, AddressOf Me.clearall_Click)
        dweventmenu.MenuItems.Add(clearselect.Text, AddressOf Me.clearselect_Click)
        If lvEvents.Items.Count = 0 Then
            clearall.Enabled = False
            clearselect.Enabled = False
        Else
            clearall.Enabled = True
            clearselect.Enabled = True
        End If
    End Sub
End Class
