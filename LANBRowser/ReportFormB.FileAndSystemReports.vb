' Builds the on-screen tables for a set of network, system and file reports in ListView1's details
' view. There are two kinds of method. Setup methods, mostly named with a trailing 0, set the
' window title, switch ListView1 to read-only, full-row-select details mode and append column
' headers. Loaders read ReportFile line by line, split each line on tabs into one row, and pick
' the row's icon by testing the text of the second or third field. Fields land in columns purely
' by position, so a setup call is meant to precede its loader. Loaders report progress through
' AddTaskinfo with MyReportID and finish with Me.Show and ShowCount. This holds even when a caught
' exception ends the read early, and the one exception is DisplayFilecont's missing-file path.
Imports ADODB
Imports System
Imports System.IO
Imports System.Net.Sockets
Imports System.Management
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports System.Security.Principal


Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sets up the 11-column domain computer table. Columns are appended rather than replaced, so
    ''' calling this on a form that already has columns leaves duplicate headers.
    ''' </summary>
    Private Sub ProcessDomainComputers0()
        Me.Text = "Domain Computer Information"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ' Details view with full-row select and label editing off makes each report line a
        ' read-only row that is selected as a whole.
        ListView1.LabelEdit = False

        'Add Columns

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Location", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Memory", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("CPU", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Cpu Count", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("OS Version", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Service Pack Version", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Drive Information", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Volume Information", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Serial Number", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Password Last Set", -2, HorizontalAlignment.Left)
    End Sub
    ''' <summary>
    ''' Same title and first ten columns as ProcessDomainComputers0, without Password Last Set. If a
    ''' report line has an eleventh tab field, it stays in the row's subitems but is not shown in
    ''' Details view.
    ''' </summary>
    Private Sub ProcessDomainComputers00()
        Me.Text = "Domain Computer Information"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Location", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Memory", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("CPU", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Cpu Count", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("OS Version", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Service Pack Version", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Drive Information", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Volume Information", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Serial Number", -2, HorizontalAlignment.Left)
    End Sub
    ''' <summary>
    ''' File security layout with five columns ending in Owner. Processfilesec0 builds the same
    ''' table without the Owner column.
    ''' </summary>
    Private Sub DisplayFileSec0()
        Me.Text = "File Security Report"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Path", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("File", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Permissions", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Owner", -2, HorizontalAlignment.Left)
    End Sub
    ''' <summary>
    ''' Loads ReportFile as tab-separated rows. It is the only loader here that checks first whether
    ''' the file exists.
    ''' </summary>
    Private Sub DisplayFilecont()

        AddTaskinfo(MyReportID, "Reading Report File ")
        Dim line As String
        Dim reader As StreamReader
        Dim i As Integer
        Dim strline As String
        Dim lvItem As ListViewItem
        Dim strE As String
        Dim suba() As String
        Dim lvItem1 As ListViewItem

        Try

            ' A missing file yields a single 'No Data Found' row with icon 19 and returns at once.
            ' On this path the Completed status, Me.Show and ShowCount are all skipped.
            If Not (System.IO.File.Exists(ReportFile)) Then
                strline = "No Data Found"
                lvItem = New ListViewItem(strline)
                lvItem.ImageIndex = 19
                ListView1.Items.Add(lvItem)
                Return
            End If

            reader = New StreamReader(ReportFile)
            i = 0

            'Read file one line at a time and add to list
            line = reader.ReadLine()
            ' ReadLine returns Nothing only at end of file, which ends the loop. A blank line
            ' comes back as an empty string and still goes through the split.
            While Not line Is Nothing

                strE = line
                ' Each line needs at least two tab-separated fields. A line with no tab, including
                ' an empty one, gives a one-element array, so suba(1) throws. The Catch then stops
                ' reading and leaves the rows added so far in place.
                suba = (strE.Split(vbTab))


                lvItem1 = New ListViewItem(suba)
                ' InStr is 1-based and returns 0 when the text is absent, so = 1 means the
                ' uppercased second field starts with ERROR. For example, 'Error: access denied'
                ' gets icon 19, while 'Read error' gets 23.
                If InStr(suba(1).ToUpper, "ERROR") = 1 Then

                    lvItem1.ImageIndex = 19
                Else
                    lvItem1.ImageIndex = 23
                End If

                ListView1.Items.Add(lvItem1)
                line = reader.ReadLine()
            End While
            reader.Close()
        Catch exp As System.Exception
            ' reader is still Nothing when the StreamReader constructor itself failed, so it is
            ' only closed if it was actually opened.
            If reader IsNot Nothing Then reader.Close()
            MsgBox(String.Format("The process failed: {0}", exp.ToString()))

        End Try
        ' Runs after both a clean read and a caught exception, so a partial report is still shown
        ' and counted.
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()
    End Sub
    ''' <summary>
    ''' Loader for rows that carry a type in the third field. Every line must have at least three
    ''' tab fields, or reading stops at that line.
    ''' </summary>
    Private Sub DisplayFileProps()

        AddTaskinfo(MyReportID, "Reading Report File ")
        Dim line As String
        Dim reader As StreamReader
        Dim i As Integer
        Dim strline As String
        Dim suba() As String

        Dim lvItem As ListViewItem
        Try
            ' A missing or locked file throws here and goes straight to the Catch, with reader
            ' still Nothing and no rows added.
            reader = New StreamReader(ReportFile)
            i = 0


            'Read file one line at a time and add to list
            line = reader.ReadLine()
            While Not line Is Nothing

                strline = line

                suba = (strline.Split(vbTab))

                lvItem = New ListViewItem(suba)

                If InStr(suba(1).ToUpper, "ERROR") = 1 Then
                    lvItem.ImageIndex = 19
                Else
                    ' This is an exact, case-sensitive comparison: 'Folder' or 'folder' falls
                    ' through to icon 23. processfilesec uppercases before comparing.
                    If suba(2) = "FOLDER" Then
                        lvItem.ImageIndex = 21
                    Else
                        lvItem.ImageIndex = 23
                    End If
                End If

                ListView1.Items.Add(lvItem)
                line = reader.ReadLine()
            End While
            reader.Close()
        Catch exp As System.Exception
            If reader IsNot Nothing Then reader.Close()
            ' exp.ToString includes the exception type and stack trace, so the box can be long.
            ' Processing continues after it is dismissed.
            MsgBox(String.Format("The process failed: {0}", exp.ToString()))

        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()
    End Sub
    ''' <summary>
    ''' Like DisplayFileProps, but each line needs four fields, the fourth holding entries separated
    ''' by | characters.
    ''' </summary>
    Private Sub DisplayFileSec()

        AddTaskinfo(MyReportID, "Reading Report File ")
        Dim line As String
        Dim reader As StreamReader
        Dim i As Integer
        Dim strline As String
        Dim suba() As String

        Dim lvItem As ListViewItem
        Try
            reader = New StreamReader(ReportFile)
            i = 0


            'Read file one line at a time and add to list
            line = reader.ReadLine()
            While Not line Is Nothing

                strline = line

                suba = (strline.Split(vbTab))

                lvItem = New ListViewItem(suba)

                If InStr(suba(1).ToUpper, "ERROR") = 1 Then
                    lvItem.ImageIndex = 19
                Else
                    If suba(2) = "FOLDER" Then
                        lvItem.ImageIndex = 21
                    Else
                        lvItem.ImageIndex = 23
                    End If
                End If
                ' The ListViewItem copied its subitem text from suba when it was built, so
                ' rewriting the array element alone does not change the row. The result therefore
                ' also has to be written into SubItems(3), which maps to suba(3) because
                ' SubItems(0) is the item text. A field 'A|B' shows as A and B on separate lines.
                suba(3) = suba(3).Replace("|", vbNewLine)
                lvItem.SubItems(3).Text = suba(3)

                ListView1.Items.Add(lvItem)
                line = reader.ReadLine()
            End While
            reader.Close()
        Catch exp As System.Exception
            If reader IsNot Nothing Then reader.Close()
            MsgBox(String.Format("The process failed: {0}", exp.ToString()))

        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()
    End Sub
    ''' <summary>
    ''' Shutdown result loader, with two fields per line being enough.
    ''' </summary>
    Private Sub ShutdownS()

        AddTaskinfo(MyReportID, "Reading Report File ")
        Dim line As String
        Dim reader As StreamReader
        Dim i As Integer
        Dim strline As String
        Dim suba() As String

        Dim lvItem As ListViewItem
        Try
            reader = New StreamReader(ReportFile)
            i = 0


            'Read file one line at a time and add to list
            line = reader.ReadLine()
            While Not line Is Nothing

                strline = line

                suba = (strline.Split(vbTab))

                lvItem = New ListViewItem(suba)

                ' Unlike the prefix tests elsewhere, > 0 matches ERROR anywhere in the second
                ' field, so 'Shutdown error' is flagged too. Flagged rows get 17, and all others
                ' get 19, the index the file loaders use for their error rows.
                If InStr(suba(1).ToUpper, "ERROR") > 0 Then
                    lvItem.ImageIndex = 17
                Else
                    lvItem.ImageIndex = 19
                End If

                ListView1.Items.Add(lvItem)
                line = reader.ReadLine()
            End While
            reader.Close()
        Catch exp As System.Exception
            If reader IsNot Nothing Then reader.Close()
            MsgBox(String.Format("The process failed: {0}", exp.ToString()))

        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()
    End Sub
    ''' <summary>
    ''' Hotfix search loader. Every line needs at least three fields because the third is always
    ''' tested.
    ''' </summary>
    Private Sub Searchforhotfix()

        AddTaskinfo(MyReportID, "Reading Report File ")
        Dim line As String
        Dim reader As StreamReader
        Dim i As Integer
        Dim strline As String
        Dim suba() As String

        Dim lvItem As ListViewItem
        Try
            reader = New StreamReader(ReportFile)
            i = 0


            'Read file one line at a time and add to list
            line = reader.ReadLine()
            While Not line Is Nothing

                strline = line

                suba = (strline.Split(vbTab))

                lvItem = New ListViewItem(suba)

                ' VB's Or evaluates both sides, and both tests are prefix matches. A status of
                ' 'Installed', or a second field starting with ERROR, gives 19. 'Not Installed'
                ' does not start with INSTALLED, so it gets 17.
                If InStr(suba(2).ToUpper, "INSTALLED") = 1 Or InStr(suba(1).ToUpper, "ERROR") = 1 Then
                    lvItem.ImageIndex = 19
                Else
                    lvItem.ImageIndex = 17
                End If

                ListView1.Items.Add(lvItem)
                line = reader.ReadLine()
            End While
            reader.Close()
        Catch exp As System.Exception
            If reader IsNot Nothing Then reader.Close()
            MsgBox(String.Format("The process failed: {0}", exp.ToString()))

        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()
    End Sub
    ''' <summary>
    ''' Ping result loader. Only the second field is tested, so two-field lines are enough.
    ''' </summary>
    Private Sub processping1()

        AddTaskinfo(MyReportID, "Reading Report File ")
        Dim line As String
        Dim reader As StreamReader
        Dim i As Integer
        Dim strline As String
        Dim suba() As String

        Dim lvItem As ListViewItem
        Try
            reader = New StreamReader(ReportFile)
            i = 0


            'Read file one line at a time and add to list
            line = reader.ReadLine()
            While Not line Is Nothing

                strline = line

                suba = (strline.Split(vbTab))

                lvItem = New ListViewItem(suba)

                ' An ERROR prefix gives icon 17 and every other row 11.
                If InStr(suba(1).ToUpper, "ERROR") = 1 Then
                    lvItem.ImageIndex = 17
                Else
                    lvItem.ImageIndex = 11
                End If

                ListView1.Items.Add(lvItem)
                line = reader.ReadLine()
            End While
            reader.Close()
        Catch exp As System.Exception
            If reader IsNot Nothing Then reader.Close()
            MsgBox(String.Format("The process failed: {0}", exp.ToString()))

        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub
    ''' <summary>
    ''' File security loader that needs four fields per line and turns the | separators in the
    ''' fourth into line breaks.
    ''' </summary>
    Private Sub processfilesec()

        AddTaskinfo(MyReportID, "Reading Report File ")
        Dim line As String
        Dim reader As StreamReader
        Dim i As Integer
        Dim strline As String
        Dim suba() As String

        Dim lvItem As ListViewItem
        Try
            reader = New StreamReader(ReportFile)
            i = 0


            'Read file one line at a time and add to list
            line = reader.ReadLine()
            While Not line Is Nothing

                strline = line

                suba = (strline.Split(vbTab))
                ' Done before the ListViewItem is built, so the row receives the converted text
                ' directly. A line with fewer than four fields throws here and ends the read.
                suba(3) = suba(3).Replace("|", vbNewLine)
                lvItem = New ListViewItem(suba)

                If InStr(suba(1).ToUpper, "ERROR") = 1 Then
                    lvItem.ImageIndex = 17
                Else
                    ' Uppercasing first lets FOLDER match in any letter case.
                    If suba(2).ToUpper = "FOLDER" Then
                        lvItem.ImageIndex = 21
                    Else
                        lvItem.ImageIndex = 23
                    End If
                End If
                ListView1.Items.Add(lvItem)
                line = reader.ReadLine()
            End While
            reader.Close()
        Catch exp As System.Exception
            If reader IsNot Nothing Then reader.Close()
            MsgBox(String.Format("The process failed: {0}", exp.ToString()))

        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub
    ''' <summary>
    ''' Hotfix listing loader: a second field starting with ERROR gives icon 17, and every other row
    ''' gives 19.
    ''' </summary>
    Private Sub DisplayHotfix()

        AddTaskinfo(MyReportID, "Reading Report File ")
        Dim line As String
        Dim reader As StreamReader
        Dim i As Integer
        Dim strline As String
        Dim suba() As String

        Dim lvItem As ListViewItem
        Try
            reader = New StreamReader(ReportFile)
            i = 0


            'Read file one line at a time and add to list
            line = reader.ReadLine()
            While Not line Is Nothing

                strline = line

                suba = (strline.Split(vbTab))

                lvItem = New ListViewItem(suba)

                If InStr(suba(1).ToUpper, "ERROR") = 1 Then
                    lvItem.ImageIndex = 17
                Else
                    lvItem.ImageIndex = 19
                End If

                ListView1.Items.Add(lvItem)
                line = reader.ReadLine()
            End While
            reader.Close()
        Catch exp As System.Exception
            If reader IsNot Nothing Then reader.Close()
            MsgBox(String.Format("The process failed: {0}", exp.ToString()))

        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub
    ''' <summary>
    ''' Remote time loader; rows without the ERROR prefix get icon 18.
    ''' </summary>
    Private Sub ProcessrTime()

        AddTaskinfo(MyReportID, "Reading Report File ")
        Dim line As String
        Dim reader As StreamReader
        Dim i As Integer
        Dim strline As String
        Dim suba() As String

        Dim lvItem As ListViewItem
        Try
            reader = New StreamReader(ReportFile)
            i = 0


            'Read file one line at a time and add to list
            line = reader.ReadLine()
            While Not line Is Nothing

                strline = line

                suba = (strline.Split(vbTab))

                lvItem = New ListViewItem(suba)
                If InStr(suba(1).ToUpper, "ERROR") = 1 Then
                    lvItem.ImageIndex = 17
                Else
                    lvItem.ImageIndex = 18
                End If
                ListView1.Items.Add(lvItem)

                line = reader.ReadLine()
            End While
            reader.Close()
        Catch exp As System.Exception
            If reader IsNot Nothing Then reader.Close()
            MsgBox(String.Format("The process failed: {0}", exp.ToString()))

        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub
    ''' <summary>
    ''' Process information loader. A row has as many subitems as its line has tab fields, and rows
    ''' without the ERROR prefix get icon 20.
    ''' </summary>
    Private Sub Processinfo()

        AddTaskinfo(MyReportID, "Reading Report File ")
        Dim line As String
        Dim reader As StreamReader
        Dim i As Integer
        Dim strline As String
        Dim suba() As String

        Dim lvItem As ListViewItem
        Try
            reader = New StreamReader(ReportFile)
            i = 0


            'Read file one line at a time and add to list
            line = reader.ReadLine()
            While Not line Is Nothing

                strline = line

                suba = (strline.Split(vbTab))

                lvItem = New ListViewItem(suba)
                If InStr(suba(1).ToUpper, "ERROR") = 1 Then
                    lvItem.ImageIndex = 17
                Else
                    lvItem.ImageIndex = 20
                End If
                ListView1.Items.Add(lvItem)
                line = reader.ReadLine()
            End While
            reader.Close()
        Catch exp As System.Exception
            If reader IsNot Nothing Then reader.Close()
            MsgBox(String.Format("The process failed: {0}", exp.ToString()))

        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub
    ''' <summary>
    ''' Three-column ping layout. It also disables mnSelectColumns_View, which setups lacking that
    ''' line leave in whatever state it already had.
    ''' </summary>
    Private Sub Processping0()
        Me.Text = "Ping Utilities"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns

        ListView1.Columns.Add("IP Address", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Device Name", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Response", -2, HorizontalAlignment.Left)
        mnSelectColumns_View.Enabled = False


    End Sub
    ''' <summary>
    ''' The only setup here with fixed widths, 200 and 300 pixels, instead of header-fitted -2
    ''' widths.
    ''' </summary>
    Private Sub Processlolinfo0()
        Me.Text = "Logged On Locally"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns

        ListView1.Columns.Add("DeviceName", 200, HorizontalAlignment.Left)
        ListView1.Columns.Add("UserName", 300, HorizontalAlignment.Left)
        mnSelectColumns_View.Enabled = False

    End Sub
    ''' <summary>
    ''' Logged-on user loader. Rows without the ERROR prefix get icon 1.
    ''' </summary>
    Private Sub Processlolinfo()

        AddTaskinfo(MyReportID, "Reading Report File ")
        Dim line As String
        Dim reader As StreamReader
        Dim i As Integer
        Dim strline As String
        Dim suba() As String
        Dim lvItem As ListViewItem
        Try
            reader = New StreamReader(ReportFile)
            i = 0


            'Read file one line at a time and add to list
            line = reader.ReadLine()
            While Not line Is Nothing

                strline = line

                suba = (strline.Split(vbTab))

                lvItem = New ListViewItem(suba)
                If InStr(suba(1).ToUpper, "ERROR") = 1 Then
                    lvItem.ImageIndex = 17
                Else
                    lvItem.ImageIndex = 1
                End If
                ListView1.Items.Add(lvItem)
                line = reader.ReadLine()
            End While
            reader.Close()
        Catch exp As System.Exception
            If reader IsNot Nothing Then reader.Close()
            MsgBox(String.Format("The process failed: {0}", exp.ToString()))

        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub
    ''' <summary>
    ''' Four-column file security layout, the same as DisplayFileSec0 minus Owner.
    ''' </summary>
    Private Sub Processfilesec0()
        Me.Text = "File Security Report"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Path", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("File", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Permissions", -2, HorizontalAlignment.Left)

    End Sub
    ''' <summary>
    ''' Two-column shutdown layout. The menu item is disabled before the columns are built.
    ''' </summary>
    Private Sub Shutdown1()
        Me.Text = "Shutdown Report"
        ListView1.View = View.Details
        mnSelectColumns_View.Enabled = False
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Status", -2, HorizontalAlignment.Left)


    End Sub
    ''' <summary>
    ''' Widest layout, with 25 columns. Id and MainModule are centred and Handle is right-aligned,
    ''' the only non-left alignments in this file.
    ''' </summary>
    Private Sub Processinfo0()
        Me.Text = "Process Information"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("ProcessName", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Id", -2, HorizontalAlignment.Center)
        ListView1.Columns.Add("Total Processor Time", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("User Processor Time", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Private Mem Size", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Base Priority", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Handle", -2, HorizontalAlignment.Right)
        ListView1.Columns.Add("HandleCount", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("MainModule", -2, HorizontalAlignment.Center)
        ListView1.Columns.Add("Min WorkingSet", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Max WorkingSet", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Peaked Working Set", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("NonPaged Mem Size", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Paged Memory Size", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Paged System Mem Size", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Peaked Paged Mem Size", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Peaked Virtual Mem Size", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Priority", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Priv Processor Time", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("StartTime", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Threads", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Virtual Mem Size", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Working Set", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Modules", -2, HorizontalAlignment.Left)
    End Sub
    ''' <summary>
    ''' Three-column hotfix search layout. Searchforhotfix tests a third field for an INSTALLED
    ''' prefix.
    ''' </summary>
    Private Sub SearchforHotFix0()
        Me.Text = "Search HotFixes"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Hotfix", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Status", -2, HorizontalAlignment.Left)

    End Sub
    ''' <summary>
    ''' Hotfix listing layout whose third column is free-text comment.
    ''' </summary>
    Private Sub DisplayHotFix0()
        Me.Text = "Display Hot Fixes"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Hotfix", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Comment", -2, HorizontalAlignment.Left)

    End Sub
    ''' <summary>
    ''' Remote time layout: the device plus local and GMT time columns.
    ''' </summary>
    Private Sub ProcessRtime0()
        Me.Text = "Remote Time"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Local Time Zone", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("GMT Time Zone", -2, HorizontalAlignment.Left)


    End Sub
    ''' <summary>
    ''' Seven-column scheduled job layout.
    ''' </summary>
    Private Sub ProcessJOBS0()
        Me.Text = "Scheduled Jobs"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Command", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("DaysofMonth", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("DaysofWeek", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Flags", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Jobid", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("JobTime", -2, HorizontalAlignment.Left)


    End Sub
    ''' <summary>
    ''' Scheduled job loader. A no-jobs line gets the same icon as an error line.
    ''' </summary>
    Private Sub ProcessJOBS()

        AddTaskinfo(MyReportID, "Reading Report File ")
        Dim line As String
        Dim reader As StreamReader
        Dim i As Integer
        Dim strline As String
        Dim suba() As String
        Dim lvItem As ListViewItem
        Try
            reader = New StreamReader(ReportFile)
            i = 0


            'Read file one line at a time and add to list
            line = reader.ReadLine()
            While Not line Is Nothing

                strline = line

                suba = (strline.Split(vbTab))

                lvItem = New ListViewItem(suba)

                ' NO JOBS FOUND may appear anywhere in the second field (> 0), but ERROR must
                ' start it (= 1). Either match gives 17, and any other row gets 16.
                If InStr(suba(1).ToUpper, "NO JOBS FOUND") > 0 Or InStr(suba(1).ToUpper, "ERROR") = 1 Then

                    lvItem.ImageIndex = 17
                Else
                    lvItem.ImageIndex = 16
                End If

                ListView1.Items.Add(lvItem)
                line = reader.ReadLine()
            End While
            reader.Close()
        Catch exp As System.Exception
            If reader IsNot Nothing Then reader.Close()
            MsgBox(String.Format("The process failed: {0}", exp.ToString()))

        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        ShowCount()

    End Sub
    ''' <summary>
    ''' Two-column CPU utilisation layout.
    ''' </summary>
    Private Sub ProcessCPUUtil0()
        Me.Text = "Cpu Utilization"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns


        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("CPU Utilization", -2, HorizontalAlignment.Left)

    End Sub
    ''' <summary>
    ''' Five-column services layout.
    ''' </summary>
    Private Sub ProcessServices0()
        Me.Text = "Services"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns


        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("ServiceName", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Status", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Startup", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Account", -2, HorizontalAlignment.Left)


    End Sub
    ''' <summary>
    ''' Two-column installed application layout.
    ''' </summary>
    Private Sub ProcessInstalledApps01()
        Me.Text = "Installed Applications"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False

        'Add Columns

        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Application Name", -2, HorizontalAlignment.Left)


    End Sub

End Class
