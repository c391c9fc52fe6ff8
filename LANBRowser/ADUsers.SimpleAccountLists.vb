' Produces one record per user account, either from an LDAP search of a directory container or by
' enumerating the WinNT user objects of a machine or domain. The LDAP routine and the first WinNT
' routine write tab-separated lines to a file, while the other two WinNT routines hand each record
' to subscribers through the UserInfoz and UserDetailWinNTbL events. Every routine posts progress
' with AddTaskinfo and checks GetTaskStatus for the terminating state, so a running task can be
' stopped between records. Attributes that may be absent are read inside their own Try blocks,
' while any other failure ends the run with an error line, message box or error event.
Imports System.DirectoryServices
Partial Public Class ADUsers
    Public Sub ADUserSimpleSearch(ByVal container As String, ByVal outfile As String, ByVal mytasknumber As Integer)
        ' The writer is created before the Try, so if outfile cannot be opened the exception goes
        ' to the caller instead of being written to the file.
        Dim FileWriter As New System.IO.StreamWriter(outfile)


        Dim Number As Integer = 0
        Dim token As String
        Try
            Using objDirectoryEntry As DirectoryEntry = New DirectoryEntry("LDAP://" & container)
            Dim objSearcher As DirectorySearcher = New DirectorySearcher(objDirectoryEntry)
            objSearcher.SearchRoot.Path = "LDAP://" & container
            ' User class objects that are also in the Person category are matched; computer
            ' accounts, whose class derives from user, are left out.
            objSearcher.Filter = "(&(objectClass=User)(objectCategory=Person))"
            ' A nonzero page size makes the searcher fetch results in pages of 1000, so FindAll
            ' can return more entries than a single unpaged server response allows.
            objSearcher.PageSize = 1000
            Dim objSearchResult As SearchResult
            Dim objPropertyCollection As ResultPropertyCollection
            Dim userFirstName As String
            Dim objCollection As Object
            Dim objItem As Object
            Dim numLocks As Integer = 0
            Dim objList As Object
            Using objResults As SearchResultCollection = objSearcher.FindAll
            For Each objSearchResult In objResults
                objPropertyCollection = objSearchResult.Properties
                Dim userSamName As String = String.Empty
                Dim userFullName As String = String.Empty
                Dim description As String = String.Empty
                Dim company As String = String.Empty
                Dim Locked As String = "No"
                'username/login id
                objCollection = objPropertyCollection.Item("name")
                ' Looping over the values keeps the last one, and an empty collection leaves
                ' userFullName as the empty string.
                With objCollection
                    For Each objItem In objCollection
                        userFullName = objItem
                    Next
                End With
                userFirstName = ""
                ' A failed read of givenName is caught so the user is still written with an empty
                ' first name.
                Try
                    objCollection = objPropertyCollection.Item("givenName")
                    With objCollection
                        For Each objItem In objCollection
                            userFirstName = objItem
                        Next
                    End With
                Catch exp As Exception
                    userFirstName = ""
                End Try
                'DESCRIPTION
                Try
                    ' As with the name, only the last description value survives the loop.
                    objCollection = objPropertyCollection.Item("description")
                    With objCollection
                        For Each objItem In objCollection
                            description = objItem
                        Next
                    End With
                Catch exp As Exception
                    description = ""
                End Try
                'Lockout status
                objCollection = objPropertyCollection.Item("useraccountcontrol")
                With objCollection
                    For Each objList In objCollection
                        numLocks = objList
                    Next
                End With
                ' The flag written in the last column comes from the ACCOUNTDISABLE bit of
                ' useraccountcontrol: any nonzero result of the bitwise And gives "YES", zero
                ' gives "NO".
                If (numLocks And ACCOUNTDISABLE) Then Locked = "YES" Else Locked = "NO"

                'CREATE A LINE
                Number += 1
                ' And with -1 (all bits set) returns Number itself, so the test is true for every
                ' positive count: Number = 5 gives 5 And -1 = 5, nonzero. Progress and the
                ' termination check therefore run for each user.
                If Number And -1 Then
                    AddTaskinfo(mytasknumber, "Processing:" & userFullName & "(" & Number.ToString & ")")
                    If GetTaskStatus(mytasknumber) = TaskStatuses.terminating Then
                        ZAddtolog("Task " & GetTaskTitle(mytasknumber) & " terminated")
                        ' Closing before leaving flushes the lines already written, so a stopped
                        ' task still leaves a usable partial file.
                        FileWriter.Close()
                        Exit Sub
                    End If
                End If
                ' Each line holds the full name, the container searched, the description, the
                ' given name and the disabled flag, separated by tabs.
                token = userFullName & vbTab & container & vbTab & description & vbTab & userFirstName & vbTab & Locked
                FileWriter.WriteLine(token)
            Next
            End Using
            FileWriter.Close()
            End Using
        Catch exp As Exception
            ' Any results already written stay in the file, and the error text is appended after
            ' them as a final line.
            FileWriter.WriteLine("Error processing users for " & container & ". " & exp.Message)
            FileWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Enumerates a computer's or domain's accounts through the WinNT provider and writes one
    ''' tab-separated line per user to outfile, reporting failures in a message box.
    ''' </summary>
    Public Sub LocalEnumerateAccountsSimple(ByVal Thedevordomain As String, ByVal outfile As String, ByVal TheNumber As Integer)
        Dim counter As Integer
        Dim FileWriter As System.IO.StreamWriter = Nothing
        Try
            FileWriter = New System.IO.StreamWriter(outfile)
            counter = 0
            Dim oWinNTuser As ActiveDs.IADs
            Dim oWinNTContainer As ActiveDs.IADsContainer
            ' VB array bounds are inclusive, so this has six slots; only 0 to 4 are filled, so the
            ' join below ends each line with a tab and an empty sixth field.
            Dim arr(5) As String
            Dim devordom As String, TheDef As String
            ' A leading UNC prefix is stripped, e.g. "\\PC1" becomes "PC1"; Mid simply returns the
            ' rest of the string when the length asked for runs past the end.
            If InStr(Thedevordomain, "\\") = 1 Then
                devordom = Mid(Thedevordomain, 3, Len(Thedevordomain))
            Else
                devordom = Thedevordomain
            End If
            Dim token As String
            ' The ",computer" suffix binds the path to the computer object, whose children are
            ' enumerated below.
            TheDef = "WinNT://" & devordom & ",computer"
            oWinNTContainer = GetObject(TheDef)
            ' The filter limits enumeration to user objects; the class test below repeats this
            ' check without regard to case.
            oWinNTContainer.Filter = New Object() {"user"}
            Dim [myclass] As String
            Dim oWinNTuser2 As ActiveDs.IADs
            Dim i As Integer
            For Each oWinNTuser In oWinNTContainer

                [myclass] = oWinNTuser.Class
                If UCase(oWinNTuser.Class) = "USER" Then
                    ' Rebinding through the child's ADsPath gives a separate object; casting it to
                    ' Object makes Description, FullName and AccountDisabled late-bound, so a
                    ' property that cannot be read throws and is replaced with "N/A".
                    oWinNTuser2 = GetObject(oWinNTuser.ADsPath)
                    arr(0) = oWinNTuser2.Name
                    arr(1) = Thedevordomain
                    Try
                        arr(2) = CType(oWinNTuser2, Object).Description
                    Catch exp As Exception
                        arr(2) = "N/A"
                    End Try
                    Try
                        arr(3) = CType(oWinNTuser2, Object).FullName
                    Catch exp As Exception
                        arr(3) = "N/A"
                    End Try

                    Try
                        If CType(oWinNTuser2, Object).AccountDisabled = True Then arr(4) = "YES" Else arr(4) = "NO"
                    Catch exp As Exception
                        arr(4) = "N/A"
                    End Try
                    counter += 1
                    ' counter is reset after passing 100, so progress is posted for the 101st,
                    ' 202nd and later users rather than for each one.
                    If counter > 100 Then
                        AddTaskinfo(TheNumber, "Processing:" & arr(0))
                        counter = 0
                    End If
                    token = String.Empty
                    For i = 0 To arr.Length - 1
                        token = token & arr(i)
                        If i < arr.Length - 1 Then token = token & vbTab
                    Next
                    FileWriter.WriteLine(token)
                    ' The termination check runs only when counter has every bit of TaskAndValue
                    ' set; because counter is reset to 0 after 100, only values 0 to 100 ever
                    ' reach this test.
                    If (counter And TaskAndValue) = TaskAndValue Then
                        If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                            ZAddtolog("Task " & GetTaskTitle(TheNumber) & " terminated")
                            FileWriter.Close()
                            Exit Sub
                        End If
                    End If
                End If
            Next
            FileWriter.Close()
        Catch exp As Exception
            ' FileWriter is still Nothing here if opening the file was what failed.
            If FileWriter IsNot Nothing Then FileWriter.Close()
            ' MsgBox is modal, so the calling thread waits until the message is dismissed.
            MsgBox("ERROR enumerating users for " & Thedevordomain & ". " & exp.Message)
        End Try
    End Sub

#Region "New Enumeration Functions"

#Region "WinNT Provider"
    ''' <summary>
    ''' Works like LocalEnumerateAccountsSimple but raises UserInfoz for each user instead of
    ''' writing a file, and posts progress for every user.
    ''' </summary>
    Public Sub LocalEnumerateAccountsSimpleoLD(ByVal TheDevOrDomain As String, ByVal TheNumber As Integer)
        Dim counter As Integer = 0
        Dim devordom As String, TheDef As String
        Dim arr(5) As String
        If InStr(TheDevOrDomain, "\\") = 1 Then
            devordom = Mid(TheDevOrDomain, 3, Len(TheDevOrDomain))
        Else
            devordom = TheDevOrDomain
        End If
        TheDef = "WinNT://" & devordom & ",computer"
        Try
            Dim oWinNTuser As ActiveDs.IADs
            Dim oWinNTContainer As ActiveDs.IADsContainer
            oWinNTContainer = GetObject(TheDef)
            oWinNTContainer.Filter = New Object() {"user"}
            Dim [myclass] As String
            Dim oWinNTuser2 As ActiveDs.IADs
            For Each oWinNTuser In oWinNTContainer
                [myclass] = oWinNTuser.Class
                If UCase(oWinNTuser.Class) = "USER" Then
                    oWinNTuser2 = GetObject(oWinNTuser.ADsPath)
                    arr(0) = oWinNTuser2.Name
                    arr(1) = TheDevOrDomain
                    Try
                        arr(2) = CType(oWinNTuser2, Object).Description
                    Catch exp As Exception
                        arr(2) = "N/A"
                    End Try
                    Try
                        arr(3) = CType(oWinNTuser2, Object).FullName
                    Catch exp As Exception
                        arr(3) = "N/A"
                    End Try

                    Try
                        If CType(oWinNTuser2, Object).AccountDisabled = True Then arr(4) = "YES" Else arr(4) = "NO"
                    Catch exp As Exception
                        arr(4) = "N/A"
                    End Try
                    counter += 1
                    AddTaskinfo(TheNumber, "Processing:" & arr(0))
                    ' Handlers run synchronously, so the next user is not read until every
                    ' subscriber has returned.
                    RaiseEvent UserInfoz(arr(0), arr(1), arr(2), arr(3), arr(4), TheNumber)
                    If (counter And TaskAndValue) = TaskAndValue Then
                        If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                            ZAddtolog("Task " & GetTaskTitle(TheNumber) & " terminated")
                            Exit Sub
                        End If
                    End If
                End If
            Next
        Catch exp As Exception
            ' The error record carries "ERROR" as the name, the stripped device or domain name,
            ' and the exception message in the description slot.
            RaiseEvent UserInfoz("ERROR", devordom, exp.Message, "", "-", TheNumber)
        End Try
    End Sub

    ''' <summary>
    ''' Raises UserDetailWinNTbL with extended properties for each user, using the typed IADsUser
    ''' interface instead of late binding.
    ''' </summary>
    Public Sub LocalEnumerateAccountsDetailedB(ByVal TheDevOrDomain As String, ByVal TheNumber As Integer)
        Dim devordom As String
        Dim counter As Integer = 0
        If InStr(TheDevOrDomain, "\\") = 1 Then
            devordom = Mid(TheDevOrDomain, 3, Len(TheDevOrDomain))
        Else
            devordom = TheDevOrDomain
        End If
        Dim TheDef As String = "WinNT://" & devordom & ",computer"
        Try
            Dim oWinNTuser As ActiveDs.IADs
            Dim oWinNTContainer As ActiveDs.IADsContainer
            oWinNTContainer = GetObject(TheDef)
            oWinNTContainer.Filter = New Object() {"user"}
            Dim [myclass] As String
            Dim WinNTUser As ActiveDs.IADsUser
            For Each oWinNTuser In oWinNTContainer
                [myclass] = oWinNTuser.Class
                If UCase(oWinNTuser.Class) = "USER" Then
                    WinNTUser = GetObject(oWinNTuser.ADsPath)
                    ' GetInfo loads the property cache from the directory so the reads below
                    ' return current values.
                    WinNTUser.GetInfo()
                    ' Declared inside the loop, the array starts empty for each user, so the group
                    ' list in slot 13 does not build up across users; slot 7 is never filled or
                    ' passed to the event.
                    Dim arr(13) As String
                    arr(0) = WinNTUser.Name
                    arr(1) = TheDevOrDomain
                    Try
                        arr(2) = WinNTUser.Description
                    Catch exp As Exception
                        arr(2) = "N/A"
                    End Try
                    Try
                        arr(3) = WinNTUser.FullName
                    Catch exp As Exception
                        arr(3) = "N/A"
                    End Try

                    Try
                        If WinNTUser.AccountDisabled = True Then
                            arr(4) = "YES"
                        Else
                            arr(4) = "No"
                        End If
                    Catch exp As Exception
                        arr(4) = "N/A"
                    End Try
                    Try
                        ' The Boolean is stored as its string form, "True" or "False".
                        arr(5) = WinNTUser.IsAccountLocked
                    Catch exp As Exception
                        arr(5) = "N/A"
                    End Try
                    Try
                        arr(6) = WinNTUser.LastLogin
                    Catch exp As Exception
                        arr(6) = "N/A"
                    End Try
                    Try
                        arr(8) = WinNTUser.HomeDirectory
                    Catch exp As Exception
                        arr(8) = "N/A"
                    End Try
                    Try
                        arr(9) = WinNTUser.LoginScript
                    Catch exp As Exception
                        arr(9) = "N/A"
                    End Try
                    Try
                        arr(10) = WinNTUser.Profile
                    Catch exp As Exception
                        arr(10) = "N/A"
                    End Try
                    Try
                        arr(11) = WinNTUser.MaxStorage
                        ' The storage limit is compared as a string, so a stored -1 is shown as
                        ' "No Limit".
                        If arr(11) = "-1" Then
                            arr(11) = "No Limit"
                        End If
                    Catch exp As Exception
                        arr(11) = "N/A"
                    End Try
                    Try
                        arr(12) = WinNTUser.ADsPath
                    Catch exp As Exception
                        arr(12) = "N/A"
                    End Try
                    Try
                        Dim grp As ActiveDs.IADsGroup
                        ' Each group name is appended after a space, e.g. " Administrators Users";
                        ' if enumeration fails partway, the whole list is replaced with "N/A".
                        For Each grp In WinNTUser.Groups()
                            arr(13) = arr(13) & " " & grp.Name
                        Next
                    Catch exp As Exception
                        arr(13) = "N/A"
                    End Try
                    counter += 1
                    AddTaskinfo(TheNumber, "Processing:" & arr(0))
                    RaiseEvent UserDetailWinNTbL(arr(0), arr(1), arr(2), arr(3), arr(4), arr(5), arr(6), arr(8), arr(9), arr(10), arr(11), arr(12), arr(13), TheNumber)
                    ' Same termination test as in the other WinNT routines; returning here ends
                    ' enumeration without raising an error event.
                    If (counter And TaskAndValue) = TaskAndValue Then
                        If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                            ZAddtolog("Task " & GetTaskTitle(TheNumber) & " terminated")
                            Exit Sub
                        End If
                    End If
                End If
            Next
        Catch exp As Exception
            ' On failure the original device or domain name fills the first slot and "ERROR " plus
            ' the message fills the second, with the remaining fields empty.
            RaiseEvent UserDetailWinNTbL(TheDevOrDomain, "ERROR " & exp.Message, "", "", "", "", "", "", "", "", "", "", "", TheNumber)
        End Try
    End Sub

#End Region


#End Region

End Class
