' Looks up the groups of a directory account through the ADSI OLE DB provider, and declares the
' event delegate signatures used to pass user data. Given an account's common name and an ADsPath,
' NewGroupsS and NewGroups2 build a domain search base from the DC= parts of the path. They then
' run one subtree query for the account's memberOf and primaryGroupID, and scan every group for
' the one whose primaryGroupToken matches. The result is a comma-separated list of group common
' names, with the primary group appended last. EscapeLdapValue cleans the name before it enters
' the filter, and CloseAdoObjects releases the recordsets and connection when a query fails.
#Region " IMPORTS "
Imports System.DirectoryServices
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports System.Management
Imports ADODB

#End Region

Partial Public Class ADUsers2

    ''' <summary>
    ''' Every value in this signature except the trailing task number is passed as text.
    ''' UserInfozEventHandler and UserInfoz1EventHandler have exactly the same parameter list.
    ''' </summary>
    Public Delegate Sub UserInfozEventHandler(ByVal Username As String, ByVal domain As String, ByVal description As String, ByVal FUllname As String, ByVal IsDisabled As String, ByVal tasknumber As Integer)
    Public Delegate Sub UserInfoz1EventHandler(ByVal Username As String, ByVal domain As String, ByVal description As String, ByVal FUllname As String, ByVal IsDisabled As String, ByVal tasknumber As Integer)
    ''' <summary>
    ''' Takes the comment, full name and domain in a different order from the two signatures above,
    ''' and takes IsDisabled as a Boolean rather than as text.
    ''' </summary>
    Public Delegate Sub UserInfozbEventHandler(ByVal Username As String, ByVal Usercomment As String, ByVal FUllname As String, ByVal Domain As String, ByVal IsDisabled As Boolean, ByVal TheNumber As Integer)

    Public Delegate Sub UserInfoShortEventHandler(ByVal Username As String, ByVal DEVName As String, ByVal Fullname As String, ByVal desc As String, ByVal IsEnabled As String, ByVal Tasknumber As Integer)
    Public Delegate Sub UserPropsDataEventHandler(ByVal Username As String, ByVal domain As String, ByVal propinfo As String, ByVal MyTasknumber As Integer, ByVal istitle As Boolean)
    ''' <summary>
    ''' BadLoginCount is the only non-string value here, unlike the WinNT signatures below, where
    ''' badlogincount is passed as text.
    ''' </summary>
    Public Delegate Sub UserDetailsEventHandler(ByVal zName As String, ByVal Username As String, ByVal Fullname As String, ByVal Desc As String, ByVal adsPath As String, ByVal Enabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal LastLogoff As String, ByVal PassLastReset As String, ByVal PassRequired As String, ByVal BadLoginCount As Integer, ByVal Expires As String, ByVal LoginScript As String, ByVal Homedir As String, ByVal MaxStorage As String, ByVal hoomepage As String, ByVal ugroups As String)
    ''' <summary>
    ''' Identical to UserDetailsEventHandler with a trailing TheNumber appended, so a handler
    ''' written for one cannot be bound to the other.
    ''' </summary>
    Public Delegate Sub UserDetailsbEventHandler(ByVal zName As String, ByVal Username As String, ByVal Fullname As String, ByVal Desc As String, ByVal adsPath As String, ByVal Enabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal LastLogoff As String, ByVal PassLastReset As String, ByVal PassRequired As String, ByVal BadLoginCount As Integer, ByVal Expires As String, ByVal LoginScript As String, ByVal Homedir As String, ByVal MaxStorage As String, ByVal hoomepage As String, ByVal ugroups As String, ByVal TheNumber As Integer)

    ''' <summary>
    ''' The widest signature: one string per account property, ending with the groups text and with
    ''' no task number.
    ''' </summary>
    Public Delegate Sub UserDetailWinNTEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal LastLogoff As String, ByVal lastfailedlogin As String, ByVal badloginaddress As String, ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, ByVal passminlength As String, ByVal PassRequired As String, ByVal requniquepass As String, ByVal homedir As String, ByVal loginhours As String, ByVal LoginScript As String, ByVal workstations As String, ByVal maxlogins As String, ByVal graceloginallowed As String, ByVal graceloginsleft As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, ByVal groups As String)

    ''' <summary>
    ''' Same list as UserDetailWinNTEventHandler plus a trailing TheNumber;
    ''' UserDetailWinNTbSOldEventHandler below has exactly this list as well.
    ''' </summary>
    Public Delegate Sub UserDetailWinNTbEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal LastLogoff As String, ByVal lastfailedlogin As String, ByVal badloginaddress As String, ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, ByVal passminlength As String, ByVal PassRequired As String, ByVal requniquepass As String, ByVal homedir As String, ByVal loginhours As String, ByVal LoginScript As String, ByVal workstations As String, ByVal maxlogins As String, ByVal graceloginallowed As String, ByVal graceloginsleft As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, ByVal groups As String, ByVal TheNumber As Integer)
    ''' <summary>
    ''' A reduced subset of the WinNT fields that keeps identity, status, last login, home
    ''' directory, login script, profile, storage, path and groups, with TheNumber last.
    ''' </summary>
    Public Delegate Sub UserDetailWinNTbLEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal fullname As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal homedir As String, ByVal LoginScript As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal groups As String, ByVal TheNumber As Integer)

    ''' <summary>
    ''' Drops LastLogoff, badloginaddress, passminlength, requniquepass, loginhours, maxlogins and
    ''' both grace-login values from the full WinNT list; UserDetailWinNTbSDEventHandler has the
    ''' same list.
    ''' </summary>
    Public Delegate Sub UserDetailWinNTbSEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal lastfailedlogin As String, ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, ByVal PassRequired As String, ByVal homedir As String, ByVal LoginScript As String, ByVal workstations As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, ByVal groups As String, ByVal TheNumber As Integer)
    Public Delegate Sub UserDetailWinNTbSDEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal lastfailedlogin As String, ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, ByVal PassRequired As String, ByVal homedir As String, ByVal LoginScript As String, ByVal workstations As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, ByVal groups As String, ByVal TheNumber As Integer)
    Public Delegate Sub UserDetailWinNTbSOldEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal LastLogoff As String, ByVal lastfailedlogin As String, ByVal badloginaddress As String, ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, ByVal passminlength As String, ByVal PassRequired As String, ByVal requniquepass As String, ByVal homedir As String, ByVal loginhours As String, ByVal LoginScript As String, ByVal workstations As String, ByVal maxlogins As String, ByVal graceloginallowed As String, ByVal graceloginsleft As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, ByVal groups As String, ByVal TheNumber As Integer)
    ''' <summary>
    ''' The list of UserDetailWinNTbSEventHandler with LastLogoff restored between LastLogin and
    ''' lastfailedlogin.
    ''' </summary>
    Public Delegate Sub UserDetailWinNTbS_OLDEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal LastLogoff As String, ByVal lastfailedlogin As String, ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, ByVal PassRequired As String, ByVal homedir As String, ByVal LoginScript As String, ByVal workstations As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, ByVal groups As String, ByVal TheNumber As Integer)

    ''' <summary>
    ''' Returns the groups of the account whose cn equals s, as comma-separated common names with
    ''' the primary group last, e.g. Sales,Admins,Domain Users. An empty string means the account
    ''' was not found or no group could be read. N/A means a query or conversion failed outside the
    ''' inner handlers, and the error was logged. Being Shared, it uses no instance state.
    ''' </summary>
    Private Shared Function NewGroupsS(ByVal s As String, ByVal adspath As String) As String
        Dim tempcon As ADODB.Connection = Nothing
        ' This variable will be used for the recordsets
        Dim rsadmins As ADODB.Recordset = Nothing
        Dim rsGroups As ADODB.Recordset = Nothing
        Try
            Dim lpos As Integer
            Dim tempcn As ADODB.Command
            Dim tempobj As ActiveDs.IADs
            Dim mygroupstor As String

            ' Create an active command object			
            tempcon = New ADODB.Connection
            tempcn = New ADODB.Command
            mygroupstor = String.Empty
            Dim usersrch, sibpath, naz As String
            Dim xyz1, xyz2 As Object

            ' The escaped name goes straight into the (cn=...) filter, so a name such as a*b
            ' matches only itself instead of acting as a wildcard.
            usersrch = EscapeLdapValue(s)

            sibpath = adspath
            lpos = InStr(sibpath.ToUpper, "DC=")
            If lpos > 0 Then

                sibpath = Mid(sibpath, lpos + 3, sibpath.Length)
                sibpath = sibpath.ToUpper.Replace(",DC=", ".")
                xyz1 = sibpath
            Else
                ' With no DC= component, the whole path is used unchanged as the search base.
                xyz1 = sibpath
            End If
            ' ADsDSOObject is the ADSI OLE DB provider; its commands take the form
            ' <base>;filter;attributes;scope.
            tempcon.Provider = "ADsDSOObject"
            tempcon.Open("ADs Provider")
            ' Requests primaryGroupID alongside memberOf because memberOf does not list the
            ' primary group, which has to be found separately by its token.
            naz = "<LDAP://" & xyz1 & ">;(cn=" & usersrch & ");name,ADsPath,memberOf,primaryGroupID;subtree"
            tempcn.ActiveConnection = tempcon

            ' This is LDAP query
            tempcn.CommandText = naz
            Dim mcnt As Integer
            rsadmins = tempcn.Execute() 'Search for all Users with CN= Devname 
            ' If no account matches, rsGroups stays Nothing and the method returns the empty
            ' string after the cleanup below. Only the first record is read, even if several
            ' accounts share the cn.
            If rsadmins.EOF() <> True Then
                rsadmins.MoveFirst()
                xyz2 = rsadmins.Fields.Item("name")
                Try
                    Dim groupsTest As Object
                    groupsTest = rsadmins.Fields("memberOf").Value

                    ' Each memberOf entry is a full DN; the text before the first comma is kept
                    ' and its first three characters (CN=) are dropped. Example:
                    ' CN=Sales,OU=Groups,DC=corp has its comma at 9, giving CN=Sales and then
                    ' Sales.
                    For Each myObj2 As Object In groupsTest

                        mcnt = InStr(myObj2, ",")
                        Dim mystr, gstr As String

                        If mcnt > 0 Then
                            gstr = Mid(myObj2, 1, mcnt - 1)
                            mystr = Mid(myObj2, mcnt + 1, Len(myObj2))
                            gstr = Mid(gstr, 4, gstr.Length)
                        Else
                            gstr = myObj2
                        End If
                        If mygroupstor.Length > 0 Then mygroupstor = mygroupstor & ","
                        mygroupstor = mygroupstor & gstr

                    Next

                Catch objException As System.Exception
                    ' Reading or enumerating memberOf can throw, e.g. when the attribute holds no
                    ' values. The list is then reset to empty, but the primary group lookup below
                    ' still runs.
                    mygroupstor = ""
                End Try
                ' Second query, over every group in the domain, fetching only the token used for
                ' matching and the DN used for naming.
                naz = "<LDAP://" & xyz1 & ">;(objectclass=Group);distinguishedname,ADsPath,primaryGroupToken;subtree"
                tempcn.CommandText = naz
                rsGroups = tempcn.Execute()

                ' An empty group result makes MoveFirst raise an error, which ends in the outer
                ' handler and returns N/A.
                rsGroups.MoveFirst()
                Dim gn As String
                Dim catr1 As Object
                Dim catr2 As Object
                Dim pGroupId As Integer
                Dim GroupID As Integer
                Dim zval As Object
                Dim maxcode As Integer
                ' Linear scan until a group's primaryGroupToken equals the account's
                ' primaryGroupID. Example: primaryGroupID 1105 matches the group whose token is
                ' 1105, and that group's cn is appended once before Exit While stops the scan.
                While rsGroups.EOF <> True
                    catr1 = rsGroups.Fields.Item("primaryGroupToken")
                    catr2 = rsadmins.Fields.Item("primaryGroupID")
                    ' This conversion sits outside the inner Try, so a token that cannot become an
                    ' Integer leaves through the outer handler and returns N/A.
                    GroupID = catr1.value
                    Try
                        ' If primaryGroupID cannot be converted, the inner handler just advances
                        ' each time, so the scan reaches EOF and only the memberOf names are
                        ' returned.
                        pGroupId = catr2.value
                        If GroupID = pGroupId Then
                            ' Get the Common Name of this group
                            zval = rsGroups.Fields.Item("distinguishedname")
                            Dim mygroup As String = String.Empty

                            ' Same split as for memberOf: the cn text before the first comma,
                            ' minus CN=, while mygroup holds the parent container part.
                            maxcode = InStr(zval.value, ",")

                            If maxcode > 0 Then
                                mygroup = Mid(zval.value, maxcode + 1, Len(zval.value))
                                gn = Mid(zval.value, 1, maxcode - 1)
                                gn = Mid(gn, 4, gn.Length)
                                Dim da(1) As String
                                da(0) = gn
                                da(1) = mygroup
                                Dim rs2 As String() = da
                                Dim lstGroupItem As New ListViewItem(rs2)
                                lstGroupItem.ImageIndex = 1
                                lstGroupItem.Tag = zval.value

                            Else
                                ' A distinguished name without a comma is used whole as the group
                                ' name.
                                gn = zval.value
                                Dim da(1) As String
                                da(0) = gn
                                da(1) = mygroup
                                Dim rs3 As String() = da
                                Dim lstGroupItem As New ListViewItem(rs3)
                                lstGroupItem.ImageIndex = 1
                                lstGroupItem.Tag = zval.value


                            End If


                            ' Adds a comma only when memberOf already produced names, so the list
                            ' never starts with a separator.
                            If mygroupstor.Length > 0 Then
                                mygroupstor = mygroupstor & "," & gn
                            Else
                                mygroupstor = gn

                            End If
                            Exit While
                        End If
                        rsGroups.MoveNext()
                    Catch e1 As Exception

                        ' Both the normal path and this handler advance the cursor, so a row that
                        ' fails cannot stall the loop.
                        rsGroups.MoveNext()
                    End Try

                End While
            End If

            ' rsGroups is Nothing when the account was not found, hence the check; rsadmins always
            ' exists here because its Execute succeeded.
            If rsGroups IsNot Nothing Then rsGroups.Close()
            rsadmins.Close()
            tempcon.Close()
            rsadmins = Nothing
            rsGroups = Nothing
            tempcn = Nothing
            tempcon = Nothing
            tempobj = Nothing
            Return mygroupstor

        Catch objException As System.Exception
            ' Any failure above lands here: the error is logged, whatever was opened is closed
            ' through CloseAdoObjects, and the fixed text N/A is returned instead of a group list.
            GLobals.ZAddtolog("Error " & objException.Message & " during group enumeration")
            CloseAdoObjects(rsadmins, rsGroups, tempcon)
            Return "N/A"

        End Try

    End Function

    Private Structure CachedRids
        Public rid As Integer
        Public GName As String
    End Structure

    ''' <summary>
    ''' Instance counterpart of NewGroupsS. It follows the same steps and returns the same form:
    ''' comma-separated group common names, empty when the account is not found, N/A after a logged
    ''' failure.
    ''' </summary>
    Private Function NewGroups2(ByVal s As String, ByVal adspath As String) As String
        Dim tempcon As ADODB.Connection = Nothing
        ' This variable will be used for the recordsets
        Dim rsadmins As ADODB.Recordset = Nothing
        Dim rsGroups As ADODB.Recordset = Nothing

        Try


            Dim lpos As Integer
            Dim tempcn As ADODB.Command
            Dim tempobj As ActiveDs.IADs
            Dim mygroupstor As String

            ' Create an active command object			
            tempcon = New ADODB.Connection
            tempcn = New ADODB.Command
            mygroupstor = String.Empty
            Dim usersrch, sibpath, naz As String
            Dim xyz1, xyz2 As Object

            usersrch = EscapeLdapValue(s)

            sibpath = adspath
            lpos = InStr(sibpath.ToUpper, "DC=")
            If lpos > 0 Then

                sibpath = Mid(sibpath, lpos + 3, sibpath.Length)
                sibpath = sibpath.ToUpper.Replace(",DC=", ".")
                xyz1 = sibpath
            Else
                xyz1 = sibpath
            End If
            tempcon.Provider = "ADsDSOObject"
            tempcon.Open("ADs Provider")
            naz = "<LDAP://" & xyz1 & ">;(cn=" & usersrch & ");name,ADsPath,memberOf,primaryGroupID;subtree"
            tempcn.ActiveConnection = tempcon

            ' This is LDAP query
            tempcn.CommandText = naz
            Dim mcnt As Integer
            rsadmins = tempcn.Execute() 'Search for all Users with CN= Devname 
            ' Only the first matching record is used; when there is none, the function ends with
            ' an empty string.
            If rsadmins.EOF() <> True Then
                rsadmins.MoveFirst()
                xyz2 = rsadmins.Fields.Item("name")
                Try
                    Dim groupsTest As Object
                    groupsTest = rsadmins.Fields("memberOf").Value

                    For Each myObj2 As Object In groupsTest

                        mcnt = InStr(myObj2, ",")
                        Dim mystr, gstr As String

                        If mcnt > 0 Then
                            gstr = Mid(myObj2, 1, mcnt - 1)
                            mystr = Mid(myObj2, mcnt + 1, Len(myObj2))
                            gstr = Mid(gstr, 4, gstr.Length)
                        Else
                            gstr = myObj2
                        End If
                        If mygroupstor.Length > 0 Then mygroupstor = mygroupstor & ","
                        mygroupstor = mygroupstor & gstr

                    Next

                Catch objException As System.Exception
                    mygroupstor = ""
                End Try
                naz = "<LDAP://" & xyz1 & ">;(objectclass=Group);distinguishedname,ADsPath,primaryGroupToken;subtree"
                tempcn.CommandText = naz
                rsGroups = tempcn.Execute()

                rsGroups.MoveFirst()
                Dim gn As String
                Dim catr1 As Object
                Dim catr2 As Object
                Dim pGroupId As Integer
                Dim GroupID As Integer
                Dim zval As Object
                Dim maxcode As Integer
                While rsGroups.EOF <> True
                    catr1 = rsGroups.Fields.Item("primaryGroupToken")
                    ' The account's primaryGroupID is read again for each group row, and any row
                    ' whose comparison throws is skipped by the handler below.
                    catr2 = rsadmins.Fields.Item("primaryGroupID")
                    GroupID = catr1.value
                    Try
                        pGroupId = catr2.value
                        If GroupID = pGroupId Then
                            ' Get the Common Name of this group
                            zval = rsGroups.Fields.Item("distinguishedname")
                            Dim mygroup As String = String.Empty

                            maxcode = InStr(zval.value, ",")

                            If maxcode > 0 Then
                                mygroup = Mid(zval.value, maxcode + 1, Len(zval.value))
                                gn = Mid(zval.value, 1, maxcode - 1)
                                gn = Mid(gn, 4, gn.Length)
                                Dim da(1) As String
                                da(0) = gn
                                da(1) = mygroup
                                Dim rs2 As String() = da
                                Dim lstGroupItem As New ListViewItem(rs2)
                                lstGroupItem.ImageIndex = 1
                                lstGroupItem.Tag = zval.value

                            Else
                                gn = zval.value
                                Dim da(1) As String
                                da(0) = gn
                                da(1) = mygroup
                                Dim rs3 As String() = da
                                Dim lstGroupItem As New ListViewItem(rs3)
                                lstGroupItem.ImageIndex = 1
                                lstGroupItem.Tag = zval.value


                            End If


                            If mygroupstor.Length > 0 Then
                                mygroupstor = mygroupstor & "," & gn
                            Else
                                mygroupstor = gn

                            End If
                            ' Leaves after the first token match, so at most one primary group
                            ' name is appended.
                            Exit While
                        End If
                        rsGroups.MoveNext()
                    Catch e1 As Exception

                        rsGroups.MoveNext()
                    End Try

                End While
            End If

            If rsGroups IsNot Nothing Then rsGroups.Close()
            rsadmins.Close()
            tempcon.Close()
            rsadmins = Nothing
            rsGroups = Nothing
            tempcn = Nothing
            tempcon = Nothing
            tempobj = Nothing
            Return mygroupstor

        Catch objException As System.Exception
            GLobals.ZAddtolog("Error " & objException.Message & " during group enumeration")
            CloseAdoObjects(rsadmins, rsGroups, tempcon)
            Return "N/A"

        End Try

    End Function

    ''' <summary>
    ''' Escapes the characters that have meaning in an LDAP filter value. Backslash is replaced
    ''' first, so the backslashes added by the later replacements are not escaped again. Example:
    ''' a*b(c) becomes a\2ab\28c\29. Nothing comes back as Nothing, which string concatenation in
    ''' the callers turns into an empty cn value.
    ''' </summary>
    Private Shared Function EscapeLdapValue(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

    ''' <summary>
    ''' Closes both recordsets and the connection on the error path. Each close has its own Try, so
    ''' a failure on one does not stop the others. The State check skips objects that are already
    ''' closed, and Nothing arguments are allowed.
    ''' </summary>
    Private Shared Sub CloseAdoObjects(ByVal rsA As ADODB.Recordset, ByVal rsB As ADODB.Recordset, ByVal con As ADODB.Connection)
        Try
            If rsA IsNot Nothing AndAlso rsA.State <> ADODB.ObjectStateEnum.adStateClosed Then rsA.Close()
        Catch
        End Try
        Try
            If rsB IsNot Nothing AndAlso rsB.State <> ADODB.ObjectStateEnum.adStateClosed Then rsB.Close()
        Catch
        End Try
        Try
            If con IsNot Nothing AndAlso con.State <> ADODB.ObjectStateEnum.adStateClosed Then con.Close()
        Catch
        End Try
    End Sub

End Class
