''' <summary>
''' Shows and edits one Active Directory group in a dialog. On load it takes the target domain and
''' group name from shared globals, finds the group over LDAP, and fills the text boxes, the scope
''' and type radio buttons, the managed-by details, and the members and member-of lists.
''' saveGroupsettings copies the values read into private baseline fields, and writesettings
''' compares each control against that baseline so OK and Apply commit only changed attributes.
''' Adding members or parent groups goes through DmGroupAdd, which gets the group path, scope and a
''' branch flag in globals and returns its picks in the same global. GetGroupInformation must run
''' first, because it sets Group_LDAP_Path, PriGroupToken and the baseline that the write, add,
''' remove and managed-by code reads.
''' </summary>
Public Class frmDMGroups
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Domain and group name of the group being shown, copied from GLobals.mDomainGroup when the
    ''' form loads; every search root and WinNT path here is built from its domain.
    ''' </summary>
    Private GTarget As GLobals.TargetDomainGroup
    ''' <summary>
    ''' Bit flags of the groupType attribute: one scope bit, plus the security bit for security
    ''' groups, so a global security group is &amp;H2 Or &amp;H80000000.
    ''' </summary>
    Private Const ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP = &H4
    Private Const ADS_GROUP_TYPE_GLOBAL_GROUP = &H2
    Private Const ADS_GROUP_TYPE_UNIVERSAL_GROUP = &H8
    ''' <summary>
    ''' As a VB hex literal this is the Integer -2147483648, so ORing it sets only the top bit of
    ''' the value.
    ''' </summary>
    Private Const ADS_GROUP_TYPE_SECURITY_ENABLED = &H80000000
    Private Group_LDAP_Path As String
    ''' <summary>
    ''' Baseline pre-Windows 2000 name; writesettings writes sAMAccountName only when tbprew2kname
    ''' differs from it.
    ''' </summary>
    Private samAccountName As String
    Private prew2kname As String
    ''' <summary>
    ''' groupscope holds 0 for domain local, 1 for global and 2 for universal; grouptypex holds 0
    ''' for security and 1 for distribution, the same codes GetSelectedScope and GetSelectedType
    ''' return; DomainMode is the ntMixedDomain value read at load.
    ''' </summary>
    Private groupscope, grouptypex, DomainMode As Integer
    Private desc As String
    Private objectpath As String
    ''' <summary>
    ''' Primary group token from GetRid; users whose primaryGroupID equals it are listed as members,
    ''' since a primary group membership does not appear in the group's member attribute.
    ''' </summary>
    Private PriGroupToken As Integer
    Private email As String
    Private svnotes As String
    ''' <summary>
    ''' Managed-by distinguished name as stored on the group at load or after the last successful
    ''' save; an empty string when none is set.
    ''' </summary>
    Private svManagedBy As String = ""
    Private cuManagedBy As String = ""

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Functions"
    Private Function GetADSPathFromWinnt(ByVal path As String, ByVal objname As String) As String
        Dim strPath As String
        Dim dsearch As System.DirectoryServices.DirectorySearcher
        Dim sresults As System.DirectoryServices.SearchResult
        strPath = "LDAP://" & path
        dsearch = New DirectoryServices.DirectorySearcher(strPath)
        With dsearch
            .SearchRoot.Path = strPath
            .PageSize = 1000
            ' The logon name is matched, which is unique within the domain.
            .Filter = "(&(sAMAccountName=" & EscapeLdapFilter(objname) & "))"
            sresults = .FindOne()
            If Not (sresults Is Nothing) Then
                Dim de As System.DirectoryServices.DirectoryEntry
                de = New System.DirectoryServices.DirectoryEntry(sresults.Path)
                GetADSPathFromWinnt = de.Path
            Else
                GetADSPathFromWinnt = ""
            End If
        End With
    End Function
    ''' <summary>
    ''' Lists the Domain Users group through the WinNT provider instead of the member attribute. A
    ''' member name ending in "$" is looked up by cn without the "$" to learn its directory class:
    ''' for "PC01$", if ObjectType("PC01") returns "computer", the row shows "PC01" with class
    ''' computer; otherwise it keeps "PC01$" and the WinNT class. Each row's tag is the LDAP path
    ''' found by sAMAccountName, or an empty string.
    ''' </summary>
    Private Sub GetDomUsers()
        Dim u As ActiveDs.IADs
        Dim doMem As ActiveDs.IADsGroup
        Dim f As String
        Dim shortcut As String
        Dim itm As ListViewItem
        Dim members, temp As String
        Dim strAttr() As String
        Dim objtyp As String
        Dim lpth As String
        Dim ocl As String
        Dim Group As String = "WinNT://" & GTarget.domain & "/Domain Users"
        Dim SGroup As String = "Domain Users"
        ' GetObject binds the WinNT group through ADSI; Members() enumerates each member as an
        ' IADs object with Name and Class.
        doMem = GetObject(Group)
        For Each u In doMem.Members()
            f = u.Name
            shortcut = u.Name
            objtyp = u.Class
            ' Mid with start f.Length and length 1 takes the last character of the name.
            If Mid(f, f.Length, 1) = "$" Then
                f = Mid(f, 1, f.Length - 1)
                ' A failed or empty lookup leaves the row with the original "$" name and the class
                ' reported by WinNT.
                Try
                    ocl = ObjectType(f)
                    If ocl.Length > 0 Then
                        objtyp = ocl
                        shortcut = f
                    End If
                Catch ex As Exception
                End Try
            End If

            ' The unstripped name is passed, so a computer is matched by its sAMAccountName, which
            ' includes the trailing "$".
            lpth = GetADSPathFromWinnt(GTarget.domain, u.Name)
            strAttr = New String(1) {shortcut, objtyp}
            itm = New ListViewItem(strAttr)
            ' Icon indexes here are group 1, user 2, computer 4 and anything else 3; AddToLVMems
            ' uses a different mapping for the same list.
            Select Case objtyp.ToUpper
                Case "GROUP"
                    itm.ImageIndex = 1
                Case "USER"
                    itm.ImageIndex = 2
                Case "COMPUTER"
                    itm.ImageIndex = 4
                Case Else
                    itm.ImageIndex = 3
            End Select
            itm.Tag = lpth


            lvmembers.Items.Add(itm)
        Next
    End Sub
    ''' <summary>
    ''' Returns the schema class name, such as "user", "group" or "computer", of the first object in
    ''' the domain whose cn equals ObjectName, or an empty string when nothing matches.
    ''' </summary>
    Private Function ObjectType(ByVal ObjectName As String) As String
        Dim strPath As String
        Dim dsearch As System.DirectoryServices.DirectorySearcher
        Dim sresults As System.DirectoryServices.SearchResult
        strPath = "LDAP://" & GTarget.domain
        dsearch = New DirectoryServices.DirectorySearcher(strPath)
        With dsearch
            .SearchRoot.Path = strPath
            .PageSize = 1000
            .Filter = "(&(cn=" & EscapeLdapFilter(ObjectName) & "))"
            sresults = .FindOne()
            If Not (sresults Is Nothing) Then
                Dim de As System.DirectoryServices.DirectoryEntry
                de = New System.DirectoryServices.DirectoryEntry(sresults.Path)
                ObjectType = de.SchemaClassName
            Else
                ObjectType = ""
            End If
        End With
    End Function
    ''' <summary>
    ''' Writes each changed attribute with its own CommitChanges, so one rejected value does not
    ''' block the others. After a failure the entry is reopened from ldappath so that the rejected
    ''' value, still pending in the cached property collection, is not sent again by the next
    ''' commit. The baseline is refreshed only when no write failed, so a second Apply retries
    ''' whatever failed.
    ''' </summary>
    Private Sub writesettings()
        Dim d As DirectoryServices.DirectoryEntry
        Dim savegp As Object
        Dim ldappath As String
        Dim newscope, newgrtype As Integer
        Dim writeFailed As Boolean = False


        ldappath = Group_LDAP_Path
        d = New DirectoryServices.DirectoryEntry(ldappath)

        ' Every comparison is against the baseline fields, not against the directory, so a value
        ' changed by someone else since load is overwritten only if the control was also edited.
        If desc <> tbdesc.Text Then
            Try
                d.Properties("description").Value = tbdesc.Text
                d.CommitChanges()
            Catch ex As Exception
                d = New DirectoryServices.DirectoryEntry(ldappath)
                writeFailed = True
                MsgBox("Error setting the Description " & ex.Message)
            End Try
        End If
        If email <> tbemail.Text Then
            Try
                d.Properties("mail").Value = tbemail.Text
                d.CommitChanges()
            Catch ex As Exception
                d = New DirectoryServices.DirectoryEntry(ldappath)
                writeFailed = True
                MsgBox("Error setting the email: " & ex.Message)
            End Try
        End If
        ' Unlike the other blocks, this Try also covers the comparison; the effect on a write
        ' failure is the same.
        Try
            If (svnotes <> tbnotes.Text) Then
                d.Properties("info").Value = tbnotes.Text
                d.CommitChanges()
            End If
        Catch ex As Exception
            d = New DirectoryServices.DirectoryEntry(ldappath)
            writeFailed = True
            MsgBox("Error setting notes: " & ex.Message)
        End Try
        If samAccountName <> tbprew2kname.Text Then
            Try
                d.Properties("sAMAccountName").Value = tbprew2kname.Text
                d.CommitChanges()
            Catch ex As Exception
                d = New DirectoryServices.DirectoryEntry(ldappath)
                writeFailed = True
                MsgBox("Error setting PreWindows 2000 Name: " & ex.Message)
            End Try
        End If
        ' Both values use the same codes as groupscope and grouptypex, so an unchanged radio
        ' selection skips the groupType write.
        newscope = GetSelectedScope()
        newgrtype = GetSelectedType()
        ' groupType is always written whole, as one scope bit ORed with the security bit when
        ' security is chosen: scope 1 with type 0 gives &H2 Or &H80000000, that is &H80000002;
        ' scope 2 with type 1 gives &H8.
        If (groupscope <> newscope) Or (grouptypex <> newgrtype) Then
            Select Case newscope
                Case 0
                    savegp = savegp Or ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP
                Case 1
                    savegp = savegp Or ADS_GROUP_TYPE_GLOBAL_GROUP
                Case 2
                    savegp = savegp Or ADS_GROUP_TYPE_UNIVERSAL_GROUP
            End Select
            Select Case newgrtype
                Case 0
                    savegp = savegp Or ADS_GROUP_TYPE_SECURITY_ENABLED
            End Select
            ' The directory may refuse a scope or type change for the current membership; the
            ' catch below turns that into a message and marks the save as failed.
            Try
                d.Properties("grouptype").Value = savegp
                d.CommitChanges()
            Catch ex As Exception
                d = New DirectoryServices.DirectoryEntry(ldappath)
                writeFailed = True
                ' For a scope change to local or global the message is inferred from the scope
                ' being set. Other failures show the directory's message.
                If groupscope = newscope Then
                    MsgBox("Unable to change the group type: " & ex.Message)
                Else
                    Select Case newscope
                        Case 0
                            MsgBox("Unable to process this change.  A local group can only be a member of other local groups")
                        Case 1
                            MsgBox("Global Groups can not contain universal groups")
                        Case Else
                            MsgBox("Unable to change the group scope: " & ex.Message)
                    End Select
                End If

            End Try

        End If

        If (svManagedBy.toUpper <> cuManagedBy.toUpper) Then
            Try
                d.Properties("managedBy").Value = Mid(cuManagedBy, 8, cuManagedBy.length)
                d.CommitChanges()
            Catch ex As Exception
                writeFailed = True
                MsgBox("Unable to set property ManagedBy:" & ex.message)
            End Try
        End If
        ' When every write succeeded, makes the values just written the new baseline, so a second
        ' Apply writes only later edits.
        If Not writeFailed Then Call saveGroupsettings()

    End Sub
    ''' <summary>
    ''' Maps the scope radio buttons to 0, 1 or 2; with none checked the function returns the
    ''' Integer default 0.
    ''' </summary>
    Private Function GetSelectedScope() As Integer
        If ds0.Checked Then
            GetSelectedScope = 0
        ElseIf ds1.Checked Then
            GetSelectedScope = 1
        ElseIf ds2.Checked Then
            GetSelectedScope = 2
        Else

        End If
    End Function
    ''' <summary>
    ''' Any state other than gt0 checked counts as distribution, code 1.
    ''' </summary>
    Private Function GetSelectedType() As Integer
        If gt0.Checked Then
            GetSelectedType = 0
        Else
            GetSelectedType = 1
        End If
    End Function
    ''' <summary>
    ''' Copies the current control values into the baseline fields that writesettings compares
    ''' against. It runs at the end of every GetGroupInformation call and after a save in which no
    ''' write failed. Both prew2kname and samAccountName take the pre-Windows 2000 text; groupscope
    ''' is left as it was when no scope button is checked.
    ''' </summary>
    Private Sub saveGroupsettings()
        desc = tbdesc.Text
        email = tbemail.Text
        prew2kname = tbprew2kname.Text
        samAccountName = tbprew2kname.Text
        svnotes = tbnotes.Text
        If gt0.Checked Then
            grouptypex = 0
        Else
            grouptypex = 1
        End If
        If ds0.Checked Then
            groupscope = 0
        ElseIf ds1.Checked Then
            groupscope = 1
        ElseIf ds2.Checked Then
            groupscope = 2
        End If
        ' After a save the chosen manager becomes the baseline, so a later Apply does not write
        ' managedBy again.
        svManagedBy = cuManagedBy
        'save the original managed by fields
    End Sub
    ''' <summary>
    ''' Loads the group in a fixed order: domain mode, group search, builtin check, path reduction,
    ''' text fields, scope and type, member lists, managed-by, dates and USNs, then the baseline.
    ''' EnumGroups needs Group_LDAP_Path and PriGroupToken, and ShowManagedBy needs Group_LDAP_Path,
    ''' so those are set before the calls. Button1 runs it again, which discards unsaved edits.
    ''' </summary>
    Private Sub GetGroupInformation()
        Dim xg As System.DirectoryServices.DirectoryEntry
        Dim e As System.DirectoryServices.SearchResult
        Dim ds As System.DirectoryServices.DirectorySearcher
        Dim strPath As String
        Dim gtype As Long
        Dim sgt, grdomusers As String
        Dim objdom As System.DirectoryServices.DirectoryEntry
        Dim strAttributes() As String
        Dim gtdecode As String
        Dim attprops As System.DirectoryServices.ResultPropertyCollection
        Dim ldappathx As String
        Dim dombuiltin As Integer
        Dim objectcategory As String
        Dim o As System.DirectoryServices.DirectoryEntry
        strPath = "LDAP://" & GTarget.domain
        Dim GroupName As String = GTarget.GroupName
        Dim strText As String
        Dim strTemp As String
        Dim args As Integer
        Dim DesNotes As String
        Dim EmailAdd As String
        Dim InfoNotes As String
        Dim PreW2kName As String
        Dim createdate As DateTime
        Dim modifydate As DateTime
        Dim manBy As String
        'Here we are going to get the mode of the domain
        lvmembers.Items.Clear()
        Try
            objdom = New DirectoryServices.DirectoryEntry(strPath)
            ' ntMixedDomain non-zero means a mixed-mode domain: the global run mode is set to 0
            ' and the universal scope button is disabled; zero sets the mode to 1.
            DomainMode = objdom.Invoke("Get", "ntMixedDomain")
            If DomainMode <> 0 Then
                GLobals.GroupDomRunningMode = 0
                ds2.Enabled = False
            Else
                GLobals.GroupDomRunningMode = 1
            End If

        Catch ex As Exception
        End Try
        ds = New DirectoryServices.DirectorySearcher(strPath)
        ds.PageSize = 1000
        ds.SearchRoot.Path = "LDAP://" & GTarget.domain
        ' Requires both objectCategory and objectClass to be group, with the cn escaped; FindOne
        ' returns the first match only.
        ds.Filter = "(&(objectCategory=group)(objectClass=group)(cn=" & EscapeLdapFilter(GroupName) & "))"
        e = ds.FindOne()
        If Not (e Is Nothing) Then
            xg = e.GetDirectoryEntry()
            System.Windows.Forms.Application.DoEvents()
            strTemp = e.Path
            Try
                ' A group whose parent container is of class builtinDomain gets its scope, type
                ' and member-of add and remove buttons disabled and the lbnobuiltin label shown; a
                ' failure reading the parent leaves the controls as they are.
                If xg.Parent.SchemaClassName.ToUpper = "BUILTINDOMAIN" Then
                    DS0.Enabled = False
                    DS1.Enabled = False
                    DS2.Enabled = False
                    GT1.Enabled = False
                    GT0.Enabled = False
                    bnaddmo.Enabled = False
                    bnremmo.Enabled = False
                    lbnobuiltin.Visible = True
                End If
            Catch ex As Exception
            End Try
            Group_LDAP_Path = e.Path
            Try
                strText = Mid(Group_LDAP_Path, 8, Group_LDAP_Path.Length)
                args = InStr(strText.ToUpper, "CN=")
                If args <> 1 Then
                    strText = Mid(strText, args, strText.Length)
                    Group_LDAP_Path = "LDAP://" & strText
                End If
            Catch ex As Exception
            End Try
            attprops = e.Properties
            strTemp = e.Path
            strTemp = Mid(strTemp, 8, strTemp.Length)
            objectpath = strTemp
            lbobjectpath.Text = objectpath
            xg = New System.DirectoryServices.DirectoryEntry(e.Path)
            grdomusers = xg.Properties("cn").Value
            ' Computed before EnumGroups runs below, because GetUsersWhosePrimaryGroupIsMe reads
            ' PriGroupToken.
            PriGroupToken = GetRid(GTarget.GroupName, xg.Path, GTarget.domain)
            Me.Text = grdomusers

            objectcategory = xg.Properties("objectCategory").Value
            ' Each optional attribute is read in its own Try, so a failure on one leaves the
            ' others filled; a failed description or mail read blanks its box, while a failed info
            ' read leaves tbnotes as it was.
            Try
                DesNotes = xg.Properties("description").Value
                tbdesc.Text = DesNotes
            Catch ex As Exception
                tbdesc.Text = ""
            End Try
            Try
                EmailAdd = xg.Properties("mail").Value
                tbemail.Text = EmailAdd
            Catch ex As Exception
                tbemail.Text = ""
            End Try
            Try
                InfoNotes = xg.Properties("info").Value
                tbnotes.Text = InfoNotes
            Catch ex As Exception
            End Try
            ' ShowGroupType sets the radio buttons from the flags; GroupType turns the same flags
            ' into text.
            gtype = xg.Properties("grouptype").Value
            Call ShowGroupType(gtype)
            sgt = GroupType(gtype)
            System.Windows.Forms.Application.DoEvents()
            EnumGroups()
            PreW2kName = xg.Properties("sAMAccountName").Value
            tbprew2kname.Text = PreW2kName
            dombuiltin = xg.Properties("builtinDomain").Value
            Call ShowManagedBy()
            lbclass.Text = xg.SchemaClassName.ToUpper
            Try
                ' whenCreated and whenChanged come back as UTC DateTime values, converted here to
                ' the machine's local time zone for display.
                createdate = xg.Properties("whenCreated").Value
                Dim timeZone As System.TimeZone = _
     System.TimeZone.CurrentTimeZone
                Dim localTime As DateTime
                With timeZone
                    localTime = .ToLocalTime(createdate)
                End With
                lbCreated.Text = localTime.ToString
            Catch ex As Exception
            End Try
            Try
                modifydate = xg.Properties("whenChanged").Value
                Dim timeZone As System.TimeZone = _
     System.TimeZone.CurrentTimeZone
                Dim localTime As DateTime
                With timeZone
                    localTime = .ToLocalTime(modifydate)
                End With
                lbModified.Text = localTime.ToString
            Catch ex As Exception
            End Try
            Try
                Dim valxy As ActiveDs.LargeInteger
                valxy = xg.Properties("usnCreated").Value
                ' A USN is a 64-bit LargeInteger split into two 32-bit halves; the low half is
                ' masked to its unsigned value before adding HighPart times 2^32. HighPart 1 with
                ' LowPart 5 gives 4294967301, and HighPart 0 with LowPart -1 gives 4294967295.
                lboriginalUSN.Text = (valxy.HighPart * 4294967296L + (valxy.LowPart And &HFFFFFFFFL)).ToString()
            Catch ex As Exception
                lboriginalUSN.Text = "N/A"
            End Try
            'usnChanged
            Try
                Dim valx As ActiveDs.LargeInteger
                valx = xg.Properties("usnChanged").Value
                lbCurrentUSN.Text = (valx.HighPart * 4294967296L + (valx.LowPart And &HFFFFFFFFL)).ToString()
            Catch ex As Exception
                lbCurrentUSN.Text = "N/A"
            End Try

        Else
            ' When the group is not found the dialog result is set to Cancel, but
            ' saveGroupsettings below still records the blank controls as the baseline.
            MsgBox("Unable to locate group " & groupname & " in domain " & GTarget.Domain)
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        saveGroupsettings()
    End Sub
    ''' <summary>
    ''' Checks the scope button for each scope bit present; a local group disables the global button
    ''' and a global group disables the local one, while a universal group leaves both enabled. For
    ''' &amp;H80000004 the local button is checked, the global one disabled and the security button
    ''' checked.
    ''' </summary>
    Private Sub ShowGroupType(ByVal i As Long)

        If (i And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) <> 0 Then
            ds0.Checked = True
            ds1.Enabled = False
        Else
            ds1.Enabled = True
        End If
        If (i And ADS_GROUP_TYPE_GLOBAL_GROUP) <> 0 Then
            ds1.Checked = True
            ds0.Enabled = False
        Else
            ds0.Enabled = True
        End If
        If (i And ADS_GROUP_TYPE_UNIVERSAL_GROUP) <> 0 Then
            ds2.Checked = True
        End If
        If (i And ADS_GROUP_TYPE_SECURITY_ENABLED) <> 0 Then
            gt0.Checked = True
        Else
            gt1.Checked = True
        End If


    End Sub
    ''' <summary>
    ''' Builds a text of one word per flag, each followed by a space: &amp;H80000002 gives "Global
    ''' Security " and &amp;H8 gives "Universal Distribution ".
    ''' </summary>
    Private Function GroupType(ByVal i As Long) As String
        Dim Text As String = String.Empty
        If (i And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) <> 0 Then
            Text &= "DomLocal "
        End If
        If (i And ADS_GROUP_TYPE_GLOBAL_GROUP) <> 0 Then
            Text &= "Global "
        End If
        If (i And ADS_GROUP_TYPE_UNIVERSAL_GROUP) <> 0 Then
            Text &= "Universal "
        End If
        If (i And ADS_GROUP_TYPE_SECURITY_ENABLED) <> 0 Then
            Text &= "Security "
        Else
            Text &= "Distribution "
        End If
        GroupType = Text
    End Function
    ''' <summary>
    ''' Escapes the characters with special meaning in an LDAP filter as a backslash and two hex
    ''' digits, so a name is matched literally: "R&amp;D (old)" becomes "R&amp;D \28old\29". Nothing
    ''' gives an empty string.
    ''' </summary>
    Private Function EscapeLdapFilter(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder
        Dim ch As Char
        For Each ch In value
            Select Case ch
                Case "\"c
                    sb.Append("\5c")
                Case "*"c
                    sb.Append("\2a")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                Case ControlChars.NullChar
                    sb.Append("\00")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function
#End Region
    ''' <summary>
    ''' GTarget must be set before GetGroupInformation, which builds every path from it.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GTarget = GLobals.mDomainGroup
        GetGroupInformation()
    End Sub
    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        If Me.Modal = True Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' The dialog closes after writesettings even when some writes failed; each failure has already
    ''' been shown in its own message.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click
        Call writesettings()
        If Me.Modal = True Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Reloads everything from the directory, replacing unsaved edits and resetting the baseline.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Call GetGroupInformation()
    End Sub
    Private Sub bnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnApply.Click
        Call writesettings()
    End Sub

    ''' <summary>
    ''' Every text change, key and focus event puts objectpath back, so any typed change to the path
    ''' box is undone at once.
    ''' </summary>
    Private Sub lbobjectpath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbobjectpath.TextChanged
        lbobjectpath.Text = objectpath
    End Sub
    Private Sub lbobjectpath_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lbobjectpath.KeyUp
        lbobjectpath.Text = objectpath
    End Sub

    Private Sub lbobjectpath_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lbobjectpath.KeyDown
        lbobjectpath.Text = objectpath
    End Sub

    Private Sub lbobjectpath_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbobjectpath.LostFocus
        lbobjectpath.Text = objectpath
    End Sub

    Private Sub lbobjectpath_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbobjectpath.GotFocus
        lbobjectpath.Text = objectpath
    End Sub

    ''' <summary>
    ''' Adds this group to other groups. DmGroupAdd gets branch 1, this group's path and scope in
    ''' globals, and on OK returns semicolon-separated "domain\name" entries in DomGroupGroups. Each
    ''' entry is resolved by GetLDAPPath, skipped if already in the member-of list, and this group's
    ''' DN is added to that group's member attribute. Failures are reported per entry, and
    ''' EnumGroups then reloads both lists from the directory.
    ''' </summary>
    Private Sub bnaddmo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnaddmo.Click
        Dim r As DialogResult
        Dim d As DmGroupAdd
        GLobals.DMGroupsToAdd = String.Empty
        GLobals.DMGroupsBranch = 1 'change from users to groups
        GLobals.DomGroupGroups = Group_LDAP_Path
        GLobals.DMGroupScope = GroupScope
        d = New dmgroupadd
        r = d.ShowDialog(Me)
        If r = Windows.Forms.DialogResult.OK Then
            Dim ds As System.DirectoryServices.DirectoryEntry
            Dim ldapn As String
            Dim Members As String
            ds = New DirectoryServices.DirectoryEntry(Group_LDAP_Path)
            ' Split keeps empty pieces, such as the last one in "corp\Sales;corp\HR;", and the
            ' length check skips them.
            Dim m() As String = (GLobals.DomGroupGroups).Split(";")
            Dim n As Integer
            For n = 0 To m.Length - 1
                If m(n).Length > 0 Then
                    Dim s() As String
                    Dim o As Object
                    ' The part before the backslash is the domain and the part after it the cn
                    ' that GetLDAPPath searches for.
                    s = m(n).Split("\")
                    o = GetLDAPPath(s(0), s(1))
                    If NotADupeM2(CType(o, String)) = False Then
                        Try
                            Dim ldapr, f As String
                            Dim p As Object
                            Dim i As Integer
                            Dim q, rd As DirectoryServices.DirectoryEntry
                            ldapr = "LDAP://" & o
                            f = Mid(Group_LDAP_Path, 8, Group_LDAP_Path.Length)
                            q = New System.DirectoryServices.DirectoryEntry(ldapr)
                            If InStr(f.ToUpper, "CN=") <> 1 Then
                                i = InStr(f.ToUpper, "CN=")
                                If i > 0 Then
                                    f = Mid(f, i, f.Length)

                                End If
                            End If
                            q.Properties("member").Add(f)
                            q.CommitChanges()
                            ' Mid from position 4 drops the "CN=" of the entry's Name, so
                            ' "CN=Sales" shows as "Sales".
                            AddToLVMemof(Mid(q.Name, 4, q.Name.Length), q.Path, q.SchemaClassName)
                        Catch pe As Exception
                            MsgBox("Error adding " & m(n) & " to " & GTarget.GroupName & " " & pe.Message)
                        End Try
                    End If
                End If
            Next
            Call EnumGroups()
        End If
    End Sub
    ''' <summary>
    ''' A path without "://" is returned unchanged.
    ''' </summary>
    Private Function FixAdsPath(ByVal Inpath As String) As String
        Dim result() As String
        Dim afterstr, tempp As String
        Dim inx As Integer
        tempp = Inpath
        inx = InStr(tempp, "://")
        If inx > 0 Then
            tempp = Mid(tempp, inx + 3, tempp.Length)
        Else
            FixAdsPath = Inpath
            Exit Function
        End If
        result = tempp.Split("/")
    End Function

    ''' <summary>
    ''' Lists members through the WinNT provider, using each member's class for the icon and its
    ''' ADsPath as the row's tag.
    ''' </summary>
    Private Sub EnumGroups2()
        Dim u As ActiveDs.IADs
        Dim doMem As ActiveDs.IADs
        Dim members As String
        Dim strAttr() As String
        Dim Ugroup As String
        Dim itm As ListViewItem
        Dim DsD As String
        Dim f As String
        Dim DoomLogon As String = GTarget.Domain
        Dim DomGroup As String = GTarget.groupname
        Ugroup = "WinNT://" & DoomLogon & "/" & DomGroup
        doMem = GetObject(Ugroup)
        For Each doMem In CObj(doMem).Members
            strAttr = New String(1) {doMem.Name, FixAdsPath(doMem.ADsPath)}
            itm = New ListViewItem(strAttr)
            Select Case doMem.Class.ToUpper
                Case "GROUP"
                    itm.ImageIndex = 1
                Case "USER"
                    itm.ImageIndex = 2
                Case "COMPUTER"
                    itm.ImageIndex = 4
                Case Else
                    itm.ImageIndex = 3
            End Select


            itm.Tag = doMem.ADsPath
            lvmembers.Items.Add(itm)
        Next
    End Sub
    ''' <summary>
    ''' Adds a row to the member-of list: the name, a display path from FixLDAPPath, and the full
    ''' LDAP path as the tag that NotADupeM2 and bnremmo read.
    ''' </summary>
    Private Sub AddToLVMemof(ByVal name As String, ByVal Path As String, ByVal Classname As String)
        Dim itm As ListViewItem
        Dim strAttr() As String

        strAttr = New String(1) {name, FixLDAPPath(Path)}
        itm = New ListViewItem(strAttr)
        Select Case Classname.ToUpper
            Case "GROUP"
                itm.ImageIndex = 0
            Case "USER"
                itm.ImageIndex = 2
            Case "COMPUTER"
                itm.ImageIndex = 4
            Case Else
                itm.ImageIndex = 3
        End Select
        itm.Tag = Path


        lvmemberof.Items.Add(itm)
    End Sub
    ''' <summary>
    ''' Adds a row to the members list with the full path as tag; icons are user 0, group 1,
    ''' computer 2 and anything else 3.
    ''' </summary>
    Private Sub AddToLVMems(ByVal name As String, ByVal Path As String, ByVal Classname As String)
        Dim itm As ListViewItem
        Dim strAttr() As String

        strAttr = New String(1) {name, FixLDAPPath(Path)}
        itm = New ListViewItem(strAttr)
        Select Case Classname.ToUpper
            Case "GROUP"
                itm.ImageIndex = 1
            Case "USER"
                itm.ImageIndex = 0
            Case "COMPUTER"
                itm.ImageIndex = 2
            Case Else
                itm.ImageIndex = 3
        End Select
        itm.Tag = Path


        lvmembers.Items.Add(itm)
    End Sub
    ''' <summary>
    ''' Rebuilds both lists from the directory. A group named like Domain Users goes through
    ''' GetDomUsers; any other group lists its member attribute and then the users whose primary
    ''' group it is. The memberOf attribute then fills the member-of list.
    ''' </summary>
    Private Sub EnumGroups()
        Dim a, attributes, result As String
        Dim v As Object
        Dim doMem As ActiveDs.IADs
        Dim DoomLogon, temp, members, memberof As String
        Dim DStatus As String
        Dim grt As String
        Dim itm As ListViewItem
        Dim strAttr() As String
        Dim lastname As String
        Dim dd As System.DirectoryServices.DirectoryEntry
        Dim DomGroup As String = GTarget.GroupName
        DoomLogon = GTarget.Domain
        Dim groupname As String
        Dim ldpath As String
        Dim lpathx As String
        Dim groupentry As System.DirectoryServices.DirectoryEntry
        Dim memberEntity As System.DirectoryServices.DirectoryEntry
        lvmembers.Items.Clear()
        lvmemberof.Items.Clear()
        groupentry = New System.DirectoryServices.DirectoryEntry(Group_LDAP_Path)
        ' The match is a case-insensitive substring test, so "Old Domain Users" also takes the
        ' WinNT path.
        If (InStr(DomGroup.ToUpper, "DOMAIN USERS") > 0) Then
            'call a special enumations for tihs
            GetDomUsers()
        Else
            Try
                v = groupentry.Properties("member").Value
                ' The property value is an array for several values and a single value for one.
                ' A member that cannot be read is listed by its DN; any other failure here is swallowed.
                If IsArray(v) Then
                    For Each x As Object In v
                        lpathx = "LDAP://" & x
                        Try
                            dd = New DirectoryServices.DirectoryEntry(lpathx)
                            Call AddToLVMems(Mid(dd.name, 4, dd.name.Length), dd.Path, dd.SchemaClassName.ToUpper)
                        Catch memberEx As Exception
                            Call AddToLVMems(CStr(x), lpathx, "")
                        End Try
                    Next
                Else
                    'we have 1 member
                    lpathx = "LDAP://" & v
                    memberEntity = New DirectoryServices.DirectoryEntry(lpathx)
                    Call AddToLVMems(Mid(memberEntity.name, 4, memberEntity.name.Length), memberEntity.Path, memberEntity.SchemaClassName.ToUpper)
                End If
            Catch ex As Exception
            End Try
            'Here we will search for the users who have this as their primary Group
            Call GetUsersWhosePrimaryGroupIsMe()
        End If
        temp = String.Empty 'Memberof
        lvmemberof.Items.Clear()
        Try
            ' memberOf follows the same array or single-value rule as member; any failure stops
            ' filling the list where it is and is otherwise ignored.
            v = groupentry.Properties("memberOf").Value
            If IsArray(v) Then
                'We have one or more groups this group is a member of
                For Each x As Object In groupentry.Properties("memberOf").Value
                    lpathx = "LDAP://" & x
                    dd = New DirectoryServices.DirectoryEntry(lpathx)
                    Call AddToLVMemof(Mid(dd.name, 4, dd.name.Length), dd.Path, dd.SchemaClassName.ToUpper)
                    ' DoEvents keeps the dialog responsive while each parent group entry is bound
                    ' one at a time.
                    System.Windows.Forms.Application.DoEvents()
                Next
                If temp.Length > 0 Then
                    temp = Mid(temp, 1, temp.Length - 1)
                End If
            Else
                lpathx = "LDAP://" & v
                memberEntity = New DirectoryServices.DirectoryEntry(lpathx)
                Call AddToLVMemof(Mid(memberEntity.name, 4, memberEntity.name.Length), memberEntity.Path, memberEntity.SchemaClassName.ToUpper)
            End If


        Catch ex As Exception
            temp = "-"
        End Try
    End Sub
    Private Sub EnumGroupsMemberOf()

    End Sub
    Private Function NotADupeM2(ByVal Grname As String) As Boolean
        Dim i As Integer
        For i = 0 To lvmemberof.Items.Count - 1
            ' Compares the path stored in each item's tag, ignoring case.
            If CStr(lvmemberof.Items(i).Tag).ToUpper = "LDAP://" & Grname.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Same test against the members list, whose tags hold the full LDAP path of each member.
    ''' </summary>
    Private Function NotADupeM1(ByVal Grname As String) As Boolean
        Dim i As Integer
        For i = 0 To lvmembers.Items.Count - 1
            If lvmembers.Items(i).Tag.ToUpper = "LDAP://" & Grname.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the primaryGroupToken of the group at adsPath, or 0 when no group matches. The path
    ''' is reduced to its distinguished name the same way as Group_LDAP_Path; then an ADO query
    ''' through the ADsDSOObject provider lists every group under the domain, and the rows are
    ''' scanned until one's distinguishedname equals that name.
    ''' </summary>
    Private Function GetRid(ByVal samAccountName As String, ByVal adsPath As String, ByVal DomName As String) As Integer
        'This funtion will get the primary group token for the group
        Dim groupname, temp, HoldValue As String
        Dim y, z, i As Integer
        Dim mFoundGroup As Boolean
        Dim dm As ActiveDs.IADs
        Dim cnn As New ADODB.Connection, cmd As New ADODB.Command, rs, rs2 As ADODB.Recordset
        Dim rx, dx As Object
        Dim Compare As Boolean
        Dim Retval As Integer = 0
        Dim temp2 As String
        Dim x As Integer
        Dim sortby, cnnstr, cmdstr As String
        temp2 = adsPath
        x = InStr(temp2, "://")
        If (x > 0) Then
            temp2 = Mid(temp2, x + 3, temp2.Length)
            x = InStr(temp2.ToUpper, "CN=")
            If x <> 1 Then
                temp2 = Mid(temp2, x, temp2.Length)
            End If
        End If
        cnn = CreateObject("ADODB.Connection")
        cmd = CreateObject("ADODB.Command")
        cnn.Provider = "ADsDSOObject"
        cnn.Open("Active Directory Provider")
        cmd.ActiveConnection = cnn
        Dim dsq As String
        dsq = dsq & "(sAMAaccountName=" & samAccountName & ")"
        ' The ADSI query text takes four parts separated by semicolons: search base, filter,
        ' attribute list and search scope.
        cmdstr = "<LDAP://" & DomName & ">;(objectclass=Group);" & "distinguishedname,ADsPath,primaryGroupToken" & ";subtree"
        cmd.CommandText = cmdstr
        rs = cmd.Execute
        While Not rs.EOF
            rx = rs.Fields("PrimaryGroupToken")
            dx = rs.Fields("distinguishedname")
            If dx.value = temp2 Then
                Retval = CInt(rx.value)
                Exit While
            End If
            rs.MoveNext()
        End While
        rs.Close()
        cnn.Close()
        rs = Nothing
        rs2 = Nothing
        cmd = Nothing
        cnn = Nothing
        dm = Nothing
        Return Retval
    End Function
    Private Function FixLDAPPath(ByVal s As String) As String
        Dim temp As String
        Dim Result() As String
        Dim i As Integer
        temp = s
        temp = Mid(temp, 8, temp.Length)
        Result = temp.Split(",")
        Dim domp, fnn As String
        domp = GTarget.Domain & "\"
        Dim t As Integer
        fnn = String.Empty
        For t = 1 To Result.Length - 1
            If InStr(Result(t).ToUpper, "DC=") = 0 Then
                If fnn.Length > 0 Then
                    fnn &= "\"
                End If
                fnn &= Mid(Result(t), 4, Result(t).Length)
            End If
        Next
        FixLDAPPath = domp & fnn
    End Function
    ''' <summary>
    ''' Adds every user whose primaryGroupID equals PriGroupToken to the members list; the result
    ''' collection is disposed in Finally even when binding an entry throws.
    ''' </summary>
    Private Sub GetUsersWhosePrimaryGroupIsMe()
        Dim lpath As String
        Dim dirs As System.DirectoryServices.DirectorySearcher
        Dim coll As System.DirectoryServices.SearchResultCollection
        Dim Sr As System.DirectoryServices.SearchResult
        Dim de As System.DirectoryServices.DirectoryEntry
        lpath = Group_LDAP_Path
        dirs = New System.DirectoryServices.DirectorySearcher("LDAP://" & GTarget.domain)
        With dirs
            .SearchRoot.Path = "LDAP://" & GTarget.domain
            .PageSize = 1000
            .Filter = "(&(objectclass=user)(primaryGroupID=" & PriGroupToken & "))"
            coll = .FindAll()
            If Not (coll Is Nothing) Then
                Try
                    For Each Sr In coll
                        de = New DirectoryServices.DirectoryEntry(Sr.Path)
                        Call AddToLVMems(Mid(de.name, 4, de.name.Length), de.Path, de.SchemaClassName.ToUpper)

                    Next
                Finally
                    coll.Dispose()
                End Try
            End If
        End With

    End Sub

    ''' <summary>
    ''' Adds members to this group. DmGroupAdd gets branch 0, this group's path and scope in
    ''' globals, and returns "domain\name" entries in DomGroupGroups. An entry that GetLDAPPath
    ''' cannot resolve, or that is already listed, is skipped; others are added to this group's
    ''' member attribute with one commit each, and EnumGroups then reloads the lists.
    ''' </summary>
    Private Sub bnAddm1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAddm1.Click
        Dim r As DialogResult
        Dim d As dmgroupadd

        GLobals.DomGroupGroups = Group_LDAP_Path
        GLobals.DMGroupScope = groupscope
        GLobals.DMGroupsBranch = 0
        Try
            d = New DmGroupAdd
            r = d.ShowDialog()
            If r = System.Windows.Forms.DialogResult.OK Then
                Dim ds As System.DirectoryServices.DirectoryEntry
                Dim ldapn As String
                Dim Members As String
                ds = New DirectoryServices.DirectoryEntry(Group_LDAP_Path)
                Dim m() As String = (GLobals.DomGroupGroups).Split(";")
                Dim n As Integer
                For n = 0 To m.Length - 1
                    If m(n).Length > 0 Then
                        Dim s() As String
                        Dim o As Object
                        s = m(n).Split("\")
                        o = GetLDAPPath(s(0), s(1))
                        If Len(o) > 0 Then
                            If NotADupeM1(CType(o, String)) = False Then
                                Try
                                    Dim ldapr As String
                                    Dim rd As DirectoryServices.DirectoryEntry
                                    ldapr = "LDAP://" & o
                                    rd = New DirectoryServices.DirectoryEntry(ldapr)
                                    ds.Properties("member").Add(o)
                                    ds.CommitChanges()
                                    Call AddToLVMems(Mid(rd.name, 4, rd.name.Length), rd.Path, rd.SchemaClassName)
                                Catch ex As Exception
                                    MsgBox("Error adding " & m(n) & " to " & GTarget.GroupName & " " & ex.Message)
                                End Try
                            End If
                        End If
                    Else
                        MsgBox("Unable to get the group information")
                    End If
                Next
                Call EnumGroups()

            End If
        Catch ex As NullReferenceException
            MsgBox("NUllReferenceException:" & ex.Message)
            Dim i As Integer = 0
        Catch ex As Exception
            MsgBox("Error:" & ex.Message)
        End Try
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Returns the schema class of the object at the given distinguished name, or an empty string
    ''' when binding fails.
    ''' </summary>
    Private Function GetObjType(ByVal lp As String) As String
        Try
            Dim gp As System.DirectoryServices.DirectoryEntry
            gp = New DirectoryServices.DirectoryEntry("LDAP://" & lp)
            GetObjType = gp.SchemaClassName
        Catch ex As Exception
            GetObjType = ""
        End Try
    End Function
    Private Function GetLDAPPath(ByVal Dom As String, ByVal User As String) As String
        Dim dsearch As System.DirectoryServices.DirectorySearcher
        Dim sresults As System.DirectoryServices.SearchResult
        Dim strPath As String = Dom
        Dim startpos, i As Integer
        startpos = InStr(Dom.ToUpper, "DC=")
        If startpos = 0 Then
            'Put it in ldap form
            Dim tarr() As String = Dom.Split(".")
            strPath = String.Empty
            For i = 0 To tarr.Length - 1
                strPath &= "dc=" & tarr(i)
                If i < tarr.Length - 1 Then
                    strPath &= ","
                End If
            Next
        End If
        dsearch = New DirectoryServices.DirectorySearcher("LDAP://" & strPath)
        With dsearch
            .SearchRoot.Path = "LDAP://" & strPath
            .PageSize = 1000
            .Filter = "(&(cn=" & EscapeLdapFilter(User) & "))"
            sresults = .FindOne()
            If Not (sresults Is Nothing) Then
                GetLDAPPath = Mid(sresults.Path, 8, sresults.Path.Length)
            Else
                GetLDAPPath = ""
            End If
        End With
    End Function

    ''' <summary>
    ''' Collects the indexes and tags of the selected rows first, then removes from the last
    ''' collected to the first, so that deleting a row does not shift the indexes still to be used;
    ''' a row is deleted only when its directory removal committed.
    ''' </summary>
    Private Sub bnrm1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnrm1.Click
        Dim selind(lvmembers.SelectedIndices.Count - 1) As Integer
        Dim selval(lvmembers.SelectedIndices.Count - 1) As String
        Dim i As Integer
        Dim tstr As String
        For i = 0 To lvmembers.SelectedIndices.Count - 1
            selind(i) = lvmembers.SelectedItems.Item(i).Index
            tstr = lvmembers.SelectedItems.Item(i).Tag
            tstr = Mid(tstr, 8, tstr.Length)
            selval(i) = tstr
        Next
        For i = selind.Length - 1 To 0 Step -1
            If RemoveFromGroup(selval(i)) = True Then
                lvmembers.Items.RemoveAt(selind(i))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reduces Mem to its distinguished name from the first "CN=" and removes it from this group's
    ''' member attribute. On any failure it shows the error and returns False, so the caller keeps
    ''' the row.
    ''' </summary>
    Private Function RemoveFromGroup(ByVal Mem As Object) As Boolean
        Try
            Dim tstr As String
            Dim p As DirectoryServices.DirectoryEntry
            If InStr(Mem.ToUpper, "CN=") <> 1 Then
                Dim i As Integer = InStr(Mem.ToUpper, "CN=")
                If i > 0 Then
                    Mem = Mid(CType(Mem, String), i, CType(Mem.length, Integer))
                End If
            End If
            p = New DirectoryServices.DirectoryEntry(Group_LDAP_Path)
            p.Properties("member").Remove(Mem)
            p.CommitChanges()
            Return True
        Catch ex As Exception
            MsgBox("Error removing group " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same selection handling as bnrm1, but for the member-of list, with each removal done by
    ''' RemoveFromGroupOf.
    ''' </summary>
    Private Sub bnremmo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnremmo.Click
        Dim selind(lvmemberof.SelectedIndices.Count - 1) As Integer
        Dim selval(lvmemberof.SelectedIndices.Count - 1) As String
        Dim i As Integer
        Dim tstr As String
        For i = 0 To lvmemberof.SelectedIndices.Count - 1
            selind(i) = lvmemberof.SelectedItems.Item(i).Index
            tstr = lvmemberof.SelectedItems.Item(i).Tag
            tstr = Mid(tstr, 8, tstr.Length)
            selval(i) = tstr
        Next
        For i = selind.Length - 1 To 0 Step -1
            If RemoveFromGroupOf(selval(i)) = True Then
                lvmemberof.Items.removeat(selind(i))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Opens the parent group named by Mem and removes this group's distinguished name,
    ''' Group_LDAP_Path without its prefix, from the parent's member attribute; returns False with a
    ''' message on failure.
    ''' </summary>
    Private Function RemoveFromGroupOf(ByVal Mem As Object) As Boolean
        Try
            Dim tstr As String
            Dim p As DirectoryServices.DirectoryEntry
            Dim ldpath As String
            Dim Rds As Object
            If InStr(Mem.ToUpper, "CN=") <> 1 Then
                Dim i As Integer = InStr(Mem.ToUpper, "CN=")
                If i > 0 Then
                    Mem = Mid(CType(Mem, String), i, CType(Mem.length, Integer))
                End If
            End If
            ldpath = "LDAP://" & Mem
            Rds = Mid(Group_LDAP_Path, 8, Group_LDAP_Path.Length)
            p = New DirectoryServices.DirectoryEntry(ldpath)
            p.Properties("member").Remove(Rds)
            p.CommitChanges()
            Return True
        Catch ex As Exception
            MsgBox("Error removing group " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Picks a new manager with DMGroupsManagedBy, which gets this group's path in a global and
    ''' returns the manager's DN in NewDMManagedByUsername. Only cuManagedBy and the contact fields
    ''' change here; managedBy is written by writesettings on OK or Apply. Each contact field is
    ''' read on its own and blanked if its read fails.
    ''' </summary>
    Private Sub bnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnChange.Click
        GLobals.DomGroupGroups = Group_LDAP_Path
        GLobals.NewDMManagedByUsername = String.Empty
        Dim dd As dmgroupsManagedBy
        Dim r As DialogResult
        dd = New DMGroupsManagedBy
        r = dd.ShowDialog(Me)
        If r = Windows.Forms.DialogResult.OK Then
            Try
                Dim mbyr As String
                mbyr = "LDAP://" & GLobals.NewDMManagedByUsername
                cuManagedBy = mbyr
                Dim mb As New DirectoryServices.DirectoryEntry(mbyr)

                Try
                    mbname.Text = mb.Properties("sAMAccountName").Value
                Catch ex As Exception
                    mbname.Text = String.Empty
                End Try
                Try
                    tboffice.Text = mb.Properties("physicalDeliveryOfficeName").Value
                Catch ex As Exception
                    tboffice.Text = String.Empty
                End Try
                Try
                    tbStreet.Text = mb.Properties("streetAddress").Value
                Catch ex As Exception
                    tbStreet.Text = String.Empty
                End Try
                Try
                    tbcity.Text = mb.Properties("l").Value
                Catch ex As Exception
                    tbcity.Text = String.Empty
                End Try
                Try
                    ddbcountry.Text = mb.Properties("co").Value
                Catch ex As Exception
                    ddbcountry.Text = String.Empty
                End Try
                Try
                    tbZipcode.Text = mb.Properties("postalCode").Value
                Catch ex As Exception
                    tbZipcode.Text = String.Empty
                End Try
                Try
                    tbstate.Text = mb.Properties("st").Value
                Catch ex As Exception
                    tbstate.Text = String.Empty
                End Try
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Reads managedBy from the group into the baseline svManagedBy, an empty string when unset or
    ''' unreadable, and fills the contact fields from the manager's entry, blanking any field whose
    ''' read fails; cuManagedBy is not changed.
    ''' </summary>
    Private Sub ShowManagedBy()
        Dim x As DirectoryServices.DirectoryEntry
        Dim mb As DirectoryServices.DirectoryEntry
        Dim mbyr As String
        Dim manby As String
        Try
            x = New DirectoryServices.DirectoryEntry(Group_LDAP_Path)
            manby = x.Properties("managedBy").Value
            If manby Is Nothing Then
                'if the managed by string is nothing then turn it into an empty string
                svManagedBy = ""
            Else
                svManagedBy = manby
                mbyr = "LDAP://" & manby
                mb = New DirectoryServices.DirectoryEntry(mbyr)
                Try
                    mbname.Text = mb.Properties("sAMAccountName").Value
                Catch ex As Exception
                    mbname.Text = String.Empty
                End Try
                Try
                    tboffice.Text = mb.Properties("physicalDeliveryOfficeName").Value
                Catch ex As Exception
                    tboffice.Text = String.Empty
                End Try
                Try
                    tbStreet.Text = mb.Properties("streetAddress").Value
                Catch ex As Exception
                    tbStreet.Text = String.Empty
                End Try
                Try
                    tbcity.Text = mb.Properties("l").Value
                Catch ex As Exception
                    tbcity.Text = String.Empty
                End Try
                Try
                    ddbcountry.Text = mb.Properties("co").Value
                Catch ex As Exception
                    ddbcountry.Text = String.Empty
                End Try
                Try
                    tbZipcode.Text = mb.Properties("postalCode").Value
                Catch ex As Exception
                    tbZipcode.Text = String.Empty
                End Try
                Try
                    tbstate.Text = mb.Properties("st").Value
                Catch ex As Exception
                    tbstate.Text = String.Empty
                End Try

            End If
        Catch ex As Exception
            svManagedBy = String.Empty
        End Try
    End Sub
    ''' <summary>
    ''' Clears managedBy on the directory at once rather than on Apply; the baseline is reset only
    ''' when that commit succeeds, while cuManagedBy and the contact fields are cleared in every
    ''' case.
    ''' </summary>
    Private Sub bnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnClear.Click
        Dim x As DirectoryServices.DirectoryEntry
        x = New DirectoryServices.DirectoryEntry(Group_LDAP_Path)
        Try
            x.Properties("managedBy").Clear()
            x.CommitChanges()
            svManagedBy = ""
        Catch ex As Exception
            MsgBox("Error:" & ex.Message)
        End Try
        cuManagedBy = ""
        mbname.Text = String.Empty
        tboffice.Text = String.Empty
        tbStreet.Text = String.Empty
        tbcity.Text = String.Empty
        ddbcountry.Text = String.Empty
        tbZipcode.Text = String.Empty
        tbstate.Text = String.Empty
    End Sub

    Private Sub tpGeneral_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpGeneral.Click

    End Sub

    Private Sub tpMembers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpMembers.Click

    End Sub

End Class
