' Reads and changes a user account through the ADSI WinNT provider, and keeps the password option
' check boxes on the user form consistent with one another. Each helper binds anew to the account
' path built from LoUserToModify. The flag helpers read the UserFlags bit mask, set or clear one
' bit and write it back with SetInfo, while PasswordExpired is read and written as its own
' property. Refreshgroups fills ListView1 with the user's groups and runs again after the group
' dialog closes. Option Strict Off lets the late-bound Groups collection and Get results be used
' without casts.
Option Strict Off
Option Explicit On 
Imports System.DirectoryServices
Imports ADODB
Partial Public Class frmLoUser
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Bits in the ADSI UserFlags mask: &amp;H10000 marks a password that never expires and
    ''' &amp;H40 a password the user cannot change. Each helper below tests or changes only its own
    ''' bit and leaves the others as read.
    ''' </summary>
    Private Const ADS_UF_DONT_EXPIRE_PASSWD As Integer = &H10000
    Private Const ADS_UF_PASSWD_CANT_CHANGE As Integer = &H40

#Region " Windows Form Designer generated code "

#End Region

    Private Sub bngrAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bngrAdd.Click
        Dim frm As New LANBRowser.LoUsrGroups
        ' ShowDialog blocks until the group dialog closes, so the refresh below sees whatever
        ' group changes were made there.
        frm.ShowDialog(Me)

        Refreshgroups()

    End Sub
    'loads info about groups that user belongs to in the listview

    Private Sub Refreshgroups()
        ' BeginUpdate stops redraws while the list is rebuilt. EndUpdate sits after the Try, so
        ' painting resumes even when binding or enumeration fails and the error is only shown.
        ListView1.BeginUpdate()
        Dim subGroup As ActiveDs.IADsGroup
        Dim member As Object
        Dim tmp As ListViewItem
        Dim oex As Exception
        Try
            member = GetObject("WinNT://" & LoUserToModify)
            ' The list is cleared only after the bind succeeds, so a failed bind leaves the
            ' previous groups visible.
            ListView1.Items.Clear()
            For Each subGroup In member.Groups
                tmp = New ListViewItem(subGroup.Name)
                tmp.ImageIndex = 0
                ' Tag keeps the full ADsPath so later code can reach the group itself rather than
                ' only its display name.
                tmp.Tag = subGroup.ADsPath
                ListView1.Items.Add(tmp)
            Next
        Catch oex
            MsgBox("Error " & oex.Message)
        End Try
        ListView1.EndUpdate()
    End Sub

    Private Sub SetPWNOExpire()
        Dim Infilter As ActiveDs.IADsUser
        Dim pwExp As Integer
        Dim int1 As Integer
        Infilter = GetObject("WinNT://" & LoUserToModify)
        int1 = Infilter.Get("UserFlags")
        ' Or sets the bit without touching the rest: flags &H201 become &H10201, and a value that
        ' already has the bit stays the same. Put only stages the value and SetInfo writes it.
        ' Nothing is caught here, so errors reach the caller.
        pwExp = int1 Or ADS_UF_DONT_EXPIRE_PASSWD
        Infilter.Put("UserFlags", pwExp)
        Infilter.SetInfo()

    End Sub

    Private Function GetPWNoExpire() As Boolean
        Dim Infilter As ActiveDs.IADsUser
        Dim int1 As Integer
        Infilter = GetObject("WinNT://" & LoUserToModify)
        int1 = Infilter.Get("UserFlags")
        ' And yields &H10000 or 0, and under Option Strict Off a nonzero result converts to True.
        If int1 And ADS_UF_DONT_EXPIRE_PASSWD Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function MustUserChangePassword() As Boolean
        Dim Filter As ActiveDs.IADsUser
        Dim PWExp As Integer
        Try
            Filter = GetObject("WinNT://" & LoUserToModify)

            PWExp = CInt(Filter.Get("PasswordExpired"))
            ' Only exactly 1 counts as expired. On an exception the message is shown and control
            ' reaches End Function without a Return, so the function gives its default False.
            If PWExp = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox("MustUserChangePassword failed: " & ex.Message)
            GoTo returnerror
        End Try
returnerror:
    End Function

    Private Sub SetUserCantChangePassword(ByVal CanChange As Boolean)
        Dim nFlags As Integer
        Dim Infilter As ActiveDs.IADsUser
        Try
            Infilter = GetObject("WinNT://" & LoUserToModify)
            nFlags = CInt(Infilter.Get("userFlags"))
            If Not CanChange Then ' if user cant change by this flag it changes to other
                nFlags = nFlags Or ADS_UF_PASSWD_CANT_CHANGE ' set 
            Else 'otherwise unset
                ' And Not clears only the &H40 bit: &H241 becomes &H201, and clearing a bit that
                ' is already clear leaves the flags unchanged.
                nFlags = nFlags And Not (ADS_UF_PASSWD_CANT_CHANGE)
            End If
            Infilter.Put("userFlags", nFlags)
            ' Errors from the bind, read or write are shown to the user in a message box.
            Infilter.SetInfo()
        Catch ex As Exception
            MsgBox("SetUserCantChangePassword failed: " & ex.Message)
        End Try
    End Sub

    Private Function GetUserCantChangePassword() As Boolean
        Dim nFlags As Integer
        Dim Infilter As ActiveDs.IADsUser
        Try
            Infilter = GetObject("WinNT://" & LoUserToModify)
            nFlags = CInt(Infilter.Get("userFlags"))
            ' On a failure control falls through to fin and the function returns False, so a read
            ' error looks the same as the bit being clear.
            If nFlags And ADS_UF_PASSWD_CANT_CHANGE Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox("CanChangePassword failed: " & ex.Message)
            GoTo fin
        End Try
fin:
    End Function

    Private Sub UserMustChangePassword()
        Dim Infilter As ActiveDs.IADs
        Infilter = GetObject("WinNT://" & LoUserToModify)
        ' Writing 1 to PasswordExpired marks the password as expired, which the WinNT provider
        ' treats as a change required at next logon. There is no Try, so failures reach the
        ' caller.
        Infilter.Put("PasswordExpired", 1L)
        Infilter.SetInfo()
    End Sub

    Private Sub tpMemberof_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpMemberof.Click

    End Sub

    Private Sub OtherStuff()
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' WriteCurrentSettings runs before SaveCurrentSettings. Button3 is also wired to the empty
        ' Button3_Click_1, which adds nothing.
        WriteCurrentSettings()
        SaveCurrentSettings()
    End Sub

    Private Sub cbUserCantChangePassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbUserCantChangePassword.CheckedChanged

    End Sub

    Private Sub cbUserCantChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbUserCantChangePassword.Click
        ' A user who cannot change the password cannot also be forced to change it, so checking
        ' this box disables the must-change box.
        If cbUserCantChangePassword.Checked = True Then
            'code so user must change password stays sensible
            cbUserMustchangepwd.Enabled = False
        Else
            cbUserMustchangepwd.Enabled = True
        End If

    End Sub

    Private Sub cbpwnoexpire_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbpwnoexpire.CheckedChanged

    End Sub
    Private Sub cbpwnoexpire_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbpwnoexpire.Click
        If cbpwnoexpire.Checked = True Then
            cbUserMustchangepwd.Enabled = False
        Else
            cbUserMustchangepwd.Enabled = True
        End If
    End Sub

    Private Sub cbUserMustchangepwd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbUserMustchangepwd.CheckedChanged

    End Sub

    Private Sub cbUserMustchangepwd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbUserMustchangepwd.Click
        ' Checking must-change disables both conflicting boxes. Unchecking it re-enables both
        ' without looking at their own state.
        If cbUserMustchangepwd.Checked = True Then
            'then also grey out user cannot change password
            cbUserCantChangePassword.Enabled = False
            'user must also be turned off if "Password does not expire" is checked
            cbpwnoexpire.Enabled = False
        Else
            cbUserCantChangePassword.Enabled = True
            cbpwnoexpire.Enabled = True
        End If

    End Sub

    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label9.Click

    End Sub

    Private Sub TBSess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBSess.Click

    End Sub

    Private Sub tpDialin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpDialin.Click

    End Sub

    Private Sub tbTermserv2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbTermserv2.Click

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Button4 is also wired to the empty Button4_Click_1, so this is the only work done for
        ' its click.
        EnumUser(LoUserToModify)
    End Sub

    ''' <summary>
    ''' These two handlers ignore Checked and set the controls outright, so each one runs whenever
    ''' its radio button is checked or unchecked.
    ''' </summary>
    Private Sub rbtslp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtslp.CheckedChanged
        tbtslp.Enabled = True
        tbtscp.Enabled = False
        ddbtsdrive.Enabled = False
    End Sub
    Private Sub rbtscn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtscn.CheckedChanged
        tbtslp.Enabled = False
        tbtscp.Enabled = True
        ddbtsdrive.Enabled = True
    End Sub
    Private Sub rbac_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbac.CheckedChanged
        ' tbac can be used only while rbac is selected.
        If rbac.Checked = True Then
            tbac.Enabled = True
        Else
            tbac.Enabled = False
        End If
    End Sub
    Private Sub cbsp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbsp.CheckedChanged

    End Sub
    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub

    Private Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

    End Sub

    Private Sub tpProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpProfile.Click

    End Sub
    Private Sub tpGeneral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpGeneral.Click

    End Sub

    Private Sub cblocked_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cblocked.CheckedChanged

    End Sub

    Private Sub tbtermserv1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtermserv1.Click

    End Sub


End Class
