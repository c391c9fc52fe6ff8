Imports System.Management
Imports LANBUtilities
Imports System.Threading.Thread
Imports System.DirectoryServices

Partial Public Class ADUsers

    ''' <summary>
    ''' Quick pass that fills only the user name, domain, description, full name and disabled flag.
    ''' Every other event argument is a local that is never assigned, so it reaches listeners as
    ''' Nothing rather than "N/A". Listeners therefore see three states: a value, "N/A" for an
    ''' unreadable property, and Nothing for a field this pass does not read.
    ''' </summary>
    Public Sub EnumerateAccountsNTShort(ByVal TheDevOrDomain As String, ByVal TheNumber As Integer)
        ' Counts the accounts actually reported. The termination check below is spaced by this
        ' count, not by the number of container entries.
        Dim ix As Integer = 0
        Dim ComputerName As String
        ComputerName = TheDevOrDomain
        Dim adspath As String = "WinNT://" + ComputerName

        Dim adsender As ActiveDs.IADsContainer
        Dim userentry As ActiveDs.IADs
        Dim userclass As String


        Try

            ' Late-bound COM binding to the computer or domain container. If the name cannot be
            ' resolved or reached, the exception goes to the outer Catch and produces the single
            ' error event.
            adsender = GetObject(adspath)
            ' Limits enumeration to the user class. The class test inside the loop repeats this
            ' check without regard to case.
            adsender.Filter = New Object() {"user"}

            For Each userentry In adsender
                userclass = userentry.Class

                If UCase(userentry.Class) = "USER" Then
                    Dim isuser As Object

                    ' The user is rebound as a plain Object so that properties outside IADs, such
                    ' as FullName or AccountDisabled, are resolved at run time. A property the
                    ' provider does not expose throws at the point of access, which is why each
                    ' read below sits in its own Try.
                    isuser = GetObject(userentry.ADsPath)

                    Dim WinNTbUSERName As String
                    Dim WinNTbDomain As String
                    Dim WinNTbdescription As String
                    Dim WinNTbDepartment As String
                    Dim WinNTbACCDisabled As String
                    Dim WinNTbFirstname As String
                    Dim WinNTbFullname As String
                    Dim WinNTbLastname As String
                    Dim WinNTbIniatals As String
                    Dim WinNTbLockedout As String
                    Dim WinNTblastlogin As String
                    Dim WinNTbLastlogoff As String
                    Dim WinNTbLastfailedLogin As String
                    Dim WinNTbBadlogonaddresses As String
                    Dim WinNTbBadlogoncount As String
                    Dim WinNTbAccountExpiredate As String
                    Dim WinNTbPasswordExpiredate As String
                    Dim WinNtbpasswordlastset As String
                    Dim WinNTbPasswordMinLength As String
                    Dim WinNTbPasswordRequired As String
                    Dim WinNTbPasswordUnique As String
                    Dim WinNTbHomedirectory As String
                    Dim WinNtbLoginhours As String
                    Dim Loginscript As String
                    Dim WinNTbUserWorkstations As String
                    Dim WinNTbMaxLogins As String
                    Dim WinNTbGraceloginsRemaining As String
                    Dim WinNTbgraceloginsAllowed As String
                    Dim WinNTbProfilePath As String
                    Dim WinNTbMaxStorage As String
                    Dim WinNTbADSpath As String
                    Dim WinNTbManager As String
                    Dim WinNTbNameprefix As String
                    Dim WinNTbNamesuffix As String
                    Dim WinNTbOfficelocation As String
                    Dim WinNTbPicture As String
                    Dim WinNTbPostalAddress As String
                    Dim WinNTbPostalCode As String
                    Dim Telephonemobile As String
                    Dim telephonenumber As String
                    Dim WinNTbtelephonehome As String
                    Dim WinNTbtelephonepager As String
                    Dim WinNTbtitle As String
                    Dim WinNTbwebpage As String
                    Dim WinNTbAdsGroup As String


                    ' This read has no guard of its own. A failure here skips the rest of the
                    ' accounts, and the outer Catch reports it as an error for the whole target.
                    WinNTbUSERName = isuser.Name
                    WinNTbDomain = TheDevOrDomain

                    Try
                        WinNTbdescription = CStr(isuser.Description)
                    Catch er As Exception
                        WinNTbdescription = "N/A"
                    End Try

                    Try
                        WinNTbFullname = isuser.FullName
                    Catch er As Exception
                        WinNTbFullname = "N/A"
                    End Try

                    Try
                        ' The two outcomes use different casing, "YES" and "No". A listener
                        ' comparing these strings must match them exactly as written.
                        If isuser.AccountDisabled = True Then
                            WinNTbACCDisabled = "YES"
                        Else
                            WinNTbACCDisabled = "No"
                        End If
                    Catch er As Exception
                        WinNTbACCDisabled = "N/A"
                    End Try

                    ix += 1

                    ' Progress text is posted before the event is raised, so the task display
                    ' names an account while listeners are still handling it.
                    AddTaskinfo(TheNumber, "Processing:" & WinNTbUSERName)

                    RaiseEvent UserDetailWinNTb(WinNTbUSERName, WinNTbDomain, WinNTbdescription, WinNTbDepartment, WinNTbFirstname, WinNTbFullname, WinNTbLastname, WinNTbIniatals, WinNTbACCDisabled, WinNTbLockedout, WinNTblastlogin, WinNTbLastlogoff, WinNTbLastfailedLogin, WinNTbBadlogonaddresses, WinNTbBadlogoncount, WinNTbAccountExpiredate, WinNTbPasswordExpiredate, WinNtbpasswordlastset, WinNTbPasswordMinLength, WinNTbPasswordRequired, WinNTbPasswordUnique, WinNTbHomedirectory, WinNtbLoginhours, Loginscript, WinNTbUserWorkstations, WinNTbMaxLogins, WinNTbGraceloginsRemaining, WinNTbgraceloginsAllowed, WinNTbProfilePath, WinNTbMaxStorage, WinNTbADSpath, WinNTbManager, WinNTbNameprefix, WinNTbNamesuffix, WinNTbOfficelocation, WinNTbPicture, WinNTbPostalAddress, WinNTbPostalCode, Telephonemobile, telephonenumber, WinNTbtelephonehome, WinNTbtelephonepager, WinNTbtitle, WinNTbwebpage, WinNTbAdsGroup, TheNumber)
                    ' TaskAndValue works as a bit mask, and the status check runs only when every
                    ' bit of the mask is also set in ix. With a mask such as 7, the check runs at
                    ' ix = 7, 15, 23 and so on, which keeps status lookups rare. With a mask of 0,
                    ' it runs after every account.
                    If (ix And TaskAndValue) = TaskAndValue Then
                        If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                            ZAddtolog("Task " & GetTaskTitle(TheNumber) & " terminated")
                            ' Leaving here raises no closing or error event. Listeners keep the
                            ' accounts already delivered and receive nothing for the rest of the
                            ' container.
                            Exit Sub

                        End If
                    End If




                End If

            Next

        Catch ex As Exception
            ' The target name goes in the user-name slot and "ERROR " plus the message in the
            ' domain slot, with the remaining strings empty. Listeners recognise a failure by that
            ' prefix. Because RaiseEvent and AddTaskinfo run inside this Try, an exception thrown
            ' by a handler also ends the scan here. Accounts already reported are kept.
            RaiseEvent UserDetailWinNTb(TheDevOrDomain, "ERROR " & ex.Message, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", TheNumber)
        End Try
    End Sub


    ''' <summary>
    ''' Full pass that reads every property the event carries. Each value is converted to a string,
    ''' and any read that throws is replaced with "N/A", so one bad attribute never hides the rest
    ''' of an account. The binding, filtering, progress and termination handling are the same as in
    ''' the short routine.
    ''' </summary>
    Public Sub EnumerateAccountsNT(ByVal TheDevOrDomain As String, ByVal TheNumber As Integer)
        Dim ix As Integer = 0
        Dim ComputerName As String
        ComputerName = TheDevOrDomain
        Dim adspath As String = "WinNT://" + ComputerName


        Dim adsender As ActiveDs.IADsContainer
        Dim userentry As ActiveDs.IADs
        Dim userclass As String


        Try

            adsender = GetObject(adspath)
            adsender.Filter = New Object() {"user"}

            For Each userentry In adsender
                userclass = userentry.Class

                If UCase(userentry.Class) = "USER" Then
                    Dim isuser As Object

                    isuser = GetObject(userentry.ADsPath)

                    Dim WinNTbUSERName As String
                    Dim WinNTbDomain As String
                    Dim WinNTbdescription As String
                    Dim WinNTbDepartment As String
                    Dim WinNTbACCDisabled As String
                    Dim WinNTbFirstname As String
                    Dim WinNTbFullname As String
                    Dim WinNTbLastname As String
                    Dim WinNTbIniatals As String
                    Dim WinNTbLockedout As String
                    Dim WinNTblastlogin As String
                    Dim WinNTbLastlogoff As String
                    Dim WinNTbLastfailedLogin As String
                    Dim WinNTbBadlogonaddresses As String
                    Dim WinNTbBadlogoncount As String
                    Dim WinNTbAccountExpiredate As String
                    Dim WinNTbPasswordExpiredate As String
                    Dim WinNtbpasswordlastset As String
                    Dim WinNTbPasswordMinLength As String
                    Dim WinNTbPasswordRequired As String
                    Dim WinNTbPasswordUnique As String
                    Dim WinNTbHomedirectory As String
                    Dim WinNtbLoginhours As String
                    Dim Loginscript As String
                    Dim WinNTbUserWorkstations As String
                    Dim WinNTbMaxLogins As String
                    Dim WinNTbGraceloginsRemaining As String
                    Dim WinNTbgraceloginsAllowed As String
                    Dim WinNTbProfilePath As String
                    Dim WinNTbMaxStorage As String
                    Dim WinNTbADSpath As String
                    Dim WinNTbManager As String
                    Dim WinNTbNameprefix As String
                    Dim WinNTbNamesuffix As String
                    Dim WinNTbOfficelocation As String
                    Dim WinNTbPicture As String
                    Dim WinNTbPostalAddress As String
                    Dim WinNTbPostalCode As String
                    Dim Telephonemobile As String
                    Dim telephonenumber As String
                    Dim WinNTbtelephonehome As String
                    Dim WinNTbtelephonepager As String
                    Dim WinNTbtitle As String
                    Dim WinNTbwebpage As String
                    ' The explicit = Nothing matters. A Visual Basic local declared inside a loop
                    ' without an initializer keeps its value from the previous pass, so without
                    ' this the group list would keep growing across users. Every other field here
                    ' is assigned on each pass, in either the Try or the Catch, so only this one
                    ' needs the reset.
                    Dim WinNTbAdsGroup As String = Nothing


                    WinNTbUSERName = isuser.Name
                    WinNTbDomain = TheDevOrDomain

                    Try
                        WinNTbdescription = CStr(isuser.Description)
                    Catch er As Exception
                        WinNTbdescription = "N/A"
                    End Try

                    Try
                        ' Late-bound member names are matched without regard to case, so the
                        ' lowercase spelling still resolves to the Department property if the
                        ' provider exposes it.
                        WinNTbDepartment = CStr(isuser.department)
                    Catch er As Exception
                        WinNTbDepartment = "N/A"
                    End Try

                    Try
                        WinNTbFirstname = CStr(isuser.FirstName)
                    Catch er As Exception
                        WinNTbFirstname = "N/A"
                    End Try

                    Try
                        WinNTbFullname = isuser.FullName
                    Catch er As Exception
                        WinNTbFullname = "N/A"
                    End Try

                    Try
                        WinNTbLastname = isuser.LastName
                    Catch er As Exception
                        WinNTbLastname = "N/A"
                    End Try

                    Try
                        ' The initials slot of the event is filled from the OtherName property.
                        WinNTbIniatals = isuser.OtherName
                    Catch er As Exception
                        WinNTbIniatals = "N/A"
                    End Try

                    Try
                        If isuser.AccountDisabled = True Then
                            WinNTbACCDisabled = "YES"
                        Else
                            WinNTbACCDisabled = "No"
                        End If
                    Catch er As Exception
                        WinNTbACCDisabled = "N/A"
                    End Try

                    Try
                        ' The Boolean result is converted implicitly when assigned to a String, so
                        ' this slot reads "True" or "False". That differs from the "YES"/"No"
                        ' wording used for the disabled flag.
                        WinNTbLockedout = isuser.IsAccountLocked
                    Catch er As Exception
                        WinNTbLockedout = "N/A"
                    End Try

                    Try
                        ' The date is turned into text by implicit conversion, which follows the
                        ' current culture's format. The same applies to LastLogoff.
                        WinNTblastlogin = isuser.LastLogin
                    Catch er As Exception
                        WinNTblastlogin = "N/A"
                    End Try

                    Try
                        WinNTbLastlogoff = isuser.LastLogoff
                    Catch er As Exception
                        WinNTbLastlogoff = "N/A"
                    End Try

                    Try
                        WinNTbLastfailedLogin = isuser.LastFailedLogin.ToString
                    Catch er As Exception
                        WinNTbLastfailedLogin = "N/A"
                    End Try

                    Try
                        ' CStr throws when the value cannot be converted to a single string, for
                        ' example when it is an array or an object. Such values land in the Catch
                        ' and show as "N/A", like properties that are truly absent.
                        WinNTbBadlogonaddresses = CStr(isuser.BadLoginAddress)
                    Catch er As Exception
                        WinNTbBadlogonaddresses = "N/A"
                    End Try

                    Try
                        WinNTbBadlogoncount = CStr(isuser.BadLoginCount)
                    Catch er As Exception
                        WinNTbBadlogoncount = "N/A"
                    End Try

                    Try
                        ' The .ToString call runs on the late-bound result. If the property cannot
                        ' be read, the access throws before the call, and the Catch supplies
                        ' "N/A".
                        WinNTbAccountExpiredate = isuser.AccountExpirationDate.ToString
                    Catch er As Exception
                        WinNTbAccountExpiredate = "N/A"
                    End Try

                    Try
                        WinNTbPasswordExpiredate = isuser.PasswordExpirationDate.ToString
                    Catch er As Exception
                        WinNTbPasswordExpiredate = "N/A"
                    End Try

                    Try
                        WinNtbpasswordlastset = isuser.PasswordLastChanged.ToString
                    Catch er As Exception
                        WinNtbpasswordlastset = "N/A"
                    End Try

                    Try
                        WinNTbPasswordMinLength = CStr(isuser.PasswordMinimumLength)
                    Catch er As Exception
                        WinNTbPasswordMinLength = "N/A"
                    End Try

                    Try
                        ' Booleans reported through .ToString come out as "True" or "False". The
                        ' same holds for RequireUniquePassword below.
                        WinNTbPasswordRequired = isuser.PasswordRequired.ToString
                    Catch er As Exception
                        WinNTbPasswordRequired = "N/A"
                    End Try

                    Try
                        WinNTbPasswordUnique = isuser.RequireUniquePassword.ToString
                    Catch er As Exception
                        WinNTbPasswordUnique = "N/A"
                    End Try

                    Try
                        WinNTbHomedirectory = CStr(isuser.HomeDirectory)
                    Catch er As Exception
                        WinNTbHomedirectory = "N/A"
                    End Try

                    Try
                        ' Only values CStr can convert appear here. Any other shape takes the
                        ' Catch path and shows "N/A".
                        WinNtbLoginhours = CStr(isuser.LoginHours)
                    Catch er As Exception
                        WinNtbLoginhours = "N/A"
                    End Try

                    Try
                        Loginscript = CStr(isuser.LoginScript)
                    Catch er As Exception
                        Loginscript = "N/A"
                    End Try

                    Try
                        WinNTbUserWorkstations = CStr(isuser.LoginWorkstations)
                    Catch er As Exception
                        WinNTbUserWorkstations = "N/A"
                    End Try

                    Try
                        WinNTbMaxLogins = CStr(isuser.MaxLogins)
                    Catch er As Exception
                        WinNTbMaxLogins = "N/A"
                    End Try

                    Try
                        WinNTbGraceloginsRemaining = isuser.GraceLoginsRemaining.ToString
                    Catch er As Exception
                        WinNTbGraceloginsRemaining = "N/A"
                    End Try

                    Try
                        WinNTbgraceloginsAllowed = isuser.GraceLoginsAllowed.ToString
                    Catch er As Exception
                        WinNTbgraceloginsAllowed = "N/A"
                    End Try

                    Try
                        WinNTbProfilePath = CStr(isuser.Profile)
                    Catch er As Exception
                        WinNTbProfilePath = "N/A"
                    End Try

                    Try
                        WinNTbMaxStorage = CStr(isuser.MaxStorage)
                        ' A stored value of -1 is shown as "No Limit". Any other number passes
                        ' through unchanged, for example "1024" stays "1024".
                        If WinNTbMaxStorage = "-1" Then WinNTbMaxStorage = "No Limit"
                    Catch er As Exception
                        WinNTbMaxStorage = "N/A"
                    End Try

                    Try
                        WinNTbADSpath = isuser.ADsPath
                    Catch er As Exception
                        WinNTbADSpath = "N/A"
                    End Try

                    Try
                        WinNTbManager = CStr(isuser.Manager)
                    Catch er As Exception
                        WinNTbManager = "N/A"
                    End Try

                    Try
                        WinNTbNameprefix = CStr(isuser.NamePrefix)
                    Catch er As Exception
                        WinNTbNameprefix = "N/A"
                    End Try

                    Try
                        WinNTbNamesuffix = CStr(isuser.NameSuffix)
                    Catch er As Exception
                        WinNTbNamesuffix = "N/A"
                    End Try

                    Try
                        ' Office location, picture, postal address and postal code go through the
                        ' same CStr rule. Any value that is not a single convertible scalar
                        ' becomes "N/A".
                        WinNTbOfficelocation = CStr(isuser.OfficeLocations)
                    Catch er As Exception
                        WinNTbOfficelocation = "N/A"
                    End Try

                    Try
                        WinNTbPicture = CStr(isuser.Picture)
                    Catch er As Exception
                        WinNTbPicture = "N/A"
                    End Try

                    Try
                        WinNTbPostalAddress = CStr(isuser.PostalAddresses)
                    Catch er As Exception
                        WinNTbPostalAddress = "N/A"
                    End Try

                    Try
                        WinNTbPostalCode = CStr(isuser.PostalCodes)
                    Catch er As Exception
                        WinNTbPostalCode = "N/A"
                    End Try

                    Try
                        Telephonemobile = CStr(isuser.TelephoneMobile)
                    Catch er As Exception
                        Telephonemobile = "N/A"
                    End Try

                    Try
                        telephonenumber = CStr(isuser.TelephoneNumber)
                    Catch er As Exception
                        telephonenumber = "N/A"
                    End Try

                    Try
                        WinNTbtelephonehome = CStr(isuser.TelephoneHome)
                    Catch er As Exception
                        WinNTbtelephonehome = "N/A"
                    End Try

                    Try
                        WinNTbtelephonepager = CStr(isuser.TelephonePager)
                    Catch er As Exception
                        WinNTbtelephonepager = "N/A"
                    End Try

                    Try
                        WinNTbtitle = CStr(isuser.Title)
                    Catch er As Exception
                        WinNTbtitle = "N/A"
                    End Try

                    Try
                        WinNTbwebpage = CStr(isuser.HomePage)
                    Catch er As Exception
                        WinNTbwebpage = "N/A"
                    End Try

                    ' Each item in the Groups collection is cast to IADsGroup as the loop runs. An
                    ' item that is not a group, or a failure while enumerating, sends control to
                    ' the Catch.
                    Dim ADGroup As ActiveDs.IADsGroup
                    Try
                        ' Names are appended with a leading space starting from Nothing, so groups
                        ' Users and Admins give " Users Admins". A user with no groups leaves the
                        ' value as Nothing.
                        For Each ADGroup In isuser.Groups
                            WinNTbAdsGroup = WinNTbAdsGroup & " " & ADGroup.Name
                        Next
                    Catch er As Exception
                        ' A failure partway through replaces any names already collected with
                        ' "N/A", so listeners never receive a partial group list.
                        WinNTbAdsGroup = "N/A"
                    End Try

                    ' The count, progress post and termination poll match the short routine. The
                    ' termination check happens only after the current account's event has been
                    ' raised.
                    ix += 1
                    AddTaskinfo(TheNumber, "Processing:" & WinNTbUSERName)
                    RaiseEvent UserDetailWinNTb(WinNTbUSERName, WinNTbDomain, WinNTbdescription, WinNTbDepartment, WinNTbFirstname, WinNTbFullname, WinNTbLastname, WinNTbIniatals, WinNTbACCDisabled, WinNTbLockedout, WinNTblastlogin, WinNTbLastlogoff, WinNTbLastfailedLogin, WinNTbBadlogonaddresses, WinNTbBadlogoncount, WinNTbAccountExpiredate, WinNTbPasswordExpiredate, WinNtbpasswordlastset, WinNTbPasswordMinLength, WinNTbPasswordRequired, WinNTbPasswordUnique, WinNTbHomedirectory, WinNtbLoginhours, Loginscript, WinNTbUserWorkstations, WinNTbMaxLogins, WinNTbGraceloginsRemaining, WinNTbgraceloginsAllowed, WinNTbProfilePath, WinNTbMaxStorage, WinNTbADSpath, WinNTbManager, WinNTbNameprefix, WinNTbNamesuffix, WinNTbOfficelocation, WinNTbPicture, WinNTbPostalAddress, WinNTbPostalCode, Telephonemobile, telephonenumber, WinNTbtelephonehome, WinNTbtelephonepager, WinNTbtitle, WinNTbwebpage, WinNTbAdsGroup, TheNumber)
                    If (ix And TaskAndValue) = TaskAndValue Then
                        If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                            ZAddtolog("Task " & GetTaskTitle(TheNumber) & " terminated")
                            ' Ending early here sends no error event. The caller learns of the
                            ' stop only through the log entry and the task status.
                            Exit Sub

                        End If
                    End If

                End If

            Next

        Catch ex As Exception
            ' Same error report as the short routine. The target goes in the first slot and "ERROR
            ' " plus the message in the second. It also covers exceptions raised by event handlers
            ' and by the unguarded read of the user name.
            RaiseEvent UserDetailWinNTb(TheDevOrDomain, "ERROR " & ex.Message, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", TheNumber)
        End Try
    End Sub


End Class
