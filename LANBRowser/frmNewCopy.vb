' Builds a file-copy job: source files and folders collect in lvfilestocopy, target devices are
' moved from ListBox1 into lbremotedevs, and UpdateStuff crosses the two lists into the six-column
' job grid ListView1. The grid columns are source, device, destination path, a Yes/No flag, a
' create-directory flag and a file to execute after copying; the context menu edits them for the
' selected rows. SaveIt writes the grid as tab-separated "FILE=" lines, Button5 reads that format
' back, and Button8 saves to a temp file and raises StartCopy with its path. The Changed flag and
' shared globals such as CancelAddFiles and SaveFaveName carry state between the handlers and the
' helper dialogs.
Option Explicit On

Imports LANBRowser.GLobals
Imports System.ComponentModel


Public Class frmNewCopy

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Changed is set when files or devices are added or devices moved, and CheckUpdate reads it to
    ''' enable bnUpdate.
    ''' </summary>
    Private fileCancel As Boolean = False
    ''' <summary>
    ''' Comparer attached to ListView1 in the Load handler; ColumnClick changes its column and order
    ''' before each sort.
    ''' </summary>
    Dim lvs As ListViewColumnSorter
    Dim Changed As Boolean = False
#Region "Add files"
    ''' <summary>
    ''' Carries the path of the settings file written by SaveIt, so the handler reads the job in the
    ''' same "FILE=" format that Button5 loads.
    ''' </summary>
    Public Event StartCopy(ByVal Fname As String)
    Private WithEvents fs As frmSelfiles
    Private WithEvents fp As frmSelDevicesForCopy
    Private WithEvents fsd As fileaddsubdirs
    ''' <summary>
    ''' Called for each file found during a folder search; case-insensitive duplicates are skipped,
    ''' so adding overlapping folders lists each file once.
    ''' </summary>
    Private Sub fsd_addfile(ByVal filename As String) Handles fsd.Addfile
        If FileDupe(filename) = False Then
            lvfilestocopy.Items.Add(filename)
            Changed = True
        End If
    End Sub
    ''' <summary>
    ''' Folder paths are stored with a trailing backslash because UpdateStuff and the
    ''' create-directory menu items use that ending to tell folders from files. Example: "C:\Data"
    ''' is listed as "C:\Data\" and the search then continues inside it. Setting CancelAddFiles
    ''' stops further nesting.
    ''' </summary>
    Private Sub fsd_searchsubdir(ByVal thepath As String) Handles fsd.SearchSubDir
        If CancelAddFiles = True Then Exit Sub
        Dim p As String = thepath
        If Mid(p, p.Length, 1) <> "\" Then p = p & "\"
        lvfilestocopy.Items.Add(p)
        fsd.SearchDrive(thepath)
    End Sub
    ''' <summary>
    ''' A new searcher is created for each folder; assigning it to the WithEvents field hooks its
    ''' Addfile and SearchSubDir events to the handlers above. The grid is rebuilt afterwards even
    ''' if the search was cancelled.
    ''' </summary>
    Private Sub fs_AddDirs(ByVal ThePath As String) Handles fs.AddDirs
        Dim spath As String = ThePath
        fsd = New fileaddsubdirs()
        If CancelAddFiles = False Then fsd.SearchDrive(ThePath)
        UpdateStuff()
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from scratch as every device paired with every listed path, so 2 devices
    ''' and 3 paths give 6 rows, ordered by device. Any manual edits to existing rows are lost.
    ''' </summary>
    Private Sub UpdateStuff()
        ListView1.Items.Clear()
        Dim i, x As Integer
        Dim dev, s As String
        Dim litem As ListViewItem
        Dim h As String
        Dim temp() As String
        Dim xc As String
        Dim insdir As String

        For i = 0 To lbremotedevs.Items.Count - 1
            dev = lbremotedevs.Items(i)
            For x = 0 To lvfilestocopy.Items.Count - 1
                xc = lvfilestocopy.Items(x).Text
                s = xc
                ' Example: "C:\Tools\" ends in a backslash, so its row gets "-" in column 3 and
                ' "Yes" in column 4; "C:\a.txt" gets "Yes" and "-".
                If Mid(xc, xc.Length, 1) = "\" Then
                    insdir = "Yes"
                    h = "-"
                Else
                    insdir = "-"
                    h = "Yes"
                End If

                ' The destination column starts as a copy of the source path, and the last column,
                ' the file to execute, starts empty.
                temp = New String() {xc, dev, xc, h, insdir, ""}
                litem = New ListViewItem(temp)

                ListView1.Items.Add(litem)
            Next
        Next

    End Sub
    ''' <summary>
    ''' Linear, case-insensitive search of the file list; its cost grows with the number of listed
    ''' paths.
    ''' </summary>
    Private Function FileDupe(ByVal Thepath As String) As Boolean
        Dim i As Integer
        For i = 0 To lvfilestocopy.Items.Count - 1
            If UCase(lvfilestocopy.Items(i).Text) = Thepath.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    Private Sub fs_update() Handles fs.UpdateFiles
        UpdateStuff()
    End Sub
    Private Sub fs_AddFiles(ByVal Thepath As String) Handles fs.AddFiles
        If FileDupe(Thepath) = False Then lvfilestocopy.Items.Add(Thepath)
    End Sub
#End Region
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fp = New frmSelDevicesForCopy()
        fp.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Puts one "source&lt;TAB&gt;device" string per grid row into the shared GlobalCollection
    ''' queue and stores the search parameters in SearchStuff. Returns False before queuing anything
    ''' when either the device list or the file list is empty.
    ''' </summary>
    Private Function GetGlobalSelectionsDev(ByVal TheRoutine As String) As Boolean
        GlobalInUse = True
        If lbremotedevs.Items.Count = 0 Then
            MsgBox("No devices to copy files to have been selected")
            Return False
        End If
        If lvfilestocopy.Items.Count = 0 Then
            MsgBox("No files have been selected to copy")
            Return False
        End If
        Dim i As Integer
        Dim f As Object
        For i = 0 To ListView1.Items.Count - 1
            f = (ListView1.Items(i).Text + ControlChars.Tab + ListView1.Items(i).SubItems(1).Text)
            GlobalCollection.Enqueue(f)
        Next
        SearchStuff = GetSearchparms()
        GlobalInUse = False
        Return True
    End Function
    ''' <summary>
    ''' Returns s as declared, without assigning any of its fields.
    ''' </summary>
    Private Function GetSearchparms() As GLobals.SearchParameters
        Dim s As SearchParameters

        Return s
    End Function
    ''' <summary>
    ''' Both lists must be non-empty before the job file is written. As a modal dialog the form
    ''' closes through DialogResult; otherwise it closes itself.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim i As Integer

        If lvfilestocopy.Items.Count = 0 Then
            MsgBox("Please select file to copy")
            Exit Sub
        End If
        If lbremotedevs.Items.Count = 0 Then
            MsgBox("Please select remote devices to copy to")
            Exit Sub
        End If
        Dim temp As String = GetTempFileName()
        SaveIt(temp)
        RaiseEvent StartCopy(temp)
        If Modal = False Then
            Me.Close()
        Else
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub GetRegsettings1()
    End Sub

    ''' <summary>
    ''' Offers every machine listed in the main window except this one, compared without regard to
    ''' case, as a copy target.
    ''' </summary>
    Private Sub frmFileCompare_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        lvs = New ListViewColumnSorter()
        Me.ListView1.ListViewItemSorter = lvs
        For i = 0 To MainForm.ListView1.Items.Count - 1
            If MainForm.ListView1.Items(i).Text.ToUpper <> MyMachineName.ToUpper Then
                ListBox1.Items.Add(MainForm.ListView1.Items(i).Text)
            End If
        Next
    End Sub



    Private Sub frmFileCompare_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub
    ''' <summary>
    ''' Checks only the first grid column, ignoring case.
    ''' </summary>
    Private Function IsRDevDupe(ByVal s As String) As Boolean
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).Text.ToUpper = s.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    Private WithEvents fp2 As frmseldevicesforCompare
    Private Sub fp2_AddDev(ByVal devname As String) Handles fp2.AddDev
        If Not IsRDevDupe(devname) Then
            Dim litem As ListViewItem
            Dim temp() As String
            temp = New String() {devname}
            litem = New ListViewItem(temp)
            ListView1.Items.Add(litem)
        End If
    End Sub
    Private Sub bnadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fp2 = New frmseldevicesforCompare()
        fp2.ShowDialog(Me)
        Updatebuttons()
    End Sub
    Private WithEvents chgstr As frmReplaceString
    ''' <summary>
    ''' Applies to selected rows only, matching without regard to case. Example: "c:\old\a.txt" with
    ''' "OLD" replaced by "new" becomes "C:\new\A.TXT", because the replacement runs on the
    ''' upper-cased path and only the new text keeps its own case.
    ''' </summary>
    Private Sub chgstr_changestring(ByVal string1 As String, ByVal string2 As String) Handles chgstr.ReplaceStr
        Dim s1 As String
        Dim x As Integer
        Dim ua As String
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            s1 = ListView1.Items.Item(i).SubItems(2).Text
            ua = String.Empty
            x = InStr(s1.ToUpper, string1.ToUpper)
            If x > 0 Then
                ua = s1.ToUpper.Replace(string1.ToUpper, string2)
                ListView1.Items.Item(i).SubItems(2).Text = ua
            End If
        Next
    End Sub
    ''' <summary>
    ''' The replacement itself happens in chgstr_changestring, raised by the dialog while it is
    ''' shown; the field is cleared afterwards so the event is no longer hooked.
    ''' </summary>
    Private Sub SetNewPath()
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        chgstr = New frmReplaceString()
        If chgstr.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
        End If
        chgstr = Nothing

    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nchangepath.Click
        SetNewPath()
    End Sub
    ''' <summary>
    ''' Writes the typed text into column 1 of every selected row; a cancelled or empty input leaves
    ''' the rows unchanged.
    ''' </summary>
    Private Sub EditDirectory()
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        Dim s(ListView1.SelectedItems.Count - 1) As String
        Dim x As Integer = s.Length - 1
        Dim i As Integer
        Dim np As String
        np = InputBox("Enter the new path for the selected entries", "Change Path")
        If np Is Nothing Then Exit Sub
        If np.Length = 0 Then Exit Sub
        For Each i In ListView1.SelectedIndices
            ListView1.Items(i).SubItems(1).Text = np
        Next

    End Sub

    Private Sub BnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnEdit.Click
        SetNewPath()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Selected indices are enumerated in ascending order and stored back to front, so removal
    ''' starts at the highest index and earlier removals do not shift later ones. Example: selection
    ''' 1, 3, 4 gives s = {"4","3","1"}.
    ''' </summary>
    Private Sub Removeit()
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim s(ListView1.SelectedItems.Count - 1) As String
        Dim x As Integer = s.Length - 1


        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            s(x) = i.ToString()
            x -= 1
        Next
        For i = 0 To s.Length - 1
            ListView1.Items.RemoveAt(CInt(s(i)))
        Next
        Updatebuttons()
    End Sub

    Private Sub Bnremove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnRemove.Click
        Removeit()
        CheckTab3Buttons()
    End Sub



    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Remove and Edit are enabled only while the grid has rows.
    ''' </summary>
    Private Sub Updatebuttons()
        If ListView1.Items.Count = 0 Then
            bnRemove.Enabled = False
            bnEdit.Enabled = False
        Else
            bnRemove.Enabled = True
            bnEdit.Enabled = True
        End If
    End Sub


    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        Updatebuttons()
    End Sub

    ''' <summary>
    ''' Saves the whole grid as a favorite under the name chosen in frmAddFavs, which comes back
    ''' through the shared SaveFaveName. The chosen path must contain "\Favorites".
    ''' </summary>
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        Try
            Dim lbf As New LBFavs()
            Dim sp As GLobals.SearchParameters = GetSearchparms()
            If ListView1.Items.Count = 0 Then Exit Sub
            Dim ffave As New frmAddFavs
            ffave.DefaultContainer = DetailedQuery

            If ffave.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

            Dim s As String = SaveFaveName
            If s Is Nothing Then Exit Sub
            If s.Length = 0 Then Exit Sub
            Dim dir As String = String.Empty
            Dim temp() As String = s.Split("\")
            Dim xc As Integer
            ' Example: "C:\App\Favorites\Sub\MyFav" finds "\FAVORITES" at 7, so text from position
            ' 18 is "Sub\MyFav"; removing the last part and its backslash leaves dir "Sub" and
            ' name "MyFav". For "C:\App\Favorites\MyFav" the remainder equals the name, so dir
            ' falls back to DefDir plus "Favorites".
            xc = InStr(s.ToUpper, "\FAVORITES")
            If xc = 0 Then
                MsgBox("Error saving favorites.  Invalid path!")
                Exit Sub
            End If
            dir = s
            dir = Mid(dir, xc + 11, dir.Length)
            If dir.ToUpper <> temp(temp.Length - 1).ToUpper Then
                dir = Mid(dir, 1, dir.Length - (temp(temp.Length - 1).Length + 1))

            Else
                dir = DefDir + "Favorites"
            End If
            s = temp(temp.Length - 1)
            ' save favorites
            Dim i As Integer


            ' Each row is joined into six tab-separated columns, the same order SaveIt writes but
            ' without the "FILE=" prefix or trailing tab.
            Dim ss(ListView1.Items.Count - 1) As String
            Dim temp2(5) As String
            For i = 0 To ListView1.Items.Count - 1
                temp2(0) = ListView1.Items(i).Text
                temp2(1) = ListView1.Items(i).SubItems(1).Text
                temp2(2) = ListView1.Items(i).SubItems(2).Text
                temp2(3) = ListView1.Items(i).SubItems(3).Text
                temp2(4) = ListView1.Items(i).SubItems(4).Text
                temp2(5) = ListView1.Items(i).SubItems(5).Text

                Dim tt As String = _
                temp2(0) & vbTab & temp2(1) & vbTab & temp2(2) & vbTab & _
                temp2(3) & vbTab & temp2(4) & vbTab & temp2(5)
                ss(i) = tt
            Next

            If lbf.SaveFavorites(DetailedQuery, ss, sp, s, sp.OtherParameters, dir) = False Then
                MsgBox("Save Favorites Failed")
            End If
            ss = Nothing
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the device column of the first selected row as the starting device for the folder
    ''' dialog; a leading "\\" is stripped, so "\\PC1" becomes "PC1".
    ''' </summary>
    Private Sub Bnbrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnrbrowse.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim s As Integer
        s = ListView1.SelectedItems(0).Index

        Try

            FileStartDev = ListView1.Items(s).SubItems(1).Text
            If InStr(FileStartDev, "\\") = 1 Then FileStartDev = Mid(FileStartDev, 3, FileStartDev.Length)
            Dim fd As New fileDirSelect()
            Dim d As DialogResult = fd.ShowDialog

            If d = Windows.Forms.DialogResult.OK Then
                Dim i As Integer
                Dim s6 As String = FileSelPath
                i = InStr(3, FileSelPath, "\")
                If i > 0 Then

                Else

                End If

            End If
        Catch ex As Exception
            MsgBox("An unexpected error occurred." + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Both cancel flags are reset so a search stopped earlier does not end the new one at once.
    ''' </summary>
    Private Sub bn_add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bn_add.Click
        CancelAddFiles = False
        CloseCancelAddFiles = False
        fs = New frmSelfiles()
        fs.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Moves the selected machines into the target list, highest index first so RemoveAt does not
    ''' shift the indices still waiting, then rebuilds the grid.
    ''' </summary>
    Private Sub AddDevs()
        If ListBox1.SelectedItems.Count = 0 Then Exit Sub
        Dim x(ListBox1.SelectedIndices.Count - 1) As Integer
        Dim i As Integer
        Dim loopval As Integer = x.Length - 1
        For Each i In ListBox1.SelectedIndices
            x(loopval) = i
            loopval -= 1
        Next
        For i = 0 To x.Length - 1
            Changed = True
            lbremotedevs.Items.Add(ListBox1.Items(x(i)))
            ListBox1.Items.RemoveAt(x(i))

        Next
        UpdateStuff()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        AddDevs()
    End Sub
    ''' <summary>
    ''' Moves targets back to the available list in the same high-to-low order. The grid is not
    ''' rebuilt here; Changed lets bnUpdate do that when the third tab is opened.
    ''' </summary>
    Private Sub removedevs()
        If lbremotedevs.SelectedItems.Count = 0 Then Exit Sub
        Dim x(lbremotedevs.SelectedIndices.Count - 1) As Integer
        Dim i As Integer
        Dim loopval As Integer = x.Length - 1
        For Each i In lbremotedevs.SelectedIndices
            x(loopval) = i
            loopval -= 1
        Next
        For i = 0 To x.Length - 1
            Changed = True
            ListBox1.Items.Add(lbremotedevs.Items(x(i)))
            lbremotedevs.Items.RemoveAt(x(i))

        Next
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        removedevs()
    End Sub
    ''' <summary>
    ''' bnUpdate is enabled only after a file or device change since the form opened.
    ''' </summary>
    Private Sub CheckUpdate()
        If Changed = True Then
            bnUpdate.Enabled = True
        Else
            bnUpdate.Enabled = False
        End If
    End Sub
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 2 Then
            CheckUpdate()
        End If
    End Sub

    Private Sub bnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnUpdate.Click
        UpdateStuff()
        CheckTab3Buttons()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Suggests the row's existing execute entry, or else its destination path with an admin share
    ''' turned into a drive: "C$\Tools\x.exe" becomes "C:\Tools\x.exe". A cancelled InputBox returns
    ''' an empty string, which leaves all rows unchanged.
    ''' </summary>
    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nsettoexe.Click
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        Dim fileName As String = ListView1.SelectedItems(0).SubItems(5).Text

        If fileName Is Nothing Then fileName = ""
        If fileName.Length = 0 Then
            fileName = ListView1.SelectedItems(0).SubItems(2).Text
            If Mid(fileName, 2, 1) = "$" Then
                fileName = Mid(fileName, 1, 1) & ":" & Mid(fileName, 3, fileName.Length)
            End If
        End If
        Dim i As Integer
        Dim fname As String = InputBox("Enter the remote file to execute after this file is copied", "Execute file", fileName)

        If fname.Length = 0 Then Exit Sub

        For Each i In ListView1.SelectedIndices
            ListView1.Items(i).SubItems(5).Text = fname
        Next

    End Sub

    ''' <summary>
    ''' Sets column 3 to "Yes" on each selected row; the next handler sets it to "No".
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            ListView1.Items(i).SubItems(3).Text = ("Yes")
        Next

    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            ListView1.Items(i).SubItems(3).Text = ("No")
        Next
    End Sub



    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nremove.Click
        Removeit()
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Determine whether the column is the same as the last column clicked.
        If e.Column = lvs.SortColumn Then
            ' Reverse the current sort direction for this column.
            If lvs.Order = SortOrder.Ascending Then
                lvs.Order = SortOrder.Descending
            Else
                lvs.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvs.SortColumn = e.Column
            lvs.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        Me.ListView1.Sort()

    End Sub



    ''' <summary>
    ''' Saves the current grid in the same format used to start a copy, so the file can be loaded
    ''' again with Button5.
    ''' </summary>
    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim SaveFileDialog1 As New SaveFileDialog
        SaveFileDialog1.DefaultExt = "TXT"
        SaveFileDialog1.Title = "Save copy settings"
        If SaveFileDialog1.ShowDialog(Me) = DialogResult.OK Then
            SaveIt(SaveFileDialog1.FileName)
        End If
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Replaces both lists and the grid with the file's contents. Each non-empty line must begin
    ''' with "FILE=" in any case; the rest is split on tabs into one row. The first line without
    ''' that prefix stops loading and keeps the rows already read.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim openFileDialog1 As New OpenFileDialog()
        openFileDialog1.Filter = "Text file(*.txt)|*.txt|All files(*.*)|*.*"
        openFileDialog1.Title = "Load saved setting"
        If openFileDialog1.ShowDialog(Me) = DialogResult.OK Then
            Try
                Me.Cursor = Cursors.WaitCursor
                Dim sr As New System.IO.StreamReader(openFileDialog1.FileName)
                Dim s As String = sr.ReadLine()
                lbremotedevs.Items.Clear()
                lvfilestocopy.Items.Clear()
                ListView1.Items.Clear()
                While Not s Is Nothing
                    Try
                        If ListView1.Items.Count > 119 Then
                            Dim x As Integer = 1
                        End If

                        If s.Length > 0 Then
                            If InStr(s.ToUpper, "FILE=") = 1 Then
                                s = Mid(s, 6, s.Length)
                                ' The trailing tab written by SaveIt makes the split yield one
                                ' extra empty element, which becomes an extra empty subitem.
                                Dim temp() As String = s.Split(ControlChars.Tab)
                                Dim a As ListViewItem = New ListViewItem(temp)
                                ListView1.Items.Add(a)

                            Else
                                MsgBox("The file is invalid.")
                                sr.Close()
                                Exit While
                            End If
                        End If
                    Catch ex As Exception
                        Dim x As Integer = 0
                    End Try

                    s = sr.ReadLine()
                End While

                sr.Close()
                Dim i As Integer
                Dim dev, fname As String
                ' The file and device lists are rebuilt from columns 0 and 1 of the loaded rows,
                ' skipping duplicates without regard to case.
                For i = 0 To ListView1.Items.Count - 1
                    dev = ListView1.Items(i).SubItems(1).Text
                    fname = ListView1.Items(i).Text
                    If FileDupe(fname) = False Then
                        lvfilestocopy.Items.Add(fname)
                    End If
                    If IsDupe(dev) = False Then
                        lbremotedevs.Items.Add(dev)
                    End If
                    Application.DoEvents()
                Next
                Me.Cursor = Cursors.Default

            Catch ex As Exception
                ListView1.EndUpdate()
                MsgBox("Error during save. " & ex.Message)
            End Try
        End If
        Me.Cursor = Cursors.Default
        CheckTab3Buttons()
    End Sub
    ''' <summary>
    ''' Case-insensitive search of the target device list, used while rebuilding it from a loaded
    ''' file.
    ''' </summary>
    Private Function IsDupe(ByVal d As String) As Boolean
        Dim i As Integer
        For i = 0 To lbremotedevs.Items.Count - 1
            If UCase(lbremotedevs.Items(i)) = d.ToUpper Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Each row becomes one line "FILE=" followed by six tab-separated columns and a final tab,
    ''' e.g.
    ''' "FILE=C:\a.txt&lt;TAB&gt;PC1&lt;TAB&gt;C:\a.txt&lt;TAB&gt;Yes&lt;TAB&gt;-&lt;TAB&gt;&lt;TAB&gt;".
    ''' Write errors are reported in a message box and the writer is closed in Finally.
    ''' </summary>
    Private Sub SaveIt(ByVal f As String)
        Dim i As Integer
        Dim sw As System.IO.StreamWriter = Nothing

        Try
            Me.Cursor = Cursors.WaitCursor
            sw = New System.IO.StreamWriter(f)
            Dim s As String

            For i = 0 To ListView1.Items.Count - 1
                Dim temp() As String = _
                {ListView1.Items(i).Text, _
                ControlChars.Tab & ListView1.Items(i).SubItems(1).Text, _
                ControlChars.Tab & ListView1.Items(i).SubItems(2).Text, _
                ControlChars.Tab & ListView1.Items(i).SubItems(3).Text, _
                ControlChars.Tab & ListView1.Items(i).SubItems(4).Text, _
                ControlChars.Tab & ListView1.Items(i).SubItems(5).Text, _
                ControlChars.Tab}

                s = String.Concat(temp)
                sw.WriteLine("FILE=" & s)
            Next
            sw.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MsgBox("Error duing save. " & ex.Message)
        Finally
            If sw IsNot Nothing Then sw.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Removes the selected source paths, highest index first; the grid keeps its rows until it is
    ''' rebuilt.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If lvfilestocopy.SelectedItems.Count = 0 Then Exit Sub

        Dim x(lvfilestocopy.SelectedItems.Count - 1) As Integer
        Dim loop1 As Integer = lvfilestocopy.SelectedItems.Count - 1
        Dim i As Integer

        For Each i In lvfilestocopy.SelectedIndices
            x(loop1) = i
            loop1 -= 1
        Next
        For i = 0 To x.Length - 1
            lvfilestocopy.Items.RemoveAt(x(i))
        Next


    End Sub

    ''' <summary>
    ''' Only rows whose destination ends with a backslash, that is folders, get their
    ''' create-directory column set; file rows are left unchanged.
    ''' </summary>
    Private Sub credirectoryyes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles credirectoryyes.Click
        Dim i As Integer
        Dim kk As String
        Try

            If ListView1.SelectedItems.Count = 0 Then Exit Sub
            For Each i In ListView1.SelectedIndices
                kk = ListView1.Items(i).SubItems(2).Text
                If Mid(kk, kk.Length, 1) = "\" Then
                    ListView1.Items(i).SubItems(4).Text = "Yes"
                End If
            Next
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same folder-only rule as above, setting the create-directory column to "No".
    ''' </summary>
    Private Sub credirectoryno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles credirectoryno.Click
        Dim i As Integer
        Dim kk As String
        Try
            If ListView1.SelectedItems.Count = 0 Then Exit Sub

            For Each i In ListView1.SelectedIndices
                kk = ListView1.Items(i).SubItems(2).Text
                If Mid(kk, kk.Length, 1) = "\" Then

                    ListView1.Items(i).SubItems(4).Text = "No"
                End If
            Next
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        AddDevs()

    End Sub

    Private Sub lbremotedevs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbremotedevs.SelectedIndexChanged

    End Sub

    Private Sub lbremotedevs_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbremotedevs.DoubleClick
        removedevs()
    End Sub

    ''' <summary>
    ''' The help topic depends on the shared DetailedQuery text; only "COPY FILES", in any case,
    ''' opens the copy-files page.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim x As String = DetailedQuery.ToUpper
        If x = "COPY FILES" Then
            Help.ShowHelp(Me, Helpfile, "copyfiles.htm")
        Else
            Help.ShowHelp(Me, Helpfile, "lbfeatures.htm")
        End If
    End Sub


    ''' <summary>
    ''' True when any selected row's destination ends in .EXE, .CMD or .BAT in any case; the popup
    ''' uses this to enable the execute-file item.
    ''' </summary>
    Private Function SeeifExe() As Boolean
        Dim k As Boolean = False
        If ListView1.Items.Count = 0 Then Return False
        If ListView1.SelectedItems.Count = 0 Then Return False
        Dim i As Integer
        Dim s As String

        For Each i In ListView1.SelectedIndices


            s = ListView1.Items(i).SubItems(2).Text.ToUpper
            If s.EndsWith(".EXE") Or s.EndsWith(".CMD") Or s.EndsWith(".BAT") Then
                Return True
            End If
        Next
        Return False

    End Function
    ''' <summary>
    ''' The empty branch does not touch bnUpdate, so it keeps its previous state there.
    ''' </summary>
    Private Sub CheckTab3Buttons()
        If ListView1.Items.Count = 0 Then
            bnRemove.Enabled = False
            bnEdit.Enabled = False
            bnrbrowse.Enabled = False
            Button8.Enabled = False
            Button2.Enabled = False
        Else
            bnRemove.Enabled = True
            bnEdit.Enabled = True
            bnrbrowse.Enabled = True
            Button8.Enabled = True
            Button2.Enabled = True
            bnUpdate.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Items that act on rows are disabled when the grid is empty, and the execute item is enabled
    ''' only when SeeifExe finds a runnable file among the selection.
    ''' </summary>
    Private Sub rdandd_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdandd.Popup
        If SeeifExe() = False Then
            nsettoexe.Enabled = False
        Else
            nsettoexe.Enabled = True
        End If
        If ListView1.Items.Count = 0 Then
            nremove.Enabled = False
            MenuItem1.Enabled = False ' replaces
            MenuItem4.Enabled = False 'create directory
            nchangepath.Enabled = False
        Else
            nremove.Enabled = True
            MenuItem1.Enabled = True ' replaces
            MenuItem4.Enabled = True 'create directory
            nchangepath.Enabled = True
        End If
    End Sub

    Private Sub TabPage3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage3.Click
    End Sub

    ''' <summary>
    ''' Index 2 is the third tab, which holds the job grid and its buttons.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        If TabControl1.SelectedIndex = 2 Then
            CheckTab3Buttons()
        End If
    End Sub

End Class
