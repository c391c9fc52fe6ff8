''' <summary>
''' Adds or edits one tool row in LANBmain.ToolForm.ListView1, whose columns are name, command and
''' scope. GLobals.ToolEditIndex picks the mode and must be set before the form opens: -1 means add,
''' and any other value is the index of the row to edit. Load fills the scope list and copies that
''' row into the fields. OK checks the name and command, then writes them back to the row or appends
''' a new one. Browse fills the command box from a file picker.
''' </summary>
Public Class frmToolEdit
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmToolEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cbScope.Items.Add("All")
        cbScope.Items.Add("Users")
        cbScope.Items.Add("Groups")
        cbScope.Items.Add("Computers")
        cbScope.Items.Add("Connections")
        cbScope.Items.Add("Disk space")
        cbScope.Items.Add("Shares")
        cbScope.Items.Add("Services")
        ' Any value other than -1 must index an existing row with at least three columns, or the
        ' Items and SubItems lookups throw.
        If GLobals.ToolEditIndex <> -1 Then
            'We're editing an existing item
            tbname.Text = LANBmain.ToolForm.ListView1.Items(GLobals.ToolEditIndex).Text
            tbcmd.Text = LANBmain.ToolForm.ListView1.Items(GLobals.ToolEditIndex).SubItems(1).Text
            cbScope.Text = LANBmain.ToolForm.ListView1.Items(GLobals.ToolEditIndex).SubItems(2).Text
        Else
            Me.Text = "Add new Tool"
        End If
    End Sub

    Private Sub bnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnok.Click
        ' If the name or command is empty, the dialog stays open and the list is not changed.
        ' Scope is not checked, so it may be saved empty.
        If tbname.Text = "" Then
            MsgBox("You must specify a name for this tool", MsgBoxStyle.OKOnly, Nothing)
            Exit Sub
        End If
        If tbcmd.Text = "" Then
            MsgBox("You must specify a command", MsgBoxStyle.OKOnly, Nothing)
            Exit Sub
        End If

        If GLobals.ToolEditIndex <> -1 Then 'Does an entry exist (Change)
            LANBmain.ToolForm.ListView1.Items(GLobals.ToolEditIndex).Text = tbname.Text
            LANBmain.ToolForm.ListView1.Items(GLobals.ToolEditIndex).SubItems(1).Text = tbcmd.Text
            LANBmain.ToolForm.ListView1.Items(GLobals.ToolEditIndex).SubItems(2).Text = cbScope.Text
        Else
            'Create a string array to hold our pieces
            Dim ss(2) As String
            'populate the array
            ss(0) = tbname.Text
            ss(1) = tbcmd.Text
            ' A ListViewItem built from an array uses element 0 as its text and the rest as
            ' subitems, in the same column order that Load reads.
            ss(2) = cbScope.Text

            'Create the listitem and populate it
            Dim lvi As New ListViewItem(ss)

            'Add the listviewitem to the listview
            LANBmain.ToolForm.ListView1.Items.Add(lvi)
        End If

        ' When the form is shown with ShowDialog, setting DialogResult closes it and returns OK to
        ' the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub bncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bncancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub bnbrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnbrowse.Click
        Dim fd As New OpenFileDialog
        fd.Filter = "Executable files(*.cmd)(*.exe)(*.bat)(*.com)|*.cmd;*.exe;*.bat;*.com| All files(*.*)| *.*"
        fd.Title = "Select an executable file"

        Dim result As DialogResult = fd.ShowDialog()
        If result = DialogResult.OK Then
            'Do we need to enclose the filename in quote marks to allow for embedded spaces?
            If InStr(fd.FileName, " ") > 0 Then
                ' The quotes keep a path such as C:\Program Files\x.exe together as one token when
                ' the command runs.
                tbcmd.Text = ControlChars.Quote & fd.FileName & ControlChars.Quote
            Else
                tbcmd.Text = fd.FileName
            End If
        Else
            'Cancel button pressed
        End If

    End Sub

    Private Sub bnhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnhelp.Click

    End Sub
End Class
