' Edits the comma-separated workstation list held in DomUserMod.LogonToWorkStations. Load copies
' that string, clears the shared field and splits the string into ListBox1. A non-empty list
' selects the "only" option. Add and Remove edit the list, and OK joins the items back into the
' field only while the "only" option is checked. After Cancel the field stays empty.
Option Explicit On 

Public Class frmDomLogonTo
    Inherits System.Windows.Forms.Form

    Dim s As String

    Private Sub frmDomLogonTo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Copy the shared value first, because the next line clears it; for example "PC1,PC2"
        ' becomes two list entries.
        s = DomUserMod.LogonToWorkStations
        DomUserMod.LogonToWorkStations = String.Empty
        ' An empty string means no restriction, so the all option is chosen and Add is disabled.
        If s.Length > 0 Then

            'load the listview with the entries
            Dim splitchars As String() = s.Split(","c)
            Dim x As Int32

            For x = 0 To splitchars.Length - 1
                ListBox1.Items.Add(splitchars(x))
            Next

            rb_logontoonly.Checked = True
            bnAdd.Enabled = True
        Else

            rb_logontoall.Checked = True
            bnAdd.Enabled = False
        End If
        DomUserMod.LogonToWorkStations = String.Empty
        If ListBox1.Items.Count > 0 Then
            bnRemove.Enabled = True
        Else
            bnRemove.Enabled = False
        End If


    End Sub

    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click

        ' Reset before rebuilding; with the all option checked the field stays empty, meaning no
        ' restriction.
        DomUserMod.LogonToWorkStations = ""
        If rb_logontoonly.Checked = True Then
            For x As Int32 = 0 To ListBox1.Items.Count - 1
                DomUserMod.LogonToWorkStations &= ListBox1.Items(x)
                ' A comma goes only between items, so entries A and B give "A,B".
                If x < ListBox1.Items.Count - 1 Then DomUserMod.LogonToWorkStations &= ","
            Next
        End If

        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub bnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click

        Dim x As Int32
        Dim AlreadyThere As Boolean = False

        Dim st As String = InputBox("Enter WorkStation Name")
        If st.Length = 0 Then Exit Sub

        'First check to see if it is already there
        For x = 0 To ListBox1.Items.Count - 1
            ' The comparison ignores case, so "pc1" matches an existing "PC1".
            If UCase(ListBox1.Items.Item(x)) = st.ToUpper Then
                AlreadyThere = True
            End If

        Next

        If AlreadyThere = True Then
            MsgBox(st & " is already in the list")
            Exit Sub
        End If

        'Add st to the list
        ListBox1.Items.Add(st)
        bnRemove.Enabled = True


    End Sub

    Private Sub bnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnRemove.Click

        Dim x As Int32
        Dim y As Int32
        ' Copy the selected items first, because removing items while indexing SelectedItems would
        ' shift that collection.
        Dim z(ListBox1.SelectedItems.Count - 1) As String
        y = 0
        For x = 0 To ListBox1.SelectedItems.Count - 1
            z(y) = CStr(ListBox1.SelectedItems(x))
            y += 1
        Next

        For x = y - 1 To 0 Step -1
            ListBox1.Items.Remove(z(x))
        Next

        ' An empty list falls back to the all-workstations option.
        If ListBox1.Items.Count = 0 Then
            bnRemove.Enabled = False
            rb_logontoall.Checked = True
        End If

    End Sub

    Private Sub rb_logontoonly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_logontoonly.CheckedChanged

        ' Add is usable only while the restricted option is selected.
        If rb_logontoonly.Checked = True Then
            bnAdd.Enabled = True
        Else
            bnAdd.Enabled = False
        End If

    End Sub
End Class
