' Tests of the LANBRowser dialogs that hold logic, opened as their callers open them: the device
' picker of the file compare window and the permission password change of the settings window, read
' back at the next start. Modal dialogs are answered by a Driver that acts on them from
' Application.Idle, which the dialogs' own message loops raise.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms
Imports LANBRowser

<Collection("LANBrowser settings")>
Public Class FormsTests

    ''' <summary>
    ''' Runs each step on the first open, visible form whose type name matches, in order. A step may
    ''' open a nested dialog (a message box); the next step then answers it from that dialog's loop,
    ''' but only on a form that the running step did not already have before it.
    ''' </summary>
    Friend Class Driver
        Private ReadOnly Steps As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
        Private ReadOnly Running As New Stack(Of List(Of Form))

        Public Sub New()
            AddHandler Application.Idle, AddressOf OnIdle
        End Sub

        Public Sub [When](ByVal typeName As String, ByVal act As Action(Of Form))
            Steps.Enqueue(New KeyValuePair(Of String, Action(Of Form))(typeName, act))
        End Sub

        Public ReadOnly Property Pending As Integer
            Get
                Return Steps.Count
            End Get
        End Property

        Public Sub Done()
            RemoveHandler Application.Idle, AddressOf OnIdle
        End Sub

        Private Sub OnIdle(ByVal sender As Object, ByVal e As EventArgs)
            If Steps.Count = 0 Then Exit Sub
            Dim f As Form
            For Each f In Application.OpenForms
                If f.Visible AndAlso f.GetType.Name = Steps.Peek.Key AndAlso Not (Running.Count > 0 AndAlso Running.Peek.Contains(f)) Then
                    Dim act As Action(Of Form) = Steps.Dequeue().Value
                    Running.Push(New List(Of Form)(Application.OpenForms.Cast(Of Form)()))
                    act(f)
                    Running.Pop()
                    Exit Sub
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The settings key the windows read, and logs for their messages (kept where another test
    ''' class has set them).
    ''' </summary>
    Private Shared Sub Settings()
        If GLobals.Systemlog Is Nothing Then GLobals.Systemlog = "/tmp/formstests_sys.log"
        If GLobals.Changelog Is Nothing Then GLobals.Changelog = "/tmp/formstests_change.log"
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(GLobals.AppRegParmPath).Close()
    End Sub

    <Fact>
    Public Sub DevicePicker_AddsEachDeviceOnceToTheCompareList()
        Settings()
        Dim fc As New frmFileCompare
        fc.Show()
        fc.TabControl1.SelectedTab = fc.TabPage2
        Dim drv As New Driver
        drv.When("frmseldevicesforCompare", Sub(f As Form)
                                                 Dim p As frmseldevicesforCompare = CType(f, frmseldevicesforCompare)
                                                 p.TextBox1.Text = "pc1; \\pc2;PC1"
                                                 p.Button1.PerformClick()
                                             End Sub)
        fc.bnAdd.PerformClick()
        drv.Done()
        Dim names As New List(Of String)
        Dim li As ListViewItem
        For Each li In fc.ListView1.Items
            names.Add(li.Text)
        Next
        fc.Dispose()
        Assert.Equal(0, drv.Pending)
        Assert.Equal({"pc1", "pc2"}, names.ToArray())
    End Sub

    <Fact>
    Public Sub PermissionPassword_WrongOneRefused_MismatchedNewOneRefused_ThenChanged()
        Settings()
        GLobals.AllowPermPWD = "old"
        Dim fs As New FrmSettings
        fs.Show()
        fs.TabControl1.SelectedTab = fs.TabPage3
        Dim drv As New Driver
        Dim messages As New List(Of String)
        Dim closeBox As Action(Of Form) = Sub(f As Form)
                                               messages.Add(f.Text)
                                               f.Close()
                                           End Sub
        Dim afterMismatch As String = Nothing
        drv.When("MessageBoxForm", closeBox)
        fs.apwd.Text = "wrong"
        fs.bnchange.PerformClick()
        Assert.False(fs.bnchgpass.Enabled)

        fs.apwd.Text = "OLD"
        fs.bnchange.PerformClick()
        Assert.True(fs.bnchgpass.Enabled)

        drv.When("pwdform", Sub(f As Form)
                                Dim p As pwdform = CType(f, pwdform)
                                p.TextBox1.Text = "new1"
                                p.TextBox2.Text = "new2"
                                p.Button1.PerformClick()
                                afterMismatch = LANBmain.NewPassword
                            End Sub)
        drv.When("MessageBoxForm", closeBox)
        drv.When("pwdform", Sub(f As Form)
                                Dim p As pwdform = CType(f, pwdform)
                                p.TextBox1.Text = "new1"
                                p.TextBox2.Text = "new1"
                                p.Button1.PerformClick()
                            End Sub)
        fs.bnchgpass.PerformClick()
        drv.Done()
        fs.Dispose()
        Assert.Equal(0, drv.Pending)
        Assert.Equal("", afterMismatch)
        Assert.Equal(2, messages.Count)
        Assert.Equal("new1", GLobals.AllowPermPWD)
        Assert.Equal("", LANBmain.NewPassword)
    End Sub

    <Fact>
    Public Sub PermissionPassword_IsReadBackAtTheNextStart()
        Settings()
        GLobals.AllowPermPWD = "kept"
        Dim fs As New FrmSettings
        fs.Show()
        fs.bnOk.PerformClick()
        fs.Dispose()
        GLobals.AllowPermPWD = ""
        GLobals.GetRegistrySettings()
        Assert.Equal("kept", GLobals.AllowPermPWD)
    End Sub

    <Fact>
    Public Sub UserGroups_MovesEverySelectedGroupBothWays()
        Dim ug As New DmUserGroups
        ' Selections hold only on lists that have their windows; the form itself is not loaded.
        Dim h As IntPtr = ug.ListView1.Handle
        h = ug.ListView2.Handle
        Dim n As String
        For Each n In {"G1", "G2", "G3"}
            Dim li As New ListViewItem({n, ""})
            li.Tag = "CN=" & n & ",DC=corp,DC=local"
            ug.ListView1.Items.Add(li)
        Next
        ug.ListView1.Items(0).Selected = True
        ug.ListView1.Items(2).Selected = True
        Dim click As System.Reflection.MethodInfo = GetType(Button).GetMethod("OnClick", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        click.Invoke(ug.Button3, {EventArgs.Empty})
        Dim left As String = String.Join(",", ug.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        Dim right As String = String.Join(",", ug.ListView2.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        ug.ListView2.Items(0).Selected = True
        ug.ListView2.Items(1).Selected = True
        click.Invoke(ug.Button4, {EventArgs.Empty})
        Dim back As String = String.Join(",", ug.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        Dim count2 As Integer = ug.ListView2.Items.Count
        ug.Dispose()
        Assert.Equal("G2", left)
        Assert.Equal("G1,G3", right)
        Assert.Equal("G1,G2,G3", back)
        Assert.Equal(0, count2)
    End Sub

    ''' <summary>
    ''' A where-clause line without a quoted value: OK shows the error, keeps the dialog open and
    ''' releases the shared selections, so the next OK does not wait for them forever.
    ''' </summary>
    <Fact>
    Public Sub UserPropsQuery_BadWhereLine_StaysOpenAndReleasesTheSelections()
        Settings()
        GLobals.DetailedQuery = "DOMAIN USER PROPERTIES"
        GLobals.GlobalCollection.Clear()
        Dim q As New frmdomuprops
        q.Show()
        q.ListView2.Items.Add(New ListViewItem({"CORP", "NT"}))
        q.ListBox1.SelectedIndex = 0
        q.TextBox2.Text = "'description' Contains Manager"
        Try
            Dim msgs As List(Of String) = LicTests.Messages(Sub() q.bnOk.PerformClick())
            Assert.Single(msgs)
            Assert.StartsWith("Error in Where Statement", msgs(0))
            Assert.False(GLobals.GlobalInUse)
            Assert.Equal(0, GLobals.GlobalCollection.Count)
            Assert.NotEqual(DialogResult.OK, q.DialogResult)
        Finally
            GLobals.GlobalInUse = False
            GLobals.GlobalCollection.Clear()
            q.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub EntryColumns_EachOptionalColumnIsCheckedByItsOwnFlag()
        Dim saved As String = GLobals.DWEntryColumnString
        GLobals.DWEntryColumnString = "1101" & New String("0"c, 15)
        Dim cs As New frmDwColSelect
        cs.Show()
        Dim checkedAt() As Integer = cs.CLB.CheckedIndices.Cast(Of Integer)().ToArray()
        cs.Dispose()
        GLobals.DWEntryColumnString = saved
        Assert.Equal({0, 1, 3}, checkedAt)
    End Sub

    ''' <summary>
    ''' Force close set to Yes is saved when the shutdown dialog closes and comes back at the next open.
    ''' </summary>
    <Fact>
    Public Sub Shutdown_ForceCloseYesComesBackAtTheNextOpen()
        Settings()
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(GLobals.AppRegServicePath & "\Shutdown").Close()
        Dim sd As New frmshutdown
        sd.DeVtoShutDOwn = "PC1"
        sd.Show()
        sd.Combo1.Text = "Yes"
        sd.Close()
        Dim again As New frmshutdown
        again.Show()
        Dim kept As String = again.Combo1.Text
        again.Dispose()
        Assert.Equal("Yes", kept)
    End Sub

    ''' <summary>
    ''' A class list build that fails (here WMI, which Mono lacks) leaves no WMIClasses.dat behind, so the
    ''' next open tries the build again.
    ''' </summary>
    <Fact>
    Public Sub WmiClassList_FailedBuildLeavesNoFile()
        Settings()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "formstests_wmi")
        IO.Directory.CreateDirectory(dir)
        Dim saved As String = GLobals.DefDir
        GLobals.DefDir = dir & "\"
        Try
            Dim msgs As List(Of String) = LicTests.Messages(Sub() Call (New frmWMIBuild).ShowDialog())
            Assert.Single(msgs)
            Assert.StartsWith("Unable to create WMI Class List file.", msgs(0))
            Assert.False(IO.File.Exists(IO.Path.Combine(dir, "WMIClasses.dat")))
        Finally
            GLobals.DefDir = saved
        End Try
    End Sub

    ''' <summary>Modify on a results row that holds only an error text leaves the window as it is.</summary>
    <Fact>
    Public Sub CreateUsersResults_ModifyOnARowWithoutFieldsDoesNothing()
        GLobals.CreateUserFile = IO.Path.Combine(IO.Path.GetTempPath(), "formstests_creuser.tmp")
        IO.File.WriteAllLines(GLobals.CreateUserFile, {"Error creating bob"})
        Dim r As New frmcreateUserResp
        r.Show()
        r.ListView1.Items(0).Selected = True
        Try
            r.ModifyUser.PerformClick()
            Assert.True(r.Visible)
        Finally
            r.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub UsersGroupsQuery_RemoveTakesEverySelectedEntry()
        GLobals.DetailedQuery = "DomainGroups"
        Dim q As New frmQueryUsersGroups
        Dim h As IntPtr = q.ListView2.Handle
        Dim n As String
        For Each n In {"A", "B", "C"}
            q.ListView2.Items.Add(New ListViewItem({n, "NT"}))
        Next
        q.ListView2.Items(0).Selected = True
        q.ListView2.Items(2).Selected = True
        GetType(Button).GetMethod("OnClick", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance).Invoke(q.bRemove, {EventArgs.Empty})
        Dim left As String = String.Join(",", q.ListView2.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        q.Dispose()
        Assert.Equal("B", left)
    End Sub

    ''' <summary>
    ''' A where-clause line without a quoted value: Save to Favorites shows the error and asks for
    ''' no name, so no favorite is saved without its conditions.
    ''' </summary>
    <Fact>
    Public Sub UsersGroupsQuery_BadWhereLine_SavesNoFavorite()
        Settings()
        GLobals.DetailedQuery = "DomainGroups"
        Dim q As New frmQueryUsersGroups
        q.Show()
        q.ListView2.Items.Add(New ListViewItem({"CORP", "NT"}))
        q.TextBox2.Text = "'Name' Equals"
        Dim asked As Boolean = False
        Dim drv As New Driver
        drv.When("frmAddFavs", Sub(f As Form)
                                   asked = True
                                   f.Close()
                               End Sub)
        Try
            Dim msgs As List(Of String) = LicTests.Messages(Sub() q.bnFav.PerformClick())
            Assert.StartsWith("Error in Where Statement", msgs(0))
            Assert.False(asked)
        Finally
            drv.Done()
            q.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The favourites window under a DefDir of its own (ending in "\", as the settings write it).
    ''' </summary>
    Private Shared Function OpenFavourites(ByVal name As String) As frmFavorits
        Settings()
        Dim dir As String = Path.Combine(Path.GetTempPath(), name)
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Directory.CreateDirectory(Path.Combine(dir, "Favorites", "Old"))
        File.WriteAllText(Path.Combine(dir, "Favorites", "Old", "pings"), "SECTION=Ping")
        GLobals.DefDir = dir & "\"
        Dim fv As New frmFavorits
        fv.Show()
        Return fv
    End Function

    ''' <summary>
    ''' Renaming an open favourites folder lists its files again under the new name, so they can
    ''' still be run or deleted, and the tree gains no other node.
    ''' </summary>
    <Fact>
    Public Sub Favourites_RenamingAnOpenFolder_ListsItsFilesUnderTheNewName()
        Dim saved As String = GLobals.DefDir
        Dim fv As frmFavorits = OpenFavourites("formstests_favren")
        Dim drv As New Driver
        Try
            Dim folder As TreeNode = fv.TreeView1.Nodes(0).Nodes(0)
            folder.Expand()
            Assert.Equal("Old|pings", folder.Text & "|" & folder.Nodes(0).Text)
            fv.TreeView1.SelectedNode = folder
            drv.When("Form", Sub(f As Form)
                                 f.Controls.OfType(Of TextBox)().First().Text = "New"
                                 f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                             End Sub)
            fv.Rename_Favs.PerformClick()
            Assert.Equal(0, drv.Pending)
            Assert.Equal(1, fv.TreeView1.Nodes.Count)
            Dim files() As String = folder.Nodes.Cast(Of TreeNode)().Select(Function(n) CStr(n.Tag)).ToArray()
            Assert.Single(files)
            Assert.True(File.Exists(files(0)), files(0))
        Finally
            drv.Done()
            fv.Dispose()
            GLobals.DefDir = saved
        End Try
    End Sub

    ''' <summary>
    ''' The folder picker of the favourites window's Move: a folder opened, closed and opened again
    ''' is read again from disk, so it shows a favourite saved in the meantime.
    ''' </summary>
    <Fact>
    Public Sub FavouritesMove_FolderOpenedAgain_ShowsItsCurrentFiles()
        Dim saved As String = GLobals.DefDir
        Dim fv As frmFavorits = OpenFavourites("formstests_favmove")
        Dim drv As New Driver
        Dim counts As New List(Of Integer)
        Try
            fv.TreeView1.SelectedNode = fv.TreeView1.Nodes(0).Nodes(0)
            drv.When("frmMoveTV", Sub(f As Form)
                                      Dim folder As TreeNode = CType(f, frmMoveTV).TreeView1.Nodes(0).Nodes(0)
                                      folder.Expand()
                                      counts.Add(folder.Nodes.Count)
                                      folder.Collapse()
                                      File.WriteAllText(Path.Combine(GLobals.DefDir.TrimEnd("\"c), "Favorites", "Old", "disks"), "SECTION=Disk")
                                      folder.Expand()
                                      counts.Add(folder.Nodes.Count)
                                      CType(f, frmMoveTV).Button2.PerformClick()
                                  End Sub)
            fv.move_favs.PerformClick()
            Assert.Equal(0, drv.Pending)
            Assert.Equal({1, 2}, counts.ToArray())
        Finally
            drv.Done()
            fv.Dispose()
            GLobals.DefDir = saved
        End Try
    End Sub

    ''' <summary>
    ''' A favourites folder opened, selected, closed and opened again is read again from disk, so it
    ''' shows a favourite saved in the meantime.
    ''' </summary>
    <Fact>
    Public Sub Favourites_SelectedFolderOpenedAgain_ShowsItsCurrentFiles()
        Dim saved As String = GLobals.DefDir
        Dim fv As frmFavorits = OpenFavourites("formstests_favsel")
        Try
            Dim folder As TreeNode = fv.TreeView1.Nodes(0).Nodes(0)
            folder.Expand()
            fv.TreeView1.SelectedNode = folder
            folder.Collapse()
            File.WriteAllText(Path.Combine(GLobals.DefDir.TrimEnd("\"c), "Favorites", "Old", "disks"), "SECTION=Disk")
            folder.Expand()
            Assert.Equal(2, folder.Nodes.Count)
        Finally
            fv.Dispose()
            GLobals.DefDir = saved
        End Try
    End Sub

    ''' <summary>
    ''' The Favorites menu opened after Refresh, before any node of the reloaded tree is selected: it
    ''' opens, and offers none of the actions on a node.
    ''' </summary>
    <Fact>
    Public Sub Favourites_MenuOpenedBeforeAnyNodeIsSelected_OffersNoNodeAction()
        Dim saved As String = GLobals.DefDir
        Dim fv As frmFavorits = OpenFavourites("formstests_favnone")
        Try
            fv.mnrefresh.PerformClick()
            fv.Favs_top.PerformSelect()
            Assert.False(fv.delete_favs.Enabled Or fv.NewFolder_favs.Enabled)
        Finally
            fv.Dispose()
            GLobals.DefDir = saved
        End Try
    End Sub

    ''' <summary>
    ''' A dotted address with an octet above 255 (it passes the IP check) converts to no address
    ''' rather than overflowing the byte it is put in.
    ''' </summary>
    <Fact>
    Public Sub Icmp_AddressWithAnOctetAbove255_ConvertsToNoAddress()
        Assert.Equal(0, New DBICMP().convert("10.0.300.1"))
        Assert.Equal(0, New DBICMP().convert("10.0.0.300"))
    End Sub

    ''' <summary>A source directory that is only a file mask, with no folder before it, is taken by OK.</summary>
    <Fact>
    Public Sub FileCompare_SourceMaskWithoutFolder_IsTakenByOk()
        Settings()
        Dim fc As New frmFileCompare
        fc.Show()
        fc.tbsource.Text = "PC1"
        fc.tbsourcedir.Text = "*.txt"
        fc.rbrecall.Checked = True
        fc.ListView1.Items.Add(New ListViewItem({"PC2", "*.txt"}))
        Try
            fc.Button8.PerformClick()
            Assert.Equal(DialogResult.OK, fc.DialogResult)
            Assert.Equal("*.txt", GLobals.TempFileComp.DeviceMask)
        Finally
            GLobals.GlobalCollection.Clear()
            fc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Recurse only with no count: Save to Favorites shows the message and asks for no name, so no
    ''' favourite is saved without its parameters.
    ''' </summary>
    <Fact>
    Public Sub FileCompare_RecurseOnlyWithoutCount_SavesNoFavorite()
        Settings()
        Dim fc As New frmFileCompare
        fc.Show()
        fc.rbreconly.Checked = True
        fc.tbRecurseCount.Text = ""
        fc.ListView1.Items.Add(New ListViewItem({"PC2", "*.txt"}))
        Dim asked As Boolean = False
        Dim drv As New Driver
        drv.When("frmAddFavs", Sub(f As Form)
                                   asked = True
                                   f.Close()
                               End Sub)
        Try
            Dim msgs As List(Of String) = LicTests.Messages(Sub() fc.bnFav.PerformClick())
            Assert.Equal({"The recursive count must be at least 1"}, msgs.ToArray())
            Assert.False(asked)
        Finally
            drv.Done()
            fc.Dispose()
        End Try
    End Sub

    ''' <summary>A file properties query that is only a file mask, with no folder before it, is taken by OK.</summary>
    <Fact>
    Public Sub FileProps_QueryMaskWithoutFolder_IsTakenByOk()
        Settings()
        GLobals.DetailedQuery = "FILEPROPS"
        LANBmain.MainForm = New Form1
        Dim q As New FileQuery2
        q.Show()
        q.ListView2.Items.Add(New ListViewItem({"PC1", "NT"}))
        q.tbQueryString.Text = "*.dll"
        q.rbrecall.Checked = True
        Try
            Assert.Empty(LicTests.Messages(Sub() q.bnOk.PerformClick()))
            Assert.Equal(DialogResult.OK, q.DialogResult)
            Assert.StartsWith(vbTab & "*.dll" & vbTab, GLobals.SearchStuff.OtherParameters(0))
        Finally
            GLobals.GlobalCollection.Clear()
            q.Dispose()
            LANBmain.MainForm.Dispose()
        End Try
    End Sub

End Class
