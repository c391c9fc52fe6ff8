Imports System.DirectoryServices
Imports ADODB

Partial Public Class ADUsers2

    ''' <summary>
    ''' Fills only s(0) name, s(1) the queried machine or domain, s(2) description, s(3) full name
    ''' and s(4) the disabled flag. Slots 5 to 44 stay Nothing when the event is raised. TheNumber
    ''' identifies the task used for progress text and cancellation.
    ''' </summary>
    Public Sub EnumerateAccountsNTShort(ByVal TheDevOrDomain As String, ByVal TheNumber As Integer)
        Dim counter As Integer = 0
        Dim TheServer As String = TheDevOrDomain

        Dim strADsPath As String = "WinNT://" & TheServer

        Try

            Dim objUserContainer As ActiveDs.IADsContainer
            Dim objUser As ActiveDs.IADs
            Dim strUserClass As String
            Dim objUserPath As ActiveDs.IADsUser

            ' GetObject binds late through COM. If the host is unreachable or access is refused,
            ' control jumps to the outer Catch, so the caller gets one error event and no rows.
            objUserContainer = GetObject(strADsPath)
            ' The filter limits enumeration to objects of class user, so groups and other objects
            ' in the container are skipped. The UCase test below checks the class again without
            ' regard to case.
            objUserContainer.Filter = New Object() {"user"}
            For Each objUser In objUserContainer
                strUserClass = objUser.Class
                If UCase(objUser.Class) = "USER" Then

                    ' Rebinding by ADsPath gives the IADsUser interface, which exposes the
                    ' user-specific properties read below.
                    objUserPath = GetObject(objUser.ADsPath)

                    ' New String(45) creates indices 0 to 45, which is 46 elements. Only 0 to 44
                    ' are passed to the event, so s(45) is never read. Slots that are not assigned
                    ' remain Nothing.
                    Dim s() As String = New String(45) {}
                    s(0) = objUserPath.Name
                    s(1) = TheDevOrDomain


                    ' Each property read has its own Try, so a property the provider cannot return
                    ' becomes "N/A" and the rest of the row is still filled.
                    Try
                        s(2) = objUserPath.Description

                    Catch ex As Exception
                        s(2) = "N/A"

                    End Try
                    Try
                        s(3) = objUserPath.FullName
                    Catch ex As Exception
                        s(3) = "N/A"

                    End Try
                    Try
                        ' An enabled account gives "No" and a disabled one "YES"; a failed read
                        ' gives "N/A".
                        If objUserPath.AccountDisabled = True Then
                            s(4) = "YES"

                        Else
                            s(4) = "No"
                        End If
                    Catch ex As Exception
                        s(4) = "N/A"

                    End Try

                    ' Counts only the users actually reported. The mask test below uses this count
                    ' to throttle cancellation checks.
                    counter += 1


                    GLobals.AddTaskinfo(TheNumber, "Processing" & ":" & s(0))
                    ' Arguments are positional, so listeners read fields by slot order. In this
                    ' variant, slot 3 is the full name and slot 4 is the disabled flag.
                    RaiseEvent UserDetailWinNTb(s(0), s(1), s(2), s(3), s(4), s(5), s(6), s(7), s(8), s(9), s(10), s(11), s(12), s(13), s(14), s(15), s(16), s(17), s(18), s(19), s(20), s(21), s(22), s(23), s(24), s(25), s(26), s(27), s(28), s(29), s(30), s(31), s(32), s(33), s(34), s(35), s(36), s(37), s(38), s(39), s(40), s(41), s(42), s(43), s(44), TheNumber)

                    ' The test is true when every bit of TaskAndValue is also set in counter. For
                    ' example, with TaskAndValue = 15 it is true at 15, 31, 47 and so on, so the
                    ' status is polled once per 16 users. A mask of 0 polls after every user.
                    If (counter And GLobals.TaskAndValue) = GLobals.TaskAndValue Then
                        If GLobals.GetTaskStatus(TheNumber) = GLobals.TaskStatuses.terminating Then
                            GLobals.ZAddtolog("Task " & GLobals.GetTaskTitle(TheNumber) & " terminated")
                            ' Leaving here raises no further events. Rows already sent to
                            ' listeners stay as they are, and only the log records the stop.
                            Exit Sub
                        End If

                    End If
                End If
            Next

        Catch ex As Exception

            ' The error row puts the machine or domain in the first field and "ERROR " plus the
            ' message in the second, followed by 43 empty strings. An exception thrown partway
            ' through the loop also lands here after earlier rows were sent.
            RaiseEvent UserDetailWinNTb(TheDevOrDomain, "ERROR " & ex.Message, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", TheNumber)
        End Try


    End Sub

    ''' <summary>
    ''' Full variant that raises the same event with a different slot layout: s(3) department, s(4)
    ''' first name, s(5) full name, s(8) the disabled flag, and later slots for login, password,
    ''' contact and group data. A listener has to know which method produced a row, because both use
    ''' the same event and task number.
    ''' </summary>
    Public Sub EnumerateAccountsNT(ByVal TheDevOrDomain As String, ByVal TheNumber As Integer)
        Dim counter As Integer = 0
        Dim TheServer As String = TheDevOrDomain

        Dim strADsPath As String = "WinNT://" & TheServer

        Try

            Dim objUserContainer As ActiveDs.IADsContainer
            Dim objUser As ActiveDs.IADs
            Dim strUserClass As String
            Dim objUserPath As ActiveDs.IADsUser

            objUserContainer = GetObject(strADsPath)
            objUserContainer.Filter = New Object() {"user"}
            For Each objUser In objUserContainer
                strUserClass = objUser.Class
                If UCase(objUser.Class) = "USER" Then

                    objUserPath = GetObject(objUser.ADsPath)

                    Dim s() As String = New String(45) {}
                    s(0) = objUserPath.Name
                    s(1) = TheDevOrDomain


                    Try
                        s(2) = objUserPath.Description

                    Catch ex As Exception
                        s(2) = "N/A"

                    End Try
                    Try
                        s(3) = objUserPath.department
                    Catch ex As Exception
                        s(3) = "N/A"

                    End Try
                    Try
                        s(4) = objUserPath.FirstName
                    Catch ex As Exception
                        s(4) = "N/A"

                    End Try
                    Try
                        s(5) = objUserPath.FullName
                    Catch ex As Exception
                        s(5) = "N/A"

                    End Try
                    Try
                        s(6) = objUserPath.LastName
                    Catch ex As Exception
                        s(6) = "N/A"

                    End Try
                    Try
                        s(7) = objUserPath.OtherName
                    Catch ex As Exception
                        s(7) = "N/A"

                    End Try
                    Try
                        If objUserPath.AccountDisabled = True Then
                            s(8) = "YES"

                        Else
                            s(8) = "No"
                        End If
                    Catch ex As Exception
                        s(8) = "N/A"

                    End Try
                    Try
                        ' The Boolean is converted to its string form when assigned to the String
                        ' slot.
                        s(9) = objUserPath.IsAccountLocked
                    Catch ex As Exception
                        s(9) = "N/A"

                    End Try
                    Try
                        ' Date values are converted implicitly to text. If the provider does not
                        ' supply the property, the read throws and the slot gets "N/A".
                        s(10) = objUserPath.LastLogin
                    Catch ex As Exception
                        s(10) = "N/A"

                    End Try
                    Try
                        s(11) = objUserPath.LastLogoff
                    Catch ex As Exception
                        s(11) = "N/A"
                    End Try
                    Try
                        ' ToString is called on the late-bound value. If the property cannot be
                        ' read, the call throws before ToString runs and the Catch stores "N/A".
                        s(12) = objUserPath.LastFailedLogin.ToString
                    Catch ex As Exception
                        s(12) = "N/A"
                    End Try
                    Try
                        s(13) = objUserPath.BadLoginAddress
                    Catch ex As Exception
                        s(13) = "N/A"
                    End Try
                    Try
                        s(14) = objUserPath.BadLoginCount
                    Catch ex As Exception
                        s(14) = "N/A"
                    End Try
                    Try
                        s(15) = objUserPath.AccountExpirationDate.ToString
                    Catch ex As Exception
                        s(15) = "N/A"
                    End Try


                    Try
                        s(16) = objUserPath.PasswordExpirationDate.ToString

                    Catch ex As Exception
                        s(16) = "N/A"
                    End Try


                    Try
                        s(17) = objUserPath.PasswordLastChanged.ToString
                    Catch ex As Exception
                        s(17) = "N/A"
                    End Try

                    Try
                        s(18) = objUserPath.PasswordMinimumLength
                    Catch ex As Exception
                        s(18) = "N/A"
                    End Try

                    Try
                        s(19) = objUserPath.PasswordRequired.ToString
                    Catch ex As Exception
                        s(19) = "N/A"
                    End Try

                    Try
                        s(20) = objUserPath.RequireUniquePassword.ToString
                    Catch ex As Exception
                        s(20) = "N/A"
                    End Try
                    Try
                        s(21) = objUserPath.HomeDirectory
                    Catch ex As Exception
                        s(21) = "N/A"
                    End Try
                    Try
                        ' If the returned value cannot be converted to a String, the assignment
                        ' throws and the slot receives "N/A".
                        s(22) = objUserPath.LoginHours
                    Catch ex As Exception
                        s(22) = "N/A"
                    End Try
                    Try
                        s(23) = objUserPath.LoginScript
                    Catch ex As Exception
                        s(23) = "N/A"
                    End Try
                    Try
                        s(24) = objUserPath.LoginWorkstations
                    Catch ex As Exception
                        s(24) = "N/A"
                    End Try
                    Try
                        s(25) = objUserPath.MaxLogins
                    Catch ex As Exception
                        s(25) = "N/A"
                    End Try
                    Try
                        s(26) = objUserPath.GraceLoginsRemaining.ToString
                    Catch ex As Exception
                        s(26) = "N/A"
                    End Try
                    Try
                        s(27) = objUserPath.GraceLoginsAllowed.ToString
                    Catch ex As Exception
                        s(27) = "N/A"
                    End Try
                    Try
                        s(28) = objUserPath.Profile
                    Catch ex As Exception
                        s(28) = "N/A"
                    End Try
                    Try
                        s(29) = objUserPath.MaxStorage
                        ' The comparison is against the converted text. A raw value of -1 becomes
                        ' "-1" and is shown as "No Limit"; any other number is kept as text.
                        If s(29) = "-1" Then
                            s(29) = "No Limit"
                        End If

                    Catch ex As Exception
                        s(29) = "N/A"
                    End Try
                    Try
                        s(30) = objUserPath.ADsPath

                    Catch ex As Exception
                        s(30) = "N/A"
                    End Try
                    Try
                        s(31) = objUserPath.Manager
                    Catch ex As Exception
                        s(31) = "N/A"
                    End Try
                    Try
                        s(32) = objUserPath.NamePrefix
                    Catch ex As Exception
                        s(32) = "N/A"
                    End Try
                    Try
                        s(33) = objUserPath.NameSuffix
                    Catch ex As Exception
                        s(33) = "N/A"
                    End Try
                    Try
                        ' Multi-valued properties are assigned straight to a String. When the
                        ' value is not convertible, the Catch stores "N/A" instead of any partial
                        ' data.
                        s(34) = objUserPath.OfficeLocations
                    Catch ex As Exception
                        s(34) = "N/A"
                    End Try
                    Try
                        s(35) = objUserPath.Picture
                    Catch ex As Exception
                        s(35) = "N/A"
                    End Try
                    Try
                        s(36) = objUserPath.PostalAddresses
                    Catch ex As Exception
                        s(36) = "N/A"
                    End Try
                    Try
                        s(37) = objUserPath.PostalCodes
                    Catch ex As Exception
                        s(37) = "N/A"
                    End Try
                    Try
                        s(38) = objUserPath.TelephoneMobile
                    Catch ex As Exception
                        s(38) = "N/A"
                    End Try
                    Try
                        s(39) = objUserPath.TelephoneNumber
                    Catch ex As Exception
                        s(39) = "N/A"
                    End Try
                    Try
                        s(40) = objUserPath.TelephoneHome
                    Catch ex As Exception
                        s(40) = "N/A"
                    End Try
                    Try
                        s(41) = objUserPath.TelephonePager
                    Catch ex As Exception
                        s(41) = "N/A"
                    End Try
                    Try
                        s(42) = objUserPath.Title
                    Catch ex As Exception
                        s(42) = "N/A"
                    End Try
                    Try
                        s(43) = objUserPath.HomePage

                    Catch ex As Exception
                        s(43) = "N/A"
                    End Try
                    Try
                        Dim objGroup As ActiveDs.IADsGroup
                        ' s(44) starts as Nothing, so each group name is appended after a space.
                        ' Two groups give " GroupA GroupB" with a leading space, and no groups
                        ' leave the slot Nothing. A failure partway through replaces any partial
                        ' list with "N/A".
                        For Each objGroup In objUserPath.Groups
                            s(44) = s(44) & " " & objGroup.Name
                        Next
                    Catch ex As Exception
                        s(44) = "N/A"
                    End Try

                    ' Same counting, progress and cancellation sequence as the short variant, so
                    ' both honour the same TaskAndValue mask.
                    counter += 1


                    GLobals.AddTaskinfo(TheNumber, "Processing" & ":" & s(0))
                    RaiseEvent UserDetailWinNTb(s(0), s(1), s(2), s(3), s(4), s(5), s(6), s(7), s(8), s(9), s(10), s(11), s(12), s(13), s(14), s(15), s(16), s(17), s(18), s(19), s(20), s(21), s(22), s(23), s(24), s(25), s(26), s(27), s(28), s(29), s(30), s(31), s(32), s(33), s(34), s(35), s(36), s(37), s(38), s(39), s(40), s(41), s(42), s(43), s(44), TheNumber)

                    If (counter And GLobals.TaskAndValue) = GLobals.TaskAndValue Then
                        If GLobals.GetTaskStatus(TheNumber) = GLobals.TaskStatuses.terminating Then
                            GLobals.ZAddtolog("Task " & GLobals.GetTaskTitle(TheNumber) & " terminated")
                            Exit Sub
                        End If

                    End If
                End If
            Next

        Catch ex As Exception

            ' Same error row shape as the short variant: the target in the first field and the
            ' message in the second, so listeners can handle both variants the same way.
            RaiseEvent UserDetailWinNTb(TheDevOrDomain, "ERROR " & ex.Message, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", TheNumber)
        End Try


    End Sub


End Class
