' Lists the user accounts of one computer through the ADSI WinNT provider and reports each account
' as a single event carrying its properties as strings. Option Strict Off is required because most
' properties are read late-bound through CObj, so a missing member fails only at run time. The
' method binds to the computer container, limits it to user objects, and binds each account again
' by its ADsPath. It then fills a string array one property at a time, substituting "N/A" for any
' read that throws, and raises UserDetailWinNTb with the task number. Cancellation is checked only
' at counts chosen by TaskAndValue, and any failure outside the per-property guards ends the run
' with one error event.
Option Strict Off
Option Explicit On
Imports System
Imports ActiveDs
Partial Public Class ADUsers2



    ''' <summary>
    ''' TheDevOrDomain names the computer, with or without leading backslashes, and TheNumber
    ''' identifies the task used for progress text, status polling and every raised event.
    ''' </summary>
    Public Sub LocalEnumerateAccountsDetailedBO(ByVal TheDevOrDomain As String, ByVal TheNumber As Integer)


        ' Counts only accounts that were fully reported, and drives the periodic cancellation
        ' check below.
        Dim Numprocessed As Integer = 0
        Dim mygroup As IADsGroup
        Dim mydomain As String = TheDevOrDomain
        ' InStr is 1-based, so only a name that starts with "\\" matches. For example, "\\PC01"
        ' becomes "PC01" because Mid starts at character 3 and clamps the overlong length.
        If InStr(TheDevOrDomain, "\\") = 1 Then
            mydomain = Mid(TheDevOrDomain, 3, Len(TheDevOrDomain))
        Else
            mydomain = TheDevOrDomain
        End If
        Dim StringtoProcess As String = "WinNT://" & mydomain & ",computer"
        Dim XChildren As IADsContainer
        Dim BoxChild As IADs


        Try


            ' An unreachable machine or a bad name throws here and goes straight to the single
            ' error event at the end.
            XChildren = GetObject(StringtoProcess)
            XChildren.Filter = New Object() {"user"}

            For Each BoxChild In XChildren

                Dim TheClass As String = BoxChild.Class

                ' Repeats the filter's check case-insensitively, so only user objects reach the
                ' property reads.
                If UCase(BoxChild.Class) = "USER" Then


                    Dim Usr As IADs
                    ' Each account is bound again by its own path, and the later late-bound calls
                    ' all go through this object.
                    Usr = GetObject(BoxChild.ADsPath)
                    ' Indices 0 through 44 hold the values in the same order as the event
                    ' arguments, so a new field needs a new index and a matching event parameter.
                    Dim MyAccountList(45) As String
                    MyAccountList(0) = Usr.Name
                    ' Holds the caller's original text, including any leading backslashes, not the
                    ' trimmed machine name.
                    MyAccountList(1) = TheDevOrDomain

                    ' Every property sits in its own Try so that an attribute this provider or
                    ' account lacks yields "N/A" and the remaining fields are still read.
                    Try
                        MyAccountList(2) = CObj(Usr).Description
                    Catch Ex As Exception
                        MyAccountList(2) = "N/A"
                    End Try

                    Try
                        MyAccountList(3) = CObj(Usr).department
                    Catch Ex As Exception
                        MyAccountList(3) = "N/A"
                    End Try

                    Try
                        MyAccountList(4) = CObj(Usr).FirstName
                    Catch Ex As Exception
                        MyAccountList(4) = "N/A"
                    End Try


                    Try
                        MyAccountList(5) = CObj(Usr).FullName
                    Catch Ex As Exception
                        MyAccountList(5) = "N/A"
                    End Try

                    Try
                        MyAccountList(6) = CObj(Usr).LastName
                    Catch Ex As Exception
                        MyAccountList(6) = "N/A"
                    End Try

                    Try
                        MyAccountList(7) = CObj(Usr).OtherName
                    Catch Ex As Exception
                        MyAccountList(7) = "N/A"
                    End Try

                    Try

                        ' A Boolean is turned into the fixed texts "YES" or "No" here. Other
                        ' Boolean fields keep the default "True"/"False" text.
                        If CObj(Usr).AccountDisabled = True Then
                            MyAccountList(8) = "YES"
                        Else
                            MyAccountList(8) = "No"
                        End If

                    Catch Ex As Exception
                        MyAccountList(8) = "N/A"
                    End Try

                    Try
                        ' The value is converted to a string implicitly on assignment, which
                        ' Option Strict Off permits.
                        MyAccountList(9) = CObj(Usr).IsAccountLocked
                    Catch Ex As Exception
                        MyAccountList(9) = "N/A"
                    End Try


                    Try
                        MyAccountList(10) = CObj(Usr).LastLogin
                    Catch Ex As Exception
                        MyAccountList(10) = "N/A"
                    End Try

                    Try
                        MyAccountList(11) = CObj(Usr).LastLogoff
                    Catch Ex As Exception
                        MyAccountList(11) = "N/A"
                    End Try

                    Try
                        ' Date and numeric values read late-bound are converted with ToString. An
                        ' unset or unsupported value throws and is recorded as "N/A".
                        MyAccountList(12) = CObj(Usr).LastFailedLogin.ToString

                    Catch Ex As Exception
                        MyAccountList(12) = "N/A"
                    End Try

                    Try
                        MyAccountList(13) = CObj(Usr).BadLoginAddress
                    Catch Ex As Exception
                        MyAccountList(13) = "N/A"
                    End Try

                    Try

                        MyAccountList(14) = CObj(Usr).BadLoginCount

                    Catch Ex As Exception
                        MyAccountList(14) = "N/A"
                    End Try


                    Try
                        MyAccountList(15) = CObj(Usr).AccountExpirationDate.ToString
                    Catch Ex As Exception
                        MyAccountList(15) = "N/A"
                    End Try

                    Try
                        MyAccountList(16) = CObj(Usr).PasswordExpirationDate.ToString
                    Catch Ex As Exception
                        MyAccountList(16) = "N/A"
                    End Try

                    Try
                        MyAccountList(17) = CObj(Usr).PasswordLastChanged.ToString
                    Catch Ex As Exception
                        MyAccountList(17) = "N/A"
                    End Try

                    Try
                        MyAccountList(18) = CObj(Usr).PasswordMinimumLength
                    Catch Ex As Exception
                        MyAccountList(18) = "N/A"
                    End Try

                    Try
                        MyAccountList(19) = CObj(Usr).PasswordRequired.ToString
                    Catch Ex As Exception
                        MyAccountList(19) = "N/A"
                    End Try

                    Try
                        MyAccountList(20) = CObj(Usr).RequireUniquePassword.ToString
                    Catch Ex As Exception
                        MyAccountList(20) = "N/A"
                    End Try

                    Try
                        MyAccountList(21) = CObj(Usr).HomeDirectory
                    Catch Ex As Exception
                        MyAccountList(21) = "N/A"
                    End Try

                    Try
                        MyAccountList(22) = CObj(Usr).LoginHours
                    Catch Ex As Exception
                        MyAccountList(22) = "N/A"
                    End Try

                    Try
                        MyAccountList(23) = CObj(Usr).LoginScript
                    Catch Ex As Exception
                        MyAccountList(23) = "N/A"
                    End Try

                    Try
                        MyAccountList(24) = CObj(Usr).LoginWorkstations
                    Catch Ex As Exception
                        MyAccountList(24) = "N/A"
                    End Try

                    Try
                        MyAccountList(25) = CObj(Usr).MaxLogins
                    Catch Ex As Exception
                        MyAccountList(25) = "N/A"
                    End Try

                    Try
                        MyAccountList(26) = CObj(Usr).GraceLoginsRemaining.ToString
                    Catch Ex As Exception
                        MyAccountList(26) = "N/A"
                    End Try

                    Try
                        MyAccountList(27) = CObj(Usr).GraceLoginsAllowed.ToString
                    Catch Ex As Exception
                        MyAccountList(27) = "N/A"
                    End Try

                    Try
                        MyAccountList(28) = CObj(Usr).Profile
                    Catch Ex As Exception
                        MyAccountList(28) = "N/A"
                    End Try

                    Try
                        MyAccountList(29) = CObj(Usr).MaxStorage
                        ' The value is compared as text after conversion, so a stored -1 becomes
                        ' "-1" and is shown as "No Limit". Any other number is kept as its digits.
                        If MyAccountList(29) = "-1" Then
                            MyAccountList(29) = "No Limit"
                        End If
                    Catch Ex As Exception
                        MyAccountList(29) = "N/A"
                    End Try


                    Try
                        ' ADsPath is read early-bound through IADs, unlike the CObj reads around
                        ' it.
                        MyAccountList(30) = Usr.ADsPath
                    Catch Ex As Exception
                        MyAccountList(30) = "N/A"
                    End Try

                    Try
                        MyAccountList(31) = CObj(Usr).Manager
                    Catch Ex As Exception
                        MyAccountList(31) = "N/A"
                    End Try

                    Try
                        MyAccountList(32) = CObj(Usr).NamePrefix
                    Catch Ex As Exception
                        MyAccountList(32) = "N/A"
                    End Try

                    Try
                        MyAccountList(33) = CObj(Usr).NameSuffix
                    Catch Ex As Exception
                        MyAccountList(33) = "N/A"
                    End Try


                    Try
                        MyAccountList(34) = CObj(Usr).OfficeLocations
                    Catch Ex As Exception
                        MyAccountList(34) = "N/A"
                    End Try


                    Try
                        MyAccountList(35) = CObj(Usr).Picture
                    Catch Ex As Exception
                        MyAccountList(35) = "N/A"
                    End Try

                    Try
                        MyAccountList(36) = CObj(Usr).PostalAddresses
                    Catch Ex As Exception
                        MyAccountList(36) = "N/A"
                    End Try
                    Try
                        MyAccountList(37) = CObj(Usr).PostalCodes
                    Catch Ex As Exception
                        MyAccountList(37) = "N/A"
                    End Try

                    Try
                        MyAccountList(38) = CObj(Usr).TelephoneMobile
                    Catch Ex As Exception
                        MyAccountList(38) = "N/A"
                    End Try


                    Try
                        MyAccountList(39) = CObj(Usr).TelephoneNumber
                    Catch Ex As Exception
                        MyAccountList(39) = "N/A"
                    End Try


                    Try
                        MyAccountList(40) = CObj(Usr).TelephoneHome
                    Catch Ex As Exception
                        MyAccountList(40) = "N/A"
                    End Try


                    Try
                        MyAccountList(41) = CObj(Usr).TelephonePager
                    Catch Ex As Exception
                        MyAccountList(41) = "N/A"
                    End Try

                    Try
                        MyAccountList(42) = CObj(Usr).Title
                    Catch Ex As Exception
                        MyAccountList(42) = "N/A"
                    End Try


                    Try
                        MyAccountList(43) = CObj(Usr).HomePage
                    Catch Ex As Exception
                        MyAccountList(43) = "N/A"
                    End Try


                    Try
                        ' Group names are appended with a leading space, starting from an unset
                        ' element. Membership in Administrators and Users gives " Administrators
                        ' Users". If enumeration fails partway, the partial list is replaced by
                        ' "N/A".
                        For Each mygroup In CObj(Usr).Groups
                            MyAccountList(44) = MyAccountList(44) & " " & mygroup.Name

                        Next
                    Catch ex As Exception
                        MyAccountList(44) = "N/A"
                    End Try




                    ' Incremented before the event is raised, so the cancellation check counts the
                    ' account just reported.
                    Numprocessed = Numprocessed + 1
                    ' Records progress for the task under TheNumber using the account name.
                    AddTaskinfo(TheNumber, "Processing:" & MyAccountList(0))


                    ' Arguments are passed strictly in index order 0 to 44, followed by the task
                    ' number. Handlers depend on these positions.
                    RaiseEvent UserDetailWinNTb(MyAccountList(0), MyAccountList(1), MyAccountList(2), MyAccountList(3), MyAccountList(4), MyAccountList(5), MyAccountList(6), MyAccountList(7), MyAccountList(8), MyAccountList(9), MyAccountList(10), MyAccountList(11), MyAccountList(12), MyAccountList(13), MyAccountList(14), MyAccountList(15), MyAccountList(16), MyAccountList(17), MyAccountList(18), MyAccountList(19), MyAccountList(20), MyAccountList(21), MyAccountList(22), MyAccountList(23), MyAccountList(24), MyAccountList(25), MyAccountList(26), MyAccountList(27), MyAccountList(28), MyAccountList(29), MyAccountList(30), MyAccountList(31), MyAccountList(32), MyAccountList(33), MyAccountList(34), MyAccountList(35), MyAccountList(36), MyAccountList(37), MyAccountList(38), MyAccountList(39), MyAccountList(40), MyAccountList(41), MyAccountList(42), MyAccountList(43), MyAccountList(44), TheNumber)

                    ' Bitwise And checks only counts whose bits include every bit of TaskAndValue.
                    ' If it were 3, the status would be polled at accounts 3, 7, 11, 15 and so on,
                    ' which limits how often the task status is read.
                    If (Numprocessed And TaskAndValue) = TaskAndValue Then

                        ' A task marked terminating stops here after logging its title. Accounts
                        ' already raised stay reported, and no error event is sent.
                        If (GetTaskStatus(TheNumber) = TaskStatuses.terminating) Then
                            Dim LogMsg As String = "Task " & GetTaskTitle(TheNumber) & " terminated"
                            GLobals.ZAddtolog(LogMsg)
                            Exit Sub
                        End If
                    End If
                End If
            Next BoxChild

        Catch Ex As Exception

            ' The error event keeps the argument count of a normal event. The device text goes
            ' first, "ERROR" plus the message takes the second slot, and empty strings fill the
            ' rest, so handlers can tell a failure by that second field.
            RaiseEvent UserDetailWinNTb(TheDevOrDomain, "ERROR " & Ex.Message, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", TheNumber)

        End Try

    End Sub
End Class
