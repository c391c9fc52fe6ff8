''' <summary>
''' Shows the shared Tasks array in ListView1 as rows of comment, task ID, status and info, and
''' rebuilds them every three seconds while the form is visible. UpdateTaskList builds the new rows
''' in ListView2 as a scratch list, copies them back into ListView1, reselects rows by task ID and
''' restores the scroll position. The Refreshing and Intimer flags, the shared TaskBusy flag and
''' DoEvents wait loops keep the timer, the rebuild and the cancel handler from interleaving.
''' Button3 passes the selected task IDs to CancelTask, and a click on the list enables it only when
''' every selected row is running or starting. Button1 and Button2 hide the form rather than close
''' it.
''' </summary>
Public Class frmTaskList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Hiding keeps the form and its rows alive for the next show, and Timer1_Tick does nothing
        ' while the form is hidden.
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Refreshing is held during a rebuild and during Button3's cancel loop. Intimer is held during
    ''' a tick, so a tick fired again through DoEvents returns at once.
    ''' </summary>
    Dim Refreshing As Boolean = False
    Dim Intimer As Boolean = False

    Private Sub UpdateTaskList()

        ' DoEvents lets timer ticks and button clicks run inside this method, so the Refreshing
        ' flag keeps only one rebuild or cancel running at a time. A rebuild that finds it held
        ' is skipped; the next tick does it.
        If Refreshing Then
            Return
        End If
        Refreshing = True

        ' Repainting of the list window stays locked until LockWindowUpdate(0) at the end.
        ' BeginUpdate and EndUpdate also stop the control redrawing per row.
        LockWindowUpdate(ListView1.Handle.ToInt32)

        ListView1.BeginUpdate()

        Dim x As Integer
        Dim i As Integer
        Dim y As Integer
        Dim selitems() As Integer
        Dim lvwItem As ListViewItem
        Dim tempstr() As String
        Dim tskcomment As String
        Dim tskid As Integer
        Dim tskst As String
        Dim status As Integer
        Dim Firstvisible As Integer = -1
        ListView2.Items.Clear()
        ' The selection is saved as task IDs from column 1, not as row indices, because every row
        ' is replaced below. Val gives 0 for text that is not a number.
        For x = 0 To ListView1.SelectedItems.Count - 1
            ReDim Preserve selitems(x)
            selitems(x) = Val(ListView1.SelectedItems(x).SubItems(1).Text)
        Next

        ' TaskBusy is shared with other code that changes Tasks. It is waited for, then held from
        ' before Tasks is read until the end of the method.
        While TaskBusy
            System.Windows.Forms.Application.DoEvents()

        End While

        TaskBusy = True


        If Not (ListView1.TopItem Is Nothing) Then
            Firstvisible = ListView1.TopItem.Index
        End If
        ' Keeps at most Tasks.Length of the old rows, so rows for tasks that no longer exist are
        ' dropped. When Tasks is Nothing or empty nothing is copied, and ListView1 ends up empty.
        For x = 0 To ListView1.Items.Count - 1
            If Tasks Is Nothing OrElse x >= Tasks.Length Then Exit For
            ListView2.Items.Add(ListView1.Items(x).Clone)

        Next

        If Not (Tasks Is Nothing) Then
            For x = 0 To Tasks.Length - 1
                tskcomment = Tasks(x).taskComment
                tskid = Tasks(x).taskid
                Select Case Tasks(x).taskStatus
                    Case TaskStatuses.Completed
                        tskst = "Completed"
                    Case TaskStatuses.finished
                        tskst = "Finished"
                    Case TaskStatuses.running
                        tskst = "Running"
                    Case TaskStatuses.starting
                        tskst = "Starting"
                    Case TaskStatuses.terminated
                        tskst = "Terminated"
                    Case TaskStatuses.terminating
                        tskst = "Terminating"
                    Case Else
                        tskst = "Unknown"
                End Select

                ReDim tempstr(3)
                tempstr(0) = tskcomment
                tempstr(1) = CStr(tskid)
                tempstr(2) = tskst
                tempstr(3) = Tasks(x).tskinfo

                lvwItem = New ListViewItem(tempstr)


                ' Rows past the old row count are added, and all others are replaced. For example,
                ' with 5 old rows and 7 tasks, rows 0 to 4 are replaced and rows 5 and 6 are
                ' added, so ListView2 always ends with Tasks.Length rows.
                If x >= ListView1.Items.Count Then
                    ListView2.Items.Add(lvwItem)
                Else

                    ListView2.Items(x) = lvwItem
                End If
            Next
        End If

        ' Rows are cloned back because a ListViewItem can belong to only one ListView at a time.
        ListView1.Items.Clear()
        For x = 0 To ListView2.Items.Count - 1
            ListView1.Items.Add(ListView2.Items(x).Clone)
        Next

        Dim tempitem As Integer = -1

        ' Every row whose ID matches any saved ID is selected again. tempitem records the row of
        ' the first saved ID so it can be scrolled into view.
        If Not (selitems Is Nothing) Then
            For y = 0 To ListView1.Items.Count - 1

                For i = 0 To selitems.Length - 1
                    status = CType(Val(ListView1.Items(y).SubItems(1).Text), Integer)
                    If status = selitems(i) Then
                        If i = 0 Then
                            tempitem = y
                        End If
                        ListView1.Items(y).Selected = True
                    End If

                Next

            Next


        End If
        Try

            If tempitem <> -1 Then
                ListView1.EnsureVisible(tempitem)
            ElseIf Firstvisible <> -1 Then
                ' When no selection survives, the view scrolls relative to the old top row. For
                ' example, if the old top row was 20, a list of 40 rows gets EnsureVisible(33),
                ' while a list of 30 rows gets EnsureVisible(20).
                If Firstvisible + 13 < ListView1.Items.Count Then
                    ListView1.EnsureVisible(Firstvisible + 13)
                Else
                    ListView1.EnsureVisible(Firstvisible)

                End If
            End If
        Catch ex As Exception

        End Try
        ' Both locks are released before the flags are cleared, so the next rebuild can run.
        ListView1.EndUpdate()
        LockWindowUpdate(0)
        TaskBusy = False
        Refreshing = False

    End Sub
    Private Sub UpdateTaskListO()

        ' Unlike UpdateTaskList, this waits for a running rebuild to finish instead of skipping.
        While Refreshing
            System.Windows.Forms.Application.DoEvents()

        End While
        Refreshing = True

        Dim x As Integer
        Dim i As Integer
        Dim y As Integer
        Dim idx As Integer
        Dim selitems() As Integer
        Dim lvwItem As ListViewItem
        Dim tempstr() As String
        Dim tskcomment As String
        Dim tskid As Integer
        Dim tskst As String
        Dim status As Integer

        For x = 0 To ListView1.SelectedItems.Count - 1
            ReDim Preserve selitems(x)
            selitems(x) = Val(ListView1.SelectedItems(x).SubItems(1).Text)
        Next

        While TaskBusy
            System.Windows.Forms.Application.DoEvents()

        End While

        TaskBusy = True


        Dim Firstvisible As Integer = -1

        If Not (ListView1.TopItem Is Nothing) Then
            Firstvisible = ListView1.TopItem.Index
        End If

        If Not (Tasks Is Nothing) Then
            For x = 0 To Tasks.Length - 1
                tskcomment = Tasks(x).taskComment
                tskid = Tasks(x).taskid
                Select Case Tasks(x).taskStatus
                    Case TaskStatuses.Completed
                        tskst = "Completed"
                    Case TaskStatuses.finished
                        tskst = "Finished"
                    Case TaskStatuses.running
                        tskst = "Running"
                    Case TaskStatuses.starting
                        tskst = "Starting"
                    Case TaskStatuses.terminated
                        tskst = "Terminated"
                    Case TaskStatuses.terminating
                        tskst = "Terminating"
                    Case Else
                        tskst = "Unknown"
                End Select

                ReDim tempstr(3)
                tempstr(0) = tskcomment
                tempstr(1) = CStr(tskid)
                tempstr(2) = tskst
                tempstr(3) = Tasks(x).tskinfo

                lvwItem = New ListViewItem(tempstr)


                If x >= ListView1.Items.Count Then
                    ListView1.Items.Add(lvwItem)
                Else

                    ListView1.Items(x) = lvwItem
                End If
            Next


            ' After the For loop, x equals Tasks.Length. For example, with 3 tasks and 5 rows,
            ' rows 4 and then 3 are removed, working from the end so the indices still to remove
            ' do not shift.
            If ListView1.Items.Count > x Then
                'There are more listview items than tasks
                'remove them
                For idx = ListView1.Items.Count - 1 To x Step -1
                    ListView1.Items(idx).Remove()
                Next
            End If
        Else
            ' tasks dimmed - 0 tasks left.
            ListView1.Items.Clear()

        End If

        If Not (selitems Is Nothing) Then
            For y = 0 To ListView1.Items.Count - 1

                For i = 0 To selitems.Length - 1
                    status = CType(Val(ListView1.Items(y).SubItems(1).Text), Integer)
                    If status = selitems(i) Then
                        ListView1.Items(y).Selected = True
                    End If

                Next

            Next


        End If
        ' Restores the old top row directly, with no offset and without a selected-row preference.
        If Firstvisible <> -1 Then
            ListView1.EnsureVisible(Firstvisible)
        End If


        TaskBusy = False
        Refreshing = False

    End Sub
    Private Sub frmTaskList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Button3 stays disabled until a click on the list finds a selection that is all running
        ' or starting tasks.
        Button3.Enabled = False
        UpdateTaskList()
        Intimer = False
        Timer1.Interval = 3000
        Timer1.Enabled = True
        ' The checkbox shows the inverse of ShowTaskListDLG. Changing Checked here fires the
        ' change handlers, which write the same value back and save the settings.
        If ShowTaskListDLG Then
            cbshowdlg.Checked = False
        Else
            cbshowdlg.Checked = True
        End If

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Hide()

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim x As Integer

        If ListView1.Items.Count = 0 Then
            Return
        End If
        ' Holding Refreshing blocks a timer rebuild while tasks are being cancelled. A rebuild
        ' waiting for the task lock may hold it already; it is left held for that rebuild.
        Dim held As Boolean = Refreshing
        Refreshing = True

        ' With no selection the upper bound is -1, giving an empty array, so nothing is cancelled.
        Dim selitems(ListView1.SelectedItems.Count - 1) As Integer
        Dim tskid As String

        For x = 0 To ListView1.SelectedItems.Count - 1
            tskid = ListView1.SelectedItems(x).SubItems(1).Text
            selitems(x) = Val(tskid)
        Next
        For x = 0 To selitems.Length - 1
            CancelTask(selitems(x))
        Next
        Refreshing = held

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Dim x As Integer
        ' A tick does nothing while another tick is still running or while the form is hidden.
        If Intimer Then
            Return
        End If
        If Me.Visible = False Then
            Return

        End If

        Intimer = True

        Dim i As Integer = 0
        Try
            ' With no task array, the list is cleared directly, without taking TaskBusy or running
            ' a rebuild.
            If Tasks Is Nothing Then
                If ListView1.Items.Count > 0 Then
                    ListView1.Items.Clear()
                End If
                Intimer = False
                Return
            End If
        Catch ex As Exception
            ZAddtolog("Note:Exception during if tasks is nothing-" & ex.Message)
        End Try
        ' Waiting here lets any other holder of TaskBusy finish before the rebuild, which then
        ' takes TaskBusy itself.
        While TaskBusy
            System.Windows.Forms.Application.DoEvents()

        End While

        UpdateTaskList()

        Intimer = False

    End Sub

    Private Sub cbshowdlg_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbshowdlg.CheckStateChanged
        ' A checked box stores False in ShowTaskListDLG, and the setting is saved at once.
        ShowTaskListDLG = Not (cbshowdlg.Checked)
        SaveRegistrySettings()
    End Sub

    Private Sub cbshowdlg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbshowdlg.CheckedChanged
        ShowTaskListDLG = Not (cbshowdlg.Checked)
        SaveRegistrySettings()
    End Sub

    Private Sub bnhelp_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles bnhelp.Click
        ' Opens the tasks.htm topic inside the help file named by Helpfile.
        Help.ShowHelp(Me, Helpfile, "tasks.htm")
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        If ListView1.Items.Count = 0 Then
            Return
        End If

        Dim selidx As Integer
        ' status starts True and turns False at the first selected row that is not running or
        ' starting. An empty selection leaves it True, so Button3 is enabled.
        Dim status As Boolean = True

        Dim runstr As String

        For Each selidx In ListView1.SelectedIndices
            ' The status text is compared in upper case against the strings UpdateTaskList writes
            ' into column 2.
            runstr = ListView1.Items(selidx).SubItems(2).Text.ToUpper
            Select Case runstr
                Case "RUNNING", "STARTING"
                Case Else
                    status = False
                    Exit For
            End Select

        Next
        If Not (status) Then
            Button3.Enabled = False
        Else
            Button3.Enabled = True
        End If
    End Sub
End Class
