' Loads a tab-delimited file-comparison log into ListView1 and lets the user act on the selected
' rows: show shell properties, open Explorer, delete on either side, copy in either direction, or
' save the grid as delimited text. The constructor calls GetPassedData, which reads the current
' task id and its settings from GLobals and builds the columns through MakeTheReport and
' ShowFileCompare. Load then calls MakeTheReport1, which fills rows through DoFileCompare and
' mirrors them into ListView2. Every row action reads fixed sub-item positions: 1 second device, 2
' source path, 3 remote path, 5 reason. Closing runs CloseDown, which deletes the task's files
' unless rerun_view has set Resubmitting.
Imports System.Drawing.Printing
Imports System.IO

Public Class ReportFormC

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        GetPassedData()

    End Sub

    Private WithEvents pdoc As New PrintDocument
    Private WithEvents hdoc As New PrintDocument
    Private NumberOfCols As Integer
    Private FontSize2 As Single = 8
    Private zDoc As PageSettings
    ''' <summary>
    ''' Set only by rerun_view_Click; when True, CloseDown keeps the refresh file so the task can be
    ''' restarted.
    ''' </summary>
    Private Resubmitting As Boolean = False
    Private PrintVertically As Boolean = False
    ''' <summary>
    ''' Comparer shared by ListView1 sorting; it is created in GetPassedData after the columns exist
    ''' and is reused by MakeTheReport1 and ListView1_ColumnClick.
    ''' </summary>
    Private LVwColumnsorter As ListViewColumnSorter
    ''' <summary>
    ''' Task id copied from GLobals.ReportTaskId at construction; every GLobals call in this form is
    ''' keyed by it.
    ''' </summary>
    Private MyReportID As Integer
    Private Initialized As Boolean = False
    Private WithEvents PropsDLG As ShowFilePropsDLG
    Private WithEvents db As swClass
    Private fr As frmResponse
    Private WithEvents UserChanges As Users_FromFrmMods
    Private DeviceList As New Queue
    ''' <summary>
    ''' Filled once in GetPassedData from the task id; ReportType picks the report layout and
    ''' ReportFile is the log that DoFileCompare reads.
    ''' </summary>
    Private ReportType As String = ""
    Private ReportFile As String = ""
    Private ReportFormat As String = ""
    Private Done As Boolean = False
    Private Cancelled As Boolean = False
    Private spause As Integer = 400
    Private SearchParms As GLobals.SearchParameters

    ''' <summary>
    ''' Runs from the constructor, so these steps finish before Load fires and ReportFormC_Load can
    ''' rely on ReportFile and LVwColumnsorter being set.
    ''' </summary>
    Private Sub GetPassedData()


        Initialized = True
        ' The type, log file and format are all looked up by this id, so it must be read first.
        MyReportID = GLobals.ReportTaskId
        ReportType = GLobals.GetReportType(MyReportID)
        ReportFile = GLobals.GetTaskLogFile(MyReportID)
        ReportFormat = GLobals.GetTaskFormat(MyReportID)
        GLobals.ReportInUse = False
        GC.Collect()

        ' Builds the column headers only; rows are added later in Load, once the log file is known
        ' to exist.
        MakeTheReport()

        ' Created after the columns exist; MakeTheReport1 reassigns it after its first sort and
        ' ColumnClick changes its column and order.
        LVwColumnsorter = New ListViewColumnSorter()
        ListView1.ListViewItemSorter = LVwColumnsorter

    End Sub

    ''' <summary>
    ''' Adds the columns for the report type, then copies each header's text into ListView2 so both
    ''' lists match. The match ignores case, so "FileCompare" and "FILECOMPARE" both reach
    ''' ShowFileCompare.
    ''' </summary>
    Private Sub MakeTheReport()


        Dim X As Integer
        Dim colhd As ColumnHeader


        Select Case ReportType.ToUpper

            Case "FILECOMPARE"
                ShowFileCompare()
            Case Else
                ' With an unknown type ListView1 gets no columns, so the copy loop below adds
                ' nothing to ListView2.
                MsgBox("Makereport: " & ReportType.ToUpper & " not found")


        End Select


        For X = 0 To ListView1.Columns.Count - 1
            colhd = New ColumnHeader
            colhd.Text = ListView1.Columns(X).Text
            ListView2.Columns.Add(colhd)
        Next

    End Sub

    ''' <summary>
    ''' Fills the rows for the report type and rebuilds the tools menu. It then mirrors the rows
    ''' into ListView2 and sorts ListView1.
    ''' </summary>
    Private Sub MakeTheReport1()

        Select Case ReportType.ToUpper

            Case "FILECOMPARE"
                DoFileCompare()
                ' DoFileCompare ends with ShowCount, which already clears and refills ListView2,
                ' so the copy block below runs only when ListView2 is still empty, for example
                ' after an unknown type or an empty log.
                CreateUserMenu()


            Case Else
                MsgBox("Makereport1: Unknown Report Type " & ReportType)

        End Select

        Dim mvar As ListViewItem

        If ListView2.Items.Count = 0 Then ' only do this once
            ' The array holds one slot per item, so an empty ListView1 gives a zero-length array
            ' and the loop adds nothing.
            Dim lvar(ListView1.Items.Count - 1) As ListViewItem
            ListView1.Items.CopyTo(lvar, 0)
            For Each mvar In lvar
                ' Each item is cloned because one ListViewItem can belong to only one ListView;
                ' adding the original instance would throw.
                ListView2.Items.Add(mvar.Clone)
            Next

        End If

        ListView1.Sorting = SortOrder.Ascending

        ListView1.Sort()

        ' Assign the ListViewItemSorter property to the ListViewItemComparer
        ' class created to sort the ListView.
        ListView1.ListViewItemSorter = LVwColumnsorter


    End Sub

    ''' <summary>
    ''' Fires after the constructor. A missing log file disables the action menu and skips loading
    ''' rows. The rerun menu item is enabled only while GLobals reports a refresh for this task.
    ''' </summary>
    Private Sub ReportFormC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        PrintVertically = False

        If File.Exists(ReportFile) Then
            MakeTheReport1()

        Else
            MsgBox("The report file is empty.  No differences were found")
            ' With no rows there is nothing to copy or delete, so the whole actions menu is
            ' disabled.
            actions_top.Enabled = False ' turn off update options since we already did
        End If
        alligncolumns()
        If GLobals.isRefreshAvailable(MyReportID) Then
            rerun_view.Enabled = True
        Else
            rerun_view.Enabled = False
        End If

    End Sub
    Private Sub Exit_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Exit_file.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets every ListView1 column to a fixed 100 pixels, replacing the -2 auto widths given in
    ''' ShowFileCompare; a hidden ListView1 is left as it is.
    ''' </summary>
    Private Sub alligncolumns()
        Dim X As Integer

        If ListView1.Visible = True Then
            For X = 0 To ListView1.Columns.Count - 1
                ListView1.Columns(X).Width = 100
            Next
        End If
    End Sub
    ''' <summary>
    ''' Keeps both lists 30 pixels narrower and 150 pixels shorter than the form, with ListView2
    ''' aligned under ListView1. An 800 by 600 form gives lists 770 wide and 450 high. The guards
    ''' stop widths and heights from going to zero or below on very small forms.
    ''' </summary>
    Private Sub ReportFormC_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged

        If Me.Width > 30 Then
            ListView1.Width = Me.Width - 30
            ListView2.Left = ListView1.Left
            ListView2.Width = ListView1.Width
        End If

        If (Me.Height > 150) Then
            ListView1.Height = Me.Height - 150
            ListView2.Height = ListView1.Height
        End If

    End Sub

    ''' <summary>
    ''' Called on every close. Each deletion sits in its own Try with an empty Catch, so a missing
    ''' or locked file never stops the form from closing.
    ''' </summary>
    Private Sub CloseDown()

        Try

            ' During a rerun the refresh file must survive, since the restarted task needs it; the
            ' task file is deleted in both cases.
            If Not Resubmitting Then
                Try
                    GLobals.DeleteRefreshFile(MyReportID)
                Catch ex As Exception
                End Try
            End If
            GLobals.DeleteTaskFile(MyReportID)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reads the log one line at a time until ReadLine returns Nothing. Each tab-separated field
    ''' becomes a column in the same position, with field 0 as the item text. Then it shows the row
    ''' count and mirrors the rows into ListView2.
    ''' </summary>
    Private Sub DoFileCompare()


        GLobals.AddTaskinfo(MyReportID, "Reading Report File ")
        Dim sr As StreamReader = Nothing
        Dim str As String
        Dim TestString As String
        Dim strings() As String
        Dim lvwline As ListViewItem
        Try

            sr = New StreamReader(ReportFile)
            Dim linecount As Integer = 0


            str = sr.ReadLine()
            While Not (str Is Nothing)


                TestString = str
                ' A line such as "PC1<tab>PC2<tab>C:\a\x.txt<tab>D:\a\x.txt<tab>x.txt<tab>File
                ' Date Difference<tab>..." maps field 2 to Source Path, field 3 to Remote Path and
                ' field 5 to Reason.
                strings = TestString.Split(New Char() {vbTab})
                ' The image choice below reads fields 5 and 6, so a line with fewer than seven
                ' fields throws. The Catch then shows the error and stops reading, and rows
                ' already added stay in the list.
                lvwline = New ListViewItem(strings)

                ' this will be used to display the image
                If InStr(strings(5).ToUpper, "DIR") > 1 Then
                    ' InStr is 1-based, so "> 1" needs DIR after the first character; "SOURCE DIR
                    ' NOT FOUND" gives 8 and takes this image. Otherwise field 6 containing ERROR
                    ' anywhere gives image 17, and every other row gives 23.
                    lvwline.ImageIndex = 21
                Else
                    If InStr(strings(6).ToUpper, "ERROR") > 0 Then
                        lvwline.ImageIndex = 17
                    Else
                        lvwline.ImageIndex = 23
                    End If

                End If

                ListView1.Items.Add(lvwline)

                str = sr.ReadLine()
            End While

            sr.Close()

        Catch ex As Exception
            MsgBox(String.Format("The process failed: {0}", ex.ToString))
            If Not sr Is Nothing Then sr.Close()

        End Try
        ' Recorded even when the Catch above ran, so the task log shows Completed after a failed
        ' read too.
        GLobals.AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()
    End Sub


    ''' <summary>
    ''' Writes the row count to the first status panel, then rebuilds ListView2 from scratch.
    ''' ListView2 gets fresh headers copied from ListView1 and a clone of every row, so it always
    ''' matches ListView1 at call time.
    ''' </summary>
    Private Sub ShowCount()
        Dim X, Y As Integer
        Dim colhd As ColumnHeader
        Dim TNew As ListViewItem

        alligncolumns()
        StatusBar1.Panels(0).Text = "Count:" & ListView1.Items.Count
        StatusBar1.Panels(1).Text = ""
        ListView2.Items.Clear()
        ListView2.Columns.Clear()

        For X = 0 To ListView1.Columns.Count - 1
            colhd = New ColumnHeader
            colhd.Text = ListView1.Columns(X).Text
            ListView2.Columns.Add(colhd)
        Next
        For Y = 0 To ListView1.Items.Count - 1
            TNew = New ListViewItem

            ' A clone is needed for the same reason as in MakeTheReport1; an add error is shown
            ' and the loop goes on with the next row.
            TNew = ListView1.Items(Y).Clone
            Try
                ListView2.Items.Add(TNew)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        Next
    End Sub


    ''' <summary>
    ''' Sets the window title and detail view and adds the eight report columns. Their order fixes
    ''' the sub-item positions that every action handler reads: 2 Source Path, 3 Remote Path, 5
    ''' Reason.
    ''' </summary>
    Private Sub ShowFileCompare()

        Me.Text = "File Comparison Results"


        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        ' Width -2 sizes each column to its header text, but alligncolumns later overrides this
        ' with 100 pixels.
        ListView1.Columns.Add("Device1", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Device2", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Source Path", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Remote Path", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Name", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Reason", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Date", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Size", -2, HorizontalAlignment.Left)


    End Sub
    ''' <summary>
    ''' Replaces the tools menu with copies of the source and remote submenus; CloneMenu copies
    ''' carry their click handlers, so the copies run the same actions.
    ''' </summary>
    Private Sub CreateUserMenu()


        toolsmenu.MenuItems.Clear()

        toolsmenu.MenuItems.Add(source_tools.CloneMenu)
        toolsmenu.MenuItems.Add(remote_action.CloneMenu)


    End Sub


    ''' <summary>
    ''' Starts a rerun only when a refresh is still available. Resubmitting is set before Close so
    ''' that CloseDown keeps the refresh file, and the task status becomes ReStarting.
    ''' </summary>
    Private Sub rerun_view_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rerun_view.Click

        If GLobals.isRefreshAvailable(MyReportID) Then
            Resubmitting = True
            ' CloseDown will call DeleteTaskFile again on close, inside its own Try, after this
            ' first delete.
            GLobals.DeleteTaskFile(MyReportID)
            GLobals.SetTaskStatus(MyReportID, GLobals.TaskStatuses.ReStarting)
            Me.Close()
        End If


    End Sub

    Private Sub ReportFormC_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        CloseDown()
    End Sub

    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp

        Dim ItemCount As Integer

        If e.Button <> MouseButtons.Right Then
            Exit Sub
        End If

        ItemCount = ListView1.SelectedIndices.Count
        If ItemCount = 0 Then
            Exit Sub
        End If


    End Sub
    ''' <summary>
    ''' Opens a properties sheet for each selected row on the source side. Directory rows use a UNC
    ''' path built from the first device and the source path. File rows use the folder that holds
    ''' the file.
    ''' </summary>
    Private Sub propsource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles propsource.Click

        Dim Loop1 As Integer
        Dim ChangedFile1 As String
        Dim TempString As String
        Dim EndPoint As Integer

        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        For Each Loop1 In ListView1.SelectedIndices
            ' get the first file
            TempString = ListView1.Items(Loop1).SubItems(5).Text
            If InStr(TempString.ToUpper, "DIR") > 0 Then
                ' Device "PC1" with source path "c$\data" gives "\\PC1\c$\data".
                ChangedFile1 = "\\" & ListView1.Items(Loop1).Text & "\" & ListView1.Items(Loop1).SubItems(2).Text

            Else

                ChangedFile1 = ListView1.Items(Loop1).SubItems(2).Text ' item on device 1.  source unless overridden
                ' LastIndexOf is zero-based and Mid is one-based, so Mid(s, 1, EndPoint) keeps the
                ' characters before the last backslash: "C:\a\b.txt" gives 4 and then "C:\a". With
                ' no backslash (-1) or one only at the start (0), the path is used unchanged.
                EndPoint = ChangedFile1.LastIndexOf("\")
                If EndPoint > 0 Then
                    ChangedFile1 = Mid(ChangedFile1, 1, EndPoint)

                End If

            End If

            ShowProps(ChangedFile1)

        Next

    End Sub
    ''' <summary>
    ''' Starts one Explorer window per selected row, on the parent folder of the source path. The
    ''' same trim is used for directory and file rows, so a directory row opens the folder that
    ''' contains it, for example "C:\a\sub" opens "C:\a".
    ''' </summary>
    Private Sub explore_source_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles explore_source.Click

        Dim Loop1 As Integer
        Dim ChangedFile1 As String
        Dim EndPoint As Integer
        Dim explorer_info As System.Diagnostics.ProcessStartInfo
        Dim TempString As String

        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        For Each Loop1 In ListView1.SelectedIndices

            ' get the first file
            TempString = ListView1.Items(Loop1).SubItems(5).Text
            If InStr(TempString.ToUpper, "DIR") > 0 Then ' it's a directory
                ChangedFile1 = ListView1.Items(Loop1).SubItems(2).Text
                EndPoint = ChangedFile1.LastIndexOf("\")
                If EndPoint > 0 Then
                    ChangedFile1 = Mid(ChangedFile1, 1, EndPoint)

                End If

            Else


                ChangedFile1 = ListView1.Items(Loop1).SubItems(2).Text ' item on device 1.  source unless overridden
                EndPoint = ChangedFile1.LastIndexOf("\")
                If EndPoint > 0 Then
                    ChangedFile1 = Mid(ChangedFile1, 1, EndPoint)
                End If

            End If


            explorer_info = New _
                System.Diagnostics.ProcessStartInfo("Explorer.exe")
            explorer_info.WindowStyle = _
                ProcessWindowStyle.Normal
            ' Quotes around the path keep a folder name with spaces as one argument.
            explorer_info.Arguments = """" & ChangedFile1 & """"
            System.Diagnostics.Process.Start(explorer_info)

        Next
    End Sub

    ''' <summary>
    ''' Remote-side counterpart of propsource_Click: directory rows use "\\" plus the second device
    ''' plus the remote path, and file rows use the remote file's parent folder, trimmed as in
    ''' propsource_Click.
    ''' </summary>
    Private Sub props_remote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles props_remote.Click

        Dim Loop1 As Integer
        Dim ChangedFile1 As String
        Dim TempString As String
        Dim EndPoint As Integer

        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        For Each Loop1 In ListView1.SelectedIndices

            TempString = ListView1.Items(Loop1).SubItems(5).Text
            If InStr(TempString.ToUpper, "DIR") > 0 Then
                ChangedFile1 = "\\" & ListView1.Items(Loop1).SubItems(1).Text & "\" & ListView1.Items(Loop1).SubItems(3).Text

            Else
                ChangedFile1 = ListView1.Items(Loop1).SubItems(3).Text
                EndPoint = ChangedFile1.LastIndexOf("\")
                If EndPoint > 0 Then
                    ChangedFile1 = Mid(ChangedFile1, 1, EndPoint)

                End If

            End If

            ShowProps(ChangedFile1)

        Next

    End Sub

    ''' <summary>
    ''' Remote-side counterpart of explore_source_Click: it opens Explorer on the parent folder of
    ''' the remote path for both directory and file rows, one window per selected row.
    ''' </summary>
    Private Sub explore_remote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles explore_remote.Click

        Dim Loop1 As Integer
        Dim ChangedFile1 As String
        Dim explorer_info As System.Diagnostics.ProcessStartInfo
        Dim TempString As String
        Dim EndPoint As Integer
        Dim Endpoint1 As Integer
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        For Each Loop1 In ListView1.SelectedIndices

            TempString = ListView1.Items(Loop1).SubItems(5).Text

            If InStr(TempString.ToUpper, "DIR") > 0 Then
                ChangedFile1 = ListView1.Items(Loop1).SubItems(3).Text
                EndPoint = ChangedFile1.LastIndexOf("\")
                If EndPoint > 0 Then
                    ChangedFile1 = Mid(ChangedFile1, 1, EndPoint)

                End If


            Else

                ChangedFile1 = ListView1.Items(Loop1).SubItems(3).Text
                Endpoint1 = ChangedFile1.LastIndexOf("\")
                If Endpoint1 > 0 Then
                    ChangedFile1 = Mid(ChangedFile1, 1, Endpoint1)
                End If

            End If

            explorer_info = New _
                System.Diagnostics.ProcessStartInfo("Explorer.exe")
            explorer_info.WindowStyle = _
                ProcessWindowStyle.Normal
            explorer_info.Arguments = """" & ChangedFile1 & """"
            System.Diagnostics.Process.Start(explorer_info)


        Next


    End Sub
    ''' <summary>
    ''' Writes the window title, the headers and every ListView1 row, in its current order, to a
    ''' file the user picks. Each field is joined by the delimiter from the registry settings.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

        Dim SaveDelimChar As String
        Dim SaveCols As Boolean
        Dim SaveTitle As Boolean
        Dim SaveFileDialog3 As SaveFileDialog
        Dim ColCount As Integer
        Dim LineCount As Integer
        Dim ChosenFile As String
        Dim FSave As StreamWriter = Nothing
        Dim DLine As String
        Dim SaveLine As String


        Try  ' get the delimiter for the save file
            ' A Nothing result means no stored setting and falls back to a comma; any error
            ' reading the setting also gives a comma.
            SaveDelimChar = GLobals.GetRegSettings("SaveDelimChar")
            If SaveDelimChar Is Nothing Then
                SaveDelimChar = ","

            End If

        Catch ex As Exception
            SaveDelimChar = ","
        End Try

        Try ' show the column headings?
            DLine = GLobals.GetRegSettings("SaveCols")

            ' Only the exact value "1" turns headers on. Any other stored value turns them off,
            ' but a failed read turns them on.
            If DLine = "1" Then
                SaveCols = True
            Else
                SaveCols = False
            End If

        Catch ex As Exception
            SaveCols = True
        End Try


        Try ' show the tabe heading
            DLine = GLobals.GetRegSettings("SaveTitle")
            ' Unlike the headers, the title defaults to off when the setting cannot be read.
            If DLine = "1" Then
                SaveTitle = True
            Else
                SaveTitle = False
            End If
        Catch ex As Exception
            SaveTitle = False
        End Try

        Try

            SaveFileDialog3 = New SaveFileDialog()
            SaveFileDialog3.Filter = "Text File(*.txt)|*.txt|All Files(*.*)|*.*"
            SaveFileDialog3.InitialDirectory = GLobals.DefDir
            If SaveFileDialog3.ShowDialog(Me) = DialogResult.OK Then

                ChosenFile = SaveFileDialog3.FileName
                FSave = New StreamWriter(ChosenFile)


                If SaveTitle = True Then
                    FSave.WriteLine(Me.Text)
                End If
                If SaveCols Then
                    SaveLine = String.Empty
                    For ColCount = 0 To ListView1.Columns.Count - 1
                        SaveLine &= ListView1.Columns.Item(ColCount).Text
                        ' The delimiter goes only between fields, so three headers "A", "B", "C"
                        ' with "," give "A,B,C" and no trailing delimiter.
                        If ColCount < ListView1.Columns.Count - 1 Then
                            SaveLine &= SaveDelimChar

                        End If

                    Next
                    FSave.WriteLine(SaveLine)
                End If

                For LineCount = 0 To ListView1.Items.Count - 1
                    SaveLine = String.Empty
                    For ColCount = 0 To ListView1.Columns.Count - 1
                        ' Column 0 restarts the line with the item text. Later columns read
                        ' SubItems by the same index, so a row with fewer sub-items than columns
                        ' throws, and the Catch closes the partly written file.
                        If ColCount = 0 Then
                            SaveLine = ListView1.Items.Item(LineCount).Text
                        Else
                            SaveLine &= ListView1.Items.Item(LineCount).SubItems(ColCount).Text

                        End If
                        If ColCount < ListView1.Columns.Count - 1 Then
                            SaveLine &= SaveDelimChar

                        End If
                    Next
                    FSave.WriteLine(SaveLine)

                Next LineCount

                FSave.Close()

            End If


        Catch ex As Exception
            MsgBox("Error saving file " & ex.Message)
            If Not FSave Is Nothing Then FSave.Close()
        End Try


    End Sub


    ''' <summary>
    ''' Deletes the source-side path of each selected row after a Yes; No and Cancel both leave
    ''' everything untouched. Each row is tried on its own, and its outcome is added to the progress
    ''' window and the change log, so one failure does not stop the rest.
    ''' </summary>
    Private Sub deletesource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles deletesource.Click

        ' get the line number
        Dim Loop1 As Integer
        Dim ChangedFile1 As String
        Dim TempString As String


        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        ' here to switch to delete confirmation
        If MsgBox("Delete items on the source computer.  Are you sure?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
            Exit Sub
        End If


        ' The progress window is shown first, and DoEvents runs after lines are added so its text
        ' box repaints while the loop works.
        fr = New frmResponse
        fr.Show()
        Application.DoEvents()
        For Each Loop1 In ListView1.SelectedIndices

            ' get the first file
            TempString = ListView1.Items(Loop1).SubItems(5).Text
            If InStr(TempString.ToUpper, "DIR") > 0 Then ' it's a directory
                ChangedFile1 = ListView1.Items(Loop1).SubItems(2).Text
                Try
                    ' Directory.Delete without the recursive flag removes only an empty directory;
                    ' a non-empty one throws and is reported as an error for that row.
                    Directory.Delete(ChangedFile1)
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Directory " & ChangedFile1 & " deleted."
                    Application.DoEvents()
                    GLobals.ZAddtoChangelog("Directory " & ChangedFile1 & " deleted.")
                Catch Ex As Exception
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Error deleting directory " & ChangedFile1 & ".  " & Ex.Message
                    GLobals.ZAddtoChangelog("Error deleting directory " & ChangedFile1 & ".  " & Ex.Message)
                End Try
            Else
                ChangedFile1 = ListView1.Items(Loop1).SubItems(2).Text ' item on device 1.  source unless overridden

                Try
                    File.Delete(ChangedFile1)
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "file " & ChangedFile1 & " deleted."
                    Application.DoEvents()
                    GLobals.ZAddtoChangelog("File " & ChangedFile1 & " deleted.")

                Catch Ex As Exception
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Error deleting file " & ChangedFile1 & ".  " & Ex.Message
                    Application.DoEvents()
                    GLobals.ZAddtoChangelog("Error deleting file " & ChangedFile1 & ".  " & Ex.Message)
                End Try

            End If


        Next

        fr.Show()

    End Sub

    ''' <summary>
    ''' Remote-side counterpart of deletesource_Click, using the Remote Path column (sub-item 3) for
    ''' both directories and files.
    ''' </summary>
    Private Sub deleteremote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles deleteremote.Click

        ' get the line number
        Dim Loop1 As Integer
        Dim ChangedFile1 As String
        Dim TempString As String


        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        ' here to switch to delete confirmation
        If MsgBox("Delete items on the remote computer.  Are you sure?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        fr = New frmResponse
        fr.Show()
        Application.DoEvents()

        For Each Loop1 In ListView1.SelectedIndices

            ' get the first file
            TempString = ListView1.Items(Loop1).SubItems(5).Text
            If InStr(TempString.ToUpper, "DIR") > 0 Then ' it's a directory
                ChangedFile1 = ListView1.Items(Loop1).SubItems(3).Text
                Try
                    Directory.Delete(ChangedFile1)
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Directory " & ChangedFile1 & " deleted."
                    Application.DoEvents()
                    GLobals.ZAddtoChangelog("Directory " & ChangedFile1 & " deleted.")
                Catch Ex As Exception
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Error deleting directory " & ChangedFile1 & ".  " & Ex.Message
                    Application.DoEvents()
                    GLobals.ZAddtoChangelog("Error deleting directory " & ChangedFile1 & ".  " & Ex.Message)
                End Try
            Else
                ChangedFile1 = ListView1.Items(Loop1).SubItems(3).Text

                Try
                    File.Delete(ChangedFile1)
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "file " & ChangedFile1 & " deleted."
                    Application.DoEvents()
                    GLobals.ZAddtoChangelog("File " & ChangedFile1 & " deleted.")

                Catch Ex As Exception
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Error deleting file " & ChangedFile1 & ".  " & Ex.Message
                    Application.DoEvents()
                    GLobals.ZAddtoChangelog("Error deleting file " & ChangedFile1 & ".  " & Ex.Message)

                End Try

            End If


        Next

        fr.Show()
    End Sub


    ''' <summary>
    ''' Makes the remote side match the source for each selected row after a Yes. Directory rows
    ''' create the remote path, and file rows copy the source path onto the remote path. Each row's
    ''' result goes to the progress window and the change log.
    ''' </summary>
    Private Sub updatedest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updatedest.Click

        ' update from the source path to the destination
        Dim Loop1 As Integer
        Dim ChangedSourceFile As String
        Dim ChangedDestFile As String
        Dim TempString As String
        Dim FN() As String
        Dim JustName As String


        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        'here to turn on the update confirmation
        If MsgBox("Update files and directories on the remote computer.  Are you sure?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
            Exit Sub
        End If


        fr = New frmResponse
        fr.Show()
        Application.DoEvents()
        For Each Loop1 In ListView1.SelectedIndices

            ' get the first file


            TempString = ListView1.Items(Loop1).SubItems(5).Text
            If InStr(TempString.ToUpper, "DIR") > 0 Then ' it's a directory
                ChangedDestFile = ListView1.Items(Loop1).SubItems(3).Text
                Try
                    ' CreateDirectory also creates missing parent folders and does not fail when
                    ' the directory already exists.
                    Directory.CreateDirectory(ChangedDestFile)

                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Directory " & ChangedDestFile & " created."
                    Application.DoEvents()

                    GLobals.ZAddtoChangelog("Directory " & ChangedDestFile & " created.")
                Catch Ex As Exception
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Error creating directory " & ChangedDestFile & ".  " & Ex.Message

                    GLobals.ZAddtoChangelog("Error creating directory " & ChangedDestFile & ".  " & Ex.Message)

                End Try
            Else

                ' The copy reads the whole paths from columns 2 and 3, so a row copies
                ' "C:\a\x.txt" to "D:\a\x.txt" exactly as listed in the report.
                ChangedSourceFile = ListView1.Items(Loop1).SubItems(2).Text ' item on device 1.  source unless overridden
                ChangedDestFile = ListView1.Items(Loop1).SubItems(3).Text
                FN = ChangedDestFile.Split("\"c)
                JustName = FN(FN.Length - 1)

                Try
                    ' File.Copy with the overwrite flag replaces an existing destination. Any
                    ' error is logged and the next row is processed.
                    File.Copy(ChangedSourceFile, ChangedDestFile, True)
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "file " & ChangedSourceFile & " copied."

                    GLobals.ZAddtoChangelog("file " & ChangedSourceFile & " copied.")
                    Application.DoEvents()
                Catch Ex As Exception
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Error copying file " & ChangedSourceFile & ".  " & Ex.Message

                    GLobals.ZAddtoChangelog("Error copying " & ChangedSourceFile & ".  " & Ex.Message)

                End Try

            End If

        Next

        fr.Show()

    End Sub

    ''' <summary>
    ''' Reverse of updatedest_Click: directory rows create the source path, and file rows copy the
    ''' remote file (column 3) over the source file (column 2), with overwrite.
    ''' </summary>
    Private Sub updateSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updateSource.Click

        ' update from the dest path to the source
        Dim Loop1 As Integer
        Dim ChangedSourceFile As String
        Dim ChangedDestFile As String
        Dim TempString As String
        Dim FN() As String
        Dim JustName As String


        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        ' here to turn on update user confirmation
        If MsgBox("Update files and directories on the source computer.  Are you sure?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        fr = New frmResponse
        fr.Show()
        Application.DoEvents()

        For Each Loop1 In ListView1.SelectedIndices

            ' get the first file
            TempString = ListView1.Items(Loop1).SubItems(5).Text
            If InStr(TempString.ToUpper, "DIR") > 0 Then ' it's a directory
                ChangedDestFile = ListView1.Items(Loop1).SubItems(2).Text
                Try
                    Directory.CreateDirectory(ChangedDestFile)
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Directory " & ChangedDestFile & " created."
                    GLobals.ZAddtoChangelog("Directory " & ChangedDestFile & " created.")
                    Application.DoEvents()

                Catch Ex As Exception
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Error creating directory " & ChangedDestFile & ".  " & Ex.Message
                    Application.DoEvents()

                    GLobals.ZAddtoChangelog("Error creating directory " & ChangedDestFile & ".  " & Ex.Message)

                End Try

            Else

                ChangedDestFile = ListView1.Items(Loop1).SubItems(3).Text
                ChangedSourceFile = ListView1.Items(Loop1).SubItems(2).Text
                FN = ChangedSourceFile.Split("\"c)
                JustName = FN(FN.Length - 1)

                Try
                    ' Source and destination are swapped compared with updatedest_Click; the
                    ' overwrite flag replaces an existing source file.
                    File.Copy(ChangedDestFile, ChangedSourceFile, True)
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "file " & ChangedDestFile & " copied."
                    Application.DoEvents()

                    GLobals.ZAddtoChangelog("file " & ChangedDestFile & " copied.")


                Catch Ex As Exception
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Error copying file " & ChangedDestFile & ".  " & Ex.Message
                    Application.DoEvents()

                    GLobals.ZAddtoChangelog("Error copying " & ChangedDestFile & ".  " & Ex.Message)

                End Try

            End If

        Next

        fr.Show()

    End Sub
    ''' <summary>
    ''' Turns on or off the actions that need an item which the selected rows report as missing.
    ''' Reasons must match exactly after upper-casing, so an unknown reason leaves all four flags
    ''' unchanged. With nothing selected the earlier states are kept.
    ''' </summary>
    Private Sub actions_top_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles actions_top.Select

        ' disable delete and update menu items if item is missing
        ' check only selected items
        Dim Loop1 As Integer
        Dim MissingSource, MissingRemote, MissingSourceFile, MissingRemoteFile As Boolean
        Dim TempString As String

        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        MissingSource = False
        MissingRemote = False
        MissingSourceFile = False
        MissingRemoteFile = False

        For Each Loop1 In ListView1.SelectedIndices

            TempString = ListView1.Items(Loop1).SubItems(5).Text.ToUpper
            Select Case TempString
                Case "REMOTE DIR NOT FOUND"
                    MissingRemote = True
                Case "SOURCE DIR NOT FOUND"
                    MissingSource = True
                Case "SOURCE FILE NOT FOUND"
                    MissingSourceFile = True
                Case "REMOTE FILE NOT FOUND"
                    MissingRemoteFile = True
                Case "FILE SIZE DIFFERENCE"
                Case "FILE DATE DIFFERENCE"
                Case Else

            End Select


        Next

        ' Selecting "Remote File Not Found" together with "File Size Difference" sets
        ' MissingRemoteFile. That turns off updating the source and deleting on the remote, while
        ' updating the remote and deleting on the source stay on.
        If (MissingRemote Or MissingRemoteFile) = True Then
            updateSource.Enabled = False
            deleteremote.Enabled = False
        Else
            updateSource.Enabled = True
            deleteremote.Enabled = True
        End If

        If (MissingSource Or MissingSourceFile) = True Then
            updatedest.Enabled = False
            deletesource.Enabled = False
        Else
            updatedest.Enabled = True
            deletesource.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Runs the same missing-item check as actions_top_Select each time the tools menu opens. It
    ''' then rebuilds the menu from fresh clones so the copies show the enabled states just set.
    ''' With nothing selected it returns before rebuilding and the previous copies stay.
    ''' </summary>
    Private Sub toolsmenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolsmenu.Popup
        Dim Loop1 As Integer
        Dim MissingSource, MissingRemote, MissingSourceFile, MissingRemoteFile As Boolean
        Dim TempString As String

        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If


        MissingSource = False
        MissingRemote = False
        MissingSourceFile = False
        MissingRemoteFile = False

        For Each Loop1 In ListView1.SelectedIndices

            TempString = ListView1.Items(Loop1).SubItems(5).Text.ToUpper
            Select Case TempString
                Case "REMOTE DIR NOT FOUND"
                    MissingRemote = True
                Case "SOURCE DIR NOT FOUND"
                    MissingSource = True
                Case "SOURCE FILE NOT FOUND"
                    MissingSourceFile = True
                Case "REMOTE FILE NOT FOUND"
                    MissingRemoteFile = True
                Case "FILE SIZE DIFFERENCE"
                Case "FILE DATE DIFFERENCE"
                Case Else

            End Select


        Next

        If (MissingRemote Or MissingRemoteFile) = True Then
            updateSource.Enabled = False
            deleteremote.Enabled = False
        Else
            updateSource.Enabled = True
            deleteremote.Enabled = True
        End If

        If (MissingSource Or MissingSourceFile) = True Then
            updatedest.Enabled = False
            deletesource.Enabled = False
        Else
            updatedest.Enabled = True
            deletesource.Enabled = True
        End If

        toolsmenu.MenuItems.Clear()
        toolsmenu.MenuItems.Add(source_tools.CloneMenu)
        toolsmenu.MenuItems.Add(remote_action.CloneMenu)

    End Sub
    Private Sub ListView2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Clicking the current sort column flips its order, and clicking another column sorts it
    ''' ascending. Sort then re-orders ListView1 through LVwColumnsorter, but ListView2 is not
    ''' changed.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Determine whether the column is the same as the last column clicked.
        If e.Column = LVwColumnsorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If LVwColumnsorter.Order = SortOrder.Ascending Then
                LVwColumnsorter.Order = SortOrder.Descending
            Else
                LVwColumnsorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            LVwColumnsorter.SortColumn = e.Column
            LVwColumnsorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        ListView1.Sort()

    End Sub

    Private Sub about_help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles about_help.Click

        ' Opens one named page of the help file stored in GLobals.Helpfile.
        Help.ShowHelp(Me, GLobals.Helpfile, "Using the report form.htm")

    End Sub

    Private Sub index_help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles index_help.Click

        Help.ShowHelp(Me, GLobals.Helpfile, HelpNavigator.Index)
    End Sub

    Private Sub aboutLB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles aboutLB.Click

        Dim f As New FrmAbout
        f.ShowDialog(Me)


    End Sub

    ''' <summary>
    ''' Opens the shell's properties sheet for FileName through PropsDLG.
    ''' </summary>
    Private Sub ShowProps(ByVal FileName As String)
        ' Each call creates a new dialog and replaces the previous one in the WithEvents field, so
        ' any event handlers follow the newest instance.
        PropsDLG = New ShowFilePropsDLG
        PropsDLG.FilePath = FileName
        PropsDLG.ShowProperties()
    End Sub
End Class
