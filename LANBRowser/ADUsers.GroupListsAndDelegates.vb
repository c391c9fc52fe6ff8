' Builds a comma-separated list of a user's Active Directory group names using ADODB queries
' against the ADSI OLE DB provider, and declares the delegate signatures used to hand user details
' onward. Both group methods first turn the DC= part of the given ADsPath into a dotted domain
' name and search that domain's subtree for the user by cn with an escaped filter. They then take
' the leading RDN value of each memberOf entry, and scan every group for the one whose
' primaryGroupToken equals the user's primaryGroupID, appending its name. Any error escaping the
' main Try is logged through GLobals.ZAddtolog and turned into the string "N/A", while a user that
' is not found yields an empty string.
Partial Public Class ADUsers
    ''' <summary>
    ''' Pairs an integer rid with a group name so both can be held together as one value.
    ''' </summary>
    Private Structure CachedRids
        Public rid As Integer
        Public GName As String
    End Structure

    ''' <summary>
    ''' Returns Nothing for Nothing input; otherwise replaces each character with meaning in an LDAP
    ''' filter by a backslash and two hex digits, for example "a*(b)" becomes "a\2a\28b\29".
    ''' </summary>
    Friend Shared Function EscapeLdapFilter(ByVal value As String) As String
        If value Is Nothing Then Return value
        ' The backslash is replaced first so the backslashes added by the later replacements are
        ' not escaped a second time; reversing the order would turn "\2a" into "\5c2a".
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

    ''' <summary>
    ''' Shared variant: s is the cn to search for and adspath supplies the domain; the result is
    ''' group names joined by commas, primary group last, or "N/A" when the outer Catch runs.
    ''' </summary>
    Private Shared Function NewGroupsS(ByVal s As String, ByVal adspath As String) As String
        ' Created before the Try so the Catch can test its State and close it.
        Dim zCon1 As ADODB.Connection = New ADODB.Connection
        Try
            Dim zCom1 As ADODB.Command = New ADODB.Command
            Dim zGroups As String
            zGroups = String.Empty

            Dim tmpDomain As Object
            Dim ztmp1 As String
            Dim tmppath As String
            Dim tmpcmd As String
            Dim i As Integer

            '''get user's groups
            ztmp1 = s
            tmppath = adspath
            ' InStr is 1-based and returns 0 when "DC=" is absent; the upper-cased copy lets a
            ' lowercase "dc=" match too.
            i = InStr(tmppath.ToUpper, "DC=")
            If i > 0 Then
                tmppath = Mid(tmppath, i + 3, tmppath.Length)
                tmppath = tmppath.ToUpper.Replace(",DC=", ".")
                tmpDomain = tmppath
            Else
                tmpDomain = tmppath
            End If

            zCon1.Provider = "ADsDSOObject"
            ' Empty user name and password are passed, so the queries run under the identity of
            ' the current process.
            zCon1.Open("ADs Provider", "", "", -1)
            ' Uses the provider's semicolon-separated form: base, filter, attribute list, scope.
            ' Only the first row returned is read, so if several objects share this cn the others
            ' are ignored.
            tmpcmd = "<LDAP://" & tmpDomain & ">;(cn=" & EscapeLdapFilter(ztmp1) & ");name,ADsPath,memberOf,primaryGroupID;subtree"
            zCom1.ActiveConnection = zCon1
            zCom1.CommandText = tmpcmd
            Dim zRec1 As ADODB.Recordset = zCom1.Execute
            Dim zRec2 As ADODB.Recordset

            Dim xs As ActiveDs.IADs
            Dim yName As Object
            Dim yGroups As Object
            Dim yGroup As Object
            Dim tmppos As Integer
            Dim gName As String
            Dim cName As String

            ' With no matching user both scans are skipped and an empty string is returned.
            If zRec1.EOF = False Then
                zRec1.MoveFirst()

                yName = zRec1.Fields("name")

                ''''''''' get user's groups
                Try
                    ' Any failure while reading or walking memberOf resets zGroups to an empty
                    ' string, dropping names already collected, and execution continues with the
                    ' primary group scan.
                    yGroups = zRec1.Fields("memberOf").Value
                    For Each yGroup In yGroups
                        ' Splits at the first comma and drops the first three characters of the
                        ' RDN: "CN=Domain Admins,CN=Users,DC=corp,DC=com" has its comma at
                        ' position 17, so gName is "CN=Domain Admins" and then "Domain Admins".
                        tmppos = InStr(yGroup, ",")
                        If tmppos > 0 Then
                            gName = Mid(yGroup, 1, tmppos - 1)
                            cName = Mid(yGroup, tmppos + 1, Len(yGroup))
                            gName = Mid(gName, 4, gName.Length)
                        Else
                            ' A value with no comma is used whole, without removing any prefix.
                            gName = CStr(yGroup)
                        End If
                        ' The separator goes in only before the second and later names, so the
                        ' list has no leading or trailing comma.
                        If zGroups.Length > 0 Then
                            zGroups = zGroups & ","
                        End If
                        zGroups &= gName
                    Next
                Catch ex As Exception
                    zGroups = ""
                End Try

                ' Active Directory does not list a user's primary group in memberOf, so every
                ' group in the domain is fetched with its primaryGroupToken to find it.
                tmpcmd = "<LDAP://" & tmpDomain & ">;(objectclass=Group);distinguishedname,ADsPath,primaryGroupToken;subtree"
                zCom1.CommandText = tmpcmd
                zRec2 = zCom1.Execute
                ' Called without checking EOF first; an error raised here goes to the outer Catch
                ' and the method returns "N/A".
                zRec2.MoveFirst()
                Dim ysANR2 As Object
                Dim ygroupstmp As Object
                Dim xx As Integer
                Dim yy As Integer
                Dim ysANR4 As Object
                Dim ysANR3 As String
                Dim tmppos2 As Integer
                Dim gName2 As String
                While Not zRec2.EOF
                    'get primarygroupid
                    ysANR2 = zRec2.Fields("primaryGroupToken")
                    ' Read again on each pass from the same single user row, which stays current
                    ' after the first query.
                    ygroupstmp = zRec1.Fields("primaryGroupID")
                    ' A row whose token or ID cannot be converted to Integer is skipped by the
                    ' MoveNext in the Catch, so the loop still moves forward.
                    Try
                        xx = ysANR2.value
                        yy = ygroupstmp.value
                        ' The first group whose token equals the user's primaryGroupID is taken
                        ' and the scan stops at Exit While, so at most one name is added here.
                        If xx = yy Then
                            'get its group name
                            ysANR4 = zRec2.Fields("distinguishedname")
                            ysANR3 = String.Empty
                            ' Example: "CN=Domain Users,CN=Users,DC=corp,DC=com" gives ysANR3 =
                            ' "CN=Users,DC=corp,DC=com" and gName2 = "Domain Users"; only gName2
                            ' reaches the result.
                            tmppos2 = InStr(ysANR4.value, ",")
                            If tmppos2 > 0 Then
                                ysANR3 = Mid(ysANR4.value, tmppos2 + 1, Len(ysANR4.value))
                                gName2 = Mid(ysANR4.value, 1, tmppos2 - 1)
                                gName2 = Mid(gName2, 4, gName2.Length)
                                Dim zitem As System.Windows.Forms.ListViewItem
                                Dim yitem() As String = {gName2, ysANR3}
                                zitem = New ListViewItem(yitem)
                                zitem.ImageIndex = 1
                                zitem.Tag = ysANR4.value
                            Else
                                ' With no comma the whole distinguished name becomes the group
                                ' name and ysANR3 stays empty.
                                gName2 = ysANR4.value
                                Dim zitem As System.Windows.Forms.ListViewItem
                                Dim yitem() As String = {gName2, ysANR3}
                                zitem = New ListViewItem(yitem)
                                zitem.ImageIndex = 1
                                zitem.Tag = ysANR4.value
                            End If
                            ' When memberOf gave no names, or its reading failed, the primary
                            ' group name is the whole result.
                            If zGroups.Length > 0 Then
                                zGroups = zGroups & "," & gName2
                            Else
                                zGroups = gName2
                            End If
                            Exit While
                        End If
                        ' Runs only when the tokens differ; a match leaves the loop before this
                        ' point.
                        zRec2.MoveNext()
                    Catch ex As Exception
                        zRec2.MoveNext()
                    End Try

                End While
            End If
            ' The connection is closed here on success. After an error, the exception is logged and
            ' the Catch closes the connection.
            zRec1.Close()
            zCon1.Close()

            ' Drops the local references to the COM wrapper objects before returning.
            zRec1 = Nothing
            zRec2 = Nothing
            zCom1 = Nothing
            zCon1 = Nothing
            xs = Nothing
            ' Empty when the user was not found or no group names were gathered; callers can tell
            ' this apart from the "N/A" error marker.
            Return zGroups
        Catch ex As Exception
            GLobals.ZAddtolog("Error " & ex.Message & " during group enumeration")
            ' State is a bit mask that can combine open with other flags, so the open bit is
            ' tested with And instead of comparing for equality; a connection that never opened is
            ' left alone.
            If (zCon1.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then zCon1.Close()
            Return "N/A"
        End Try
    End Function

    ''' <summary>
    ''' Instance method with the same inputs, query steps, result format and "N/A" error value as
    ''' NewGroupsS; a change to one should be made to both if their results are to stay alike.
    ''' </summary>
    Private Function NewGroups2(ByVal s As String, ByVal adspath As String) As String
        ' Created outside the Try so the Catch can close it if it opened.
        Dim zCon1 As ADODB.Connection = New ADODB.Connection
        Try
            Dim zCom1 As ADODB.Command = New ADODB.Command
            Dim zGroups As String
            zGroups = String.Empty

            Dim tmpDomain As Object
            Dim ztmp1 As String
            Dim tmppath As String
            Dim tmpcmd As String
            Dim i As Integer

            '''get user's groups
            ztmp1 = s
            tmppath = adspath
            i = InStr(tmppath.ToUpper, "DC=")
            If i > 0 Then
                ' Same conversion as in NewGroupsS: everything from the first DC= on becomes a
                ' dotted, upper-case domain name.
                tmppath = Mid(tmppath, i + 3, tmppath.Length)
                tmppath = tmppath.ToUpper.Replace(",DC=", ".")
                tmpDomain = tmppath
            Else
                tmpDomain = tmppath
            End If

            zCon1.Provider = "ADsDSOObject"
            zCon1.Open("ADs Provider", "", "", -1)
            ' The user's cn goes through EscapeLdapFilter, so characters such as "(" or "*" in the
            ' name are matched literally.
            tmpcmd = "<LDAP://" & tmpDomain & ">;(cn=" & EscapeLdapFilter(ztmp1) & ");name,ADsPath,memberOf,primaryGroupID;subtree"
            zCom1.ActiveConnection = zCon1
            zCom1.CommandText = tmpcmd
            Dim zRec1 As ADODB.Recordset = zCom1.Execute
            Dim zRec2 As ADODB.Recordset

            Dim xs As ActiveDs.IADs
            Dim yName As Object
            Dim yGroups As Object
            Dim yGroup As Object
            Dim tmppos As Integer
            Dim gName As String
            Dim cName As String

            If zRec1.EOF = False Then
                zRec1.MoveFirst()

                yName = zRec1.Fields("name")

                ''''''''' get user's groups
                Try
                    ' On any error here zGroups becomes empty and the primary group lookup still
                    ' runs.
                    yGroups = zRec1.Fields("memberOf").Value
                    For Each yGroup In yGroups
                        tmppos = InStr(yGroup, ",")
                        If tmppos > 0 Then
                            gName = Mid(yGroup, 1, tmppos - 1)
                            cName = Mid(yGroup, tmppos + 1, Len(yGroup))
                            ' Removes a three-character prefix such as "CN=" from the RDN taken
                            ' before the first comma.
                            gName = Mid(gName, 4, gName.Length)
                        Else
                            gName = CStr(yGroup)
                        End If
                        If zGroups.Length > 0 Then
                            zGroups = zGroups & ","
                        End If
                        zGroups &= gName
                    Next
                Catch ex As Exception
                    zGroups = ""
                End Try

                ' Lists every group in the domain subtree; the scan below compares each group's
                ' token with the user's primaryGroupID.
                tmpcmd = "<LDAP://" & tmpDomain & ">;(objectclass=Group);distinguishedname,ADsPath,primaryGroupToken;subtree"
                zCom1.CommandText = tmpcmd
                zRec2 = zCom1.Execute
                ' No EOF check precedes this call; a failure here ends in the outer Catch with
                ' "N/A".
                zRec2.MoveFirst()
                Dim ysANR2 As Object
                Dim ygroupstmp As Object
                Dim xx As Integer
                Dim yy As Integer
                Dim ysANR4 As Object
                Dim ysANR3 As String
                Dim tmppos2 As Integer
                Dim gName2 As String
                While Not zRec2.EOF
                    'get primarygroupid
                    ysANR2 = zRec2.Fields("primaryGroupToken")
                    ygroupstmp = zRec1.Fields("primaryGroupID")
                    Try
                        xx = ysANR2.value
                        yy = ygroupstmp.value
                        ' Only an equal pair adds a name, and Exit While then stops the scan at
                        ' the first match.
                        If xx = yy Then
                            'get its group name
                            ysANR4 = zRec2.Fields("distinguishedname")
                            ysANR3 = String.Empty
                            tmppos2 = InStr(ysANR4.value, ",")
                            If tmppos2 > 0 Then
                                ysANR3 = Mid(ysANR4.value, tmppos2 + 1, Len(ysANR4.value))
                                gName2 = Mid(ysANR4.value, 1, tmppos2 - 1)
                                gName2 = Mid(gName2, 4, gName2.Length)
                                Dim zitem As System.Windows.Forms.ListViewItem
                                Dim yitem() As String = {gName2, ysANR3}
                                zitem = New ListViewItem(yitem)
                                zitem.ImageIndex = 1
                                zitem.Tag = ysANR4.value
                            Else
                                gName2 = ysANR4.value
                                Dim zitem As System.Windows.Forms.ListViewItem
                                Dim yitem() As String = {gName2, ysANR3}
                                zitem = New ListViewItem(yitem)
                                zitem.ImageIndex = 1
                                zitem.Tag = ysANR4.value
                            End If
                            If zGroups.Length > 0 Then
                                zGroups = zGroups & "," & gName2
                            Else
                                zGroups = gName2
                            End If
                            Exit While
                        End If
                        ' Advances only after a row that did not match, so a match is never
                        ' skipped over.
                        zRec2.MoveNext()
                    Catch ex As Exception
                        zRec2.MoveNext()
                    End Try

                End While
            End If
            zRec1.Close()
            zCon1.Close()

            zRec1 = Nothing
            zRec2 = Nothing
            zCom1 = Nothing
            zCon1 = Nothing
            xs = Nothing
            ' Returns the joined names, or an empty string when the user was not found.
            Return zGroups
        Catch ex As Exception
            GLobals.ZAddtolog("Error " & ex.Message & " during group enumeration")
            If (zCon1.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then zCon1.Close()
            ' Signals failure with "N/A" after logging, unlike the empty string used for a user
            ' with no groups.
            Return "N/A"
        End Try
    End Function

    ''' <summary>
    ''' Signature for passing one user's full detail set, with every value already formatted as a
    ''' string and the group list in the last parameter.
    ''' </summary>
    Public Delegate Sub UserDetailWinNTEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal LastLogoff As String, ByVal lastfailedlogin As String, ByVal badloginaddress As String, ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, ByVal passminlength As String, ByVal PassRequired As String, ByVal requniquepass As String, ByVal homedir As String, ByVal loginhours As String, ByVal LoginScript As String, ByVal workstations As String, ByVal maxlogins As String, ByVal graceloginallowed As String, ByVal graceloginsleft As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, ByVal groups As String)
    ''' <summary>
    ''' Same parameter list as UserDetailWinNTEventHandler plus a trailing Integer, TheNumber, for
    ''' the handler to use.
    ''' </summary>
    Public Delegate Sub UserDetailWinNTbEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal LastLogoff As String, ByVal lastfailedlogin As String, ByVal badloginaddress As String, ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, ByVal passminlength As String, ByVal PassRequired As String, ByVal requniquepass As String, ByVal homedir As String, ByVal loginhours As String, ByVal LoginScript As String, ByVal workstations As String, ByVal maxlogins As String, ByVal graceloginallowed As String, ByVal graceloginsleft As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, ByVal groups As String, ByVal TheNumber As Integer)
    ''' <summary>
    ''' Reduced detail set: names, state, logon, home, script, profile, storage, path and groups,
    ''' plus TheNumber.
    ''' </summary>
    Public Delegate Sub UserDetailWinNTbLEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal fullname As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal homedir As String, ByVal LoginScript As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal groups As String, ByVal TheNumber As Integer)
    ''' <summary>
    ''' Detail set without LastLogoff, badloginaddress, passminlength, requniquepass, loginhours,
    ''' maxlogins and the grace login values, with TheNumber at the end.
    ''' </summary>
    Public Delegate Sub UserDetailWinNTbSDEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal lastfailedlogin As String, ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, ByVal PassRequired As String, ByVal homedir As String, ByVal LoginScript As String, ByVal workstations As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, ByVal groups As String, ByVal TheNumber As Integer)
    ''' <summary>
    ''' Parameter list identical to UserDetailWinNTbSDEventHandler, so a method matching one
    ''' signature also matches the other.
    ''' </summary>
    Public Delegate Sub UserDetailWinNTbSEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal lastfailedlogin As String, ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, ByVal PassRequired As String, ByVal homedir As String, ByVal LoginScript As String, ByVal workstations As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, ByVal groups As String, ByVal TheNumber As Integer)
    ''' <summary>
    ''' Parameter list identical to UserDetailWinNTbEventHandler.
    ''' </summary>
    Public Delegate Sub UserDetailWinNTbSOldEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal LastLogoff As String, ByVal lastfailedlogin As String, ByVal badloginaddress As String, ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, ByVal passminlength As String, ByVal PassRequired As String, ByVal requniquepass As String, ByVal homedir As String, ByVal loginhours As String, ByVal LoginScript As String, ByVal workstations As String, ByVal maxlogins As String, ByVal graceloginallowed As String, ByVal graceloginsleft As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, ByVal groups As String, ByVal TheNumber As Integer)
    ''' <summary>
    ''' Like UserDetailWinNTbSEventHandler but with LastLogoff placed after LastLogin.
    ''' </summary>
    Public Delegate Sub UserDetailWinNTbS_OLDEventHandler(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal LastLogoff As String, ByVal lastfailedlogin As String, ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, ByVal PassRequired As String, ByVal homedir As String, ByVal LoginScript As String, ByVal workstations As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, ByVal groups As String, ByVal TheNumber As Integer)
    ''' <summary>
    ''' Detail set where zName comes before Username and BadLoginCount is an Integer while the other
    ''' values are strings.
    ''' </summary>
    Public Delegate Sub UserDetailsEventHandler(ByVal zName As String, ByVal Username As String, ByVal Fullname As String, ByVal Desc As String, ByVal adsPath As String, ByVal Enabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal LastLogoff As String, ByVal PassLastReset As String, ByVal PassRequired As String, ByVal BadLoginCount As Integer, ByVal Expires As String, ByVal LoginScript As String, ByVal Homedir As String, ByVal MaxStorage As String, ByVal hoomepage As String, ByVal ugroups As String)
    ''' <summary>
    ''' Same as UserDetailsEventHandler with a trailing Integer, TheNumber.
    ''' </summary>
    Public Delegate Sub UserDetailsbEventHandler(ByVal zName As String, ByVal Username As String, ByVal Fullname As String, ByVal Desc As String, ByVal adsPath As String, ByVal Enabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal LastLogoff As String, ByVal PassLastReset As String, ByVal PassRequired As String, ByVal BadLoginCount As Integer, ByVal Expires As String, ByVal LoginScript As String, ByVal Homedir As String, ByVal MaxStorage As String, ByVal hoomepage As String, ByVal ugroups As String, ByVal TheNumber As Integer)
    ''' <summary>
    ''' Short user summary whose last argument is an Integer named Tasknumber.
    ''' </summary>
    Public Delegate Sub UserInfoShortEventHandler(ByVal Username As String, ByVal DEVName As String, ByVal Fullname As String, ByVal desc As String, ByVal IsEnabled As String, ByVal Tasknumber As Integer)
    ''' <summary>
    ''' Short summary in the order user, domain, description, full name, disabled state and
    ''' tasknumber.
    ''' </summary>
    Public Delegate Sub UserInfoz1EventHandler(ByVal Username As String, ByVal domain As String, ByVal description As String, ByVal FUllname As String, ByVal IsDisabled As String, ByVal tasknumber As Integer)
    ''' <summary>
    ''' Parameter list identical to UserInfoz1EventHandler.
    ''' </summary>
    Public Delegate Sub UserInfozEventHandler(ByVal Username As String, ByVal domain As String, ByVal description As String, ByVal FUllname As String, ByVal IsDisabled As String, ByVal tasknumber As Integer)
    ''' <summary>
    ''' Unlike the other short summaries, IsDisabled is passed as a Boolean and the comment comes
    ''' before the full name and domain.
    ''' </summary>
    Public Delegate Sub UserInfozbEventHandler(ByVal Username As String, ByVal Usercomment As String, ByVal FUllname As String, ByVal Domain As String, ByVal IsDisabled As Boolean, ByVal TheNumber As Integer)

    'Win2000, WinXP, Win2003 (And Win7/Win2008)
    'Win2000, WinXP, Win2003 (And Win7/Win2008)
    'WinNT (NT4 only)
    'WinNTs

    'Win2000, WinXP, Win2003 (And Win7/Win2008)
    'Windows2000 (Basic)
    'Win2000, WinXP, Win2003 (And Win7/Win2008)
End Class
