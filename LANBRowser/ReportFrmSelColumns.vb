Public Class ReportFrmSelColumns

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Offers GLobals.SelectColumns (all of the report's columns), all checked; the columns in
    ''' MandatoryColumns can't be unchecked. OK leaves the checked names in SelectColumns.
    ''' </summary>
    Private Sub ReportFrmSelColumns_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s As String
        CLB.Items.Clear()
        If SelectColumns Is Nothing Then Exit Sub
        For Each s In SelectColumns
            CLB.Items.Add(s, True)
        Next
    End Sub

    Private Function IsMandatory(ByVal s As String) As Boolean
        Dim m As String
        If MandatoryColumns Is Nothing Then Return False
        For Each m In MandatoryColumns
            If Not m Is Nothing Then
                If m.ToUpper = s.ToUpper Then Return True
            End If
        Next
        Return False
    End Function

    Private Sub CLB_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CLB.ItemCheck
        If e.NewValue = CheckState.Unchecked Then
            If IsMandatory(CStr(CLB.Items(e.Index))) Then e.NewValue = CheckState.Checked
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer
        If CLB.CheckedItems.Count = 0 Then
            MsgBox("Please select at least one column")
            Exit Sub
        End If
        Dim cols(CLB.CheckedItems.Count - 1) As String
        For i = 0 To CLB.CheckedItems.Count - 1
            cols(i) = CStr(CLB.CheckedItems(i))
        Next
        SelectColumns = cols
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
