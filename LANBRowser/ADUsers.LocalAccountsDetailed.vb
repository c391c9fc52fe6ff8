Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.Security.Principal
Imports System.Management

Partial Public Class ADUsers

    ' New Flags

    '
    '   ADS_UF_PASSWD_NOTREQD = 0x20


    ''' <summary>
    ''' Enumerates the user accounts of TheDevOrDomain and raises UserDetailWinNTb once per account,
    ''' in the order of slots 0 to 44, followed by TheNumber. Any failure outside the per-field Try
    ''' blocks stops the whole enumeration and instead raises a single error record.
    ''' </summary>
    Public Sub LocalEnumerateAccountsDetailedBO(ByVal TheDevOrDomain As String, ByVal TheNumber As Integer)

    Dim ctr As Integer

    Dim Group As ActiveDs.IADsGroup
    Dim DeviceOrDomainBo As String

    DeviceOrDomainBo = TheDevOrDomain

    If InStr(TheDevOrDomain, "\\") = 1 Then

      DeviceOrDomainBo = Mid(TheDevOrDomain, 3, Len(TheDevOrDomain))

    Else


      DeviceOrDomainBo = TheDevOrDomain

    End If

    Dim ContainerPath As String = "WinNT://" & DeviceOrDomainBo & ",computer"

Dim DomainContainer As ActiveDs.IADsContainer
Dim DomainUser As ActiveDs.IADs

    Try
    ' Late binding through GetObject relies on Option Strict Off. The user properties read below,
    ' such as FullName and MaxStorage, are also resolved at run time on an object typed only as
    ' IADs.
    DomainContainer = GetObject(ContainerPath)
         DomainContainer.Filter = New Object() {"user"}
    For Each DomainUser In DomainContainer
      ' For each child object of the domain object.
      Dim TheClass As String
      TheClass = DomainUser.Class
      ' Only children whose class is "user", compared case-insensitively, are reported or counted,
      ' whatever the container filter lets through.
      If UCase(DomainUser.Class) = "USER" Then
        Dim UserObject As ActiveDs.IADsUser
        ' Raised Event UserDetailWinNTb(ByVal TheUserName As String, ByVal TheDomain As String, ByVal TheDescription As String, ByVal TheDepartment As String, ByVal TheFirstName As String, ByVal TheFullName As String, ByVal TheLastName As String, ByVal TheOtherName As String, ByVal TheAccountDisabled As String, ByVal TheIsAccountLocked As String, ByVal TheLastLogin As String, ByVal TheLastLogoff As String, ByVal TheLastFailedLogin As String, ByVal TheBadLoginAddress As String, ByVal TheBadLoginCount As String, ByVal TheAccountExpirationDate As String, ByVal ThePasswordExpirationDate As String, ByVal ThePasswordLastChanged As String, ByVal ThePasswordMinimumLength As String, ByVal ThePasswordRequired As String, ByVal TheRequireUniquePassword As String, ByVal TheHomeDirectory As String, ByVal TheLoginHours As String, ByVal TheLoginScript As String, ByVal TheLoginWorkstations As String, ByVal TheMaxLogins As String, ByVal TheGraceLoginsRemaining As String, ByVal TheGraceLoginsAllowed As String, ByVal TheProfile As String, ByVal TheMaxStorage As String, ByVal TheADsPath As String, ByVal TheManager As String, ByVal TheNamePrefix As String, ByVal TheNameSuffix As String, ByVal TheOfficeLocations As String, ByVal ThePicture As String, ByVal ThePostalAddresses As String, ByVal ThePostalCodes As String, ByVal TheTelephoneMobile As String, ByVal TheTelephoneNumber As String, ByVal TheTelephoneHome As String, ByVal TheTelephonePager As String, ByVal TheTitle As String, ByVal TheHomePage As String, ByVal TheGroups As String, ByVal ThisNumber As Integer)

        UserObject = GetObject(DomainUser.ADsPath)
        ' Slots 0 to 44 map one-to-one onto the event's string arguments. Reordering the slots or
        ' the event arguments must be done together.
        Dim Names(45) As String

        Names(0) = UserObject.Name                                  ' TheUserName
        Names(1) = TheDevOrDomain                                   ' Passed to RoutineThe Domain
        ' Each property has its own Try block, so a property the provider cannot return becomes
        ' "N/A" and the rest of the record is kept.
        Try
          Names(2) = CStr(UserObject.Description)                ' TheDescription
        Catch EX1 As Exception
          Names(2) = "N/A"
        End Try
        Try
          Names(3) = CStr(UserObject.department)                 ' TheDepartment
        Catch EX2 As Exception
          Names(3) = "N/A"
        End Try
        Try
          Names(4) = CStr(UserObject.FirstName)                  ' TheFirstName
        Catch EX3 As Exception
          Names(4) = "N/A"
        End Try
        Try
          Names(5) = CStr(UserObject.FullName)                   ' TheFullName
        Catch EX4 As Exception
          Names(5) = "N/A"
        End Try
        Try
          Names(6) = CStr(UserObject.LastName)                   ' TheLastName
        Catch EX5 As Exception

          Names(6) = "N/A"
        End Try
        Try
          Names(7) = CStr(UserObject.OtherName)                  ' TheOtherName
        Catch EX6 As Exception
          Names(7) = "N/A"
        End Try
        Try
          If UserObject.AccountDisabled = True Then              ' TheAccountDisabled
            Names(8) = "YES"
          Else
            Names(8) = "No"
          End If
        Catch EX7 As Exception
          Names(8) = "N/A"
        End Try

        Try
          Names(9) = CStr(UserObject.IsAccountLocked)            ' TheIsAccountLocked
        Catch EX8 As Exception
          Names(9) = "N/A"
        End Try
        Try
          Names(10) = CStr(UserObject.LastLogin)                 ' TheLastLogin
        Catch EX9 As Exception
          Names(10) = "N/A"
        End Try
        Try
          Names(11) = CStr(UserObject.LastLogoff)
        Catch EX10 As Exception
          Names(11) = "N/A"
        End Try
        Try
          Names(12) = UserObject.LastFailedLogin.ToString         ' TheLastFailedLogin
        Catch EX11 As Exception
          Names(12) = "N/A"
        End Try
        Try
          Names(13) = CStr(UserObject.BadLoginAddress)        ' TheBadLoginAddress
        Catch EX12 As Exception
          Names(13) = "N/A"
        End Try
        Try
          Names(14) = CStr(UserObject.BadLoginCount)             ' TheBadLoginCount
        Catch EX13 As Exception
          Names(14) = "N/A"
        End Try
        Try
          Names(15) = UserObject.AccountExpirationDate.ToString     '  TheAccountExpirationDate
        Catch EX14 As Exception
          Names(15) = "N/A"
        End Try
        Try
          Names(16) = UserObject.PasswordExpirationDate.ToString   ' ThePasswordExpirationDate
        Catch EX15 As Exception
          Names(16) = "N/A"
        End Try
        Try
          Names(17) = UserObject.PasswordLastChanged.ToString    ' ThePasswordLastChanged
        Catch EX16 As Exception
          Names(17) = "N/A"
        End Try
        Try
          Names(18) = CStr(UserObject.PasswordMinimumLength)     ' ThePasswordMinimumLength
        Catch EX17 As Exception
          Names(18) = "N/A"
        End Try
        Try
          Names(19) = UserObject.PasswordRequired.ToString     ' ThePasswordRequired
        Catch EX18 As Exception
          Names(19) = "N/A"
        End Try
        Try
          Names(20) = UserObject.RequireUniquePassword.ToString         ' TheRequireUniquePassword
        Catch EX19 As Exception
          Names(20) = "N/A"
        End Try
        Try
          Names(21) = CStr(UserObject.HomeDirectory)                    ' TheHomeDirectory
        Catch EX20 As Exception
          Names(21) = "N/A"
        End Try
        Try
          Names(22) = CStr(UserObject.LoginHours)                       ' TheLoginHours
        Catch EX21 As Exception
          Names(22) = "N/A"
        End Try
        Try
          Names(23) = CStr(UserObject.LoginScript)                      ' TheLoginScript
        Catch EX22 As Exception
          Names(23) = "N/A"
        End Try
        Try
          Names(24) = CStr(UserObject.LoginWorkstations)                ' TheLoginWorkstations
        Catch EX23 As Exception
          Names(24) = "N/A"
        End Try
        Try
          Names(25) = CStr(UserObject.MaxLogins)                        ' TheMaxLogins
        Catch EX24 As Exception
          Names(25) = "N/A"
        End Try
        Try
          Names(26) = UserObject.GraceLoginsRemaining.ToString       ' TheGraceLoginsRemaining
        Catch EX25 As Exception
          Names(26) = "N/A"
        End Try
        Try
          Names(27) = UserObject.GraceLoginsAllowed.ToString          ' TheGraceLoginsAllowed
        Catch EX26 As Exception
          Names(27) = "N/A"
        End Try
        Try
          Names(28) = CStr(UserObject.Profile)                          ' TheProfile
        Catch EX27 As Exception
          Names(28) = "N/A"
        End Try
        Try
          Names(29) = CStr(UserObject.MaxStorage)                       ' TheMaxStorage
          ' A MaxStorage of -1 is shown as "No Limit". Any other number is passed through as text.
          If Names(29) = "-1" Then Names(29) = "No Limit"
        Catch EX28 As Exception
          Names(29) = "N/A"
        End Try
        Try
          Names(30) = CStr(UserObject.ADsPath)                                    ' TheADsPath
        Catch EX29 As Exception
          Names(30) = "N/A"
        End Try
        Try
          Names(31) = CStr(UserObject.Manager)                                     ' TheManager
        Catch EX30 As Exception
          Names(31) = "N/A"
        End Try
        Try
          Names(32) = CStr(UserObject.NamePrefix)                 ' TheNamePrefix
        Catch EX31 As Exception
          Names(32) = "N/A"
        End Try
        Try
          Names(33) = CStr(UserObject.NameSuffix)                      ' TheNameSuffix
        Catch EX32 As Exception
          Names(33) = "N/A"
        End Try
        Try
          Names(34) = CStr(UserObject.OfficeLocations)                      ' TheOfficeLocations
        Catch EX33 As Exception
          Names(34) = "N/A"
        End Try
        Try
          Names(35) = CStr(UserObject.Picture)                               ' ThePicture
        Catch EX34 As Exception
          Names(35) = "N/A"
        End Try
        Try
          Names(36) = CStr(UserObject.PostalAddresses)                            ' ThePostalAddresses
        Catch EX35 As Exception
          Names(36) = "N/A"
        End Try
        Try
          Names(37) = CStr(UserObject.PostalCodes)                                  ' ThePostalCodes
        Catch EX36 As Exception
          Names(37) = "N/A"
        End Try
        Try
          Names(38) = CStr(UserObject.TelephoneMobile)                 ' TheTelephoneMobile
        Catch EX37 As Exception
          Names(38) = "N/A"
        End Try
        Try
          Names(39) = CStr(UserObject.TelephoneNumber)                 ' TheTelephoneNumber
        Catch EX38 As Exception
          Names(39) = "N/A"
        End Try
        Try
          Names(40) = CStr(UserObject.TelephoneHome)               ' TheTelephoneHome
        Catch EX39 As Exception
          Names(40) = "N/A"
        End Try
        Try
          Names(41) = CStr(UserObject.TelephonePager)                 ' TheTelephonePager
        Catch EX40 As Exception
          Names(41) = "N/A"
        End Try
        Try
          Names(42) = CStr(UserObject.Title)                                   ' TheTitle
        Catch EX41 As Exception
          Names(42) = "N/A"
        End Try
        Try
          Names(43) = CStr(UserObject.HomePage)                         ' TheHomePage
        Catch EX42 As Exception
          Names(43) = "N/A"
        End Try
        Try
          ' Slot 44 starts as Nothing, so the joined list begins with a space, e.g. "
          ' Administrators Users". An account with no groups leaves the slot Nothing. A failure
          ' partway through replaces any partial list with "N/A".
          For Each Group In UserObject.Groups
            Names(44) = Names(44) & " " & Group.Name                   ' TheGroups
          Next
        Catch EX43 As Exception
          Names(44) = "N/A"
        End Try
        ' ctr counts only reported user accounts and drives the cancellation check below.
        ctr = ctr + 1
        AddTaskinfo(TheNumber, "Processing:" & Names(0))
        RaiseEvent UserDetailWinNTb(Names(0), Names(1), Names(2), Names(3), Names(4), Names(5), _
          Names(6), Names(7), Names(8), Names(9), Names(10), Names(11), _
          Names(12), Names(13), Names(14), Names(15), Names(16), Names(17), _
          Names(18), Names(19), Names(20), Names(21), Names(22), Names(23), _
          Names(24), Names(25), Names(26), Names(27), Names(28), Names(29), _
          Names(30), Names(31), Names(32), Names(33), Names(34), Names(35), _
          Names(36), Names(37), Names(38), Names(39), Names(40), Names(41), _
          Names(42), Names(43), Names(44), TheNumber)
        ' Cancellation is polled only when every bit of TaskAndValue is set in ctr. If
        ' TaskAndValue were 15, the check would run at counts 15, 31, 47 and so on.
        If (ctr And TaskAndValue) = TaskAndValue Then

          If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then

            ZAddtolog("Task " & GetTaskTitle(TheNumber) & " terminated")
            ' Stopping here raises no error record. Accounts already reported stay reported, and
            ' the log entry is the only sign of termination.
            Exit Sub

          End If

        End If
      End If
    Next

    Catch CheckError As Exception

    ' The error record carries TheDevOrDomain in the user-name slot and "ERROR " plus the message
    ' in the domain slot, followed by 43 empty strings. Listeners can tell it apart from an
    ' account record by that prefix.
    RaiseEvent UserDetailWinNTb(TheDevOrDomain, "ERROR " & CheckError.Message, _
      "", "", "", "", "", "", "", "", "", "", _
      "", "", "", "", "", "", "", "", "", "", _
      "", "", "", "", "", "", "", "", "", "", _
      "", "", "", "", "", "", "", "", "", "", _
      "", "", "", TheNumber)

    End Try

  End Sub

End Class
