' Lists user accounts in short form, either from an LDAP directory container or from a computer's
' local accounts through the WinNT provider. ADUserSimpleSearch and LocalEnumerateAccountsSimple
' write one tab-separated line per user to a file. LocalEnumerateAccountsSimpleoLD and
' LocalEnumerateAccountsDetailedB pass each user to listeners through the UserInfoz and
' UserDetailWinNTbL events instead. Each method posts progress for its task number and polls
' GetTaskStatus, so a task marked terminating stops early and is logged.
Imports System.DirectoryServices
Imports ADODB
Imports System.IO

Partial Public Class ADUsers2


    ''' <summary>
    ''' Runs a paged LDAP search under the container and writes name, container, description,
    ''' givenName and the account-disabled flag for each user, separated by tabs.
    ''' </summary>
    Public Sub ADUserSimpleSearch(ByVal container As String, ByVal outfile As String, ByVal mytasknumber As Integer)
        ' this is called for an OU or a domain to search for all users contained in it.

        Dim mywriter As New StreamWriter(outfile)

        Dim mydir As System.DirectoryServices.DirectorySearcher = Nothing

        Try
            Dim i As Integer
            Dim S As System.DirectoryServices.SearchResult
            Dim ds As System.DirectoryServices.DirectoryEntry
            Dim s3 As String
            Const staticline As String = ""
            Dim mylastlogin As String
            Dim displayname As String
            Dim scriptpath As String
            Const sepline As String = "|"
            Dim mydescription As String
            Dim myContainer As String
            Dim myfullname As String
            Dim myLockout As String
            Dim commonstring As String


            i = 0

            ds = New System.DirectoryServices.DirectoryEntry("LDAP://" & container)
            mydir = New DirectorySearcher(ds)


            mydir.SearchRoot.Path = "LDAP://" & container
            ' Requiring objectCategory=Person leaves out computer accounts, whose objectClass
            ' chain also contains user.
            mydir.Filter = "(&(objectClass=User)(objectCategory=Person))"

            ' A non-zero page size turns on paged retrieval, so FindAll returns every match in
            ' pages of 1000 instead of stopping at the server's size limit.
            mydir.PageSize = 1000

            Using results As SearchResultCollection = mydir.FindAll
            For Each S In results
                Dim UserEntryProperties As System.DirectoryServices.ResultPropertyCollection
                UserEntryProperties = S.Properties


                mylastlogin = String.Empty

                scriptpath = String.Empty

                displayname = String.Empty

                myContainer = container
                mydescription = String.Empty
                myfullname = String.Empty
                myLockout = "No"

                Dim temp As Object

                ' A property can hold several values; each For Each keeps the last one, and an
                ' empty collection leaves the empty string set above.
                temp = UserEntryProperties.Item("name")
                For Each olditem As String In temp
                    displayname = olditem
                Next

                ' Any failure reading givenName or description yields an empty field rather than
                ' ending the search.
                Try
                    temp = UserEntryProperties.Item("givenName")

                    For Each olditem As String In temp
                        myfullname = olditem
                    Next


                Catch ex As Exception
                    myfullname = ""
                End Try

                Try
                    temp = UserEntryProperties.Item("description")
                    For Each olditem As String In temp
                        mydescription = olditem
                    Next
                Catch ex As Exception
                    mydescription = ""

                End Try


                Dim mylocktest As Integer

                temp = UserEntryProperties.Item("useraccountcontrol")

                'Yes, there is a better way to do this - but I don't know it
                For Each olditem As Integer In temp
                    mylocktest = olditem
                Next

                ' Only the ACCOUNTDISABLE bit of userAccountControl is tested, so this column
                ' holds the disabled state as YES or NO.
                If (mylocktest And ACCOUNTDISABLE) <> 0 Then
                    myLockout = "YES"
                Else
                    myLockout = "NO"
                End If

                i = i + 1

                ' -1 has every bit set, so this is true for every count from 1 upward and progress
                ' and termination are handled for each user.
                If (i And -1) <> 0 Then
                    AddTaskinfo(mytasknumber, "Processing:" + displayname + "(" + i.ToString + ")")
                    If GetTaskStatus(mytasknumber) = TaskStatuses.terminating Then
                        ZAddtolog("Task " & GetTaskTitle(mytasknumber) & " terminated")
                        Exit For
                    End If

                End If


                commonstring = displayname + vbTab + myContainer + vbTab + mydescription + vbTab + myfullname + vbTab + myLockout
                mywriter.WriteLine(commonstring)

            Next
            End Using

            mywriter.Close()

            Exit Sub

        Catch failure As Exception
            ' Lines already written stay in the file, followed by one line naming the container
            ' and the exception message.
            mywriter.WriteLine("Error processing users for " & container & ". " & failure.Message)
            mywriter.Close()
            Exit Sub

        Finally
            ' ds is reachable through SearchRoot, so the searcher and its root are both disposed
            ' on success, error or early exit.
            If mydir IsNot Nothing Then
                mydir.SearchRoot.Dispose()
                mydir.Dispose()
            End If
        End Try


    End Sub
    ''' <summary>
    ''' Binds a computer's account container through WinNT and writes name, the name as passed,
    ''' description, full name and disabled flag for each local user.
    ''' </summary>
    Public Sub LocalEnumerateAccountsSimple(ByVal Thedevordomain As String, ByVal outfile As String, ByVal TheNumber As Integer)

        'doesn't go recursive

        Dim TraverseDomainDevice As String


        Dim mywriter As StreamWriter = Nothing
        Try
            mywriter = New StreamWriter(outfile)
            Dim allobjects As ActiveDs.IADs
            Dim mycontainer As ActiveDs.IADsContainer

            Dim pstrADsPath As String

            Dim mycounter As Integer
            Dim GrandString As String
            Dim TheClass As String
            Dim mydevice As ActiveDs.IADs
            Dim index As Integer


            mycounter = 0

            ' Slots 0 to 4 are filled but slot 5 stays Nothing, so each line ends with a tab and
            ' an empty field.
            Dim myStuff(5) As String

            TraverseDomainDevice = Thedevordomain

            If InStr(Thedevordomain, "\\") = 1 Then
                TraverseDomainDevice = Mid(Thedevordomain, 3, Len(Thedevordomain))
            Else
                TraverseDomainDevice = Thedevordomain
            End If

            pstrADsPath = "WinNT://" & TraverseDomainDevice & ",computer"
            mycontainer = GetObject(pstrADsPath)
            mycontainer.Filter = New Object() {"user"}

            For Each allobjects In mycontainer

                TheClass = allobjects.Class


                If UCase(allobjects.Class) = "USER" Then
                    ' Description, FullName and AccountDisabled are read late-bound through CObj
                    ' because IADs does not declare them; a missing property throws and gives N/A.
                    mydevice = GetObject(allobjects.ADsPath)

                    myStuff(0) = mydevice.Name
                    myStuff(1) = Thedevordomain


                    Try
                        myStuff(2) = CObj(mydevice).Description
                    Catch ex As Exception
                        myStuff(2) = "N/A"
                    End Try

                    Try
                        myStuff(3) = CObj(mydevice).FullName
                    Catch ex As Exception
                        myStuff(3) = "N/A"
                    End Try

                    Try
                        If CObj(mydevice).AccountDisabled = True Then
                            myStuff(4) = "YES"
                        Else
                            myStuff(4) = "NO"
                        End If
                    Catch ex As Exception
                        myStuff(4) = "N/A"
                    End Try

                    mycounter = mycounter + 1
                    ' Progress is posted once the counter passes 100, about every 101st user, and
                    ' then the counter restarts at 0.
                    If mycounter > 100 Then
                        AddTaskinfo(TheNumber, "Processing:" + myStuff(0))
                        mycounter = 0
                    End If

                    GrandString = String.Empty

                    For index = 0 To myStuff.Length - 1
                        GrandString = GrandString + myStuff(index)
                        If index < myStuff.Length - 1 Then
                            GrandString = GrandString + vbTab
                        End If
                    Next


                    mywriter.WriteLine(GrandString)
                    ' Termination is checked only when the counter has all the bits of
                    ' TaskAndValue set, following the counter's 0 to 100 cycle.
                    If (mycounter And TaskAndValue) = TaskAndValue Then
                        If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                            ZAddtolog("Task " & GetTaskTitle(TheNumber) & " terminated")
                            Exit For

                        End If

                    End If

                End If

            Next

            mywriter.Close()
        Catch ex As Exception
            ' The partial file is closed and the error is shown in a dialog, not written to the
            ' file.
            If mywriter IsNot Nothing Then mywriter.Close()
            MsgBox("ERROR enumerating users for " & Thedevordomain & ". " & ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Same enumeration as LocalEnumerateAccountsSimple, but each user's five fields go out through
    ''' UserInfoz, with progress posted for every user.
    ''' </summary>
    Public Sub LocalEnumerateAccountsSimpleoLD(ByVal TheDevOrDomain As String, ByVal TheNumber As Integer)

        Dim mycounter As Integer
        Dim TheClass As String
        Dim mydevice As ActiveDs.IADs
        Dim index As Integer

        Dim TraverseDomainDevice As String

        mycounter = 0
        ' The array is reused, but slots 0 to 4 are overwritten for every user, so nothing carries
        ' over between accounts.
        Dim Stuff(5) As String

        TraverseDomainDevice = TheDevOrDomain

        If InStr(TheDevOrDomain, "\\") = 1 Then
            TraverseDomainDevice = Mid(TheDevOrDomain, 3, Len(TheDevOrDomain))
        Else
            TraverseDomainDevice = TheDevOrDomain
        End If

        Dim myobjects As String
        myobjects = "WinNT://" & TraverseDomainDevice & ",computer"

        Try

            Dim MyImportantPeopleParent As ActiveDs.IADsContainer
            MyImportantPeopleParent = GetObject(myobjects)
            MyImportantPeopleParent.Filter = New Object() {"user"}

            For Each allobjects As ActiveDs.IADs In MyImportantPeopleParent

                TheClass = allobjects.Class


                If UCase(allobjects.Class) = "USER" Then
                    mydevice = GetObject(allobjects.ADsPath)

                    Stuff(0) = mydevice.Name
                    Stuff(1) = TheDevOrDomain


                    Try
                        Stuff(2) = CObj(mydevice).Description
                    Catch ex As Exception
                        Stuff(2) = "N/A"
                    End Try

                    Try
                        Stuff(3) = CObj(mydevice).FullName
                    Catch ex As Exception
                        Stuff(3) = "N/A"
                    End Try

                    Try
                        If CObj(mydevice).AccountDisabled = True Then
                            Stuff(4) = "YES"
                        Else
                            Stuff(4) = "NO"
                        End If
                    Catch ex As Exception
                        Stuff(4) = "N/A"
                    End Try

                    mycounter = mycounter + 1
                    AddTaskinfo(TheNumber, "Processing:" + Stuff(0))

                    RaiseEvent UserInfoz(Stuff(0), Stuff(1), Stuff(2), Stuff(3), Stuff(4), TheNumber)


                    If (mycounter And TaskAndValue) = TaskAndValue Then
                        If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                            ZAddtolog("Task " & GetTaskTitle(TheNumber) & " terminated")
                            ' Exit Try leaves the loop and the Try at once, so a requested stop
                            ' raises no error event.
                            Exit Try

                        End If

                    End If

                End If

            Next
        Catch ex As Exception
            ' Errors are reported in-band as one event with ERROR as the name, then the stripped
            ' device name and the exception message.
            RaiseEvent UserInfoz("ERROR", TraverseDomainDevice, ex.Message, "", "-", TheNumber)
        End Try


    End Sub

    ''' <summary>
    ''' Binds each local user as IADsUser and raises UserDetailWinNTbL with description, full name,
    ''' disabled and locked state, last login, home directory, login script, profile, storage limit,
    ''' ADs path and groups.
    ''' </summary>
    Public Sub LocalEnumerateAccountsDetailedB(ByVal TheDevOrDomain As String, ByVal TheNumber As Integer)

        Dim mycounter As Integer
        Dim TheClass As String
        Dim index As Integer

        Dim TraverseDomainDevice As String


        mycounter = 0

        TraverseDomainDevice = TheDevOrDomain

        If InStr(TheDevOrDomain, "\\") = 1 Then
            TraverseDomainDevice = Mid(TheDevOrDomain, 3, Len(TheDevOrDomain))
        Else
            TraverseDomainDevice = TheDevOrDomain
        End If

        Dim myobjects As String
        myobjects = "WinNT://" & TraverseDomainDevice & ",computer"

        Try

            Dim MyImportantPeopleParent As ActiveDs.IADsContainer
            MyImportantPeopleParent = GetObject(myobjects)
            MyImportantPeopleParent.Filter = New Object() {"user"}

            For Each allobjects As ActiveDs.IADs In MyImportantPeopleParent

                TheClass = allobjects.Class


                If UCase(allobjects.Class) = "USER" Then

                    Dim MyADSUser As ActiveDs.IADsUser
                    MyADSUser = GetObject(allobjects.ADsPath)

                    ' GetInfo loads the property cache first; if it throws, the outer Catch ends
                    ' the whole enumeration, not just this user.
                    MyADSUser.GetInfo()

                    ' Declared inside the loop so each user starts fresh, which matters for slot
                    ' 13, built by appending. Slot 7 is never set or passed.
                    Dim Stuff(13) As String

                    Stuff(0) = MyADSUser.Name
                    Stuff(1) = TheDevOrDomain

                    Try
                        Stuff(2) = MyADSUser.Description
                    Catch ex As Exception
                        Stuff(2) = "N/A"
                    End Try

                    Try
                        Stuff(3) = MyADSUser.FullName
                    Catch ex As Exception
                        Stuff(3) = "N/A"
                    End Try

                    Try
                        If MyADSUser.AccountDisabled = True Then
                            Stuff(4) = "YES"
                        Else
                            Stuff(4) = "No"
                        End If
                    Catch ex As Exception
                        Stuff(4) = "N/A"
                    End Try

                    Try
                        ' Lock state and last login are converted to text on assignment, so the
                        ' lock field reads True or False.
                        Stuff(5) = MyADSUser.IsAccountLocked
                    Catch ex As Exception
                        Stuff(5) = "N/A"
                    End Try

                    Try
                        Stuff(6) = MyADSUser.LastLogin
                    Catch ex As Exception
                        Stuff(6) = "N/A"
                    End Try

                    Try
                        Stuff(8) = MyADSUser.HomeDirectory
                    Catch ex As Exception
                        Stuff(8) = "N/A"
                    End Try

                    Try
                        Stuff(9) = MyADSUser.LoginScript
                    Catch ex As Exception
                        Stuff(9) = "N/A"
                    End Try

                    Try
                        Stuff(10) = MyADSUser.Profile
                    Catch ex As Exception
                        Stuff(10) = "N/A"
                    End Try

                    Try
                        Stuff(11) = MyADSUser.MaxStorage  'MaxStorage property of the User class retrieves the value of the maxStorage attribute, which specifies the maximum amount of disk space the user can consume. If MaxStorage returns -1, the user can consume an unlimited amount of disk space


                        ' MaxStorage is already text here, so -1 is matched as a string and
                        ' becomes No Limit; other numbers pass through as digits.
                        If Stuff(11) = "-1" Then
                            Stuff(11) = "No Limit"
                        End If

                    Catch ex As Exception
                        Stuff(11) = "N/A"

                    End Try

                    Try
                        Stuff(12) = MyADSUser.ADsPath
                    Catch ex As Exception
                        Stuff(12) = "N/A"
                    End Try
                    Try

                        ' Each group name is appended after a space, so groups A and B give " A
                        ' B"; a failure part way replaces the whole field with N/A.
                        For Each MyADSsDirect As ActiveDs.IADsGroup In MyADSUser.Groups()
                            Stuff(13) = Stuff(13) + " " + MyADSsDirect.Name
                        Next

                    Catch ex As Exception
                        Stuff(13) = "N/A"
                    End Try
                    mycounter = mycounter + 1
                    AddTaskinfo(TheNumber, "Processing:" + Stuff(0))
                    RaiseEvent UserDetailWinNTbL(Stuff(0), Stuff(1), Stuff(2), Stuff(3), Stuff(4), Stuff(5), Stuff(6), Stuff(8), Stuff(9), Stuff(10), Stuff(11), Stuff(12), Stuff(13), TheNumber)


                    If (mycounter And TaskAndValue) = TaskAndValue Then
                        If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                            ZAddtolog("Task " & GetTaskTitle(TheNumber) & " terminated")
                            Exit Try

                        End If

                    End If

                End If

            Next
        Catch ex As Exception
            ' A failure raises one event with the device or domain name first, ERROR plus the
            ' message second, and the other fields blank.
            RaiseEvent UserDetailWinNTbL(TheDevOrDomain, "ERROR " + ex.Message, "", "", "", "", "", "", "", "", "", "", "", TheNumber)
        End Try


    End Sub
End Class
