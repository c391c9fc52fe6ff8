' Creates local (WinNT provider) and Active Directory (LDAP provider) users and groups through
' ADSI, and adjusts their password and account-disabled settings. CreateGroup decides between the
' domain and local group paths by looking for "DC=" in the location, while callers pick
' CreateLocalUser or CreateDomUser themselves. Both user creators create the account first and
' then apply the bits of UAcctControl (1 = must change password, 2 = cannot change, 4 = never
' expires, 8 = disabled), each through its own write. Outcomes reach the caller through the
' UserCreated and GroupCreated events (0 on success, -1 on failure), and successful creations also
' raise UserData or GroupData.
Option Strict On
Option Explicit On
Imports System.DirectoryServices
Public Class CreateUsersAndGroups
    Const ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP As Integer = &H4
    Const ADS_GROUP_TYPE_GLOBAL_GROUP As Integer = &H2
    Const ADS_GROUP_TYPE_UNIVERSAL_GROUP As Integer = &H8
    ''' <summary>
    ''' As an Integer this literal is negative (-2147483648), so OR-ing it with a scope bit sets the
    ''' sign bit; Global plus Security gives &amp;H80000002.
    ''' </summary>
    Const ADS_GROUP_TYPE_SECURITY_ENABLED As Integer = &H80000000
    Const ADS_RIGHT_DS_READ_PROP As Integer = &H10
    Const ADS_SID_RAW As Integer = 0
    Const ADS_SID_HEXSTRING As Integer = 1
    Const ADS_SID_SAM As Integer = 2
    Const ADS_SID_UPN As Integer = 3
    Const ADS_SID_SDDL As Integer = 4
    Const ADS_SID_WINNT_PATH As Integer = 5
    Const ADS_SID_ACTIVE_DIRECTORY_PATH As Integer = 6
    Const ADS_SID_SID_BINDING As Integer = 7
    Const ADS_ACETYPE_ACCESS_ALLOWED_OBJECT As Integer = &H5
    Const ADS_ACEFLAG_INHERIT_ACE As Integer = &H2
    Const ADS_FLAG_OBJECT_TYPE_PRESENT As Integer = &H1
    Const TOKEN_GROUPS_PROPERTY_GUID As String = "{46a9b11d-60ae-405a-b7e8-ff8a58d456d2}"
    Const WINDOWS_AUTH_ACCESS_SID As String = "S-1-5-32-560"
    Const ADS_UF_DONT_EXPIRE_PASSWD As Integer = &H10000
    Const ADS_UF_LOCKOUT As Integer = &H10
    Const PASSWORD_GUID As String = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
    Const ADS_ACETYPE_ACCESS_DENIED_OBJECT As Integer = &H6
    Const ADS_UF_ACCOUNTDISABLE As Integer = &H2
    Const ADS_UF_PASSWORD_EXPIRED As Integer = &H800000
    Const ADS_UF_PASSWD_CANT_CHANGE As Integer = 64
    Const ADS_UF_TRUSTED_TO_AUTHENTICATE_FOR_DELEGATION As Integer = &H1000000
    'Misc. User flags
    Const ADS_UF_ENCRYPTED_TEXT_PASSWORD_ALLOWED As Integer = &H80
    Const SMARTCARD_REQUIRED As Integer = 262144
    Const TRUSTED_FOR_DELEGATION As Integer = 524288
    Const NOT_DELEGATED As Integer = 1048576
    Const USE_DES_KEY_ONLY As Integer = 2097152
    Const DONT_REQ_PREAUTH As Integer = 4194304
    Const TRUSTED_TO_AUTH_FOR_DELEGATION As Integer = 16777216

    ''' <summary>
    ''' The creation methods pass the account name here as Description, and "Local", "Domain" or the
    ''' requested group type as the last argument.
    ''' </summary>
    Public Event UserData(ByVal username As String, ByVal Location As String, ByVal Description As String, ByVal Utype As String)
    Public Event GroupCreated(ByVal Returncode As Integer, ByVal groupname As String, ByVal Userpath As String, ByVal Resp_Data As String)
    Public Event GroupData(ByVal groupname As String, ByVal Location As String, ByVal Description As String, ByVal GType As String)
    Public Event UserCreated(ByVal Returncode As Integer, ByVal Username As String, ByVal Userpath As String, ByVal Resp_Data As String)
    ''' <summary>
    ''' Only rewrites existing change-password ACEs for the trustees "Everyone" and "NT
    ''' AUTHORITY\SELF", switching each to deny when the flag is True or to allow when it is False.
    ''' It adds no ACE, so when none match, the descriptor is written back unchanged. Exceptions are
    ''' not caught here; the Finally disposes the entry and the exception still reaches the caller.
    ''' </summary>
    Public Sub SetUserCannotChangePassword(ByVal strUsername As String, ByVal fUserCannotChangePassword As Boolean)
        Dim fDiscretionaryACL As Boolean = False
        Dim fBlnAclPresent As Boolean = False
        Dim objAce As ActiveDs.AccessControlEntry
        Dim objDACL As ActiveDs.AccessControlList
        Dim objSD As ActiveDs.SecurityDescriptor

        Dim u As System.DirectoryServices.DirectoryEntry
        Dim usrname As String = strUsername
        If (InStr(usrname.ToUpper, "LDAP://") = 0) Then
            usrname = "LDAP://" & usrname
        End If
        u = New System.DirectoryServices.DirectoryEntry(usrname)
        Try
        'Get the NTSecurityDescriptor property for the AD object
        objSD = CType(u.Invoke("Get", New Object() {"ntSecurityDescriptor"}), ActiveDs.SecurityDescriptor)

        'Get the DACL (discretionary ACL) from the SD
        objDACL = CType(objSD.DiscretionaryAcl, ActiveDs.AccessControlList)

        'Enumerate ACE in ACL
        For Each objAce In objDACL
            'check the objectType - a user defined, change password restriction will usually be set with respect to a specific control access right, 
            'and with the GUID property set to the GUID of the particular control access right. 
            If Not objAce.ObjectType Is Nothing Then
                ' Both GUIDs are upper-cased because ObjectType may come back in either case. The
                ' trustee comparisons below are exact string matches.
                If UCase(objAce.ObjectType) = UCase(PASSWORD_GUID) Then
                    'the change password control access right GUID
                    'OK, now check if the password change restriction is set with respect to a user or group (the ACE trustee).
                    If objAce.Trustee = "Everyone" Then
                        'disallow password changes by the Everyone group.
                        If fUserCannotChangePassword Then
                            'set the ACE type appropriately.
                            objAce.AceType = ADS_ACETYPE_ACCESS_DENIED_OBJECT
                        Else
                            'user can change password
                            objAce.AceType = ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
                        End If
                    End If
                    If objAce.Trustee = "NT AUTHORITY\SELF" Then
                        'set the ACE type appropriately.
                        If fUserCannotChangePassword Then
                            objAce.AceType = ADS_ACETYPE_ACCESS_DENIED_OBJECT
                        Else
                            objAce.AceType = ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
                        End If
                    End If
                End If
            End If
        Next objAce
        ' Edits made to the enumerated ACEs only take effect once the descriptor is assigned back
        ' and committed.
        u.Properties("ntSecurityDescriptor").Value = objSD
        u.CommitChanges()
        Finally
            u.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' The ",user" suffix asks ADSI to bind the WinNT path as a user object. This method and the
    ''' three that follow swallow every exception and report failure only as False.
    ''' </summary>
    Private Function Localusermustchangepassword(ByVal Username As String) As Boolean
        Try
            Dim usr As ActiveDs.IADs
            usr = CType(GetObject(Username & ",user"), ActiveDs.IADs)
            usr.Put("PasswordExpired", 1)
            usr.SetInfo()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    Private Function Localuserdisabled(ByVal Username As String, ByVal isdisabled As Boolean) As Boolean
        Try
            Dim usr As ActiveDs.IADsUser
            usr = CType(GetObject(Username & ",user"), ActiveDs.IADsUser)
            If isdisabled Then
                usr.AccountDisabled = True
            Else
                usr.AccountDisabled = False
            End If
            usr.SetInfo()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Does a read-modify-write on userFlags so that other bits survive. For example, 513
    ''' (&amp;H201) becomes 577 (&amp;H241) when pcc is True, and clearing the bit returns it to
    ''' 513.
    ''' </summary>
    Private Function Localuserpasswordcantchange(ByVal Username As String, ByVal pcc As Boolean) As Boolean
        Try
            Dim usr As ActiveDs.IADs
            Dim newval As Integer
            usr = CType(GetObject(Username & ",user"), ActiveDs.IADs)
            newval = CInt(usr.Get("userFlags"))
            If pcc Then
                newval = newval Or ADS_UF_PASSWD_CANT_CHANGE
            Else
                newval = newval And Not ADS_UF_PASSWD_CANT_CHANGE
            End If
            usr.Put("userFlags", newval)
            usr.SetInfo()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' A True argument sets the don't-expire bit (&amp;H10000) and False clears it. For example,
    ''' 513 becomes 66049.
    ''' </summary>
    Private Function LocaluserpasswordneverExpires(ByVal Username As String, ByVal doesExpire As Boolean) As Boolean
        Try
            Dim usr As ActiveDs.IADs
            Dim oldval, newval As Integer
            usr = CType(GetObject(Username & ",user"), ActiveDs.IADs)
            oldval = CInt(usr.Get("userFlags"))
            If doesExpire Then
                newval = oldval Or ADS_UF_DONT_EXPIRE_PASSWD
            Else
                newval = oldval And Not ADS_UF_DONT_EXPIRE_PASSWD
            End If
            usr.Put("userFlags", newval)
            usr.SetInfo()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Sub LocalSetPWNOExpire()
        Dim ShftFlags As Integer
        Dim OldFlags As Integer
        Dim User As ActiveDs.IADsUser

        User = CType(GetObject("WinNT://" & GLobals.LoUserToModify), ActiveDs.IADsUser)
        OldFlags = CInt(User.Get("UserFlags"))
        ShftFlags = OldFlags Or ADS_UF_DONT_EXPIRE_PASSWD
        User.Put("UserFlags", ShftFlags)
        User.SetInfo()
    End Sub
    ''' <summary>
    ''' Username must be a full ADsPath that DirectoryEntry can bind; CreateDomUser passes
    ''' newuser.ADsPath. Writing 0 to pwdLastSet forces a password change at the next logon.
    ''' </summary>
    Private Function DomUsermustchangePassword(ByVal Username As String) As Boolean
        Try
            Using oUser As New System.DirectoryServices.DirectoryEntry(Username)
            oUser.Properties("pwdLastSet").Value = 0 'Expire password
            oUser.CommitChanges()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function DomUserisDisabled(ByVal Username As String, ByVal IsDisabled As Boolean) As Boolean
        Dim ADSI_Var As Integer
        Try
            Using oUser As New System.DirectoryServices.DirectoryEntry(Username)
            ' The attribute is read through ADSI Get rather than the Properties collection, and it
            ' is written back the same way with Put before the commit.
            ADSI_Var = CInt(oUser.Invoke("Get", New Object() {"userAccountControl"}))
            If IsDisabled Then
                ' Example: a normal account with 512 becomes 514 when disabled, and clearing bit 2
                ' returns it to 512.
                ADSI_Var = ADSI_Var Or ADS_UF_ACCOUNTDISABLE 'Disable User
            Else
                ADSI_Var = ADSI_Var And Not ADS_UF_ACCOUNTDISABLE 'Enable user
            End If
            oUser.Invoke("Put", New Object() {"userAccountControl", ADSI_Var})
            oUser.CommitChanges()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function DomUserpwdNeverExpires(ByVal Username As String, ByVal NoExpire As Boolean) As Boolean
        Dim ADSI_Var As Integer
        Try
            Using oUser As New System.DirectoryServices.DirectoryEntry(Username)
            ADSI_Var = CInt(oUser.Invoke("Get", New Object() {"userAccountControl"}))
            If NoExpire Then
                ' On userAccountControl the same &H10000 bit applies. For example, 512 becomes
                ' 66048.
                ADSI_Var = ADSI_Var Or ADS_UF_DONT_EXPIRE_PASSWD 'pwd never exp
            Else
                ADSI_Var = ADSI_Var And Not ADS_UF_DONT_EXPIRE_PASSWD ' pwd expires
            End If
            oUser.Invoke("Put", New Object() {"userAccountControl", ADSI_Var})
            oUser.CommitChanges()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The "DC=" test ignores case, so "OU=Staff,DC=example,DC=com" goes to the domain path and
    ''' "MYPC" goes to the local one. GroupType is used only on the domain path. When an exception
    ''' escapes, the GroupCreated event carries -1 and the function returns Nothing.
    ''' </summary>
    Public Function CreateGroup(ByVal GroupName As String, ByVal GroupComment As String, ByVal Location As String, ByVal GroupType As String) As Object
        Try
            Dim indx As Integer = InStr(Location.ToUpper(), "DC=")
            If indx > 0 Then
                Return CreateDomainGroup(GroupName, GroupComment, Location, GroupType)
            Else
                Return CreateLocalGroup(GroupName, GroupComment, Location)
            End If
        Catch ex As Exception
            RaiseEvent GroupCreated(-1, GroupName, Location, "Error:" & ex.Message)
        End Try
    End Function
    Public Function CreateDomainGroup(ByVal Groupname As String, ByVal DisplayName As String, ByVal Location As String, ByVal GroupType As String) As Boolean
        Try
            Dim UserPath As String = Location
            If (InStr(UserPath.ToUpper(), "LDAP://") = 0) Then
                UserPath = "LDAP://" & UserPath
            End If
            Dim Om As ActiveDs.IADsContainer = CType(GetObject(UserPath), ActiveDs.IADsContainer)
            ' The relative name is "CN=" plus the group name, and the same name becomes
            ' samAccountName below.
            Dim newgroup As ActiveDs.IADsGroup = CType(Om.Create("group", "CN=" & Groupname), ActiveDs.IADsGroup)
            Dim GT As Integer = 0
            ' Matching is by substring with no case sensitivity. "UniversalSecurity" yields &H8 Or
            ' &H80000000, and a string matching none of these leaves GT at 0.
            If InStr(GroupType.ToUpper(), "DOMAINLOCAL") > 0 Then GT = GT Or ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP
            If InStr(GroupType.ToUpper(), "GLOBAL") > 0 Then GT = GT Or ADS_GROUP_TYPE_GLOBAL_GROUP
            If InStr(GroupType.ToUpper(), "UNIVERSAL") > 0 Then GT = GT Or ADS_GROUP_TYPE_UNIVERSAL_GROUP
            If InStr(GroupType.ToUpper(), "SECURITY") > 0 Then GT = GT Or ADS_GROUP_TYPE_SECURITY_ENABLED
            With newgroup
                ' The description is set only when non-empty, because an empty string would not
                ' add a value. A Nothing DisplayName throws here and is reported through the
                ' Catch.
                If DisplayName.Length > 0 Then
                    .Description = DisplayName  'Decided to use the description field for Group description
                End If
                .Put("samAccountName", Groupname)
                .Put("groupType", GT)
                .SetInfo()
            End With
            RaiseEvent GroupData(Groupname, Location, DisplayName, GroupType)
            RaiseEvent GroupCreated(0, Groupname, Location, "Successfully created")
            Return True
        Catch ex As Exception
            RaiseEvent GroupCreated(-1, Groupname, Location, "creation failed " & ex.Message)
        End Try
    End Function
    Public Function CreateLocalGroup(ByVal Groupname As String, ByVal DisplayName As String, ByVal Location As String) As Boolean
        Try
            Dim UserPath As String = Location
            If (InStr(UserPath.ToUpper(), "WINNT://") = 0) Then
                UserPath = "WinNT://" & UserPath
            End If
            Dim Om As ActiveDs.IADsContainer = CType(GetObject(UserPath), ActiveDs.IADsContainer)
            ' The WinNT provider takes a bare group name, unlike the "CN=" form used for LDAP.
            Dim newgroup As ActiveDs.IADsGroup = CType(Om.Create("group", Groupname), ActiveDs.IADsGroup)
            With newgroup
                ' Unlike the domain path, the description is always assigned, even when empty.
                .Description = DisplayName  'Decided to use the description field for Group description
                .SetInfo()
            End With
            RaiseEvent GroupData(Groupname, Location, DisplayName, "Local")
            RaiseEvent GroupCreated(0, Groupname, Location, "Successfully created")
            Return True
        Catch ex As Exception
            RaiseEvent GroupCreated(-1, Groupname, Location, "creation failed " & ex.Message)
        End Try
    End Function
    Public Function CreateLocalUser(ByVal Username As String, ByVal DisplayName As String, ByVal Location As String, ByVal newpass As String, ByVal UAcctControl As Integer) As Boolean
        Try
            Dim Computer As ActiveDs.IADsContainer
            Dim newuser As ActiveDs.IADsUser
            Dim UserPath As String
            ' Location must already be a bindable WinNT path to a computer, because it is passed
            ' straight to GetObject with the ",computer" class hint.
            Computer = CType(GetObject(Location & ",computer"), ActiveDs.IADsContainer)
            newuser = CType(Computer.Create("user", Username), ActiveDs.IADsUser)
            ' The password is set before the first SetInfo, which creates the account. The later
            ' SetInfo calls save each further change.
            newuser.SetPassword(newpass)
            newuser.SetInfo()
            With newuser
                .FullName = DisplayName
                ' Bit 8 of UAcctControl controls disabling. For example, 13 (8+4+1) gives a
                ' disabled account whose password is expired and never expires.
                .AccountDisabled = ((UAcctControl And 8) = 8)
                .SetInfo()
            End With
            If (UAcctControl And 1) = 1 Then
                newuser.Put("PasswordExpired", 1)
                newuser.SetInfo()
            End If
            If (UAcctControl And 2) = 2 Then
                Dim newval_CC As Integer
                ' userFlags is reread after the previous SetInfo, so bits set earlier in this
                ' method are kept when this one is OR-ed in.
                newval_CC = CInt(newuser.Get("userFlags"))
                newval_CC = newval_CC Or ADS_UF_PASSWD_CANT_CHANGE
                newuser.Put("userFlags", newval_CC)
                newuser.SetInfo()
            End If
            If (UAcctControl And 4) = 4 Then
                Dim ShftFlags As Integer
                Dim OldFlags As Integer
                ' Read again here so that a cannot-change bit set just above is preserved together
                ' with the don't-expire bit.
                OldFlags = CInt(newuser.Get("userFlags"))
                ShftFlags = OldFlags Or ADS_UF_DONT_EXPIRE_PASSWD
                newuser.Put("userFlags", ShftFlags)
                newuser.SetInfo()
            End If
            UserPath = Location
            If (InStr(Location.ToUpper(), "WINNT://") = 1) Then
                UserPath = "\\" & Mid(UserPath, 9, UserPath.Length)
            End If
            RaiseEvent UserData(Username, UserPath, Username, "Local")
            RaiseEvent UserCreated(0, Username, UserPath, "User " & Username & " successfully created.")
            Return True
        Catch ex As Exception
            ' The same display path is rebuilt here, because UserPath may not have been assigned
            ' when the exception was thrown.
            Dim upath As String = Location
            If (InStr(Location.ToUpper(), "WINNT://") = 1) Then
                upath = "\\" & Mid(upath, 9, upath.Length)
            End If
            RaiseEvent UserCreated(-1, Username, upath, "Error " & Username & " " & ex.Message)
            Return False
        End Try
    End Function
    Public Function CreateDomUser(ByVal Username As String, ByVal DisplayName As String, ByVal Location As String, ByVal newpass As String, ByVal UAcctControl As Integer) As Boolean
        Try
            Dim Om As ActiveDs.IADsContainer = CType(GetObject("LDAP://" & Location), ActiveDs.IADsContainer)
            Dim newuser As ActiveDs.IADsUser = CType(Om.Create("user", "CN=" & Username), ActiveDs.IADsUser)
            newuser.Put("samAccountName", Username)

            ' The first SetInfo creates the directory object, which must exist before SetPassword
            ' can run against it.
            newuser.SetInfo()
            newuser.SetPassword(newpass)
            If DisplayName IsNot Nothing Then
                If (DisplayName.Length > 0) Then
                    newuser.FullName = DisplayName

                End If

            End If
            ' This assignment and the second SetInfo save the display name and the disabled bit
            ' together.
            newuser.AccountDisabled = ((UAcctControl And 8) = 8)
            newuser.SetInfo()
            If (UAcctControl And 1) = 1 AndAlso Not DomUsermustchangePassword(newuser.ADsPath) Then Throw New InvalidOperationException("Could not set the password to change at next logon.")
            ' SetUserCannotChangePassword has no Try. If it fails, the Catch below reports -1 even
            ' though the account was already created. If either of the other two helpers returns
            ' False, the Catch below also reports -1.
            If (UAcctControl And 2) = 2 Then SetUserCannotChangePassword(newuser.ADsPath, True)
            If (UAcctControl And 4) = 4 AndAlso Not DomUserpwdNeverExpires(newuser.ADsPath, True) Then Throw New InvalidOperationException("Could not set the password to never expire.")
            RaiseEvent UserData(Username, Location, Username, "Domain")
            RaiseEvent UserCreated(0, Username, Location, "User " & Username & " successfully created.")
            Return True
        Catch ex As Exception
            RaiseEvent UserCreated(-1, Username, Location, "Error " & Username & " " & ex.Message)
            Return False
        End Try
    End Function

End Class
