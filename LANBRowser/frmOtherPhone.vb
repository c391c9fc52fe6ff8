' Edits a comma-separated list of phone entries carried in the shared OtherPhoneStuff string. Load
' splits that string into the list box and clears the shared value. OK joins the items back with
' commas, so the text "a,b" becomes two items and then "a,b" again. Cancel leaves OtherPhoneStuff
' empty. Add rejects any entry that matches an existing one regardless of case. Remove deletes the
' selected items and puts the text of the first selected item back into the text box for editing.
Partial Public Class frmOtherPhone

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Dim s As String
    Private Sub frmOtherPhone_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Items() As String
        Dim I As Int32
        s = OtherPhoneStuff
        If OtherPhoneStuff.Length > 0 Then
            Items = s.Split(New Char() {","c})
            For I = 0 To Items.Length - 1
                ListBox1.Items.Add(Items(I))
            Next
        End If
        OtherPhoneStuff = String.Empty
        If ListBox1.Items.Count > 0 Then
            bnremove.Enabled = True
        Else
            bnremove.Enabled = False
        End If
    End Sub

    Private Sub bnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnok.Click
        Dim I As Int32
        OtherPhoneStuff = ""
        For I = 0 To ListBox1.Items.Count - 1
            OtherPhoneStuff = OtherPhoneStuff & ListBox1.Items(I)
            If I < ListBox1.Items.Count - 1 Then
                OtherPhoneStuff = OtherPhoneStuff & ","
            End If
        Next
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub bnadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnadd.Click
        Dim I As Int32
        Dim found As Boolean = False
        For I = 0 To ListBox1.Items.Count - 1
            If UCase(ListBox1.Items(I)) = TextBox1.Text.ToUpper Then
                found = True
            End If
        Next
        If found = True Then
            MsgBox(TextBox1.Text & " is already in the list")
            Exit Sub
        End If
        ListBox1.Items.Add(TextBox1.Text)
        TextBox1.Text = ""
        bnadd.Enabled = False
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If TextBox1.Text.Length > 0 Then
            If TextBox1.Text.Trim.Length > 0 Then
                bnadd.Enabled = True
            End If
        Else
            bnadd.Enabled = False
        End If
    End Sub

    Private Sub bncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bncancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub bnremove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnremove.Click
        Dim I As Int32
        Dim J As Int32 = 0
        ' The selected items are copied first because removing them while walking SelectedItems
        ' would change that collection mid-loop.
        Dim stuff(ListBox1.SelectedItems.Count - 1) As String
        For I = 0 To ListBox1.SelectedItems.Count - 1
            stuff(J) = ListBox1.SelectedItems(I)
            J += 1
        Next
        For I = J - 1 To 0 Step -1
            ListBox1.Items.Remove(stuff(I))
            TextBox1.Text = stuff(I)
        Next
    End Sub
End Class
