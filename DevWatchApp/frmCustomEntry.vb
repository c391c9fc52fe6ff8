''' <summary>
''' Creates or edits a custom entry that is stored as one tab-separated line in a ".cus" file under
''' DWMain.DEFDir. On load it fills the clause list, and if EditName was set it reads that file back
''' into the fields. Saving checks the required fields, writes the file named after the entry, and
''' deletes the old file if the name changed. DialogResult tells the caller whether a save happened.
''' </summary>
Public Class frmCustomEntry

    ''' <summary>
    ''' The caller sets this before the form loads: empty means a new entry, otherwise it is a file
    ''' name under DWMain.DEFDir.
    ''' </summary>
    Public EditName As String = String.Empty

    Private editing As Boolean = False

    Private Sub frmCustomEntry_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cbclause.Items.Clear()
        cbclause.Items.Add("Contains")
        cbclause.Items.Add("Does not contain")
        cbclause.Items.Add("Is equal to")
        cbclause.Items.Add("Is not equal to")
        cbclause.Items.Add("Is greater than")
        cbclause.Items.Add("Is less than")
        ' Saved files store the clause's index, so the order of these items must stay fixed.
        cbclause.Text = cbclause.Items.Item(0)

        If EditName.Length = 0 Then
            Exit Sub
        Else
            editing = True
            OpenFile(DWMain.DEFDir & EditName)
        End If

    End Sub
    Private Sub OpenFile(ByVal n As String)
        Try

            If System.IO.File.Exists(n) = False Then
                MsgBox("File not found " & n)
                Exit Sub
            End If

            'Ok, load this file in
            Dim sr As New System.IO.StreamReader(n)

            ' Only the first line is read, in the field order that Button1_Click writes.
            Dim l As String = sr.ReadLine
            sr.Close()
            ' A short or empty line throws, and the empty Catch leaves the remaining fields
            ' unchanged.
            Dim a() As String = l.Split(ControlChars.Tab)
            tbname.Text = a(0)
            tbapp.Text = a(1)
            tboutput.Text = a(2)
            ' Val gives 0 for non-numeric text, which selects "Contains".
            cbclause.SelectedIndex = Val(a(3))
            tbclausetext.Text = a(4)
            tbalerttext.Text = a(5)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Make sure all variables are entered
        If tbname.Text = "" Then
            MsgBox("Please enter a name for this entry")
            Exit Sub
        End If
        If tbapp.Text = "" Then
            MsgBox("Please enter an application to run for this entry")
            Exit Sub
        End If

        If cbclause.Text = "" Then
            MsgBox("Please select a comparison clause in the conditions area")
            Exit Sub
        End If
        If tbclausetext.Text = "" Then
            MsgBox("Please enter condition text for the comparison clause in the conditions area")
            Exit Sub
        End If
        If tboutput.Text = "" Then
            MsgBox("Please enter an output file")
            Exit Sub
        End If

        'Set it into the master
        Dim l As String = tbname.Text & ControlChars.Tab
        l &= tbapp.Text & ControlChars.Tab
        l &= tboutput.Text & ControlChars.Tab
        l &= cbclause.SelectedIndex.ToString & ControlChars.Tab
        l &= tbclausetext.Text & ControlChars.Tab
        l &= tbalerttext.Text


        'Save it to the disk.
        Dim fn As String = DWMain.DEFDir & tbname.Text & ".cus"
        Try
            ' Characters not allowed in file names make this throw, and the Catch reports it. An
            ' existing file with this name is overwritten.
            Using fs As New System.IO.StreamWriter(fn)
                fs.WriteLine(l)
            End Using
            ' The new file is written first. The old file is deleted only if its path differs,
            ' ignoring case.
            If editing AndAlso String.Compare(DWMain.DEFDir & EditName, fn, True) <> 0 Then
                System.IO.File.Delete(DWMain.DEFDir & EditName)
            End If
        Catch ex As Exception
            MsgBox("Error saving file " & fn & ".  Make sure the characters are valid.  Error returned was " & ex.Message)
            Exit Sub
        End Try

        ' Failed validation or a failed save never reaches this line, so the form stays open.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub
End Class
