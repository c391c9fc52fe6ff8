' Enumerates Active Directory user accounts over LDAP and reports each account's attributes
' through events. EnumerateAccountsDetailedB runs one paged search for person users and binds each
' hit by its adspath. It fills a 46-slot string array, resolves group text, raises
' UserDetailWinNTbS once per account and polls the task for termination every so often. The
' recursive pair walks the tree child by child: it descends into organizational units and
' containers and passes each user to GetUserProps with a first-user flag. Both paths set
' CachedPrimaryGroups to Nothing when they finish, and both report progress and check cancellation
' through the task keyed by TheNumber.
Option Strict Off
Option Explicit On
Imports System.DirectoryServices

Partial Public Class ADUsers2



    ''' <summary>
    ''' Shared entry point. TheNumber keys the task for progress and termination and is passed
    ''' through every event. A failure on one account raises an ERROR event row and the loop
    ''' continues. A failure in the search itself is only logged.
    ''' </summary>
    Public Shared Sub EnumerateAccountsDetailedB(ByVal TheDevOrDomain As String, ByVal TheNumber As Integer)
        Try
            ' Starts at 0 and is incremented only after an account's event has been raised, so
            ' failed accounts are not counted.
            Dim counter As Integer

            Dim i As Object
            Dim strpath As String
            strpath = TheDevOrDomain

            Using tmpNode As New DirectoryEntry("LDAP://" & TheDevOrDomain)
            Using mySearcher As New DirectorySearcher(tmpNode)
            ' Computer objects also carry objectClass user but have a different objectCategory, so
            ' requiring Person keeps them out of the results.
            mySearcher.Filter = "(&(objectClass=User)(objectCategory=Person))"
            ' A nonzero PageSize makes the searcher request paged results, so FindAll can return
            ' more entries than the server's per-query size limit.
            mySearcher.PageSize = 1000
            Dim result As SearchResult
            Using resCol As SearchResultCollection = mySearcher.FindAll()
            For Each result In resCol
                Dim resulttxt As String
                Dim PropsCol As ResultPropertyCollection = result.Properties
                resulttxt = "adspath"
                'Explicit item for files and folders
                Dim strname As String = ""
                ' All values of adspath are joined into one string, which becomes the path used to
                ' bind this account's own entry below.
                For Each i In PropsCol.Item(resulttxt)
                    strname = strname & i
                Next i
                strpath = strname
                Dim IsMember As Boolean
                IsMember = False

                Try

                    Using mydomain As New DirectoryEntry(strpath)
                    Dim theProps(45) As String 'MaxDefinedPosition
                    Dim whatProps(45) As String
                    Dim TheInfo(45) As String
                    ' Slot 1 always holds the domain argument, not a value read from the account.
                    TheInfo(1) = TheDevOrDomain
                    Try

                        ' Each attribute read has its own Try so one failure cannot abort the
                        ' account. With Option Strict Off, Value converts implicitly to String. A
                        ' value that cannot convert, such as a multi-valued array, lands in the
                        ' Catch and the slot becomes "". An attribute with no value gives Nothing
                        ' rather than "".
                        TheInfo(0) = mydomain.Properties("name").Value 'Name of person
                    Catch ex As Exception
                        TheInfo(0) = ""
                    End Try

                    Try
                        TheInfo(2) = mydomain.Properties("description").Value 'Description
                    Catch ex As Exception
                        TheInfo(2) = ""
                    End Try
                    Try
                        TheInfo(3) = mydomain.Properties("department").Value ' Department
                    Catch ex As Exception
                        TheInfo(3) = ""
                    End Try
                    Dim middlein As String
                    Try
                        ' The initials are kept only to build the composed full name in slot 5.
                        middlein = mydomain.Properties("initials").Value 'middle name and/or initials
                    Catch ex As Exception
                        middlein = ""

                    End Try
                    Try
                        TheInfo(4) = mydomain.Properties("givenName").Value 'Given name
                    Catch ex As Exception
                        TheInfo(4) = ""
                    End Try

                    'fullName
                    Try
                        TheInfo(5) = mydomain.Properties("fullName").Value 'Full Name
                    Catch ex As Exception
                        TheInfo(5) = ""
                    End Try
                    Try
                        TheInfo(6) = mydomain.Properties("sn").Value 'surname or lastname
                        ' Slot 5 from fullName is overwritten here or in the Catch, so it always
                        ' ends up as given name, initials and surname joined by spaces. For
                        ' example, given "Ann", no initials and surname "Lee" gives "Ann  Lee"
                        ' with two spaces.
                        TheInfo(5) = TheInfo(4) & " " & middlein & " " & TheInfo(6)
                    Catch ex As Exception
                        TheInfo(6) = ""
                        TheInfo(5) = TheInfo(4) & " " & middlein & " " & TheInfo(6)
                    End Try
                    Try
                        TheInfo(7) = mydomain.Properties("middleName").Value 'Middle Name
                    Catch ex As Exception
                        TheInfo(7) = ""
                    End Try

                    Dim liStuff As Object
                    Dim liValue As Long
                    Try
                        'userAccountControl
                        liStuff = mydomain.Properties("userAccountControl").Value
                        ' Val parses the leading number of the value. Each flag test counts as set
                        ' when the AND with its mask is nonzero. If anything here throws, slots 8,
                        ' 9 and 19 stay Nothing, because the Catch sets nothing.
                        liValue = CLng(Val(liStuff))
                        If (liValue And ACCOUNTDISABLE) Then
                            TheInfo(8) = "Yes"
                        Else : TheInfo(8) = "No"
                        End If
                        If (liValue And LOCKOUT) Then
                            TheInfo(9) = "Yes"
                        Else : TheInfo(9) = "No"
                        End If

                        If (liValue And PASSWD_NOTREQD) Then
                            TheInfo(19) = "Yes"
                        Else : TheInfo(19) = "No"
                        End If

                    Catch ex As Exception
                    End Try
                    'lastLogon
                    Try
                        liStuff = mydomain.Properties("lastLogon").Value
                        ' Conversion is skipped when there is no value, leaving slot 10 as
                        ' Nothing.
                        If Not liStuff Is Nothing Then
                            TheInfo(10) = GetDatefromLarge(liStuff)
                        End If

                    Catch ex As Exception
                        TheInfo(10) = ""
                    End Try
                    TheInfo(11) = ""
                    'badPasswordTime
                    Try
                        liStuff = mydomain.Properties("badPasswordTime").Value
                        TheInfo(12) = GetDatefromLarge(liStuff)
                    Catch ex As Exception
                        TheInfo(12) = ""
                    End Try
                    'badLoginAddress
                    Try
                        TheInfo(13) = mydomain.Properties("badLoginAddress").Value
                    Catch ex As Exception
                        TheInfo(13) = ""
                    End Try
                    'badPwdCount
                    Try
                        TheInfo(14) = mydomain.Properties("badPwdCount").Value
                    Catch ex As Exception
                        TheInfo(14) = ""
                    End Try
                    'accountExpires
                    Try
                        liStuff = mydomain.Properties("accountExpires").Value
                        ' Unlike the other date reads, this one passes True as the second argument
                        ' to GetDatefromLarge.
                        TheInfo(15) = GetDatefromLarge(liStuff, True)
                    Catch ex As Exception
                        TheInfo(15) = ""
                    End Try
                    'passwordExpirationDate
                    Try
                        liStuff = mydomain.Properties("passwordExpirationDate").Value
                        TheInfo(16) = GetDatefromLarge(liStuff)
                    Catch ex As Exception
                        TheInfo(16) = ""
                    End Try
                    Try
                        liStuff = mydomain.Properties("passwordLastChanged").Value
                        TheInfo(17) = GetDatefromLarge(liStuff)
                    Catch ex As Exception
                        TheInfo(17) = ""
                    End Try
                    Try
                        TheInfo(18) = mydomain.Properties("passwordMinimumLength").Value
                    Catch ex As Exception
                        TheInfo(18) = ""
                    End Try
                    Try
                        TheInfo(20) = mydomain.Properties("requireUniquePassword").Value

                    Catch ex As Exception
                        TheInfo(20) = ""
                    End Try
                    Try
                        TheInfo(21) = mydomain.Properties("homeDirectory").Value
                    Catch ex As Exception
                        TheInfo(21) = ""
                    End Try
                    Try
                        TheInfo(22) = mydomain.Properties("loginHours").Value
                    Catch ex As Exception
                        TheInfo(22) = ""
                    End Try
                    Try
                        TheInfo(23) = mydomain.Properties("scriptPath").Value
                    Catch ex As Exception
                        TheInfo(23) = ""
                    End Try
                    Try
                        TheInfo(24) = mydomain.Properties("userWorkstations").Value
                    Catch ex As Exception
                        TheInfo(24) = ""
                    End Try
                    Try
                        TheInfo(25) = mydomain.Properties("maxLogins").Value
                    Catch ex As Exception
                        TheInfo(25) = ""
                    End Try
                    Try
                        TheInfo(26) = mydomain.Properties("graceLoginsRemaining").Value
                    Catch ex As Exception
                        TheInfo(26) = ""
                    End Try
                    Dim primaryGroupID As String
                    Dim getvalued As Integer
                    Try
                        ' The primary group RID is parsed to an integer, and 0 is used if it is
                        ' missing or unreadable. It is only consulted when the memberOf step below
                        ' fails.
                        primaryGroupID = mydomain.Properties("primaryGroupID").Value
                        getvalued = CInt(Val(primaryGroupID))
                    Catch ex As Exception
                        getvalued = 0
                    End Try


                    Try
                        TheInfo(27) = mydomain.Properties("graceLoginsAllowed").Value
                    Catch ex As Exception
                        TheInfo(27) = ""
                    End Try
                    Try
                        TheInfo(28) = mydomain.Properties("ProfilePath").Value
                    Catch ex As Exception
                        TheInfo(28) = ""
                    End Try


                    Try
                        TheInfo(29) = mydomain.Properties("maxStorage").Value
                        ' A stored maxStorage of -1 is shown as "no limit".
                        If TheInfo(29) = "-1" Then TheInfo(29) = "no limit"
                    Catch ex As Exception
                        TheInfo(29) = ""
                    End Try
                    Try
                        ' The bound entry's own path is preferred, with the adspath string as the
                        ' fallback.
                        TheInfo(30) = mydomain.Path
                    Catch ex As Exception
                        TheInfo(30) = strpath
                    End Try
                    Try
                        TheInfo(31) = mydomain.Properties("manager").Value 'Manager
                    Catch ex As Exception
                        TheInfo(31) = ""
                    End Try

                    Try
                        TheInfo(32) = mydomain.Properties("namePrefix").Value
                    Catch ex As Exception
                        TheInfo(32) = ""
                    End Try
                    Try
                        TheInfo(33) = mydomain.Properties("nameSuffix").Value 'namesuffix
                    Catch ex As Exception
                        TheInfo(33) = ""
                    End Try
                    Try
                        TheInfo(34) = mydomain.Properties("physicalDeliveryOfficeName").Value 'office location
                    Catch ex As Exception
                        TheInfo(34) = ""
                    End Try
                    Try
                        TheInfo(35) = mydomain.Properties("thumbnailPhoto").Value
                    Catch ex As Exception
                        TheInfo(35) = ""
                    End Try
                    Try
                        TheInfo(36) = mydomain.Properties("postalAddress").Value
                    Catch ex As Exception
                        TheInfo(36) = ""
                    End Try
                    Try
                        TheInfo(37) = mydomain.Properties("postalCode").Value 'ZIP/Postal Code
                    Catch ex As Exception
                        TheInfo(37) = ""
                    End Try
                    Try
                        TheInfo(38) = mydomain.Properties("mobile").Value 'mobile phone
                    Catch ex As Exception
                        TheInfo(38) = ""
                    End Try
                    Try
                        TheInfo(39) = mydomain.Properties("telephoneNumber").Value 'phone number
                    Catch ex As Exception
                        TheInfo(39) = ""
                    End Try
                    Try
                        TheInfo(40) = mydomain.Properties("homePhone").Value

                    Catch ex As Exception
                        TheInfo(40) = ""
                    End Try
                    Try
                        TheInfo(41) = mydomain.Properties("telephonePager").Value 'pager
                    Catch ex As Exception
                        TheInfo(41) = ""
                    End Try
                    Try
                        TheInfo(42) = mydomain.Properties("title").Value
                    Catch ex As Exception
                        TheInfo(42) = ""
                    End Try
                    Try
                        TheInfo(43) = mydomain.Properties("wwwHomePage").Value
                    Catch ex As Exception
                        TheInfo(43) = ""
                    End Try


                    Try
                        ' The memberOf value itself is not used. IsMember becomes True whenever
                        ' this read and NewGroupsS both complete without throwing. Only a failure
                        ' here sends the code to the primary-group lookup below.
                        Dim memberOfValue As Object = mydomain.Properties("memberOf").Value
                        IsMember = True
                        TheInfo(44) = NewGroupsS(TheInfo(0), TheDevOrDomain)
                    Catch ex As Exception
                        TheInfo(44) = ""
                        IsMember = False

                    End Try
                    Try
                        If Not IsMember Then
                            'New way, faster way
                            'its not on the users list, we need to look up the group name.
                            Dim grpName As String
                            ' An empty string means a cache miss. The name is then queried by RID
                            ' and added to the cache, so later users with the same primary group
                            ' skip the query. The cache lasts until CachedPrimaryGroups is set to
                            ' Nothing after the loop.
                            grpName = CachedGroupnamefromRidS(getvalued)
                            If grpName.Length > 0 Then
                                TheInfo(44) = grpName
                            Else
                                TheInfo(44) = GetNameFromRidS(TheDevOrDomain, getvalued)
                                AddtoCacheS(TheInfo(44), getvalued)
                            End If
                        End If

                    Catch ex As Exception
                        GLobals.ZAddtolog("Error during user account enumeration. " & ex.Message)
                    End Try
                    Try


                        ' Only a subset of TheInfo slots is passed, in this fixed order, followed
                        ' by the task number.
                        RaiseEvent UserDetailWinNTbS(TheInfo(0), TheInfo(1), TheInfo(2), TheInfo(3), TheInfo(4), TheInfo(5), TheInfo(6),
                                                  TheInfo(7), TheInfo(8), TheInfo(9), TheInfo(10), TheInfo(12), TheInfo(14), TheInfo(15),
                                                  TheInfo(16), TheInfo(17), TheInfo(19), TheInfo(21), TheInfo(23), TheInfo(24), TheInfo(28),
                                                  TheInfo(29), TheInfo(30), TheInfo(31), TheInfo(32), TheInfo(33), TheInfo(34), TheInfo(35),
                                                  TheInfo(36), TheInfo(37), TheInfo(38), TheInfo(39), TheInfo(40), TheInfo(41), TheInfo(42),
                                                  TheInfo(43), TheInfo(44), TheNumber)
                        counter = counter + 1
                        ' Progress and termination are checked only when counter contains every
                        ' bit of TaskAndValue. For a mask of 15, that holds at counts 15, 31, 47
                        ' and so on.
                        If (counter And TaskAndValue) = TaskAndValue Then
                            AddTaskinfo(TheNumber, "Processing:" & TheInfo(0) & "(" & counter.ToString & ")")
                            If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                                GLobals.ZAddtolog("Task " & GetTaskTitle(TheNumber) & " terminated")

                                ' Leaves the result loop. The Using blocks still dispose the
                                ' collection, searcher and root entry, and the cache is cleared
                                ' afterwards.
                                Exit For
                            End If
                        End If

                    Catch ex As Exception
                        GLobals.ZAddtolog("Error " & ex.Message)
                    End Try
                    End Using
                Catch ex As Exception
                    ' On an error binding or reading an account, an event is still raised. Its
                    ' first argument is the domain argument, its second is "ERROR " plus the
                    ' message, and the rest are empty, so the consumer receives one row for each
                    ' failed account.
                    RaiseEvent UserDetailWinNTbS(TheDevOrDomain, "ERROR " & ex.Message,
                                                 "", "", "", "", "",
                                                 "", "", "", "", "",
                                                 "", "", "", "", "",
                                                 "", "", "", "", "",
                                                 "", "", "", "", "",
                                                 "", "", "", "", "",
                                                 "", "", "", "", "",
                                                 TheNumber)

                End Try
            Next
            End Using
            End Using
            End Using


            ' Reached only when the outer Try did not throw, so the cache is cleared only on that
            ' path.
            CachedPrimaryGroups = Nothing


        Catch ex As Exception
            ' Errors from the search or from disposing the collection land here and are only
            ' logged; no event is raised.
            GLobals.ZAddtolog("Error EnumerateAccoutnsDetailed: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reads MaxPwdAge from the domain root and stores the combined 64-bit value in MaxAge.
    ''' </summary>
    Private Sub GetMaxAge(ByVal Domname As String)
        Dim tmpN As System.DirectoryServices.DirectoryEntry
        tmpN = New System.DirectoryServices.DirectoryEntry("LDAP://" & Domname)
        Dim MaxpwdAge As ActiveDs.LargeInteger = tmpN.Properties("MaxPwdAge").Value

        ' LowPart is signed, so it is masked to its unsigned 32-bit value before being added to
        ' HighPart shifted up by 32 bits. For example, HighPart 0 and LowPart -1 give 4294967295,
        ' not -1.
        MaxAge = CLng(MaxpwdAge.HighPart * (2 ^ 32) + (CLng(MaxpwdAge.LowPart) And &HFFFFFFFFL))
        tmpN.Dispose()


    End Sub

    'returns an array of values of the specified user
    Public Sub EnumerateAccountsDetailedrecurseStart(ByVal Thepath As String, ByRef theProps() As String, ByVal TheNumber As Integer)
        ' Starts the walk with isfirst True, so the first user reached gets the first-user flag.
        EnumerateAccountsDetailedRecurse(Thepath, theProps, TheNumber, True)


    End Sub
    Public Sub EnumerateAccountsDetailedRecurse(ByVal Thepath As String, ByRef theProps() As String, ByVal TheNumber As Integer, ByVal isfirst As Boolean)

        Try
            Dim strpath As String
            strpath = Thepath
            ' The case-insensitive check adds the scheme only when the path lacks it.
            If InStr(strpath.ToUpper, "LDAP://") = 0 Then strpath = "LDAP://" & Thepath
            Dim DomPath As String
            Dim tmppos As Integer
            DomPath = Thepath
            Dim orgdompath As String
            orgdompath = DomPath
            tmppos = InStr(Thepath, "DC=")
            If tmppos > 0 Then
                DomPath = Mid(Thepath, tmppos, Thepath.Length)
            End If
            ' Runs on every recursive call before the children are read. If it throws, that level
            ' processes no children and goes straight to the Catch.
            GetMaxAge(DomPath)
            Dim counter As Integer
            Dim CompEntry As DirectoryEntry
            Dim newEntry As DirectoryEntry

            newEntry = New DirectoryEntry(strpath)
            counter = 0
            For Each CompEntry In newEntry.Children
                ' Pumps the Windows Forms message queue so the UI stays responsive during a long
                ' walk.
                Application.DoEvents()

                counter = counter + 1
                ' Organizational units and containers recurse. isfirst is passed ByVal, so a child
                ' clearing it is not seen by the caller. For example, if the first user lies
                ' inside an OU and another user follows that OU at the parent level, both users
                ' are passed True.
                Select Case CompEntry.SchemaClassName.ToUpper
                    Case "ORGANIZATIONALUNIT"
                        EnumerateAccountsDetailedRecurse(CompEntry.Path, theProps, TheNumber, isfirst)

                    Case "CONTAINER"
                        EnumerateAccountsDetailedRecurse(CompEntry.Path, theProps, TheNumber, isfirst)
                    Case "USER" 'for users

                        ' The test is true when bits 4 and 16 are both set in counter, for example
                        ' at 20 to 23, 28 to 31 and 52. counter counts every child, not just
                        ' users, so whether the check runs depends on the user's position among
                        ' its siblings.
                        If (counter And 20) = 20 Then
                            Dim strname As String
                            ' Starts at position 4, which drops the three-character "CN=" prefix
                            ' of the relative name before it is shown in the progress text.
                            strname = Mid(CompEntry.Name, 4, CompEntry.Name.Length)
                            AddTaskinfo(TheNumber, "Processing:" & strname)
                            If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                                GLobals.ZAddtolog("Task " & GetTaskTitle(TheNumber) & " terminated")
                                Exit For
                            End If
                        End If
                        ' The user's full path and the domain part are passed on, along with the
                        ' requested property names. isfirst is then cleared, so later users at
                        ' this level and in deeper calls get False.
                        GetUserProps(CompEntry.Path, DomPath, theProps, TheNumber, isfirst)
                        isfirst = False
                End Select
                ' Each child entry is disposed once it has been handled.
                CompEntry.Dispose()

            Next
            newEntry.Dispose()

            ' Runs at the end of every call, including nested ones, so the shared cache is cleared
            ' each time a sub-container finishes.
            CachedPrimaryGroups = Nothing
        Catch ex As Exception
            ' The header lists "Name", "Located in" and then each requested property name, all
            ' tab-separated.
            Dim PropHeader As String = "Name" & vbTab & "Located in"
            For i As Integer = 0 To theProps.Length - 1
                PropHeader = PropHeader & vbTab & theProps(i)
            Next
            'send a blank
            RaiseEvent UserPropsData("Name", "Located In", PropHeader, TheNumber, True)
            RaiseEvent UserPropsData("ERROR", "ERROR", "ERROR" & vbTab & Thepath & vbTab & ex.Message, TheNumber, False)
            GLobals.ZAddtolog("Error EnumerateAccoutnsDetailed: " & ex.Message)
        End Try

    End Sub
End Class
