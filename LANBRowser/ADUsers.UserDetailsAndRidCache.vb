' Reads user objects from Active Directory through System.DirectoryServices and reports them
' through events, either as a short record (name, domain, description, given name, disabled flag)
' or as a 45-field detail record. Both readers run one search under the given path, flatten each
' property's values to a string, return early for computer accounts, and map property names onto
' fixed slots of a string array before raising the event with the task number. In the detail
' record, when no memberOf is present, the primary group RID is looked up first in a cache array
' and otherwise by an ADO query over all groups, and the answer is then cached. The Shared and
' instance versions of the cache and lookup helpers use the same cache array.
Imports LANBRowser.GLobals
Imports System.Environment
Imports System.Text.RegularExpressions
Imports ADODB
Imports ActiveDs
Imports System.Management
Imports System.DirectoryServices
Partial Public Class ADUsers
    ''' <summary>
    ''' Builds the short record for the user object at TheUsername, a directory path, and raises
    ''' UserInfoz with it. TheDevOrDomain is passed through as the second field, and thenumber ties
    ''' progress, logging and cancellation to a task. No event is raised for a computer account.
    ''' </summary>
    Private Sub GetADUsersSimple(ByVal TheUsername As String, ByVal TheDevOrDomain As String, ByVal thenumber As Integer)
        Dim mde As System.DirectoryServices.DirectoryEntry = Nothing
        Dim mde2 As System.DirectoryServices.DirectoryEntry = Nothing
        Dim objSearcher As System.DirectoryServices.DirectorySearcher = Nothing
        Dim objResults As System.DirectoryServices.SearchResultCollection = Nothing
        Try

            mde = New System.DirectoryServices.DirectoryEntry(TheUsername)
            mde2 = New System.DirectoryServices.DirectoryEntry(TheUsername)
            ' The searcher is rooted at the same path, so with the default subtree scope it
            ' returns the object itself and any user objects below it.
            objSearcher = New System.DirectoryServices.DirectorySearcher(mde2)
            ' Computer objects also carry objectClass user, which is why objectCategory is checked
            ' below.
            objSearcher.Filter = "(objectclass= user)"
            ' A nonzero page size makes the searcher fetch results in pages, so more results than
            ' the server's per-query limit can come back.
            objSearcher.PageSize = 1000
            Dim UserList(5) As String
            Dim anz As Integer = 0
            Dim CategoryValues As System.DirectoryServices.ResultPropertyCollection
            Dim CategoryValues2 As String()
            Dim CategoryValues1 As String()
            Dim value2 As String
            Dim i As Integer, i2 As Long
            Dim Category2 As System.DirectoryServices.SearchResult
            Dim strCategory As String, temp As String
            Dim newvalue As Object, oString As Object
            Dim CertainFlag As Boolean, ugroup As Object
            Dim Primarygroupid As Integer
            Dim tmpcounter As Integer = 0
            objResults = objSearcher.FindAll
            ' Both arrays are rebuilt for every result, so after the loop they hold the property
            ' names and values of the last result enumerated, and tmpcounter holds that result's
            ' property count.
            For Each Category2 In objResults
                CategoryValues = Category2.Properties
                tmpcounter = 0
                ' Both arrays are sized to the property count, and tmpcounter indexes them in step
                ' so that name j and value j belong together.
                ReDim CategoryValues1(CategoryValues.Count - 1)
                ReDim CategoryValues2(CategoryValues.Count - 1)
                For Each value2 In CategoryValues.PropertyNames
                    strCategory = ""


                    ' The values of a multi-valued property are concatenated with no separator,
                    ' e.g. values "A" and "B" give "AB". A value that cannot be appended is
                    ' skipped silently.
                    For Each oString In CategoryValues(value2)
                        Try
                            strCategory &= oString
                        Catch ex As Exception

                        End Try
                    Next

                    CategoryValues1(tmpcounter) = value2
                    CategoryValues2(tmpcounter) = strCategory
                    If value2.ToLower = "objectcategory" Then
                        ' A computer account returns before any event is raised, and the Finally
                        ' block still disposes the directory objects. Example: an objectCategory
                        ' beginning "CN=Computer,CN=Schema," matches at position 1, so the method
                        ' exits.
                        If InStr(strCategory.ToUpper, "CN=COMPUTER") = 1 Then Exit Sub
                    End If
                    tmpcounter += 1
                Next
            Next
            Primarygroupid = 0
            CertainFlag = False
            ' Slot 1 always carries the caller's device or domain text, whatever the directory
            ' returns.
            UserList(1) = TheDevOrDomain

            For j As Integer = 0 To tmpcounter - 1
                ' Property names are uppercased before matching so that case differences do not
                ' matter. Properties not listed leave their slot as Nothing.
                Select Case CategoryValues1(j).ToUpper
                    Case "NAME"
                        UserList(0) = CategoryValues2(j)
                    Case "DESCRIPTION"
                        UserList(2) = CategoryValues2(j)
                    Case "GIVENNAME"
                        UserList(3) = CategoryValues2(j)
                    Case "USERACCOUNTCONTROL"
                        ' Val parses the leading digits of the flag text. A bit test with And
                        ' gives a nonzero value, which VB treats as True.
                        i2 = Val(CategoryValues2(j))
                        ' The short record uses upper-case "YES"/"NO", unlike the detail record's
                        ' "Yes"/"No".
                        If (i2 And ACCOUNTDISABLE) Then UserList(4) = "YES" Else UserList(4) = "NO"

                End Select
            Next

            anz += 1

            ' Progress text is posted before the event, so the task display shows the user being
            ' handled.
            AddTaskinfo(thenumber, "Processing:" & UserList(0))
            RaiseEvent UserInfoz(UserList(0), UserList(1), UserList(2), UserList(3), UserList(4), thenumber)
            ' The status check runs only when every bit set in TaskAndValue is also set in anz. On
            ' termination the method logs and returns.
            If (anz And TaskAndValue) = TaskAndValue Then
                If GetTaskStatus(thenumber) = TaskStatuses.terminating Then
                    ZAddtolog("Task " & GetTaskTitle(thenumber) & " terminated")
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' A failure is reported through UserDetailWinNTb, with the device or domain in the
            ' first field, "ERROR " plus the message in the second, and every other field empty.
            RaiseEvent UserDetailWinNTb(TheDevOrDomain, "ERROR " & ex.Message, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", thenumber)
        Finally
            ' Objects are disposed in reverse order of creation, and each one only if it was
            ' created before a failure.
            If objResults IsNot Nothing Then objResults.Dispose()
            If objSearcher IsNot Nothing Then objSearcher.Dispose()
            If mde2 IsNot Nothing Then mde2.Dispose()
            If mde IsNot Nothing Then mde.Dispose()
        End Try


    End Sub
    ''' <summary>
    ''' Builds the 45-field detail record for the user object at TheUsername and raises
    ''' UserDetailWinNTb. It uses the same search, flattening and computer-account exit as
    ''' GetADUsersSimple, then fills slot 44 with group information.
    ''' </summary>
    Private Sub GetUserDetails(ByVal TheUsername As String, ByVal TheDevOrDomain As String, ByVal thenumber As Integer)
        Dim mde As System.DirectoryServices.DirectoryEntry = Nothing
        Dim mde2 As System.DirectoryServices.DirectoryEntry = Nothing
        Dim objSearcher As System.DirectoryServices.DirectorySearcher = Nothing
        Dim objResults As System.DirectoryServices.SearchResultCollection = Nothing
        Try

            mde = New System.DirectoryServices.DirectoryEntry(TheUsername)
            mde2 = New System.DirectoryServices.DirectoryEntry(TheUsername)
            objSearcher = New System.DirectoryServices.DirectorySearcher(mde2)
            objSearcher.Filter = "(objectclass= user)"

            ' Elements 0 to 44 are sent with the event, and a slot whose property is absent stays
            ' Nothing.
            Dim UserList(45) As String
            Dim anz As Integer = 0
            Dim CategoryValues As System.DirectoryServices.ResultPropertyCollection
            Dim CategoryValues2 As String()
            Dim CategoryValues1 As String()
            Dim value2 As String
            Dim i As Integer, i2 As Long, GromNull As String

            Dim Category2 As System.DirectoryServices.SearchResult
            Dim strCategory As String, temp As String
            Dim newvalue As Object, oString As Object
            Dim CertainFlag As Boolean, ugroup As Object
            Dim Primarygroupid As Integer
            Dim tmpcounter As Integer = 0
            objResults = objSearcher.FindAll
            For Each Category2 In objResults
                CategoryValues = Category2.Properties
                tmpcounter = 0
                ReDim CategoryValues1(CategoryValues.Count - 1)
                ReDim CategoryValues2(CategoryValues.Count - 1)
                For Each value2 In CategoryValues.PropertyNames
                    strCategory = ""


                    For Each oString In CategoryValues(value2)
                        Try
                            strCategory &= oString
                        Catch ex As Exception

                        End Try
                    Next

                    CategoryValues1(tmpcounter) = value2
                    CategoryValues2(tmpcounter) = strCategory
                    If value2.ToLower = "objectcategory" Then
                        ' As in GetADUsersSimple, a computer account ends the call with no event
                        ' raised.
                        If InStr(strCategory.ToUpper, "CN=COMPUTER") = 1 Then Exit Sub
                    End If
                    tmpcounter += 1
                Next
            Next
            ' Primarygroupid stays 0 unless primaryGroupID is present. CertainFlag records whether
            ' memberOf was seen, which decides how slot 44 is filled.
            Primarygroupid = 0
            CertainFlag = False
            UserList(1) = TheDevOrDomain

            For j As Integer = 0 To tmpcounter - 1
                Select Case CategoryValues1(j).ToUpper
                    Case "NAME"
                        UserList(0) = CategoryValues2(j)
                    Case "DESCRIPTION"
                        UserList(2) = CategoryValues2(j)
                    Case "DEPARTMENT"
                        UserList(3) = CategoryValues2(j)
                    Case "GIVENNAME"
                        UserList(4) = CategoryValues2(j)
                    Case "INITIALS"
                        ' Initials are held aside and used only when the full name is composed
                        ' after the loop.
                        GromNull = CategoryValues2(j)
                    Case "GIVENNAME"
                        UserList(5) = CategoryValues2(j)
                    Case "SN"
                        UserList(6) = CategoryValues2(j)
                    Case "MIDDLENAME"
                        UserList(7) = CategoryValues2(j)
                    Case "USERACCOUNTCONTROL"
                        i2 = Val(CategoryValues2(j))
                        If (i2 And ACCOUNTDISABLE) Then UserList(8) = "Yes" Else UserList(8) = "No"
                        ' Example for bit &H10: a value of 528 (512 + 16) gives "Yes", and 512
                        ' gives "No".
                        If (i2 And &H10) Then UserList(9) = "Yes" Else UserList(9) = "No"
                        If (i2 And PASSWD_NOTREQD) Then UserList(19) = "Yes" Else UserList(19) = "No"
                    Case "LASTLOGON"
                        UserList(10) = CategoryValues2(j)
                    Case "LASTLOGOFF"
                        UserList(11) = CategoryValues2(j)
                    Case "BADPASSWORDTIME"
                        UserList(12) = CategoryValues2(j)
                    Case "BADLOGINADDRESS"
                        ' Slot 13 is set to the fixed text "N/A" whenever the property exists; its
                        ' value is not read.
                        UserList(13) = "N/A"
                    Case "BADPWDCOUNT"
                        UserList(14) = CategoryValues2(j)
                    Case "ACCOUNTEXPIRES"
                        UserList(15) = CategoryValues2(j)
                    Case "PASSWORDEXPIRATIONDATE"
                        UserList(16) = CategoryValues2(j)
                    Case "PASSWORDLASTCHANGED"
                        UserList(17) = CategoryValues2(j)
                    Case "PASSWORDMINIMUMLENGTH"
                        UserList(18) = CategoryValues2(j)
                    Case "REQUIREUNIQUEPASSWORD"
                        UserList(20) = CategoryValues2(j)
                    Case "HOMEDIRECTORY"
                        UserList(21) = CategoryValues2(j)
                    Case "LOGINHOURS"
                        UserList(22) = CategoryValues2(j)
                    Case "LOGINSCRIPT"
                        UserList(23) = CategoryValues2(j)
                    Case "LOGINWORKSTATIONS"
                        UserList(24) = CategoryValues2(j)
                    Case "MAXLOGINS"
                        UserList(25) = CategoryValues2(j)
                    Case "GRACELOGINSREMAINING"
                        UserList(26) = CategoryValues2(j)
                    Case "PRIMARYGROUPID"
                        ' Only the RID is kept here. It is turned into a group name after the loop
                        ' when memberOf is absent.
                        Primarygroupid = Val(CategoryValues2(j))
                    Case "GRACELOGINSALLOWED"
                        UserList(27) = CategoryValues2(j)
                    Case "PROFILE"
                        UserList(28) = CategoryValues2(j)
                    Case "MAXSTORAGE"
                        UserList(29) = CategoryValues2(j)
                        ' "-1" is shown as "No Limit"; any other value is passed through as text.
                        If UserList(29) = "-1" Then UserList(29) = "No Limit"
                    Case "ADSPATH"
                        ' Slot 30 holds the path the caller passed in, not the value the directory
                        ' returned.
                        UserList(30) = TheUsername
                    Case "MANAGER"
                        UserList(31) = CategoryValues2(j)
                    Case "NAMEPREFIX"
                        UserList(32) = CategoryValues2(j)
                    Case "NAMESUFFIX"
                        UserList(33) = CategoryValues2(j)
                    Case "PHYSICALDELIVERYOFFICENAME"
                        UserList(34) = CategoryValues2(j)
                    Case "THUMBNAILPHOTO"
                        UserList(35) = CategoryValues2(j)
                    Case "POSTALADDRESS"
                        UserList(36) = CategoryValues2(j)
                    Case "POSTALCODE"
                        UserList(37) = CategoryValues2(j)
                    Case "MOBILE"
                        UserList(38) = CategoryValues2(j)
                    Case "TELEPHONENUMBER"
                        UserList(39) = CategoryValues2(j)
                    Case "HOMEPHONE"
                        UserList(40) = CategoryValues2(j)
                    Case "TELEPHONEPAGER"
                        UserList(41) = CategoryValues2(j)
                    Case "TITLE"
                        UserList(42) = CategoryValues2(j)
                    Case "WWWHOMEPAGE"
                        UserList(43) = CategoryValues2(j)
                    Case "MEMBEROF"
                        CertainFlag = True
                        ' When memberOf exists, slot 44 comes from NewGroups2, which is given the
                        ' name held in slot 0 at this point of the loop and the domain text.
                        UserList(44) = NewGroups2(UserList(0), TheDevOrDomain)


                End Select
            Next
            ' Builds the full name from givenName, initials and sn once all properties are read,
            ' e.g. "Ann", "B", "Lee" gives "Ann B Lee". Without initials it gives "Ann  Lee", with
            ' two spaces.
            If UserList(6) IsNot Nothing Then UserList(5) = UserList(4) & " " & GromNull & " " & UserList(6)
            ' Without memberOf, slot 44 falls back to the primary group: the cache is tried first,
            ' then a directory query whose result is added to the cache. Example: if RID 1105 was
            ' resolved earlier, its stored name is returned with no query.
            If Not CertainFlag Then
                GromNull = CachedGroupnamefromRid(Primarygroupid)
                ' An empty string from the cache means a miss.
                If GromNull.Length > 0 Then

                    UserList(44) = GromNull

                Else
                    ' TheDevOrDomain becomes the LDAP base as it stands. An empty result, from no
                    ' match or an error, is cached as well.
                    UserList(44) = GetNameFromRid(TheDevOrDomain, Primarygroupid)
                    AddtoCache(UserList(44), Primarygroupid)
                End If
            End If

            anz += 1
            ' Argument order follows slot numbers 0 through 44, with the task number last.
            RaiseEvent UserDetailWinNTb(UserList(0), UserList(1), UserList(2), UserList(3), UserList(4), UserList(5), UserList(6), UserList(7), UserList(8), UserList(9), UserList(10), UserList(11), UserList(12), UserList(13), UserList(14), UserList(15), UserList(16), UserList(17), UserList(18), UserList(19), UserList(20), UserList(21), UserList(22), UserList(23), UserList(24), UserList(25), UserList(26), UserList(27), UserList(28), UserList(29), UserList(30), UserList(31), UserList(32), UserList(33), UserList(34), UserList(35), UserList(36), UserList(37), UserList(38), UserList(39), UserList(40), UserList(41), UserList(42), UserList(43), UserList(44), thenumber)
            If (anz And TaskAndValue) = TaskAndValue Then
                ' When the status check fires, the progress text includes the running count.
                AddTaskinfo(thenumber, "Processing:" & UserList(0) & "(" & anz.ToString & ")")
                If GetTaskStatus(thenumber) = TaskStatuses.terminating Then
                    ZAddtolog("Task " & GetTaskTitle(thenumber) & " terminated")
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' Errors use the same event shape as successes: the domain text first, the error text
            ' second, and the other fields empty.
            RaiseEvent UserDetailWinNTb(TheDevOrDomain, "ERROR " & ex.Message, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", thenumber)
        Finally
            If objResults IsNot Nothing Then objResults.Dispose()
            If objSearcher IsNot Nothing Then objSearcher.Dispose()
            If mde2 IsNot Nothing Then mde2.Dispose()
            If mde IsNot Nothing Then mde.Dispose()
        End Try


    End Sub


    ''' <summary>
    ''' Appends a name/RID pair to the cache array, creating the array with one element when it is
    ''' empty. Each add grows the array by one with ReDim Preserve, so the cache only grows and can
    ''' hold the same RID more than once.
    ''' </summary>
    Private Shared Sub AddtoCacheS(ByVal Grname As String, ByVal Rid As Integer)
        Dim akt As Integer
        If CachedPrimaryGroups Is Nothing Then
            ReDim CachedPrimaryGroups(0)
            CachedPrimaryGroups(0).GName = Grname
            CachedPrimaryGroups(0).rid = Rid
        Else
            akt = CachedPrimaryGroups.Length
            ' The length before growth is the index of the new last element, e.g. 3 entries become
            ' 4 and the pair goes at index 3.
            ReDim Preserve CachedPrimaryGroups(akt)
            CachedPrimaryGroups(akt).GName = Grname
            CachedPrimaryGroups(akt).rid = Rid
        End If

    End Sub
    ''' <summary>
    ''' Instance version of AddtoCacheS, with the same logic on the same array.
    ''' </summary>
    Private Sub AddtoCache(ByVal Grname As String, ByVal Rid As Integer)
        Dim akt As Integer
        If CachedPrimaryGroups Is Nothing Then
            ReDim CachedPrimaryGroups(0)
            CachedPrimaryGroups(0).GName = Grname
            CachedPrimaryGroups(0).rid = Rid
        Else
            akt = CachedPrimaryGroups.Length
            ReDim Preserve CachedPrimaryGroups(akt)
            CachedPrimaryGroups(akt).GName = Grname
            CachedPrimaryGroups(akt).rid = Rid
        End If

    End Sub
    ''' <summary>
    ''' Searches the cache in order and returns the first name stored for the RID, or "" when the
    ''' cache is empty or has no match. Callers treat "" as a miss.
    ''' </summary>
    Private Shared Function CachedGroupnamefromRidS(ByVal Rid As Integer) As String
        If CachedPrimaryGroups Is Nothing Then Return ""
        For qq As Integer = 0 To CachedPrimaryGroups.Length - 1
            If CachedPrimaryGroups(qq).rid = Rid Then
                Return CachedPrimaryGroups(qq).GName
            End If
        Next
        Return ""

    End Function
    ''' <summary>
    ''' Instance version of CachedGroupnamefromRidS, with the same search on the same array.
    ''' </summary>
    Private Function CachedGroupnamefromRid(ByVal Rid As Integer) As String
        If CachedPrimaryGroups Is Nothing Then Return ""
        For qq As Integer = 0 To CachedPrimaryGroups.Length - 1
            If CachedPrimaryGroups(qq).rid = Rid Then
                Return CachedPrimaryGroups(qq).GName
            End If
        Next
        Return ""

    End Function

    ''' <summary>
    ''' Finds the group whose primaryGroupToken equals Rid by running an ADSI query through ADO over
    ''' every group under the domain. It returns that group's sAMAccountName, or "" when none
    ''' matches or the query fails.
    ''' </summary>
    Private Shared Function GetNameFromRidS(ByVal DomName As String, ByVal Rid As Integer) As String
        Dim con As ADODB.Connection = Nothing
        Dim objrs As ADODB.Recordset = Nothing
        Try
            Dim root As ActiveDs.IADs
            con = New ADODB.ConnectionClass
            Dim conn As ADODB.Command = New ADODB.CommandClass
            Dim objrs2 As ADODB.Recordset
            Dim Result As String = String.Empty
            Dim adpath As String
            Dim corresponding As Object
            Dim PrimGroupva As Object
            Dim Grname As Object, e4 As Integer
            ' The ADsDSOObject provider lets ADO run LDAP queries against Active Directory.
            con = CreateObject("ADODB.Connection")
            conn = CreateObject("ADODB.Command")
            con.Provider = "ADsDSOObject"
            con.Open("Active Directory Provider")
            conn.ActiveConnection = con
            Dim tmpstr As String = DomName
            ' A distinguished name is turned into a dotted domain name. Example: for
            ' "CN=Users,DC=ab,DC=cd", "DC=" is found at position 10, Mid from 13 gives "ab,DC=cd",
            ' and uppercasing plus replacement gives "AB.CD". Text with no "DC=" is used
            ' unchanged.
            e4 = InStr(tmpstr.ToUpper, "DC=")
            Dim CompNam As Object
            If e4 > 0 Then
                tmpstr = Mid(tmpstr, e4 + 3, tmpstr.Length)
                tmpstr = tmpstr.ToUpper.Replace(",DC=", ".")
                CompNam = tmpstr
            Else
                CompNam = tmpstr
            End If


            ' The query text uses the ADSI form base;filter;attributes;scope, so every group in
            ' the subtree comes back with its token and account name.
            adpath = "<LDAP://" & tmpstr & ">;(objectclass=Group);distinguishedname,sAMAccountName,ADsPath,primaryGroupToken;subtree"
            conn.CommandText = adpath


            objrs = conn.Execute()
            ' Rows are scanned in order and the first token equal to Rid wins. Every earlier group
            ' row is read before that point.
            While objrs.EOF = False

                PrimGroupva = objrs.Fields("PrimaryGroupToken")
                corresponding = objrs.Fields("distinguishedname")
                Grname = objrs.Fields("sAMAccountName")

                If PrimGroupva.value = Rid Then
                    Result = Grname.value
                    Exit While
                End If

                objrs.MoveNext()
            End While
            ' On success the objects are closed and released, so the Finally block sees Nothing
            ' and only closes what an exception left open.
            objrs.Close()
            con.Close()
            objrs = Nothing
            objrs2 = Nothing
            conn = Nothing
            con = Nothing
            root = Nothing
            Return Result
        Catch ex As Exception
            ' Errors are logged and turned into "", the same value callers get for "not found".
            ZAddtolog("Error determining primary Group " & ex.Message)
            Return ""
        Finally
            If objrs IsNot Nothing AndAlso objrs.State <> ADODB.ObjectStateEnum.adStateClosed Then objrs.Close()
            If con IsNot Nothing AndAlso con.State <> ADODB.ObjectStateEnum.adStateClosed Then con.Close()
        End Try

    End Function
    ''' <summary>
    ''' Instance version of GetNameFromRidS, except that DomName goes into the LDAP path as it
    ''' stands instead of being converted from a distinguished name.
    ''' </summary>
    Private Function GetNameFromRid(ByVal DomName As String, ByVal Rid As Integer) As String
        Dim con As ADODB.Connection = Nothing
        Dim objrs As ADODB.Recordset = Nothing
        Try
            Dim root As ActiveDs.IADs
            con = New ADODB.ConnectionClass
            Dim conn As ADODB.Command = New ADODB.CommandClass
            Dim objrs2 As ADODB.Recordset
            Dim Result As String = String.Empty
            Dim adpath As String
            Dim corresponding As Object
            Dim PrimGroupva As Object
            Dim Grname As Object

            con = CreateObject("ADODB.Connection")
            conn = CreateObject("ADODB.Command")
            con.Provider = "ADsDSOObject"
            con.Open("Active Directory Provider")
            conn.ActiveConnection = con



            adpath = "<LDAP://" & DomName & ">;(objectclass=Group);distinguishedname,sAMAccountName,ADsPath,primaryGroupToken;subtree"
            conn.CommandText = adpath


            objrs = conn.Execute()
            While objrs.EOF = False

                PrimGroupva = objrs.Fields("PrimaryGroupToken")
                corresponding = objrs.Fields("distinguishedname")
                Grname = objrs.Fields("sAMAccountName")

                ' The field value is compared with Rid through late binding, because the field is
                ' held as Object.
                If PrimGroupva.value = Rid Then
                    Result = Grname.value
                    Exit While
                End If

                objrs.MoveNext()
            End While
            objrs.Close()
            con.Close()
            objrs = Nothing
            objrs2 = Nothing
            conn = Nothing
            con = Nothing
            root = Nothing
            Return Result
        Catch ex As Exception
            ZAddtolog("Error determining primary Group " & ex.Message)
            Return ""
        Finally
            If objrs IsNot Nothing AndAlso objrs.State <> ADODB.ObjectStateEnum.adStateClosed Then objrs.Close()
            If con IsNot Nothing AndAlso con.State <> ADODB.ObjectStateEnum.adStateClosed Then con.Close()
        End Try

    End Function


End Class
