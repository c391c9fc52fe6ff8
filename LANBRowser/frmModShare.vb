Imports System.DirectoryServices

Public Class frmModShare

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The device and share to show; set before the form is made (see LaunchShareProps).
    ''' </summary>
    Public Shared DeviceName As String = String.Empty
    Public Shared TShareName As String = String.Empty

    Private Const PERM_FULL As Integer = &H1F01FF
    Private Const PERM_CHANGE As Integer = &H1301BF
    Private Const PERM_READ As Integer = &H1200A9

    Private WithEvents W32 As W32Shares
    Private WithEvents AddUsers As frmshareAddUsers
    Private PermsChanged As Boolean = False
    Private Loading As Boolean = False
    Private OldComment As String = String.Empty
    Private OldMax As Integer = -1

    Private Function DevName() As String
        Dim d As String = DeviceName
        If d Is Nothing Then Return String.Empty
        If d.StartsWith("\\") Then d = Mid(d, 3)
        Return d
    End Function

    Private Sub frmModShare_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = TShareName & " on " & DevName()
        lbshare.Text = TShareName
        Loading = True
        Try
            Dim share As New DirectoryEntry("WinNT://" & DevName() & "/LanmanServer/" & TShareName)
            lbpath.Text = CStr(share.Properties("Path").Value)
            OldComment = CStr(share.Properties("Description").Value)
            If OldComment Is Nothing Then OldComment = String.Empty
            tbcomment.Text = OldComment
            OldMax = CInt(share.Properties("MaxUserCount").Value)
            If OldMax > 0 Then
                rballow.Checked = True
                nusers.Value = OldMax
            Else
                rbmax.Checked = True
            End If
        Catch ex As Exception
            ZAddtolog("frmModShare: unable to read share " & TShareName & " on " & DevName() & ". " & ex.Message)
        End Try
        ' The share's access list comes back through SharePermInfo, one event per entry.
        Try
            W32 = New W32Shares
            W32.GetShareSecurity2(DevName(), TShareName)
        Catch ex As Exception
            ZAddtolog("frmModShare: unable to read the permissions of " & TShareName & " on " & DevName() & ". " & ex.Message)
        End Try
        Loading = False
        PermsChanged = False
    End Sub

    Private Sub W32_SharePermInfo(ByVal User As String, ByVal fc As Boolean, ByVal ch As Boolean, ByVal reed As Boolean, ByVal AorD As Integer) Handles W32.SharePermInfo
        AddPermRow(User, fc, ch, reed, AorD = 1)
    End Sub

    Private Sub AddPermRow(ByVal User As String, ByVal fc As Boolean, ByVal ch As Boolean, ByVal reed As Boolean, ByVal deny As Boolean)
        Dim row(4) As String
        row(0) = User
        If deny Then row(1) = "Deny" Else row(1) = "Allow"
        row(2) = YesNo(fc)
        row(3) = YesNo(ch)
        row(4) = YesNo(reed)
        lvperms.Items.Add(New ListViewItem(row))
    End Sub

    Private Function YesNo(ByVal b As Boolean) As String
        If b Then Return "X" Else Return String.Empty
    End Function

    Private Sub rballow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rballow.CheckedChanged
        nusers.Enabled = rballow.Checked
    End Sub

    Private Sub lvperms_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvperms.SelectedIndexChanged
        Dim sel As Boolean = lvperms.SelectedItems.Count > 0
        bremove.Enabled = sel
        cbfull.Enabled = sel
        cbchange.Enabled = sel
        cbread.Enabled = sel
        cbdeny.Enabled = sel
        If Not sel Then Exit Sub
        Loading = True
        Dim li As ListViewItem = lvperms.SelectedItems(0)
        cbdeny.Checked = li.SubItems(1).Text = "Deny"
        cbfull.Checked = li.SubItems(2).Text.Length > 0
        cbchange.Checked = li.SubItems(3).Text.Length > 0
        cbread.Checked = li.SubItems(4).Text.Length > 0
        Loading = False
    End Sub

    ''' <summary>
    ''' Full Control takes in Change and Read, and Change takes in Read, as share rights do.
    ''' </summary>
    Private Sub Perm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbfull.CheckedChanged, cbchange.CheckedChanged, cbread.CheckedChanged, cbdeny.CheckedChanged
        If Loading Then Exit Sub
        If lvperms.SelectedItems.Count = 0 Then Exit Sub
        Loading = True
        If sender Is cbfull And cbfull.Checked Then
            cbchange.Checked = True
            cbread.Checked = True
        ElseIf sender Is cbchange Then
            If cbchange.Checked Then cbread.Checked = True Else cbfull.Checked = False
        ElseIf sender Is cbread And Not cbread.Checked Then
            cbfull.Checked = False
            cbchange.Checked = False
        End If
        Loading = False
        Dim li As ListViewItem = lvperms.SelectedItems(0)
        If cbdeny.Checked Then li.SubItems(1).Text = "Deny" Else li.SubItems(1).Text = "Allow"
        li.SubItems(2).Text = YesNo(cbfull.Checked)
        li.SubItems(3).Text = YesNo(cbchange.Checked)
        li.SubItems(4).Text = YesNo(cbread.Checked)
        PermsChanged = True
    End Sub

    ''' <summary>
    ''' frmshareAddUsers picks the accounts for this share (it reads SharetoMod) and raises
    ''' permsSelected for each; they are added with Read.
    ''' </summary>
    Private Sub badd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles badd.Click
        GLobals.SharetoMod.ShDevice = DevName()
        GLobals.SharetoMod.ShName = TShareName
        AddUsers = New frmshareAddUsers
        AddUsers.ShowDialog(Me)
        AddUsers = Nothing
    End Sub

    Private Sub AddUsers_permsSelected(ByVal name As String) Handles AddUsers.permsSelected
        Dim li As ListViewItem
        For Each li In lvperms.Items
            If li.Text.ToUpper = name.ToUpper Then Exit Sub
        Next
        AddPermRow(name, False, False, True, False)
        PermsChanged = True
    End Sub

    Private Sub bremove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bremove.Click
        If lvperms.SelectedItems.Count = 0 Then Exit Sub
        lvperms.Items.Remove(lvperms.SelectedItems(0))
        PermsChanged = True
    End Sub

    Private Function AccessMask(ByVal li As ListViewItem) As Integer
        If li.SubItems(2).Text.Length > 0 Then Return PERM_FULL
        If li.SubItems(3).Text.Length > 0 Then Return PERM_CHANGE
        If li.SubItems(4).Text.Length > 0 Then Return PERM_READ
        Return 0
    End Function

    Private Function SaveChanges() As Boolean
        Dim ok As Boolean = True
        Dim newmax As Integer = -1
        If rballow.Checked Then newmax = CInt(nusers.Value)
        If tbcomment.Text <> OldComment Or newmax <> OldMax Then
            Try
                Dim share As New DirectoryEntry("WinNT://" & DevName() & "/LanmanServer/" & TShareName)
                share.Properties("Description").Value = tbcomment.Text
                share.Properties("MaxUserCount").Value = newmax
                share.CommitChanges()
                OldComment = tbcomment.Text
                OldMax = newmax
                ZAddtoChangelog("Share " & TShareName & " on " & DevName() & " modified")
            Catch ex As Exception
                MsgBox("Error changing share " & TShareName & " on " & DevName() & ". " & ex.Message)
                ok = False
            End Try
        End If
        If PermsChanged Then
            ' Entries with no rights left are dropped; denies go first, as Windows orders them.
            Dim accts() As permModule.PermissionInfo
            Dim n As Integer = 0
            Dim pass As Integer
            Dim li As ListViewItem
            For pass = permModule.ACCESS_DENIED_ACE_TYPE To permModule.ACCESS_ALLOWED_ACE_TYPE Step -1
                For Each li In lvperms.Items
                    Dim acetype As Integer = permModule.ACCESS_ALLOWED_ACE_TYPE
                    If li.SubItems(1).Text = "Deny" Then acetype = permModule.ACCESS_DENIED_ACE_TYPE
                    If acetype = pass And AccessMask(li) <> 0 Then
                        ReDim Preserve accts(n)
                        accts(n).AccountName = li.Text
                        accts(n).AccessMask = AccessMask(li)
                        accts(n).AceFlags = 0
                        accts(n).AceType = CByte(acetype)
                        accts(n).pSid = 0
                        accts(n).SidPassedByCaller = 0
                        n += 1
                    End If
                Next
            Next
            If n = 0 Then
                MsgBox("At least one account must keep a permission on the share")
                Return False
            End If
            If permModule.UpdatePermissionsOfShare(DevName(), TShareName, accts) Then
                PermsChanged = False
                ZAddtoChangelog("Permissions of share " & TShareName & " on " & DevName() & " changed")
            Else
                ok = False
            End If
        End If
        Return ok
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Cursor = Cursors.WaitCursor
        Dim ok As Boolean = SaveChanges()
        Me.Cursor = Cursors.Default
        If ok Then Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
