' Handles deleting and modifying users and groups picked in whichever of ListView1 or ListView2 is
' visible, and fills report list views from the tab-separated file named by ReportFile. The delete
' handlers first reject any selection that holds an item with image 17, the image a successful
' delete assigns. They then ask for confirmation and use IsDomainUser to choose the domain or
' local path. Each selected row goes through a fresh Users_FromFrmMods in UserChanges, highest
' index first, before the frmResponse kept in fr is shown. The report methods come in two kinds:
' some set the title and add fixed columns, and the others read ReportFile line by line into
' items, report progress through AddTaskinfo with MyReportID, then show the form and call
' ShowCount.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Diagnostics
Imports System.Data.DataRow
Imports System.ServiceProcess
Imports System.DirectoryServices
Imports System.Management
Imports System.Security.Principal
Imports System

Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Every path out of this handler either exits early or deletes the selection through
    ''' UserChanges; the rows that were deleted are then dropped from the list.
    ''' </summary>
    Private Sub DeleteUser(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Both handlers and IsDomainUser pick the list the same way, so the selection they read
        ' always belongs to the visible view.
        Dim myListView As ListView
        If ListView1.Visible = True Then
            myListView = ListView1
        Else
            myListView = ListView2
        End If

        If myListView.SelectedItems.Count = 0 Then Exit Sub
        ' Any exception in this check is swallowed and processing falls through to the
        ' confirmation, so a failed check never blocks the delete.
        Try
            Dim StillOk As Boolean
            StillOk = True
            Dim i As Integer
            'does selection includes a non-user?

            For Each i In myListView.SelectedIndices
                ' Image 17 is what this method assigns after a successful delete, so a row that
                ' shows it has already been removed from the directory.
                If myListView.Items(i).ImageIndex = 17 Then
                    StillOk = False
                    Exit For
                End If
            Next
            If StillOk = False Then
                MsgBox("You selected an invalid item.  Please try again")
                Exit Sub
            End If
        Catch ex As Exception
            'continue processing
        End Try
        ' Exceptions from the confirmation onward are logged through ZAddtolog and are not shown
        ' to the user.
        Try
            Dim b As Integer
            b = MsgBox("Are you sure you want to delete the selected users?", _
                    MsgBoxStyle.YesNoCancel, "Warning")
            ' Only Yes goes on, so both No and Cancel leave everything unchanged.
            If b <> MsgBoxResult.Yes Then Exit Sub
            'determine whether the selections are domian users or not looking at host name
            If IsDomainUser() = True Then
                ' fr is created before any delete is attempted and is shown only after the loops
                ' finish.
                fr = New frmResponse
                'reorder the array so that we delete the higher indexes first to avoid multiple
                'renumbering issues when selecting from the list
                Dim i As Integer, ii() As Integer
                ' The array is filled from its last slot backwards. If the selected indices are
                ' enumerated as 2, 5, 7, ii becomes {7, 5, 2}.
                ReDim ii(myListView.SelectedIndices.Count - 1)
                Dim idx As Integer
                idx = ii.Length - 1
                For Each i In myListView.SelectedIndices
                    ii(idx) = i
                    idx = idx - 1
                Next
                ' A new Users_FromFrmMods replaces any earlier one in UserChanges on each run.
                UserChanges = New Users_FromFrmMods
                'could have a multiselection so get each index.
                Dim dname As String
                idx = 0
                For idx = 0 To ii.Length - 1
                    ' The LDAP path is looked up by list index before any row is removed, so the
                    ' index still points at the row the user picked.
                    dname = GetUserLDAPPathfromIndex(ii(idx))
                    'Apply the changes
                    If UserChanges.DeleteDomainUser(dname) = True Then
                        'it's done successfully
                        myListView.Items(ii(idx)).ImageIndex = 17
                    Else
                        ' On failure the row gets image 1 and stays in the list, because the
                        ' removal loop below only drops rows with image 17.
                        myListView.Items(ii(idx)).ImageIndex = 1
                    End If
                Next
                Dim x As Integer
                Try
                    ' This runs after every delete attempt, and only rows marked as deleted are
                    ' removed. The highest index goes first, which keeps the lower
                    ' ones pointing at the same rows. Any removal error is swallowed so that fr is
                    ' still shown.
                    For x = 0 To ii.Length - 1
                        If myListView.Items(ii(x)).ImageIndex = 17 Then myListView.Items.RemoveAt(ii(x))
                    Next
                Catch ex As Exception

                End Try
                ' fr is shown even when some or all deletes failed.
                fr.Show()
            Else


                'handle a local user
                fr = New frmResponse
                ' The local branch follows the same index handling as the domain branch and
                ' differs only in calling DeleteLocalUser.
                UserChanges = New Users_FromFrmMods
                'could have a multiselection so get each index.
                Dim dname As String
                Dim i As Integer, ii() As Integer
                ' As in the domain branch, filling from the end makes a selection of 2, 5, 7 come
                ' out as {7, 5, 2}.
                ReDim ii(myListView.SelectedIndices.Count - 1)
                Dim idx As Integer
                idx = ii.Length - 1
                For Each i In myListView.SelectedIndices
                    ii(idx) = i
                    idx = idx - 1
                Next
                idx = 0
                For idx = 0 To ii.Length - 1
                    dname = GetUserLDAPPathfromIndex(ii(idx))
                    'Apply the changes
                    If UserChanges.DeleteLocalUser(dname) = True Then
                        'it's done successfully
                        myListView.Items(ii(idx)).ImageIndex = 17
                    Else
                        myListView.Items(ii(idx)).ImageIndex = 1
                    End If
                Next
                Dim x As Integer
                Try
                    For x = 0 To ii.Length - 1
                        ' Going from the highest index to the lowest means each RemoveAt shifts
                        ' only rows that have already been handled.
                        If myListView.Items(ii(x)).ImageIndex = 17 Then myListView.Items.RemoveAt(ii(x))
                    Next
                Catch ex As Exception

                End Try
                fr.Show()

            End If

        Catch ex As Exception
            ' Confirmation and delete errors end up only in the log, and the method returns
            ' without showing fr if the error happens before it.
            ZAddtolog("Deleteuser warning " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors DeleteUser for groups, but a group row is removed at once when its delete succeeds
    ''' and is left untouched when it fails.
    ''' </summary>
    Private Sub DeleteGlobalGroups(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim myListView As ListView
        If ListView1.Visible = True Then
            myListView = ListView1
        Else
            myListView = ListView2
        End If

        ' With nothing selected the handler returns before any prompt.
        If myListView.SelectedItems.Count = 0 Then Exit Sub
        Try
            Dim StillOk As Boolean
            StillOk = True

            Dim i As Integer

            'does selection includes a non-user?
            For Each i In myListView.SelectedIndices
                ' The same image-17 check as in DeleteUser rejects the whole selection if any
                ' single item carries that image.
                If myListView.Items(i).ImageIndex = 17 Then
                    StillOk = False
                    Exit For
                End If
            Next
            If StillOk = False Then
                MsgBox("You selected an invalid item.  Please try again")
                Exit Sub
            End If
        Catch ex As Exception
            'continue processing
        End Try
        Try
            Dim b As Integer
            b = MsgBox("Are you sure you want to delete the selected groups?", _
                    MsgBoxStyle.YesNoCancel, "Warning")
            ' Both No and Cancel leave the list and the directory unchanged.
            If b <> MsgBoxResult.Yes Then Exit Sub
            'determine whether the selections are domian users or not looking at host name
            If IsDomainUser() = True Then
                fr = New frmResponse
                'reorder the array so that we delete the higher indexes first to avoid multiple
                'renumbering issues when selecting from the list
                Dim i As Integer, ii() As Integer
                ' The indices are reversed here as well, so removing a row inside the loop never
                ' shifts a row that is still waiting to be processed.
                ReDim ii(myListView.SelectedIndices.Count - 1)
                Dim idx As Integer
                idx = ii.Length - 1
                For Each i In myListView.SelectedIndices
                    ii(idx) = i
                    idx = idx - 1
                Next
                UserChanges = New Users_FromFrmMods
                'could have a multiselection so get each index.
                Dim dname As String
                idx = 0
                For idx = 0 To ii.Length - 1
                    ' The path is read before RemoveAt in the same iteration, so it matches the
                    ' row being deleted.
                    dname = GetGroupLDAPPathfromIndex(ii(idx))
                    'Apply the changes
                    If UserChanges.DeleteDomainGroup(dname) = True Then
                        'it's done successfully
                        myListView.Items.RemoveAt(ii(idx))
                    Else

                    End If
                Next
                ' fr is shown whether or not any delete succeeded.
                fr.Show()
            Else


                'handle a local group
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                'could have a multiselection so get each index.
                Dim dname As String
                Dim i As Integer, ii() As Integer
                ' The local branch builds the same reversed index array before walking the
                ' selection.
                ReDim ii(myListView.SelectedIndices.Count - 1)
                Dim idx As Integer
                idx = ii.Length - 1
                For Each i In myListView.SelectedIndices
                    ii(idx) = i
                    idx = idx - 1
                Next
                idx = 0
                For idx = 0 To ii.Length - 1
                    ' Each selected row is resolved through GetGroupLDAPPathfromIndex and passed
                    ' to DeleteDomainGroup, as in the other branch.
                    dname = GetGroupLDAPPathfromIndex(ii(idx))
                    'Apply the changes

                    If UserChanges.DeleteDomainGroup(dname) = True Then
                        'it's done successfully
                        myListView.Items.RemoveAt(ii(idx))
                    Else

                    End If
                Next
                fr.Show()
            End If

        Catch ex As Exception
            ' An error after the prompt is logged, and rows already removed stay removed.
            ZAddtolog("DeleteGlobalGroup warning " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Decides local or domain from the first selected item only, so a mixed selection is handled
    ''' entirely by the path of its first item.
    ''' </summary>
    Private Function IsDomainUser() As Boolean
        'from the listview selction determine if this is a domain user or not
        Dim count As Integer
        Dim carray() As String
        Dim host As String
        Dim myListView As ListView
        If ListView1.Visible = True Then
            myListView = ListView1
        Else
            myListView = ListView2
        End If
        count = myListView.SelectedIndices.Count
        ' Exit Function leaves the Boolean at its default of False, so an empty selection counts
        ' as local.
        If count = 0 Then Exit Function
        Try
            'just get first one
            host = myListView.SelectedItems.Item(0).SubItems(1).Text
            ' A second column that starts with "\\" marks a local machine entry. InStr returns 1
            ' only when the text begins with the pair, so "\\PC1" gives False and anything else
            ' gives True.
            If InStr(host, "\\") = 1 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' After a logged exception the function also falls through and returns False, so the
            ' caller takes the local path.
            ZAddtolog("IsDomainUser warning " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Opens the local or domain modify routine for the first selected user only; other selected
    ''' rows are ignored.
    ''' </summary>
    Private Sub ModifyUsers(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim count As Integer
        Dim myListView As ListView
        If ListView1.Visible = True Then
            myListView = ListView1
        Else
            myListView = ListView2
        End If
        count = myListView.SelectedIndices.Count
        If count = 0 Then Exit Sub
        ' Errors in this selection check are swallowed, and the method goes on to open the modify
        ' routine.
        Try
            Dim StillOk As Boolean
            StillOk = True
            Dim i As Integer
            'does selection includes a non-user?
            For Each i In myListView.SelectedIndices
                If myListView.Items(i).ImageIndex = 17 Then
                    StillOk = False
                    Exit For
                End If
            Next
            If StillOk = False Then
                MsgBox("You selected an invalid item.  Please try again")
                Exit Sub
            End If
        Catch ex As Exception
            'continue processing
        End Try

        Try
            Dim carray() As String
            Dim host As String
            'just get first one
            host = myListView.SelectedItems.Item(0).SubItems(1).Text
            ' The same "\\" prefix test as IsDomainUser chooses between the two modify routines.
            If InStr(host, "\\") = 1 Then
                'LOcal user
                LoUserToModify = Mid(host, 3, host.Length) & "/" & _
                myListView.SelectedItems.Item(0).Text
                ' Mid from position 3 drops the two backslashes, so host "\\PC1" and item text
                ' "admin" give "PC1/admin". LoUserToModify is cleared once LoUsermain returns.
                LoUserMod.LoUsermain(LoUserToModify)
                LoUserToModify = ""
            Else
                'DM uaer
                DMUserToModify = GetUserLDAPPathfromIndex(myListView.SelectedItems.Item(0).Index)
                Dim iofslash As Integer
                iofslash = InStr(DMUserToModify, "://")
                DMUserToModify = Mid(DMUserToModify, iofslash + 3, DMUserToModify.Length)
                DomUserMod.DomUsermain(DMUserToModify)
                MDomainUsertoModify = ""
            End If
        Catch ex As Exception
            ' Any failure reading the selection or opening the modify routine is only logged.
            ZAddtolog("ModUsers warning " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Does the same work as ModifyUsers, except that the empty-selection test comes after the
    ''' image-17 check, which over an empty selection simply finds nothing.
    ''' </summary>
    Private Sub ModifyUser(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim count As Integer
        Dim myListView As ListView
        If ListView1.Visible = True Then
            myListView = ListView1
        Else
            myListView = ListView2
        End If
        Try
            Dim StillOk As Boolean
            StillOk = True
            Dim i As Integer
            'does selection includes a non-user?
            For Each i In myListView.SelectedIndices
                If myListView.Items(i).ImageIndex = 17 Then
                    StillOk = False
                    Exit For
                End If
            Next
            If StillOk = False Then
                MsgBox("You selected an invalid item.  Please try again")
                Exit Sub
            End If
        Catch ex As Exception
            'continue processing
        End Try
        Try
            count = myListView.SelectedIndices.Count
            ' With nothing selected, this exit happens before SelectedItems.Item(0) is read.
            If count = 0 Then Exit Sub
            Dim carray() As String
            Dim host As String
            'just get first one
            host = myListView.SelectedItems.Item(0).SubItems(1).Text
            ' An entry whose second column starts with "\\" is a local user, and LoUserMod
            ' receives "machine/name" built from that column.
            If InStr(host, "\\") = 1 Then
                'LOcal user
                LoUserToModify = Mid(host, 3, host.Length) & "/" & _
                myListView.SelectedItems.Item(0).Text
                LoUserMod.LoUsermain(LoUserToModify)
                LoUserToModify = ""
            Else
                'DM uaer
                DMUserToModify = GetUserLDAPPathfromIndex(myListView.SelectedItems.Item(0).Index)
                Dim iofslash As Integer
                iofslash = InStr(DMUserToModify, "://")
                ' This strips everything up to and including "://" from the LDAP path before
                ' DomUsermain receives it.
                DMUserToModify = Mid(DMUserToModify, iofslash + 3, DMUserToModify.Length)
                DomUserMod.DomUsermain(DMUserToModify)
                MDomainUsertoModify = ""
            End If
        Catch ex As Exception
            ' The log tag is "ModUser", which separates these entries from ModifyUsers' "ModUsers"
            ' entries.
            ZAddtolog("ModUser warning " & ex.Message)
        End Try



    End Sub
    ''' <summary>
    ''' Only ListView1 is resized, and only after Initialized is set, so size changes made during
    ''' setup are ignored.
    ''' </summary>
    Private Sub ReportForm_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        If Initialized = True Then
            ' Leaves a 20-pixel margin across and 150 pixels down; a form 800 wide and 600 high
            ' gives a list 780 by 450.
            If Me.Width > 20 Then ListView1.Width = Me.Width - 20
            If Me.Height > 150 Then ListView1.Height = Me.Height - 150
        End If

    End Sub
    ''' <summary>
    ''' Fills the visible list from ReportFile, taking column headers from the file's first line
    ''' when the list has no columns yet.
    ''' </summary>
    Private Sub ProcessWMIInfo()
        Dim vlist As ListView
        If ListView1.Visible = True Then
            vlist = ListView1
        Else
            vlist = ListView2
        End If
        Me.Text = "WMI Query Report"
        vlist.View = View.Details
        vlist.FullRowSelect = True
        vlist.LabelEdit = False
        AddTaskinfo(MyReportID, "Reading Report File ")
        Try

            Dim lngFileLen As Long
            ' A missing file yields a single "No Data Found" row with image 19, and the method
            ' returns without the Completed message, Show or ShowCount.
            If System.IO.File.Exists(ReportFile) = False Then
                'no file was created so no data is found
                Dim iDevice As New ListViewItem("No Data Found")
                iDevice.ImageIndex = 19
                vlist.Items.Add(iDevice)
                Exit Sub
            End If
            Using objReader As New System.IO.StreamReader(ReportFile)
            Dim strLine As String
            Dim ncount As Integer
            ncount = 0
            Dim NumCols As Integer
            Dim Col1 As Integer

            ' The header row is read only when there are no columns. On a later call the first
            ' line of the file is treated as data.
            If vlist.Columns.Count = 0 Then 'first time through
                strLine = objReader.ReadLine()
                Dim Lnarray() As String = strLine.Split(vbTab)
                ' Col1 starts at 1, so the header's first field never becomes a column.
                ' "key\tDevice\tName" gives columns Device and Name.
                For Col1 = 1 To Lnarray.Length - 1
                    vlist.Columns.Add(Lnarray(Col1), 300, HorizontalAlignment.Left)
                Next
            End If

            ' NumCols is the highest column index. With three columns it is 2, and each row needs
            ' at least three fields.
            NumCols = vlist.Columns.Count - 1
            strLine = objReader.ReadLine()
            Do While strLine IsNot Nothing
                Dim sline As String = strLine
                Dim carray() As String = sline.Split(vbTab)
                Dim ln As Integer = carray.Length - 1
                ' Short rows are padded with empty strings. With NumCols 2, the row "PC1\tA" has
                ' length 2, is grown to length 3, and carray(2) becomes "".
                If carray.Length <= NumCols Then
                    ReDim Preserve carray(NumCols)
                    For L As Integer = ln + 1 To carray.Length - 1
                        carray(L) = ""
                    Next
                End If
                Dim iDevice As New ListViewItem(carray)
                ' A second field that starts with "ERROR" in any letter case gets image 19; every
                ' other row gets 23.
                If InStr(carray(1).ToUpper, "ERROR") = 1 Then
                    iDevice.ImageIndex = 19
                Else
                    iDevice.ImageIndex = 23
                End If
                vlist.Items.Add(iDevice)
                strLine = objReader.ReadLine()
            Loop
            objReader.Close()
            End Using

        Catch ex As Exception
            ' A read error is shown with the full exception text. Rows already added stay in the
            ' list, and the method still reports Completed and shows the form.
            MsgBox(String.Format("The process failed: {0}", ex.ToString))
        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        'calculate and display the computer count 
        ShowCount()
    End Sub
    ''' <summary>
    ''' Sets the title and adds five columns without clearing existing ones, so a second call
    ''' appends a duplicate set.
    ''' </summary>
    Private Sub ShowFileCompare()
        Me.Text = "File Comparison Results"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        'Add columns 
        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Type", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Name", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Date", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Size", -2, HorizontalAlignment.Left)
    End Sub
    ''' <summary>
    ''' Prepares ListView1 with seven fixed columns for the terminal services report, adding them
    ''' without clearing any existing columns.
    ''' </summary>
    Private Sub DisplayTERMSERV0()
        Me.Text = "Terminal Services Report"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        'Add columns 
        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Connected to", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Session ID", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("State", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("User", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Domain", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Machine Name", -2, HorizontalAlignment.Left)
    End Sub
    ''' <summary>
    ''' Prepares ListView1 with three fixed columns for the registry search report, in the same way
    ''' as the other column-setup methods.
    ''' </summary>
    Private Sub ProcessRegSearch0()
        Me.Text = "Search Registry Report"
        With ListView1
            .View = View.Details
            .FullRowSelect = True
            .LabelEdit = False
            .Columns.Add("Device", -2, HorizontalAlignment.Left)
            .Columns.Add("Registry Path", -2, HorizontalAlignment.Left)
            .Columns.Add("Value", -2, HorizontalAlignment.Left)
        End With
    End Sub
    ''' <summary>
    ''' Unlike ProcessWMIInfo, this reads every line as data and neither checks that the file exists
    ''' nor pads short rows.
    ''' </summary>
    Private Sub processregsearch1()
        AddTaskinfo(MyReportID, "Reading Report File ")
        Try
            Dim lngFileLen As Long
            Using objReader As New System.IO.StreamReader(ReportFile)
            Dim strLine As String
            Dim ncount As Integer
            ncount = 0
            strLine = objReader.ReadLine()


            Do While strLine IsNot Nothing


                Dim sline As String = strLine
                ' Each tab-separated field becomes one subitem, in file order.
                Dim carray() As String = sline.Split(vbTab)

                Dim iDevice As New ListViewItem(carray)

                ' A line with only one field makes carray(1) throw, which ends the loop through
                ' the outer Catch and keeps the rows added before it.
                If InStr(carray(1).ToUpper, "ERROR") = 1 Then
                    ' Error rows here get image 2, not the 19 that ProcessWMIInfo uses.
                    iDevice.ImageIndex = 2
                Else
                    iDevice.ImageIndex = 23
                End If
                ListView1.Items.Add(iDevice)
                strLine = objReader.ReadLine()
            Loop
            objReader.Close()
            End Using

        Catch ex As Exception
            MsgBox(String.Format("The process failed: {0}", ex.ToString))
        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        'calculate and display the computer count 
        ShowCount()
    End Sub
    ''' <summary>
    ''' Reads ReportFile into ListView1 and chooses each row's image from the second field instead
    ''' of checking for errors.
    ''' </summary>
    Private Sub TermServShow()
        AddTaskinfo(MyReportID, "Reading Report File ")
        Try
            Dim lngFileLen As Long
            Using objReader As New System.IO.StreamReader(ReportFile)
            Dim strLine As String
            Dim ncount As Integer
            ncount = 0
            strLine = objReader.ReadLine()


            Do While strLine IsNot Nothing


                Dim sline As String = strLine
                Dim carray() As String = sline.Split(vbTab)

                Dim iDevice As New ListViewItem(carray)

                ' A second field that starts with "CONSOLE" in any letter case gets image 24;
                ' every other row gets 11.
                If InStr(carray(1).ToUpper, "CONSOLE") = 1 Then
                    iDevice.ImageIndex = 24
                Else
                    iDevice.ImageIndex = 11
                End If
                ListView1.Items.Add(iDevice)
                strLine = objReader.ReadLine()
            Loop
            objReader.Close()
            End Using

        Catch ex As Exception
            MsgBox(String.Format("The process failed: {0}", ex.ToString))
        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        'calculate and display the computer count 
        ShowCount()
    End Sub
    ''' <summary>
    ''' Prepares ListView1 with four fixed columns for the file content report.
    ''' </summary>
    Private Sub DisplayFilecont0()
        Me.Text = "File Content Report"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        'Add columns 
        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Path", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("File", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Text", -2, HorizontalAlignment.Left)
    End Sub
    ''' <summary>
    ''' Reads ReportFile into ListView1 and picks each row's image from the error marker in the
    ''' second field or the site type in the fourth field.
    ''' </summary>
    Private Sub ProcessIIS1()
        AddTaskinfo(MyReportID, "Reading Report File ")
        Try
            Dim lngFileLen As Long
            Using objReader As New System.IO.StreamReader(ReportFile)
            Dim strLine As String
            Dim ncount As Integer
            ncount = 0
            strLine = objReader.ReadLine()


            Do While strLine IsNot Nothing


                Dim sline As String = strLine
                Dim carray() As String = sline.Split(vbTab)
                Try

                Catch ex As Exception

                End Try
                Dim iDevice As New ListViewItem(carray)

                If InStr(carray(1).ToUpper, "ERROR") = 1 Then
                    iDevice.ImageIndex = 2
                Else
                    ' The fourth field is read only for rows that do not start with ERROR, and a
                    ' line with fewer than four fields throws and ends the read.
                    Dim [ctype] As String = carray(3).ToUpper
                    Select Case [ctype]
                        ' Types other than WWW and FTP match no case and keep the item's default
                        ' image index.
                        Case "WWW" : iDevice.ImageIndex = 26
                        Case "FTP" : iDevice.ImageIndex = 27
                    End Select
                End If
                ListView1.Items.Add(iDevice)
                strLine = objReader.ReadLine()
            Loop
            objReader.Close()
            End Using

        Catch ex As Exception
            MsgBox(String.Format("The process failed: {0}", ex.ToString))
        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        'calculate and display the computer count 
        ShowCount()
    End Sub
    ''' <summary>
    ''' Prepares ListView1 with six fixed columns for the IIS information report.
    ''' </summary>
    Private Sub ProcessIIS0()
        Me.Text = "IIS Information Report"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        'Add columns 
        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Name", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Bindings", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Type", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Path", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Status", -2, HorizontalAlignment.Left)
    End Sub
    ''' <summary>
    ''' Prepares ListView1 with fifteen fixed columns for the file properties report, each sized to
    ''' its header.
    ''' </summary>
    Private Sub DisplayFileProp0()
        Me.Text = "File Properties Report"
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.LabelEdit = False
        'Add columns 
        ListView1.Columns.Add("Device", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Path", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("File", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Product Name", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Product Version", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Company Name", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("File Version", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("File Description", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Original FileName", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Legal CopyRight", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Internal Name", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Debug", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Filesize", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Created", -2, HorizontalAlignment.Left)
        ListView1.Columns.Add("Modified", -2, HorizontalAlignment.Left)
    End Sub
    ''' <summary>
    ''' Reads ReportFile into ListView1 and removes any scheme prefix from the second field before
    ''' the row is built.
    ''' </summary>
    Private Sub ProcessDOmainComputers1()
        AddTaskinfo(MyReportID, "Reading Report File ")
        Try
            Dim lngFileLen As Long
            Using objReader As New System.IO.StreamReader(ReportFile)
            Dim strLine As String
            Dim ncount As Integer
            ncount = 0
            strLine = objReader.ReadLine()


            Do While strLine IsNot Nothing


                Dim sline As String = strLine
                Dim carray() As String = sline.Split(vbTab)
                Try
                    Dim iof As Integer = InStr(carray(1).ToUpper, "//")
                    If iof > 0 Then carray(1) = Mid(carray(1), iof + 2, carray(1).Length)
                Catch ex As Exception

                End Try
                Dim iDevice As New ListViewItem(carray)

                ' The ERROR test runs on the stripped value, so only text after any "//" is
                ' checked.
                If InStr(carray(1).ToUpper, "ERROR") = 1 Then
                    iDevice.ImageIndex = 2
                Else
                    ' Rows without an error marker get image 25.
                    iDevice.ImageIndex = 25
                End If
                ListView1.Items.Add(iDevice)
                strLine = objReader.ReadLine()
            Loop
            objReader.Close()
            End Using

        Catch ex As Exception
            MsgBox(String.Format("The process failed: {0}", ex.ToString))
        End Try
        AddTaskinfo(MyReportID, "Completed")
        Me.Show()
        'calculate and display the computer count 
        ShowCount()
    End Sub
End Class
