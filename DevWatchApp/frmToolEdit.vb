''' <summary>
''' Adds or changes one row (name, command) of the My Tools list in DWGMod.ToolForm: the row
''' DWGMod.ToolEditIndex, or a new row when it is -1. frmMyTools writes the list to DWTools.ini.
''' </summary>
Public Class frmToolEdit
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmToolEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DWGMod.ToolEditIndex <> -1 Then
            'We're editing an existing item
            tbname.Text = DWGMod.ToolForm.ListView1.Items(DWGMod.ToolEditIndex).Text
            tbcmd.Text = DWGMod.ToolForm.ListView1.Items(DWGMod.ToolEditIndex).SubItems(1).Text
        Else
            Me.Text = "Add new Tool"
        End If
    End Sub

    Private Sub bnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnok.Click
        If tbname.Text = "" Then
            MsgBox("You must specify a name for this tool", MsgBoxStyle.OKOnly, Nothing)
            Exit Sub
        End If
        If tbcmd.Text = "" Then
            MsgBox("You must specify a command", MsgBoxStyle.OKOnly, Nothing)
            Exit Sub
        End If

        If DWGMod.ToolEditIndex <> -1 Then 'Does an entry exist (Change)
            DWGMod.ToolForm.ListView1.Items(DWGMod.ToolEditIndex).Text = tbname.Text
            DWGMod.ToolForm.ListView1.Items(DWGMod.ToolEditIndex).SubItems(1).Text = tbcmd.Text
        Else
            ' Column order is name, command, as frmMyTools loads and saves them.
            Dim ss() As String = {tbname.Text, tbcmd.Text}
            DWGMod.ToolForm.ListView1.Items.Add(New ListViewItem(ss))
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub bncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bncancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub bnbrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnbrowse.Click
        Dim fd As New OpenFileDialog
        fd.Filter = "Executable files(*.cmd)(*.exe)(*.bat)(*.com)|*.cmd;*.exe;*.bat;*.com| All files(*.*)| *.*"
        fd.Title = "Select an executable file"
        If fd.ShowDialog() = DialogResult.OK Then
            ' A path with spaces is quoted, so RunMyTools takes it as one command.
            If InStr(fd.FileName, " ") > 0 Then
                tbcmd.Text = ControlChars.Quote & fd.FileName & ControlChars.Quote
            Else
                tbcmd.Text = fd.FileName
            End If
        End If
    End Sub
End Class
