' A dialog that gathers one file-compare request: a source device with a path and mask, a
' recursion choice, date and size flags, and a list of remote devices, each with its own path. On
' OK, GetGlobalSelectionsDev checks the input. It then queues each remote row into
' GlobalCollection, and fills TempFileComp and, through GetSearchparms, SearchStuff. The browse
' buttons pass data through shared globals: FileStartDev goes in and FileSelPath comes out. The
' two device pickers send their choices back through AddDev events. Settings are read from the
' registry on Load and written back on Closing, whether the form was closed by OK or Cancel.
Imports Microsoft.Win32
Imports System.IO
Public Class frmFileCompare
    'This is an exact duplicate of Frmfilecopy, but with some changes
    'Controls on this form
    'For Fields, see the fileCopyStruc in the Globals

    Public Event DoCompare(ByVal SourceDev As String, ByVal SourceDir As String, ByVal CompareFiles As String)  'the string being passed is the parms

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The count box can only be edited when limited recursion is chosen, and both radio handlers
    ''' call this so the box follows either change.
    ''' </summary>
    Private Sub checkrbees()
        If rbrecall.Checked = False Then
            tbRecurseCount.Enabled = True
        Else
            tbRecurseCount.Enabled = False
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbreconly.CheckedChanged
        checkrbees()
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbrecall.CheckedChanged
        checkrbees()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' Both Nothing and empty text are refused before the source device is handed to the browse
        ' dialog.
        If tbsource.Text Is Nothing Then
            MsgBox("You must enter a device to browse")
            Exit Sub
        End If
        If tbsource.Text.Length = 0 Then
            MsgBox("You must enter a device to browse")
            Exit Sub
        End If
        FileStartDev = tbsource.Text
        ' Only a leading pair of backslashes is stripped, so "\\PC1" becomes "PC1" while "PC1" is
        ' passed unchanged.
        If InStr(FileStartDev, "\\") = 1 Then FileStartDev = Mid$(FileStartDev, 3, FileStartDev.Length)
        Dim fp As New fileDirSelect
        If fp.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim tx As String = FileSelPath
            ' The search starts at position 3, so a leading "\\" is skipped. For "\\PC1\C$\Data"
            ' it finds the backslash at 6 and gives "C$\Data\*.*", which drops the device name.
            ' With no later backslash, the whole path gets "\*.*" appended.
            Dim p As Integer = InStr(3, FileSelPath, "\")
            If p > 0 Then
                tbsourcedir.Text = Mid$(FileSelPath, p + 1, Len(FileSelPath)) + "\*.*"
            Else
                tbsourcedir.Text = FileSelPath + "\*.*"
            End If
        End If
    End Sub

    Private WithEvents fp As frmSelDevicesForCopy
    ''' <summary>
    ''' Each device chosen in the picker opened by Button1 replaces the source box text rather than
    ''' adding to it.
    ''' </summary>
    Private Sub fp_AddDev(ByVal devname As String) Handles fp.AddDev
        tbsource.Text = devname
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Brows for a machine to take the directory from
        fp = New frmSelDevicesForCopy
        fp.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Returns False after a message on any failed check, and leaves GlobalCollection untouched in
    ''' that case. On success it fills TempFileComp, the queue and SearchStuff, and the caller then
    ''' closes the form with OK.
    ''' </summary>
    Private Function GetGlobalSelectionsDev(ByVal TheRoutine As String) As Boolean
        Dim i As Integer
        Dim tb As Object
        If ListView1.Items.Count = 0 Then
            MsgBox("Please add at least one device to compare files with")
            Return False
        End If
        Dim s As String
        Dim sl() As String
        Dim nindex As Integer
        s = tbsourcedir.Text
        ' The last path segment is the file mask only if it contains "*". For C$\Data\*.txt the
        ' mask is "*.txt", and the path is the first 13 - (5 + 1) = 7 characters, "C$\Data". A mask
        ' alone, such as "*.txt", gives an empty path.
        sl = s.Split("\")
        nindex = sl.GetUpperBound(0)
        If InStr(1, sl(nindex), "*") > 0 Then
            TempFileComp.DeviceMask = sl(nindex)
            TempFileComp.DevicePaths = Mid$(s, 1, Math.Max(0, Len(s) - (Len(sl(nindex)) + 1)))
        Else
            TempFileComp.DevicePaths = s
            TempFileComp.DeviceMask = "*.*"
        End If
        If rbrecall.Checked = True Then
            TempFileComp.recall = True
            TempFileComp.reconly = False
            TempFileComp.reccount = 0
        Else
            TempFileComp.reconly = True
            TempFileComp.recall = False
            ' Val reads only a leading number. "3" and "3x" both give 3, while "abc" or an empty
            ' box gives 0, which is refused.
            TempFileComp.reccount = Val(tbRecurseCount.Text)
            If TempFileComp.reccount = 0 Then
                MsgBox("The recursive count must be at least 1")
                Return False
            End If
        End If
        If ListView1.Items.Count = 0 Then
            MsgBox("You must enter at least one remote device to compare with")
            Return False
        End If
        ' Claimed and filled only once every check has passed, so a refused OK queues nothing.
        GlobalInUse = True          'Semaphore
        For i = 0 To ListView1.Items.Count - 1
            ' Each queued entry is "device<TAB>path", the same row format that bnFav_Click saves.
            tb = ListView1.Items.Item(i).Text + vbTab + ListView1.Items.Item(i).SubItems(1).Text
            GlobalCollection.Enqueue(tb)
        Next
        TempFileComp.PrimarySearchDev = tbsource.Text
        ' GetSearchparms re-reads the same controls, and the count has already passed here, so its
        ' own refusal message cannot appear a second time.
        SearchStuff = GetSearchparms()                  'Get the current search paramteres

        GlobalInUse = False             'Semaphore
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the settings from the controls rather than from TempFileComp, so it also works for
    ''' bnFav_Click before OK. It packs them into a single tab-separated string in
    ''' OtherParameters(0), with QueryType set to DetailedQuery.
    ''' </summary>
    Private Function GetSearchparms() As SearchParameters
        'Get the current search parameters - this is much better than trying to extract them from the listbox ourselves
        Dim i As Integer
        Dim tempprim As String
        Dim temppath As String
        Dim tempmask As String
        Dim TempPR As FileCompStruct
        Dim sps As SearchParameters
        ' Because sps starts as Nothing, a refused count returns it with OtherParameters still
        ' Nothing, which is what bnFav_Click tests.
        sps = Nothing
        Dim coded1 As String = "0"
        Dim coded2 As String = "0"
        TempPR.PrimarySearchDev = tbsource.Text
        Dim s As String
        Dim sl() As String
        Dim nindex As Integer
        s = tbsourcedir.Text
        sl = s.Split("\")
        nindex = sl.GetUpperBound(0)
        If InStr(1, sl(nindex), "*") > 0 Then
            TempPR.DeviceMask = sl(nindex)
            TempPR.DevicePaths = Mid$(s, 1, Math.Max(0, Len(s) - (Len(sl(nindex)) + 1)))
        Else
            TempPR.DevicePaths = s
            TempPR.DeviceMask = "*.*"
        End If
        If rbrecall.Checked = True Then
            TempPR.recall = True
            TempPR.reconly = False
            TempPR.reccount = 0
        Else
            TempPR.reconly = True
            TempPR.recall = False
            TempPR.reccount = Val(tbRecurseCount.Text)
            If TempPR.reccount = 0 Then
                MsgBox("The recursive count must be at least 1")
                Return sps
            End If
        End If
        If ifd.Checked = True Then
            'Make the coded1 variable:
            coded1 = "1"
        End If
        If ifs.Checked = True Then
            'Set the Coded 2 variable
            coded2 = "1"
        End If
        Dim asize As String
        ' The code has two characters, date flag first and size flag second, so "10" means compare
        ' by date only and "00" means neither.
        asize = coded1 + coded2
        sps.QueryType = DetailedQuery
        ReDim sps.OtherParameters(0)
        ' With date only checked and a limit of 2, this gives
        ' "PC1<TAB>C$\Data<TAB>*.txt<TAB>False<TAB>True<TAB>2<TAB>10", because Boolean.ToString
        ' writes True or False.
        sps.OtherParameters(0) = TempPR.PrimarySearchDev + vbTab + TempPR.DevicePaths + vbTab + _
            TempPR.DeviceMask + vbTab + TempPR.recall.ToString + vbTab + TempPR.reconly.ToString + _
            vbTab + TempPR.reccount.ToString + vbTab + asize        'Code in the fixed width file and date
        Return sps
    End Function


    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        'Ok
        If GetGlobalSelectionsDev(DetailedQuery) Then
            DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        DialogResult = DialogResult.Cancel
    End Sub


    ''' <summary>
    ''' Writes every value as a string, with each flag as "1" or "0". Each value has its own Try, so
    ''' one failed write does not stop the others.
    ''' </summary>
    Private Sub SaveRegsettings1()
        Dim devname As String
        Dim path As String
        Dim rbrecurse As String
        Dim rbCount As String
        Dim ifdate As String
        Dim ifprop As String
        Dim ifsize As String

        ' An empty box leaves devname or path as Nothing, and SetValue with Nothing throws
        ' ArgumentNullException. The catch below swallows it, so the earlier registry value is
        ' kept.
        If tbsource.Text <> "" Then devname = tbsource.Text
        If tbsourcedir.Text <> "" Then path = tbsourcedir.Text
        If rbrecall.Checked = True Then
            rbrecurse = "1"
        Else
            rbrecurse = "0"
        End If
        rbCount = tbRecurseCount.Text
        If ifd.Checked = True Then
            ifdate = "1"
        Else
            ifdate = "0"
        End If
        If ifs.Checked = True Then
            ifsize = "1"
        Else
            ifsize = "0"
        End If

        Try
            Dim MyRegkey As Microsoft.Win32.RegistryKey
            ' OpenSubKey returns Nothing when the key is missing. Each SetValue then throws and is
            ' swallowed, and Close throws into the outer Catch, so nothing is saved and no error
            ' is shown.
            MyRegkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppRegParmPath, True)
            Try
                MyRegkey.SetValue("FileCompDev", devname)
            Catch ex As Exception

            End Try
            Try
                MyRegkey.SetValue("FileCompPath", path)
            Catch ex As Exception

            End Try
            Try
                MyRegkey.SetValue("FileCompRecurse", rbrecurse)
            Catch ex As Exception

            End Try
            Try
                MyRegkey.SetValue("FileCompRecurseCount", rbCount)
            Catch ex As Exception

            End Try
            Try
                MyRegkey.SetValue("FileCompDate", ifdate)
            Catch ex As Exception

            End Try
            Try
                MyRegkey.SetValue("FileCompProp", ifprop)        'NOT USED
            Catch ex As Exception

            End Try
            Try
                MyRegkey.SetValue("FileCompSize", ifsize)
            Catch ex As Exception

            End Try
            MyRegkey.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies each stored value in its own Try. A value that is missing or bad leaves that control
    ''' with its designer value and does not stop the rest.
    ''' </summary>
    Private Sub GetRegsettings1()
        Dim devname As String
        Dim path As String
        Dim rbrecurse As String
        Dim rbCount As String
        Dim ifdate As String
        Dim ifprop As String
        Dim ifsize As String
        devname = GetRegSettings("FileCompDev")
        path = GetRegSettings("FileCompPath")
        rbrecurse = GetRegSettings("FileCompRecurse")
        rbCount = GetRegSettings("FileCompRecurseCount")
        ifdate = GetRegSettings("FileCompDate")
        ifprop = GetRegSettings("FileCompProp")          'NOT USED
        ifsize = GetRegSettings("FileCompSize")

        Try
            ' If GetRegSettings gives Nothing, .Length throws and the catch leaves the box
            ' unchanged.
            If devname.Length > 0 Then tbsource.Text = devname
        Catch ex As Exception

        End Try
        Try
            If path.Length > 0 Then tbsourcedir.Text = path
        Catch ex As Exception

        End Try
        Try
            ' Recall-all is set first as the default, and only a stored 1 keeps it. Any other
            ' value, including an empty one, selects rbreconly, and the radio change runs
            ' checkrbees.
            rbrecall.Checked = True
            If Val(rbrecurse) = 1 Then
                rbrecall.Checked = True
            Else
                rbreconly.Checked = True
            End If
        Catch ex As Exception

        End Try
        Try
            If rbCount.Length > 0 Then tbRecurseCount.Text = rbCount
        Catch ex As Exception

        End Try
        Try
            ' Any positive number ticks the box, and empty or non-numeric text clears it.
            ifd.Checked = (Val(ifdate) > 0)
        Catch ex As Exception

        End Try
        Try
            ifs.Checked = (Val(ifsize) > 0)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmFileCompare_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load and Closing are paired, so whatever the user last left in the controls comes back
        ' the next time the form opens.
        GetRegsettings1()
    End Sub

    Private Sub frmFileCompare_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        SaveRegsettings1()
    End Sub
    ''' <summary>
    ''' Compares the device column only and ignores case, so "pc1" counts as a duplicate of "PC1"
    ''' even when the paths differ.
    ''' </summary>
    Private Function IsRDevDupe(ByVal s As String) As Boolean
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items.Item(i).Text.ToUpper = s.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    Private WithEvents fp2 As frmseldevicesforCompare
    ''' <summary>
    ''' A new row takes the current source path as its starting path. A duplicate device is dropped
    ''' without a message.
    ''' </summary>
    Private Sub fp2_AddDev(ByVal devname As String) Handles fp2.AddDev
        If IsRDevDupe(devname) = False Then
            Dim lvitem As ListViewItem
            Dim sa(1) As String
            sa(0) = devname
            sa(1) = tbsourcedir.Text
            lvitem = New ListViewItem(sa)
            ListView1.Items.Add(lvitem)
        End If
    End Sub

    Private Sub bnadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click
        fp2 = New frmseldevicesforCompare
        fp2.ShowDialog(Me)
        ' The dialog is modal, so the buttons are refreshed only after every device it sent has
        ' been added.
        Updatebuttons()
    End Sub

    Private Sub BnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnEdit.Click
        'edit the selected devices
        Dim i As Integer
        Dim k As Integer
        Dim s As String
        Dim check As String
        Dim asx() As String
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        ' InputBox returns an empty string on Cancel, and the length check treats that the same as
        ' an empty entry.
        s = InputBox("Enter the new path for the selected entries", "Change Path")
        If s Is Nothing Then Exit Sub
        If s.Length = 0 Then Exit Sub
        ReDim asx(ListView1.SelectedItems.Count - 1)
        k = asx.Length - 1
        ' Every selected row gets the same new path, and its device name is kept.
        For Each i In ListView1.SelectedIndices
            ListView1.Items(i).SubItems(1).Text = s
        Next
    End Sub

    Private Sub Bnremove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnRemove.Click
        'remove the selected devices
        Dim i As Integer
        Dim k As Integer
        Dim ax() As String
        Dim nindex As Integer
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        ReDim ax(ListView1.SelectedItems.Count - 1)         'Put indices in this array
        k = ax.Length - 1
        ' For selected rows 1, 3 and 4, ax becomes "4","3","1". Removing row 4 first keeps 3 and 1
        ' pointing at the same items, whereas removing 1 first would shift the others down. This
        ' relies on SelectedIndices coming in ascending order.
        For Each i In ListView1.SelectedIndices             'Put the selected indices into the array backwards
            ax(k) = CStr(i)
            k -= 1
        Next
        For nindex = 0 To ax.Length - 1
            i = CInt(ax(nindex))        'Now remove from last to first, so the list keeps hop
            ListView1.Items.RemoveAt(i)
        Next
        Updatebuttons()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Enables Remove and Edit from the row count, not the selection. Their handlers therefore
    ''' check the selection themselves and exit when nothing is selected.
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
    ''' Saves the current search settings and device rows as a favourite. The name and folder come
    ''' from LANBmain.SaveFaveName after frmAddFavs returns OK.
    ''' </summary>
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        Dim lbf As New LBFavs
        Dim sps As SearchParameters
        sps = GetSearchparms()
        ' No parameters come back when GetSearchparms has refused the recursion count.
        If sps.OtherParameters Is Nothing Then Exit Sub
        If ListView1.Items.Count = 0 Then Exit Sub
        'Save the list of selected devices in an array:
        Dim ax() As String
        'Prompt for the name to save the list as
        'See if they picked a file location
        Dim i As Integer
        Dim frm As New frmAddFavs
        frm.DefaultContainer = DetailedQuery                'Get the default container
        If frm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim s As String
        s = LANBmain.SaveFaveName
        If s Is Nothing Then Exit Sub
        If s.Length = 0 Then Exit Sub
        Dim asv() As String
        Dim sp() As String
        Dim nin As Integer
        Dim rootroute As String = String.Empty
        sp = s.Split("\")
        ' The chosen path must contain "\Favorites" in any case, or nothing is saved.
        nin = InStr(s.ToUpper, "\FAVORITES")
        If nin = 0 Then
            MsgBox("Error saving favorites.  Invalid path!")
            Exit Sub
        End If
        rootroute = s
        ' Skipping 11 characters passes "\FAVORITES" and the backslash after it. For
        ' "C:\App\Favorites\Net\Cmp1", nin is 7, rootroute becomes "Net\Cmp1", and the folder
        ' trims to "Net" with the name "Cmp1".
        rootroute = Mid(rootroute, nin + 11, rootroute.Length)
        ' A name straight under Favorites, with no folder between, is saved in Favorites itself.
        If rootroute.ToUpper <> sp(sp.Length - 1).ToUpper Then
            rootroute = Mid(rootroute, 1, rootroute.Length - (sp(sp.Length - 1).Length + 1))
        Else
            rootroute = DefDir & "Favorites"
        End If
        s = sp(sp.Length - 1)
        ' Rows are stored as "device<TAB>path", matching the queue built by
        ' GetGlobalSelectionsDev.
        ReDim ax(ListView1.Items.Count - 1)             'Put items in this array
        For i = 0 To ListView1.Items.Count - 1
            ax(i) = ListView1.Items.Item(i).Text + vbTab + ListView1.Items(i).SubItems(1).Text
        Next

        ' The settings go in twice, as the whole structure and as its packed OtherParameters
        ' string, along with the bare favourite name and its folder.
        If lbf.SaveFavorites(DetailedQuery, ax, sps, s, sps.OtherParameters, rootroute) = False Then
            MsgBox("Save Favorites Failed")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Browses a path for the first selected remote row only. Any other selected rows keep their
    ''' paths.
    ''' </summary>
    Private Sub Bnbrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnrbrowse.Click
        'browse for a file/directory
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim i As Integer
        i = ListView1.SelectedItems.Item(0).Index                           'Get index of selected file
        FileStartDev = ListView1.Items.Item(i).Text
        ' The device comes from the row's name column and loses a leading "\\" exactly as the
        ' source browse does.
        If InStr(FileStartDev, "\\") = 1 Then FileStartDev = Mid(FileStartDev, 3, FileStartDev.Length)
        Dim fp As New fileDirSelect
        If fp.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim tx As String = FileSelPath
            ' Same trimming as the source browse: the text after the first backslash from position
            ' 3 onward, with "\*.*" appended.
            Dim p As Integer = InStr(3, FileSelPath, "\")
            If p > 0 Then
                ListView1.Items.Item(i).SubItems(1).Text = Mid$(FileSelPath, p + 1, Len(FileSelPath)) + "\*.*"
            Else
                ListView1.Items.Item(i).SubItems(1).Text = FileSelPath + "\*.*"
            End If
        End If

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        'HELP
        Select Case DetailedQuery.ToUpper
            Case "FILE COMPARE" : Help.ShowHelp(Me, Helpfile, "Compdir.htm")
            Case Else : Help.ShowHelp(Me, Helpfile, "lbfeatures.htm")
        End Select
    End Sub

End Class
