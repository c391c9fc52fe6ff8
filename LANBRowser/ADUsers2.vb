' Lists user accounts from Active Directory over LDAP and from Windows NT domains or computers
' over the WinNT provider, and reports each account to subscribers through events instead of
' return values. EnumUserAccounts picks the route. Paths containing "=" are walked by EnumUsers,
' which queues containers and calls EnumersOnly for each one. EnumersOnly reads every user's
' properties through ADSI and raises UserDetails, or UserDetailsb when the task number is
' positive. The WinNT routines raise UserInfoz, while GetADUsersSimple runs a paged LDAP search
' and passes each adspath to GetUserDetails, polling task status between users. Option Strict Off
' lets the Object returned by GetObject be assigned straight to ADSI interface variables.
Option Strict Off
Option Explicit On
Imports System.DirectoryServices
Imports System.Security.Principal

Partial Public Class ADUsers2

#Region "Declarations"
    ''' <summary>
    ''' The events carry results to subscribers; the Shared ones are raised on the class rather than
    ''' on an instance. Of these, the code here raises UserDetails, UserDetailsb and UserInfoz.
    ''' </summary>
    Public Event UserInfoz1 As UserInfoz1EventHandler
    Public Event UserDetailsb As UserDetailsbEventHandler
    Public Event UserInfozb As UserInfozbEventHandler
    Public Event UserDetailWinNTbL As UserDetailWinNTbLEventHandler
    Public Event UserDetailWinNTb As UserDetailWinNTbEventHandler
    Public Shared Event UserDetailWinNTbS_OLD As UserDetailWinNTbS_OLDEventHandler
    Public Event UserDetails As UserDetailsEventHandler
    Public Shared Event UserDetailWinNTbSD As UserDetailWinNTbSDEventHandler
    Public Event UserInfoShort As UserInfoShortEventHandler
    Public Shared Event UserDetailWinNTbS As UserDetailWinNTbSEventHandler
    Public Shared Event UserDetailWinNTbSOld As UserDetailWinNTbSOldEventHandler

    Public Event UserPropsData As UserPropsDataEventHandler
    Public Event UserInfoz As UserInfozEventHandler
    Public Event UserDetailWinNT As UserDetailWinNTEventHandler


    ''' <summary>
    ''' Bit flags of the Active Directory userAccountControl attribute, to be combined with Or and
    ''' tested with And. For example, NORMAL_ACCOUNT Or ACCOUNTDISABLE gives &amp;H202, which is
    ''' 514, the value of an ordinary disabled account.
    ''' </summary>
    Const SCRIPT = &H1
    Const ACCOUNTDISABLE = &H2
    Const HOMEDIR_REQUIRED = &H8
    Const LOCKOUT = 10   'Account currently locked out (Read-Only)
    Const PASSWD_CANTCHANGE = &H40  ' (Read-only)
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
    Const TRUSTED_TO_AUTH_FOR_DELEGATION = &H1000000  ' // constant value in hex.

#End Region


#Region "UserEnumeration"
    ''' <summary>
    ''' Walks a container tree from Userpath. Each pass takes the path at index 0 of the work list,
    ''' reports that container's users through EnumersOnly, queues its organizational-unit and
    ''' container children, then removes the path, until the list is empty. EnumersOnly always gets
    ''' 0 here, so it raises UserDetails rather than UserDetailsb.
    ''' </summary>
    Public Sub EnumUsersB(ByVal Userpath As String, ByVal TheNumber As Integer)
        Dim cursor As DirectoryEntry
        Dim Qcomp As New QComponent

        Dim Dirpath As String = Userpath
        Dim thecursor As New DirectoryEntry(Dirpath)
        Dim I As Integer = 0
        ' The list is seeded with the root's own path, and the loop ends only once every queued
        ' path has been removed again.
        Qcomp.Add(thecursor.Path)
        Do
            EnumersOnly(Qcomp.Item(I), 0)

            Dim Container As String = Qcomp.Item(I)
            ' One DirectoryEntry is re-pointed at each container by setting Path instead of
            ' opening a new one per pass, and it is disposed once after the loop.
            thecursor.Path = Container
            For Each cursor In thecursor.Children

                ' Only these two classes are descended into. Each child is disposed as soon as its
                ' class is checked, because only its path string is kept.
                If cursor.SchemaClassName.ToUpper = "ORGANIZATIONALUNIT" Or cursor.SchemaClassName.ToUpper = "CONTAINER" Then Qcomp.Add(cursor.Path)
                cursor.Dispose()
            Next

            ' A failed removal is logged rather than thrown, and the loop goes on while the list
            ' still has entries.
            Try
                Qcomp.RemovebyName(Container)

            Catch ex As Exception
                ZAddtolog("EnumUsersb: " & ex.Message)

            End Try
        Loop Until Qcomp.Count <= 0
        thecursor.Dispose()
    End Sub

    Sub EnumUserAccounts(ByVal Dirpath As String, ByVal tasknumber As Integer)
        If InStr(UCase(Dirpath), "=") > 0 Then
            EnumUsers(Dirpath)
        Else
            EnumerateAccountsDetailedB(Dirpath, tasknumber)
        End If
    End Sub


    ''' <summary>
    ''' Same tree walk as EnumUsersB, reached through EnumUserAccounts. The two class tests are
    ''' separate Ifs, but a child can match at most one, so it is queued at most once.
    ''' </summary>
    Private Sub EnumUsers(ByVal Userpath As String)
        Dim cursor As DirectoryEntry
        Dim Qcomp As New QComponent

        Dim Dirpath As String = Userpath
        Dim thecursor As New DirectoryEntry(Dirpath)
        Dim I As Integer = 0
        Qcomp.Add(thecursor.Path)
        Do
            EnumersOnly(Qcomp.Item(I), 0)

            Dim Container As String = Qcomp.Item(I)
            thecursor.Path = Container

            For Each cursor In thecursor.Children
                If UCase(cursor.SchemaClassName.ToUpper) = "ORGANIZATIONALUNIT" Then Qcomp.Add(cursor.Path)
                If UCase(cursor.SchemaClassName.ToUpper) = "CONTAINER" Then Qcomp.Add(cursor.Path)
                cursor.Dispose()


            Next

            Try
                Qcomp.RemovebyName(Container)
            Catch ex As Exception
                ZAddtolog("EnumUsers: " & ex.Message)
            End Try
        Loop Until Qcomp.Count <= 0
        thecursor.Dispose()
    End Sub

    ''' <summary>
    ''' Reports each direct child of class user in one container and does not descend; the callers
    ''' handle the recursion. Each user is bound through GetObject and read property by property.
    ''' Most reads sit in their own Try, so a missing property yields a default ("Never", "", 0 or
    ''' "N/A") instead of dropping the user.
    ''' </summary>
    Private Sub EnumersOnly(ByVal Containerpath As String, Optional ByVal TheNumber As Integer = 0)
        ' A positive TheNumber marks a tracked task: users are reported with UserDetailsb, which
        ' carries the number, and cancellation is polled. Zero or a negative number gives the
        ' untracked UserDetails event.
        Dim dorequest As Boolean = TheNumber > 0
        Dim I As Integer = 0
        Dim cursor As DirectoryEntry
        Dim Dirpath As String = Containerpath
        Dim thecursor As DirectoryEntry = New DirectoryEntry(Dirpath)
        Dim Groupsxx As String

        Dim IsPasswordRequired As Boolean = False
        Dim BadLoginCount As Integer
        Dim PwdRequired As Boolean
        Dim FullName As String
        Dim LoginScript As String
        Dim LastLogon As String
        Dim LastLoginOff As String
        Dim LastPassChange As String
        Dim HomeDir As String
        Dim Homepage As String
        Dim DateExpires As String
        Dim MaxStorage As Integer

        Try

            Dim CurrentAccount As Boolean
            Dim AcctLocked As Boolean
            Dim dispname1 As String
            Dim itName As String
            Dim oUser As ActiveDs.IADsUser
            Dim group As ActiveDs.IADs
            Dim usergroups As ActiveDs.IADsMembers
            Dim oUser2 As ActiveDs.IADsUser

            For Each cursor In thecursor.Children
                If UCase(cursor.SchemaClassName) = "USER" Then
                    Try

                        oUser = GetObject(cursor.Path)

                        Try
                            FullName = oUser.FullName
                        Catch ex As Exception
                            FullName = ""
                        End Try
                        Try
                            dispname1 = oUser.Description
                        Catch ex As Exception
                            dispname1 = ""
                        End Try

                        ' Drops the first three characters of the relative name, so "CN=Guest"
                        ' becomes "Guest". Mid with a length past the end simply returns the rest
                        ' of the string.
                        itName = Mid(cursor.Name, 4, cursor.Name.Length)

                        ' These reads, like PasswordRequired and BadLoginCount, have no Try of
                        ' their own. If one throws, the per-user Catch shows a message box and
                        ' that user gets no event.
                        CurrentAccount = Not oUser.AccountDisabled
                        AcctLocked = oUser.IsAccountLocked
                        Try
                            LastLogon = oUser.LastLogin.ToString
                        Catch ex As Exception
                            LastLogon = "Never"
                        End Try
                        Try
                            LastLoginOff = oUser.LastLogoff.ToString
                        Catch ex As Exception
                            LastLoginOff = "Never"
                        End Try
                        Try
                            LastPassChange = oUser.PasswordLastChanged.ToString
                        Catch ex As Exception
                            LastPassChange = "Never"
                        End Try
                        ' PasswordRequired is turned into text and back, so "True" or "False"
                        ' becomes the Boolean.
                        PwdRequired = CBool(oUser.PasswordRequired.ToString)
                        BadLoginCount = oUser.BadLoginCount
                        Try
                            DateExpires = oUser.PasswordExpirationDate.ToString
                        Catch ex As Exception
                            DateExpires = "Never"
                        End Try
                        Try
                            LoginScript = oUser.LoginScript
                        Catch ex As Exception
                            LoginScript = ""
                        End Try
                        Try
                            HomeDir = oUser.HomeDirectory
                        Catch ex As Exception
                            HomeDir = ""
                        End Try
                        Try
                            MaxStorage = oUser.MaxStorage
                        Catch ex As Exception
                            MaxStorage = 0
                        End Try
                        Try
                            Homepage = oUser.HomePage
                        Catch ex As Exception
                            Homepage = "N/A"
                        End Try
                        ' Group names are joined with commas, with the comma only between names. If
                        ' reading the groups fails, the text gathered so far is kept.
                        Groupsxx = ""
                        Try

                            ' The user is bound a second time from its ADsPath to read Groups.
                            ' Each group's Name, which for LDAP is a relative name such as
                            ' "CN=Users", is appended to the list.
                            oUser2 = GetObject(oUser.ADsPath)
                            usergroups = oUser2.Groups

                            For Each group In usergroups
                                If Groupsxx.Length > 0 Then Groupsxx = Groupsxx & ","
                                Groupsxx = Groupsxx & group.Name
                            Next
                        Catch ex As Exception

                        End Try

                        I = I + 1
                        AddTaskinfo(TheNumber, "Processed:" & I.ToString)
                        If dorequest Then
                            RaiseEvent UserDetailsb(oUser.Name, itName, FullName, dispname1, oUser.ADsPath, CurrentAccount, AcctLocked, LastLogon, LastLoginOff, LastPassChange, PwdRequired, BadLoginCount, DateExpires.ToString, LoginScript, HomeDir, MaxStorage.ToString, Homepage, Groupsxx, TheNumber)

                            ' Status is polled only when every bit of TaskAndValue is also set in
                            ' I. With a mask such as 7, that happens at users 7, 15, 23 and so on,
                            ' once every eight users.
                            If (I And TaskAndValue) = TaskAndValue Then
                                If GetTaskStatus(TheNumber) = TaskStatuses.terminating Then
                                    ZAddtolog("Task " & GetTaskTitle(TheNumber) & " terminating")
                                    ' Exit Sub still runs the Finally, which disposes the
                                    ' container entry. The current child is disposed here because
                                    ' the loop's own Dispose call is skipped.
                                    cursor.Dispose()
                                    Exit Sub
                                End If
                            End If
                        Else
                            RaiseEvent UserDetails(oUser.Name, itName, FullName, dispname1, oUser.ADsPath, CurrentAccount, AcctLocked, LastLogon, LastLoginOff, LastPassChange, PwdRequired, BadLoginCount, DateExpires.ToString, LoginScript, HomeDir, MaxStorage.ToString, Homepage, Groupsxx)
                        End If
                    Catch ex As Exception
                        ' A failure while reading one user shows a message box, and the loop moves
                        ' on to the next child.
                        MsgBox(ex.Message)
                    End Try

                End If
                cursor.Dispose()
            Next

        Catch ex As Exception
            ' An error outside the per-user block, such as failing to list the container's
            ' children, ends the whole container with a single message box.
            MsgBox("Error During EnumOnl:" & ex.Message)
        Finally
            thecursor.Dispose()
        End Try
    End Sub

    Sub EnumerateAccountsNTDSimple(ByVal TheDevOrDomain As String, ByVal tasknumber As Integer)
        Dim ua As Integer
        Dim Pwd As String
        Dim FullName As String
        Dim User As ActiveDs.IADsUser

        Dim Users As ActiveDs.IADsContainer


        Dim AccountDisabled As String
        Dim enumterm As String = TheDevOrDomain
        If InStr(TheDevOrDomain, "\\") = 1 Then
            enumterm = Mid(TheDevOrDomain, 3, Len(TheDevOrDomain))
        Else
            enumterm = TheDevOrDomain
        End If
        Dim Acctentry As String = "WinNT://" & enumterm & ",domain"
        Users = GetObject(Acctentry)
        ' The filter limits enumeration to user objects, and the Class test below checks the same
        ' thing again.
        Users.Filter = New Object() {"user"}
        Dim Description As String
        Dim usclass As String
        Dim name As String
        For Each User In Users
            usclass = User.Class
            If UCase(User.Class) = "USER" Then
                Dim ziarray(45) As String
                'nt fields returned
                name = User.Name
                ' As passed to UserInfoz, the second argument carries the domain string exactly as
                ' given and the fourth carries the account's FullName through Pwd. The fifth is
                ' "YES" or "NO", or "False" when the disabled flag cannot be read.
                FullName = TheDevOrDomain


                Try
                    Description = CStr(User.Description)
                Catch ex As Exception
                    Description = ""
                End Try
                Try
                    Pwd = CStr(User.FullName)
                Catch ex As Exception
                    Pwd = ""
                End Try
                Try
                    If User.AccountDisabled = True Then
                        AccountDisabled = "YES"
                    Else
                        AccountDisabled = "NO"
                    End If

                Catch ex As Exception
                    AccountDisabled = CStr(False)
                End Try
                RaiseEvent UserInfoz(name, FullName, Description, Pwd, AccountDisabled, tasknumber)
            End If
        Next
    End Sub

    Sub EnumerateAccountsSimple(ByVal TheDevOrDomain As String, ByVal tasknumber As Integer)
        Dim ua As Integer
        Dim Pwd As String
        Dim FullName As String
        Dim User As ActiveDs.IADsUser

        Dim Users As ActiveDs.IADsContainer


        Dim AccountDisabled As String
        Dim enumterm As String = TheDevOrDomain
        If InStr(TheDevOrDomain, "\\") = 1 Then
            enumterm = Mid(TheDevOrDomain, 3, Len(TheDevOrDomain))
        Else
            enumterm = TheDevOrDomain
        End If
        Dim Acctentry As String = "WinNT://" & enumterm & ",computer"
        Users = GetObject(Acctentry)
        Users.Filter = New Object() {"user"}
        Dim Description As String
        Dim usclass As String
        Dim name As String
        For Each User In Users
            usclass = User.Class
            If UCase(User.Class) = "USER" Then
                Dim ziarray(45) As String
                'nt fields returned
                name = User.Name
                FullName = TheDevOrDomain


                Try
                    Description = CStr(User.Description)
                Catch ex As Exception
                    Description = ""
                End Try
                Try
                    Pwd = CStr(User.FullName)
                Catch ex As Exception
                    Pwd = ""
                End Try
                Try
                    If User.AccountDisabled = True Then
                        AccountDisabled = "YES"
                    Else
                        AccountDisabled = "NO"
                    End If

                Catch ex As Exception
                    AccountDisabled = CStr(False)
                End Try
                RaiseEvent UserInfoz(name, FullName, Description, Pwd, AccountDisabled, tasknumber)
            End If
        Next
    End Sub


#End Region

#Region "UserDetailEnumeration"



    Public Sub GetADUsersSimple(ByVal TheDevOrDomain As String, ByVal thenumber As Integer)
        Try
            Dim I As Integer = 0
            Dim domainagain As String = TheDevOrDomain
            Using entry As New DirectoryEntry("LDAP://" & TheDevOrDomain)
            Using searcher As New DirectorySearcher(entry)
            ' A nonzero PageSize makes FindAll page through results, so domains with more users
            ' than the server's size limit are listed whole.
            searcher.PageSize = 1000
            ' objectCategory=person leaves out computer accounts, whose objectClass also includes
            ' user.
            searcher.Filter = "(&(objectClass=user)(objectCategory=person))"
            Using results As SearchResultCollection = searcher.FindAll
            For Each res As SearchResult In results
                Dim props As ResultPropertyCollection = res.Properties
                Dim col As String = "adspath"
                Dim aa As String = ""
                Dim value As Object
                Dim bb As String
                Try
                    For Each value In props("ObjectType")
                        bb = bb & value
                    Next
                Catch ex As Exception

                End Try

                ' adspath holds a single value, so this loop normally yields one string, which
                ' becomes the path handed to GetUserDetails.
                For Each value In props(col)
                    aa = (aa & value)
                Next

                GetUserDetails(aa, TheDevOrDomain, thenumber)
                ' Cancellation is checked after every user, not in batches as in EnumersOnly. Exit
                ' For leaves through the Using blocks, which still dispose the results, the
                ' searcher and the entry.
                If GetTaskStatus(thenumber) = TaskStatuses.terminating Then
                    ZAddtolog("Task " & GetTaskTitle(thenumber) & " terminated")
                    Exit For
                End If
            Next
            End Using
            End Using
            End Using

        Catch ex As Exception
            RaiseEvent UserInfoz(ex.Message, "ERROR-" & TheDevOrDomain, "ERROR", "ERROR", "NO", thenumber)
            ZAddtolog("Error EnumerateAccoutnsDetailed: " & ex.Message)
        End Try

    End Sub



#End Region


End Class
