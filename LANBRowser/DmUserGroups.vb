Option Explicit On
Imports System.Runtime.InteropServices
Imports System.DirectoryServices
Imports System.Management
Imports ADODB
''' <summary>
''' Dialog for editing a set of group memberships. On load it reads the distinguished name held in
''' DomUserGroups and fills ListView2 with that object's current groups. It fills ListView1 with
''' every group of its domain. Button3 or a double-click moves groups into ListView2 and Button4
''' moves them back. Button1 writes ListView2's tags back to DomUserGroups.
''' </summary>
Public Class DmUserGroups
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Copy of DomUserGroups taken at load; its DC= components decide which domain is searched.
    ''' </summary>
    Private UsrGrps As String
    ''' <summary>
    ''' Dotted, upper-cased domain built from the DC= part, e.g. "CN=Ann,DC=corp,DC=local" gives
    ''' "CORP.LOCAL".
    ''' </summary>
    Private primDomain As String
    ''' <summary>
    ''' Flat domain name returned by GetDomFlatName for primDomain; it becomes the only entry in
    ''' ComboBox1.
    ''' </summary>
    Private primflatdomain As String
    ''' <summary>
    ''' Flag values for DsGetDcName and DsEnumerateDomainTrusts. Some share a value
    ''' (DS_DIRECTORY_SERVICE_REQUIRED and DS_DOMAIN_NATIVE_MODE are both &amp;H10) because they
    ''' belong to different calls' flag sets.
    ''' </summary>
    Private Const DS_DIRECTORY_SERVICE_REQUIRED As Integer = &H10
    Private Const DS_DOMAIN_IN_FOREST As Integer = &H1
    Private Const DS_DOMAIN_DIRECT_OUTBOUND As Integer = &H2
    Private Const DS_DOMAIN_TREE_ROOT As Integer = &H4
    Private Const DS_DOMAIN_PRIMARY As Integer = &H8
    Private Const DS_DOMAIN_NATIVE_MODE As Integer = &H10
    Private Const DS_DOMAIN_DIRECT_INBOUND As Integer = &H20
    Private Const DS_IS_FLAT_NAME As Integer = &H10000
    Private Const DS_IS_DNS_NAME As Integer = &H20000
    Private Const DS_RETURN_DNS_NAME As Integer = &H40000000
    ''' <summary>
    ''' As an Integer literal &amp;H80000000 sets only the sign bit, so it is negative in VB but
    ''' passes the same 32-bit pattern to the API.
    ''' </summary>
    Private Const DS_RETURN_FLAT_NAME As Integer = &H80000000

    ''' <summary>
    ''' Returns 0 on success and writes a buffer pointer and an entry count into the ByRef
    ''' arguments; that buffer is released with NetApiBufferFree.
    ''' </summary>
    Private Declare Auto Function DsEnumerateDomainTrusts Lib "Netapi32" (ByVal Servername As String, ByVal Flags As Integer, ByRef Domains As IntPtr, ByRef domainCount As Integer) As Integer
    Private Declare Function NetApiBufferFree Lib "netapi32" (ByVal Buffer As IntPtr) As Integer
    Public Declare Auto Function DsGetDcName Lib "netapi32" (ByVal ComputerName As String, ByVal DomainName As String, ByRef DomainGuid As System.Guid, ByVal SiteName As String, ByVal Flags As Integer, ByRef DomainControllerInfo As IntPtr) As Integer
    ''' <summary>
    ''' Field order must match the native layout because Marshal.PtrToStructure copies fields
    ''' sequentially; CharSet.Auto keeps the string width in step with the Auto declares.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> Public Structure DOMAIN_CONTROLLER_INFO
        Dim DomainControllerName As String
        Dim DomainControllerAddress As String
        Dim DomainControllerAddressType As Integer
        Dim DomainGuid As System.Guid
        Dim DomainName As String
        Dim DomainForestName As String
        Dim Flags As Integer
        Dim DcSiteName As String
        Dim ClientSiteName As String
    End Structure
    ''' <summary>
    ''' Marshal.SizeOf of this structure is the stride GetTrusts uses to step from one array entry
    ''' to the next.
    ''' </summary>
    Private Structure DS_DOMAIN_TRUSTS
        <MarshalAs(UnmanagedType.LPTStr)> Public lpszNetBIOSDomainName As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpszDNSDomainName As String
        Public luFlags As Integer
        Public luParentIndex As Integer
        Public luTrustType As Integer
        Public luTrustAttributes As Integer
        Public pSID As IntPtr
        Public gGUID As System.Guid
    End Structure

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Asks DsGetDcName for a controller that runs the directory service for Domain and returns its
    ''' DomainControllerName, or "" for any nonzero status.
    ''' </summary>
    Public Function GetDCName(ByVal Domain As String) As String
        Dim dc As DOMAIN_CONTROLLER_INFO
        Dim pdc As IntPtr
        Dim guid As System.Guid
        Dim lDomCtrl As Integer
        lDomCtrl = DsGetDcName(Nothing, Domain, guid, Nothing, DS_DIRECTORY_SERVICE_REQUIRED, pdc)
        If lDomCtrl = 0 Then
            ' The structure is copied into managed memory first, so the strings stay valid after
            ' the native buffer is freed below.
            dc = Marshal.PtrToStructure(pdc, GetType(DOMAIN_CONTROLLER_INFO))
            NetApiBufferFree(pdc)
            Return dc.DomainControllerName
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Asks the domain's controller for trusts matching DS_DOMAIN_DIRECT_INBOUND and adds each
    ''' trust's NetBIOS name to ComboBox1.
    ''' </summary>
    Private Sub GetTrusts(ByVal S As String)
        Dim nc As String = S
        Dim flags As Integer
        Dim domaincount As Integer
        Dim domaininfo As DS_DOMAIN_TRUSTS
        Dim pdomaininfo As IntPtr
        Dim intCtr As Integer
        Dim pCtrUpper As IntPtr
        Dim domctrlcomp As Object
        Dim DScomp As String
        Dim res As Integer
        ' When no controller is found GetDCName returns "", and that empty server name is what
        ' DsEnumerateDomainTrusts receives.
        domctrlcomp = GetDCName(nc)

        flags = DS_DOMAIN_DIRECT_INBOUND

        DScomp = domctrlcomp
        res = DsEnumerateDomainTrusts(DScomp, flags, pdomaininfo, domaincount)

        If res = 0 Then
            pCtrUpper = pdomaininfo
            ' With a count of 0 the loop body never runs, but the buffer is still freed after it.
            For intCtr = 0 To domaincount - 1
                'Copy the unmanaged object into our managed object
                domaininfo = CType(Marshal.PtrToStructure(pCtrUpper, GetType(DS_DOMAIN_TRUSTS)), DS_DOMAIN_TRUSTS)
                ' The NetBIOS name is added as-is; the DNS name and flags of each entry are read
                ' but not shown.
                ComboBox1.Items.Add(domaininfo.lpszNetBIOSDomainName)

                'We also need to increase the pointer position before
                'reading the next array entry.
                pCtrUpper = New IntPtr(pCtrUpper.ToInt64 + Marshal.SizeOf(domaininfo))
            Next

            'Free the buffer returned by DsEnumerateDomainTrusts
            NetApiBufferFree(pdomaininfo)
        Else
            ' On failure only the numeric status is passed to ZAddtolog and ComboBox1 is left as
            ' it was.
            ZAddtolog("DsEnumerateDomainTrusts failed: " + res.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Turns LDAP filter metacharacters into \xx hex escapes so a name matches literally, e.g.
    ''' "a*(b)" becomes "a\2a\28b\29". Backslash is replaced first so escapes added later are not
    ''' escaped again. Nothing is returned unchanged.
    ''' </summary>
    Private Function EscapeLdapFilter(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(Chr(0), "\00")
    End Function

    ''' <summary>
    ''' Fills ListView2 with the groups of the account named by s, which is either a distinguished
    ''' name or a plain CN. It runs two ADO queries through the ADSI provider: one reads the
    ''' account's memberOf and primaryGroupID. The other scans all groups for the one whose
    ''' primaryGroupToken matches.
    ''' </summary>
    Private Sub NewGroups2(ByVal s As String)
        Dim pos As Integer
        Dim conn As New Connection
        Dim cmd As New Command
        Dim usr As ActiveDs.IADs
        Dim rs As Recordset
        Dim trs As Recordset
        Dim strUserName As String
        Dim strSQL As String
        Dim vtMember As Object
        Dim pMem As Object
        Dim primgroup As Object
        Dim tokengroup As Object
        Dim sellist(1) As String
        Dim itm As ListViewItem

        Dim DisplayString As String
        Dim allallow As Object
        Dim strtemp As String
        Dim strdomain As String
        Dim memberdomain As String
        Dim pgroup As Integer
        Dim gpos As Integer
        Dim str(1) As String
        Dim itxt As ListViewItem


        ListView2.Items.Clear()


        ' For "CN=Ann Lee,OU=Staff,DC=corp,DC=local", the text before the first comma is "CN=Ann
        ' Lee". Mid from position 4 drops "CN=", leaving "Ann Lee". strdomain becomes
        ' "DC=corp,DC=local".
        If InStr(s.ToUpper, "CN=") > 0 And InStr(s, ",") > 0 Then
            strUserName = Mid(s, 1, InStr(s, ",") - 1)
            strUserName = Mid(strUserName, 4, strUserName.Length)
            strdomain = Mid(s, InStr(s.ToUpper, "DC="), s.Length)
        Else
            strUserName = s
        End If
        strtemp = s
        ' The DC= tail becomes the search root, e.g. "corp,DC=local" upper-cased and joined gives
        ' "CORP.LOCAL". When s has no DC=, allallow is never assigned.
        pos = InStr(strtemp.ToUpper, "DC=")
        If pos > 0 Then
            strtemp = Mid(strtemp, pos + 3, strtemp.Length)
            strtemp = strtemp.ToUpper.Replace(",DC=", ".")
            allallow = strtemp
        End If
        ' The ADsDSOObject provider accepts the "<base>;filter;attributes;scope" command form used
        ' by both queries below.
        conn.Provider = "ADsDSOObject"
        conn.Open("ADs Provider")
        strSQL = "<LDAP://" & allallow & ">;(cn=" & EscapeLdapFilter(strUserName) & ");name,ADsPath,memberOf,primaryGroupID;subtree"
        cmd.ActiveConnection = conn
        cmd.CommandText = strSQL
        rs = cmd.Execute()

        ' Only the first record matching the CN is used.
        If Not rs.EOF Then
            rs.MoveFirst()
            primgroup = rs.Fields("name")
            Try
                ' memberOf is multi-valued. If reading or enumerating it throws, the Catch ends
                ' the loop and the primary group search still runs.
                vtMember = rs.Fields("memberOf").Value
                For Each pMem In vtMember
                    ' Each group DN is split at its first comma. The CN goes in the first column,
                    ' the rest in the second, and the full DN in Tag, which duplicate checks and
                    ' Button1 use.
                    gpos = InStr(pMem, ",")
                    If gpos > 0 Then
                        DisplayString = Mid(pMem, 1, gpos - 1)
                        memberdomain = Mid(pMem, gpos + 1, Len(pMem))
                        DisplayString = Mid(DisplayString, 4, DisplayString.Length)
                    Else
                        DisplayString = pMem
                    End If
                    sellist(0) = DisplayString
                    ' When a DN has no comma, memberdomain keeps the value from the previous
                    ' group.
                    sellist(1) = memberdomain

                    itm = New ListViewItem(sellist)
                    itm.ImageIndex = 1
                    itm.Tag = pMem
                    ListView2.Items.Add(itm)

                Next
            Catch ex As Exception
                DisplayString = "No Groups Found"
            End Try

            ' The primary group does not appear in memberOf. It is found by scanning every group's
            ' primaryGroupToken for the account's primaryGroupID.
            strSQL = "<LDAP://" & allallow & ">;(objectclass=Group);distinguishedname,ADsPath,primaryGroupToken;subtree"
            cmd.CommandText = strSQL
            trs = cmd.Execute()
            trs.MoveFirst()
            With trs
                While Not .EOF
                    tokengroup = .Fields("primaryGroupToken")
                    primgroup = rs.Fields("primaryGroupID")
                    Dim l As Integer
                    Dim rtoken As Integer

                    l = tokengroup.Value
                    Try
                        rtoken = primgroup.Value
                        ' If primaryGroupID and a group's token are both 1200, that group's DN is
                        ' split and added like the memberOf entries.
                        If l = rtoken Then
                            Dim grpmaindomain As Object
                            grpmaindomain = .Fields("distinguishedname")
                            Dim domainName As String = String.Empty

                            pgroup = InStr(grpmaindomain.value, ",")
                            If pgroup > 0 Then
                                domainName = Mid(grpmaindomain.value, pgroup + 1, Len(grpmaindomain.value))
                                tokengroup = Mid(grpmaindomain.value, 1, pgroup - 1)
                                tokengroup = Mid(tokengroup, 4, tokengroup.Length)

                                str(0) = tokengroup
                                str(1) = domainName
                                itxt = New ListViewItem(str)
                                itxt.ImageIndex = 1
                                itxt.Tag = grpmaindomain.value
                                ListView2.Items.Add(itxt)
                            Else
                                tokengroup = grpmaindomain.value
                                str(0) = tokengroup
                                str(1) = domainName
                                itxt = New ListViewItem(str)
                                itxt.ImageIndex = 1
                                itxt.Tag = grpmaindomain.value
                                ListView2.Items.Add(itxt)

                            End If
                            ' MoveLast then MoveNext moves past the end, so the While loop stops
                            ' after the first match.
                            .MoveLast()
                            .MoveNext()
                        Else
                            .MoveNext()
                        End If
                    Catch ex As Exception
                        .MoveNext()
                    End Try
                End While
            End With
        End If
        ' Closes the first recordset and the connection and drops the references.
        rs.Close()
        conn.Close()
        rs = Nothing
        trs = Nothing
        cmd = Nothing
        conn = Nothing
        usr = Nothing
    End Sub

    Private Sub Doit2()
        Dim sellist(1) As String
        Dim itm As ListViewItem
        Dim catts As ResultPropertyCollection
        Dim GrpType As Object
        Dim PDisp As String
        Dim cindex As Integer
        Dim Gtype As String
        Dim cdist As String
        Dim StrGroup As String
        Dim cpath As String
        Dim pdomain As String
        Dim groups As Object
        Dim imems As Object
        Dim defg As String
        Dim currdomain As String
        ListView1.Items.Clear()
        Try
            Using dom As New DirectoryServices.DirectoryEntry("LDAP://" & ComboBox1.Text)
            Dim search As DirectoryServices.DirectorySearcher
            search = New DirectoryServices.DirectorySearcher(dom)
            search.Filter = ("(objectClass=group)")
            search.PageSize = 1000

            Using results As SearchResultCollection = search.FindAll
            For Each sr As System.DirectoryServices.SearchResult In results
                catts = sr.Properties
                defg = String.Empty
                pdomain = String.Empty
                cdist = String.Empty
                currdomain = String.Empty
                cpath = String.Empty
                PDisp = String.Empty
                StrGroup = String.Empty

                ' Each property is a value collection; the loops keep the last value, which for
                ' these single-valued attributes is the only one.
                groups = catts("distinguishedName")
                For Each StrGroup In groups
                    currdomain = StrGroup
                Next
                imems = catts("name")
                For Each StrGroup In imems
                    cdist = StrGroup
                Next
                ' The Try covers groups whose description cannot be read, leaving cpath empty.
                Try
                    imems = catts("description")
                    For Each StrGroup In imems
                        cpath = StrGroup
                    Next
                Catch ex As Exception
                    cpath = ""
                End Try
                imems = catts("adspath")
                For Each StrGroup In imems
                    PDisp = StrGroup
                Next

                ' groupType bit &H80000000 marks a security group and the low bits give scope. For
                ' example &H80000002 (-2147483646) yields " Security  Global ".
                GrpType = catts("grouptype")
                Gtype = String.Empty
                For Each cindex In GrpType
                    ' cindex is widened to Long for the And; a negative Integer keeps bit 31 set
                    ' after widening, so the test holds.
                    If (cindex And &H80000000L) <> 0 Then
                        Gtype = Gtype + " Security "
                    Else
                        Gtype = Gtype + " Distribution "

                    End If
                    If (cindex And &H1) <> 0 Then
                        Gtype = Gtype + " system "
                    End If
                    If (cindex And &H2) <> 0 Then
                        Gtype = Gtype + " Global "
                    End If
                    If (cindex And &H4) <> 0 Then
                        Gtype = Gtype + " DomLocal "
                    End If
                    If (cindex And &H8) <> 0 Then
                        Gtype = Gtype + " Universal "
                    End If
                Next
                sellist(0) = cdist
                sellist(1) = cpath
                itm = New ListViewItem(sellist)
                itm.Tag = currdomain
                ListView1.Items.Add(itm)

            Next
            End Using
            End Using
        Catch ex As Exception
            ' The error is shown as a list row, so the group count in the title includes it.
            Me.ListView1.Items.Add("Error " & ex.Message)
        End Try
        Me.Text = "Found " & ListView1.Items.Count.ToString & " groups"
    End Sub
    ''' <summary>
    ''' Calls DsGetDcName from the local computer with DS_RETURN_FLAT_NAME so DomainName comes back
    ''' in flat (NetBIOS) form; returns "" on a nonzero status.
    ''' </summary>
    Public Function GetDomFlatName(ByVal DomainName As String) As String
        Dim CtrlCompName As String = SystemInformation.ComputerName
        Dim DomCtrlguid As System.Guid
        Dim DomainDCName As String
        Dim ptrResult As IntPtr
        Dim dc As DOMAIN_CONTROLLER_INFO
        Dim domctrl As Integer
        DomainDCName = String.Empty

        Try
            ' The Try catches a failure to load or bind the native function; it shows a message
            ' and returns "".
            domctrl = DsGetDcName(CtrlCompName, DomainName, DomCtrlguid, DomainDCName, DS_RETURN_FLAT_NAME, ptrResult)
        Catch ex As Exception
            MessageBox.Show("DSGetDCName is not supported:" & ex.Message)
            Return String.Empty
        End Try

        If domctrl = 0 Then
            dc = Marshal.PtrToStructure(ptrResult, GetType(DOMAIN_CONTROLLER_INFO))
            NetApiBufferFree(ptrResult)
            Return dc.DomainName
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Rebuilds ListView1 for the domain now selected.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim s As String = ComboBox1.Text
        Doit2()

    End Sub

    ''' <summary>
    ''' Clears the shared result before cancelling; setting DialogResult closes the modal form.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DomUserGroups = String.Empty
        Me.DialogResult = DialogResult.Cancel

    End Sub

    ''' <summary>
    ''' Joins the Tag of every ListView2 row with ";". Tags "A" and "B" give "A;B", and an empty
    ''' list gives "".
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ctr As Integer
        Dim arr() As String
        DomUserGroups = ""
        For ctr = 0 To ListView2.Items.Count - 1
            DomUserGroups = DomUserGroups & ListView2.Items(ctr).Tag
            If ctr < ListView2.Items.Count - 1 Then
                DomUserGroups = DomUserGroups & ";"
            End If
        Next
        arr = DomUserGroups.Split(";"c)
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Moves the selected ListView1 rows into ListView2. The selection is copied to an array first
    ''' because removing rows changes SelectedItems mid-loop. selitm.Index is read for each item, so
    ''' it reflects shifts from earlier removals. A row whose Tag is already in ListView2 stays put
    ''' and a message names it.
    ''' </summary>
    Private Sub AddGrp()
        Dim sel As Integer
        Dim newugrp As Boolean
        Dim ctr As Integer
        Dim Gstring As String
        Dim itm As ListViewItem
        Dim sellist(1) As String
        Dim selitems(ListView1.SelectedItems.Count - 1) As ListViewItem
        ListView1.SelectedItems.CopyTo(selitems, 0)
        For Each selitm As ListViewItem In selitems
            sel = selitm.Index
            newugrp = False
            Gstring = ListView1.Items(sel).Tag

            For ctr = 0 To ListView2.Items.Count - 1
                If ListView2.Items(ctr).Tag = Gstring Then
                    newugrp = True
                    Exit For
                End If
            Next
            If newugrp Then
                MsgBox(Gstring & " is already in the list")
            Else
                sellist(0) = ListView1.Items(sel).Text
                sellist(1) = ListView1.Items(sel).SubItems(1).Text
                itm = New ListViewItem(sellist)
                itm.Tag = ListView1.Items(sel).Tag
                ListView2.Items.Add(itm)
                ListView1.Items.RemoveAt(sel)
            End If
        Next
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        AddGrp()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        AddGrp()
    End Sub

    ''' <summary>
    ''' Moves selected ListView2 rows back to ListView1. Each row is always removed from ListView2.
    ''' It is re-added to ListView1 only when no row there has the same Tag, so ListView1 gets no
    ''' duplicates.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim sel As Integer
        Dim newugrp As Boolean
        Dim ctr As Integer
        Dim Gstring As String
        Dim itm As ListViewItem
        Dim sellist(1) As String
        Dim selitems(ListView2.SelectedItems.Count - 1) As ListViewItem
        ListView2.SelectedItems.CopyTo(selitems, 0)
        For Each selitm As ListViewItem In selitems
            sel = selitm.Index
            newugrp = False
            Gstring = ListView2.Items(sel).Tag

            For ctr = 0 To ListView1.Items.Count - 1
                If ListView1.Items(ctr).Tag = Gstring Then
                    newugrp = True
                    Exit For
                End If
            Next
            If Not newugrp Then
                sellist(0) = ListView2.Items(sel).Text
                sellist(1) = ListView2.Items(sel).SubItems(1).Text
                itm = New ListViewItem(sellist)
                itm.Tag = ListView2.Items(sel).Tag
                ListView1.Items.Add(itm)
            End If
            ListView2.Items.RemoveAt(sel)

        Next
    End Sub

    ''' <summary>
    ''' NewGroups2 runs first and fills ListView2 from the value in DomUserGroups. If that value has
    ''' no DC= part, loading stops there with ComboBox1 empty and ListView1 unfilled.
    ''' </summary>
    Private Sub DmUserGroups_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UsrGrps = DomUserGroups
        NewGroups2(UsrGrps)

        Dim pos As Integer
        pos = InStr(UsrGrps.ToUpper, "DC=")
        If pos = 0 Then
            Exit Sub
        Else
            Label4.Text = DomUserGroups
            ' From the first DC= onward the "DC=" prefixes are removed and commas become dots:
            ' "DC=corp,DC=local" becomes "CORP.LOCAL".
            primDomain = Mid(UsrGrps, pos, UsrGrps.Length)
            primDomain = primDomain.ToUpper.Replace("DC=", "")
            primDomain = primDomain.Replace(",", ".")
            primflatdomain = GetDomFlatName(primDomain)

            ComboBox1.Items.Add(primflatdomain)
            ComboBox1.Text = CType(ComboBox1.Items.Item(0), String)
            ComboBox1.Enabled = False
            Doit2()
        End If

    End Sub
End Class
