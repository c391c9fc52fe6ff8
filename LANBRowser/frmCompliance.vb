' Edits a compliance query: a source device, a list of devices to compare against, and one list of
' required values for each category tab of TabControl2. ListBox1 shows only the list for the
' visible tab. Each category's list is kept as a tab-separated string in one of the t* fields.
' UpdateValues writes the visible list back before the tab changes, and ShowValue reloads it
' afterwards. Entries arrive from frmComply2 through its SendData event, and devices arrive from
' two picker forms through their AddDev events. On OK the device names go into GLobalCollection
' and the category strings into SearchStuff; bnFav_Click can instead save the same data as a
' favorite through LBFavs.
Imports Microsoft.Win32
Public Class frmCompliance
    Public Event Compliance_FileToUse(ByVal s As String)
    ''' <summary>
    ''' Declared WithEvents so that Fc2_showdata receives SendData from whichever frmComply2
    ''' instance is assigned here; setting it to Nothing detaches that handler.
    ''' </summary>
    Private WithEvents fcp As frmComply2
    ''' <summary>
    ''' Picker for the single source device; its AddDev event overwrites tbsource in fp_AddDev.
    ''' </summary>
    Private WithEvents fp As frmSelDevicesForCopy
    ''' <summary>
    ''' Picker for the compare-against devices; its AddDev event appends to ListView1 in fp2_AddDev,
    ''' skipping duplicates.
    ''' </summary>
    Private WithEvents fp2 As frmseldevicesforCompare
    ''' <summary>
    ''' Index of the tab whose values ListBox1 currently shows. UpdateValues and ShowValue both key
    ''' off this index rather than SelectedIndex, so it must still point at the old tab when
    ''' UpdateValues runs.
    ''' </summary>
    Dim currentindex As Integer = 0
    'these hold tab values
    Dim tcpu As String = String.Empty
    ''' <summary>
    ''' Each t* field holds one tab's entries joined with vbTab by GetInitString; an empty string
    ''' means nothing has been chosen for that category.
    ''' </summary>
    Dim tvol As String = String.Empty
    Dim tos As String = String.Empty
    Dim tsp As String = String.Empty
    Dim tpart As String = String.Empty
    Dim tram As String = String.Empty
    Dim tprog As String = String.Empty
    Dim tserv As String = String.Empty
    Dim twmi As String = String.Empty

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If tbsource.Text Is Nothing = True Then
            MsgBox("Please enter a device to browse")
            Exit Sub
        End If
        If tbsource.Text.Length = 0 Then
            MsgBox("Please enter a device to browse")
            Exit Sub
        End If
        FileStartDev = tbsource.Text
        ' A leading "\\" is removed before the folder picker opens, so "\\srv" becomes "srv" (Mid$
        ' starting at character 3).
        If InStr(FileStartDev, "\\") = 1 Then
            FileStartDev = Mid$(FileStartDev, 3, FileStartDev.Length)
        End If
        Dim fs As New fileDirSelect
        Dim res As System.Windows.Forms.DialogResult = fs.ShowDialog
        If res <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim k As String = FileSelPath
        ' InStr starting at 3 skips a leading "\\" and finds the backslash that follows the device
        ' name.
        Dim i As Integer = InStr(3, FileSelPath, "\")
    End Sub

    Private Sub fp_AddDev(ByVal devname As String) Handles fp.AddDev
        ' Replaces the source device rather than adding to a list; only one source device is kept.
        tbsource.Text = devname
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        fp = New frmSelDevicesForCopy
        ' Shown modally, so AddDev events fire while this call is still blocked.
        fp.ShowDialog(Me)
    End Sub
    Private Function GetGlobalSelectionsDev(ByVal TheRoutine As String) As Boolean
        'makes the list of selected devices into the string that is expected later
        'NOTE:  assume the source is created and does exist 
        If ListView1.Items.Count = 0 Then
            MsgBox("Please add at least one device to compare files with")
            Return False
        End If

        Dim i As Integer
        Dim myobject As Object

        Dim ex As Exception
        Try
            ' Flag held while the shared queue is cleared and refilled; on success DoComply releases
            ' it once it has copied the queue and SearchStuff, on failure it is released here.
            GlobalInUse = True 'take control so that nobody else can write to it
            GLobalCollection.Clear()
            ' The queue is rebuilt in ListView1 row order, one entry per row, using only the first
            ' column's text.
            For i = 0 To Me.ListView1.Items.Count - 1
                myobject = Me.ListView1.Items(i).Text
                GLobalCollection.Enqueue(myobject)
            Next
            ' GetSearchparms calls UpdateValues again, so the visible tab's list is captured even
            ' if it changed after the caller's own update.
            SearchStuff = GetSearchparms()
            Return True 'all OK
        Catch ex
            ' Only the failure path resets the flag here; on success it stays set for the consumer
            ' of the queue.
            GlobalInUse = False
            Return False
        End Try
    End Function

    Private Function GetSearchparms() As SearchParameters
        UpdateValues()
        ' OtherParameters has a fixed slot layout that consumers read by index: 0 OS, 1 service
        ' pack, 2 partition, 3 programs, 4 RAM, 5 services, 6 volumes, 7 source device, 8 CPU, 9
        ' WMI. Reordering these assignments changes what each slot means.
        GetSearchparms.QueryType = DetailedQuery
        GetSearchparms.OtherParameters = New String(9) {}
        GetSearchparms.OtherParameters(0) = tos
        GetSearchparms.OtherParameters(1) = tsp
        GetSearchparms.OtherParameters(2) = tpart
        GetSearchparms.OtherParameters(3) = tprog
        GetSearchparms.OtherParameters(4) = tram
        GetSearchparms.OtherParameters(5) = tserv
        GetSearchparms.OtherParameters(6) = tvol
        GetSearchparms.OtherParameters(7) = tbsource.Text
        GetSearchparms.OtherParameters(8) = tcpu
        GetSearchparms.OtherParameters(9) = twmi
    End Function
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If tbsource.Text.Length = 0 Then
            MsgBox("Please select a source device")
            Exit Sub
        End If
        If ListView1.Items.Count = 0 Then
            MsgBox("Please select at least 1 device to compare against")
            Exit Sub
        End If

        ' The visible tab's list lives only in ListBox1 until this call copies it into its field,
        ' so the emptiness test below would miss it without this step.
        UpdateValues()
        ' And, not AndAlso, so every IsNullOrEmpty call runs; the message appears only when all
        ' nine categories are empty.
        If String.IsNullOrEmpty(tos) And String.IsNullOrEmpty(tsp) And String.IsNullOrEmpty(tpart) And String.IsNullOrEmpty(tram) _
            And String.IsNullOrEmpty(tprog) And String.IsNullOrEmpty(tserv) And String.IsNullOrEmpty(tvol) And String.IsNullOrEmpty(tcpu) _
            And String.IsNullOrEmpty(twmi) Then
            MsgBox("Nothing has been selected.  Please enter something to compare")
            Exit Sub
        End If
        '        --- create a global table with all the user selected devs and service name 
        '------------------------------------------------------------------------
        If GetGlobalSelectionsDev(DetailedQuery) = False Then
            MsgBox("An unexpected error occurred.  Please check your parameters")
            Exit Sub
        End If

        ' Setting DialogResult closes the modal form and returns OK to whoever showed it, after
        ' the shared queue and SearchStuff are filled.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Cancel closes the form without touching GLobalCollection or SearchStuff.
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub SaveRegsettings1()
        'takes values in global table and saves them into the registry under "Values"
        Dim i As Integer
        Dim k As String
        Dim ti As Double
        Dim curDev As String
        Dim OSC As String
        Dim SPC As String
        Dim PrC As String
        Dim RamC As String
        Dim SerC As String

        Dim j As Integer


        ' curDev stays unassigned when the box is empty, so the value written below depends on
        ' whether a device was entered.
        If tbsource.Text <> "" Then
            curDev = tbsource.Text
        End If
        Try
            Dim regKey As RegistryKey
            ' Opens the key under HKEY_LOCAL_MACHINE for writing.
            regKey = Registry.LocalMachine.OpenSubKey(AppRegParmPath, True)
            ' Each value is written in its own Try so that one failed write does not stop the ones
            ' after it; a failure in Close is caught by the outer Try.
            Try
                regKey.SetValue("ComplianceDevice", curDev)
            Catch ex As Exception

            End Try
            Try
                regKey.SetValue("ComplianceOS", OSC)
            Catch ex As Exception
            End Try
            Try
                regKey.SetValue("ComplianceSP", SPC)
            Catch ex As Exception
            End Try
            Try
                regKey.SetValue("CompliancePrograms", PrC)
            Catch ex As Exception
            End Try
            Try
                regKey.SetValue("ComplianceRam", RamC)
            Catch ex As Exception
            End Try
            Try
                regKey.SetValue("ComplianceService", SerC)
            Catch ex As Exception
            End Try

            regKey.Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub GetRegsettings1()
        'Logic Section
        Dim Devname As String = GetRegSettings("ComplianceDevice")
        Dim osc As String = GetRegSettings("ComplianceOS")
        Dim spc As String = GetRegSettings("ComplianceSP")
        Dim partc As String = GetRegSettings("CompliancePartition")
        Dim progc As String = GetRegSettings("CompliancePrograms")
        Dim ramc As String = GetRegSettings("ComplianceRam")
        Dim serc As String = GetRegSettings("ComplianceServices")
        Try
            ' The device name is restored only when the stored value is non-empty. The Try also
            ' absorbs the exception raised if GetRegSettings returned Nothing.
            If Devname.Length > 0 Then Me.tbsource.Text = Devname
        Catch ex As Exception
        End Try
        Try
        Catch ex As Exception
        End Try
        Try
        Catch ex As Exception
        End Try
        Try
        Catch ex As Exception
        End Try
        Try
        Catch ex As Exception
        End Try
    End Sub


    Private Sub frmFileCompare_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs before the form is shown, so a saved source device is already in tbsource when the
        ' user sees it.
        GetRegsettings1()

    End Sub


    Private Sub frmFileCompare_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Saving on Closing runs for both OK and Cancel, since both close the form.
        SaveRegsettings1()
    End Sub

    Private Function IsRDevDupe(ByVal s As String) As Boolean
        'check to see if the device already exists in the list:
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            ' The comparison ignores case, so "SRV1" and "srv1" count as the same device.
            If ListView1.Items(i).Text.ToUpper = s.ToUpper Then Return True
        Next
        Return False
    End Function
    Private Sub fp2_AddDev(ByVal devname As String) Handles fp2.AddDev
        ' Duplicate device names are dropped silently, without a message.
        If IsRDevDupe(devname) Then Exit Sub 'no dupes allowed
        Dim lvitem As New ListViewItem(devname)
        ListView1.Items.Add(lvitem)
    End Sub
    Private Sub bnadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click
        fp2 = New frmseldevicesforCompare
        fp2.ShowDialog(Me)
        ' Called after the modal picker returns, so the Remove button reflects every device added
        ' while it was open.
        Updatebuttons()
    End Sub
    Private Sub BnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'goes through and modifies the selection to the assigned path
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim newname As String
        Dim k As String
        newname = InputBox("Enter the new path for the selected entries", "Change Path")

        ' Cancelling the InputBox returns an empty string, which the length test stops.
        If newname Is Nothing Then Exit Sub
        If newname.Length = 0 Then Exit Sub
        Dim removestrings(ListView1.SelectedItems.Count - 1) As String
        Dim i As Integer
        Dim index As Integer = removestrings.Length - 1
        For Each i In ListView1.SelectedIndices
            ' Writes into the second column, so every row needs at least one subitem. Every
            ' selected row receives the same text.
            ListView1.Items(i).SubItems(1).Text = newname
        Next

    End Sub
    Private Sub Bnremove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnRemove.Click
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim i As Integer
        Dim removestrings(ListView1.SelectedItems.Count - 1) As String
        ' SelectedIndices is in ascending order, so filling the array from its end stores the
        ' indices in descending order. For example, selected rows 1 and 3 give {3, 1}.
        Dim index As Integer = removestrings.Length - 1
        For Each i In ListView1.SelectedIndices
            removestrings(index) = CStr(i)
            index = index - 1
        Next
        For i = 0 To removestrings.Length - 1
            ' Removing the highest index first keeps the lower indices still to be removed
            ' pointing at the same rows.
            Me.ListView1.Items.RemoveAt(CInt(removestrings(i)))
        Next
        Updatebuttons()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub
    Private Sub Updatebuttons()
        ' The Remove button is enabled exactly when ListView1 has rows; nothing here depends on
        ' the selection.
        If ListView1.Items.Count = 0 Then
            bnRemove.Enabled = False
            Exit Sub
        Else
            bnRemove.Enabled = True
        End If
    End Sub

    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        Updatebuttons()
    End Sub
    ''' <summary>
    ''' Runs the same checks as Button8_Click before a favorite is saved, captures the visible tab's
    ''' list, and appends every listed device to GLobalCollection. Returns False after showing a
    ''' message at the first failed check.
    ''' </summary>
    Private Function CheckSyn() As Boolean
        If tbsource.Text.Length = 0 Then
            MsgBox("Please select a source device")
            Return False
        End If

        If ListView1.Items.Count = 0 Then
            MsgBox("Please select at least 1 device to compare against")
            Return False
        End If

        ' Is Nothing tests whether the fields are unset, which differs from Button8_Click's
        ' IsNullOrEmpty test.
        If tos Is Nothing = True And tsp Is Nothing = True And tpart Is Nothing = True And tram Is Nothing = True _
            And tprog Is Nothing = True And tserv Is Nothing = True And tvol Is Nothing = True And tcpu Is Nothing = True And twmi Is Nothing = True Then
            MsgBox("Nothing has been selected.  Please enter something to compare")
            Return False
        End If
        Dim i As Integer
        UpdateValues()
        Dim SearchStuff As SearchParameters = GetSearchparms()
        For i = 0 To Me.ListView1.Items.Count - 1
            GLobalCollection.Enqueue(ListView1.Items(i).Text)
        Next
        SearchStuff.QueryType = DetailedQuery
        Return True
    End Function
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        'add to category
        'ok, two ways to have a dev added, either entering it or pulling it
        'from a drive list.  we will pass in a full path and get back the file part
        'of it
        If CheckSyn() = False Then Exit Sub

        Dim i As Integer
        Dim ds() As String
        Dim DefDirString As String
        Try
            Dim lfv As New LBFavs
            Dim SearchStuff As SearchParameters = GetSearchparms()

            ' CheckSyn has already rejected an empty list, so this exit covers only rows removed
            ' after that check.
            If ListView1.Items.Count = 0 Then Exit Sub
            Dim win As New frmAddFavs
            win.DefaultContainer = DetailedQuery
            If win.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
            Dim s As String = SaveFaveName
            If s Is Nothing Then Exit Sub
            If s.Length = 0 Then Exit Sub
            Dim fname As String = String.Empty
            ds = s.Split(New Char() {"\"})
            ' ii is the 1-based position of "\FAVORITES" in the chosen path, matched without
            ' regard to case. Zero means the path is not under a favorites folder.
            Dim ii As Integer = InStr(s.ToUpper, "\FAVORITES")
            If ii = 0 Then
                MsgBox("Error saving favorites.  Invalid path!")
                Exit Sub
            End If

            fname = s
            ' Adding 11 skips the 11 characters of "\Favorites\". For
            ' "C:\App\Favorites\Group\mine", ii is 7 and fname becomes "Group\mine".
            fname = Mid$(fname, ii + 11, fname.Length)
            ' When the remainder differs from the last path segment, the favorite is in a
            ' subfolder. Stripping "\mine" from "Group\mine" leaves "Group". A favorite placed
            ' directly in the folder, such as "...\Favorites\mine", falls to the Else branch and
            ' uses DefDir + "Favorites".
            If fname.ToUpper <> ds(ds.Length - 1).ToUpper Then

                fname = Mid$(fname, 1, fname.Length - (ds(ds.Length - 1).Length + 1))
            Else
                fname = DefDir + "Favorites"

            End If
            ' From here on s holds only the favorite's own name, the last path segment.
            s = ds(ds.Length - 1)
            'We have to remap the list
            Dim SaveList(ListView1.Items.Count - 1) As String
            For i = 0 To ListView1.Items.Count - 1
                SaveList(i) = ListView1.Items(i).Text
            Next

            ' SearchStuff.OtherParameters is passed both inside SearchStuff and as its own
            ' argument.
            If lfv.SaveFavorites(DetailedQuery, SaveList, SearchStuff, s,
                SearchStuff.OtherParameters, fname) = False Then MsgBox("Save Favorites Failed")
            SaveList = Nothing

        Catch ex As Exception
            MsgBox("Error " + ex.Message)
        End Try



    End Sub

    Private Sub Bnbrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'goes through and modifies the selection to the assigned path
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim i As Integer = ListView1.SelectedItems(0).Index

        FileStartDev = ListView1.Items(i).Text
        ' Removes a leading "\\" from the selected device before the folder picker opens, as
        ' Button9_Click does for the source device.
        If InStr(FileStartDev, "\\") = 1 Then
            FileStartDev = Mid$(FileStartDev, 3, FileStartDev.Length)
        End If
        Dim fs As New fileDirSelect
        Dim res As System.Windows.Forms.DialogResult = fs.ShowDialog
        If res <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim k As String = FileSelPath
        Dim j As Integer = InStr(3, FileSelPath, "\")
        ' j is the first backslash at or after character 3. For FileSelPath "\\srv\c$\temp", j is
        ' 6 and the second column becomes "c$\temp\*.*". With no such backslash, the whole path
        ' gets "\*.*" appended.
        If j > 0 Then
            ListView1.Items(i).SubItems(1).Text = Mid$(FileSelPath, j + 1, Len(FileSelPath)) + "\*.*"
        Else
            ListView1.Items(i).SubItems(1).Text = FileSelPath + "\*.*"
        End If

    End Sub

 
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Opens the "Compliance.htm" topic of the help file named by Helpfile.
        Help.ShowHelp(Me, Helpfile, "Compliance.htm")

    End Sub
    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click

    End Sub
    Private Function GetInitString() As String
        Dim i As Integer
        Dim retstring As String = String.Empty
        Dim ts As String
        ' Joins the items with vbTab. The first item is always kept, while later items that are
        ' blank after Trim are skipped. For example, "XP", " ", "SP2" gives "XP" + vbTab + "SP2".
        For i = 0 To ListBox1.Items.Count - 1
            If i = 0 Then
                retstring = CStr(ListBox1.Items(i))
            Else
                ts = CStr(ListBox1.Items(i))
                If Trim(ts).Length > 0 Then retstring += vbTab + ts
            End If
        Next
        Return retstring

    End Function
    Private Sub UpdateValues()
        ' Matches on the upper-cased tab caption, so renaming a tab page without updating these
        ' Case labels stops its list from being saved. A tab with an unmatched caption changes no
        ' field.
        Dim tabname As String = TabControl2.TabPages(currentindex).Text.ToUpper
        Select Case tabname
            Case "OPERATING SYSTEM"
                tos = GetInitString()
            Case "CPU"
                tcpu = GetInitString()
            Case "SERVICE PACK/HOTFIXES"
                tsp = GetInitString()
            Case "RAM"
                tram = GetInitString()
            Case "VOLUMES"
                tvol = GetInitString()
            Case "PARTITION SIZE"
                tpart = GetInitString()
            Case "SERVICES"
                tserv = GetInitString()
            Case "PROGRAMS"
                tprog = GetInitString()
            Case "WMI"
                twmi = GetInitString()
        End Select


    End Sub

    Private Sub bnadditem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnadditem.Click
        Dim ex As Exception
        Try
            ' When fcp still refers to a form with a non-zero handle, this click only clears the
            ' reference and returns. When fcp is Nothing, the property access throws, the Catch
            ' swallows it, and the click carries on.
            If fcp.Handle.ToInt32 <> 0 Then
                fcp = Nothing
                Exit Sub
            End If
        Catch ex

        End Try

        Dim SelectedTab As String
        Dim currtab As Integer
        If tbsource.Text = "" Then
            MsgBox("A device name must be entered first")
            Exit Sub
        End If
        ' Uses currentindex rather than SelectedIndex, so the dialog works on the same tab whose
        ' list ListBox1 shows.
        SelectedTab = TabControl2.TabPages(currentindex).Text.ToUpper
        Try

            Select Case SelectedTab
                Case "OPERATING SYSTEM"
                    fcp = New frmComply2
                    ' The dialog is seeded with the tab's current entries, the source device and
                    ' the upper-cased tab caption. Entries it returns through SendData are added
                    ' to ListBox1 by Fc2_showdata while ShowDialog blocks.
                    fcp.InitString = GetInitString()
                    fcp.InitDEV = Me.tbsource.Text
                    fcp.Initproc = SelectedTab
                    fcp.ShowDialog(Me)
                    ' Clearing the reference after the modal dialog returns detaches the SendData
                    ' handler, so a later click creates a fresh frmComply2.
                    fcp = Nothing
                Case "CPU"
                    fcp = New frmComply2
                    fcp.InitString = GetInitString()
                    fcp.InitDEV = Me.tbsource.Text
                    fcp.Initproc = SelectedTab
                    fcp.ShowDialog(Me)
                    fcp = Nothing
                Case "SERVICE PACK/HOTFIXES"
                    fcp = New frmComply2
                    fcp.InitString = GetInitString()
                    fcp.InitDEV = Me.tbsource.Text
                    fcp.Initproc = SelectedTab
                    fcp.ShowDialog(Me)
                    fcp = Nothing
                Case "RAM"
                    fcp = New frmComply2
                    fcp.InitString = GetInitString()
                    fcp.Initproc = SelectedTab
                    fcp.InitDEV = Me.tbsource.Text
                    fcp.ShowDialog(Me)
                    fcp = Nothing
                Case "VOLUMES"
                    fcp = New frmComply2
                    fcp.InitString = GetInitString()
                    fcp.InitDEV = Me.tbsource.Text
                    fcp.Initproc = SelectedTab
                    fcp.ShowDialog(Me)
                    fcp = Nothing
                Case "PARTITION SIZE"
                    fcp = New frmComply2
                    fcp.InitString = GetInitString()
                    fcp.InitDEV = Me.tbsource.Text
                    fcp.Initproc = SelectedTab
                    fcp.ShowDialog(Me)
                    fcp = Nothing
                Case "SERVICES"
                    fcp = New frmComply2
                    fcp.InitString = GetInitString()
                    fcp.InitDEV = Me.tbsource.Text
                    fcp.Initproc = SelectedTab
                    fcp.ShowDialog(Me)
                    fcp = Nothing
                Case "PROGRAMS"
                    fcp = New frmComply2
                    fcp.InitString = GetInitString()
                    fcp.InitDEV = Me.tbsource.Text
                    fcp.Initproc = SelectedTab
                    fcp.ShowDialog(Me)
                    fcp = Nothing
                Case "WMI"
                    fcp = New frmComply2
                    fcp.InitString = GetInitString()
                    fcp.InitDEV = Me.tbsource.Text
                    fcp.Initproc = SelectedTab
                    fcp.ShowDialog(Me)
                    fcp = Nothing
            End Select
        Catch ex
            ZAddtolog("Error during select1 tabconrol " + ex.Message)
        End Try

        ' Added entries stay only in ListBox1 here; they reach the tab's field at the next
        ' UpdateValues, which runs on tab change, item removal, OK, or when a favorite is saved.
        currentindex = Me.TabControl2.SelectedIndex
        Try

        Catch ex
        End Try

    End Sub

    Private Sub TabPage4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage4.Click

    End Sub
    ''' <summary>
    ''' For list-type tabs, this reloads ListBox1 from the stored string of the tab at currentindex.
    ''' For CPU and Volumes it opens frmComply2 instead. Exit Try skips to the UpdateValues call and
    ''' the currentindex update at the end.
    ''' </summary>
    Private Sub OldTabcontrolSelidnexchange()
        Dim i As Integer
        Dim SelectedTab As String = TabControl2.TabPages(currentindex).Text.ToUpper
        Try
            Select Case SelectedTab
                Case "OPERATING SYSTEM"
                    Me.ListBox1.Items.Clear()
                    If tos Is Nothing Then Exit Try
                    If tos.Length = 0 Then Exit Try
                    ' Split on vbTab reverses GetInitString, one ListBox1 item per entry.
                    Dim sArr() As String = tos.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
                Case "SERVICE PACK/HOTFIXES"
                    Me.ListBox1.Items.Clear()
                    If Me.tsp Is Nothing Then Exit Try
                    If Me.tsp.Length = 0 Then Exit Try
                    Dim sArr() As String = Me.tsp.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next

                Case "RAM"
                    Me.ListBox1.Items.Clear()
                    If tram Is Nothing Then Exit Try
                    If tram.Length = 0 Then Exit Try
                    Dim sArr() As String = tram.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
                Case "CPU"
                    fcp = New frmComply2
                    fcp.InitString = GetInitString()
                    fcp.InitDEV = Me.tbsource.Text
                    fcp.Initproc = SelectedTab
                    fcp.ShowDialog(Me)
                Case "VOLUMES"
                    fcp = New frmComply2
                    fcp.InitString = GetInitString()
                    fcp.InitDEV = Me.tbsource.Text
                    fcp.Initproc = SelectedTab
                    fcp.ShowDialog(Me)
                Case "PARTITION SIZE"
                    Me.ListBox1.Items.Clear()
                    If Me.tpart Is Nothing Then Exit Try
                    If Me.tpart.Length = 0 Then Exit Try
                    Dim sArr() As String = Me.tpart.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
                Case "VOLUMES"
                    fcp = New frmComply2
                    fcp.InitString = GetInitString()
                    fcp.InitDEV = Me.tbsource.Text
                    fcp.Initproc = SelectedTab
                    fcp.ShowDialog(Me)
                Case "CPU"
                    fcp = New frmComply2
                    fcp.InitString = GetInitString()
                    fcp.InitDEV = Me.tbsource.Text
                    fcp.Initproc = SelectedTab
                    fcp.ShowDialog(Me)
                Case "SERVICES"
                    Me.ListBox1.Items.Clear()
                    If Me.tserv Is Nothing Then Exit Try
                    If Me.tserv.Length = 0 Then Exit Try
                    Dim sArr() As String = Me.tserv.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
                Case "PROGRAMS"
                    Me.ListBox1.Items.Clear()
                    If tprog Is Nothing Then Exit Try
                    If tprog.Length = 0 Then Exit Try
                    Dim sArr() As String = tprog.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
            End Select
        Catch ex As Exception
            ZAddtolog("Error during select1 tabconrol " + ex.Message)
        End Try
        UpdateValues()
        currentindex = Me.TabControl2.SelectedIndex

    End Sub

    Private Sub ShowValue()
        Dim i As Integer
        Dim SelectedTab As String = TabControl2.TabPages(currentindex).Text.ToUpper
        ' The list is cleared first, so an empty or unset field leaves ListBox1 empty when Exit
        ' Sub is taken.
        Me.ListBox1.Items.Clear()
        Try
            Select Case SelectedTab
                Case "OPERATING SYSTEM"
                    If tos Is Nothing Then Exit Sub
                    If tos.Length = 0 Then Exit Sub
                    ' Splitting on vbTab undoes the join made by GetInitString, giving one
                    ' ListBox1 item per entry.
                    Dim sArr() As String = tos.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
                Case "SERVICE PACK/HOTFIXES"
                    If tsp Is Nothing Then Exit Sub
                    If tsp.Length = 0 Then Exit Sub
                    Dim sArr() As String = tsp.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
                Case "RAM"
                    If tram Is Nothing Then Exit Sub
                    If tram.Length = 0 Then Exit Sub
                    Dim sArr() As String = tram.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
                Case "CPU"
                    If tcpu Is Nothing Then Exit Sub
                    If tcpu.Length = 0 Then Exit Sub
                    Dim sArr() As String = tcpu.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
                Case "VOLUMES"
                    If tvol Is Nothing Then Exit Sub
                    If tvol.Length = 0 Then Exit Sub
                    Dim sArr() As String = tvol.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
                Case "PARTITION SIZE"
                    If tpart Is Nothing Then Exit Sub
                    If tpart.Length = 0 Then Exit Sub
                    Dim sArr() As String = tpart.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
                Case "SERVICES"
                    If tserv Is Nothing Then Exit Sub
                    If tserv.Length = 0 Then Exit Sub
                    Dim sArr() As String = tserv.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
                Case "PROGRAMS"
                    If tprog Is Nothing Then Exit Sub
                    If tprog.Length = 0 Then Exit Sub
                    Dim sArr() As String = tprog.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
                Case "WMI"
                    If twmi Is Nothing Then Exit Sub
                    If twmi.Length = 0 Then Exit Sub
                    Dim sArr() As String = twmi.Split(vbTab)
                    For i = 0 To sArr.Length - 1
                        ListBox1.Items.Add(sArr(i))
                    Next
            End Select
        Catch ex As Exception
            ZAddtolog("Error during select1 tabconrol " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The order is required. UpdateValues saves ListBox1 into the field of the tab being left,
    ''' still named by currentindex; currentindex then moves to the new tab; and ShowValue loads
    ''' that tab's stored list.
    ''' </summary>
    Private Sub TabControl2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl2.SelectedIndexChanged
        Try
            UpdateValues()
        Catch ex As Exception
            ZAddtolog("Error during select1 tabconrol " + ex.Message)
        End Try
        currentindex = Me.TabControl2.SelectedIndex
        ShowValue()

    End Sub
    Private Function isInList(ByVal s As String) As Boolean
        Dim i As Integer
        Dim retval As Boolean = False
        For i = 0 To ListBox1.Items.Count - 1
            ' The comparison ignores case. The loop does not stop at the first match, but the
            ' result is the same.
            If UCase(ListBox1.Items(i)) = s.ToUpper Then retval = True
        Next
        Return retval
    End Function
    ''' <summary>
    ''' Receives tab-separated entries from frmComply2 and adds each one that is not already listed,
    ''' ignoring case. An entry repeated within the same message is added only once, because each
    ''' addition is checked against the growing list.
    ''' </summary>
    Private Sub Fc2_showdata(ByVal s As String) Handles fcp.SendData
        Dim i As Integer
        Dim datalines() As String = s.Split(vbTab)
        For i = 0 To datalines.Length - 1
            If isInList(datalines(i)) = False Then ListBox1.Items.Add(datalines(i))
        Next
    End Sub


    Private Sub bnremoveitem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnremoveitem.Click
        If ListBox1.SelectedItems.Count = 0 Then Exit Sub

        'get the selected items in reverse order
        Dim iarr(ListBox1.SelectedItems.Count - 1) As Integer
        Dim j As Integer = iarr.Length - 1
        Dim i As Integer
        For Each i In ListBox1.SelectedIndices
            ' Fills the array from its end so that the ascending SelectedIndices come out in
            ' descending order, and removals do not shift the indices still to be removed.
            iarr(j) = i
            j -= 1
        Next
        For i = 0 To iarr.Length - 1
            ListBox1.Items.RemoveAt(iarr(i))
        Next
        ' Writes the shortened list back into the visible tab's field straight away.
        UpdateValues()
    End Sub

End Class
