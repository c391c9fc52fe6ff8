' Enumerates user accounts and reports each one to listeners through events. It reads Active
' Directory through LDAP paths, and local or domain account databases through WinNT paths. For
' LDAP container paths, a work list of container paths is processed from its first entry: the user
' children of that container are read through ADSI and reported, its organizational units and
' containers are appended to the list, and the processed path is removed. Long runs report
' progress and poll the task status in GLobals with the task number passed down from the public
' entry points, stopping when the task is marked terminating. Errors are logged, raised as events
' or shown in message boxes instead of being thrown to the caller.
Imports System.DirectoryServices

Partial Public Class ADUsers

    ''' <summary>
    ''' Handlers subscribe to these events per instance. In the methods below, EnumersOnly raises
    ''' UserDetailsb or UserDetails, and the other enumerations raise UserInfoz.
    ''' </summary>
    Public Event UserInfozb As UserInfozbEventHandler
    Public Event UserDetailsb As UserDetailsbEventHandler
    Public Event UserDetailWinNT As UserDetailWinNTEventHandler
    Public Event UserDetailWinNTbL As UserDetailWinNTbLEventHandler
    Public Event UserDetails As UserDetailsEventHandler
    Public Event UserDetailWinNTb As UserDetailWinNTbEventHandler

    ''' <summary>
    ''' Shared events belong to the class rather than an object, so a handler attached to them
    ''' receives raises from every instance together.
    ''' </summary>
    Public Shared Event UserDetailWinNTbS_OLD As UserDetailWinNTbS_OLDEventHandler
    Public Event UserInfoShort As UserInfoShortEventHandler
    Public Shared Event UserDetailWinNTbSD As UserDetailWinNTbSDEventHandler
    Public Event UserInfoz1 As UserInfoz1EventHandler

    Public Shared Event UserDetailWinNTbS As UserDetailWinNTbSEventHandler
    Public Event UserInfoz As UserInfozEventHandler

    Public Shared Event UserDetailWinNTbSOld As UserDetailWinNTbSOldEventHandler

    ''' <summary>
    ''' These are bit values of the userAccountControl attribute. A flag is set when (value And
    ''' flag) = flag. For example, 514 is NORMAL_ACCOUNT (512) plus ACCOUNTDISABLE (2).
    ''' </summary>
    Const SCRIPT = &H1
    Const ACCOUNTDISABLE = &H2
    Const HOMEDIR_REQUIRED = &H8
    Const PASSWD_NOTREQD = &H20
    Const PASSWD_CANTCHANGE = &H40
    Const ENCRYPTED_TEXT_PWD_ALLOWED = &H80
    Const TEMP_DUPE_ACCOUNT = &H100
    Const NORMAL_ACCOUNT = &H200
    Const INTERDOMAIN_TRUST_ACCOUNT = &H800
    Const WORKSTATION_TRUST_ACCOUNT = &H1000
    Const SERVER_TRUST_ACCOUNT = &H2000
    Const DONT_EXPIRE_PASSWORD = &H10000
    Const MNS_LOGON_ACCONT = &H20000
    Const SMARTCARD_REQUIRED = &H40000
    Const TRUSTED_FOR_DELEGATION = &H80000
    Const NOT_DELEGATED = &H100000
    Const USE_DES_KEY_ONLY = &H200000
    Const DONT_REQ_PREAUTH = &H400000
    Const PASSWORD_EXPIRED = &H800000
    Const TRUSTED_TO_AUTH_FOR_DELEGATION = &H1000000

    Private Shared MaxAge As Long
    Private Shared CachedPrimaryGroups() As CachedRids

    ''' <summary>
    ''' Walks Userpath and every organizational unit or container beneath it, reporting the users of
    ''' each through EnumersOnly. Count stays 0, so each pass handles the first entry of gList,
    ''' queues its child containers at the end and then removes the processed path by name. The loop
    ''' ends once the list is empty.
    ''' </summary>
    Public Sub EnumUsersB(ByVal Userpath As String, ByVal theNumber As Integer)
        Dim GUser As DirectoryEntry
        Dim X As String = Userpath
        Dim GdirEntry = New DirectoryEntry(X)
        Dim Count As Integer = 0
        Dim procOU As String
        Dim gList As New QComponent
        gList.Add(GdirEntry.Path)
        Do

            ' Users are reported before this container's children are queued, so a container's own
            ' users come out before those of its sub-containers.
            EnumersOnly(gList(Count), theNumber)
            procOU = gList(Count)
            ' Changing Path on the one reused DirectoryEntry rebinds it to the current container
            ' before Children is read.
            GdirEntry.Path = procOU

            For Each GUser In GdirEntry.Children
                If (GUser.SchemaClassName.ToUpper = "ORGANIZATIONALUNIT") Or (GUser.SchemaClassName.ToUpper = "CONTAINER") Then
                    gList.Add(GUser.Path)

                End If
            Next
            Try
                ' Removal looks up the processed path by name. A failure here is only logged, and
                ' the walk goes on.
                gList.RemovebyName(procOU)
            Catch Ex As Exception
                GLobals.ZAddtolog("EnumUsersb: " & Ex.Message)
            End Try

        Loop Until gList.Count <= 0

    End Sub

    Public Sub EnumUserAccounts(ByVal Dirpath As String, ByVal tasknumber As Integer)

        If InStr(UCase(Dirpath), "=") > 0 Then
            EnumUsers(Dirpath, tasknumber)

        Else
            EnumerateAccountsDetailedB(Dirpath, tasknumber)
        End If

    End Sub

    ''' <summary>
    ''' Performs the same container walk as EnumUsersB, but tests the two child classes in separate
    ''' checks. A child matching neither class is not queued.
    ''' </summary>
    Private Sub EnumUsers(ByVal Userpath As String, ByVal theNumber As Integer)
        Dim GUser As DirectoryEntry
        Dim X As String = Userpath
        Dim GdirEntry = New DirectoryEntry(X)
        Dim Count As Integer = 0
        Dim procOU As String
        Dim gList As New QComponent
        gList.Add(GdirEntry.Path)
        Do

            EnumersOnly(gList(Count), theNumber)
            procOU = gList(Count)
            GdirEntry.Path = procOU

            For Each GUser In GdirEntry.Children
                If UCase(GUser.SchemaClassName.ToUpper) = "ORGANIZATIONALUNIT" Then
                    gList.Add(GUser.Path)

                End If

                If UCase(GUser.SchemaClassName.ToUpper) = "CONTAINER" Then
                    gList.Add(GUser.Path)

                End If


            Next
            Try
                gList.RemovebyName(procOU)
            Catch Ex As Exception
                GLobals.ZAddtolog("EnumUsers: " & Ex.Message)
            End Try

        Loop Until gList.Count <= 0

    End Sub

    ''' <summary>
    ''' Reports each direct child of Containerpath whose schema class is user. Sub-containers are
    ''' not entered here, because the callers queue them. Each user is bound again with GetObject so
    ''' that IADsUser properties can be read. When an optional property throws, it falls back to a
    ''' default: "" for text, "Never" for dates, 0 for MaxStorage and "N/A" for the home page.
    ''' </summary>
    Private Sub EnumersOnly(ByVal Containerpath As String, Optional ByVal theNumber As Integer = 0)
        ' theNumber defaults to 0. Any positive task number selects UserDetailsb and turns on the
        ' progress and cancellation checks; otherwise UserDetails is raised.
        Dim bb As Boolean = theNumber > 0
        Dim counter As Integer = 0
        Dim MemberList As String
        Dim Domain As String
        Dim X As String = Containerpath
        Dim userentry As DirectoryEntry
        Dim Container As New System.DirectoryServices.DirectoryEntry(X)
        Dim objusers As DirectorySearcher
        Dim L As String
        Dim LName As String
        Dim Description As String
        Dim AccountD As Boolean
        Dim accountlocked As Boolean
        Dim lastLogin As String
        Dim lastlogoff As String
        Dim LastPassword As String
        Dim PasswordRequired As Boolean
        Dim PasswordExpires As String
        Dim BadPw As Integer
        Dim loginscript As String
        Dim hdir As String
        Dim maxstorage As Integer
        Dim hpage As String
        Dim thedate As Date
        Dim upName As String
        Dim theuser As ActiveDs.IADsUser
        Dim groupUser As ActiveDs.IADsUser
        Dim zGroups As ActiveDs.IADsMembers
        Dim Zgroup As ActiveDs.IADs
        Try
            For Each userentry In Container.Children
                If UCase(userentry.SchemaClassName) = "USER" Then
                    Try
                        theuser = GetObject(userentry.Path)

                        Try
                            LName = theuser.FullName
                        Catch ex As Exception
                            LName = ""

                        End Try


                        Try
                            Description = theuser.Description
                        Catch ex As Exception
                            Description = ""
                        End Try
                        ' Mid is 1-based, so this drops the first three characters of the relative
                        ' name; for example, "CN=Jane Doe" becomes "Jane Doe". The length argument
                        ' only needs to reach past the end of the string.
                        upName = Mid(userentry.Name, 4, userentry.Name.Length)

                        ' AccountD holds the inverse of AccountDisabled, so True means the account
                        ' is enabled.
                        AccountD = Not theuser.AccountDisabled

                        ' IsAccountLocked, PasswordRequired and BadLoginCount are read outside
                        ' their own Try blocks. If any of them throws, this user is skipped and a
                        ' message box is shown from the catch below.
                        accountlocked = theuser.IsAccountLocked

                        Try
                            ' A date property whose read throws is reported as "Never" instead of
                            ' stopping the user.
                            thedate = theuser.LastLogin
                            lastLogin = thedate.ToString
                        Catch ex As Exception
                            lastLogin = "Never"
                        End Try
                        Try
                            thedate = theuser.LastLogoff
                            lastlogoff = thedate.ToString
                        Catch ex As Exception
                            lastlogoff = "Never"
                        End Try

                        Try
                            thedate = theuser.PasswordLastChanged
                            LastPassword = thedate.ToString
                        Catch ex As Exception
                            LastPassword = "Never"
                        End Try
                        ' The Boolean is converted to a String and implicitly back to a Boolean,
                        ' so the value is unchanged.
                        PasswordRequired = theuser.PasswordRequired.ToString

                        BadPw = theuser.BadLoginCount

                        Try
                            thedate = theuser.PasswordExpirationDate
                            PasswordExpires = thedate.ToString
                        Catch ex As Exception
                            PasswordExpires = "Never"
                        End Try

                        Try
                            loginscript = theuser.LoginScript
                        Catch ex As Exception
                            loginscript = ""
                        End Try

                        Try
                            hdir = theuser.HomeDirectory
                        Catch ex As Exception
                            hdir = ""
                        End Try

                        Try
                            maxstorage = theuser.MaxStorage
                        Catch ex As Exception
                            maxstorage = 0
                        End Try

                        Try
                            hpage = theuser.HomePage
                        Catch ex As Exception
                            hpage = "N/A"
                        End Try
                        ' Group names are joined with commas, with the comma only between names. The
                        ' list stays empty if the group lookup fails.
                        MemberList = ""
                        Try
                            ' Rebinding from ADsPath provides the IADsUser whose Groups collection
                            ' lists the groups the user belongs to. If this lookup throws,
                            ' MemberList keeps whatever names were joined before the failure.
                            groupUser = GetObject(theuser.ADsPath)
                            zGroups = groupUser.Groups()
                            For Each Zgroup In zGroups
                                If MemberList.Length > 0 Then MemberList = MemberList & ","
                                MemberList = MemberList & Zgroup.Name
                            Next Zgroup
                        Catch ex As Exception

                        End Try
                        ' counter counts only the users reported from this container, since every
                        ' call starts it at zero.
                        counter += 1
                        GLobals.AddTaskinfo(theNumber, "Processed:" & counter.ToString)
                        If bb Then
                            RaiseEvent UserDetailsb(theuser.Name, upName, LName, Description, theuser.ADsPath, AccountD, accountlocked, lastLogin, lastlogoff, LastPassword, PasswordRequired, BadPw, PasswordExpires.ToString, loginscript, hdir, maxstorage.ToString, hpage, MemberList, theNumber)
                            ' If TaskAndValue is a mask such as 15 (binary 1111), this check
                            ' passes when the low bits of counter are all set, at 15, 31, 47 and
                            ' so on. The task status is therefore polled once per 16 users rather
                            ' than for each one.
                            If (counter And GLobals.TaskAndValue) = GLobals.TaskAndValue Then


                                If GLobals.GetTaskStatus(theNumber) = GLobals.TaskStatuses.terminating Then
                                    GLobals.ZAddtolog("Task " & GLobals.GetTaskTitle(theNumber) & " terminating")
                                    ' Exit Sub ends only this container. The calling walk
                                    ' continues with the next queued path.
                                    Exit Sub
                                End If
                            End If
                        Else
                            RaiseEvent UserDetails(theuser.Name, upName, LName, Description, theuser.ADsPath, AccountD, accountlocked, lastLogin, lastlogoff, LastPassword, PasswordRequired, BadPw, PasswordExpires.ToString, loginscript, hdir, maxstorage.ToString, hpage, MemberList)
                        End If

                    Catch ex As Exception
                        ' An error for one user is shown in a message box, and the loop moves on
                        ' to the next child.
                        MsgBox(ex.Message)

                    End Try



                End If

            Next

        Catch ex As Exception
            MsgBox("Error During EnumOnl:" & ex.Message)
        End Try
    End Sub


    Public Sub GetADUsersSimple(ByVal TheDevOrDomain As String, ByVal thenumber As Integer)
        Try
            Dim tcount As Integer = 0
            Dim Domain As String = TheDevOrDomain
            Dim Rusers As DirectoryEntry
            Dim Surusers As DirectorySearcher
            Dim SearchResult As SearchResult
            Dim ResultPropValueColl As System.DirectoryServices.ResultPropertyValueCollection
            Dim ResultPropValue As Object
            Dim [cStr] As String
            Dim ResultPropColl As System.DirectoryServices.ResultPropertyCollection
            Dim Xprop As String
            Dim zcount As Integer

            Dim outp As String
            Dim ObjTypes As String
            Rusers = New DirectoryEntry("LDAP://" & TheDevOrDomain)
            Surusers = New System.DirectoryServices.DirectorySearcher(Rusers)
            ' A nonzero PageSize makes FindAll page through results, so domains with more users
            ' than the server's size limit are listed whole.
            Surusers.PageSize = 1000
            Dim theComputer As DirectoryEntry



            ' objectCategory=person excludes computer accounts, which also carry objectClass user.
            Surusers.Filter = "(&(objectClass=user)(objectCategory=person))"
            Try
            ' Using disposes the result collection, which holds unmanaged search handles. The
            ' Finally disposes the searcher even if FindAll throws.
            Using Results As SearchResultCollection = Surusers.FindAll
            For Each SearchResult In Results
                ResultPropColl = SearchResult.Properties
                [cStr] = "adspath"
                Xprop = ""
                Try
                    outp = "ObjectType"

                    For Each ResultPropValue In ResultPropColl(outp)
                        ObjTypes = ObjTypes & ResultPropValue 'help debug 
                    Next ResultPropValue

                Catch ex As Exception

                End Try


                ' adspath holds one value, so Xprop ends up as the user's full LDAP path, which
                ' GetUserDetails then receives.
                For Each ResultPropValue In ResultPropColl([cStr])
                    Xprop = Xprop & ResultPropValue

                Next ResultPropValue


                GetUserDetails(Xprop, TheDevOrDomain, thenumber)


                If GLobals.GetTaskStatus(thenumber) = GLobals.TaskStatuses.terminating Then
                    GLobals.ZAddtolog("Task " & GLobals.GetTaskTitle(thenumber) & " terminated")
                    Exit For
                End If
            Next SearchResult
            End Using
            Finally
                Surusers.Dispose()
            End Try


        Catch ex As Exception
            Dim csstr As String
            RaiseEvent UserInfoz(ex.Message, "ERROR-" & TheDevOrDomain, "ERROR", "ERROR", "NO", thenumber)
            GLobals.ZAddtolog("Error EnumerateAccoutnsDetailed: " & ex.Message)
        End Try


    End Sub

    Public Sub EnumerateAccountsSimple(ByVal TheDevOrDomain As String, ByVal tasknumber As Integer)
        Dim theName As String
        Dim TheDomain As String
        Dim theFullName As String
        Dim theuser As ActiveDs.IADs
        Dim objcont As ActiveDs.IADsContainer
        Dim st As String
        Dim V As Integer
        Dim outcome As String
        Dim sPath As String = TheDevOrDomain

        ' InStr returning 1 means the string starts with "\\". Mid from position 3 then keeps
        ' everything after those two characters.
        If InStr(TheDevOrDomain, "\\") = 1 Then
            sPath = Mid(TheDevOrDomain, 3, Len(TheDevOrDomain))
        Else
            sPath = TheDevOrDomain
        End If

        st = "WinNT://" & sPath & ",computer"
        objcont = GetObject(st)
        ' The container filter limits enumeration to user objects, and the class test below
        ' repeats that check.
        objcont.Filter = New Object() {"user"}
        For Each theuser In objcont
            st = theuser.Class
            If UCase(theuser.Class) = "USER" Then
                Dim InfoStng(45) As String
                theName = theuser.Name
                TheDomain = TheDevOrDomain
                ' Description and FullName are read late-bound through Object, because IADs does
                ' not expose them. A failed read yields an empty string.
                Try
                    'description 0
                    st = CType(theuser, Object).Description
                Catch ex As Exception
                    st = ""
                End Try
                Try
                    'fulllname 5
                    theFullName = CType(theuser, Object).FullName
                Catch ex As Exception
                    theFullName = ""
                End Try
                Try
                    'accountdisabled
                    If CType(theuser, Object).AccountDisabled = True Then
                        outcome = "YES"
                    Else
                        outcome = "NO"
                    End If
                Catch ex As Exception
                    ' Assigning False to a String stores "False", so listeners can receive "YES",
                    ' "NO" or "False".
                    outcome = False
                End Try
                RaiseEvent UserInfoz(theName, TheDomain, st, theFullName, outcome, tasknumber)

            End If
        Next theuser

    End Sub

    Public Sub EnumerateAccountsNTDSimple(ByVal TheDevOrDomain As String, ByVal tasknumber As Integer)
        Dim theName As String
        Dim TheDomain As String
        Dim theFullName As String
        Dim theuser As ActiveDs.IADs
        Dim objcont As ActiveDs.IADsContainer
        Dim st As String
        Dim V As Integer
        Dim outcome As String
        Dim sPath As String = TheDevOrDomain

        If InStr(TheDevOrDomain, "\\") = 1 Then
            sPath = Mid(TheDevOrDomain, 3, Len(TheDevOrDomain))
        Else
            sPath = TheDevOrDomain
        End If

        st = "WinNT://" & sPath & ",domain"
        objcont = GetObject(st)
        objcont.Filter = New Object() {"user"}
        For Each theuser In objcont
            st = theuser.Class
            If UCase(theuser.Class) = "USER" Then
                Dim InfoStng(45) As String
                theName = theuser.Name
                TheDomain = TheDevOrDomain
                Try
                    'description 0
                    st = CType(theuser, Object).Description
                Catch ex As Exception
                    st = ""
                End Try
                Try
                    'fulllname 5
                    theFullName = CType(theuser, Object).FullName
                Catch ex As Exception
                    theFullName = ""
                End Try
                Try
                    'accountdisabled
                    If CType(theuser, Object).AccountDisabled = True Then
                        outcome = "YES"
                    Else
                        outcome = "NO"
                    End If
                Catch ex As Exception
                    ' As in the computer variant, this stores the string "False" when the disabled
                    ' flag cannot be read.
                    outcome = False
                End Try
                RaiseEvent UserInfoz(theName, TheDomain, st, theFullName, outcome, tasknumber)

            End If
        Next theuser

    End Sub

End Class
