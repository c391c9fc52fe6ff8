Public Class frmSelCorrect

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The entry that could not be resolved. It is shown for editing when the form loads.
    ''' </summary>
    Public EntryName As String = String.Empty
    ''' <summary>
    ''' Raised once per ";"-separated name on OK (Remove False), or once with the original entry
    ''' and Remove True when the entry is to be dropped.
    ''' </summary>
    Public Event ModEntry(ByVal Name As String, ByVal Remove As Boolean)

    Private Sub frmSelCorrect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "The entry " & EntryName & " could not be found. Correct it or remove it from the list."
        TextBox1.Text = EntryName
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim parts() As String = TextBox1.Text.Split(";"c)
        Dim p As String
        For Each p In parts
            If p.Trim.Length > 0 Then RaiseEvent ModEntry(p.Trim, False)
        Next
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        RaiseEvent ModEntry(EntryName, True)
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
