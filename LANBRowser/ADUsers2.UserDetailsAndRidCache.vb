' Reads Active Directory user entries through DirectorySearcher and reports them to listeners as
' events. GetADUsersSimple raises a short five-field summary and GetUserDetails raises a
' forty-five-field detail record. Both search below the path passed in TheUsername and flatten
' each returned property into parallel name and string-value arrays. A computer entry makes them
' stop without raising anything; otherwise they map the wanted properties into fixed slots of the
' Aus array before raising the event. The detail method resolves a primary group name from the
' user's primary group RID, first through the shared CachedPrimaryGroups array and otherwise by an
' ADO query over the domain's groups, adding the result to that cache.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.DirectoryServices

#Const Debuglocal = 0
Partial Public Class ADUsers2

    ''' <summary>
    ''' Bit masks tested against userAccountControl in GetUserDetails: &amp;H10 (16) drives the
    ''' locked-out column and &amp;H20 (32) the password-not-required column, so a value of 48 sets
    ''' both to Yes.
    ''' </summary>
    Private Const LOCKOUT_FLAG As Integer = &H10
    Private Const PASSWD_NOTREQD As Integer = &H20

    ''' <summary>
    ''' Shared by every instance of the class and grown by one element per add. Entries are searched
    ''' linearly and the first one with a matching rid wins, so a later entry for the same RID is
    ''' never returned.
    ''' </summary>
    Private Shared CachedPrimaryGroups() As CachedRids   'used for caching the primary group name associated with a user

    ''' <summary>
    ''' TheUsername is the ADsPath the search is rooted at, TheDevOrDomain is copied unchanged into
    ''' the second event field, and thenumber is the background task id used for progress text and
    ''' the termination check.
    ''' </summary>
    Private Sub GetADUsersSimple(ByVal TheUsername As String, ByVal TheDevOrDomain As String, ByVal thenumber As Integer)
        'Thu, 05 Jul 2001 14:10:28 GMT
        'This is an optimized routine for Simple Background filling, much less property filling
        'It fills just the
        ' 1. account name
        '2. Domain or machine
        '3 account description
        '4. Displayed (Given) name
        ' 5. Enabled\disabled account

        Try

            Dim iad As Object
            Dim MajorPropname, Minorpropname As String
            Dim PropertyCount As Object
            Dim Oneprop As Object
            Dim entry As System.DirectoryServices.DirectoryEntry
            Dim mysearcher As System.DirectoryServices.DirectorySearcher
            Dim sr As System.DirectoryServices.SearchResult
            Dim mProperties() As String
            Dim MajorIdx, ActualMajorIdx, minoridx, PrimGrid As Integer
            Dim valpropertiesa() As String, valpropertiesb() As String
            Dim Aus() As String, usv As String
            Dim AUsernames() As String
            Using myEntry As New System.DirectoryServices.DirectoryEntry(TheUsername)
            Dim CachedGroupName As String
            Dim useraccountcontrol As Long

            Using indirectoryentry As New System.DirectoryServices.DirectoryEntry(TheUsername)
            mysearcher = New System.DirectoryServices.DirectorySearcher(indirectoryentry)
            Using mysearcher

            ' Computer objects also carry objectClass user, so this filter returns them too; the
            ' objectCategory test in the loop below is what excludes them.
            mysearcher.Filter = "(objectclass= user)"

            ' Setting a page size turns on paged searching, so result sets larger than the
            ' server's per-query limit are still returned in full.
            mysearcher.PageSize = 1000
            Dim ff As System.DirectoryServices.ResultPropertyCollection

            ' Slots 0 to 4 are filled below; slot 1 always holds TheDevOrDomain, and the others
            ' stay Nothing when the entry lacks that property.
            ReDim Aus(5)
            ActualMajorIdx = 0
            minoridx = 0

            ReDim AUsernames(5)

            Using srResults As System.DirectoryServices.SearchResultCollection = mysearcher.FindAll
            For Each sr In srResults
                ff = sr.Properties
                ' Both arrays are sized to this result's property count, and minoridx fills them
                ' in the order in which PropertyNames yields the names.
                ReDim mProperties(ff.Count - 1)
                ReDim valpropertiesa(ff.Count - 1)
                For Each MajorPropname In ff.PropertyNames
                    usv = ""
                    ' Values of a multi-valued property are joined with no separator; a value that
                    ' cannot be concatenated as text raises an error that is swallowed, so it is
                    ' simply left out.
                    For Each Oneprop In ff.Item(MajorPropname)
                        Try
                            usv = usv & Oneprop
                        Catch e1 As Exception
                        End Try

                    Next
                    mProperties(minoridx) = MajorPropname
                    valpropertiesa(minoridx) = usv
                    ' Names are compared case-insensitively through ToLower and ToUpper. An
                    ' objectCategory beginning with CN=Computer makes InStr return 1, and the
                    ' method returns at once without an event; the Using blocks still dispose the
                    ' search objects.
                    If MajorPropname.ToLower = "objectcategory" Then
                        If InStr(usv.ToUpper, "CN=COMPUTER") = 1 Then
                            Return
                        End If
                    End If
                    minoridx = minoridx + 1
                Next

            Next
            End Using

            MajorIdx = 0
            Dim initialpropertiesset As Boolean = False

            'Note: Aus array can handle as many elements as we like from the beginning without changing the array bounds as was
            'required by VB6

            Aus(1) = TheDevOrDomain
            ' Only indexes below minoridx hold data, so properties the entry does not carry never
            ' reach the Select.
            For idx As Integer = 0 To minoridx - 1
                Select Case mProperties(idx).ToUpper
                    Case "NAME"
                        Aus(0) = valpropertiesa(idx)
                    Case "DESCRIPTION"
                        Aus(2) = valpropertiesa(idx)
                    Case "GIVENNAME"
                        Aus(3) = valpropertiesa(idx)
                    Case "USERACCOUNTCONTROL"
                        'User account flags may come in a stream. we can also filter 
                        'here to select only unlocked , enabled accounts
                        useraccountcontrol = Val(valpropertiesa(idx))
                        ' Val reads the leading number of the joined text, and an empty value
                        ' gives 0. The And result is a Long, and any nonzero value counts as True,
                        ' so the column is YES whenever the ACCOUNTDISABLE bit is set, whatever
                        ' other flags are present.
                        If (useraccountcontrol And ACCOUNTDISABLE) Then
                            Aus(4) = "YES"
                        Else
                            Aus(4) = "NO"
                        End If
                End Select
            Next
            ActualMajorIdx = ActualMajorIdx + 1
            AddTaskinfo(thenumber, "Processing:" & Aus(0))

            ' Listeners receive the five slots in order plus the task number; slots for absent
            ' properties are passed as Nothing.
            RaiseEvent UserInfoz(Aus(0), Aus(1), Aus(2), Aus(3), Aus(4), thenumber)

            ' ActualMajorIdx starts at 0 and is raised once per call, so it is always 1 here and
            ' the check depends only on TaskAndValue.
            If (ActualMajorIdx And TaskAndValue) = TaskAndValue Then
                ' When the task has been marked terminating, the end is logged with the task
                ' title, and Exit Sub leaves through the Using blocks, which still dispose the
                ' searcher and entries.
                If GLobals.GetTaskStatus(thenumber) = GLobals.TaskStatuses.terminating Then
                    ZAddtolog("Task " & GetTaskTitle(thenumber) & " terminated")
                    Exit Sub
                End If
            End If
            End Using
            End Using
            End Using

        Catch ex As Exception
            ' Any failure, including one from the search itself, is reported on the detail event
            ' rather than on UserInfoz, with the domain in the first field, ERROR plus the message
            ' in the second and blanks in the rest.
            RaiseEvent UserDetailWinNTb(TheDevOrDomain, "ERROR " & ex.Message, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", _
                        "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", thenumber)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the full detail record for the user entry at the path TheUsername and raises
    ''' UserDetailWinNTb with 45 text fields plus the task number. Besides copying properties, it
    ''' derives the disabled, locked-out and password-not-required columns from userAccountControl,
    ''' a full name, and a group column taken either from NewGroups2 or from the primary group RID.
    ''' </summary>
    Private Sub GetUserDetails(ByVal TheUsername As String, ByVal TheDevOrDomain As String, ByVal thenumber As Integer)

        'Tue, 19 Mar 2002 15:07:31 GMT
        Try

            Dim iad As Object
            Dim MajorPropname, Minorpropname As String
            Dim PropertyCount As Object
            Dim Oneprop As Object
            Dim entry As System.DirectoryServices.DirectoryEntry
            Dim mysearcher As System.DirectoryServices.DirectorySearcher
            Dim sr As System.DirectoryServices.SearchResult
            Dim mProperties() As String
            Dim MajorIdx, ActualMajorIdx, minoridx, PrimGrid As Integer
            Dim valpropertiesa() As String, valpropertiesb() As String
            Dim Aus() As String, usv As String
            Using myEntry As New System.DirectoryServices.DirectoryEntry(TheUsername)
            Dim CachedGroupName As String
            Dim fmid As string
            Dim useraccountcontrol As Long
            Dim initialpropertiesset As Boolean

            Using indirectoryentry As New System.DirectoryServices.DirectoryEntry(TheUsername)
            mysearcher = New System.DirectoryServices.DirectorySearcher(indirectoryentry)
            Using mysearcher

            mysearcher.Filter = "(objectclass= user)"
            Dim ff As System.DirectoryServices.ResultPropertyCollection

            ' Indexes 0 to 45 exist, but only 0 to 44 are passed on; unset slots remain Nothing in
            ' the event.
            ReDim Aus(45)
            ActualMajorIdx = 0
            minoridx = 0


            Using srResults As System.DirectoryServices.SearchResultCollection = mysearcher.FindAll
            For Each sr In srResults
                ff = sr.Properties
                ReDim mProperties(ff.Count - 1)
                ReDim valpropertiesa(ff.Count - 1)
                For Each MajorPropname In ff.PropertyNames
                    usv = ""
                    For Each Oneprop In ff.Item(MajorPropname)
                        Try
                            usv = usv & Oneprop
                        Catch e1 As Exception
                        End Try
                    Next
                    mProperties(minoridx) = MajorPropname
                    valpropertiesa(minoridx) = usv
                    If MajorPropname.ToLower = "objectcategory" Then
                        If InStr(usv.ToUpper, "CN=COMPUTER") = 1 Then
                            Return
                        End If
                    End If
                    minoridx = minoridx + 1
                Next

            Next
            End Using

            'Note: Aus array can handle as many elements as we like from the beginning without changing the array bounds as was
            'required by VB6

            PrimGrid = 0
            ' Stays False unless the entry has a memberOf property; it decides below how slot 44
            ' is filled.
            initialpropertiesset = False

            Aus(1) = TheDevOrDomain
            For idx As Integer = 0 To minoridx - 1
                Select Case mProperties(idx).ToUpper
                    Case "NAME"
                        Aus(0) = valpropertiesa(idx)
                    Case "DESCRIPTION"
                        Aus(2) = valpropertiesa(idx)
                    Case "DEPARTMENT"   'departmentnumber
                        Aus(3) = valpropertiesa(idx)
                    Case "GIVENNAME"
                        Aus(4) = valpropertiesa(idx)
                    Case "INITIALS"

                        ' Held until all properties are read, because the full name is built then.
                        fmid = valpropertiesa(idx)
                    Case "GIVENNAME"
                        Aus(5) = valpropertiesa(idx)
                    Case "SN"   'Surname
                        Aus(6) = valpropertiesa(idx)
                    Case "MIDDLENAME"
                        Aus(7) = valpropertiesa(idx)
                    Case "USERACCOUNTCONTROL" ' (Aus(8) = enabledd, aus(9) = "lockedout", aus(19), pwd not req)
                        'User account flags may come in a stream.
                        useraccountcontrol = Val(valpropertiesa(idx))
                        ' With these masks, a userAccountControl of 544 (512 + 32) gives No for
                        ' locked out and Yes for password not required. An entry without the
                        ' property leaves slots 8, 9 and 19 as Nothing.
                        If (useraccountcontrol And ACCOUNTDISABLE) Then
                            Aus(8) = "Yes"
                        Else
                            Aus(8) = "No"
                        End If
                        If (useraccountcontrol And LOCKOUT_FLAG) Then
                            Aus(9) = "Yes"
                        Else
                            Aus(9) = "No"
                        End If
                        If (useraccountcontrol And PASSWD_NOTREQD) Then
                            Aus(19) = "Yes"
                        Else
                            Aus(19) = "No"
                        End If
                    Case "LASTLOGON"
                        Aus(10) = valpropertiesa(idx)
                    Case "LASTLOGOFF"
                        Aus(11) = valpropertiesa(idx)
                    Case "BADPASSWORDTIME"
                        Aus(12) = valpropertiesa(idx)
                    Case "BADLOGINADDRESS"
                        ' The property's value is not copied; its presence alone sets the column
                        ' to N/A.
                        Aus(13) = "N/A"
                    Case "BADPWDCOUNT"
                        Aus(14) = valpropertiesa(idx)
                    Case "ACCOUNTEXPIRES"
                        Aus(15) = valpropertiesa(idx)
                    Case "PASSWORDEXPIRATIONDATE"
                        Aus(16) = valpropertiesa(idx)
                    Case "PASSWORDLASTCHANGED"
                        Aus(17) = valpropertiesa(idx)
                    Case "PASSWORDMINIMUMLENGTH"
                        Aus(18) = valpropertiesa(idx)
                    Case "REQUIREUNIQUEPASSWORD"
                        Aus(20) = valpropertiesa(idx)
                    Case "HOMEDIRECTORY"
                        Aus(21) = valpropertiesa(idx)
                    Case "LOGINHOURS"
                        Aus(22) = valpropertiesa(idx)
                    Case "LOGINSCRIPT"
                        Aus(23) = valpropertiesa(idx)
                    Case "LOGINWORKSTATIONS"
                        Aus(24) = valpropertiesa(idx)
                    Case "MAXLOGINS"
                        Aus(25) = valpropertiesa(idx)
                    Case "GRACELOGINSREMAINING"
                        Aus(26) = valpropertiesa(idx)
                    Case "PRIMARYGROUPID"
                        ' Kept as a number rather than a column; it feeds the cache lookup and the
                        ' group query when memberOf is absent, and it stays 0 when the entry has
                        ' no such property.
                        PrimGrid = Val(valpropertiesa(idx))
                    Case "GRACELOGINSALLOWED"
                        Aus(27) = valpropertiesa(idx)
                    Case "PROFILE"
                        Aus(28) = valpropertiesa(idx)
                    Case "MAXSTORAGE"
                        Aus(29) = valpropertiesa(idx)
                        ' Only the exact text -1 is replaced by No Limit; any other value passes
                        ' through unchanged.
                        If Aus(29) = "-1" Then Aus(29) = "No Limit"

                    Case "ADSPATH"
                        ' The column holds the path the search was rooted at, not the returned
                        ' adsPath value, and is set only when the result carries an adsPath
                        ' property.
                        Aus(30) = TheUsername

                    Case "MANAGER"
                        Aus(31) = valpropertiesa(idx)
                    Case "NAMEPREFIX"
                        Aus(32) = valpropertiesa(idx)
                    Case "NAMESUFFIX"
                        Aus(33) = valpropertiesa(idx)
                    Case "PHYSICALDELIVERYOFFICENAME"
                        Aus(34) = valpropertiesa(idx)
                    Case "THUMBNAILPHOTO"       'picture
                        Aus(35) = valpropertiesa(idx)
                    Case "POSTALADDRESS"
                        Aus(36) = valpropertiesa(idx)
                    Case "POSTALCODE"
                        Aus(37) = valpropertiesa(idx)
                    Case "MOBILE"       'primary
                        Aus(38) = valpropertiesa(idx)
                    Case "TELEPHONENUMBER"      'primary
                        Aus(39) = valpropertiesa(idx)
                    Case "HOMEPHONE"
                        Aus(40) = valpropertiesa(idx)
                    Case "TELEPHONEPAGER" 'personalpager
                        Aus(41) = valpropertiesa(idx)
                    Case "TITLE"
                        Aus(42) = valpropertiesa(idx)

                    Case "WWWHOMEPAGE"
                        Aus(43) = valpropertiesa(idx)
                    Case "MEMBEROF"
                        ' The group list is built after all properties are read, once NAME is known.
                        initialpropertiesset = True
                End Select
            Next
            ' The full name uses given name, initials and surname, whatever their property order.
            ' "John", "Q" and "Smith" give "John Q Smith". Missing initials leave a double space.
            If Aus(6) IsNot Nothing Then
                Aus(5) = Aus(4) & " " & fmid & " " & Aus(6)
            End If
            ' With memberOf present, the group column comes from NewGroups2 using the account name
            ' in slot 0, and the primary group path below is skipped.
            If initialpropertiesset Then
                Aus(44) = NewGroups2(Aus(0), TheDevOrDomain)
            End If
            If initialpropertiesset = False Then
                'Thu, 25 Apr 2002 18:43:57 GMT
                'Test.. use previously cached primary group id of the same user.
                Dim k As String = CachedGroupnamefromRid(PrimGrid)
                ' An empty string from the cache means no entry for this RID. On a miss the name
                ' is fetched from the directory and appended to the shared cache, so later users
                ' with the same RID skip the ADO query.
                If k.Length > 0 Then
                    Aus(44) = k
                Else
                    Aus(44) = GetNameFromRid(TheDevOrDomain, PrimGrid) 'get based on the rid
                    AddtoCache(Aus(44), PrimGrid)
                End If

            End If

            ActualMajorIdx = ActualMajorIdx + 1
            ' Slots are passed strictly by index, so renumbering a slot above also changes which
            ' event parameter receives that value.
            RaiseEvent UserDetailWinNTb(Aus(0), Aus(1), Aus(2), Aus(3), Aus(4), Aus(5), Aus(6), Aus(7), Aus(8), Aus(9), Aus(10), Aus(11), Aus(12), _
   Aus(13), Aus(14), Aus(15), Aus(16), Aus(17), Aus(18), Aus(19), Aus(20), Aus(21), Aus(22), Aus(23), Aus(24), Aus(25), Aus(26), Aus(27), Aus(28), Aus(29), Aus(30), Aus(31), _
   Aus(32), Aus(33), Aus(34), Aus(35), Aus(36), Aus(37), Aus(38), Aus(39), Aus(40), Aus(41), Aus(42), Aus(43), Aus(44), _
   thenumber)

            ' ActualMajorIdx is always 1 here, so whether progress text is added and termination
            ' is checked depends only on TaskAndValue.
            If (ActualMajorIdx And TaskAndValue) = TaskAndValue Then
                AddTaskinfo(thenumber, "Processing:" & Aus(0) & "(" & ActualMajorIdx.ToString & ")")

                If GLobals.GetTaskStatus(thenumber) = GLobals.TaskStatuses.terminating Then
                    ZAddtolog("Task " & GetTaskTitle(thenumber) & " terminated")
                    Exit Sub
                End If
            End If
            End Using
            End Using
            End Using

        Catch ex As Exception

            ' Listeners tell error rows apart by the ERROR prefix in the second field, since the
            ' first field then holds the domain rather than an account name.
            RaiseEvent UserDetailWinNTb(TheDevOrDomain, "ERROR " & ex.Message, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", _
   "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", thenumber)
        End Try
    End Sub

    ''' <summary>
    ''' A shared twin of AddtoCache, for use without an instance; both write the same shared array.
    ''' The first call creates a one-element array, and each later call copies it into an array one
    ''' element longer. No check is made for an RID that is already present.
    ''' </summary>
    Private Shared Sub AddtoCacheS(ByVal Grname As String, ByVal Rid As Integer)
        If CachedPrimaryGroups Is Nothing Then
            ReDim CachedPrimaryGroups(0)
            CachedPrimaryGroups(0).GName = Grname
            CachedPrimaryGroups(0).rid = Rid
        Else
            Dim n As Integer = CachedPrimaryGroups.Length
            ReDim Preserve CachedPrimaryGroups(n)
            CachedPrimaryGroups(n).GName = Grname
            CachedPrimaryGroups(n).rid = Rid

        End If
    End Sub
    ''' <summary>
    ''' Appends a name and RID pair to the shared cache, exactly as AddtoCacheS does.
    ''' </summary>
    Private Sub AddtoCache(ByVal Grname As String, ByVal Rid As Integer)
        If CachedPrimaryGroups Is Nothing Then
            ReDim CachedPrimaryGroups(0)
            CachedPrimaryGroups(0).GName = Grname
            CachedPrimaryGroups(0).rid = Rid
        Else
            Dim n As Integer = CachedPrimaryGroups.Length
            ReDim Preserve CachedPrimaryGroups(n)
            CachedPrimaryGroups(n).GName = Grname
            CachedPrimaryGroups(n).rid = Rid

        End If
    End Sub
    ''' <summary>
    ''' Returns the name of the first cached entry whose rid equals Rid, or an empty string when the
    ''' cache is empty or holds no such RID; callers treat empty as a miss.
    ''' </summary>
    Private Shared Function CachedGroupnamefromRidS(ByVal Rid As Integer) As String
        If CachedPrimaryGroups Is Nothing Then
            Return ""
        End If
        For idx As Integer = 0 To CachedPrimaryGroups.Length - 1
            If CachedPrimaryGroups(idx).rid = Rid Then
                Return CachedPrimaryGroups(idx).GName
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Instance twin of CachedGroupnamefromRidS, with the same linear search and the same
    ''' empty-string result on a miss.
    ''' </summary>
    Private Function CachedGroupnamefromRid(ByVal Rid As Integer) As String
        If CachedPrimaryGroups Is Nothing Then
            Return ""
        End If
        For idx As Integer = 0 To CachedPrimaryGroups.Length - 1
            If CachedPrimaryGroups(idx).rid = Rid Then
                Return CachedPrimaryGroups(idx).GName
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' A shared twin of GetNameFromRid. It lists every group under the domain through the ADSI OLE
    ''' DB provider and returns the sAMAccountName of the first group whose primaryGroupToken equals
    ''' Rid. The result is an empty string when no group matches or the query fails.
    ''' </summary>
    Private Shared Function GetNameFromRidS(ByVal DomName As String, ByVal Rid As Integer) As String
        Dim adoConnection As ADODB.Connection = Nothing
        Try
            Dim adoADSI As ActiveDs.IADs
            Dim adoCommand As New ADODB.Command
            Dim adoRecordset1, r2 As ADODB.Recordset
            Dim path, fullpath As String
            Dim fullpath1 As String
            Dim sAM As Object
            Dim DisName As Object
            Dim GroupName As String = String.Empty
            Dim PrimGId As Object
            Dim ADsPath As Object
            adoConnection = CreateObject("ADODB.Connection")
            adoCommand = CreateObject("ADODB.Command")

            ' ADsDSOObject is the Active Directory OLE DB provider; the command text uses its LDAP
            ' dialect of base, filter, attribute list and scope separated by semicolons.
            adoConnection.Provider = "ADsDSOObject"
            adoConnection.Open("Active Directory Provider")
            adoCommand.ActiveConnection = adoConnection

            ' DomName is inserted into the base path as given; subtree scope returns every group
            ' below it, and the matching is done here in code, one record at a time.
            path = "<LDAP://" + DomName + ">;(objectclass=Group);distinguishedname,sAMAccountName,ADsPath,primaryGroupToken;subtree"
            adoCommand.CommandText = path

            adoRecordset1 = adoCommand.Execute()

            While Not adoRecordset1.EOF
                PrimGId = adoRecordset1.Fields("PrimaryGroupToken")
                DisName = adoRecordset1.Fields("distinguishedname")
                sAM = adoRecordset1.Fields("sAMAccountName")
                ' Each record's token is compared late-bound against Rid; the first match ends the
                ' scan, so later groups with the same token are never reached.
                If PrimGId.value = Rid Then
                    GroupName = sAM.value
                    Exit While
                End If
                adoRecordset1.MoveNext()
            End While
            adoRecordset1.Close()
            adoConnection.Close()
            adoRecordset1 = Nothing
            r2 = Nothing
            adoCommand = Nothing
            adoConnection = Nothing
            adoADSI = Nothing
            Return GroupName
        Catch e3 As Exception
            ZAddtolog("Error determining primary Group " & e3.Message)
            If adoConnection IsNot Nothing AndAlso (adoConnection.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then adoConnection.Close()
            Return ""
        End Try
    End Function

    Private Function GetNameFromRid(ByVal DomName As String, ByVal Rid As Integer) As String
        'Thu, 02 May 2002 07:21:42 GMT
        'get a primary group name given the domain name. Since this is performed for every single user in the domain(or machine), any  optimization is useful. 
        Dim adoConnection As ADODB.Connection = Nothing
        ' Same query and scan as GetNameFromRidS; each call enumerates the domain's groups, which
        ' is why GetUserDetails consults the cache first.
        Try
            Dim adoADSI As ActiveDs.IADs
            Dim adoCommand As New ADODB.Command
            Dim adoRecordset1, r2 As ADODB.Recordset
            Dim path, fullpath As String
            Dim fullpath1 As String
            Dim sAM As Object
            Dim DisName As Object
            Dim GroupName As String = String.Empty
            Dim PrimGId As Object
            Dim ADsPath As Object
            adoConnection = CreateObject("ADODB.Connection")
            adoCommand = CreateObject("ADODB.Command")

            adoConnection.Provider = "ADsDSOObject"
            adoConnection.Open("Active Directory Provider")
            adoCommand.ActiveConnection = adoConnection

            path = "<LDAP://" + DomName + ">;(objectclass=Group);distinguishedname,sAMAccountName,ADsPath,primaryGroupToken;subtree"
            adoCommand.CommandText = path

            adoRecordset1 = adoCommand.Execute()

            ' Records are read until EOF or the first matching token; when the loop ends at EOF,
            ' GroupName keeps its String.Empty start value.
            While Not adoRecordset1.EOF
                PrimGId = adoRecordset1.Fields("PrimaryGroupToken")
                DisName = adoRecordset1.Fields("distinguishedname")
                sAM = adoRecordset1.Fields("sAMAccountName")
                If PrimGId.value = Rid Then
                    GroupName = sAM.value
                    Exit While
                End If
                adoRecordset1.MoveNext()
            End While
            adoRecordset1.Close()
            adoConnection.Close()
            adoRecordset1 = Nothing
            r2 = Nothing
            adoCommand = Nothing
            adoConnection = Nothing
            adoADSI = Nothing
            Return GroupName
        Catch e3 As Exception
            ZAddtolog("Error determining primary Group " & e3.Message)
            ' State is a bit mask, so it is tested with And against adStateOpen; a connection that
            ' never opened is left alone rather than closed a second time.
            If adoConnection IsNot Nothing AndAlso (adoConnection.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then adoConnection.Close()
            Return ""
        End Try
    End Function
End Class
