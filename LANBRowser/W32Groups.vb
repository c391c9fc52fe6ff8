' Enumerates groups either from Active Directory over LDAP or from a machine or domain through the
' WinNT provider, and reports each one through the Groupinfo event tagged with the caller's task
' number. GetGroups picks the route from the path; GetADGroups walks containers recursively and
' hands each group to GetGroupDetails, which builds the type label and calls getmembers for the
' member list. getmembers combines the explicit member attribute with users found by
' primaryGroupID, using GetRid to read the group's primaryGroupToken through an ADO query.
' Termination is polled through GLobals task status, and errors go to the GLobals log rather than
' to the caller.
Imports System.Management
Imports System.DirectoryServices
Imports ActiveDs
Public Class W32Groups
    ''' <summary>
    ''' Callers fill the fourth and fifth arguments differently: GetGroupDetails and GetADGroupsO2
    ''' send the type label then the member list, GetADGroupso sends a nested member list then the
    ''' parent group's type, and GetW32Groups sends the member list then LOCAL or GLOBAL.
    ''' </summary>
    Public Event Groupinfo(ByVal Groupname As String, ByVal GroupPath As String, ByVal Groupdesc As String, ByVal Groupmembers As String, ByVal GroupType As String, ByVal TaskNumber As Integer)
    Private Group_Error As Integer

    ''' <summary>
    ''' groupType bit flags: a group's scope is carried by one of the first three bits, and the
    ''' security flag is independent of it.
    ''' </summary>
    Private Const ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP As Integer = &H4
    Private Const ADS_GROUP_TYPE_GLOBAL_GROUP As Integer = &H2
    Private Const ADS_GROUP_TYPE_UNIVERSAL_GROUP As Integer = &H8
    ''' <summary>
    ''' As an Integer this literal is the sign bit, -2147483648, so every security-enabled groupType
    ''' value is negative.
    ''' </summary>
    Private Const ADS_GROUP_TYPE_SECURITY_ENABLED As Integer = &H80000000


    'If no '\\' then AD Path
    Public Function GetGroups(ByVal ThePath As String, ByVal tasknumber As Integer) As Integer
        ' InStr returns 0 when \\ is absent, so a bare distinguished name such as
        ' OU=Sales,DC=example,DC=com goes to LDAP, while \\PC1 goes to the WinNT route.
        If InStr(ThePath, "\\") = 0 Then
            Return GetADGroups(ThePath, tasknumber)
        Else
            Return GetW32Groups(ThePath, tasknumber)
        End If
    End Function

    Public Function GetADGroups(ByVal ThePath As String, ByVal TaskNumber As Integer) As Integer
        Dim cont As DirectoryEntry = Nothing

        Dim mstr_path As String
        Dim W32path As String

        Dim domainpos As Integer
        Dim childobjcount As Integer
        Dim tmpstr As String
        Try
            mstr_path = ThePath

            If InStr(mstr_path.ToUpper, "LDAP://") = 0 Then
                mstr_path = "LDAP://" & ThePath
            End If

            W32path = ThePath

            ' W32path keeps the domain part from the first DC= onward, e.g.
            ' OU=Sales,DC=example,DC=com gives DC=example,DC=com; without DC= the whole path is
            ' kept, and it is passed down to GetGroupDetails as the domain.
            domainpos = InStr(ThePath, "DC=")
            If domainpos > 0 Then
                W32path = Mid(ThePath, domainpos, ThePath.Length)
            End If

            cont = New DirectoryEntry(mstr_path)

            childobjcount = 0

            ' Termination is checked once here, before enumeration starts. Inside the loop it is
            ' checked on the throttled progress step below and after each container's subtree.
            If GLobals.GetTaskStatus(TaskNumber) = GLobals.TaskStatuses.terminating Then Exit Function

            For Each grp3 As DirectoryEntry In cont.Children
                Using grp3


                ' Lets the message loop run between children so the window stays responsive during
                ' a long walk on the calling thread.
                Application.DoEvents()
                childobjcount = childobjcount + 1

                ' Organizational units, plain containers and the builtin domain are descended into
                ' recursively with the same task number; groups are reported; other classes such
                ' as users fall through and are skipped.
                Select Case grp3.SchemaClassName.ToUpper
                Case "ORGANIZATIONALUNIT", "CONTAINER", "BUILTINDOMAIN"
                    GetADGroups(grp3.Path, TaskNumber)
                    If GLobals.GetTaskStatus(TaskNumber) = GLobals.TaskStatuses.terminating Then Exit For
                    Continue For
                Case "GROUP"
                    ' Progress is posted only when the running child count has both low bits set,
                    ' i.e. on the 3rd, 7th, 11th child and so on; the count includes non-group
                    ' children, and each recursive call starts its own count at zero.
                    If (childobjcount And 3) = 3 Then
                        ' Drops the first three characters, the CN= prefix of a relative name, so
                        ' CN=Admins becomes Admins.
                        tmpstr = Mid(grp3.Name, 4, grp3.Name.Length)
                        GLobals.AddTaskinfo(TaskNumber, "Processing:" & tmpstr)
                        If GLobals.GetTaskStatus(TaskNumber) = GLobals.TaskStatuses.terminating Then
                            GLobals.ZAddtolog("Task " & GLobals.GetTaskTitle(TaskNumber) & " terminated")
                            ' Stops the walk here. Callers above stop when this subtree returns.
                            Exit For
                        End If
                    End If

                    ' Each group is bound again from its own path, so the path reported for it is
                    ' the group's full LDAP path rather than the container's.
                    GetGroupDetails(grp3.Path, W32path, TaskNumber)

                End Select
                End Using
            Next

        Catch ex As Exception
            ' A failure ends only this level of the walk; an enclosing recursive call catches
            ' nothing from it and carries on with its next child.
            GLobals.ZAddtolog("GetAdGroups Error : " & ex.Message)
        Finally
            If cont IsNot Nothing Then cont.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Binds one group, builds its name, path, description, a scope-and-kind label and its member
    ''' list, and raises Groupinfo once; any failure is logged and no event is raised for that
    ''' group.
    ''' </summary>
    Private Sub GetGroupDetails(ByVal thepath As String, ByVal thedomain As String, ByVal thenumber As Integer)

        Dim tmpstr2 As String
        Try

            Dim mstr_path As String = thepath
            If InStr(mstr_path.ToUpper, "LDAP://") = 0 Then
                mstr_path = "LDAP://" & mstr_path
            End If
            Dim grp4 As DirectoryEntry
            grp4 = New DirectoryEntry(mstr_path)
            Dim GroupDetails(4) As String
            GroupDetails(0) = grp4.Name

            If InStr(GroupDetails(0).ToUpper, "CN=") = 1 Then
                GroupDetails(0) = Mid(GroupDetails(0), 4, GroupDetails(0).Length)
            End If

            GroupDetails(1) = thepath
            GroupDetails(2) = CStr(grp4.Properties("description").Value)
            ' A missing groupType converts to 0, which falls through to Universal,Distribution
            ' below.
            Dim grouptype As Integer = CInt(grp4.Properties("grouptype").Value)

            tmpstr2 = String.Empty

            ' Scope bits are tested in the order domain local, then global, and anything else is
            ' called Universal; for example &H80000002 gives Global,Security and 8 gives
            ' Universal,Distribution.
            If (grouptype And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) <> 0 Then
                tmpstr2 = "DomainLocal,"
            ElseIf (grouptype And ADS_GROUP_TYPE_GLOBAL_GROUP) <> 0 Then
                tmpstr2 = "Global,"
            Else
                tmpstr2 = "Universal,"
            End If

            If (grouptype And ADS_GROUP_TYPE_SECURITY_ENABLED) = ADS_GROUP_TYPE_SECURITY_ENABLED Then
                tmpstr2 = tmpstr2 & "Security"
            Else
                tmpstr2 = tmpstr2 & "Distribution"
            End If
            GroupDetails(3) = tmpstr2
            ' The stripped name is used in getmembers' log messages and passed on to GetRid.
            GroupDetails(4) = getmembers(grp4.Path, GroupDetails(0))

            ' The type goes in the members slot and the members in the type slot: Form1's handler
            ' and the domain group report read the fourth field as the type.
            RaiseEvent Groupinfo(GroupDetails(0), GroupDetails(1), GroupDetails(2), GroupDetails(3), GroupDetails(4), thenumber)
            grp4.Dispose()

        Catch ex As Exception
            GLobals.ZAddtolog("Error during GetADGroups:" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Finds every group under the path with one subtree search instead of walking containers, and
    ''' raises Groupinfo for each with the same fields as GetGroupDetails, except that the path slot
    ''' holds the search root ThePath. Termination is checked after each group is reported.
    ''' </summary>
    Public Function GetADGroupsO2(ByVal ThePath As String, ByVal TaskNumber As Integer) As Integer


        Dim mystr_path As String
        Dim theSearcher As DirectorySearcher
        Dim grpsall As SearchResultCollection = Nothing
        Dim grps As SearchResult
        Dim grp3 As DirectoryEntry

        Dim Grouptyp As String

        Dim grouptype As Integer


        Try
            mystr_path = ThePath

            If InStr(mystr_path.ToUpper, "LDAP://") = 0 Then
                mystr_path = "LDAP://" & mystr_path
            End If

            theSearcher = New DirectorySearcher(mystr_path)
            ' A non-zero PageSize makes FindAll page through results, so more groups than the
            ' server's per-query limit are returned.
            theSearcher.PageSize = 1000
            theSearcher.Filter = "(&(objectCategory=group)(objectClass=group))"
            theSearcher.SearchRoot.Path = mystr_path
            grpsall = theSearcher.FindAll
            If Not grpsall Is Nothing Then
                For Each grps In grpsall
                    grp3 = New DirectoryEntry(grps.Path)

                    Dim GroupDetails(4) As String

                    GroupDetails(0) = grp3.Name
                    If InStr(GroupDetails(0).ToUpper, "CN=") = 1 Then
                        GroupDetails(0) = Mid(GroupDetails(0), 4, GroupDetails(0).Length)
                    End If

                    GroupDetails(1) = ThePath
                    GroupDetails(2) = CStr(grp3.Properties("description").Value)
                    grouptype = CInt(grp3.Properties("grouptype").Value)
                    Grouptyp = String.Empty

                    If (grouptype And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) <> 0 Then
                        Grouptyp = "DomainLocal,"
                    ElseIf (grouptype And ADS_GROUP_TYPE_GLOBAL_GROUP) <> 0 Then
                        Grouptyp = "Global,"
                    Else
                        Grouptyp = "Universal,"
                    End If

                    If (grouptype And ADS_GROUP_TYPE_SECURITY_ENABLED) <> 0 Then
                        Grouptyp = Grouptyp & "Security"
                    Else
                        Grouptyp = Grouptyp & "Distribution"
                    End If
                    GroupDetails(3) = Grouptyp
                    GroupDetails(4) = getmembers(grp3.Path, GroupDetails(0))
                    RaiseEvent Groupinfo(GroupDetails(0), GroupDetails(1), GroupDetails(2), GroupDetails(3), GroupDetails(4), TaskNumber)
                    If GLobals.GetTaskStatus(TaskNumber) = GLobals.TaskStatuses.terminating Then Exit For
                Next
            End If

        Catch ex As Exception
            GLobals.ZAddtolog("Error duing GetADGroups:" & ex.Message)

        Finally
            If grpsall IsNot Nothing Then grpsall.Dispose()
        End Try


    End Function

    Private Function GetDomUsers(ByVal thepath As String) As String
    End Function
    ''' <summary>
    ''' Returns a comma-separated list of member names: first the DNs in the member attribute, then
    ''' the users whose primaryGroupID equals the group's token, since those users are not listed in
    ''' member. Each name is the object's relative name minus its first three characters, and a
    ''' member that cannot be bound appears as unknown.
    ''' </summary>
    Private Function getmembers(ByVal Thepath As String, ByVal samacctname As String) As String
        Dim domainpos As Integer
        Dim primgroupidvalue As String
        Dim idirsearch As DirectorySearcher
        Dim theenterp As DirectoryEntry
        Dim domainstr, strreturn, strreturn2 As String

        strreturn = String.Empty
        strreturn2 = String.Empty
        theenterp = New DirectoryEntry(Thepath)

        ' Paths containing CN=DOMAIN USERS skip both lookups and return GetDomUsers' result.
        If Not InStr(Thepath.ToUpper, "CN=DOMAIN USERS") = 0 Then
            theenterp.Dispose()
            Return GetDomUsers(Thepath)
        End If

        Try

            Dim members As Object = theenterp.Properties("member").Value
            ' A single-valued member attribute comes back as one string and a multi-valued one as
            ' an array, so both shapes are handled; Nothing means the group has no explicit
            ' members.
            If Not IsArray(members) Then
                If Not members Is Nothing Then
                    Dim theuserpath As String, theuser As DirectoryEntry

                    theuserpath = CStr("LDAP://" & members)

                    Try
                        theuser = New DirectoryEntry(theuserpath)
                        ' A comma is added only before the second and later names, so the list has
                        ' no leading separator.
                        If strreturn2.Length > 0 Then strreturn2 = strreturn2 & ","
                        strreturn2 = strreturn2 & Mid(theuser.Name, 4, theuser.Name.Length)
                        theuser.Dispose()
                    Catch DirEx As Exception
                        If strreturn2.Length > 0 Then strreturn2 = strreturn2 & ","
                        strreturn2 = strreturn2 & "unknown"
                    End Try
                End If
            Else
                Dim strMemberDN As Object, theuserpath As String, theuser As DirectoryEntry, domuserstr As String
                For Each strMemberDN In members
                    theuserpath = CStr("LDAP://" & strMemberDN)
                    domuserstr = String.Empty
                    Try
                        theuser = New DirectoryEntry(theuserpath)
                        If strreturn2.Length > 0 Then strreturn2 = strreturn2 & ","
                        strreturn2 = strreturn2 & Mid(theuser.Name, 4, theuser.Name.Length)
                        theuser.Dispose()
                    Catch DirEx As Exception
                        If strreturn2.Length > 0 Then strreturn2 = strreturn2 & ","
                        strreturn2 = strreturn2 & "unknown"

                    End Try
                Next
            End If
        Catch ex As Exception
            ' A failure reading member is logged, and the primary-group lookup still runs,
            ' appending to whatever names were collected.
            GLobals.ZAddtolog("GetMembers:  error during group retrieval for " & samacctname & " " & ex.Message)
        End Try
        theenterp.Dispose()
        domainstr = Thepath
        ' Converts the DC= part to a dotted name, e.g. CN=G,DC=example,DC=com becomes EXAMPLE.COM.
        domainpos = InStr(domainstr.ToUpper, "DC=")
        If domainpos > 0 Then
            domainstr = Mid(domainstr, domainpos + 3, domainstr.Length)
            domainstr = domainstr.ToUpper.Replace(",DC=", ".")
        End If


        primgroupidvalue = CStr(GetRid(samacctname, Thepath, domainstr))


        idirsearch = New DirectorySearcher(Thepath)
        Dim primgroupidusers As SearchResultCollection
        idirsearch.PageSize = 1000
        ' The search runs under Thepath itself and matches users whose primaryGroupID equals the
        ' token GetRid returned.
        idirsearch.Filter = "(&(objectclass=user)(primaryGroupID=" & primgroupidvalue & "))"
        primgroupidusers = idirsearch.FindAll

        Dim primgrpitm As SearchResult
        Dim primgrpuser As DirectoryEntry
        Try
            If Not primgroupidusers Is Nothing Then
                For Each primgrpitm In primgroupidusers
                    primgrpuser = New DirectoryEntry(primgrpitm.Path)
                    If strreturn2.Length > 0 Then strreturn2 = strreturn2 & ","
                    strreturn2 = strreturn2 & Mid(primgrpuser.Name, 4, primgrpuser.Name.Length)
                    primgrpuser.Dispose()
                Next
            End If
        Catch ex As Exception
            GLobals.ZAddtolog("GetMembers:  error during group primary id retrieval for " & samacctname & " " & ex.Message)
        End Try
        ' Disposal errors are ignored so the collected names are still returned.
        Try
            primgroupidusers.Dispose()
        Catch ex As Exception
        End Try

        Return strreturn2
    End Function
    ''' <summary>
    ''' Reads the group at adsPath with a base-scope ADO query and returns its primaryGroupToken
    ''' when its DN matches. Returns 0 if none matches.
    ''' </summary>
    Private Function GetRid(ByVal samAccountName As String, ByVal adsPath As String, ByVal DomName As String) As Integer
        Dim iADsUser As ActiveDs.IADs
        Dim iADODBConnection As ADODB.Connection
        Dim iADODBCommand As ADODB.Command
        Dim iADODBRecordset As ADODB.Recordset
        iADODBConnection = New ADODB.Connection
        iADODBCommand = New ADODB.Command
        Dim ndxval As Integer
        Dim Path As String
        Dim PrimGrpId As Integer = 0
        Dim Sql As String
        Path = adsPath
        ndxval = InStr(Path, "://")
        If ndxval > 0 Then
            Path = Mid(Path, ndxval + 3, Path.Length)
            ndxval = InStr(Path.ToUpper, "CN=")
            If Not ndxval = 1 Then Path = Mid(Path, ndxval, Path.Length)
        End If
        iADODBConnection = CreateObject("ADODB.Connection")
        iADODBCommand = CreateObject("ADODB.Command")
        iADODBConnection.Provider = "ADsDSOObject"
        Try
            iADODBConnection.Open("Active Directory Provider")
            iADODBCommand.ActiveConnection = iADODBConnection
            ' Uses the LDAP dialect for the provider: base; filter; attributes; scope. The base is the
            ' group itself, since primaryGroupToken is only returned by a base-scope search.
            Sql = "<" & adsPath & ">;(objectclass=Group);distinguishedname,ADsPath,primaryGroupToken;base"

            iADODBCommand.CommandText = Sql
            iADODBRecordset = iADODBCommand.Execute
            ' Rows are scanned until one whose distinguishedname equals the reduced path; its
            ' token is kept and the scan stops.
            While Not iADODBRecordset.EOF
                Dim tmpname As Object = iADODBRecordset.Fields("PrimaryGroupToken")
                Dim tmpgroupname As Object = iADODBRecordset.Fields("distinguishedname")
                If tmpgroupname.value = Path Then
                    PrimGrpId = CInt(tmpname.value)
                    Exit While
                End If
                iADODBRecordset.MoveNext()
            End While
        Finally
            ' With no Catch here, a query failure propagates to the caller after this cleanup.
            If Not iADODBRecordset Is Nothing Then
                If iADODBRecordset.State <> ADODB.ObjectStateEnum.adStateClosed Then iADODBRecordset.Close()
            End If
            If iADODBConnection.State <> ADODB.ObjectStateEnum.adStateClosed Then iADODBConnection.Close()
        End Try

        iADODBRecordset = Nothing
        iADODBConnection = Nothing
        iADODBCommand = Nothing
        iADODBConnection = Nothing
        iADsUser = Nothing
        Return PrimGrpId
    End Function

    Private Sub GetUsersWhosePrimaryGroupIsMe()
    End Sub

    ''' <summary>
    ''' Lists the direct children of one container without recursion and, for each group, raises
    ''' Groupinfo once per member rather than once per group. The member becomes the name, ThePath
    ''' the path, the member's own Members names (space-prefixed) the fourth field and the parent
    ''' group's type label the fifth; a member with no Members collection leaves it empty.
    ''' </summary>
    Public Function GetADGroupso(ByVal ThePath As String, ByVal TaskNumber As Integer) As Integer

        Dim grp2 As DirectoryEntry
        Dim cont2 As DirectoryEntry


        Dim GroupDetails() As String

        Dim adGroup As IADsGroup
        Dim adMember As IADs
        Dim Grouptyp As String

        Dim tmpstr2 As String
        Dim grouptype As Integer
        Dim ouser As IADsUser
        Try
            cont2 = New DirectoryEntry("LDAP://" & ThePath)

            For Each grp2 In cont2.Children
                If UCase(grp2.SchemaClassName) = "GROUP" Then


                    adGroup = GetObject(grp2.Path)

                    grouptype = CInt(adGroup.Get("groupType"))


                    Grouptyp = String.Empty

                    If (grouptype And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) <> 0 Then
                        Grouptyp = "DomainLocal,"
                    ElseIf (grouptype And ADS_GROUP_TYPE_GLOBAL_GROUP) <> 0 Then
                        Grouptyp = "Global,"
                    Else
                        Grouptyp = "Universal,"
                    End If

                    If (grouptype And ADS_GROUP_TYPE_SECURITY_ENABLED) <> 0 Then
                        Grouptyp = Grouptyp & "Security"
                    Else
                        Grouptyp = Grouptyp & "Distribution"
                    End If


                    GroupDetails = New String(4) {}
                    For Each adMember In adGroup.Members

                        GroupDetails(0) = adMember.Name

                        If InStr(GroupDetails(0).ToUpper, "CN=") = 1 Then
                            GroupDetails(0) = Mid(GroupDetails(0), 4, GroupDetails(0).Length)
                        End If

                        GroupDetails(1) = ThePath

                        GroupDetails(2) = CStr(CObj(adMember).Description)

                        GroupDetails(3) = ""
                        Try
                            For Each ouser In CObj(adMember).Members
                                GroupDetails(3) = GroupDetails(3) & " " & ouser.Name

                            Next
                        Catch ex As Exception
                        End Try

                        tmpstr2 = Grouptyp


                        RaiseEvent Groupinfo(GroupDetails(0), GroupDetails(1), GroupDetails(2), GroupDetails(3), tmpstr2, TaskNumber)
                    Next

                End If

            Next
        Catch ex As Exception
            GLobals.ZAddtolog("GetADGroupso Error : " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Enumerates the WinNT container named by ThePath and raises Groupinfo for every child of
    ''' class Group, with its members as space-prefixed entries and LOCAL or GLOBAL as the last text
    ''' field. If no group is seen, one error row is raised instead.
    ''' </summary>
    Public Function GetW32Groups(ByVal ThePath As String, ByVal TaskNumber As Integer) As Integer

        Dim grpdetails(4) As String

        Dim oGroup As Object
        Dim adGroup As IADsGroup
        Dim adMember As IADs
        Dim oMember As Object
        Dim adsPath As String
        Dim testpath As String
        Dim compname As String
        Dim adsvalue As Object

        Dim tmpstr As String
        Dim tmpstr2 As String

        Dim strings() As String
        testpath = ThePath
        adsPath = testpath
        ' A leading \\ is removed and marks the target LOCAL; a path with \\ elsewhere keeps it
        ' and is marked GLOBAL.
        If InStr(testpath, "\\") = 1 Then
            testpath = Mid(testpath, 3, Len(testpath))
            adsPath = testpath
            compname = "LOCAL"
        Else
            compname = "GLOBAL"
        End If

        testpath = "WinNT://" & testpath

        Try
            oGroup = GetObject(testpath)

            Dim GroupsProcessed As Boolean
            GroupsProcessed = False

            For Each oMember In oGroup
                Try
                    ' Children are read late-bound, and a failure on one child is swallowed so the
                    ' rest are still listed.
                    adsvalue = UCase(oMember.[class])
                    If adsvalue = "GROUP" Then
                        GroupsProcessed = True


                        adGroup = CType(oMember, IADsGroup)
                        grpdetails(0) = CStr(oMember.Name)

                        grpdetails(1) = ThePath


                        grpdetails(2) = CStr(oMember.Description)

                        grpdetails(3) = ""
                        Try
                            For Each adMember In CType(oMember.Members, IEnumerable)
                                tmpstr2 = Mid(adMember.ADsPath, 9, adMember.ADsPath.Length)
                                strings = tmpstr2.Split("/"c)

                                If strings.Length > 1 Then
                                    tmpstr = strings(strings.Length - 2) & "\" & strings(strings.Length - 1)
                                    grpdetails(3) = grpdetails(3) & " " & tmpstr
                                Else
                                    grpdetails(3) = grpdetails(3) & " " & adMember.Name
                                End If
                            Next
                        Catch ex As Exception
                            ' The group is still reported afterwards, with the names gathered
                            ' before the error.
                            MsgBox("Exception during Membership enumeration." & ex.Message)
                        End Try



                        RaiseEvent Groupinfo(grpdetails(0), grpdetails(1), grpdetails(2), grpdetails(3), compname, TaskNumber)

                    End If
                Catch ex As Exception

                End Try
            Next

            If GroupsProcessed = False Then
                ' The error row puts the bare path in the name slot and the message in the path
                ' slot.
                RaiseEvent Groupinfo(adsPath, "ERROR:No Groups Found or access denied", "-", "-", compname, TaskNumber)
            End If

        Catch ex As Exception
            ' On a binding failure nothing is raised; the error is only logged.
            GLobals.ZAddtolog("GetW32Groups:Error Getting groups for " & ThePath & ".  Error:" & ex.Message)

        End Try


    End Function





End Class
