' Lists the user accounts of one computer or domain through the ADSI WinNT provider and reports
' each account as a flat row of 45 strings through the UserDetailWinNT event. The method binds the
' container by path, limits enumeration to user objects, and reads most properties by late
' binding, each under its own handler. A property that throws becomes "N/A" instead of ending the
' row, and one event is raised per user. Any failure while binding or enumerating the container is
' reported as a single event carrying the name and the error message. The late-bound reads through
' Object need Option Strict Off.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic


Partial Public Class ADUsers2


    ''' <summary>
    ''' Accepts either a bare name or a UNC-style name with a leading double backslash. Results come
    ''' only through UserDetailWinNT events, so callers must subscribe before calling. Users already
    ''' reported stay reported if the enumeration later fails.
    ''' </summary>
    Public Sub EnumerateAccountsDetailed(ByVal TheDevOrDomain As String)

        Dim ComputerDep As ActiveDs.IADsContainer
        Dim CurrentComputer As ActiveDs.IADs
        Dim strADSPath As String
        Dim strCurrentComputer As String

        Dim TheDevName As String

        Dim i As Integer

        Dim args() As String

        ' InStr returns 1 only when the name starts with the two backslashes. For example,
        ' "\\PC01" gives "PC01". Mid with a length of Len runs past the end harmlessly and takes
        ' the rest of the string.
        If InStr(TheDevOrDomain, "\\") = 1 Then
            TheDevName = Mid(TheDevOrDomain, 3, Len(TheDevOrDomain))
        Else
            TheDevName = TheDevOrDomain
        End If

        strCurrentComputer = "WinNT://" & TheDevName & ",computer"

        Try
            ' GetObject performs the ADSI bind. An unreachable machine or a wrong name throws here
            ' and goes straight to the outer handler, which raises one error event.
            ComputerDep = GetObject(strCurrentComputer)
            ' The provider expects the filter as an array of class names. With "user" only, groups
            ' and services are skipped during the For Each.
            ComputerDep.Filter = New Object() {"user"}

            For Each CurrentComputer In ComputerDep

                strADSPath = CurrentComputer.Class

                ' This repeats the filter's class check. UCase makes the comparison
                ' case-insensitive, so "User" and "user" both pass.
                If VB.UCase(CurrentComputer.Class) = "USER" Then
                    ' The upper bound of 45 gives 46 slots, 0 to 45. The event uses only 0 to 44,
                    ' and unset slots stay Nothing.
                    args = New String(45) {}

                    args(0) = CurrentComputer.Name
                    args(1) = TheDevOrDomain


                    ' Casting to Object forces a late-bound call, so a property missing for this
                    ' account or provider throws at run time. The Try turns that into "N/A" for
                    ' this field alone and keeps the rest of the row.
                    Try
                        args(2) = CStr(CType(CurrentComputer, Object).Description)
                    Catch ex As Exception
                        args(2) = "N/A"
                    End Try

                    Try
                        args(3) = CStr(CType(CurrentComputer, Object).Department)
                    Catch ex As Exception
                        args(3) = "N/A"
                    End Try

                    Try
                        args(4) = CStr(CType(CurrentComputer, Object).FirstName)
                    Catch ex As Exception
                        args(4) = "N/A"
                    End Try

                    Try
                        args(5) = CStr(CType(CurrentComputer, Object).FullName)
                    Catch ex As Exception
                        args(5) = "N/A"
                    End Try

                    Try
                        args(6) = CStr(CType(CurrentComputer, Object).LastName)
                    Catch ex As Exception
                        args(6) = "N/A"
                    End Try

                    Try
                        args(7) = CStr(CType(CurrentComputer, Object).OtherName)
                    Catch ex As Exception
                        args(7) = "N/A"
                    End Try

                    Try
                        ' Any truthy value yields "YES" and anything else "No". These two
                        ' spellings are what consumers of slot 8 receive.
                        If CType(CurrentComputer, Object).AccountDisabled = True Then
                            args(8) = "YES"
                        Else
                            args(8) = "No"
                        End If
                    Catch ex As Exception
                        args(8) = "N/A"
                    End Try

                    Try
                        ' There is no CStr here, so the Boolean is converted implicitly under
                        ' Option Strict Off and arrives as "True" or "False".
                        args(9) = CType(CurrentComputer, Object).IsAccountLocked
                    Catch ex As Exception
                        args(9) = "N/A"
                    End Try

                    Try
                        args(10) = CStr(CType(CurrentComputer, Object).LastLogin)
                    Catch ex As Exception
                        args(10) = "N/A"
                    End Try

                    Try
                        args(11) = CStr(CType(CurrentComputer, Object).LastLogoff)
                    Catch ex As Exception
                        args(11) = "N/A"
                    End Try

                    Try
                        args(12) = CType(CurrentComputer, Object).LastFailedLogin().ToString
                    Catch ex As Exception
                        args(12) = "N/A"
                    End Try

                    Try
                        args(13) = CStr(CType(CurrentComputer, Object).BadLoginAddress)
                    Catch ex As Exception
                        args(13) = "N/A"
                    End Try

                    Try
                        args(14) = CStr(CType(CurrentComputer, Object).BadLoginCount)
                    Catch ex As Exception
                        args(14) = "N/A"
                    End Try

                    Try
                        args(15) = CType(CurrentComputer, Object).AccountExpirationDate.ToString()
                    Catch ex As Exception
                        args(15) = "N/A"
                    End Try

                    Try
                        args(16) = CType(CurrentComputer, Object).PasswordExpirationDate.ToString()
                    Catch ex As Exception
                        args(16) = "N/A"
                    End Try

                    Try
                        args(17) = CType(CurrentComputer, Object).PasswordLastChanged.ToString
                    Catch ex As Exception
                        args(17) = "N/A"
                    End Try

                    Try
                        args(18) = CStr(CType(CurrentComputer, Object).PasswordMinimumLength)
                    Catch ex As Exception
                        args(18) = "N/A"
                    End Try

                    Try
                        args(19) = CType(CurrentComputer, Object).PasswordRequired.ToString
                    Catch ex As Exception
                        args(19) = "N/A"
                    End Try

                    Try
                        args(20) = CType(CurrentComputer, Object).RequireUniquePassword.ToString
                    Catch ex As Exception
                        args(20) = "N/A"
                    End Try

                    Try
                        args(21) = CStr(CType(CurrentComputer, Object).HomeDirectory)
                    Catch ex As Exception
                        args(21) = "N/A"
                    End Try

                    Try
                        args(22) = CStr(CType(CurrentComputer, Object).LoginHours)
                    Catch ex As Exception
                        args(22) = "N/A"
                    End Try

                    Try
                        args(23) = CStr(CType(CurrentComputer, Object).LoginScript)
                    Catch ex As Exception
                        args(23) = "N/A"
                    End Try

                    Try
                        args(24) = CStr(CType(CurrentComputer, Object).LoginWorkstations)
                    Catch ex As Exception
                        args(24) = "N/A"
                    End Try

                    Try
                        args(25) = CStr(CType(CurrentComputer, Object).MaxLogins)
                    Catch ex As Exception
                        args(25) = "N/A"
                    End Try

                    Try
                        args(26) = CType(CurrentComputer, Object).GraceLoginsRemaining.ToString
                    Catch ex As Exception
                        args(26) = "N/A"
                    End Try

                    Try
                        args(27) = CType(CurrentComputer, Object).GraceLoginsAllowed.ToString
                    Catch ex As Exception
                        args(27) = "N/A"
                    End Try

                    Try
                        args(28) = CStr(CType(CurrentComputer, Object).Profile)
                    Catch ex As Exception
                        args(28) = "N/A"
                    End Try

                    Try
                        args(29) = CStr(CType(CurrentComputer, Object).MaxStorage)
                    Catch ex As Exception
                        args(29) = "N/A"
                    End Try

                    Try
                        ' ADsPath is read through the early-bound IADs interface, unlike its
                        ' neighbours, so it doesn't depend on late binding.
                        args(30) = CurrentComputer.ADsPath
                    Catch ex As Exception
                        args(30) = "N/A"
                    End Try

                    Try
                        args(31) = CStr(CType(CurrentComputer, Object).Manager)
                    Catch ex As Exception
                        args(31) = "N/A"
                    End Try

                    Try
                        args(32) = CStr(CType(CurrentComputer, Object).NamePrefix)
                    Catch ex As Exception
                        args(32) = "N/A"
                    End Try

                    Try
                        args(33) = CStr(CType(CurrentComputer, Object).NameSuffix)
                    Catch ex As Exception
                        args(33) = "N/A"
                    End Try

                    Try
                        args(34) = CStr(CType(CurrentComputer, Object).OfficeLocations)
                    Catch ex As Exception
                        args(34) = "N/A"
                    End Try

                    Try
                        args(35) = CStr(CType(CurrentComputer, Object).Picture)
                    Catch ex As Exception
                        args(35) = "N/A"
                    End Try

                    Try
                        args(36) = CStr(CType(CurrentComputer, Object).PostalAddresses)
                    Catch ex As Exception
                        args(36) = "N/A"
                    End Try

                    Try
                        args(37) = CStr(CType(CurrentComputer, Object).PostalCodes)
                    Catch ex As Exception
                        args(37) = "N/A"
                    End Try

                    Try
                        args(38) = CStr(CType(CurrentComputer, Object).TelephoneMobile)
                    Catch ex As Exception
                        args(38) = "N/A"
                    End Try

                    Try
                        args(39) = CStr(CType(CurrentComputer, Object).TelephoneNumber)
                    Catch ex As Exception
                        args(39) = "N/A"
                    End Try

                    Try
                        args(40) = CStr(CType(CurrentComputer, Object).TelephoneHome)
                    Catch ex As Exception
                        args(40) = "N/A"
                    End Try

                    Try
                        args(41) = CStr(CType(CurrentComputer, Object).TelephonePager)
                    Catch ex As Exception
                        args(41) = "N/A"
                    End Try

                    Try
                        args(42) = CStr(CType(CurrentComputer, Object).Title)
                    Catch ex As Exception
                        args(42) = "N/A"
                    End Try

                    Try
                        args(43) = CStr(CType(CurrentComputer, Object).HomePage)
                    Catch ex As Exception
                        args(43) = "N/A"
                    End Try

                    Dim Gp As ActiveDs.IADsGroup
                    Try
                        ' Groups is enumerated late-bound, with each member typed as IADsGroup. If
                        ' any group fails, the whole slot is replaced by "N/A", discarding any
                        ' names already appended.
                        For Each Gp In CType(CurrentComputer, Object).Groups
                            ' The slot starts as Nothing, which concatenates as an empty string.
                            ' Every name is therefore prefixed with a space: groups Admins and
                            ' Users give " Admins Users". An account with no groups leaves the
                            ' slot Nothing.
                            args(44) = args(44) & " " & Gp.Name
                        Next
                    Catch ex As Exception
                        args(44) = "N/A"
                    End Try

                    ' Each user gets one event with 45 arguments in fixed slot order. Consumers
                    ' depend on these positions, so adding or moving a property means updating
                    ' both the array index and this argument list.
                    RaiseEvent UserDetailWinNT(args(0), args(1), args(2), args(3), args(4), args(5), args(6), args(7), args(8), args(9), args(10), args(11), args(12), args(13), args(14), args(15), args(16), args(17), args(18), args(19), args(20), args(21), args(22), args(23), args(24), args(25), args(26), args(27), args(28), args(29), args(30), args(31), args(32), args(33), args(34), args(35), args(36), args(37), args(38), args(39), args(40), args(41), args(42), args(43), args(44))
                End If
            Next
        Catch ex As Exception
            ' The error row keeps the 45-argument shape: the queried name, then the exception
            ' message in slot 1 where a normal row has the name again, then 43 empty strings. For
            ' example, an unknown host gives ("PC01", the message, "", ...).
            RaiseEvent UserDetailWinNT(TheDevOrDomain, ex.Message, _
                "", "", "", "", "", "", "", "", "", "", _
                "", "", "", "", "", "", "", "", "", "", _
                "", "", "", "", "", "", "", "", "", "", _
                "", "", "", "", "", "", "", "", "", "", _
                "", "", "")
        End Try
    End Sub
End Class
