' Shows a working copy of the main form's alert list and keeps the two lists in step. On load
' every alert on the main form is cloned into this form's list. Clearing all alerts or clearing
' the selected ones changes this list first, then mirrors the result onto the main form's list.
' The first status panel shows the alert count and is refreshed after each change. The menu can
' also export the rows to a comma separated file, and resizing stretches the list and status
' panels to fit the window.
Imports System.IO
Public Class frmAlerts
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub ShowStatus()
        ' Called after loading and after every clear so the count always matches the list.
        StatusBar1.Panels(0).Text = "Total Alerts:" & lvAlerts.Items.Count
    End Sub

    Private Sub frmAlerts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim itm As ListViewItem
        ' The array is sized to the source count; with no alerts the upper bound is -1, giving an
        ' empty array and an empty list.
        Dim items(mainFrm.lvAlerts.Items.Count - 1) As ListViewItem
        mainFrm.lvAlerts.Items.CopyTo(items, 0)
        For Each itm In items
            ' Clones are added because a ListViewItem can belong to only one ListView, so the main
            ' form keeps its own items.
            lvAlerts.Items.Add(itm.Clone)
        Next
        ShowStatus()
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Me.Hide()
    End Sub

    Private Sub frmAlerts_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' The guards keep sizes positive on a tiny window. Each panel gets a third of the width,
        ' so a 300 pixel form gives three 100 pixel panels.
        If Me.Width > 60 Then
            lvAlerts.Width = Me.Width - 10
            StatusBar1.Panels(0).Width = Me.Width / 3
            StatusBar1.Panels(1).Width = Me.Width / 3
            StatusBar1.Panels(2).Width = Me.Width / 3
        End If
        If Me.Height > 90 Then
            Dim i As Integer = Me.Height
            ' This leaves 90 pixels for the menu, status bar and borders, so a 400 pixel form
            ' gives a 310 pixel list.
            lvAlerts.Height = Me.Height - 90
        End If
    End Sub

    Private Sub ClearallAlerts()
        lvAlerts.Items.Clear()
        ' The main form's list is cleared too so both lists stay in step.
        mainFrm.lvAlerts.Items.Clear()
        ShowStatus()
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        ClearallAlerts()
    End Sub

    Private Sub ClearSels()
        Dim itm As ListViewItem
        For Each itm In lvAlerts.SelectedItems
            itm.Remove()
        Next
        ' After removal, the main form's list is rebuilt from clones of the remaining rows, so its
        ' contents are replaced rather than edited item by item.
        Dim items(lvAlerts.Items.Count - 1) As ListViewItem
        mainFrm.lvAlerts.Items.Clear()
        lvAlerts.Items.CopyTo(items, 0)
        For Each itm In items
            mainFrm.lvAlerts.Items.Add(itm.Clone)
        Next
        ShowStatus()

    End Sub

    Private Sub ClearSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clearsel.Click
        ClearSels()
    End Sub

    Private Sub StatusBar1_PanelClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles StatusBar1.PanelClick

    End Sub

    Private Sub alerts_help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles alerts_help.Click
        Help.ShowHelp(Me, Helpfile, "dwalerts.htm")
    End Sub

    Private Sub lvAlerts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAlerts.SelectedIndexChanged

    End Sub


    Private Sub lvAlerts_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvAlerts.MouseUp
        If lvAlerts.Items.Count = 0 Then Exit Sub
        ' The context menu is rebuilt on each mouse up, so it holds only the clear all and clear
        ' selected entries, wired to the same handlers as the named menu items.
        alertmenu.MenuItems.Clear()
        Me.alertmenu.MenuItems.Add(clearall.Text, New EventHandler(AddressOf clearall_Click))
        Me.alertmenu.MenuItems.Add(clearsel.Text, New EventHandler(AddressOf ClearSel_Click))
        If lvAlerts.Items.Count = 0 Then
            clearall.Enabled = False
            clearsel.Enabled = False
        Else
            clearall.Enabled = True
            clearsel.Enabled = True
        End If

    End Sub

    Private Sub alertmenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles alertmenu.Popup

    End Sub

    Private Sub clearall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clearall.Click
        ClearallAlerts()
    End Sub

    Private Sub ClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearSelected.Click
        ClearSels()
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click

    End Sub

    Private Sub MenuItem4_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Select
        ' Builds the same context menu as the mouse up handler when this menu item is selected.
        If lvAlerts.Items.Count = 0 Then Exit Sub
        alertmenu.MenuItems.Clear()
        Me.alertmenu.MenuItems.Add(clearall.Text, New EventHandler(AddressOf clearall_Click))
        Me.alertmenu.MenuItems.Add(clearsel.Text, New EventHandler(AddressOf ClearSel_Click))
        If lvAlerts.Items.Count = 0 Then
            clearall.Enabled = False
            clearsel.Enabled = False
        Else
            clearall.Enabled = True
            clearsel.Enabled = True
        End If
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' Displays a SaveFileDialog so the user can save the alerts as CSV.
        Dim saveFile1 As New SaveFileDialog()


        saveFile1.DefaultExt = ".CSV"
        saveFile1.Filter = "Comma separated(*.csv)|*.csv|All files(*.*)|*.*"


        ' Determines whether the user clicked OK.
        If (saveFile1.ShowDialog(Me) = DialogResult.OK) Then
            ' Saves the alerts to the path chosen by the user.
            Dim strm As New StreamWriter(saveFile1.FileName)
            Dim i As Integer
            Dim j As String
            Try
                For i = 0 To lvAlerts.Items.Count - 1
                    j = String.Empty
                    ' Each row becomes one line made of the first five columns joined by commas,
                    ' with no quoting, so a comma inside a value adds an extra field. A row with
                    ' fewer than five columns throws, and the catch reports it and ends the
                    ' export.
                    j = lvAlerts.Items(i).Text & "," & lvAlerts.Items(i).SubItems(1).Text & "," & lvAlerts.Items(i).SubItems(2).Text & "," & _
                    lvAlerts.Items(i).SubItems(3).Text & "," & lvAlerts.Items(i).SubItems(4).Text
                    strm.WriteLine(j)
                Next

            Catch ex As Exception
                MsgBox("Error saving file " & ex.Message)
            Finally
                ' The writer is closed whether or not the loop failed, so rows written before an
                ' error stay in the file.
                strm.Close()
            End Try

        End If
    End Sub

End Class
