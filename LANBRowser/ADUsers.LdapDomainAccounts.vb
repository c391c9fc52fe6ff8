Imports System.DirectoryServices
Imports System.Management
Partial Public Class ADUsers

    ''' <summary>
    ''' Lists every person-type user under the given LDAP path and raises UserDetailWinNTbS once per
    ''' account, with TheDevOrDomain as the search root and the domain column, and TheNumber as the
    ''' task id. Each search hit is re-bound as its own DirectoryEntry and read one attribute at a
    ''' time into a 46-slot string array. A failure while reading one attribute blanks only its own
    ''' slot; a failure for a whole account raises a single error row instead. Any other exception
    ''' only writes to the log.
    ''' </summary>
    Public Shared Sub EnumerateAccountsDetailedB(ByVal TheDevOrDomain As String, ByVal TheNumber As Integer)
        Try
            Dim count As Integer = 0

            Dim dom1 As String
            dom1 = TheDevOrDomain
            Dim newdom As New DirectoryEntry("LDAP://" + TheDevOrDomain)
            Dim srch As New DirectorySearcher(newdom)
            ' Requiring objectCategory=Person as well as objectClass=User keeps computer accounts
            ' out, because in Active Directory computer objects also carry the user object class.
            srch.Filter = "(&(objectClass=User)(objectCategory=Person))"
            ' Setting a page size makes the search paged, so results past the server's per-query
            ' size limit are still returned.
            srch.PageSize = 1000
            ' The collection from FindAll holds unmanaged search resources, so the Using block
            ' releases them even when the loop is left early by Exit For.
            Using results As SearchResultCollection = srch.FindAll
            For Each SR As SearchResult In results
                Dim rpc As ResultPropertyCollection = SR.Properties
                Dim propname As String = "adspath"
                Dim tmp1 As String = ""
                Dim tmp2 As Object
                ' All values of adspath are joined into one string. With the usual single value,
                ' tmp1 is just that path.
                For Each tmp2 In rpc(propname)
                    tmp1 = tmp1 & tmp2
                Next
                Dim binUserDN As String = tmp1 'adspath
                Dim isrid As Boolean = False
                Try
                    ' Each account gets a second bind by its ADsPath, and every attribute below is
                    ' read from this entry rather than from the search result.
                    Using userEntry As New DirectoryEntry(binUserDN)
                    'create array for userdetail
                    Dim userDetailWinNT(45) As String
                    Dim userDetailWinNT2(45) As String
                    ' Only slots 0 to 44 of userDetailWinNTNew are filled. The event passes them
                    ' in slot order but leaves out 11, 13, 18, 20, 22, 25, 26 and 27.
                    Dim userDetailWinNTNew(45) As String
                    userDetailWinNTNew(1) = TheDevOrDomain
                    Try
                        userDetailWinNTNew(0) = userEntry.Properties("name").Value
                    Catch ex As Exception
                        userDetailWinNTNew(0) = ""
                    End Try
                    Try
                        userDetailWinNTNew(2) = userEntry.Properties("description").Value
                    Catch ex As Exception
                        userDetailWinNTNew(2) = ""
                    End Try
                    Try
                        userDetailWinNTNew(3) = userEntry.Properties("department").Value
                    Catch ex As Exception
                        userDetailWinNTNew(3) = ""
                    End Try
                    ' Initials go into a local variable, not a slot, because they are only used to
                    ' build the display name.
                    Dim str1 As String
                    Try
                        str1 = userEntry.Properties("initials").Value
                    Catch ex As Exception
                        str1 = ""
                    End Try
                    Try
                        userDetailWinNTNew(4) = userEntry.Properties("givenName").Value
                    Catch ex As Exception
                        userDetailWinNTNew(4) = ""
                    End Try
                    Try
                        userDetailWinNTNew(5) = userEntry.Properties("fullName").Value
                    Catch ex As Exception
                        userDetailWinNTNew(5) = ""
                    End Try
                    ' Slot 5 is always rebuilt from given name, initials and surname, so whatever
                    ' fullName supplied is replaced. For example, "Ann", "B" and "Cole" give "Ann
                    ' B Cole". If reading sn throws, the surname part is blank and the result is
                    ' "Ann B ".
                    Try

                        userDetailWinNTNew(6) = userEntry.Properties("sn").Value
                        userDetailWinNTNew(5) = userDetailWinNTNew(4) + " " + str1 + " " + userDetailWinNTNew(6)
                    Catch ex As Exception
                        userDetailWinNTNew(6) = ""
                        userDetailWinNTNew(5) = userDetailWinNTNew(4) + " " + str1 + " " + userDetailWinNTNew(6)
                    End Try
                    Try
                        userDetailWinNTNew(7) = userEntry.Properties("middleName").Value
                    Catch ex As Exception
                        userDetailWinNTNew(7) = ""
                    End Try
                    ' A multi-valued attribute returns an array from Value, which cannot be
                    ' converted to String. That conversion lands in the catch and leaves "" in the
                    ' slot.
                    Try
                        Dim o As Object
                        o = userEntry.Properties("userAccountControl").Value
                        Dim i As Long
                        ' Val turns the stored flag word into a number. Each flag test then relies
                        ' on VB treating any nonzero result of And as True.
                        i = Val(o)
                        If (i And ACCOUNTDISABLE) Then
                            userDetailWinNTNew(8) = "Yes" 'Disabled
                        Else
                            userDetailWinNTNew(8) = "No"
                        End If
                        If (i And 16) Then
                            userDetailWinNTNew(9) = "Yes" 'Locked
                        Else
                            userDetailWinNTNew(9) = "No"
                        End If
                        If (i And PASSWD_NOTREQD) Then
                            userDetailWinNTNew(19) = "Yes"
                        Else
                            userDetailWinNTNew(19) = "No"
                        End If

                    Catch ex As Exception
                    End Try
                    Try
                        Dim o As Object
                        o = userEntry.Properties("lastLogon").Value
                        If Not o Is Nothing Then
                            ' If lastLogon is absent, the slot stays Nothing rather than "".
                            userDetailWinNTNew(10) = GetDatefromLarge(o)
                        End If
                    Catch ex As Exception
                        userDetailWinNTNew(10) = ""
                    End Try

                    ' Slot 11 is always empty and is not passed to the event.
                    userDetailWinNTNew(11) = ""
                    Try
                        Dim o As Object
                        o = userEntry.Properties("badPasswordTime").Value()
                        userDetailWinNTNew(12) = GetDatefromLarge(o)
                    Catch ex As Exception
                        userDetailWinNTNew(12) = ""
                    End Try
                    Try
                        userDetailWinNTNew(13) = userEntry.Properties("badLoginAddress").Value
                    Catch ex As Exception
                        userDetailWinNTNew(13) = ""
                    End Try
                    Try
                        userDetailWinNTNew(14) = userEntry.Properties("badPwdCount").Value
                    Catch ex As Exception
                        userDetailWinNTNew(14) = ""
                    End Try
                    Try
                        Dim o As Object
                        o = userEntry.Properties("accountExpires").Value
                        userDetailWinNTNew(15) = GetDatefromLarge(o, True)
                    Catch ex As Exception
                        userDetailWinNTNew(15) = ""
                    End Try
                    Dim Data As Object
                    Try
                        Data = userEntry.Properties("passwordExpirationDate").Value
                        userDetailWinNTNew(16) = GetDatefromLarge(Data)
                    Catch ex As Exception
                        userDetailWinNTNew(16) = ""
                    End Try
                    Try
                        Data = userEntry.Properties("passwordLastChanged").Value
                        userDetailWinNTNew(17) = GetDatefromLarge(Data)
                    Catch ex As Exception
                        userDetailWinNTNew(17) = ""
                    End Try

                    Try
                        userDetailWinNTNew(18) = userEntry.Properties("passwordMinimumLength").Value
                    Catch ex As Exception
                        userDetailWinNTNew(18) = ""
                    End Try
                    Try
                        userDetailWinNTNew(20) = userEntry.Properties("requireUniquePassword").Value
                    Catch ex As Exception
                        userDetailWinNTNew(20) = ""
                    End Try
                    Try
                        userDetailWinNTNew(21) = userEntry.Properties("homeDirectory").Value
                    Catch ex As Exception
                        userDetailWinNTNew(21) = ""
                    End Try
                    Try
                        userDetailWinNTNew(22) = userEntry.Properties("loginHours").Value
                    Catch ex As Exception
                        userDetailWinNTNew(22) = ""
                    End Try
                    Try
                        userDetailWinNTNew(23) = userEntry.Properties("scriptPath").Value
                    Catch ex As Exception
                        userDetailWinNTNew(23) = ""
                    End Try
                    Try
                        userDetailWinNTNew(24) = userEntry.Properties("userWorkstations").Value

                    Catch ex As Exception
                        userDetailWinNTNew(24) = ""
                    End Try
                    Try
                        userDetailWinNTNew(25) = userEntry.Properties("maxLogins").Value
                    Catch ex As Exception
                        userDetailWinNTNew(25) = ""
                    End Try
                    Try
                        userDetailWinNTNew(26) = userEntry.Properties("graceLoginsRemaining").Value
                    Catch ex As Exception
                        userDetailWinNTNew(26) = ""
                    End Try
                    ' The primary group RID is read first but is used only later, in the fallback
                    ' that runs when memberOf cannot be read. An unreadable value gives 0.
                    Dim rid As String
                    Dim ri As Integer
                    Try
                        rid = userEntry.Properties("primaryGroupID").Value
                        ri = Val(rid)
                    Catch ex As Exception
                        ri = 0
                    End Try
                    Try
                        userDetailWinNTNew(27) = userEntry.Properties("graceLoginsAllowed").Value
                    Catch ex As Exception
                        userDetailWinNTNew(27) = ""
                    End Try

                    Try
                        userDetailWinNTNew(28) = userEntry.Properties("ProfilePath").Value
                    Catch ex As Exception
                        userDetailWinNTNew(28) = ""
                    End Try
                    Try
                        userDetailWinNTNew(29) = userEntry.Properties("maxStorage").Value  'type Integer
                        ' A maxStorage of -1 is shown as text: "-1" becomes "no limit", and any
                        ' other number is kept as it is.
                        If userDetailWinNTNew(29) = "-1" Then userDetailWinNTNew(29) = "no limit"
                    Catch ex As Exception
                        userDetailWinNTNew(29) = ""
                    End Try
                    Try
                        ' If the bound entry cannot report its path, the ADsPath from the search
                        ' result is used instead, so slot 30 is never left as Nothing.
                        userDetailWinNTNew(30) = userEntry.Path
                    Catch ex As Exception
                        userDetailWinNTNew(30) = binUserDN
                    End Try

                    Try
                        userDetailWinNTNew(31) = userEntry.Properties("manager").Value
                    Catch ex As Exception
                        userDetailWinNTNew(31) = ""
                    End Try
                    Try
                        userDetailWinNTNew(32) = userEntry.Properties("namePrefix").Value
                    Catch ex As Exception
                        userDetailWinNTNew(32) = ""
                    End Try
                    Try
                        userDetailWinNTNew(33) = userEntry.Properties("nameSuffix").Value
                    Catch ex As Exception
                        userDetailWinNTNew(33) = ""
                    End Try
                    Try
                        userDetailWinNTNew(34) = userEntry.Properties("physicalDeliveryOfficeName").Value
                    Catch ex As Exception
                        userDetailWinNTNew(34) = ""
                    End Try
                    Try
                        userDetailWinNTNew(35) = userEntry.Properties("thumbnailPhoto").Value
                    Catch ex As Exception
                        userDetailWinNTNew(35) = ""
                    End Try
                    Try
                        userDetailWinNTNew(36) = userEntry.Properties("postalAddress").Value
                    Catch ex As Exception
                        userDetailWinNTNew(36) = ""
                    End Try
                    Try
                        userDetailWinNTNew(37) = userEntry.Properties("postalCode").Value
                    Catch ex As Exception
                        userDetailWinNTNew(37) = ""
                    End Try
                    Try
                        userDetailWinNTNew(38) = userEntry.Properties("mobile").Value
                    Catch ex As Exception
                        userDetailWinNTNew(38) = ""
                    End Try
                    Try
                        userDetailWinNTNew(39) = userEntry.Properties("telephoneNumber").Value
                    Catch ex As Exception
                        userDetailWinNTNew(39) = ""
                    End Try
                    Try
                        userDetailWinNTNew(40) = userEntry.Properties("homePhone").Value
                    Catch ex As Exception
                        userDetailWinNTNew(40) = ""
                    End Try
                    Try
                        userDetailWinNTNew(41) = userEntry.Properties("telephonePager").Value
                    Catch ex As Exception
                        userDetailWinNTNew(41) = ""
                    End Try
                    Try
                        userDetailWinNTNew(42) = userEntry.Properties("title").Value
                    Catch ex As Exception
                        userDetailWinNTNew(42) = ""
                    End Try
                    Try
                        userDetailWinNTNew(43) = userEntry.Properties("wwwHomePage").Value
                    Catch ex As Exception
                        userDetailWinNTNew(43) = ""
                    End Try
                    ' Reading memberOf successfully is what sets isrid. Group names then come from
                    ' NewGroupsS. If either the read or NewGroupsS throws, isrid stays False and
                    ' the primary group lookup below fills slot 44.
                    Try
                        Dim memberOfValue As Object = userEntry.Properties("memberOf").Value
                        isrid = True
                        userDetailWinNTNew(44) = NewGroupsS(userDetailWinNTNew(0), TheDevOrDomain)
                    Catch ex As Exception
                        userDetailWinNTNew(44) = ""
                        isrid = False
                    End Try
                    Try
                        If isrid = False Then
                            ' Resolved RIDs are cached: a cached name is used directly. On a miss
                            ' the name is resolved from the domain and added to the cache, so
                            ' later accounts with the same primary group skip the lookup.
                            Dim gn As String = CachedGroupnamefromRidS(ri)
                            If gn.Length > 0 Then
                                userDetailWinNTNew(44) = gn
                            Else
                                userDetailWinNTNew(44) = GetNameFromRidS(TheDevOrDomain, ri)
                                AddtoCacheS(userDetailWinNTNew(44), ri)
                            End If
                        End If

                    Catch ex As Exception
                        ZAddtolog("Error during user account enumeration. " + ex.Message)
                    End Try
                    Try
                        ' The count goes up only after the event has been raised without error.
                        ' Progress reporting and the termination check run only when count has
                        ' every bit of TaskAndValue set. A stop request is therefore noticed only
                        ' at those counts.
                        RaiseEvent UserDetailWinNTbS(userDetailWinNTNew(0), userDetailWinNTNew(1), userDetailWinNTNew(2), userDetailWinNTNew(3), userDetailWinNTNew(4), userDetailWinNTNew(5), userDetailWinNTNew(6), userDetailWinNTNew(7), userDetailWinNTNew(8), userDetailWinNTNew(9), userDetailWinNTNew(10), userDetailWinNTNew(12), userDetailWinNTNew(14), userDetailWinNTNew(15), userDetailWinNTNew(16), userDetailWinNTNew(17), userDetailWinNTNew(19), userDetailWinNTNew(21), userDetailWinNTNew(23), userDetailWinNTNew(24), userDetailWinNTNew(28), userDetailWinNTNew(29), userDetailWinNTNew(30), userDetailWinNTNew(31), userDetailWinNTNew(32), userDetailWinNTNew(33), userDetailWinNTNew(34), userDetailWinNTNew(35), userDetailWinNTNew(36), userDetailWinNTNew(37), userDetailWinNTNew(38), userDetailWinNTNew(39), userDetailWinNTNew(40), userDetailWinNTNew(41), userDetailWinNTNew(42), userDetailWinNTNew(43), userDetailWinNTNew(44), TheNumber)
                        count = count + 1
                        If (count And TaskAndValue) = TaskAndValue Then
                            AddTaskinfo(TheNumber, "Processing:" + userDetailWinNTNew(0) + "(" + count.ToString + ")")
                            If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                                ZAddtolog("Task " + GetTaskTitle(TheNumber) + " terminated")
                                ' Exit For leaves the outer loop over search results, and the
                                ' Using blocks dispose the entry and the result collection on the
                                ' way out.
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ZAddtolog("Error " + ex.Message)
                    End Try
                    End Using

                Catch ex As Exception
                    ' An error row carries the domain in the first field and the exception message
                    ' in the second. All other fields are empty, and the loop moves on to the next
                    ' search result.
                    RaiseEvent UserDetailWinNTbS(TheDevOrDomain, "ERROR " + ex.Message, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", TheNumber)

                End Try

            Next
            End Using
            ' The primary group cache is emptied after the run, so the next enumeration resolves
            ' RIDs again.
            CachedPrimaryGroups = Nothing
        Catch ex As Exception
            ZAddtolog("Error EnumerateAccoutnsDetailed: " + ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Reads the domain's MaxPwdAge as a 64-bit large integer and stores it in MaxAge as a Double.
    ''' Each call binds to the domain again.
    ''' </summary>
    Private Sub GetMaxAge(ByVal Domname As String)
        Dim domain As New DirectoryEntry("LDAP://" + Domname)
        Dim passAge As ActiveDs.LargeInteger
        passAge = domain.Properties("MaxPwdAge").Value
        ' The low 32 bits are masked as unsigned so that a negative LowPart does not subtract from
        ' the total. For example, HighPart 1 and LowPart -1 give 4294967296 + 4294967295 =
        ' 8589934591.
        MaxAge = passAge.HighPart * (CDbl(&H100000000)) + (CLng(passAge.LowPart) And &HFFFFFFFFL)
    End Sub
    ''' <summary>
    ''' Walks a directory tree depth-first from Thepath, recursing into organizational units and
    ''' containers. Each user entry is passed to GetUserDetails2 along with the domain part of the
    ''' starting path. Every level reuses the same task number, so a stop request seen at any depth
    ''' unwinds the whole walk.
    ''' </summary>
    Public Sub EnumerateAccountsDetailedRecurse(ByVal Thepath As String, ByVal TheNumber As Integer)
        Try
            Dim dom1 As String
            dom1 = Thepath
            If InStr(dom1.ToUpper, "LDAP://") = 0 Then
                dom1 = "LDAP://" + Thepath
            End If
            Dim pathx As String = Thepath
            Dim v1 As Integer
            v1 = InStr(Thepath, "DC=")
            If v1 > 0 Then
                ' pathx keeps the text from the first "DC=" to the end, so the example above
                ' yields "DC=example,DC=com". If there is no "DC=", the whole path is kept.
                pathx = Mid(Thepath, v1, Thepath.Length)

            End If
            ' MaxAge is refreshed at every level of recursion, because each nested container calls
            ' this method again.
            GetMaxAge(pathx)
            Dim newdom As New DirectoryEntry(dom1)
            Dim count As Integer = 0
            Dim adentry As DirectoryEntry
            For Each adentry In newdom.Children
                ' Pending window messages are processed between entries, so the user interface
                ' keeps responding during a long walk.
                Application.DoEvents()
                count = count + 1
                ' Children of any other schema class match no case and are skipped.
                Select Case adentry.SchemaClassName.ToUpper
                    Case "ORGANIZATIONALUNIT", "CONTAINER"
                        ' Recursion runs before the next sibling is read. The status check
                        ' afterwards stops this level once a nested call has seen a termination
                        ' request.
                        EnumerateAccountsDetailedRecurse(adentry.Path, TheNumber)
                        If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then Exit For
                    Case "USER"
                        ' count counts every child, not only users. The test holds only when bits
                        ' 4 and 16 are both set, for example at counts 20 to 23 and 28 to 31.
                        ' Progress and the stop check happen only at those positions.
                        If (count And 20) = 20 Then
                            ' The first three characters of the relative name are dropped, so
                            ' "CN=Ann Cole" is shown as "Ann Cole".
                            Dim modsubnode As String = Mid(adentry.Name, 4, adentry.Name.Length)
                            AddTaskinfo(TheNumber, "Processing:" + modsubnode)
                            If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                                ZAddtolog("Task " + GetTaskTitle(TheNumber) + " terminated")
                                ' This leaves the current container, and each caller further up the
                                ' recursion then stops as well.
                                Exit For
                            End If
                        End If
                        GetUserDetails2(adentry.Path, pathx, TheNumber)
                End Select
            Next adentry
            ' This runs at the end of every call, nested ones included. The primary group cache is
            ' therefore emptied each time a subcontainer finishes.
            CachedPrimaryGroups = Nothing
        Catch ex As Exception
            ' An exception inside a nested container is logged there, and the caller goes on with
            ' its remaining children.
            ZAddtolog("Error EnumerateAccoutnsDetailed: " + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Searches the same root without the objectCategory test, so any object whose classes include
    ''' user matches. Each match is handed to GetUserDetails, and no Using block wraps the results.
    ''' </summary>
    Public Sub EnumerateAccountsDetailedBOld(ByVal TheDevOrDomain As String, ByVal TheNumber As Integer)
        Try
            Dim count As Integer = 0

            Dim dom1 As String
            dom1 = TheDevOrDomain
            Dim newdom As New DirectoryEntry("LDAP://" + TheDevOrDomain)
            Dim srch As New DirectorySearcher(newdom)
            srch.PageSize = 1000
            srch.Filter = "(objectclass= User)"
            For Each SR As SearchResult In srch.FindAll
                Dim rpc As ResultPropertyCollection = SR.Properties
                Dim propname As String = "adspath"
                Dim tmp1 As String = ""
                Dim tmp2 As Object
                ' As in the newer version, the ADsPath values are joined into one string before
                ' the account details are read.
                For Each tmp2 In rpc(propname)
                    tmp1 = tmp1 & tmp2
                Next
                GetUserDetails(tmp1, TheDevOrDomain, TheNumber)
                ' Unlike EnumerateAccountsDetailedB, the termination request is checked after
                ' every account, not only at certain counts.
                If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                    ZAddtolog("Task " + GetTaskTitle(TheNumber) + " terminated")
                    Exit For
                End If
            Next
            ' Clearing the cache happens only when the loop ends without an exception; on an error
            ' the method just logs the message.
            CachedPrimaryGroups = Nothing
        Catch ex As Exception
            ZAddtolog("Error EnumerateAccoutnsDetailed: " + ex.Message)
        End Try
    End Sub

End Class
