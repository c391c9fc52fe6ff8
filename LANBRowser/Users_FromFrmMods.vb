' Makes single administrative changes to Windows accounts: profile and home paths, passwords,
' enabling and disabling, unlocking, deletion, moves, renames, logon scripts, dial-in rights and
' Terminal Services settings, on local machines through WinNT ADsPaths or on domains through LDAP
' paths. Local operations bind ADSI IADs or IADsUser objects with GetObject and save with SetInfo.
' Domain operations mostly use System.DirectoryServices.DirectoryEntry with CommitChanges, while
' moves, renames and most deletions go through an IADsContainer. The dial-in and Terminal Services
' methods first split the path into a server or domain name and a user name, then pass these to
' LoUserMod or WTSD. Results go out through the UserChanged event as code 0 or -1 with a message
' whose path FixPath has stripped of its provider prefix. The class holds no state between calls,
' so its methods can be called in any order.
Option Strict Off
Option Explicit On

Imports ActiveDs
Imports ADODB

Public Class Users_FromFrmMods

    ''' <summary>
    ''' Reports each outcome to the caller: Returncode 0 for a completed change (and for some
    ''' "already in that state" cases), -1 for failures and refused requests, with Resp_Data as the
    ''' readable message. RaiseEvent runs the handlers synchronously, so they finish before the
    ''' raising method returns.
    ''' </summary>
    Public Event UserChanged(ByVal Returncode As Integer, ByVal Resp_Data As String)

    'Private constants
    Const ADS_UF_DONT_EXPIRE_PASSWD As Integer = &H10000
    Const ADS_UF_LOCKOUT As Integer = &H10
    Private Const PASSWORD_GUID As String = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
    Private Const ADS_ACETYPE_ACCESS_DENIED_OBJECT As Integer = 6
    ''' <summary>
    ''' Bit masks for the userAccountControl attribute; EnableDomainUser tests and toggles
    ''' ADS_UF_ACCOUNTDISABLE, the &amp;H2 bit.
    ''' </summary>
    Const ADS_UF_ACCOUNTDISABLE As Integer = &H2
    Const ADS_UF_PASSWORD_EXPIRED As Integer = &H800000
    Private Const ADS_UF_PASSWD_CANT_CHANGE As Integer = &H40
    Const ADS_UF_TRUSTED_TO_AUTHENTICATE_FOR_DELEGATION As Integer = &H1000000
    Private Const ADS_UF_ENCRYPTED_TEXT_PASSWORD_ALLOWED As Integer = &H80

    ''' <summary>
    ''' Sets the Profile property of a local user through IADsUser. The change sits in the ADSI
    ''' property cache until SetInfo writes it. GetObject runs before the Try, so a bad path or an
    ''' unreachable machine reaches the caller as an exception rather than as a UserChanged event.
    ''' The Boolean result is not assigned here and stays False, so callers must read the outcome
    ''' from the event.
    ''' </summary>
    Public Function LocalUserChgProfile(ByVal PathtoUser As String, ByVal NewProfile As String) As Boolean

        Dim oUser As IADsUser

        ' Create a reference to the user object.
        oUser = GetObject(PathtoUser)
        Try
            oUser.Profile = NewProfile
            oUser.SetInfo()
            RaiseEvent UserChanged(0, "Profile path for " & FixPath(PathtoUser) & " changed to " & NewProfile)
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing profile for " & FixPath(PathtoUser) & ".  " & myex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Domain counterpart that writes the profilePath attribute. DirectoryEntry binds only on first
    ''' property access, so a bad path fails inside the Try and is reported as code -1 even though
    ''' the entry is created outside it. The Finally disposes the entry on both success and failure;
    ''' the return value is not assigned.
    ''' </summary>
    Public Function DomainUserChgProfile(ByVal PathtoUser As String, ByVal NewProfile As String) As Boolean
        Dim usr As New DirectoryServices.DirectoryEntry(PathtoUser)
        Try
            usr.Properties("profilePath").Value = NewProfile
            usr.CommitChanges()
            RaiseEvent UserChanged(0, "Profile path for " & FixPath(PathtoUser) & " changed to " & NewProfile)
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing profile path for " & FixPath(PathtoUser) & " Error=" & myex.Message)
        Finally
            usr.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Writes the homeDirectory attribute and sends it with CommitChanges; NewDrive carries the
    ''' directory path despite its name. The outcome goes only through UserChanged, and the return
    ''' value stays False.
    ''' </summary>
    Public Function ChangeDomainUserHomeDir(ByVal PathtoUser As String, ByVal NewDrive As String) As Boolean
        Dim usr As New DirectoryServices.DirectoryEntry(PathtoUser)

        Try
            usr.Properties("homeDirectory").Value = NewDrive
            usr.CommitChanges()
            RaiseEvent UserChanged(0, "Home directory changed for " & FixPath(PathtoUser) & " to " & NewDrive)
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing home directory for " & FixPath(PathtoUser) & " Error=" & myex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Writes the homeDrive attribute, the drive letter that goes with homeDirectory. The value is
    ''' stored as given, with no check of its form; success and failure are reported only through
    ''' the event.
    ''' </summary>
    Public Function ChangeDomainUserHomeDrive(ByVal PathtoUser As String, ByVal NewDrive As String) As Boolean
        Dim usr As New DirectoryServices.DirectoryEntry(PathtoUser)

        Try
            usr.Properties("homeDrive").Value = NewDrive
            usr.CommitChanges()
            RaiseEvent UserChanged(0, "Home drive changed for " & FixPath(PathtoUser) & " to " & NewDrive)
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing home drive for " & FixPath(PathtoUser) & " Error=" & myex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Local counterpart for the home drive. IADsUser has no typed member for HomeDirDrive, so the
    ''' property is set by name with Put and then saved with SetInfo. Binding happens inside the Try
    ''' here, so a bad path is reported as code -1 rather than thrown.
    ''' </summary>
    Public Function ChangeLocalHomeDrive(ByVal PathtoUser As String, ByVal NewDrive As String) As Boolean
        Try
            Dim oUser As IADsUser

            ' Create a reference to the user object.
            oUser = GetObject(PathtoUser)

            oUser.Put("HomeDirDrive", NewDrive)
            oUser.SetInfo()
            RaiseEvent UserChanged(0, "Home drive changed for " & FixPath(PathtoUser) & " to " & NewDrive)
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing homedrive for " & FixPath(PathtoUser) & " Error=" & myex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sets the typed HomeDirectory property of a local user and saves it with SetInfo; NewDrive
    ''' holds the directory path. Failures in binding or saving are reported with code -1.
    ''' </summary>
    Public Function ChangeLocalUserHomeDir(ByVal PathtoUser As String, ByVal NewDrive As String) As Boolean
        Try
            Dim oUser As IADsUser
            ' Create a reference to the user object.
            oUser = GetObject(PathtoUser)

            oUser.HomeDirectory = NewDrive
            oUser.SetInfo()
            RaiseEvent UserChanged(0, "Home directory changed for " & FixPath(PathtoUser) & " to " & NewDrive)
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing home directory for " & FixPath(PathtoUser) & " Error=" & myex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the current PasswordExpired value first, so a request that matches the present state
    ''' writes nothing: that case raises code -1 with an "already" message yet returns True.
    ''' Otherwise it writes 1 to expire or 0 to unexpire, saves, and reports code 0. Example:
    ''' doExpirepwd True with PasswordExpired already 1 leaves at the first check and nothing is
    ''' saved.
    ''' </summary>
    Public Function LocalUserExpirePassword(ByVal PathtoUser As String, ByVal doExpirepwd As Boolean) As Boolean

        Try
            Dim oUser As IADsUser
            Dim exppwd As Integer

            oUser = GetObject(PathtoUser)
            ' Get returns an Object; Option Strict Off lets it convert to Integer implicitly, and
            ' a value that cannot convert throws into the Catch.
            exppwd = oUser.Get("PasswordExpired")
            If doExpirepwd Then
                If exppwd = 1 Then
                    RaiseEvent UserChanged(-1, "User password is already expired")
                    LocalUserExpirePassword = True
                    Exit Function
                End If
                oUser.Put("PasswordExpired", 1)
                oUser.SetInfo()

            Else
                If exppwd = 0 Then
                    RaiseEvent UserChanged(-1, "User password is already not expired")
                    LocalUserExpirePassword = True
                    Exit Function
                End If
                oUser.Put("PasswordExpired", 0)
                oUser.SetInfo()

            End If

            ' Reached only after SetInfo has succeeded, so a code 0 here means the change was
            ' saved.
            If doExpirepwd Then
                RaiseEvent UserChanged(0, "User password for " & FixPath(PathtoUser) & "  expired")
            Else
                RaiseEvent UserChanged(0, "User password for " & FixPath(PathtoUser) & " unexpired")
            End If
            LocalUserExpirePassword = True
        Catch myex As Exception
            RaiseEvent UserChanged(-1, myex.Message)
        End Try
    End Function

    ''' <summary>
    ''' How is written directly to AccountDisabled, so How = True disables the account and False
    ''' enables it, and the messages follow that mapping. The current state is not checked first, so
    ''' repeating a request writes the same value again and still reports code 0 and True.
    ''' </summary>
    Public Function EnableLocalUser(ByVal PathtoUser As String, ByVal How As Boolean) As Boolean

        Try
            Dim oUser As IADsUser

            oUser = GetObject(PathtoUser)
            oUser.AccountDisabled = How
            oUser.SetInfo()
            If How Then
                RaiseEvent UserChanged(0, "User " & FixPath(PathtoUser) & "  disabled")
                EnableLocalUser = True
            Else
                RaiseEvent UserChanged(0, "User " & FixPath(PathtoUser) & " enabled")
                EnableLocalUser = True
            End If
        Catch myex As Exception
            RaiseEvent UserChanged(-1, myex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Here How = True enables and False disables, the reverse of EnableLocalUser. The whole
    ''' userAccountControl value is read through Invoke on the native ADSI object, one bit is
    ''' changed, and the whole value is written back, so all other flag bits keep what was read.
    ''' </summary>
    Public Function EnableDomainUser(ByVal PathtoUser As String, ByVal How As Boolean) As Boolean

        Dim usr As DirectoryServices.DirectoryEntry
        Dim flag As Integer

        Try
            usr = New DirectoryServices.DirectoryEntry(PathtoUser)

            ' Invoke returns an Object; Option Strict Off converts it to Integer implicitly.
            flag = usr.Invoke("Get", New Object() {"userAccountControl"})

            ' Requests that match the current state skip the write. An already disabled account is
            ' reported with code 0 and returns False; an already enabled one is reported with code
            ' 0 and returns True.
            If Not How Then
                If (flag And ADS_UF_ACCOUNTDISABLE) = ADS_UF_ACCOUNTDISABLE Then
                    RaiseEvent UserChanged(0, "User " & FixPath(PathtoUser) & " is already disabled")
                    EnableDomainUser = False
                    Exit Function
                Else
                    flag = flag Or ADS_UF_ACCOUNTDISABLE
                End If
            ElseIf How Then
                If (flag And ADS_UF_ACCOUNTDISABLE) = ADS_UF_ACCOUNTDISABLE Then
                    ' Xor clears the bit only because the test above has shown it is set; for
                    ' example &H202 Xor &H2 gives &H200. On a value without the bit, Xor would set
                    ' it instead.
                    flag = flag Xor ADS_UF_ACCOUNTDISABLE
                Else
                    RaiseEvent UserChanged(0, "User " & FixPath(PathtoUser) & " is already enabled")
                    EnableDomainUser = True
                    Exit Function
                End If
            End If

            ' Put changes only the cached property; nothing reaches the directory until
            ' CommitChanges runs. Both steps sit inside the Try, so a refused write is reported
            ' with code -1.
            usr.Invoke("Put", New Object() {"userAccountControl", flag})
            usr.CommitChanges()
            If How Then
                RaiseEvent UserChanged(0, "User " & FixPath(PathtoUser) & " enabled.")
                EnableDomainUser = True
            Else
                RaiseEvent UserChanged(0, "User " & FixPath(PathtoUser) & " disabled.")
                EnableDomainUser = True
            End If
        Catch myex As Exception
            RaiseEvent UserChanged(-1, myex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Binds the user with GetObject and calls IADsUser.SetPassword, which sets the new password
    ''' without asking for the old one, then SetInfo. The result travels only through UserChanged;
    ''' the Boolean is not assigned.
    ''' </summary>
    Public Function ChangePasswordDomainUser(ByVal Pathtouser As String, ByVal Newpwd As String) As Boolean

        Try
            Dim oUser As IADsUser

            ' Create a reference to the user object.
            oUser = GetObject(Pathtouser)
            oUser.SetPassword(Newpwd)
            oUser.SetInfo()
            RaiseEvent UserChanged(0, "Password changed successfully for " & FixPath(Pathtouser))
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing password for " & FixPath(Pathtouser) & " " & myex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same steps as ChangePasswordDomainUser; the ADsPath alone decides which account store is
    ''' changed. The failure message includes the exception text.
    ''' </summary>
    Public Function ChangePasswordLocalUser(ByVal Pathtouser As String, ByVal newpass As String) As Boolean
        Try
            Dim oUser As IADsUser

            ' Create a reference to the user object.
            oUser = GetObject(Pathtouser)
            oUser.SetPassword(newpass)
            oUser.SetInfo()
            RaiseEvent UserChanged(0, "Password changed for " & FixPath(Pathtouser))
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing password changed for " & FixPath(Pathtouser) & " " & myex.Message)
        End Try
    End Function
    Public Function ChangePasswordLocalUser(ByVal Pathtouser As String, ByVal PwdOption As Integer) As Boolean


    End Function
    ''' <summary>
    ''' ADSI deletes an object through its parent. The user's Parent ADsPath is bound as an
    ''' IADsContainer, and Delete gets the class "user" and the object's relative Name. The class
    ''' argument must match the object, which is why DeleteDomainGroup passes "group". Any failure
    ''' gives code -1 and False.
    ''' </summary>
    Public Function DeleteLocalUser(ByVal PathtoUser As String) As Boolean
        Try

            Dim oUser As IADs
            Dim oParent As IADsContainer
            Dim sCNParent As String

            ' Create a reference to the user object.
            oUser = GetObject(PathtoUser)
            sCNParent = oUser.Parent

            oParent = GetObject(sCNParent)


            oParent.Delete("user", oUser.Name)

            RaiseEvent UserChanged(0, "User " & FixPath(PathtoUser) & " deleted.")
            DeleteLocalUser = True

        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error deleting user " & FixPath(PathtoUser) & ".  " & myex.Message)
            DeleteLocalUser = False
        End Try

    End Function
    ''' <summary>
    ''' Same parent-container deletion as DeleteLocalUser, with class "group". The object is bound
    ''' as plain IADs, which is enough to read Parent and Name for a group.
    ''' </summary>
    Public Function DeleteDomainGroup(ByVal PathtoUser As String) As Boolean
        Try

            Dim oUser As IADs
            Dim oParent As IADsContainer
            Dim sCNParent As String
            ' Create a reference to the user object.
            oUser = GetObject(PathtoUser)
            sCNParent = oUser.Parent
            oParent = GetObject(sCNParent)
            Dim nam As String
            nam = oUser.Name
            oParent.Delete("group", nam)
            RaiseEvent UserChanged(0, "group " & FixPath(PathtoUser) & " deleted.")
            DeleteDomainGroup = True

        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error deleting group " & FixPath(PathtoUser) & ".  " & myex.Message)
            DeleteDomainGroup = False
        End Try

    End Function
    ''' <summary>
    ''' Same steps as DeleteLocalUser. For an LDAP path the relative Name carries its prefix, for
    ''' example "CN=name", which is the form the parent's Delete expects.
    ''' </summary>
    Public Function DeleteDomainUser(ByVal PathtoUser As String) As Boolean
        Try

            Dim oUser As IADs
            Dim oParent As IADsContainer
            Dim sCNParent As String
            ' Create a reference to the user object.
            oUser = GetObject(PathtoUser)
            sCNParent = oUser.Parent
            oParent = GetObject(sCNParent)
            Dim nam As String
            nam = oUser.Name
            oParent.Delete("user", nam)
            RaiseEvent UserChanged(0, "User " & FixPath(PathtoUser) & " deleted.")
            DeleteDomainUser = True

        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error deleting user " & FixPath(PathtoUser) & ".  " & myex.Message)
            DeleteDomainUser = False
        End Try

    End Function
    ''' <summary>
    ''' Deletes through System.DirectoryServices instead of raw ADSI: the entry's Parent is bound,
    ''' and the entry is removed from that parent's Children collection. Remove takes effect in the
    ''' directory at once, so no CommitChanges follows.
    ''' </summary>
    Public Function ODeleteDomainUser(ByVal PathtoUser As String) As Boolean
        Try
            Dim oDirEntry As DirectoryServices.DirectoryEntry

            oDirEntry = New DirectoryServices.DirectoryEntry(PathtoUser)
            Dim children As DirectoryServices.DirectoryEntries

            children = oDirEntry.Parent.Children
            children.Remove(oDirEntry)

            RaiseEvent UserChanged(0, "User " & FixPath(PathtoUser) & " deleted.")
            ODeleteDomainUser = True

        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error deleting user " & FixPath(PathtoUser) & ".  " & myex.Message)
            ODeleteDomainUser = False
        End Try

    End Function
    ''' <summary>
    ''' Appends ",user" to the ADsPath so the WinNT provider binds the object as the user class.
    ''' IADs has no LoginScript member, so the object is cast to Object and the property is set
    ''' late-bound, which Option Strict Off permits; the name resolves at run time against the user
    ''' object. The bind happens before the Try, so a bad path throws to the caller instead of
    ''' raising UserChanged.
    ''' </summary>
    Public Function ChangeLocalUserScript(ByVal PathtoUser As String, ByVal NewScript As String) As Boolean

        Dim oUser As IADs
        oUser = GetObject(PathtoUser & ",user")

        Try
            CType(oUser, Object).LoginScript = NewScript
            oUser.SetInfo()
            RaiseEvent UserChanged(0, "Scriptpath for " & FixPath(PathtoUser) & " changed to " & NewScript)
            ChangeLocalUserScript = True

        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing script for " & FixPath(PathtoUser) & ".  " & myex.Message)
            ChangeLocalUserScript = False
        End Try

    End Function
    ''' <summary>
    ''' Domain counterpart that writes the scriptPath attribute. It returns True only after
    ''' CommitChanges succeeds, and False with code -1 otherwise.
    ''' </summary>
    Public Function ChangeDomainUserScript(ByVal PathtoUser As String, ByVal NewScript As String) As Boolean
        Dim usr As New DirectoryServices.DirectoryEntry(PathtoUser)

        Try
            usr.Properties("scriptPath").Value = NewScript
            usr.CommitChanges()
            RaiseEvent UserChanged(0, "Scriptpath for " & FixPath(PathtoUser) & " changed to " & NewScript)
            ChangeDomainUserScript = True
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing script for " & FixPath(PathtoUser) & ".  " & myex.Message)
            ChangeDomainUserScript = False
        End Try
    End Function

    ''' <summary>
    ''' Turns the ADsPath into the two strings the dial-in helpers take, a server or domain name and
    ''' a user name. It then reads the current RAS_USER_1 record, sets bfPrivilege and bfPrivilege2,
    ''' and writes the whole record back, so fields it does not set keep the values that were read.
    ''' Unparseable paths and a nonzero result from the write give code -1 and False.
    ''' </summary>
    Public Function GrantDomainUserDialinAccess(ByVal PathtoUser As String, ByVal GrantPerm As Boolean) As Boolean
        Dim pos As Integer
        Dim pth As String
        Dim usr As String
        Dim ret As Integer
        pth = PathtoUser
        pos = InStr(pth.ToUpper, "DC=")
        Try
            If pos > 0 Then
                pth = Mid(pth, pos, pth.Length)
                pth = pth.ToUpper.Replace("DC=", "")
                pth = pth.ToUpper.Replace(",", ".")


                ' The user name is the text after the first "CN=" up to the next comma, cut from
                ' the original path so its case is kept: "user1" in the example. The first comma
                ' ends the name, and a CN with no comma after it, or no CN at all, is treated as
                ' unparseable.
                pos = InStr(PathtoUser.ToUpper, "CN=")
                If pos > 0 Then
                    usr = Mid(PathtoUser, pos + 3, PathtoUser.Length)

                    pos = InStr(usr, ",")
                    If pos > 0 Then
                        usr = Mid(usr, 1, pos - 1)
                    Else
                        RaiseEvent UserChanged(-1, "Error changing dial in access for " & FixPath(PathtoUser) & ". Unable to parse User string specified")
                        Return False
                    End If
                Else
                    RaiseEvent UserChanged(-1, "Error changing dial in access for " & FixPath(PathtoUser) & ". Unable to parse User string specified")
                    Return False
                End If
            ElseIf InStr(pth.ToUpper, "WINNT://") > 0 Then
                pth = Mid(pth, 9, pth.Length)
                pos = InStr(pth, "/")
                If pos > 0 Then
                    pth = Mid(pth, 1, pos - 1)
                End If
                Dim Parts() As String = PathtoUser.Split("/")
                If Parts Is Nothing Then
                    RaiseEvent UserChanged(-1, "Error changing dial in access for " & FixPath(PathtoUser) & ". Unable to parse User string specified")
                    Return False
                End If
                usr = Parts(Parts.Length - 1)
            Else
                RaiseEvent UserChanged(-1, "Error changing dial in access for " & FixPath(PathtoUser) & ". Unable to parse User string specified")
                Return False
            End If
            ' The parsed name is passed as it is, without the "\\" prefix that
            ' GrantLocalUserDialinAccess adds to machine names.
            Dim userdomstr As DomUserMod.RAS_USER_1 = LoUserMod.loGetDialInPerms2(pth, usr)
            If GrantPerm Then
                ' GrantPerm chooses which of the two bfPrivilege values is written; bfPrivilege2
                ' is set to 0 in both cases.
                userdomstr.bfPrivilege = 9
                userdomstr.bfPrivilege2 = 0
            Else
                userdomstr.bfPrivilege = 1
                userdomstr.bfPrivilege2 = 0
            End If
            ret = LoUserMod.loSetDialInPerms(pth, usr, userdomstr)
            ' Zero from loSetDialInPerms counts as success; any other value is reported with code
            ' -1.
            If ret = 0 Then
                If GrantPerm Then
                    RaiseEvent UserChanged(0, "Dial out privilege granted for " & FixPath(PathtoUser) & ".")
                Else
                    RaiseEvent UserChanged(0, "Dial out privilege removed for " & FixPath(PathtoUser) & ".")

                End If
                Return True
            Else
                RaiseEvent UserChanged(-1, "Error changing dial in access for " & FixPath(PathtoUser) & ". Unable to parse User string specified")
                Return False
            End If
        Catch ex As Exception
            ' An exception here is logged and reported with code -1, and the function returns its
            ' default False.
            GLobals.ZAddtolog("GrantDomainUsreDialinAccess: warning " & ex.Message)
            RaiseEvent UserChanged(-1, "Error changing dial in access for " & FixPath(PathtoUser) & ". " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Parses the path in the same way as GrantDomainUserDialinAccess, then writes the Terminal
    ''' Services profile path through WTSD.SetTSProfileString. The Boolean that call returns decides
    ''' between code 0 with True and code -1 with False.
    ''' </summary>
    Public Function ChgTermServProfilepath(ByVal Pathtouser As String, ByVal ProfileString As String) As Boolean
        Try
            Dim trans As New WTSD
            Dim pos As Integer
            Dim pth As String
            Dim usr As String

            pth = Pathtouser
            pos = InStr(pth.ToUpper, "DC=")
            If pos > 0 Then
                pth = Mid(pth, pos, pth.Length)
                pth = pth.ToUpper.Replace("DC=", "")
                pth = pth.ToUpper.Replace(",", ".")


                pos = InStr(Pathtouser.ToUpper, "CN=")
                If pos > 0 Then
                    usr = Mid(Pathtouser, pos + 3, Pathtouser.Length)

                    pos = InStr(usr, ",")
                    If pos > 0 Then
                        usr = Mid(usr, 1, pos - 1)
                    Else
                        RaiseEvent UserChanged(-1, "Error changing profile path for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                        Return False
                    End If
                Else
                    RaiseEvent UserChanged(-1, "Error changing profile path for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    Return False
                End If
            ElseIf InStr(pth.ToUpper, "WINNT://") > 0 Then
                pth = Mid(pth, 9, pth.Length)
                pos = InStr(pth, "/")
                If pos > 0 Then
                    pth = Mid(pth, 1, pos - 1)
                End If

                Dim Parts() As String = Pathtouser.Split("/")
                If Parts Is Nothing Then
                    RaiseEvent UserChanged(-1, "Error changing profile path for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    Return False
                End If

                usr = Parts(Parts.Length - 1)
            Else
                RaiseEvent UserChanged(-1, "Error changing profile path for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                Return False
            End If


            ' Exceptions from the parsing or from WTSD go to the Catch, which reports them with
            ' the same failure wording plus the exception text.
            If trans.SetTSProfileString(pth, usr, WTSD.WTS_CONFIG_CLASS.WTSUserCOnfigTerminalServerProfilePath, ProfileString) Then
                RaiseEvent UserChanged(0, "TS Profile path for " & FixPath(Pathtouser) & " changed to " & ProfileString)
                ChgTermServProfilepath = True
            Else
                RaiseEvent UserChanged(-1, "TS profile path change failed for " & FixPath(Pathtouser) & " changed to " & ProfileString & ".")
                ChgTermServProfilepath = False
            End If
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "TS profile path change failed for " & FixPath(Pathtouser) & " changed to " & ProfileString & ".  Error=" & myex.Message)
            ChgTermServProfilepath = False

        End Try

    End Function


    ''' <summary>
    ''' Clears a local lockout by setting IsAccountLocked to False and saving with SetInfo. Binding
    ''' happens inside the Try, so any failure is reported with code -1 and False.
    ''' </summary>
    Public Function UnlockLocalUser(ByVal PathtoUser As String) As Boolean

        Try
            Dim oUser As IADsUser


            ' Create a reference to the user object.
            oUser = GetObject(PathtoUser)
            oUser.IsAccountLocked = False
            oUser.SetInfo()
            RaiseEvent UserChanged(0, "User " & FixPath(PathtoUser) & " unlocked.")
            UnlockLocalUser = True
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Unable to unlock user " & FixPath(PathtoUser) & ".  " & myex.Message)
            UnlockLocalUser = False
        End Try

    End Function


    ''' <summary>
    ''' In Active Directory an account is unlocked by writing 0 to lockoutTime, and the write is
    ''' sent by CommitChanges. The code does not check first that the account is locked, so an
    ''' account that is not locked also reports code 0.
    ''' </summary>
    Public Function UnlockDomainUser(ByVal PathtoUser As String) As Boolean

        Dim usr As DirectoryServices.DirectoryEntry

        Try

            usr = New DirectoryServices.DirectoryEntry(PathtoUser)
            usr.Properties("lockoutTime").Value = 0
            usr.CommitChanges()

            RaiseEvent UserChanged(0, "User " & FixPath(PathtoUser) & " unlocked.")
            UnlockDomainUser = True

        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Unable to unlock user " & FixPath(PathtoUser) & ".  " & myex.Message)
            UnlockDomainUser = False

        End Try

    End Function


    ''' <summary>
    ''' Sets the Terminal Services working directory for the start program, after parsing the path
    ''' in the same way as GrantDomainUserDialinAccess. Both branches of the length test make the
    ''' same SetTSProfileString call, so an empty NewProgram is passed to WTSD just as a non-empty
    ''' one is.
    ''' </summary>
    Public Function ChgTermServStartProgramStartin(ByVal Pathtouser As String, ByVal NewProgram As String) As Boolean
        Try

            Dim trans As New WTSD
            Dim i As Integer
            Dim pos As Integer
            Dim pth As String
            Dim usr As String

            pth = Pathtouser
            pos = InStr(pth.ToUpper, "DC=")
            If pos > 0 Then
                pth = Mid(pth, pos, pth.Length)
                pth = pth.ToUpper.Replace("DC=", "")
                pth = pth.ToUpper.Replace(",", ".")

                pos = InStr(Pathtouser.ToUpper, "CN=")
                If pos > 0 Then
                    usr = Mid(Pathtouser, pos + 3, Pathtouser.Length)

                    pos = InStr(usr, ",")
                    If pos > 0 Then
                        usr = Mid(usr, 1, pos - 1)
                    Else
                        RaiseEvent UserChanged(-1, "Error changing TS program initial directory for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                        Return False
                    End If
                Else
                    RaiseEvent UserChanged(-1, "Error changing TS program initial directory for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    Return False
                End If
            ElseIf InStr(pth.ToUpper, "WINNT://") > 0 Then
                pth = Mid(pth, 9, pth.Length)
                pos = InStr(pth, "/")
                If pos > 0 Then
                    pth = Mid(pth, 1, pos - 1)
                End If
                Dim Parts() As String = Pathtouser.Split("/")
                If Parts Is Nothing Then
                    RaiseEvent UserChanged(-1, "Error changing TS program initial directory for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    Return False
                End If
                usr = Parts(Parts.Length - 1)
            Else
                RaiseEvent UserChanged(-1, "Error changing TS program initial directory for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                Return False
            End If


            If NewProgram.Length > 0 Then
                i = 1
                If trans.SetTSProfileString(pth, usr, WTSD.WTS_CONFIG_CLASS.WTSUserConfigWorkingDirectory, NewProgram) Then
                    RaiseEvent UserChanged(0, "TS Start program initial directory successfully changed to " & NewProgram & " for " & FixPath(Pathtouser))
                    ChgTermServStartProgramStartin = True
                Else
                    RaiseEvent UserChanged(-1, "Error changing TS Start program initial directory for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    ChgTermServStartProgramStartin = False
                    Exit Function
                End If
            Else
                i = Nothing
                If trans.SetTSProfileString(pth, usr, WTSD.WTS_CONFIG_CLASS.WTSUserConfigWorkingDirectory, NewProgram) Then
                    RaiseEvent UserChanged(0, "TS Start program initial directory successfully changed to " & NewProgram & " for " & FixPath(Pathtouser))
                    ChgTermServStartProgramStartin = True
                Else
                    RaiseEvent UserChanged(-1, "Error changing TS Start program initial directory for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    ChgTermServStartProgramStartin = False
                    Exit Function
                End If
            End If
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing TS Start program for " & FixPath(Pathtouser) & ". " & myex.Message)
            ChgTermServStartProgramStartin = False
        End Try
    End Function
    ''' <summary>
    ''' Writes the initial-program string and then the integer inherit-initial-program setting: a
    ''' non-empty NewProgram stores 0 there and an empty one stores 1. Both writes run in order, but
    ''' only the string write's result, held in ok, decides the event and the return value; the
    ''' integer result goes into i2.
    ''' </summary>
    Public Function ChgTermServStartProgram(ByVal Pathtouser As String, ByVal NewProgram As String) As Boolean
        Try

            Dim trans As New WTSD
            Dim i As Integer
            Dim pos As Integer
            Dim pth As String
            Dim usr As String

            pth = Pathtouser
            pos = InStr(pth.ToUpper, "DC=")
            If pos > 0 Then
                pth = Mid(pth, pos, pth.Length)
                pth = pth.ToUpper.Replace("DC=", "")
                pth = pth.ToUpper.Replace(",", ".")

                pos = InStr(Pathtouser.ToUpper, "CN=")
                If pos > 0 Then
                    usr = Mid(Pathtouser, pos + 3, Pathtouser.Length)

                    pos = InStr(usr, ",")
                    If pos > 0 Then
                        usr = Mid(usr, 1, pos - 1)
                    Else
                        RaiseEvent UserChanged(-1, "Error changing TS Start program in access for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                        Return False
                    End If
                Else
                    RaiseEvent UserChanged(-1, "Error changing TS Start Program for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    Return False
                End If
            ElseIf InStr(pth.ToUpper, "WINNT://") > 0 Then
                pth = Mid(pth, 9, pth.Length)
                pos = InStr(pth, "/")
                If pos > 0 Then
                    pth = Mid(pth, 1, pos - 1)
                End If
                Dim Parts() As String = Pathtouser.Split("/")
                If Parts Is Nothing Then
                    RaiseEvent UserChanged(-1, "Error changing TS Start program  for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    Return False
                End If
                usr = Parts(Parts.Length - 1)
            Else
                RaiseEvent UserChanged(-1, "Error changing TS Start program  for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                Return False
            End If

            Dim i2 As Integer
            Dim ok As Boolean
            If NewProgram.Length > 0 Then
                ' Example: NewProgram "app.exe" takes this branch with i = 0; NewProgram "" takes
                ' the other branch with i = 1.
                i = 0
                ok = trans.SetTSProfileString(pth, usr, WTSD.WTS_CONFIG_CLASS.WTSUserConfigInitialProgram, NewProgram)
                i2 = trans.SetTSProfileInt(pth, usr, WTSD.WTS_CONFIG_CLASS.WTSUserConfiginherititinitialProgram, i)
                If ok Then
                    RaiseEvent UserChanged(0, "TS Start program successfully changed to " & NewProgram & " for " & FixPath(Pathtouser))
                    ChgTermServStartProgram = True
                Else
                    RaiseEvent UserChanged(-1, "Error changing TS Start program  for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    ChgTermServStartProgram = False
                    Exit Function
                End If
            Else
                i = 1
                ok = trans.SetTSProfileString(pth, usr, WTSD.WTS_CONFIG_CLASS.WTSUserConfigInitialProgram, NewProgram)
                i2 = trans.SetTSProfileInt(pth, usr, WTSD.WTS_CONFIG_CLASS.WTSUserConfiginherititinitialProgram, i)
                If ok Then
                    RaiseEvent UserChanged(0, "TS Start program successfully changed to " & NewProgram & " for " & FixPath(Pathtouser))
                    ChgTermServStartProgram = True
                Else
                    RaiseEvent UserChanged(-1, "Error changing TS Start program  for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    ChgTermServStartProgram = False
                    Exit Function
                End If
            End If
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing TS Start program for " & FixPath(Pathtouser) & ". " & myex.Message)
            ChgTermServStartProgram = False
        End Try
    End Function
    ''' <summary>
    ''' Parses the path in the same way as GrantDomainUserDialinAccess and stores homedrive as the
    ''' Terminal Services home drive. The value is passed unchanged, so its form, such as "H:", is
    ''' left to the caller.
    ''' </summary>
    Public Function ChgTermServHomedrive(ByVal Pathtouser As String, ByVal homedrive As String) As Boolean
        Try

            Dim trans As New WTSD
            Dim pos As Integer
            Dim pth As String
            Dim usr As String

            pth = Pathtouser
            pos = InStr(pth.ToUpper, "DC=")
            If pos > 0 Then
                pth = Mid(pth, pos, pth.Length)
                pth = pth.ToUpper.Replace("DC=", "")
                pth = pth.ToUpper.Replace(",", ".")

                pos = InStr(Pathtouser.ToUpper, "CN=")
                If pos > 0 Then
                    usr = Mid(Pathtouser, pos + 3, Pathtouser.Length)

                    pos = InStr(usr, ",")
                    If pos > 0 Then
                        usr = Mid(usr, 1, pos - 1)
                    Else
                        RaiseEvent UserChanged(-1, "Error changing TS Homedrive in access for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                        Return False
                    End If
                Else
                    RaiseEvent UserChanged(-1, "Error changing TS Homedrive for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    Return False
                End If
            ElseIf InStr(pth.ToUpper, "WINNT://") > 0 Then
                pth = Mid(pth, 9, pth.Length)
                pos = InStr(pth, "/")
                If pos > 0 Then
                    pth = Mid(pth, 1, pos - 1)
                End If
                Dim Parts() As String = Pathtouser.Split("/")
                If Parts Is Nothing Then
                    RaiseEvent UserChanged(-1, "Error changing TS Homedrive  for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    Return False
                End If
                usr = Parts(Parts.Length - 1)
            Else
                RaiseEvent UserChanged(-1, "Error changing TS Homedrive  for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                Return False
            End If

            If trans.SetTSProfileString(pth, usr, WTSD.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDirDrive, homedrive) Then
                RaiseEvent UserChanged(0, "TS Homedrive successfully changed to " & homedrive & " for " & FixPath(Pathtouser))
                ChgTermServHomedrive = True
            Else
                RaiseEvent UserChanged(-1, "Error changing TS Homedrive  for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                ChgTermServHomedrive = False
                Exit Function
            End If
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing TS Homedrive  for " & FixPath(Pathtouser) & ". " & myex.Message)
            ChgTermServHomedrive = False
        End Try
    End Function
    ''' <summary>
    ''' Same parsing and single SetTSProfileString call as ChgTermServHomedrive, targeting the
    ''' Terminal Services home directory instead of the drive.
    ''' </summary>
    Public Function ChgTermServHomedir(ByVal Pathtouser As String, ByVal homedir As String) As Boolean
        Try

            Dim trans As New WTSD
            Dim pos As Integer
            Dim pth As String
            Dim usr As String

            pth = Pathtouser
            pos = InStr(pth.ToUpper, "DC=")
            If pos > 0 Then
                pth = Mid(pth, pos, pth.Length)
                pth = pth.ToUpper.Replace("DC=", "")
                pth = pth.ToUpper.Replace(",", ".")

                pos = InStr(Pathtouser.ToUpper, "CN=")
                If pos > 0 Then
                    usr = Mid(Pathtouser, pos + 3, Pathtouser.Length)

                    pos = InStr(usr, ",")
                    If pos > 0 Then
                        usr = Mid(usr, 1, pos - 1)
                    Else
                        RaiseEvent UserChanged(-1, "Error changing Terminal Services home dir for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                        Return False
                    End If
                Else
                    RaiseEvent UserChanged(-1, "Error changing Terminal Services home dir for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    Return False
                End If
            ElseIf InStr(pth.ToUpper, "WINNT://") > 0 Then
                pth = Mid(pth, 9, pth.Length)
                pos = InStr(pth, "/")
                If pos > 0 Then
                    pth = Mid(pth, 1, pos - 1)
                End If
                Dim Parts() As String = Pathtouser.Split("/")
                If Parts Is Nothing Then
                    RaiseEvent UserChanged(-1, "Error changing homedir for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    Return False
                End If
                usr = Parts(Parts.Length - 1)
            Else
                RaiseEvent UserChanged(-1, "Error changing homedir for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                Return False
            End If

            If trans.SetTSProfileString(pth, usr, WTSD.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDir, homedir) Then
                RaiseEvent UserChanged(0, "TS Home directory successfully changed to " & homedir & " for " & FixPath(Pathtouser))
                ChgTermServHomedir = True
            Else
                RaiseEvent UserChanged(-1, "Error changing TS Homedir  for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                ChgTermServHomedir = False
                Exit Function
            End If
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing TS Homedir  for " & FixPath(Pathtouser) & ". " & myex.Message)
            ChgTermServHomedir = False
        End Try
    End Function

    ''' <summary>
    ''' Skips path parsing: the machine and user names arrive directly and go to WTSD as server and
    ''' user. GrantPerm maps to 1 to allow or 0 to deny logon, and the result of SetTSProfileInt is
    ''' tested as a Boolean to choose the outcome. Messages name the account as Machine\Username.
    ''' </summary>
    Public Function ChgTermservAllowLogintoTermServLocal(ByVal Machine As String, ByVal Username As String, ByVal GrantPerm As Boolean) As Boolean
        Try
            Dim trans As New WTSD
            Dim i As Integer
            Dim pth As String
            Dim usr As String

            pth = Machine
            usr = Username
            Dim Usrstr As String = Machine & "\" & Username
            If GrantPerm Then
                i = 1
            Else
                i = 0
            End If

            If trans.SetTSProfileInt(pth, usr, WTSD.WTS_CONFIG_CLASS.WTSUserConfigAllowLogonTermalServer, i) Then
                If GrantPerm Then
                    RaiseEvent UserChanged(0, "Terminal services access granted successfully to " & Usrstr)
                Else
                    RaiseEvent UserChanged(0, "Terminal services access denied to " & Usrstr)
                End If
                ChgTermservAllowLogintoTermServLocal = True
            Else
                RaiseEvent UserChanged(-1, "Error changing TS access for " & Usrstr & ". Unable to parse User string specified")
                ChgTermservAllowLogintoTermServLocal = False
                Exit Function
            End If
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing TS Homedir  for " & Machine & "\" & Username & ". " & myex.Message)
            ChgTermservAllowLogintoTermServLocal = False
        End Try
    End Function
    ''' <summary>
    ''' Path-based version of ChgTermservAllowLogintoTermServLocal: parses the path in the same way
    ''' as GrantDomainUserDialinAccess, then writes 1 to allow or 0 to deny Terminal Services logon.
    ''' </summary>
    Public Function ChgTermservAllowLogintoTermServ(ByVal Pathtouser As String, ByVal GrantPerm As Boolean) As Boolean
        Try

            Dim trans As New WTSD
            Dim i As Integer
            Dim pos As Integer
            Dim pth As String
            Dim usr As String

            pth = Pathtouser
            pos = InStr(pth.ToUpper, "DC=")
            If pos > 0 Then
                pth = Mid(pth, pos, pth.Length)
                pth = pth.ToUpper.Replace("DC=", "")
                pth = pth.ToUpper.Replace(",", ".")

                pos = InStr(Pathtouser.ToUpper, "CN=")
                If pos > 0 Then
                    usr = Mid(Pathtouser, pos + 3, Pathtouser.Length)

                    pos = InStr(usr, ",")
                    If pos > 0 Then
                        usr = Mid(usr, 1, pos - 1)
                    Else
                        RaiseEvent UserChanged(-1, "Error changing Terminal services access for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                        Return False
                    End If
                Else
                    RaiseEvent UserChanged(-1, "Error changing Terminal services access for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    Return False
                End If
            ElseIf InStr(pth.ToUpper, "WINNT://") > 0 Then
                pth = Mid(pth, 9, pth.Length)
                pos = InStr(pth, "/")
                If pos > 0 Then
                    pth = Mid(pth, 1, pos - 1)
                End If
                Dim Parts() As String = Pathtouser.Split("/")
                If Parts Is Nothing Then
                    RaiseEvent UserChanged(-1, "Error changing Terminal services access for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                    Return False
                End If
                usr = Parts(Parts.Length - 1)
            Else
                RaiseEvent UserChanged(-1, "Error changing Terminal services access for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                Return False
            End If

            If GrantPerm Then
                i = 1
            Else
                i = 0
            End If

            If trans.SetTSProfileInt(pth, usr, WTSD.WTS_CONFIG_CLASS.WTSUserConfigAllowLogonTermalServer, i) Then
                If GrantPerm Then
                    RaiseEvent UserChanged(0, "Terminal services access granted successfully to " & FixPath(Pathtouser))
                Else
                    RaiseEvent UserChanged(0, "Terminal services access denied to " & FixPath(Pathtouser))
                End If
                ChgTermservAllowLogintoTermServ = True
            Else
                RaiseEvent UserChanged(-1, "Error changing TS access for " & FixPath(Pathtouser) & ". Unable to parse User string specified")
                ChgTermservAllowLogintoTermServ = False
                Exit Function
            End If
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error changing TS Homedir  for " & FixPath(Pathtouser) & ". " & myex.Message)
            ChgTermservAllowLogintoTermServ = False
        End Try
    End Function

    ''' <summary>
    ''' Takes machine and user names directly. "\\" is prefixed to the machine name for both the
    ''' read and the write, giving a server name such as "\\HOST1". As in the domain variant, the
    ''' record is read, its two privilege fields are set and it is written back; a nonzero result
    ''' from loSetDialInPerms is reported with code -1.
    ''' </summary>
    Public Function GrantLocalUserDialinAccess(ByVal Machinename As String, ByVal username As String, ByVal GrantPerm As Boolean) As Boolean
        Dim pth As String = Machinename
        Dim usr As String = username
        Dim ret As Integer

        Try
            Dim userdomstr As DomUserMod.RAS_USER_1 = LoUserMod.loGetDialInPerms2("\\" & pth, usr)
            If GrantPerm Then
                userdomstr.bfPrivilege = 9
                userdomstr.bfPrivilege2 = 0
            Else
                userdomstr.bfPrivilege = 1
                userdomstr.bfPrivilege2 = 0
            End If
            ret = LoUserMod.loSetDialInPerms("\\" & pth, usr, userdomstr)
            If ret = 0 Then
                If GrantPerm Then
                    RaiseEvent UserChanged(0, "Dial out privilege granted for " & pth & "\" & usr & ".")
                Else
                    RaiseEvent UserChanged(0, "Dial out privilege removed for " & pth & "\" & usr & ".")
                End If
                Return True
            Else
                RaiseEvent UserChanged(-1, "Error changing dial in access for " & pth & "\" & usr & ". Unable to parse User string specified")
                Return False
            End If
        Catch ex As Exception
            ' As in the domain variant, an exception is logged and reported with code -1, and the
            ' function returns False.
            GLobals.ZAddtolog("GrantLocalUserDialin: warning " & ex.Message)
            RaiseEvent UserChanged(-1, "Error changing dial in access for " & pth & "\" & usr & ". " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Expiry is controlled through pwdLastSet: writing 0 marks the password as needing a change at
    ''' next logon, and writing -1 makes the directory set it to the current time, which unexpires
    ''' it. Unlike LocalUserExpirePassword there is no check of the current state, so a repeated
    ''' request still writes and reports code 0.
    ''' </summary>
    Public Function ExpireDomainUserPWD(ByVal PathtoUser As String, ByVal DoExpirepwd As Boolean) As Boolean
        Dim usr As DirectoryServices.DirectoryEntry

        Try
            usr = New DirectoryServices.DirectoryEntry(PathtoUser)
            If DoExpirepwd Then
                usr.Properties("pwdLastSet").Value = 0
            Else
                usr.Properties("pwdLastSet").Value = -1
            End If
            usr.CommitChanges()

            If DoExpirepwd Then
                RaiseEvent UserChanged(0, "Password expired for " & FixPath(PathtoUser))
            Else
                RaiseEvent UserChanged(0, "Password unexpired for " & FixPath(PathtoUser))
            End If
            ExpireDomainUserPWD = True
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Error setting password expiration for " & FixPath(PathtoUser) & ".  " & myex.Message)
            ExpireDomainUserPWD = False
        End Try
    End Function

    ''' <summary>
    ''' Binds the destination as a container and calls MoveHere with Nothing as the new name, which
    ''' keeps the object's current name. Usr must be the full ADsPath of the object being moved, and
    ''' the messages show it unchanged rather than through FixPath.
    ''' </summary>
    Public Function MoveGroup(ByVal Usr As String, ByVal NewLocation As String) As Boolean
        Dim oContainer As IADsContainer

        Try
            Dim realpth As String = NewLocation
            If InStr(realpth.ToUpper, "LDAP://") <> 1 Then
                realpth = "LDAP://" & realpth
            End If

            oContainer = GetObject(realpth)
            oContainer.MoveHere(Usr, Nothing)
            RaiseEvent UserChanged(0, "Group " & Usr & " moved.")
            MoveGroup = True
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Unable to move group " & Usr & ". " & myex.Message)
            MoveGroup = False
        End Try
    End Function

    ''' <summary>
    ''' Same steps as MoveGroup for a computer object; only the message wording differs.
    ''' </summary>
    Public Function MoveComputer(ByVal Usr As String, ByVal NewLocation As String) As Boolean
        Dim oContainer As IADsContainer

        Try
            Dim realpth As String = NewLocation
            If InStr(realpth.ToUpper, "LDAP://") <> 1 Then
                realpth = "LDAP://" & realpth
            End If

            oContainer = GetObject(realpth)
            oContainer.MoveHere(Usr, Nothing)
            RaiseEvent UserChanged(0, "Computer " & Usr & " moved.")
            MoveComputer = True
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Unable to move computer " & Usr & ". " & myex.Message)
            MoveComputer = False
        End Try
    End Function
    Public Function MoveUser(ByVal Usr As String, ByVal NewLocation As String) As Boolean
        Dim oContainer As IADsContainer

        Try
            Dim realpth As String = NewLocation
            If InStr(realpth.ToUpper, "LDAP://") <> 1 Then
                realpth = "LDAP://" & realpth
            End If

            oContainer = GetObject(realpth)
            oContainer.MoveHere(Usr, Nothing)
            RaiseEvent UserChanged(0, "User " & Usr & " moved.")
            MoveUser = True
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Unable to move user " & Usr & ". " & myex.Message)
            MoveUser = False
        End Try
    End Function

    Public Function RenameGlobalGroups(ByVal Userpath As String, ByVal PathtoUser As String, ByVal NewName As String) As Boolean
        Dim oContainer As IADsContainer

        Try
            Dim realpth As String = Userpath
            oContainer = GetObject(realpth)
            oContainer.MoveHere(PathtoUser, NewName)
            RaiseEvent UserChanged(0, "Group " & FixPath(PathtoUser) & " renamed.")
            RenameGlobalGroups = True
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Unable to rename group " & FixPath(PathtoUser) & ". " & myex.Message)
            RenameGlobalGroups = False
        End Try
    End Function
    ''' <summary>
    ''' Same MoveHere rename as RenameGlobalGroups. The provider of Userpath decides the form
    ''' NewName must take.
    ''' </summary>
    Public Function RenameLocalUser(ByVal Userpath As String, ByVal PathtoUser As String, ByVal NewName As String) As Boolean
        Dim oContainer As IADsContainer

        Try
            Dim realpth As String = Userpath
            oContainer = GetObject(realpth)
            oContainer.MoveHere(PathtoUser, NewName)
            RaiseEvent UserChanged(0, "User " & FixPath(PathtoUser) & " renamed.")
            RenameLocalUser = True
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Unable to rename user " & FixPath(PathtoUser) & ". " & myex.Message)
            RenameLocalUser = False
        End Try
    End Function

    ''' <summary>
    ''' Same MoveHere rename as RenameGlobalGroups, reported with user wording.
    ''' </summary>
    Public Function RenameDomainUser(ByVal Userpath As String, ByVal PathtoUser As String, ByVal NewName As String) As Boolean
        Dim oContainer As IADsContainer

        Try
            Dim realpth As String = Userpath
            oContainer = GetObject(realpth)
            oContainer.MoveHere(PathtoUser, NewName)
            RaiseEvent UserChanged(0, "User " & FixPath(PathtoUser) & " renamed.")
            RenameDomainUser = True
        Catch myex As Exception
            RaiseEvent UserChanged(-1, "Unable to rename user " & FixPath(PathtoUser) & ". " & myex.Message)
            RenameDomainUser = False
        End Try
    End Function


    Private Function FixPath(ByVal s As String) As String
        Dim ss As String = s

        If InStr(ss.ToUpper, "WINNT://") = 1 Then
            ss = Mid(ss, 9, ss.Length)
            FixPath = ss
            Exit Function
        End If

        If InStr(ss.ToUpper, "LDAP://") = 1 Then
            ss = Mid(ss, 8, ss.Length)
            FixPath = ss
            Exit Function
        End If

    End Function

End Class
