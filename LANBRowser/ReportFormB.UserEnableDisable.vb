' Event handlers on the report form that change user accounts: disabling, enabling, deleting and
' unlocking them, and changing their terminal server logon permission and terminal services home
' directory. Each handler acts on the rows selected in ListView1 when it is visible, otherwise in
' ListView2, and stops at once when nothing is selected. It then stores a new frmResponse in the
' shared fr field and a new Users_FromFrmMods in UserChanges. For each row it resolves a directory
' path with GetUserLDAPPathfromIndex, calls one UserChanges method, and records the outcome by
' setting the row's ImageIndex. The choice between domain and local calls is made either once for
' the whole selection by IsDomainUser, or row by row from whether the second column contains "\\".
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.DirectoryServices.DirectorySearcher
Imports System.DirectoryServices
Imports ActiveDs
Imports System.ServiceProcess
Imports System.Management
Imports System.IO

Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form

#Region " UsrControls "

#Region "User Profile Paths"

    ''' <summary>
    ''' Prompts once for a terminal services home directory and applies it to each selected row.
    ''' When the path holds %USERNAME%, each row's name is substituted in. A successful change gives
    ''' the row image 1 and a failed one image 0.
    ''' </summary>
    Private Sub TermServ_homedir(ByVal Sender As Object, ByVal e As EventArgs)
        Dim lvwTemp As ListView
        If ListView1.Visible = True Then
            lvwTemp = ListView1
        Else
            lvwTemp = ListView2
        End If
        If lvwTemp.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim tspath As String
        ' InputBox returns an empty string when the prompt is cancelled or left blank, and the
        ' next line treats that as a request to stop.
        tspath = InputBox("Enter the new Terminal services home directory", "Change Terminal Services home directory")
        If tspath.Length = 0 Then Exit Sub
        Dim x As Integer
        Dim changeEach As Boolean
        ' Because the input is upper-cased before the search, "%username%" and "%UserName%" also
        ' set changeEach. InStr is 1-based and returns 0 when the token is absent, so any x above
        ' 0 means the token was found.
        x = InStr(tspath.ToUpper, "%USERNAME%")
        changeEach = False
        If x > 0 Then
            changeEach = True
        End If

        Try
            ' The domain and non-domain blocks carry out the same steps; IsDomainUser only decides
            ' which block runs.
            If IsDomainUser() Then
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods
                Dim i As Integer
                Dim newhome As String
                Dim dpath As String
                Dim u As Object
                ' A single Try surrounds the whole loop, so one exception stops it. Rows after the
                ' failing one keep their old image, and the error only reaches the log.
                For Each i In lvwTemp.SelectedIndices
                    dpath = GetUserLDAPPathfromIndex(i)
                    u = lvwTemp.Items(i).Text
                    newhome = tspath
                    If changeEach = True Then
                        ' ReplaceUsername always receives the original input, never the previous
                        ' row's result, so every row's path is built from the template that still
                        ' holds the token. Without the token, each row gets the typed path
                        ' unchanged.
                        newhome = ReplaceUsername(tspath, u)
                    End If
                    If UserChanges.ChgTermServHomedir(dpath, newhome) Then
                        lvwTemp.Items(i).ImageIndex = 1
                    Else
                        lvwTemp.Items(i).ImageIndex = 0
                    End If
                Next
            Else
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods
                Dim i As Integer
                Dim dpath As String
                Dim newhome As String
                Dim u As Object
                For Each i In lvwTemp.SelectedIndices
                    dpath = GetUserLDAPPathfromIndex(i)
                    newhome = tspath
                    u = lvwTemp.Items(i).Text
                    If changeEach = True Then
                        newhome = ReplaceUsername(tspath, u)
                    End If
                    If UserChanges.ChgTermServHomedir(dpath, newhome) Then
                        lvwTemp.Items(i).ImageIndex = 1
                    Else
                        lvwTemp.Items(i).ImageIndex = 0
                    End If
                Next
            End If
        Catch ex As Exception
            ZAddtolog("TermServ_homedir warning " & ex.Message)
        End Try

    End Sub

#End Region

#Region "Disable Domain User"


    ''' <summary>
    ''' Disables each selected account. Unlike DisableUser, the choice between domain and local
    ''' handling is made per row from the row's second column, not once through IsDomainUser.
    ''' </summary>
    Private Sub DisableUsers(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lvwTemp As ListView
        If ListView1.Visible = True Then
            lvwTemp = ListView1
        Else
            lvwTemp = ListView2
        End If
        If lvwTemp.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        ' A row showing image 17 makes the whole selection invalid and nothing is changed. Any
        ' error raised during this check is swallowed, and the handler carries on to the changes
        ' below.
        Try
            Dim accountOK1 As Boolean
            accountOK1 = True
            Dim j As Integer
            For Each j In lvwTemp.SelectedIndices
                ' Image 17 is the image DeleteUserS gives a row just before removing it.
                If lvwTemp.Items(j).ImageIndex = 17 Then
                    accountOK1 = False
                    Exit For
                End If
            Next
            If accountOK1 = False Then
                MsgBox("You selected an invalid item.  Please try again")
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try

            fr = New frmResponse
            ' VB array bounds are upper limits, so selection count minus one gives exactly one
            ' slot per selected row. For example, three selected rows give slots 0 to 2.
            Dim items(lvwTemp.SelectedIndices.Count - 1) As Integer
            Dim i As Integer
            ' Fills items from the back. For selected rows 2, 5 and 7 enumerated in that order,
            ' items becomes {7, 5, 2}, so rows are processed from the bottom of the list up.
            i = items.Length - 1
            For Each dindex As Integer In lvwTemp.SelectedIndices
                items(i) = dindex
                i = i - 1
            Next
            UserChanges = New Users_FromFrmMods
            Dim dpath As String
            For i = 0 To items.Length - 1
                dpath = GetUserLDAPPathfromIndex(items(i))
                ' VB string literals have no escapes, so "\\" is two backslash characters. A
                ' second column like "\\PC01" makes InStr return 1 and takes the local branch,
                ' while text without that pair returns 0 and takes the domain branch.
                If InStr(lvwTemp.Items(items(i)).SubItems(1).Text, "\\", CompareMethod.Binary) = 0 Then
                    ' Disabling a domain account passes False to EnableDomainUser. Success sets
                    ' image 0 and failure sets image 1.
                    If UserChanges.EnableDomainUser(dpath, False) Then
                        lvwTemp.Items(items(i)).ImageIndex = 0
                    Else
                        lvwTemp.Items(items(i)).ImageIndex = 1
                    End If
                Else
                    ' The local call is given True to disable, the reverse of the domain flag;
                    ' EnableUsers passes False to re-enable.
                    If UserChanges.EnableLocalUser(dpath, True) Then
                        lvwTemp.Items(items(i)).ImageIndex = 0
                    Else
                        lvwTemp.Items(items(i)).ImageIndex = 1
                    End If
                End If
            Next
            ' The response form is shown only after every row is processed. An exception skips
            ' straight to the log, and the form is not shown.
            fr.Show()
        Catch ex As Exception
            ZAddtolog("DisableUsers warning " & ex.Message)
        End Try

    End Sub

#End Region

#Region "Disable Domain User"


    ''' <summary>
    ''' Applies the same image-17 check as DisableUsers. The domain or local choice is then made
    ''' once for the whole selection by IsDomainUser, and rows are handled in selection order
    ''' because none are removed.
    ''' </summary>
    Private Sub DisableUser(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lvwTemp As ListView
        If ListView1.Visible = True Then
            lvwTemp = ListView1
        Else
            lvwTemp = ListView2
        End If
        If lvwTemp.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Try
            Dim accountOK1 As Boolean
            accountOK1 = True
            Dim j As Integer
            For Each j In lvwTemp.SelectedIndices
                If lvwTemp.Items(j).ImageIndex = 17 Then
                    accountOK1 = False
                    Exit For
                End If
            Next
            If accountOK1 = False Then
                MsgBox("You selected an invalid item.  Please try again")
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            ' In both branches the response form is shown before the first account is changed.
            If IsDomainUser() Then
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods

                Dim i As Integer
                Dim dpath As String
                For Each i In lvwTemp.SelectedIndices
                    dpath = GetUserLDAPPathfromIndex(i)
                    If UserChanges.EnableDomainUser(dpath, False) Then
                        lvwTemp.Items(i).ImageIndex = 0
                    Else
                        lvwTemp.Items(i).ImageIndex = 1
                    End If
                Next
            Else
                fr = New frmResponse
                fr.Show()
                UserChanges = New Users_FromFrmMods
                Dim i As Integer
                Dim dpath As String
                For Each i In lvwTemp.SelectedIndices
                    dpath = GetUserLDAPPathfromIndex(i)
                    ' Only a successful local disable changes the row, giving it image 0. A
                    ' failure leaves the existing image, whereas the domain branch sets image 1.
                    If UserChanges.EnableLocalUser(dpath, True) Then
                        lvwTemp.Items(i).imageindex = 0
                    End If
                Next
            End If
        Catch ex As Exception
            ZAddtolog("DisableUser warning " & ex.Message)
        End Try

    End Sub

#End Region

#Region "Disallow logon to Terminal Server"


    ''' <summary>
    ''' Denies terminal server logon to each selected user. Domain accounts are addressed by LDAP
    ''' path, and local ones by a computer name and user name taken from the row.
    ''' </summary>
    Private Sub DisAllowTSAccess(ByVal Sender As Object, ByVal e As EventArgs)
        Dim lvwTemp As ListView
        If ListView1.Visible = True Then
            lvwTemp = ListView1
        Else
            lvwTemp = ListView2
        End If
        If lvwTemp.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Try
            If IsDomainUser() Then
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                Dim i As Integer
                Dim dpath As String
                For Each i In lvwTemp.SelectedIndices
                    dpath = GetUserLDAPPathfromIndex(i)
                    ' Success gives image 0 and failure image 1. AllowTSAccess uses the same
                    ' mapping even though it grants access.
                    If UserChanges.ChgTermservAllowLogintoTermServ(dpath, False) Then
                        lvwTemp.Items(i).ImageIndex = 0
                    Else
                        lvwTemp.Items(i).ImageIndex = 1
                    End If
                Next
                fr.Show()
            Else
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                Dim i As Integer
                Dim computer As String
                Dim username As String
                For Each i In lvwTemp.SelectedIndices
                    ' The second column supplies the computer and the row text supplies the
                    ' account name; this branch never resolves an LDAP path.
                    computer = lvwTemp.Items(i).SubItems(1).Text
                    username = lvwTemp.Items(i).Text
                    If UserChanges.ChgTermservAllowLogintoTermServLocal(computer, username, False) Then
                        lvwTemp.Items(i).ImageIndex = 0
                    Else
                        lvwTemp.Items(i).ImageIndex = 1
                    End If
                Next
                fr.Show()
            End If
        Catch ex As Exception
            ZAddtolog("DisaallowTS warning " & ex.Message)
        End Try

    End Sub

#End Region

#Region "Enable Terminal Services Access"

    ''' <summary>
    ''' Mirrors DisAllowTSAccess with True passed as the permission flag. The domain or local choice
    ''' comes from IsDomainUser, and the response form is shown after the loop.
    ''' </summary>
    Private Sub AllowTSAccess(ByVal Sender As Object, ByVal e As EventArgs)
        Dim lvwTemp As ListView
        If ListView1.Visible = True Then
            lvwTemp = ListView1
        Else
            lvwTemp = ListView2
        End If
        If lvwTemp.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Try
            If IsDomainUser() Then
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                Dim i As Integer
                Dim dpath As String
                For Each i In lvwTemp.SelectedIndices
                    dpath = GetUserLDAPPathfromIndex(i)
                    If UserChanges.ChgTermservAllowLogintoTermServ(dpath, True) Then
                        lvwTemp.Items(i).ImageIndex = 0
                    Else
                        lvwTemp.Items(i).ImageIndex = 1
                    End If
                Next
                fr.Show()
            Else
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                Dim i As Integer
                Dim computer As String
                Dim username As String
                For Each i In lvwTemp.SelectedIndices
                    computer = lvwTemp.Items(i).SubItems(1).Text
                    username = lvwTemp.Items(i).Text
                    ' The local variant takes the computer and user name read from the row rather
                    ' than a directory path.
                    If UserChanges.ChgTermservAllowLogintoTermServLocal(computer, username, True) Then
                        lvwTemp.Items(i).imageindex = 0
                    Else
                        lvwTemp.Items(i).imageindex = 1
                    End If
                Next
                fr.Show()
            End If
        Catch ex As Exception
            ZAddtolog("AllowTS warning " & ex.Message)
        End Try

    End Sub

#End Region

#Region "Enable Domain User"


    ''' <summary>
    ''' Re-enables each selected account after the image-17 check. As in DisableUsers, each row's
    ''' second column picks the domain or local call, and rows are processed bottom-up from the
    ''' reversed index array.
    ''' </summary>
    Private Sub EnableUsers(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lvwTemp As ListView
        If ListView1.Visible = True Then
            lvwTemp = ListView1
        Else
            lvwTemp = ListView2
        End If
        If lvwTemp.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Try
            Dim accountOK1 As Boolean
            accountOK1 = True
            Dim j As Integer
            For Each j In lvwTemp.SelectedIndices
                If lvwTemp.Items(j).ImageIndex = 17 Then
                    accountOK1 = False
                    Exit For
                End If
            Next
            If accountOK1 = False Then
                MsgBox("You selected an invalid item.  Please try again")
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try

            fr = New frmResponse
            Dim items(lvwTemp.SelectedIndices.Count - 1) As Integer
            Dim i As Integer
            i = items.Length - 1
            For Each dindex As Integer In lvwTemp.SelectedIndices
                items(i) = dindex
                i = i - 1
            Next
            UserChanges = New Users_FromFrmMods
            Dim dpath As String
            For i = 0 To items.Length - 1
                dpath = GetUserLDAPPathfromIndex(items(i))
                If InStr(lvwTemp.Items(items(i)).SubItems(1).Text, "\\", CompareMethod.Binary) = 0 Then
                    ' Passing True enables the domain account, and success sets image 1. A failed
                    ' call leaves the row's image unchanged, since there is no Else branch.
                    If UserChanges.EnableDomainUser(dpath, True) Then
                        lvwTemp.Items(items(i)).ImageIndex = 1
                    End If
                Else
                    ' The local call takes False to enable. Success sets image 1 and failure sets
                    ' image 0.
                    If UserChanges.EnableLocalUser(dpath, False) Then
                        lvwTemp.Items(items(i)).ImageIndex = 1
                    Else
                        lvwTemp.Items(items(i)).ImageIndex = 0
                    End If
                End If
            Next
        Catch ex As Exception
            ZAddtolog("Error changing enabled state." & ex.Message)
        End Try
        ' fr.Show sits outside the Try, so the response form appears even when an exception cut
        ' the loop short. fr is assigned before anything else in that block.
        fr.Show()
    End Sub

#End Region

#Region "Enable Domain User"


    ''' <summary>
    ''' Enables the selected accounts, choosing domain or local handling once for the whole
    ''' selection through IsDomainUser.
    ''' </summary>
    Private Sub EnableUser(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lvwTemp As ListView
        If ListView1.Visible = True Then
            lvwTemp = ListView1
        Else
            lvwTemp = ListView2
        End If
        If lvwTemp.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Try
            Dim accountOK1 As Boolean
            accountOK1 = True
            Dim j As Integer
            For Each j In lvwTemp.SelectedIndices
                If lvwTemp.Items(j).ImageIndex = 17 Then
                    accountOK1 = False
                    Exit For
                End If
            Next
            If accountOK1 = False Then
                MsgBox("You selected an invalid item.  Please try again")
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try

            If IsDomainUser() Then
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                Dim i As Integer
                Dim dpath As String
                For Each i In lvwTemp.SelectedIndices
                    dpath = GetUserLDAPPathfromIndex(i)
                    ' A failed domain enable leaves the image as it was; only success sets image
                    ' 1.
                    If UserChanges.EnableDomainUser(dpath, True) Then
                        lvwTemp.Items(i).ImageIndex = 1
                    End If
                Next
                fr.Show()
            Else
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                Dim i As Integer
                Dim dpath As String
                For Each i In lvwTemp.SelectedIndices
                    dpath = GetUserLDAPPathfromIndex(i)
                    If UserChanges.EnableLocalUser(dpath, False) Then
                        lvwTemp.Items(i).ImageIndex = 1
                    Else
                        lvwTemp.Items(i).ImageIndex = 0
                    End If
                Next
                fr.Show()
            End If
        Catch ex As Exception
            ' Unlike the other handlers, errors here are shown to the user in a message box
            ' instead of being written with ZAddtolog.
            MsgBox("Error changing enable state of user. " & ex.Message)
        End Try
    End Sub

#End Region
#Region "Delete Domain User"


    ''' <summary>
    ''' After the image-17 check and a confirmation prompt, deletes each selected account and
    ''' removes its row. The bottom row goes first so that indices still waiting stay valid.
    ''' </summary>
    Private Sub DeleteUserS(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lvwTemp As ListView
        If ListView1.Visible = True Then
            lvwTemp = ListView1
        Else
            lvwTemp = ListView2
        End If
        If lvwTemp.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Try
            Dim accountOK1 As Boolean
            accountOK1 = True
            Dim j As Integer
            For Each j In lvwTemp.SelectedIndices
                If lvwTemp.Items(j).ImageIndex = 17 Then
                    accountOK1 = False
                    Exit For
                End If
            Next
            If accountOK1 = False Then
                MsgBox("You selected an invalid item.  Please try again")
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try

            ' The dialog offers Yes, No and Cancel, and only Yes continues; No and Cancel both
            ' leave without touching any account.
            If MsgBox("Are you sure you want to delete the selected users?", MsgBoxStyle.YesNoCancel, "Warning") = MsgBoxResult.Yes Then
            Else
                Exit Sub
            End If
            fr = New frmResponse
            Dim items(lvwTemp.SelectedIndices.Count - 1) As Integer
            Dim i As Integer
            ' Reversing matters here because rows are removed. For a selection of 2, 5 and 7,
            ' deleting row 7 first leaves rows 5 and 2 where they were. In ascending order,
            ' removing row 2 would make index 5 point at what was row 6.
            i = items.Length - 1
            For Each dindex As Integer In lvwTemp.SelectedIndices
                items(i) = dindex
                i = i - 1
            Next
            UserChanges = New Users_FromFrmMods
            Dim dpath As String
            For i = 0 To items.Length - 1
                dpath = GetUserLDAPPathfromIndex(items(i))
                ' This row has its own Try, so a failed deletion shows a message box and the loop
                ' moves on to the next row instead of stopping.
                Try
                    If InStr(lvwTemp.Items(items(i)).SubItems(1).Text, "\\", CompareMethod.Binary) = 0 Then
                        If UserChanges.DeleteDomainUser(dpath) Then
                            ' The row is given image 17 and then removed from the list in the same
                            ' step.
                            lvwTemp.Items(items(i)).imageindex = 17
                            lvwTemp.Items.RemoveAt(items(i))
                            ' Setting the slot to -1 marks it as handled, so the sweep below will
                            ' not remove this row again. The failure path and the Catch set it as
                            ' well.
                            items(i) = -1
                        Else
                            lvwTemp.Items(items(i)).imageindex = 1
                            items(i) = -1
                        End If
                    Else
                        If UserChanges.DeleteLocalUser(dpath) Then
                            lvwTemp.Items(items(i)).imageindex = 17
                            lvwTemp.Items.RemoveAt(items(i))
                            items(i) = -1
                        Else
                            lvwTemp.Items(items(i)).imageindex = 1
                            items(i) = -1
                        End If
                    End If
                Catch ex As Exception
                    MsgBox("Error deleting user " & ex.Message)
                    items(i) = -1
                End Try
            Next

            Try
                ' The sweep removes the row for any slot that still holds an index. Errors during
                ' it are swallowed, so the response form is still shown.
                For q As Integer = 0 To items.Length - 1
                    If items(q) <> -1 Then
                        lvwTemp.Items.RemoveAt(items(q))
                    End If
                Next
            Catch as1 As Exception

            End Try

            fr.Show()
        Catch ex As Exception
            ZAddtolog("DeleteUsers warning " & ex.Message)
        End Try

    End Sub

#End Region
#Region "Unlock Domain User"


    ''' <summary>
    ''' Unlocks each selected account, choosing domain or local handling once through IsDomainUser.
    ''' Indices are collected back to front as in the other bulk handlers, and a failed unlock sets
    ''' image 1.
    ''' </summary>
    Private Sub UnlocAcct(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lvwTemp As ListView
        If ListView1.Visible = True Then
            lvwTemp = ListView1
        Else
            lvwTemp = ListView2
        End If
        If lvwTemp.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Try

            If IsDomainUser() Then
                fr = New frmResponse
                Dim items(lvwTemp.SelectedIndices.Count - 1) As Integer
                Dim i As Integer
                i = items.Length - 1
                For Each dindex As Integer In lvwTemp.SelectedIndices
                    items(i) = dindex
                    i = i - 1
                Next
                UserChanges = New Users_FromFrmMods
                Dim dpath As String
                For i = 0 To items.Length - 1
                    dpath = GetUserLDAPPathfromIndex(items(i))
                    If UserChanges.UnlockDomainUser(dpath) Then
                        ' Unlocking changes neither image the report gives a user row (0 disabled,
                        ' 1 enabled), so on success the row keeps its image.
                    Else
                        ' A failed domain unlock sets image 1 whatever the row showed before.
                        lvwTemp.Items(items(i)).ImageIndex = 1
                    End If
                Next
                fr.Show()
            Else
                fr = New frmResponse
                UserChanges = New Users_FromFrmMods
                ' itemsA plays the same role in the local branch that items plays in the domain
                ' branch, holding the selected indices in reverse order.
                Dim itemsA(lvwTemp.SelectedIndices.Count - 1) As Integer
                Dim i As Integer
                i = itemsA.Length - 1
                For Each dindex As Integer In lvwTemp.SelectedIndices
                    itemsA(i) = dindex
                    i = i - 1
                Next
                Dim dpath As String
                For i = 0 To itemsA.Length - 1
                    dpath = GetUserLDAPPathfromIndex(itemsA(i))
                    If UserChanges.UnlockLocalUser(dpath) Then
                        ' Unlocking changes neither image the report gives a user row (0 disabled,
                        ' 1 enabled), so on success the row keeps its image.
                    Else
                        ' A failed local unlock, like a failed domain unlock, gives the row image
                        ' 1.
                        lvwTemp.Items(itemsA(i)).ImageIndex = 1
                    End If
                Next
                fr.Show()
            End If
        Catch ex As Exception
            ' Any exception stops the remaining rows, and the error is only written to the log.
            ZAddtolog("UnlockAccount warning " & ex.Message)
        End Try

    End Sub

#End Region


#End Region

End Class
