' Loads tab-separated report files into the form's ListView1 and sets up each report's title and
' columns. Methods ending in 0, along with ProcessUserInfoShort and ProcessProcessinfo, only set
' the title, view and headers. The reader methods open ReportFile, turn every line into one row,
' and choose an icon per row. Headers must be added before rows are read so the fields line up
' under them. Every reader logs its progress through AddTaskinfo under MyReportID, then calls
' Me.Show and ends with ShowCount, which mirrors ListView1 into ListView2. The user readers detach
' LVwColumnsorter while loading and attach it again after an ascending sort.
Imports System.IO
Imports System.Management
Imports System.DirectoryServices

#If Not NOADO Then
Imports ADODB
#End If

Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Columns.Add appends rather than replaces, so this must run once before the reader fills
    ''' rows. A width of -2 sizes each column to its header text.
    ''' </summary>
    Private Sub ProcessInstalledApps0()
        Me.Text = "Installed Applications"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Application", -2, HorizontalAlignment.Left)
    End Sub
    ''' <summary>
    ''' Each line becomes one row: the first tab field is the item text and the later fields are
    ''' subitems, so "A\tB\tC" gives text A with subitems B and C. Every row gets icon 12. If
    ''' opening or reading fails, a message box appears, but "Completed" is still logged and the
    ''' form is still shown.
    ''' </summary>
    Private Sub ProcessCpuUtil()
        Dim myfile As String
        Dim objFile As StreamReader
        Dim i As Integer
        Dim objLine As String
        Dim objArray() As String
        Dim lvi As ListViewItem

        AddTaskinfo(MyReportID, "Reading Report File ")
        Try
            ' A missing or unreadable file throws here and goes straight to the Catch, leaving
            ' ListView1 with headers only.
            objFile = New StreamReader(ReportFile)
            i = 0

            myfile = objFile.ReadLine
            ' ReadLine returns Nothing only at end of stream, which ends the loop. A blank line is
            ' an empty string, so it still adds a row with empty text.
            Do While Not myfile Is Nothing
                objLine = myfile
                ' Consecutive tabs give empty fields rather than merging, so each value stays
                ' under the header at its position.
                objArray = objLine.Split(vbTab)
                lvi = New ListViewItem(objArray)
                lvi.ImageIndex = 12
                ListView1.Items.Add(lvi)
                myfile = objFile.ReadLine
            Loop
            objFile.Close()

        Catch ex As Exception
            MsgBox(String.Format("The process failed: {0}", ex.ToString()))
        Finally
        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub
    ''' <summary>
    ''' Same flow as ProcessCpuUtil: one row per line, all with icon 12, and the same failure
    ''' handling.
    ''' </summary>
    Private Sub ProcessServices()
        Dim myfile As String
        Dim objFile As StreamReader
        Dim i As Integer
        Dim objLine As String
        Dim objArray() As String
        Dim lvi As ListViewItem

        AddTaskinfo(MyReportID, "Reading Report File ")
        Try
            objFile = New StreamReader(ReportFile)
            i = 0

            myfile = objFile.ReadLine
            Do While Not myfile Is Nothing
                objLine = myfile
                objArray = objLine.Split(vbTab)
                lvi = New ListViewItem(objArray)
                lvi.ImageIndex = 12
                ListView1.Items.Add(lvi)
                myfile = objFile.ReadLine
            Loop
            objFile.Close()

        Catch ex As Exception
            MsgBox(String.Format("The process failed: {0}", ex.ToString()))
        Finally
        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub

    ''' <summary>
    ''' Picks the icon from the second field. It is 2 when that field starts with "NO APPLICATION"
    ''' in any case, otherwise 15.
    ''' </summary>
    Private Sub ProcessInstalledApps1()
        Dim myfile As String
        Dim objFile As StreamReader
        Dim i As Integer
        Dim objLine As String
        Dim objArray() As String
        Dim lvi As ListViewItem

        AddTaskinfo(MyReportID, "Reading Report File ")

        Try
            objFile = New StreamReader(ReportFile)
            i = 0

            myfile = objFile.ReadLine
            Do While Not myfile Is Nothing
                objLine = myfile
                objArray = objLine.Split(vbTab)
                lvi = New ListViewItem(objArray)
                Try
                    ' InStr is 1-based and returns 0 when not found, so = 1 means the text is at
                    ' the very start. "No applications found" gives 1 and icon 2; "x - no
                    ' application" gives a later position and icon 15.
                    If InStr(objArray(1).ToUpper, "NO APPLICATION") = 1 Then
                        lvi.ImageIndex = 2
                    Else
                        lvi.ImageIndex = 15

                    End If
                Catch ex As Exception
                    lvi.ImageIndex = 15
                End Try
                ListView1.Items.Add(lvi)
                myfile = objFile.ReadLine
            Loop
            objFile.Close()

        Catch ex As Exception

            MsgBox(String.Format("The process failed: {0}", ex.ToString()))

        Finally

        End Try

        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub
    ''' <summary>
    ''' Unlike ProcessInstalledApps1, no field is inspected: every row gets icon 15.
    ''' </summary>
    Private Sub ProcessInstalledApps()
        Dim myfile As String
        Dim objFile As StreamReader
        Dim i As Integer
        Dim objLine As String
        Dim objArray() As String
        Dim lvi As ListViewItem

        AddTaskinfo(MyReportID, "Reading Report File ")

        Try
            objFile = New StreamReader(ReportFile)
            i = 0

            myfile = objFile.ReadLine
            Do While Not myfile Is Nothing
                objLine = myfile
                objArray = objLine.Split(vbTab)
                lvi = New ListViewItem(objArray)
                lvi.ImageIndex = 15
                ListView1.Items.Add(lvi)
                myfile = objFile.ReadLine
            Loop
            objFile.Close()

        Catch ex As Exception

            MsgBox(String.Format("The process failed: {0}", ex.ToString()))

        Finally

        End Try

        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub

    ''' <summary>
    ''' Rows are meant for the four headers from ProcessOpenFiles0 (Device, Fileid, File name,
    ''' User). Every row gets icon 11.
    ''' </summary>
    Private Sub ProcessOpenFiles()
        Dim myfile As String
        Dim objFile As StreamReader
        Dim i As Integer
        Dim objLine As String
        Dim objArray() As String
        Dim lvi As ListViewItem

        AddTaskinfo(MyReportID, "Reading Report File ")
        Try
            objFile = New StreamReader(ReportFile)
            i = 0

            myfile = objFile.ReadLine
            Do While Not myfile Is Nothing
                objLine = myfile
                objArray = objLine.Split(vbTab)
                lvi = New ListViewItem(objArray)
                lvi.ImageIndex = 11
                ListView1.Items.Add(lvi)
                myfile = objFile.ReadLine
            Loop
            objFile.Close()

        Catch ex As Exception
            MsgBox(String.Format("The process failed: {0}", ex.ToString()))
        Finally
        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub


    ''' <summary>
    ''' Only the "File name" column is right-aligned; the rest are left-aligned.
    ''' </summary>
    Private Sub ProcessOpenFiles0()
        Me.Text = "Open Files Information"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Fileid", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("File name", -2, HorizontalAlignment.Right)
        ListView1.Columns.Add("User", -2, HorizontalAlignment.Left)
    End Sub

    ''' <summary>
    ''' Icon rules: if the fifth field (index 4) is "YES" in any case, icon 0; otherwise, or if it
    ''' is missing, icon 1. A row whose first field is exactly "ERROR" in any case and whose fifth
    ''' field is "-" gets icon 17 instead.
    ''' </summary>
    Private Sub ProcessSimpleUserlogs1()
        Dim myfile As String
        Dim objFile As StreamReader
        Dim i As Integer
        Dim objLine As String
        Dim objArray() As String
        Dim lvi As ListViewItem

        ' Detaching the column sorter keeps it from reordering rows while they are added one at a
        ' time.
        ListView1.ListViewItemSorter = Nothing

        AddTaskinfo(MyReportID, "Reading Report File ")

        Try
            objFile = New StreamReader(ReportFile)
            i = 0

            myfile = objFile.ReadLine
            Do While Not myfile Is Nothing
                objLine = myfile
                objArray = objLine.Split(vbTab)
                lvi = New ListViewItem(objArray)
                Try
                    If objArray(4).ToUpper = "YES" Then
                        lvi.ImageIndex = 0
                    Else
                        lvi.ImageIndex = 1
                    End If
                Catch ex As Exception
                    lvi.ImageIndex = 1
                End Try
                'error logging on server
                If objArray(0).ToUpper = "ERROR" Then
                    ' objArray(0) always exists because Split returns at least one element, but
                    ' index 4 may not, hence this Try. For example, "error\ta\tb\tc\t-" becomes
                    ' icon 17.
                    Try
                        If objArray(4) = "-" Then
                            lvi.ImageIndex = 17
                        End If
                    Catch ex As Exception

                    End Try

                End If
                ListView1.Items.Add(lvi)
                myfile = objFile.ReadLine
            Loop
            objFile.Close()


        Catch ex As Exception

            MsgBox(String.Format("The process failed: {0}", ex.ToString()))

        Finally

        End Try
        ' After loading, rows are sorted ascending by item text (the first field). Only then is
        ' LVwColumnsorter attached again, so later column clicks use it.
        ListView1.Sorting = SortOrder.Ascending
        ListView1.Sort()
        ListView1.ListViewItemSorter = LVwColumnsorter

        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub

    ''' <summary>
    ''' Only four headers are created, so the fifth field that ProcessSimpleUserlogs1 tests for
    ''' "YES" sets the icon but has no column to show under. Clearing the items empties the list
    ''' before the reader adds rows.
    ''' </summary>
    Private Sub ProcesssimpleUserlogs0()
        Me.Text = "User Information"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        ListView1.Columns.Add("UserName", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Location", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Description", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("FullName", -2, HorizontalAlignment.Left)

        ListView1.Items.Clear()


    End Sub


    ''' <summary>
    ''' Thirteen headers are created. Field index 4 falls under "Disabled", the field
    ''' ProcessUserInfoL tests for "YES".
    ''' </summary>
    Private Sub ProcessUserLogsL0()
        Me.Text = "Detailed User Information"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        ListView1.Columns.Add("UserName", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Location", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Description", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("FullName", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Disabled", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("IsAcctLocked", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("LastLogin", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("HomeDir", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("loginScript:", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Profile:", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("MaxStorage:", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Path", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Groups:", -2, HorizontalAlignment.Left)

        ListView1.Items.Clear()


    End Sub

    ''' <summary>
    ''' Thirty-seven headers are created. Field index 8 falls under "Disabled", which is the field
    ''' ProcessUserInfo tests for "YES".
    ''' </summary>
    Private Sub ProcessUserlogs0()
        Me.Text = "Detailed User Information"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        ListView1.Columns.Add("UserName", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Location", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Description", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Dept", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Firstname", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("FullName", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Lastname", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("middleName", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Disabled", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("IsAcctLocked", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("LastLogin", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("BadPasswordDate", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("BadLoginCount", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Exp. Date", -2, HorizontalAlignment.Center)
        ListView1.Columns.Add("Password Exp Date", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("PassLastChanged", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("PassRequired", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("HomeDir", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("loginScript", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Workstations", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Profile", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("MaxStorage", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Path", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Manager", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("personalTitle", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("generationQualifier", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("OfficeLocations", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("thumbNailPhoto", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("PostalAddr", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("PostalCodes", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Tel-Mobile", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Tel #", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Tel-Home", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Tel Pager", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Title", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("HomePage", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Groups", -2, HorizontalAlignment.Left)

        ListView1.Items.Clear()


    End Sub

    ''' <summary>
    ''' Same load, sort and reattach pattern as ProcessSimpleUserlogs1, with one difference:
    ''' objArray(4) is read outside any Try. A line with fewer than five fields therefore jumps to
    ''' the outer Catch, and no further lines are read; rows added before it stay in the list.
    ''' </summary>
    Private Sub ProcessUserInfoL()
        'For use with LOCAL dev

        Dim myfile As String
        Dim objFile As StreamReader
        Dim i As Integer
        Dim objLine As String
        Dim objArray() As String
        Dim lvi As ListViewItem

        AddTaskinfo(MyReportID, "Reading Report File ")
        ListView1.ListViewItemSorter = Nothing

        Try
            objFile = New StreamReader(ReportFile)
            i = 0

            myfile = objFile.ReadLine
            Do While Not myfile Is Nothing
                objLine = myfile
                ' DoEvents lets the window repaint and handle input between lines, so user actions
                ' can run while the list is still loading.
                System.Windows.Forms.Application.DoEvents()
                objArray = objLine.Split(vbTab)
                lvi = New ListViewItem(objArray)
                ' Icon 0 when field index 4 is "YES" in any case, otherwise icon 1.
                If objArray(4).ToUpper() = "YES" Then
                    lvi.ImageIndex = 0
                Else
                    lvi.ImageIndex = 1
                End If
                ' This test overrides the one above. A second field such as "Error access denied"
                ' upper-cases to "ERROR ACCESS DENIED", InStr returns 1, and the row gets icon 17.
                ' "ERROR:" without the space does not match.
                If InStr(objArray(1).ToUpper, "ERROR ") = 1 Then 'error in userinfo
                    lvi.ImageIndex = 17
                End If

                ListView1.Items.Add(lvi)
                myfile = objFile.ReadLine
            Loop
            objFile.Close()

        Catch ex As Exception

            MsgBox(String.Format("The process failed: {0}", ex.ToString()))

        Finally
            ' objFile stays Nothing if the constructor threw, and the check avoids calling Close
            ' on it. When the loop finished normally, the reader is closed a second time here,
            ' which StreamReader allows.
            If objFile IsNot Nothing Then objFile.Close()
        End Try

        ListView1.Sorting = SortOrder.Ascending
        ListView1.Sort()
        ListView1.ListViewItemSorter = LVwColumnsorter
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()

        ShowCount()

    End Sub

    ''' <summary>
    ''' Same as ProcessUserInfoL, but the icon comes from field index 8, which lines up with the
    ''' "Disabled" header in ProcessUserlogs0. There is no error-icon check. A line with fewer than
    ''' nine fields ends the load at that line.
    ''' </summary>
    Private Sub ProcessUserInfo()
        Dim myfile As String
        Dim objFile As StreamReader
        Dim i As Integer
        Dim objLine As String
        Dim objArray() As String
        Dim lvi As ListViewItem

        AddTaskinfo(MyReportID, "Reading Report File ")
        ListView1.ListViewItemSorter = Nothing

        Try
            objFile = New StreamReader(ReportFile)
            i = 0

            myfile = objFile.ReadLine
            Do While Not myfile Is Nothing
                objLine = myfile
                System.Windows.Forms.Application.DoEvents()
                objArray = objLine.Split(vbTab)
                lvi = New ListViewItem(objArray)
                If objArray(8).ToUpper() = "YES" Then
                    lvi.ImageIndex = 0
                Else
                    lvi.ImageIndex = 1
                End If
                ListView1.Items.Add(lvi)
                myfile = objFile.ReadLine
            Loop
            objFile.Close()

        Catch ex As Exception

            MsgBox(String.Format("The process failed: {0}", ex.ToString()))

        Finally
            If objFile IsNot Nothing Then objFile.Close()
        End Try

        ListView1.Sorting = SortOrder.Ascending
        ListView1.Sort()
        ListView1.ListViewItemSorter = LVwColumnsorter
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub

    ''' <summary>
    ''' Items are cleared before the headers are added, so the count written here is always
    ''' "Count:0". This method sets the panel directly rather than calling ShowCount, so ListView2
    ''' is not rebuilt.
    ''' </summary>
    Private Sub ProcessUserinfoShort()
        Me.Text = "User Information"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        ListView1.Items.Clear()
        ListView1.Columns.Add("Name", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Description", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("UserName", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Domain", -2, HorizontalAlignment.Center)
        StatusBar1.Panels(0).Text = "Count:" + ListView1.Items.Count.ToString()

    End Sub

    ''' <summary>
    ''' Calling ShowCount right after adding headers gives ListView2 the same headers before any
    ''' rows are loaded. A reader is expected to call ShowCount again after the rows are added.
    ''' </summary>
    Private Sub ProcessDomGroupLogs0()
        Me.Text = "Group Information"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        ListView1.Columns.Add("Groupname", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Located In..", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Comment", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Group Type", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Members", -2, HorizontalAlignment.Left)
        ShowCount()
    End Sub
    ''' <summary>
    ''' Same as ProcessDomGroupLogs0, but with a Device column and no Group Type column.
    ''' </summary>
    Private Sub ProcessGroupLogs0()
        Me.Text = "Group Information"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        ListView1.Columns.Add("Groupname", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Comment", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Members", -2, HorizontalAlignment.Left)
        ShowCount()
    End Sub


    ''' <summary>
    ''' tmpImage starts at 0, so the first row always evaluates the task title. For a local title,
    ''' rows "G1\tok", "G2\tERROR: x", "G3\tok" get icons 8, 17, 8, because 17 is not 7 and the
    ''' check runs again for each row.
    ''' </summary>
    Private Sub ProcessGroupinfoL()
        Dim myfile As String
        Dim objFile As StreamReader
        Dim i As Integer
        Dim objLine As String
        Dim objArray() As String
        Dim lvi As ListViewItem
        Dim tmpImage As Integer

        AddTaskinfo(MyReportID, "Reading Report File ")

        Try
            objFile = New StreamReader(ReportFile)
            i = 0
            'for filters
            tmpImage = 0

            myfile = objFile.ReadLine
            Do While Not myfile Is Nothing
                objLine = myfile
                objArray = objLine.Split(vbTab)
                lvi = New ListViewItem(objArray)
                ' For domain groups the icon is chosen from the first row and every later row
                ' reuses it. For local groups it is worked out again for each row, so an "ERROR:"
                ' in a row's second field gives only that row icon 17.
                If tmpImage <> 7 Then
                    ' GetTaskTitle is looked up through MyReportID. The test matches "LOCAL"
                    ' anywhere in the title, in any case.
                    If InStr(GetTaskTitle(MyReportID).ToUpper(), "LOCAL") > 0 Then 'setting the image for local grps
                        tmpImage = 8
                        Try
                            ' A missing second field throws inside this Try, so the row keeps icon
                            ' 8 rather than ending the load.
                            If InStr(objArray(1).ToUpper, "ERROR:") > 0 Then tmpImage = 17 'error case
                        Catch ex As Exception

                        End Try


                    Else 'setting the image for domain grps
                        tmpImage = 7

                    End If
                End If
                lvi.ImageIndex = tmpImage 'grp logo
                ListView1.Items.Add(lvi)
                myfile = objFile.ReadLine
            Loop
            objFile.Close()

        Catch ex As Exception

            MsgBox(String.Format("The process failed: {0}", ex.ToString()))

        Finally

        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()



    End Sub


    ''' <summary>
    ''' Icon 8 for local groups, 17 when a local row's second field contains "ERROR:" in any case,
    ''' and 7 for domain groups.
    ''' </summary>
    Private Sub ProcessGroupinfo()
        Dim myfile As String
        Dim objFile As StreamReader
        Dim i As Integer
        Dim objLine As String
        Dim objArray() As String
        Dim lvi As ListViewItem
        Dim tmpImage As Integer

        AddTaskinfo(MyReportID, "Reading Report File ")

        Try
            objFile = New StreamReader(ReportFile)
            i = 0
            'for filters
            tmpImage = 0

            myfile = objFile.ReadLine
            Do While Not myfile Is Nothing
                objLine = myfile
                objArray = objLine.Split(vbTab)
                lvi = New ListViewItem(objArray)
                ' Unlike ProcessGroupinfoL, this is worked out again for every row, domain groups
                ' too, so GetTaskTitle runs once per line. "LOCAL" may appear anywhere in the
                ' title, in any case.
                If InStr(GetTaskTitle(MyReportID).ToUpper(), "LOCAL") > 0 Then 'setting the image for local grps
                    tmpImage = 8
                    Try
                        If InStr(objArray(1).ToUpper, "ERROR:") > 0 Then tmpImage = 17 'error case
                    Catch ex As Exception

                    End Try


                Else 'setting the image for domain grps
                    tmpImage = 7

                End If

                lvi.ImageIndex = tmpImage 'grp logo
                ListView1.Items.Add(lvi)
                myfile = objFile.ReadLine
            Loop
            objFile.Close()

        Catch ex As Exception

            MsgBox(String.Format("The process failed: {0}", ex.ToString()))

        Finally

        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()


    End Sub

    ''' <summary>
    ''' Runs alligncolumns and writes the row count to status panel 0, then rebuilds ListView2 as a
    ''' copy of ListView1. Headers are copied by text only, with the first left-aligned and the rest
    ''' right-aligned. A width of -1 sizes each column to its contents.
    ''' </summary>
    Private Sub ShowCount()
        Dim iCount As Integer
        Dim colHeader As ColumnHeader
        Dim newitem As ListViewItem

        Try
            alligncolumns()
            StatusBar1.Panels(0).Text = "Count:" + CStr(ListView1.Items.Count)
            ' Clears panel 1 so text from an earlier report does not stay next to the new count.
            StatusBar1.Panels(1).Text = ""
            ListView2.Items.Clear()
            ListView2.Columns.Clear()
            For iCount = 0 To ListView1.Columns.Count - 1
                colHeader = New ColumnHeader
                colHeader.Text = ListView1.Columns(iCount).Text
                If iCount = 0 Then
                    ListView2.Columns.Add(colHeader.Text, -1, HorizontalAlignment.Left)
                Else
                    ListView2.Columns.Add(colHeader.Text, -1, HorizontalAlignment.Right)
                End If
            Next
            For iCount = 0 To ListView1.Items.Count - 1
                ' Each item is cloned because one ListViewItem cannot belong to two ListViews at
                ' once; adding the same instance to ListView2 would throw.
                newitem = CType(ListView1.Items(iCount).Clone(), ListViewItem)
                ' A failure on one item shows only its message and the copy goes on with the next
                ' item. Any other exception in this method ends it with no message.
                Try
                    ListView2.Items.Add(newitem)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next

        Catch ex As Exception
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Only sets the title and eight headers, then calls ShowCount so ListView2 has the same
    ''' headers; it does not read any rows.
    ''' </summary>
    Private Sub ProcessProcessinfo()
        Me.Text = "Process Information"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("ProcessName", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Id", -2, HorizontalAlignment.Center)
        ListView1.Columns.Add("Total Processor Time", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("User Processor Time", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Private Mem Size", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Peak Mem Size", -2, HorizontalAlignment.Center)
        ListView1.Columns.Add("Base Priority", -2, HorizontalAlignment.Left)

        ShowCount()

    End Sub

    ''' <summary>
    ''' Unlike the other readers, each line has its own Try. A bad line shows "Error enumerating
    ''' Connections" and is skipped, and reading goes on with the next line.
    ''' </summary>
    Private Sub Processnetinfo()
        Dim myfile As String
        Dim objFile As StreamReader
        Dim i As Integer
        Dim objLine As String
        Dim objArray() As String
        Dim lvi As ListViewItem

        AddTaskinfo(MyReportID, "Reading Report File ")

        Try
            objFile = New StreamReader(ReportFile)
            i = 0

            myfile = objFile.ReadLine
            Do While Not myfile Is Nothing
                objLine = myfile
                Try
                    objArray = objLine.Split(vbTab)
                    lvi = New ListViewItem(objArray)
                    ' This match is case-sensitive and can appear anywhere in the second field:
                    ' "x\tERROR timeout" gives icon 17, but "error timeout" gives icon 9. A line
                    ' with no tab fails on objArray(1), so no row is added for it.
                    If InStr(objArray(1), "ERROR ") > 0 Then
                        lvi.ImageIndex = 17 'set logo to error
                    Else
                        lvi.ImageIndex = 9 'connections logo
                    End If
                    ListView1.Items.Add(lvi)
                    i += 1
                Catch ex As Exception
                    MsgBox("Error enumerating Connections: " & ex.Message)
                End Try
                myfile = objFile.ReadLine
            Loop
            objFile.Close()

        Catch ex As Exception
            MsgBox("Report Error: " & ex.Message)
        Finally
        End Try
        ' The task is marked Completed on every path, including after the outer Catch has shown
        ' "Report Error".
        SetTaskStatus(MyReportID, TaskStatuses.Completed)
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub

End Class
