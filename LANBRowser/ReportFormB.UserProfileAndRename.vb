' Event handlers that apply bulk account edits to whichever list view is on screen: profile path,
' script, Terminal Services settings, and renames of users and groups. Each handler exits when
' nothing is selected and most read a value with InputBox. Each then walks SelectedIndices, turns
' every row into a directory path with GetUserLDAPPathfromIndex or GetGroupLDAPPathfromIndex, and
' hands that path to a method of Users_FromFrmMods. Before the loop, every handler assigns new
' instances to the shared fields fr and UserChanges. Me.IsDomainUser picks between domain and
' local routines where they differ, and results are written back to the rows as new text or an
' icon.
Option Strict Off
Option Explicit On
Imports System.DirectoryServices
Imports System.IO
Imports System.Management

Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Sets a new profile path on every selected account. The template is asked for once. If it
    ''' contains %USERNAME%, the template and each row's text are passed to ReplaceUsername, so each
    ''' account can get its own path; otherwise the same string goes to all. Domain sessions call
    ''' DomainUserChgProfile and local ones call LocalUserChgProfile.
    ''' </summary>
    Private Sub ChgProfilePathUser(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim strProfilepath As String
        Dim ALDAPPath As String
        Dim MyResult As Boolean
        Dim j As Integer
        Dim i As Integer
        Dim gg As Integer
        Dim strlogin As String
        Dim tstr As String
        Dim strline As String
        Dim UserLDAPPath As String
        Dim llvs As ListView
        Dim Ub As Boolean

        Try
            ' ListView2 is used whenever ListView1 is hidden; every handler below starts with this
            ' same choice.
            If ListView1.Visible Then
                llvs = ListView1
            Else
                llvs = ListView2
            End If

            If llvs.SelectedItems.Count = 0 Then Exit Sub
            'check to see if user entered %username% as the account username
            strProfilepath = InputBox("Enter the new profile path", "Change profile path")
            ' InputBox returns an empty string on Cancel, so cancelling and entering nothing both
            ' end the handler before anything is changed.
            If strProfilepath.Length = 0 Then Exit Sub
            ' InStr is 1-based and returns 0 when the text is absent. Upper-casing first lets
            ' %username% or %UserName% match too; Ub is decided once for the whole batch.
            i = InStr(strProfilepath.ToUpper, "%USERNAME%")
            Ub = False
            If i > 0 Then Ub = True

            If Me.IsDomainUser Then

                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                For Each j In llvs.SelectedIndices
                    ALDAPPath = GetUserLDAPPathfromIndex(j)
                    ' strline is reset to the raw template on each pass, so a substitution made
                    ' for one row never carries into the next.
                    strline = strProfilepath

                    strlogin = llvs.Items(j).Text
                    If Ub Then strline = ReplaceUsername(strProfilepath, strlogin)
                    MyResult = UserChanges.DomainUserChgProfile(ALDAPPath, strline)
                Next j
                fr.Show()
            Else
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                For Each gg In llvs.SelectedIndices
                    UserLDAPPath = GetUserLDAPPathfromIndex(gg)
                    tstr = llvs.Items(gg).Text
                    strline = strProfilepath
                    If Ub Then strline = ReplaceUsername(strProfilepath, tstr)
                    MyResult = UserChanges.LocalUserChgProfile(UserLDAPPath, strline)
                Next gg
                fr.Show()

            End If

        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the same script value to every selected account, with no per-user substitution. It
    ''' uses ChangeDomainUserScript or ChangeLocalUserScript depending on IsDomainUser.
    ''' </summary>
    Private Sub ChgScriptUser(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim strScript As String
        Dim ALDAPPath As String
        Dim j As Integer
        Dim gg As Integer
        Dim UserLDAPPath As String
        Dim MyResult As Boolean
        Dim llvs As ListView

        Try
            If ListView1.Visible Then
                llvs = ListView1
            Else
                llvs = ListView2
            End If
            If llvs.SelectedItems.Count = 0 Then Exit Sub
            strScript = InputBox("Enter the script to change", "Change Script")
            If strScript.Length = 0 Then Exit Sub

            If Me.IsDomainUser Then
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                For Each j In llvs.SelectedIndices
                    ALDAPPath = GetUserLDAPPathfromIndex(j)
                    MyResult = UserChanges.ChangeDomainUserScript(ALDAPPath, strScript)
                Next j
                fr.Show()
            Else
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods

                For Each gg In llvs.SelectedIndices
                    UserLDAPPath = GetUserLDAPPathfromIndex(gg)


                    MyResult = UserChanges.ChangeLocalUserScript(UserLDAPPath, strScript)
                Next gg
                fr.Show()
            End If
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Renames each selected group. The prompt sits inside the loop, so a multi-row selection asks
    ''' once per valid row, and an empty answer skips only that row.
    ''' </summary>
    Private Sub RenameGlobalGroups(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim gn As Integer
        Dim llvs As ListView

        Dim NewName As String
        Dim strLDAPPath As String
        Dim tLDAPPath As String
        Dim ar() As String
        Dim MyResult As Boolean

        Try
            If ListView1.Visible Then
                llvs = ListView1
            Else
                llvs = ListView2
            End If
            If llvs.SelectedItems.Count = 0 Then Exit Sub
            fr = New frmResponse
            UserChanges = New Users_FromFrmMods

            For Each gn In llvs.SelectedIndices
                strLDAPPath = GetGroupLDAPPathfromIndex(gn)
                ' If a row's looked-up path is empty, a message naming the row is shown and the
                ' loop moves on to the next row.
                If strLDAPPath.Length = 0 Then
                    MsgBox("Group " & llvs.Items(gn).Text & " is not valid")
                Else

                    NewName = InputBox("Enter new name", "Rename Group")
                    If NewName.Length > 0 Then
                        tLDAPPath = strLDAPPath
                        ar = tLDAPPath.Split("/")
                        tLDAPPath = Mid(tLDAPPath, 1, tLDAPPath.Length - (ar(ar.Length - 1).Length + 1))
                        ' Only paths containing LDAP: (checked case-insensitively) get the CN=
                        ' prefix on the new name; other paths receive the name as typed.
                        If InStr(strLDAPPath.ToUpper, "LDAP:") > 0 Then
                            NewName = "CN=" & NewName
                        End If


                        MyResult = UserChanges.RenameGlobalGroups(tLDAPPath, strLDAPPath, NewName)
                        If MyResult Then
                            ' The CN= prefix is removed again before the name goes into the list.
                            ' Mid$ from position 4 drops the three prefix characters, so CN=Sales
                            ' becomes Sales. This runs for any name beginning with CN=, including
                            ' one typed for a non-LDAP path.
                            If InStr(NewName.ToUpper, "CN=") = 1 Then
                                NewName = Mid$(NewName, 4, NewName.Length)
                            End If
                            ' The row text changes only when the rename call returned True, so a
                            ' failed rename leaves the old name visible.
                            llvs.Items(gn).Text = NewName
                        End If
                    End If
                End If


            Next gn
            fr.Show()


        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try
    End Sub

    '08-08-2007 include local users
    Private Sub RenameGENUser(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Renames selected users of either kind. If any selected row carries image 17, the whole
        ' batch is refused with a message before any prompt appears. Otherwise each row is sent
        ' down the local or the domain branch according to its second column.
        Dim j As Integer
        Dim llvs As ListView
        Dim strLDAPPath As String
        Dim NewName As String

        Dim MyResult As Boolean
        Dim tLDAPPath As String
        Dim AReq As Boolean
        Dim strLoginName As String
        Dim i As Integer
        Dim tstr As String
        Dim ar() As String
        Dim ILocalUser As Boolean

        Try

            If ListView1.Visible Then
                llvs = ListView1
            Else
                llvs = ListView2
            End If
            If llvs.SelectedItems.Count = 0 Then Exit Sub
            ' check to see if any local users are selected

            AReq = False
            ' The image check has its own Try with an empty Catch, so an exception while scanning
            ' the selection is ignored and renaming continues.
            Try
                ILocalUser = True
                For Each j In llvs.SelectedIndices
                    If llvs.Items(j).ImageIndex = 17 Then
                        ILocalUser = False
                        Exit For
                    End If

                Next j
                If Not ILocalUser Then
                    MsgBox("You selected an invalid item.  Please try again")
                    Exit Sub
                End If

            Catch ex As Exception

            End Try
            fr = New frmResponse
            UserChanges = New Users_FromFrmMods

            For Each j In llvs.SelectedIndices
                ' The second column holds the login name. A value starting with \\ takes the local
                ' rename, which strips the last path segment and uses no CN= prefix. Anything else
                ' takes the domain rename.
                strLoginName = llvs.Items(j).SubItems(1).Text
                If InStr(strLoginName.ToUpper, "\\") = 1 Then
                    strLDAPPath = GetUserLDAPPathfromIndex(j)
                    NewName = InputBox("Enter new name", "Rename User")
                    If NewName.Length > 0 Then
                        tLDAPPath = strLDAPPath
                        ar = tLDAPPath.Split("/")
                        tLDAPPath = Mid$(tLDAPPath, 1, tLDAPPath.Length - (ar(ar.Length - 1).Length + 1))

                        ' AReq records that at least one rename was attempted. fr is shown at the
                        ' end only in that case, so cancelling every prompt opens nothing.
                        AReq = True
                        MyResult = UserChanges.RenameLocalUser(tLDAPPath, strLDAPPath, NewName)

                        If MyResult Then
                            llvs.Items(j).Text = NewName
                        End If
                    End If
                Else
                    strLDAPPath = GetUserLDAPPathfromIndex(j)
                    NewName = InputBox("Enter new name", "Rename User")
                    If NewName.Length > 0 Then
                        tstr = strLDAPPath
                        tstr = Mid$(tstr, 8, tstr.Length)
                        AReq = True

                        tLDAPPath = strLDAPPath
                        i = InStr(strLDAPPath, "DC=")

                        If i > 0 Then
                            tLDAPPath = Mid$(tLDAPPath, i, tLDAPPath.Length)
                            tLDAPPath = tLDAPPath.Replace(",DC=", ".")
                            tLDAPPath = "LDAP://" & Mid$(tLDAPPath, 4, tLDAPPath.Length)
                            ar = tstr.Split("/")

                            If InStr(strLDAPPath.ToUpper, "LDAP:") > 0 Then
                                NewName = "CN=" & NewName
                            End If


                            MyResult = UserChanges.RenameDomainUser(tLDAPPath, strLDAPPath, NewName)
                            If MyResult Then
                                ' As in the group rename, the CN= prefix added for LDAP paths is
                                ' stripped before the new name is written to the row.
                                If InStr(NewName.ToUpper, "CN=") = 1 Then
                                    NewName = Mid$(NewName, 4, NewName.Length)
                                End If
                                llvs.Items(j).Text = NewName
                            End If

                        End If

                    End If

                End If

            Next j
            If AReq Then fr.Show()
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the same domain rename as the non-\\ branch of RenameGENUser to every selected row.
    ''' It skips the image-17 and login-name checks, and it shows fr even when every prompt was
    ''' cancelled.
    ''' </summary>
    Private Sub RenameDomainUser(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' renames domain users Only
        Dim strLDAPPath As String
        Dim NewName As String
        Dim j As Integer
        Dim MyResult As Boolean
        Dim tLDAPPath As String
        Dim i As Integer
        Dim tstr As String
        Dim llvs As ListView

        Dim ar() As String
        Try

            If ListView1.Visible Then
                llvs = ListView1
            Else
                llvs = ListView2
            End If
            If llvs.SelectedItems.Count = 0 Then Exit Sub

            fr = New frmResponse
            UserChanges = New Users_FromFrmMods

            For Each j In llvs.SelectedIndices


                strLDAPPath = GetUserLDAPPathfromIndex(j)
                NewName = InputBox("Enter new name", "Rename User")
                If NewName.Length > 0 Then
                    tstr = strLDAPPath
                    tstr = Mid$(tstr, 8, tstr.Length)

                    tLDAPPath = strLDAPPath
                    ' Rows whose path has no upper-case DC= are passed over without a message and
                    ' keep their old name.
                    i = InStr(strLDAPPath, "DC=")
                    If i > 0 Then
                        tLDAPPath = Mid$(tLDAPPath, i, tLDAPPath.Length)
                        tLDAPPath = tLDAPPath.Replace(",DC=", ".")
                        tLDAPPath = "LDAP://" & Mid$(tLDAPPath, 4, tLDAPPath.Length)
                        ar = tstr.Split("/")

                        If InStr(strLDAPPath.ToUpper, "LDAP:") > 0 Then
                            NewName = "CN=" & NewName
                        End If
                        MyResult = UserChanges.RenameDomainUser(tLDAPPath, strLDAPPath, NewName)

                        If MyResult Then
                            If InStr(NewName.ToUpper, "CN=") = 1 Then
                                NewName = Mid$(NewName, 4, NewName.Length)
                            End If
                            llvs.Items(j).Text = NewName
                        End If
                    End If
                End If

            Next j
            fr.Show()
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Local-only rename. The parent is the path minus its last '/' segment, the new name is passed
    ''' without a CN= prefix, and the name is written to the row unchanged on success.
    ''' </summary>
    Private Sub RenameLocalUser(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' renames local users Only
        Dim j As Integer
        Dim llvs As ListView
        Dim strLDAPPath As String
        Dim NewName As String

        Dim MyResult As Boolean
        Dim tLDAPPath As String


        Dim ar() As String
        Try

            If ListView1.Visible Then
                llvs = ListView1
            Else
                llvs = ListView2
            End If
            If llvs.SelectedItems.Count = 0 Then Exit Sub
            fr = New frmResponse
            UserChanges = New Users_FromFrmMods

            For Each j In llvs.SelectedIndices

                strLDAPPath = GetUserLDAPPathfromIndex(j)
                NewName = InputBox("Enter new name", "Rename User")
                If NewName.Length > 0 Then


                    tLDAPPath = strLDAPPath
                    ar = tLDAPPath.Split("/")
                    tLDAPPath = Mid$(tLDAPPath, 1, tLDAPPath.Length - (ar(ar.Length - 1).Length + 1))

                    MyResult = UserChanges.RenameLocalUser(tLDAPPath, strLDAPPath, NewName)

                    If MyResult Then
                        llvs.Items(j).Text = NewName
                    End If

                End If
            Next j

            fr.Show()

        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try

    End Sub

    '09-10-15
    Private Sub TermServ_Profpath(ByVal Sender As System.Object, ByVal e As System.EventArgs)

        ' Terminal Services counterpart of ChgProfilePathUser, with the same %USERNAME% handling.
        ' Both branches call ChgTermServProfilepath. Each row's icon is set to image 1 on success
        ' and image 0 on failure, so the list shows per-account results.
        Dim strProfilepath As String
        Dim MyResult As Boolean
        Dim j As Integer
        Dim ALDAPPath As String
        Dim strline As String
        Dim strlogin As String
        Dim i As Integer
        Dim ap As Boolean
        Dim tst As String
        Dim llvs As ListView

        If ListView1.Visible Then
            llvs = ListView1
        Else
            llvs = ListView2
        End If

        ' Here the selection check runs before the Try. Exceptions inside the Try go to the log
        ' rather than to a message box.
        If llvs.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        ap = False
        Try
            strProfilepath = InputBox("Enter the new TS profile path", "Change Terminal Services profile path")
            If strProfilepath.Length = 0 Then Exit Sub

            ' The %USERNAME% search is done once, case-insensitively, and ap then applies to every
            ' row.
            i = InStr(strProfilepath.ToUpper, "%USERNAME%")
            'check to see if user entered %username% as the account username

            If i > 0 Then ap = True

            If Me.IsDomainUser Then
                fr = New frmResponse
                ' fr is shown before the loop here, unlike the profile, script and rename
                ' handlers, which show it after.
                fr.Show()
                UserChanges = New Users_FromFrmMods

                For Each j In llvs.SelectedIndices
                    ALDAPPath = GetUserLDAPPathfromIndex(j)
                    strlogin = llvs.Items(j).Text
                    strline = strProfilepath
                    If ap Then strline = ReplaceUsername(strProfilepath, strlogin)
                    MyResult = UserChanges.ChgTermServProfilepath(ALDAPPath, strline)
                    If MyResult Then
                        llvs.Items(j).ImageIndex = 1
                    Else
                        llvs.Items(j).ImageIndex = 0
                    End If
                Next j
            Else
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods
                ' if user selects a window's user

                For Each j In llvs.SelectedIndices
                    ALDAPPath = GetUserLDAPPathfromIndex(j)


                    tst = llvs.Items(j).Text
                    strline = strProfilepath
                    If ap Then strline = ReplaceUsername(strProfilepath, tst)
                    MyResult = UserChanges.ChgTermServProfilepath(ALDAPPath, strline)
                    If MyResult Then
                        llvs.Items(j).ImageIndex = 1
                    Else
                        llvs.Items(j).ImageIndex = 0
                    End If
                Next j
            End If

        Catch ex As Exception
            ' When an exception stops the loop, rows already processed keep their new icon and
            ' later rows are left unchanged. Nothing is shown to the user.
            GLobals.ZAddtolog("TermServ: Profilepath warning " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the Terminal Services start program without prompting. strPath stays String.Empty,
    ''' and that empty value is passed to ChgTermServStartProgram for every selected account.
    ''' </summary>
    Private Sub TermServ_ClearStartProgram(ByVal Sender As System.Object, ByVal e As System.EventArgs)

        Dim strPath As String = String.Empty
        Dim MyResult As Boolean
        Dim j As Integer
        Dim ALDAPPath As String
        Dim llvs As ListView

        If ListView1.Visible Then
            llvs = ListView1
        Else
            llvs = ListView2
        End If

        If llvs.SelectedItems.Count = 0 Then Exit Sub

        Try

            If Me.IsDomainUser Then

                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods
                For Each j In llvs.SelectedIndices
                    ALDAPPath = GetUserLDAPPathfromIndex(j)
                    MyResult = UserChanges.ChgTermServStartProgram(ALDAPPath, strPath)
                    If MyResult Then
                        llvs.Items(j).ImageIndex = 1
                    Else
                        llvs.Items(j).ImageIndex = 0
                    End If
                Next j
            Else
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods

                For Each j In llvs.SelectedIndices
                    ALDAPPath = GetUserLDAPPathfromIndex(j)
                    MyResult = UserChanges.ChgTermServStartProgram(ALDAPPath, strPath)
                    If MyResult Then
                        llvs.Items(j).ImageIndex = 1
                    Else
                        llvs.Items(j).ImageIndex = 0
                    End If
                Next j
            End If

        Catch ex As Exception
            GLobals.ZAddtolog("TermServClearstartprogram warning " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The entry is passed to ChgTermServStartProgramStartin, which sets each account's start
    ''' program working directory.
    ''' </summary>
    Private Sub TermServ_StartProgramInitialDirectory(ByVal Sender As System.Object, ByVal e As System.EventArgs)

        Dim strPath As String = String.Empty
        Dim MyResult As Boolean
        Dim j As Integer
        Dim ALDAPPath As String
        Dim llvs As ListView

        If ListView1.Visible Then
            llvs = ListView1
        Else
            llvs = ListView2
        End If

        If llvs.SelectedItems.Count = 0 Then Exit Sub

        Try

            strPath = InputBox("Enter the new Terminal services start program working directory", "Change Terminal Services home drive")
            ' Unlike ClearStartProgram, an empty reply here ends the handler, so this prompt
            ' cannot be used to blank the directory.
            If strPath.Length = 0 Then Exit Sub


            ' Both branches make the same call, as in the other Terminal Services handlers;
            ' IsDomainUser only selects which identical loop runs.
            If Me.IsDomainUser Then
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods
                For Each j In llvs.SelectedIndices
                    ALDAPPath = GetUserLDAPPathfromIndex(j)
                    MyResult = UserChanges.ChgTermServStartProgramStartin(ALDAPPath, strPath)
                    If MyResult Then
                        llvs.Items(j).ImageIndex = 1
                    Else
                        llvs.Items(j).ImageIndex = 0
                    End If
                Next j
            Else
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods
                For Each j In llvs.SelectedIndices
                    ALDAPPath = GetUserLDAPPathfromIndex(j)
                    MyResult = UserChanges.ChgTermServStartProgramStartin(ALDAPPath, strPath)
                    If MyResult Then
                        llvs.Items(j).ImageIndex = 1
                    Else
                        llvs.Items(j).ImageIndex = 0
                    End If
                Next j
            End If

        Catch ex As Exception
            GLobals.ZAddtolog("TermServ_startProgramInitialDirectory warning " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets one start program for all selected accounts through the same ChgTermServStartProgram
    ''' that the clear handler uses. Only a non-empty value is accepted, and icons 1 and 0 mark
    ''' success and failure per row.
    ''' </summary>
    Private Sub TermServ_StartProgram(ByVal Sender As System.Object, ByVal e As System.EventArgs)

        Dim strPath As String = String.Empty
        Dim MyResult As Boolean
        Dim j As Integer
        Dim ALDAPPath As String
        Dim llvs As ListView

        If ListView1.Visible Then
            llvs = ListView1
        Else
            llvs = ListView2
        End If

        If llvs.SelectedItems.Count = 0 Then Exit Sub

        Try

            strPath = InputBox("Enter the new Terminal services start program", "Change Terminal Services home drive")
            If strPath.Length = 0 Then Exit Sub


            If Me.IsDomainUser Then
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods
                For Each j In llvs.SelectedIndices
                    ALDAPPath = GetUserLDAPPathfromIndex(j)
                    MyResult = UserChanges.ChgTermServStartProgram(ALDAPPath, strPath)
                    If MyResult Then
                        llvs.Items(j).ImageIndex = 1
                    Else
                        llvs.Items(j).ImageIndex = 0
                    End If
                Next j
            Else
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods
                For Each j In llvs.SelectedIndices
                    ALDAPPath = GetUserLDAPPathfromIndex(j)
                    MyResult = UserChanges.ChgTermServStartProgram(ALDAPPath, strPath)
                    If MyResult Then
                        llvs.Items(j).ImageIndex = 1
                    Else
                        llvs.Items(j).ImageIndex = 0
                    End If
                Next j
            End If

        Catch ex As Exception
            GLobals.ZAddtolog("TermServ_startProgram warning " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Prompts until the reply looks like a drive letter, then writes it as the Terminal Services
    ''' home drive of each selected account, marking each row's icon with the result.
    ''' </summary>
    Private Sub TermServ_Homedrive(ByVal Sender As System.Object, ByVal e As System.EventArgs)

        Dim strPath As String = String.Empty
        Dim MyResult As Boolean
        Dim j As Integer
        Dim ALDAPPath As String
        Dim AR As Boolean
        Dim llvs As ListView

        If ListView1.Visible Then
            llvs = ListView1
        Else
            llvs = ListView2
        End If
        If llvs.SelectedItems.Count = 0 Then Exit Sub
        AR = False
        Try
            ' AR becomes True only for replies shorter than 3 characters whose first character,
            ' after upper-casing, is a letter A to Z. H, h and H: pass. 1: and H:\ fail, and the
            ' prompt repeats. An empty reply or Cancel leaves the handler.
            Do Until AR
                strPath = InputBox("Enter the new Terminal services home drive", "Change Terminal Services home drive")
                If strPath.Length = 0 Then Exit Sub
                AR = strPath.ToUpper.Length < 3 And InStr("ABCDEFGHIJKLMNOPQRSTUVWXYZ", Mid$(strPath.ToUpper, 1, 1)) > 0
            Loop
            ' Without a colon, only the first character is kept and a colon is added, so h becomes
            ' h: and HX becomes H:. The letter keeps the case it was typed in, because only the
            ' test used ToUpper.
            If InStr(strPath, ":") = 0 Then strPath = Mid$(strPath, 1, 1) & ":"

            If Me.IsDomainUser Then
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods
                For Each j In llvs.SelectedIndices
                    ALDAPPath = GetUserLDAPPathfromIndex(j)
                    MyResult = UserChanges.ChgTermServHomedrive(ALDAPPath, strPath)
                    If MyResult Then
                        llvs.Items(j).ImageIndex = 1
                    Else
                        llvs.Items(j).ImageIndex = 0
                    End If
                Next j
            Else
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods
                For Each j In llvs.SelectedIndices
                    ALDAPPath = GetUserLDAPPathfromIndex(j)
                    MyResult = UserChanges.ChgTermServHomedrive(ALDAPPath, strPath)
                    If MyResult Then
                        llvs.Items(j).ImageIndex = 1
                    Else
                        llvs.Items(j).ImageIndex = 0
                    End If
                Next j
            End If

        Catch ex As Exception
            ' As in the other Terminal Services handlers, a failure is logged with the handler's
            ' name and the remaining rows are left untouched.
            GLobals.ZAddtolog("TermServ_homedrive warning " & ex.Message)
        End Try

    End Sub


End Class
