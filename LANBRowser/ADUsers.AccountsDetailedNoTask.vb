' Lists the user accounts of one machine through the ADSI WinNT provider and reports each
' account's details through the UserDetailWinNT event instead of returning them. The single method
' binds to the target's container, filters it to user objects and reads about forty-five
' properties per account into a string array. Each property is read late-bound inside its own Try,
' so a property the provider lacks or cannot convert yields "N/A" and does not stop the other
' reads. One event is raised per user, or a single error event if binding or enumeration fails.
Option Explicit On 
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.DirectoryServices
Imports System.Runtime.InteropServices     '  For marshalling
Imports ActiveDs
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports ADODB


Partial Public Class ADUsers


#Region "Variables"
    ' ***************************************************************************
    ' Variables
#End Region

#Region "Enumerate user accounts (Detailed) - (No Return)"
    ' Enumerates the user accoutns on a machine or domain - Detailed Note:  pass "WINNT://<DomainName>,domain" and enumerate the users
    ' Pass Machine name with two backslashes in front -> (\\MachineName)
    ' This function enumerates a listing of the local account, or an NT domain
    Public Sub EnumerateAccountsDetailed(ByVal TheDevOrDomain As String)
        ' ThePath is the ADSI binding string, and TheDevOrDomainLocal is the target name with any
        ' leading backslashes removed.
        Dim ThePath, TheDevOrDomainLocal As String
        Dim entry As IADs
        Dim ent As IADsContainer
        Dim strClass As String
        Dim MyGroup As ActiveDs.IADsGroup

        TheDevOrDomainLocal = TheDevOrDomain
        ' InStr returns 1 only when the input begins with two backslashes, so only that UNC form
        ' is trimmed; for example "\\PC01" becomes "PC01" and "PC01" is left as it is.
        If InStr(TheDevOrDomain, "\\") = 1 Then
            ' Mid from position 3 with the full length as count returns everything after the two
            ' backslashes, because Mid stops at the end of the string.
            TheDevOrDomainLocal = Mid(TheDevOrDomain, 3, Len(TheDevOrDomain))
        Else
            TheDevOrDomainLocal = TheDevOrDomain
        End If

        ThePath = "WinNT://" & TheDevOrDomainLocal & ",computer"  ' To enumerate a domain,use "WinNT://YourDomain/,domain", for local, Use "WinNT://MyPCName/,computer"

        Try
            ' GetObject resolves the ADsPath through ADSI, and the cast lets the result be
            ' enumerated and filtered as a container. A bad name or an unreachable machine throws
            ' here, which sends control to the outer Catch.
            ent = CType(GetObject(ThePath), IADsContainer)
            ' Setting the filter to the "user" class limits the For Each below to user objects, so
            ' groups and services on the same machine are skipped.
            ent.Filter = New Object() {"user"}

            For Each entry In ent
                strClass = entry.Class
                ' This second class check compares without regard to case, so only user objects
                ' are read even if the filter passes something else.
                If UCase(entry.Class) = "USER" Then
                    ' The array is declared inside the loop, so each user gets a new, empty array.
                    ' This matters for index 44, where the group names are appended; without a
                    ' fresh array they would build up from one user to the next. Indexes 0 to 44
                    ' are sent in the event, and index 45 is never filled.
                    Dim TheInfo(45) As String
                    TheInfo(0) = entry.Name
                    ' The caller's original string, with any backslashes, is reported as the
                    ' source and not the trimmed name.
                    TheInfo(1) = TheDevOrDomain
                    Try
                        ' CObj switches to late binding, so properties that IADs does not declare
                        ' are looked up at run time. If the provider lacks a property or has no
                        ' value set, the call throws and the Catch stores "N/A".
                        TheInfo(2) = CStr(CObj(entry).Description)
                    Catch ex As System.Exception
                        TheInfo(2) = "N/A"
                    End Try
                    Try
                        TheInfo(3) = CStr(CObj(entry).Department)
                    Catch ex As System.Exception
                        TheInfo(3) = "N/A"
                    End Try
                    Try
                        TheInfo(4) = CStr(CObj(entry).FirstName)
                    Catch ex As System.Exception
                        TheInfo(4) = "N/A"
                    End Try
                    Try
                        TheInfo(5) = CStr(CObj(entry).FullName)
                    Catch ex As System.Exception
                        TheInfo(5) = "N/A"
                    End Try
                    Try
                        TheInfo(6) = CStr(CObj(entry).LastName)
                    Catch ex As System.Exception
                        TheInfo(6) = "N/A"
                    End Try
                    Try
                        TheInfo(7) = CStr(CObj(entry).OtherName)
                    Catch ex As System.Exception
                        TheInfo(7) = "N/A"
                    End Try
                    Try
                        ' The Boolean is turned into the text "YES" or "No"; "N/A" means the flag
                        ' itself could not be read.
                        If (CObj(entry).AccountDisabled = True) Then
                            TheInfo(8) = "YES"
                        Else
                            TheInfo(8) = "No"
                        End If
                    Catch ex As System.Exception
                        TheInfo(8) = "N/A"
                    End Try
                    Try
                        TheInfo(9) = CStr(CObj(entry).IsAccountLocked)
                    Catch ex As System.Exception
                        TheInfo(9) = "N/A"
                    End Try
                    Try
                        TheInfo(10) = CStr(CObj(entry).LastLogin)
                    Catch ex As System.Exception
                        TheInfo(10) = "N/A"
                    End Try
                    Try
                        TheInfo(11) = CStr(CObj(entry).LastLogoff)
                    Catch ex As System.Exception
                        TheInfo(11) = "N/A"
                    End Try
                    Try
                        ' Calling ToString on the late-bound value throws if the value is missing,
                        ' which again ends in "N/A".
                        TheInfo(12) = CObj(entry).LastFailedLogin.ToString
                    Catch ex As System.Exception
                        TheInfo(12) = "N/A"
                    End Try
                    Try
                        TheInfo(13) = CStr(CObj(entry).BadLoginAddress)
                    Catch ex As System.Exception
                        TheInfo(13) = "N/A"
                    End Try
                    Try
                        TheInfo(14) = CStr(CObj(entry).BadLoginCount)
                    Catch ex As System.Exception
                        TheInfo(14) = "N/A"
                    End Try
                    Try
                        TheInfo(15) = CObj(entry).AccountExpirationDate.ToString
                    Catch ex As System.Exception
                        TheInfo(15) = "N/A"
                    End Try
                    Try
                        TheInfo(16) = CObj(entry).PasswordExpirationDate.ToString
                    Catch ex As System.Exception
                        TheInfo(16) = "N/A"
                    End Try
                    Try
                        TheInfo(17) = CObj(entry).PasswordLastChanged.ToString
                    Catch ex As System.Exception
                        TheInfo(17) = "N/A"
                    End Try
                    Try
                        TheInfo(18) = CStr(CObj(entry).PasswordMinimumLength)
                    Catch ex As System.Exception
                        TheInfo(18) = "N/A"
                    End Try
                    Try
                        TheInfo(19) = CStr(CObj(entry).PasswordRequired.ToString)
                    Catch ex As System.Exception
                        TheInfo(19) = "N/A"
                    End Try
                    Try
                        TheInfo(20) = CObj(entry).RequireUniquePassword.ToString
                    Catch ex As System.Exception
                        TheInfo(20) = "N/A"
                    End Try
                    Try
                        TheInfo(21) = CStr(CObj(entry).HomeDirectory)
                    Catch ex As System.Exception
                        TheInfo(21) = "N/A"
                    End Try
                    Try
                        TheInfo(22) = CStr(CObj(entry).LoginHours)
                    Catch ex As System.Exception
                        TheInfo(22) = "N/A"
                    End Try
                    Try
                        TheInfo(23) = CStr(CObj(entry).LoginScript)
                    Catch ex As System.Exception
                        TheInfo(23) = "N/A"
                    End Try
                    Try
                        TheInfo(24) = CStr(CObj(entry).LoginWorkstations)
                    Catch ex As System.Exception
                        TheInfo(24) = "N/A"
                    End Try
                    Try
                        TheInfo(25) = CStr(CObj(entry).MaxLogins)
                    Catch ex As System.Exception
                        TheInfo(25) = "N/A"
                    End Try
                    Try
                        TheInfo(26) = CObj(entry).GraceLoginsRemaining.ToString
                    Catch ex As System.Exception
                        TheInfo(26) = "N/A"
                    End Try
                    Try
                        TheInfo(27) = CObj(entry).GraceLoginsAllowed.ToString
                    Catch ex As System.Exception
                        TheInfo(27) = "N/A"
                    End Try
                    Try
                        TheInfo(28) = CStr(CObj(entry).Profile)
                    Catch ex As System.Exception
                        TheInfo(28) = "N/A"
                    End Try
                    Try
                        ' Here the value is assigned without CStr, so the runtime converts it to
                        ' String implicitly. A value that cannot be converted, such as an array,
                        ' throws and falls to "N/A", just as a missing property does.
                        TheInfo(29) = CObj(entry).MaxStorage
                    Catch ex As System.Exception
                        TheInfo(29) = "N/A"
                    End Try
                    Try
                        ' ADsPath is declared on IADs, so it is read early-bound with no
                        ' late-bound lookup.
                        TheInfo(30) = entry.ADsPath
                    Catch ex As System.Exception
                        TheInfo(30) = "N/A"
                    End Try
                    Try
                        TheInfo(31) = CObj(entry).Manager
                    Catch ex As System.Exception
                        TheInfo(31) = "N/A"
                    End Try
                    Try
                        TheInfo(32) = CObj(entry).NamePrefix
                    Catch ex As System.Exception
                        TheInfo(32) = "N/A"
                    End Try
                    Try
                        TheInfo(33) = CObj(entry).NameSuffix
                    Catch ex As System.Exception
                        TheInfo(33) = "N/A"
                    End Try
                    Try
                        TheInfo(34) = CObj(entry).OfficeLocations
                    Catch ex As System.Exception
                        TheInfo(34) = "N/A"
                    End Try
                    Try
                        TheInfo(35) = CObj(entry).Picture
                    Catch ex As System.Exception
                        TheInfo(35) = "N/A"
                    End Try
                    Try
                        TheInfo(36) = CObj(entry).PostalAddresses
                    Catch ex As System.Exception
                        TheInfo(36) = "N/A"
                    End Try
                    Try
                        TheInfo(37) = CObj(entry).PostalCodes
                    Catch ex As System.Exception
                        TheInfo(37) = "N/A"
                    End Try
                    Try
                        TheInfo(38) = CObj(entry).TelephoneMobile
                    Catch ex As System.Exception
                        TheInfo(38) = "N/A"
                    End Try
                    Try
                        TheInfo(39) = CObj(entry).TelephoneNumber
                    Catch ex As System.Exception
                        TheInfo(39) = "N/A"
                    End Try
                    Try
                        TheInfo(40) = CObj(entry).TelephoneHome
                    Catch ex As System.Exception
                        TheInfo(40) = "N/A"
                    End Try
                    Try
                        TheInfo(41) = CObj(entry).TelephonePager
                    Catch ex As System.Exception
                        TheInfo(41) = "N/A"
                    End Try
                    Try
                        TheInfo(42) = CObj(entry).Title
                    Catch ex As System.Exception
                        TheInfo(42) = "N/A"
                    End Try
                    Try
                        TheInfo(43) = CObj(entry).HomePage
                    Catch ex As System.Exception
                        TheInfo(43) = "N/A"
                    End Try
                    Try
                        ' Groups yields the user's group objects, and each name is added after a
                        ' space. The field starts as Nothing, so groups "Administrators" and
                        ' "Users" give " Administrators Users" with a leading space. A user with
                        ' no groups leaves the field as Nothing.
                        For Each MyGroup In CObj(entry).Groups
                            TheInfo(44) = TheInfo(44) & " " & MyGroup.Name
                        Next
                    Catch ex As System.Exception
                        ' An error partway through the group loop replaces any names already
                        ' collected with "N/A".
                        TheInfo(44) = "N/A"
                    End Try

                    ' The event arguments follow the array order exactly, so handlers must read
                    ' them by position: name, source, description and so on through the group
                    ' list. Changing an index above means changing the handler's matching
                    ' parameter.
                    RaiseEvent UserDetailWinNT(TheInfo(0), TheInfo(1), TheInfo(2), TheInfo(3), TheInfo(4), TheInfo(5), TheInfo(6), TheInfo(7), TheInfo(8), TheInfo(9), _
                                   TheInfo(10), TheInfo(11), TheInfo(12), TheInfo(13), TheInfo(14), TheInfo(15), TheInfo(16), TheInfo(17), TheInfo(18), TheInfo(19), _
                                   TheInfo(20), TheInfo(21), TheInfo(22), TheInfo(23), TheInfo(24), TheInfo(25), TheInfo(26), TheInfo(27), TheInfo(28), TheInfo(29), _
                                   TheInfo(30), TheInfo(31), TheInfo(32), TheInfo(33), TheInfo(34), TheInfo(35), TheInfo(36), TheInfo(37), TheInfo(38), TheInfo(39), _
                                   TheInfo(40), TheInfo(41), TheInfo(42), TheInfo(43), TheInfo(44))

                End If ' user
            Next ' entry
        Catch ex As System.Exception
            ' If binding or enumeration fails, one event reports the input as the name and the
            ' exception message in the source slot, with every other field empty. Events already
            ' raised for earlier users before a failure partway through the enumeration are not
            ' withdrawn, so handlers may see normal rows followed by this error row.
            RaiseEvent UserDetailWinNT(TheDevOrDomain, ex.Message, "", "", "", "", "", "", "", "", _
                                   "", "", "", "", "", "", "", "", "", "", _
                                   "", "", "", "", "", "", "", "", "", "", _
                                   "", "", "", "", "", "", "", "", "", "", _
                                   "", "", "", "", "")
        End Try
    End Sub
#End Region

End Class
