' Handles the user context-menu actions of the report form: password resets, home drive and home
' directory changes, password-expiry flags and dial-in access for the rows selected in whichever
' of ListView1 or ListView2 is visible. Each handler picks the visible list and quits when nothing
' is selected. It then decides domain or local, either per row from the second column or once
' through IsDomainUser, turns each row index into a directory path with GetUserLDAPPathfromIndex,
' and passes that path to a new Users_FromFrmMods instance stored in UserChanges. A new
' frmResponse is placed in the shared fr field and shown before or after the batch. Dialog choices
' arrive through the shared NewPassword and Password_Change_Option fields, which are read right
' after a dialog closes with OK.
Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form


#Region "Users1 Context Menu "

    ''' <summary>
    ''' Resets passwords for the selected rows and decides domain or local separately for each row
    ''' from its second column, so a mixed selection is routed row by row. An exception from any
    ''' step ends the rest of the batch and is shown in a message box.
    ''' </summary>
    Private Sub ResetPWUsers(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lv As ListView
        ' The visible list is the one the menu acts on; ListView2 is used whenever ListView1 is
        ' hidden.
        If Me.ListView1.Visible Then
            lv = Me.ListView1
        Else
            lv = Me.ListView2
        End If
        Dim i As Integer
        Dim pwdchangeoption As Integer

        ' With no selection there is nothing to do, and the index reads below would have no row to
        ' use.
        If lv.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Try
            pwdchangeoption = 0
            If lv.SelectedItems.Count = 1 Then
                ' no menu - just one item to reset
                i = lv.SelectedItems(0).Index
                ' A second column without "\\" marks a domain row; a value such as "\\PC01" marks
                ' a local account on that machine.
                Dim dmn As Boolean = InStr(lv.SelectedItems(0).SubItems(1).Text, "\\") = 0


                ' Cleared before the dialog so an earlier entry cannot be taken for this one;
                ' after OK the value is read from NewPassword and cleared again at once.
                NewPassword = String.Empty
                Dim f As New pwdform
                If f.ShowDialog(Me) <> DialogResult.OK Then
                    Exit Sub
                End If
                Dim enteredpassword As String = NewPassword
                NewPassword = String.Empty
                Dim expireflag As Boolean = False
                ' In the single-row path the response form is created and shown before the change
                ' call.
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods

                Dim userldappath As String = GetUserLDAPPathfromIndex(i)
                If dmn Then
                    UserChanges.ChangePasswordDomainUser(userldappath, enteredpassword)
                Else
                    UserChanges.ChangePasswordLocalUser(userldappath, enteredpassword)
                End If


            Else
                ' more than one item selected - offer menu
                Dim frpwd As New frmPWDOption
                ' frmPWDOption reports its choice through the shared Password_Change_Option field,
                ' which is copied and reset to 0 here. The branches below act on 1 (prompt for
                ' each account), 2 (one password for all) and 3 (row text as password); any other
                ' value changes no account.
                If frpwd.ShowDialog(Me) = DialogResult.OK Then
                    pwdchangeoption = Password_Change_Option
                    Password_Change_Option = 0
                Else
                    Exit Sub
                End If
                UserChanges = New Users_FromFrmMods
                Dim enteredpassword As String
                ' Option 2 asks once, before the loop; cancelling aborts the whole batch before
                ' any account is touched.
                If pwdchangeoption = 2 Then
                    ' ask the user for the new p/w
                    Dim f As New pwdform
                    If f.ShowDialog(Me) = DialogResult.OK Then
                        enteredpassword = NewPassword
                    Else
                        MsgBox("Password change aborted")
                        Exit Sub
                    End If
                End If


                Dim userldappath As String

                fr = New frmResponse
                ' For option 1 the response form is shown only after the loop, once every
                ' per-account password dialog has closed.
                If pwdchangeoption <> 1 Then  ' not all users 
                    fr.Show()
                End If

                Dim isdomain As Boolean
                Dim newpwd As String

                ' Each selected index is resolved and classified on its own. LANBmain.UserToChange
                ' is set to the current path before the change call, and the domain branch passes
                ' that shared value rather than the local variable.
                For Each i In lv.SelectedIndices
                    userldappath = GetUserLDAPPathfromIndex(i)
                    isdomain = InStr(lv.Items(i).SubItems(1).Text, "\\") = 0
                    If isdomain Then
                        LANBmain.UserToChange = userldappath
                        Select Case pwdchangeoption
                            Case 1
                                Dim f As New pwdform
                                ' Cancelling one account's dialog skips only that account; the
                                ' loop moves on to the next selected row.
                                If f.ShowDialog(Me) = DialogResult.OK Then
                                    newpwd = NewPassword
                                    UserChanges.ChangePasswordDomainUser(LANBmain.UserToChange, newpwd)
                                Else
                                    Exit Select
                                End If

                            Case 2
                                UserChanges.ChangePasswordDomainUser(LANBmain.UserToChange, enteredpassword)
                            Case 3
                                ' Option 3 sets the password to this row's item text, the same text
                                ' the path lookup uses as the account name.
                                newpwd = lv.Items(i).Text
                                UserChanges.ChangePasswordDomainUser(LANBmain.UserToChange, newpwd)
                        End Select
                    Else
                        LANBmain.UserToChange = userldappath
                        Select Case pwdchangeoption
                            Case 1
                                LANBmain.UserToChange = userldappath
                                Dim f As New pwdform
                                If f.ShowDialog(Me) = DialogResult.OK Then
                                    newpwd = NewPassword
                                    UserChanges.ChangePasswordLocalUser(userldappath, newpwd)
                                Else
                                    Exit Select
                                End If
                            Case 2
                                UserChanges.ChangePasswordLocalUser(userldappath, enteredpassword)
                            Case 3
                                newpwd = lv.Items(i).Text
                                UserChanges.ChangePasswordLocalUser(userldappath, newpwd)

                        End Select
                    End If
                Next
                If pwdchangeoption = 1 Then
                    fr.Show()
                End If
            End If
        Catch ex As Exception
            ' An exception from a single row also stops the remaining rows, and it is reported in
            ' a message box.
            MsgBox("Error " & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Follows the same flow as ResetPWUsers, except that domain or local is decided once for the
    ''' whole selection by IsDomainUser rather than per row. Failures are written with ZAddtolog
    ''' instead of being shown.
    ''' </summary>
    Private Sub ResetPWUser(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim lv As ListView
        If Me.ListView1.Visible Then
            lv = Me.ListView1
        Else
            lv = Me.ListView2
        End If
        Dim i As Integer
        Dim pwdchangeoption As Integer
        Dim isdomain As Boolean

        If lv.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        pwdchangeoption = 0
        Try

            If lv.SelectedItems.Count = 1 Then
                ' no menu - just one item to reset
                i = lv.SelectedItems(0).Index
                ' IsDomainUser takes no row argument, so the single row is classified without
                ' reading its second column.
                isdomain = IsDomainUser()

                NewPassword = String.Empty
                Dim f As New pwdform
                If f.ShowDialog(Me) <> DialogResult.OK Then
                    Exit Sub
                End If
                Dim enteredpassword As String = NewPassword
                NewPassword = String.Empty
                Dim expireflag As Boolean = False
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods

                Dim userldappath As String = GetUserLDAPPathfromIndex(i)
                If isdomain Then
                    UserChanges.ChangePasswordDomainUser(userldappath, enteredpassword)
                Else
                    UserChanges.ChangePasswordLocalUser(userldappath, enteredpassword)
                End If


            Else
                ' more than one item selected - offer menu
                Dim frpwd As New frmPWDOption
                If frpwd.ShowDialog(Me) = DialogResult.OK Then
                    pwdchangeoption = Password_Change_Option
                    Password_Change_Option = 0
                Else
                    Exit Sub
                End If
                UserChanges = New Users_FromFrmMods
                Dim enteredpassword As String
                If pwdchangeoption = 2 Then
                    ' ask the user for the new p/w
                    Dim f As New pwdform
                    If f.ShowDialog(Me) = DialogResult.OK Then
                        enteredpassword = NewPassword

                    Else
                        MsgBox("Password change aborted")
                        Exit Sub
                    End If
                End If

                ' This one result applies to every selected row, so a selection is treated as
                ' all-domain or all-local.
                isdomain = IsDomainUser()
                Dim userldappath As String

                fr = New frmResponse
                If pwdchangeoption <> 1 Then  ' not all users 
                    fr.Show()

                End If

                ' The two loops differ mainly in which change method they call; in option 1 the
                ' domain loop passes LANBmain.UserToChange and the local loop passes userldappath,
                ' both holding the same path.
                If isdomain Then
                    Dim newpwd As String
                    For Each i In lv.SelectedIndices
                        userldappath = GetUserLDAPPathfromIndex(i)
                        Select Case pwdchangeoption
                            Case 1
                                LANBmain.UserToChange = userldappath
                                Dim f As New pwdform
                                If f.ShowDialog(Me) = DialogResult.OK Then
                                    newpwd = NewPassword
                                    UserChanges.ChangePasswordDomainUser(LANBmain.UserToChange, newpwd)

                                Else
                                    Exit Select
                                End If

                            Case 2
                                UserChanges.ChangePasswordDomainUser(userldappath, enteredpassword)
                            Case 3
                                newpwd = lv.Items(i).Text
                                UserChanges.ChangePasswordDomainUser(userldappath, newpwd)
                        End Select
                    Next
                    If pwdchangeoption = 1 Then
                        fr.Show()
                    End If
                Else
                    Dim newpwd As String
                    For Each i In lv.SelectedIndices
                        userldappath = GetUserLDAPPathfromIndex(i)
                        Select Case pwdchangeoption
                            Case 1
                                LANBmain.UserToChange = userldappath
                                Dim f As New pwdform
                                If f.ShowDialog(Me) = DialogResult.OK Then
                                    newpwd = NewPassword
                                    UserChanges.ChangePasswordLocalUser(userldappath, newpwd)

                                Else
                                    Exit Select
                                End If
                            Case 2
                                UserChanges.ChangePasswordLocalUser(userldappath, enteredpassword)
                            Case 3
                                newpwd = lv.Items(i).Text
                                UserChanges.ChangePasswordLocalUser(userldappath, newpwd)
                        End Select
                    Next
                End If
            End If
        Catch ex As Exception
            ' Failures are logged rather than shown, and an exception mid-loop skips the rows
            ' after it.
            ZAddtolog("Resetpwuser: Warning " & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Resolves the group in a ListView1 row to a directory path, using an LDAP search for domain
    ''' rows and a WinNT bind for local ones. It always reads ListView1, whichever list is visible.
    ''' Any failure, such as FindOne finding no match and returning Nothing, lands in the Catch
    ''' block and yields an empty string.
    ''' </summary>
    Private Function GetGroupLDAPPathfromIndex(ByVal Index As Integer) As String
        Dim g As String
        Try

            Dim s As String = ListView1.Items(Index).SubItems(1).Text
            Dim usr As String = ListView1.Items(Index).Text
            If InStr(s, "\\") = 0 Then
                Dim res As String
                Dim searcher As New DirectoryServices.DirectorySearcher(New DirectoryServices.DirectoryEntry("LDAP://" & ListView1.Items(Index).SubItems(1).Text))
                ' The name is escaped so characters such as parentheses or * in a group name
                ' cannot change the structure of the filter.
                searcher.Filter = "(&(objectClass=group)(Name=" & EscapeLdapFilterValue(usr) & "))"
                Dim userentry As DirectoryServices.SearchResult = searcher.FindOne
                Dim rr As Object = userentry.Properties("adspath")
                ' adspath is read as a collection and its values are concatenated; a single-valued
                ' attribute yields just that one path.
                For Each res In rr
                    g &= res
                Next
                Return g
            End If
            ' local user
            Dim Computer As String = Mid(s, 3, s.Length)
            Dim user As ActiveDs.IADsGroup
            ' The ",group" suffix makes the WinNT provider bind only to a group object of that
            ' name.
            user = GetObject("WinNT://" & Computer & "/" & usr & ",group")
            g = user.ADsPath
            Return g
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same lookup for user accounts, read from whichever list is visible. It returns "" when the account cannot be found or bound, and
    ''' callers pass the result straight to the change methods.
    ''' </summary>
    Private Function GetUserLDAPPathfromIndex(ByVal Index As Integer) As String
        ' sG starts as Nothing, and concatenating onto Nothing in Visual Basic yields only the
        ' appended text, so the result is just the adspath values.
        Dim sG As String
        Dim lv As ListView
        If Me.ListView1.Visible Then
            lv = Me.ListView1
        Else
            lv = Me.ListView2
        End If
        Try

            ' Column 0 holds the account name and column 1 holds either the domain container or
            ' "\\machine"; the same "\\" test as in the reset handlers picks the branch.
            Dim s As String = lv.Items(Index).SubItems(1).Text
            Dim usr As String = lv.Items(Index).Text
            If InStr(s, "\\") = 0 Then
                Dim res As String
                Dim searcher As New DirectoryServices.DirectorySearcher(New DirectoryServices.DirectoryEntry("LDAP://" & lv.Items(Index).SubItems(1).Text))
                ' Requiring objectCategory=person as well as objectClass=user leaves out computer
                ' accounts, which also have class user.
                searcher.Filter = "(&(objectClass=user)(objectCategory=person)(Name=" & EscapeLdapFilterValue(usr) & "))"
                Dim userentry As DirectoryServices.SearchResult = searcher.FindOne
                Dim rr As Object = userentry.Properties("adspath")
                For Each res In rr
                    sG &= res
                Next
                Return sG
            End If
            ' local user
            Dim Computer As String = Mid(s, 3, s.Length)
            Dim user As ActiveDs.IADsUser

            ' The ",user" suffix restricts the bind to a user account; a missing account throws
            ' and produces the empty result.
            user = GetObject("WinNT://" & Computer & "/" & usr & ",user")
            sG = user.ADsPath
            Return sG
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Escapes the characters that have meaning inside an LDAP filter value, replacing each with a
    ''' backslash and two hex digits. A Nothing value becomes an empty string.
    ''' </summary>
    Private Function EscapeLdapFilterValue(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        ' The backslash is replaced first, because replacing it later would re-escape the
        ' backslashes just added for the other characters. Example: "a(b)*" becomes "a\28b\29\2a".
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function


    ''' <summary>
    ''' Sets the home directory drive for every selected account to the typed text, using one
    ''' IsDomainUser decision for the whole selection.
    ''' </summary>
    Private Sub ChgHomeDirDriveUser(ByVal sender As Object, ByVal e As System.EventArgs)


        Dim lv As ListView
        If Me.ListView1.Visible Then
            lv = Me.ListView1
        Else
            lv = Me.ListView2
        End If
        If lv.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        ' InputBox returns an empty string when cancelled or left blank, and that ends the action
        ' before any change is made.
        Dim dr As String = InputBox("Enter the New Home Directory Drive", "Change Drive")
        If dr.Length = 0 Then
            Exit Sub
        End If
        Try
            If IsDomainUser() Then
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods


                For Each item As Integer In lv.SelectedIndices
                    Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                    ' Both outcomes of the change call continue with the next row.
                    If UserChanges.ChangeDomainUserHomeDrive(userldappath, dr) Then

                    Else

                    End If
                Next
                ' The response form is shown once, after all rows have been processed.
                fr.Show()
            Else
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods


                For Each item As Integer In lv.SelectedIndices
                    Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                    If UserChanges.ChangeLocalHomeDrive(userldappath, dr) Then

                    Else

                    End If

                Next
                fr.Show()


            End If
        Catch ex As Exception
            ' Errors are logged, not shown; an exception mid-loop skips the remaining rows.
            ZAddtolog("ChgHomeDirDriveUser: warning " & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Sets the home directory for each selected account. If the typed text contains %USERNAME% in
    ''' any letter case, each account gets its own value with the token replaced by that row's name
    ''' from column 0.
    ''' </summary>
    Private Sub ChgHomeDirectoryUser(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim lv As ListView
        If Me.ListView1.Visible Then
            lv = Me.ListView1
        Else
            lv = Me.ListView2
        End If

        If lv.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim hmdir As String = InputBox("Enter the new home directory", "Change Drive")
        If hmdir.Length = 0 Then
            Exit Sub
        End If
        ' InStr returns 0 when the token is absent, so replpat is True only when %USERNAME% was
        ' found; this check runs once, before the loop.
        Dim ptrn As Integer = InStr(hmdir.ToUpper, "%USERNAME%")
        Dim replpat As Boolean = False
        If ptrn > 0 Then
            replpat = True
        End If

        Try

            If IsDomainUser() Then
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods


                For Each item As Integer In lv.SelectedIndices
                    Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                    ' h and hmdir1 start from the untouched input on every row, so one row's
                    ' substitution never carries into the next.
                    Dim h As String = hmdir
                    Dim user As String = lv.Items(item).Text
                    Dim hmdir1 As String = h

                    If replpat Then
                        hmdir1 = ReplaceUsername(h, user)
                    End If
                    If UserChanges.ChangeDomainUserHomeDir(userldappath, hmdir1) Then

                    Else

                    End If
                Next
                fr.Show()
            Else
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods


                For Each item As Integer In lv.SelectedIndices
                    Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                    Dim user As String = lv.Items(item).Text
                    Dim h As String = hmdir
                    Dim hmdir1 As String = h
                    If replpat Then
                        hmdir1 = ReplaceUsername(h, user)
                    End If
                    If UserChanges.ChangeLocalUserHomeDir(userldappath, hmdir1) Then

                    Else

                    End If
                Next
                fr.Show()


            End If
        Catch ex As Exception
            ZAddtolog("ChgHomeDirectoryUserr: warning " & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Clears the expire-password flag by passing False for the selected accounts, domain or local
    ''' as IsDomainUser decides for the whole selection; errors are shown in a message box.
    ''' </summary>
    Private Sub LocalUserUnExpirePassword(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lv As ListView
        If Me.ListView1.Visible Then
            lv = Me.ListView1
        Else
            lv = Me.ListView2
        End If

        If lv.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Try
            If IsDomainUser() Then
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods

                For Each item As Integer In lv.SelectedIndices
                    Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                    If UserChanges.ExpireDomainUserPWD(userldappath, False) Then

                    Else

                    End If
                Next
                fr.Show()
            Else
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                For Each item As Integer In lv.SelectedIndices
                    Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                    If UserChanges.LocalUserExpirePassword(userldappath, False) Then

                    Else

                    End If
                Next
                fr.Show()
            End If
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Sets the expire-password flag by passing True for the selected accounts. There is no Try
    ''' block here, so an exception from a lookup or change call is not handled inside this method.
    ''' </summary>
    Private Sub ChgUserExpirePassword(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim lv As ListView
        If Me.ListView1.Visible Then
            lv = Me.ListView1
        Else
            lv = Me.ListView2
        End If


        If lv.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        If IsDomainUser() Then
            fr = New frmResponse
            UserChanges = New Users_FromFrmMods
            For Each item As Integer In lv.SelectedIndices
                Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                If UserChanges.ExpireDomainUserPWD(userldappath, True) Then

                Else

                End If
            Next
            fr.Show()
        Else
            fr = New frmResponse
            UserChanges = New Users_FromFrmMods
            For Each item As Integer In lv.SelectedIndices
                Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                If UserChanges.LocalUserExpirePassword(userldappath, True) Then

                Else

                End If
            Next
            fr.Show()

        End If

    End Sub

    ''' <summary>
    ''' Uses the same steps and arguments as LocalUserUnExpirePassword, passing False to clear the
    ''' flag; here the list selection also runs inside the Try block.
    ''' </summary>
    Private Sub ChgUserUnExpirePassword(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            Dim lv As ListView
            If Me.ListView1.Visible Then
                lv = Me.ListView1
            Else
                lv = Me.ListView2
            End If

            If lv.SelectedItems.Count = 0 Then
                Exit Sub
            End If
            If IsDomainUser() Then
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                For Each item As Integer In lv.SelectedIndices
                    Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                    If UserChanges.ExpireDomainUserPWD(userldappath, False) Then

                    Else

                    End If
                Next
                fr.Show()
            Else
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                For Each item As Integer In lv.SelectedIndices
                    Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                    If UserChanges.LocalUserExpirePassword(userldappath, False) Then

                    Else

                    End If
                Next
                fr.Show()

            End If
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Denies dial-in access by passing False for the selected accounts.
    ''' </summary>
    Private Sub ChgDomUserdenyDialin(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            Dim lv As ListView
            If Me.ListView1.Visible Then
                lv = Me.ListView1
            Else
                lv = Me.ListView2
            End If

            If lv.SelectedItems.Count = 0 Then
                Exit Sub
            End If
            ' Domain accounts are changed through the directory path of each row.
            If IsDomainUser() Then
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                For Each item As Integer In lv.SelectedIndices
                    Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                    If UserChanges.GrantDomainUserDialinAccess(userldappath, False) Then

                    Else

                    End If
                Next
                fr.Show()
            Else
                ' local user
                fr = New frmResponse
                ' Local accounts are changed by machine and account name rather than by path. The
                ' machine is the second column without its two leading characters, and the name is
                ' column 0.
                UserChanges = New Users_FromFrmMods
                For Each item As Integer In lv.SelectedIndices
                    Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                    Dim machine As String = lv.Items(item).SubItems(1).Text
                    machine = Mid(machine, 3, machine.Length)
                    Dim us As String = lv.Items(item).Text
                    If UserChanges.GrantLocalUserDialinAccess(machine, us, False) Then
                    End If
                Next
                fr.Show()

            End If
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Grants dial-in access by passing True, with the same domain and local routing as
    ''' ChgDomUserdenyDialin.
    ''' </summary>
    Private Sub ChgDomUserGrantDialin(ByVal sender As Object, ByVal e As System.EventArgs)

        Try

            Dim lv As ListView
            If Me.ListView1.Visible Then
                lv = Me.ListView1
            Else
                lv = Me.ListView2
            End If

            If lv.SelectedItems.Count = 0 Then
                Exit Sub
            End If
            If IsDomainUser() Then
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                For Each item As Integer In lv.SelectedIndices
                    Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                    If UserChanges.GrantDomainUserDialinAccess(userldappath, True) Then

                    Else

                    End If
                Next
                fr.Show()
            Else
                ' local user
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                For Each item As Integer In lv.SelectedIndices
                    Dim userldappath As String = GetUserLDAPPathfromIndex(item)
                    Dim machine As String = lv.Items(item).SubItems(1).Text
                    machine = Mid(machine, 3, machine.Length)
                    Dim us As String = lv.Items(item).Text
                    If UserChanges.GrantLocalUserDialinAccess(machine, us, True) Then
                    Else

                    End If
                Next
                fr.Show()

            End If
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Puts the given account name in place of the %USERNAME% token. Matching is done on an
    ''' upper-cased copy of src, so the token is found in any letter case; if an exception occurs,
    ''' src is returned unchanged.
    ''' </summary>
    Private Function ReplaceUsername(ByVal src As String, ByVal usr As String) As String
        Dim ptrn As Integer = InStr(src.ToUpper, "%USERNAME%")
        Try
            Dim dest As String = src.ToUpper.Replace("%USERNAME%", usr)
            Return dest
        Catch ex As Exception
            Return src
        End Try
    End Function


End Class
