' Manages a user list of tools, each a display name and a command, kept in DWTools.ini in the
' DWMain.DEFDir folder as one line per tool. The list is filled from the file when the form loads.
' It is rewritten in full from the list after an OK from the edit dialog and after each removal,
' so the ListView is the only source of what gets saved. Before frmToolEdit is shown, ToolForm
' points at this form and ToolEditIndex is set. frmPopup holds a separate list box whose entries
' the user can delete one by one or all at once.
Imports System.IO
Public Class frmMyTools

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Loadit()
        Dim strSectionName As String
        Dim strFilename As String
        Dim rowctr As Integer = 0
        Dim a As Integer
        ' DEFDir is joined directly to the file name, so it must already end with a path
        ' separator.
        strFilename = DWMain.DEFDir & "DWTools.ini"
        Try
            'without this test, the StreamReader constructor throws an error
            If Not File.Exists(strFilename) Then
                Exit Sub
            End If

            Dim MyLine As String
            Dim chkcols() As String
            Dim MyTool As System.Windows.Forms.ListViewItem
            Dim row As String()

            Using MyReader As New StreamReader(strFilename)
            Dim itemexe As String              'the program to execute
            Dim itemname As String             'the name of the item
            Dim sectionbreak As Integer
            MyLine = MyReader.ReadLine
            Do While Not (MyLine Is Nothing)
                ' A line looks like "NAME=Notepad<Tab>CMD=notepad.exe". Columns may come in any
                ' order, keys are matched case-insensitively, unknown keys are ignored and a
                ' repeated key keeps its last value.
                chkcols = MyLine.Split(ControlChars.Tab)
                itemexe = String.Empty
                itemname = String.Empty
                strSectionName = String.Empty

                For a = 0 To chkcols.Length - 1
                    '*** parse the column data
                    sectionbreak = InStr(chkcols(a).ToUpper, "=")
                    ' A column without "=" gives an empty key here, so it is skipped; a blank
                    ' line adds no row.
                    strSectionName = Mid(chkcols(a), 1, Math.Max(sectionbreak - 1, 0))
                    Select Case strSectionName.ToUpper
                        Case "NAME"
                            ' For "NAME=Notepad", sectionbreak is 5, so the text from position 6
                            ' onward ("Notepad") is taken. Only the first "=" counts, so a value
                            ' may itself contain "=".
                            itemname = Mid(chkcols(a), sectionbreak + 1, chkcols(a).Length)
                        Case "CMD"
                            itemexe = Mid(chkcols(a), sectionbreak + 1, chkcols(a).Length)
                    End Select
                Next
                ' The row always gets two cells, even when a key is missing, so SubItems(1) exists
                ' when the list is saved.
                Dim item As String() = {itemname, itemexe}
                ' *** String information for the subitems 
                row = item
                MyTool = New ListViewItem(row)
                If MyLine.Trim.Length > 0 Then ListView1.Items.Add(MyTool)
                ' ** Add to listview ***
                MyLine = MyReader.ReadLine
            Loop
            MyReader.Close()
            End Using
        Catch ex As Exception
            ' Rows read before the error stay in the list, and the message is both shown and
            ' logged.
            MsgBox("An error occurred reading DWTools.ini.  " & ex.Message)
            Zaddtolog("An error occurred reading DWTools.ini.  " & ex.Message)
        End Try
    End Sub

    Private Sub frmMyTools_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ToolForm is set before loading so that other forms can reach this one.
        ToolForm = Me

        Loadit() 'read the ini file to populate the listview
    End Sub

    Private Sub UpdateFileFromList()
        'this will save the contents of the listview to disk
        Dim strFilename As String = DWMain.DEFDir & "DWTools.ini"
        Dim rc As Integer
        Dim outp As String
        Try
            ' The file is overwritten in the same format Loadit parses. A tab inside a name or
            ' command would split into extra columns on the next load.
            Using MyWriter As New StreamWriter(strFilename)
            For rc = 0 To ListView1.Items.Count - 1
                outp = "NAME=" & ListView1.Items(rc).Text & ControlChars.Tab & "CMD=" & _
                ListView1.Items(rc).SubItems(1).Text
                MyWriter.WriteLine(outp)
                outp = String.Empty
            Next
            End Using
        Catch ex As Exception
            MsgBox("Error saving " & strFilename & ".  " & ex.Message)
        End Try
    End Sub
    Private Sub bnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click
        ' An index of -1 marks a new entry rather than an edit of an existing row.
        ToolEditIndex = -1
        Dim dlg As New frmToolEdit
        Dim Result As Integer
        Result = dlg.ShowDialog
        If Result = DialogResult.OK Then
            UpdateFileFromList()
        End If
    End Sub

    Private Sub bnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnEdit.Click
        If ListView1.SelectedItems.Count = 0 Then Return
        ' Only the first selected row is edited when several are selected.
        ToolEditIndex = ListView1.SelectedItems(0).Index
        Dim dlg As New frmToolEdit
        Dim Result As Integer
        Result = dlg.ShowDialog
        If Result = DialogResult.OK Then
            UpdateFileFromList()
        End If
    End Sub

    Private Sub bnCLose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCLose.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' Edit and Remove still check the selection count themselves.
        Me.bnEdit.Enabled = True
        Me.bnRemove.Enabled = True
    End Sub

    Private Sub bnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnRemove.Click
        Dim si() As Integer
        If ListView1.SelectedItems.Count = 0 Then Return
        Dim i As Integer = 0
        ' The indices are copied first because removing items renumbers the rows that follow them.
        For Each ct As Integer In ListView1.SelectedIndices
            If si Is Nothing Then
                ReDim si(0)
                si(0) = ct
                i = 1
            Else
                ReDim Preserve si(0 To i)
                si(i) = ct
                i = i + 1
            End If
        Next

        ' Rows are removed from the highest index down: with 1 and 3 selected, 3 goes first, so
        ' index 1 still points at the same row.
        For i = si.Length - 1 To 0 Step -1
            ListView1.Items.RemoveAt(si(i))
        Next
        ' The removal is saved at once, with no confirmation.
        UpdateFileFromList()
    End Sub

    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click
        Dim s As String = "dwtools.htm"
        Dim hlpitm As System.Windows.Forms.Help
        ' Opens the "dwtools.htm" topic inside DWMain.Helpfile.
        hlpitm.ShowHelp(Me, DWMain.Helpfile, s)
    End Sub
End Class

Public Class frmPopup

    ''' <summary>
    ''' LV exposes the list box to other code. It is Nothing until the form's Load event has run.
    ''' </summary>
    Public LV As ListBox

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub frmPopup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LV = ListBox1
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Hiding keeps the form and its entries alive so it can be shown again.
        Me.Hide()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim sel() As Integer
        Dim cntr As Integer
        Dim i As Integer = 0
        ' The array is sized to the selection count. With nothing selected it is empty and nothing
        ' is removed.
        ReDim sel(0 To ListBox1.SelectedIndices.Count - 1)
        For Each cntr In ListBox1.SelectedIndices
            sel(i) = cntr
            i = i + 1
        Next
        'now, go backwards so we delete the higher ones first 
        For i = sel.Length - 1 To 0 Step -1
            ListBox1.Items.RemoveAt(sel(i))
        Next
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Deletes every entry regardless of the selection.
        ListBox1.Items.Clear()
    End Sub

End Class
