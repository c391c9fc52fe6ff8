' Lets the user pick computers, users and groups from the domain of a target group, or from
' domains trusting or trusted by it, and returns them as a semicolon-separated "domain\name" list.
' The target group's LDAP path comes in through GLobals.DomGroupGroups, and the result goes back
' out through the same global when OK is pressed. On load, FrmINit reads the group's scope and
' domain, and GetTrusts fills ComboBox1. PropList then runs Doit2, which stages each search in
' ListView2 and copies it into ListView1, filtering groups with CheckGroupTypes. Picked names
' collect in sgroups, and the Check button resolves each one through VerifyDomainUser and the
' selSearch and frmSelCorrect dialogs, whose events fill SearchResponse and flcresponse.
Imports System.DirectoryServices
Imports System.Runtime.InteropServices

Public Class DmGroupAdd

    ''' <summary>
    ''' LDAP path of the group being edited, taken from the global in FrmINit and also parsed there
    ''' for its DC= components.
    ''' </summary>
    Private GroupToAddTo As String
    Private Domname As String
    ''' <summary>
    ''' Scope of the target group as mapped by Gscope: 0 domain local, 1 global, 2 universal. It
    ''' stays 0 when the group's grouptype cannot be read.
    ''' </summary>
    Private GrScope As Integer
    Private StopLooking As Boolean = False
    Private InSearch As Boolean = False
    ''' <summary>
    ''' Bits of the AD grouptype attribute, tested with bitwise And in Gscope, CheckGroupTypes and
    ''' the icon choice in Doit2.
    ''' </summary>
    Private Const ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP = 4
    Private Const ADS_GROUP_TYPE_GLOBAL_GROUP = 2
    Private Const ADS_GROUP_TYPE_UNIVERSAL_GROUP = 8
    Private Const SAM_TRUST_ACCOUNT = 805306370
    Private Const ADS_GROUP_TYPE_SECURITY_ENABLED = &H80000000
    ''' <summary>
    ''' Set when the selSearch dialog is closed with Cancel. SearchForUser clears it once before its
    ''' loop and then uses it to decide whether to offer frmSelCorrect.
    ''' </summary>
    Private SearchCancelled As Boolean = False 'For active directory search
    Private flcresponse As String = String.Empty 'used for frmselcorrect
    ''' <summary>
    ''' Filled by x1_showdata while a selSearch dialog is open, and returned to the caller once the
    ''' dialog closes.
    ''' </summary>
    Private SearchResponse As String = String.Empty 'for search results
    Private TContainer As String = String.Empty
    Private islocal As Boolean = False
    Private trunning As Boolean = False
    ''' <summary>
    ''' Stays False until the Load handler has filled the combo and run the first search, so
    ''' ComboBox1_SelectedIndexChanged cannot start a search while FrmINit is still adding items.
    ''' </summary>
    Private Initialized As Boolean = False

    ''' <summary>
    ''' Declared WithEvents so that flc_ModEntry and x1_showdata receive the dialogs' events while
    ''' ShowDialog is blocking.
    ''' </summary>
    Private WithEvents flc As frmSelCorrect
    Private WithEvents x1 As selSearch

    ''' <summary>
    ''' On success this returns 0 and sets Domains to one native buffer holding domainCount
    ''' DS_DOMAIN_TRUSTS records. The caller must release that buffer with NetApiBufferFree. A
    ''' nonzero result is a Win32 error code.
    ''' </summary>
    Private Declare Auto Function DsEnumerateDomainTrusts Lib "Netapi32" ( _
      ByVal Servername As String, _
      ByVal Flags As Integer, _
      ByRef Domains As IntPtr, _
      ByRef domainCount As Integer) As Integer
    Private Declare Function NetApiBufferFree Lib "netapi32" ( _
    ByVal Buffer As IntPtr) As Integer
    ''' <summary>
    ''' DsGetDcName flag. DS_DOMAIN_NATIVE_MODE below has the same value, but it belongs to the
    ''' trust flag set, so the two constants must not be swapped between the two calls.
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
    Private Const DS_RETURN_FLAT_NAME As Integer = &H80000000

    ''' <summary>
    ''' Mirrors the native trust record. GetTrusts walks the buffer by Marshal.SizeOf of this
    ''' structure, so the field order and types must stay exactly as they are or every record after
    ''' the first is misread.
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
    ''' <summary>
    ''' Read from DsGetDcName's buffer in GetDCName. CharSet.Auto matches the Auto declare, so the
    ''' strings are read with the same character width the API wrote.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Public Structure DOMAIN_CONTROLLER_INFO
        Public DomainControllerName As String
        Public DomainControllerAddress As String
        Public DomainControllerAddressType As Integer
        Public DomainGuid As System.Guid
        Public DomainName As String
        Public DomainForestName As String
        Public Flags As Integer
        Public DcSiteName As String
        Public ClientSiteName As String
    End Structure
    ''' <summary>
    ''' Passing Nothing for ComputerName and SiteName lets the API search from the local computer
    ''' and its own site. A return of 0 means DomainControllerInfo points to a buffer that must be
    ''' freed with NetApiBufferFree.
    ''' </summary>
    Public Declare Auto Function DsGetDcName Lib "netapi32" ( _
       ByVal ComputerName As String, _
       ByVal DomainName As String, _
       ByRef DomainGuid As System.Guid, _
    ByVal SiteName As String, _
    ByVal Flags As Integer, _
       ByRef DomainControllerInfo As IntPtr) As Integer

    Private Group_Scope As Integer = GLobals.DMGroupScope

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Must run before PropList, because it sets GrScope and puts the first domain into ComboBox1.
    ''' It clears the global after reading it, so the same global can carry the answer back in
    ''' Button1_Click.
    ''' </summary>
    Private Sub FrmINit()
        GroupToAddTo = GLobals.DomGroupGroups
        GLobals.DomGroupGroups = String.Empty

        Dim z, r As Integer
        Dim dt, i As String
        dt = GroupToAddTo
        Try
            ' Binding to the group or reading grouptype can throw for a bad or unreachable path.
            ' The exception is swallowed, which leaves GrScope at 0 and makes CheckGroupTypes
            ' treat the target as domain local.
            Dim de As DirectoryEntry = New DirectoryEntry(GroupToAddTo)
            GrScope = CInt(de.Properties("grouptype").Value)
            GrScope = Gscope(GrScope)
        Catch ex As Exception
        End Try
        ' InStr is 1-based, so z is the position of the first "DC=". Without one, the combo stays
        ' empty and every later search is built on an empty domain string.
        z = InStr(dt.ToUpper, "DC=")
        If z > 0 Then
            dt = Mid(dt, z, dt.Length)
            ' Worked example: "CN=Staff,DC=corp,DC=com" is cut to "DC=corp,DC=com", becomes
            ' "DC=corp.DC=com", and then becomes "CORP.COM". The uppercasing happens before "DC="
            ' is removed.
            dt = dt.Replace(",", ".")
            dt = dt.ToUpper.Replace("DC=", "")
            Domname = dt
            ' The group's own domain is always item 0. Trusted domains are appended after it by
            ' GetTrusts.
            ComboBox1.Items.Add(Domname)
            ComboBox1.Text = ComboBox1.Items.Item(0)
            GetTrusts(Domname)


        End If
    End Sub
    ''' <summary>
    ''' Select Case True takes the first branch whose test holds, checking local, then global, then
    ''' universal. A security-enabled global group (ADS_GROUP_TYPE_SECURITY_ENABLED Or 2) fails the
    ''' 4 test, passes the 2 test and gives 1. A value with none of the three bits gives 0.
    ''' </summary>
    Private Function Gscope(ByVal i As Integer) As Integer
        Dim funcres As Integer
        Select Case True
            Case (i And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) <> 0
                funcres = 0
            Case (i And ADS_GROUP_TYPE_GLOBAL_GROUP) <> 0
                funcres = 1
            Case (i And ADS_GROUP_TYPE_UNIVERSAL_GROUP) <> 0
                funcres = 2

        End Select
        Return funcres
    End Function
    Private Function FixLDAPPath(ByVal s As String) As String
        Dim z As Integer
        Dim s1 As String
        Dim s2 As String
        s1 = s
        s1 = Mid(s1, 8, s1.Length)
        Dim ss() As String = s1.Split(",")
        s2 = Domname & "\"

        Dim path As String = String.Empty
        For z = 1 To ss.Length - 1
            If InStr(ss(z).ToUpper, "DC=") = 0 Then

                If path.Length > 0 Then path = path & "\"
                path = path & Mid(ss(z), 4, ss(z).Length)
            End If
        Next
        Return (s2 & path)

    End Function


    ''' <summary>
    ''' The order matters here. FrmINit fills the combo first, Initialized is then set so later
    ''' combo changes search again, and PropList runs the first search.
    ''' </summary>
    Private Sub DmGroupAdd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FrmINit()
        Me.Text = "Select Objects"
        Initialized = True

        PropList()


    End Sub
    ''' <summary>
    ''' Returns the DomainControllerName of a controller for the domain, or "" if the lookup fails.
    ''' The structure's strings are copied into managed memory by PtrToStructure, so freeing the
    ''' native buffer before returning the name is sound.
    ''' </summary>
    Public Function GetDCName(ByVal Domain As String) As String
        Dim dci As DOMAIN_CONTROLLER_INFO
        Dim ciPtr As IntPtr
        Dim guidPtr As System.Guid
        Dim res As Integer
        Dim ss As String
        Dim sss As String
        ss = Nothing
        sss = Nothing
        res = DsGetDcName(ss, Domain, guidPtr, sss, DS_DIRECTORY_SERVICE_REQUIRED, ciPtr)
        If res = 0 Then
            dci = Marshal.PtrToStructure(ciPtr, GetType(DOMAIN_CONTROLLER_INFO))
            NetApiBufferFree(ciPtr)
            Return dci.DomainControllerName
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Adds to ComboBox1 the DNS names of domains that directly trust S or that S directly
    ''' trusts, asking the controller found for S. Failures are only logged,
    ''' which leaves just the own domain in the list.
    ''' </summary>
    Private Sub GetTrusts(ByVal S As String)
        Dim c, j, res1, r As Integer
        Dim dt As String
        dt = S
        Dim dmc As Object
        ' dmc becomes "" when no controller is found. That empty string is then what
        ' DsEnumerateDomainTrusts receives as its server name.
        dmc = GetDCName(dt)
        Dim ptr1 As IntPtr
        Dim tptr As IntPtr
        Dim ptr3 As IntPtr
        Dim trust1 As DS_DOMAIN_TRUSTS
        ' The flags ask only for domains with a direct trust in either direction with S. Forest
        ' members without a direct trust are not requested.
        res1 = DsEnumerateDomainTrusts(CStr(dmc), DS_DOMAIN_DIRECT_INBOUND Or DS_DOMAIN_DIRECT_OUTBOUND, ptr1, c)

        If res1 = 0 Then
            ptr3 = ptr1
            ' Each record is copied out and the pointer is advanced by the structure's managed
            ' size. ToInt64 keeps the address arithmetic correct for 64-bit pointers.
            For j = 0 To c - 1
                trust1 = Marshal.PtrToStructure(ptr3, GetType(DS_DOMAIN_TRUSTS))
                ComboBox1.Items.Add(trust1.lpszDNSDomainName)
                tptr = New IntPtr(ptr3.ToInt64 + Marshal.SizeOf(trust1))
                ptr3 = tptr
            Next
            ' The buffer is freed once, after the loop, because every record has already been
            ' copied into managed strings.
            r = NetApiBufferFree(ptr1)
        Else
            GLobals.ZAddtolog("DsEnumerateDomainTrusts failed: " + res1.ToString())
        End If
    End Sub
    ''' <summary>
    ''' Decides whether a found group, whose grouptype is TargetGroup, may be listed as a member of
    ''' the target group of scope Group1 (0 local, 1 global, 2 universal). DMGroupsBranch selects
    ''' one of two tables. In branch 0, a local target accepts all three kinds, a global target only
    ''' global groups, and a universal target global or universal groups. In branch 1, a local
    ''' target accepts non-Builtin local groups only, a global target all three kinds, and a
    ''' universal target local or universal groups. Any other Group1 or branch value returns False.
    ''' </summary>
    Private Function CheckGroupTypes(ByVal Group1 As Integer, ByVal TargetGroup As Object, ByVal adspath As String) As Boolean
        ' check if this group should be listed
        Dim funcRes As Boolean
        Select Case GLobals.DMGroupsBranch
            Case 0
                Select Case Group1
                    Case 0
                        ' "If x And y" on Object values is a bitwise And, and any nonzero result
                        ' counts as True. For example, 8 And 2 is 0, so a universal group fails a
                        ' test for the global bit.
                        If (TargetGroup And ADS_GROUP_TYPE_GLOBAL_GROUP) Or (TargetGroup And ADS_GROUP_TYPE_UNIVERSAL_GROUP) Or (TargetGroup And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) Then funcRes = True Else funcRes = False
                    Case 1 ' global group
                        If TargetGroup And ADS_GROUP_TYPE_GLOBAL_GROUP Then funcRes = True Else funcRes = False
                    Case 2 ' universal group
                        If (TargetGroup And ADS_GROUP_TYPE_GLOBAL_GROUP) Or (TargetGroup And ADS_GROUP_TYPE_UNIVERSAL_GROUP) Then funcRes = True Else funcRes = False
                End Select
            Case 1
                Select Case Group1

                    Case 0
                        ' The Boolean comparison is converted to -1 or 0 before the bitwise And.
                        ' So 4 And -1 keeps 4 (listed) when the distinguished name is outside
                        ' CN=Builtin, and 4 And 0 gives 0 when it is inside.
                        If (TargetGroup And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) And (InStr(adspath.ToUpper, "CN=BUILTIN,DC=") = 0) Then funcRes = True Else funcRes = False
                    Case 1 ' global group
                        If (TargetGroup And ADS_GROUP_TYPE_GLOBAL_GROUP) Or (TargetGroup And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) Or (TargetGroup And ADS_GROUP_TYPE_UNIVERSAL_GROUP) Then funcRes = True Else funcRes = False
                    Case 2 ' universal group
                        If (TargetGroup And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) Or (TargetGroup And ADS_GROUP_TYPE_UNIVERSAL_GROUP) Then funcRes = True Else funcRes = False


                End Select
        End Select
        Return funcRes
    End Function

    ''' <summary>
    ''' Disables the add, check and domain controls and shows a wait cursor while a search runs.
    ''' Unlocking also resets trunning.
    ''' </summary>
    Private Sub LockButtons(ByVal Disablethem As Boolean)
        If Disablethem Then
            bnAdd.Enabled = False
            bncheck.Enabled = False
            ComboBox1.Enabled = False
            Me.Cursor = Cursors.WaitCursor
        Else
            bnAdd.Enabled = True
            bncheck.Enabled = True
            ComboBox1.Enabled = True
            Me.Cursor = Cursors.Default
            trunning = False
        End If


    End Sub


    ''' <summary>
    ''' Fills ListView1 for the domain shown in ComboBox1. When DMGroupsBranch is 0 it searches
    ''' computers, then users, then groups; otherwise it searches groups only. Each search is
    ''' collected in ListView2, which sorts ascending, then appended to the unsorted ListView1. As a
    ''' result, each category block is alphabetical while the blocks keep the order computers,
    ''' users, groups.
    ''' </summary>
    Private Sub Doit2()
        Dim Redom, buser As Boolean
        LockButtons(True)
        'Do Computers
        InSearch = True
        ListView1.Items.Clear()
        ListView2.Items.Clear()

        ListView1.Sorting = SortOrder.None
        ListView2.Sorting = SortOrder.Ascending
        Dim z5 As Integer

        Dim d1 As DirectoryEntry
        Dim ds As DirectorySearcher
        Dim sr As SearchResult
        Dim res(2) As Object
        Dim distinguishedname As String
        Dim cn, lo As Object
        Dim itm As ListViewItem
        Dim prp As ResultPropertyCollection
        Dim adpath, name, Ttype As Object
        Dim mem, ou, tou, acct As String
        Dim adspath, adstub As String
        Dim adspath1 As String
        Dim z, i, j, za As Integer
        Dim oi As String
        Dim dt(1) As String

        Dim groupd As Integer
        Dim gr1 As Integer
        Dim desc As Object
        Dim dm As String

        If GLobals.DMGroupsBranch = 0 Then
            Try
                ListView2.Sorting = SortOrder.Ascending

                ' The combo text, such as "CORP.COM", is used as an LDAP server name, so the
                ' search is rooted at that domain's default naming context.
                d1 = New DirectoryEntry("LDAP://" + ComboBox1.Text)
                ds = New System.DirectoryServices.DirectorySearcher(d1)
                ds.SearchRoot.Path = "LDAP://" & ComboBox1.Text
                ds.Filter = "(&(objectClass=computer))"
                ' A page size makes the server return large result sets in pages instead of
                ' stopping at its own per-query limit.
                ds.PageSize = 1000
                ' Each of the up to three searches gets a third of the display limit. "/" is
                ' floating division and the result is rounded on assignment to the Integer
                ' property, so 1000 gives 333.
                ds.SizeLimit = GLobals.MaxObjectsToDisplay / 3
                ' Using disposes the result collection, which releases the unmanaged search handle
                ' even when the loop throws.
                Using srs As SearchResultCollection = ds.FindAll
                For Each sr In srs
                    prp = sr.Properties
                    ou = String.Empty
                    tou = String.Empty
                    acct = String.Empty
                    distinguishedname = String.Empty
                    dm = String.Empty
                    adstub = String.Empty


                    mem = String.Empty
                    cn = prp.Item("distinguishedName")
                    ' For Each leaves the last value of the attribute in the variable. For these
                    ' single-valued attributes that is the only value; with no values, the
                    ' variable keeps its empty string.
                    For Each mem In cn
                        distinguishedname = mem
                    Next

                    cn = prp.Item("name")

                    For Each mem In cn
                        ou = mem
                    Next

                    acct = ""
                    cn = prp.Item("adspath")
                    For Each mem In cn
                        adspath1 = mem

                        adstub = FixLDAPPath(adspath1)

                    Next
                    dt(0) = ou
                    dt(1) = adstub
                    itm = New ListViewItem(dt)
                    itm.Tag = distinguishedname
                    ' Icon indexes used in this method: 5 for computers, 2 for users, 0 for domain
                    ' local groups and 1 for other groups.
                    itm.ImageIndex = 5
                    ListView2.Items.Add(itm)
                Next
                End Using
            Catch ex As Exception
                ' The message box appears only when nothing was found, so a failure partway
                ' through a large search keeps the rows already collected. The message is logged
                ' either way.
                If ListView2.Items.Count = 0 Then MsgBox("DI2: Warning " + ex.Message)
                GLobals.ZAddtolog("DI1: Warning " + ex.Message)

            End Try
            ListView1.Sorting = SortOrder.None
            Try

                ' The copy runs inside its own Try, so a failure in copying cannot stop the user
                ' search that follows.
                Copy2To1N()
            Catch ex As Exception
            End Try
            Try
                ListView2.Items.Clear()
            Catch ex As Exception
            End Try


            Try
                ListView2.Sorting = SortOrder.Ascending
                Dim de As DirectoryEntry
                Dim dsr As DirectorySearcher
                Dim dres As SearchResult
                Dim dcn, dlo As Object
                Dim dprp As ResultPropertyCollection

                de = New DirectoryEntry("LDAP://" + ComboBox1.Text)

                dsr = New System.DirectoryServices.DirectorySearcher(de)
                dsr.SearchRoot.Path = "LDAP://" & ComboBox1.Text
                dsr.Filter = "(&(objectClass=User)(objectCategory=Person))"
                dsr.SizeLimit = GLobals.MaxObjectsToDisplay / 3
                Using dsrs As SearchResultCollection = dsr.FindAll
                For Each dres In dsrs
                    dprp = dres.Properties
                    Dim dist As String
                    Dim user, ddesc, acc As String
                    dist = String.Empty
                    user = String.Empty
                    ddesc = String.Empty
                    acc = String.Empty
                    Dim path As String
                    path = String.Empty
                    Dim domainname As String


                    Dim drandom As Object

                    drandom = String.Empty
                    domainname = String.Empty
                    Redom = False
                    buser = False
                    Dim dname, ddesc2, dou, datype As Object
                    Dim dik As Integer
                    Dim adsp1 As String

                    dlo = dprp.Item("distinguishedName")
                    For Each drandom In dlo
                        dist = drandom
                    Next

                    dlo = dprp.Item("name")
                    For Each drandom In dlo
                        user = drandom
                    Next

                    ddesc = ""

                    dlo = dprp.Item("adspath")
                    For Each drandom In dlo
                        adsp1 = drandom
                        path = FixLDAPPath(adsp1)
                    Next
                    ' Redom is reset to False for each user just above, so this test passes for
                    ' every user found.
                    If Redom = False Then

                        dt(0) = user
                        dt(1) = path
                        itm = New ListViewItem(dt)
                        itm.Tag = dist
                        itm.ImageIndex = 2
                        ListView2.Items.Add(itm)
                    End If

                Next
                End Using

            Catch ex As Exception
                If ListView2.Items.Count = 0 Then MsgBox("DI2: Warning " + ex.Message)
                GLobals.ZAddtolog("DI2: Warning " + ex.Message)

            End Try
            ' The users now join ListView1 after the computers, and the staging list is emptied
            ' for the group search.
            ListView1.Sorting = SortOrder.None
            Copy2To1N()
            ListView2.Items.Clear()
        End If 'Do computers
        ' Do groups 
        Dim group1 As Integer
        Dim gdc, dlocation As Object
        Dim gcn As Object
        Dim gprp As ResultPropertyCollection

        Dim d1g As DirectoryEntry
        Dim dsg As DirectorySearcher
        Dim drg As SearchResult
        Dim group2 As Integer
        Dim grp1 As Integer
        Dim grpdesc, eml, tdiscription As String
        Dim gvgrp As Object

        ' The group search runs for every branch, and its results are filtered by CheckGroupTypes
        ' against GrScope.
        Try
            d1g = New DirectoryEntry("LDAP://" + ComboBox1.Text)
            dsg = New DirectorySearcher(d1g)
            dsg.SearchRoot.Path = "LDAP://" & ComboBox1.Text
            dsg.Filter = "(objectcategory=group)"
            dsg.SizeLimit = GLobals.MaxObjectsToDisplay / 3
            Using dsgs As SearchResultCollection = dsg.FindAll
            For Each drg In dsgs
                gprp = drg.Properties

                Dim compname, compdesc, cmptype, compdwgn, compdispname As Object
                Dim compou, compadspath As String
                compou = String.Empty
                compadspath = String.Empty
                compdwgn = String.Empty
                grpdesc = String.Empty
                cmptype = String.Empty
                tdiscription = String.Empty



                gdc = gprp.Item("distinguishedName")

                For Each gvgrp In gdc
                    compdwgn = gvgrp
                Next
                compname = gprp.Item("name")
                For Each gvgrp In compname
                    compou = gvgrp
                Next
                ' Reading the description sits in its own Try, so a problem with that attribute
                ' only blanks the text and does not drop the group.
                Try
                    gdc = gprp.Item("description")
                    For Each gvgrp In gdc
                        tdiscription = gvgrp
                    Next
                Catch ex As Exception
                    tdiscription = ""
                End Try
                gdc = gprp.Item("adspath")
                For Each gvgrp In gdc
                    compdispname = gvgrp
                    compadspath = FixLDAPPath(compdispname)
                Next

                Dim adg As Object
                adg = gprp.Item("grouptype")
                cmptype = String.Empty
                ' grouptype is a single integer. Each value is converted to Integer, and the last
                ' one is kept for the filter and icon tests below.
                For Each grp1 In adg
                    group2 = grp1
                Next

                ' The distinguished name is passed, not the display path, so the "CN=BUILTIN,DC="
                ' test in CheckGroupTypes compares against the form it is written for.
                If CheckGroupTypes(GrScope, group2, CStr(compdwgn)) Then
                    dt(0) = compou
                    dt(1) = compadspath
                    itm = New ListViewItem(dt)
                    itm.Tag = compdwgn

                    ' Domain local groups get icon 0 from their grouptype bit. Every other group
                    ' gets icon 1 through either branch.
                    If (group2 And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) <> 0 Then
                        itm.ImageIndex = 0
                    Else
                        If InStr(cmptype.ToUpper, "SECURITY") > 0 Then
                            itm.ImageIndex = 1
                        Else
                            itm.ImageIndex = 1
                        End If
                    End If

                    ListView2.Items.Add(itm)
                End If
            Next
            End Using
        Catch ex As Exception
            If ListView2.Items.Count = 0 Then MsgBox("DI2: Warning " + ex.Message)
            GLobals.ZAddtolog("DI2: Error " + ex.Message)

        End Try
        ListView1.Sorting = SortOrder.None
        Copy2To1N()

        ' Re-enables the controls only after the final copy, so the user cannot start a second
        ' search or add entries while ListView1 is still being filled.
        LockButtons(False)
        InSearch = False
    End Sub
    ''' <summary>
    ''' Performs the same computers, users and groups search without locking the buttons and without
    ''' the display-limit caps or Using blocks. Errors are written as rows into the list views
    ''' instead of message boxes, and the window caption is finally set to the number of rows in
    ''' ListView1.
    ''' </summary>
    Private Sub Doit2_OLD()
        Dim Redom, buser As Boolean
        InSearch = True
        ListView1.Items.Clear()
        ListView2.Items.Clear()

        ListView1.Sorting = SortOrder.None
        ListView2.Sorting = SortOrder.Ascending
        Dim z5 As Integer

        Dim d1 As DirectoryEntry
        Dim ds As DirectorySearcher
        Dim sr As SearchResult
        Dim res(2) As Object
        Dim distinguishedname As String
        Dim cn, lo As Object
        Dim itm As ListViewItem
        Dim prp As ResultPropertyCollection
        Dim adpath, name, Ttype As Object
        Dim mem, ou, tou, acct As String
        Dim adspath, adstub As String
        Dim adspath1 As String
        Dim z, i, j, za As Integer
        Dim oi As String
        Dim dt(1) As String

        Dim groupd As Integer
        Dim gr1 As Integer
        Dim desc As Object
        Dim dm As String

        If GLobals.DMGroupsBranch = 0 Then
            Try
                ListView2.Sorting = SortOrder.Ascending

                d1 = New DirectoryEntry("LDAP://" + ComboBox1.Text)
                ds = New System.DirectoryServices.DirectorySearcher(d1)
                ds.SearchRoot.Path = "LDAP://" & ComboBox1.Text
                ds.Filter = "(&(objectClass=computer))"
                ds.PageSize = 1000
                For Each sr In ds.FindAll
                    prp = sr.Properties
                    ou = String.Empty
                    tou = String.Empty
                    acct = String.Empty
                    distinguishedname = String.Empty
                    dm = String.Empty
                    adstub = String.Empty


                    mem = String.Empty
                    cn = prp.Item("distinguishedName")
                    For Each mem In cn
                        distinguishedname = mem
                    Next

                    cn = prp.Item("name")

                    For Each mem In cn
                        ou = mem
                    Next
                    Try
                        cn = prp.Item("description")
                        For Each mem In cn
                            dm = mem
                        Next
                    Catch ex As Exception
                        dm = ""
                    End Try

                    cn = prp.Item("adspath")
                    For Each mem In cn
                        adspath1 = mem
                        adstub = FixLDAPPath(adspath1)

                    Next
                    dt(0) = ou
                    dt(1) = adstub
                    itm = New ListViewItem(dt)
                    itm.Tag = distinguishedname
                    itm.ImageIndex = 5
                    ListView2.Items.Add(itm)
                Next
            Catch ex As Exception

                ' An error here becomes a row in ListView1 itself, so it shows among the results
                ' and can be selected like them.
                ListView1.Items.Add("Error " + ex.Message)

            End Try
            ListView1.Sorting = SortOrder.None

            Copy2To1()
            ListView2.Items.Clear()
            'do users

            Try
                ListView2.Sorting = SortOrder.Ascending
                Dim de As DirectoryEntry
                Dim dsr As DirectorySearcher
                Dim dres As SearchResult
                Dim dcn, dlo, dado, damail, ddnm As Object
                Dim dprp As ResultPropertyCollection

                de = New DirectoryEntry("LDAP://" + ComboBox1.Text)

                dsr = New System.DirectoryServices.DirectorySearcher(de)
                dsr.SearchRoot.Path = "LDAP://" & ComboBox1.Text
                dsr.Filter = "(&(objectClass=User)(objectCategory=Person))"

                ' Users are capped at a fixed 1000 rather than a share of
                ' GLobals.MaxObjectsToDisplay.
                dsr.SizeLimit = 1000
                For Each dres In dsr.FindAll
                    dprp = dres.Properties
                    Dim dist As String
                    Dim user, ddesc, acc As String
                    dist = String.Empty
                    user = String.Empty
                    ddesc = String.Empty
                    acc = String.Empty
                    Dim path As String
                    path = String.Empty
                    Dim domainname As String


                    Dim drandom As Object

                    drandom = String.Empty
                    domainname = String.Empty
                    Redom = False
                    buser = False
                    Dim dname, ddesc2, dou, datype As Object
                    Dim dik As Integer
                    Dim adsp1 As String

                    dlo = dprp.Item("distinguishedName")
                    For Each drandom In dlo
                        dist = drandom
                    Next

                    dlo = dprp.Item("name")
                    For Each drandom In dlo
                        user = drandom
                    Next
                    Try
                        dlo = dprp.Item("description")
                        For Each drandom In dlo
                            ddesc = drandom
                        Next
                    Catch ex As Exception
                        ddesc = ""
                    End Try

                    dlo = dprp.Item("adspath")
                    For Each drandom In dlo
                        adsp1 = drandom

                        path = FixLDAPPath(adsp1)
                    Next
                    If Redom = False Then

                        dt(0) = user
                        dt(1) = path
                        itm = New ListViewItem(dt)
                        itm.Tag = dist
                        itm.ImageIndex = 2
                        ListView2.Items.Add(itm)
                    End If

                Next

            Catch ex As Exception
                ListView1.Items.Add("Error " + ex.Message)
            End Try
            ListView1.Sorting = SortOrder.None
            Copy2To1()
            ListView2.Items.Clear()


        End If 'do groups for servers and domain root
        'do groups for other stuff
        Dim group1 As Integer
        Dim gdc, glo, gado, gamail, gdnm, gvgrp, gdm As Object
        Dim gprp As ResultPropertyCollection

        Dim d1g As DirectoryEntry
        Dim dsg As DirectorySearcher
        Dim drg As SearchResult
        Dim group2 As Integer
        Dim grp1 As Integer

        Try
            d1g = New DirectoryEntry("LDAP://" + ComboBox1.Text)
            dsg = New DirectorySearcher(d1g)
            dsg.SearchRoot.Path = "LDAP://" & ComboBox1.Text
            dsg.Filter = "(objectcategory=group)"
            dsg.PageSize = 1000
            For Each drg In dsg.FindAll
                gprp = drg.Properties
                Dim compname, compdesc, cmptype, compdwgn, compdispname As Object
                Dim compou, compadspath, grpdesc As String
                compou = String.Empty
                compadspath = String.Empty
                compdwgn = String.Empty
                grpdesc = String.Empty
                cmptype = String.Empty

                gdc = gprp.Item("distinguishedName")

                For Each gvgrp In gdc
                    compdwgn = gvgrp
                Next
                compname = gprp.Item("name")
                For Each gvgrp In compname
                    compou = gvgrp
                Next
                Try
                    gdc = gprp.Item("description")
                    For Each gvgrp In gdc
                        gdm = gvgrp
                    Next
                Catch ex As Exception
                    gdm = ""
                End Try
                gdc = gprp.Item("adspath")
                For Each gvgrp In gdc
                    compdispname = gvgrp
                    compadspath = FixLDAPPath(compdispname)
                Next
                Dim adg As Object
                adg = gprp.Item("grouptype")
                cmptype = String.Empty
                For Each grp1 In adg
                    group2 = grp1
                Next

                ' Here the FixLDAPPath display form is passed as adspath, so the Builtin test in
                ' CheckGroupTypes compares "CN=BUILTIN,DC=" against that form rather than a
                ' distinguished name.
                If CheckGroupTypes(GrScope, group2, compadspath) Then
                    dt(0) = compou
                    dt(1) = compadspath
                    itm = New ListViewItem(dt)
                    itm.Tag = compdwgn

                    If InStr(cmptype.ToUpper, "LOCAL") > 0 Then
                        itm.ImageIndex = 0
                    Else
                        If InStr(cmptype.ToUpper, "SECURITY") > 0 Then
                            itm.ImageIndex = 1
                        Else
                            itm.ImageIndex = 1
                        End If
                    End If

                    ListView2.Items.Add(itm)
                End If
            Next
        Catch ex As Exception
            ListView2.Items.Add("Error " + ex.Message)
        End Try
        ListView1.Sorting = SortOrder.None
        Copy2To1()
        InSearch = False
        ' The count covers every row in ListView1, which in branch 0 also includes computers and
        ' users.
        Me.Text = "Found " + ListView1.Items.Count.ToString + " groups"
    End Sub
    ''' <summary>
    ''' Appends each ListView2 row to ListView1 with its name, path, Tag (the distinguished name)
    ''' and icon. A row without a second subitem throws, is skipped, and the copy continues.
    ''' </summary>
    Private Sub Copy2To1N()
        Dim z As Integer

        Dim itm As ListViewItem
        Dim ss(1) As String

        For z = 0 To ListView2.Items.Count - 1
            Try
                ss(0) = ListView2.Items.Item(z).Text
                ss(1) = ListView2.Items.Item(z).SubItems(1).Text
                ' Reusing ss on every pass is sound because the ListViewItem constructor builds
                ' its subitems from the array's values at that moment.
                itm = New ListViewItem(ss)
                itm.Tag = ListView2.Items.Item(z).Tag
                itm.ImageIndex = ListView2.Items.Item(z).ImageIndex
                ListView1.Items.Add(itm)
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Has the same body as Copy2To1N and is called from Doit2_OLD.
    ''' </summary>
    Private Sub Copy2To1()
        Dim z As Integer

        Dim itm As ListViewItem
        Dim ss(1) As String

        For z = 0 To ListView2.Items.Count - 1
            Try
                ss(0) = ListView2.Items.Item(z).Text
                ss(1) = ListView2.Items.Item(z).SubItems(1).Text
                itm = New ListViewItem(ss)
                itm.Tag = ListView2.Items.Item(z).Tag
                itm.ImageIndex = ListView2.Items.Item(z).ImageIndex
                ListView1.Items.Add(itm)
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' When the target is a global group and the selected domain is not its own, ListView1 is
    ''' disabled. Doit2 still fills it, but a disabled list takes no selection or double-click, so
    ''' nothing from the other domain can be added this way.
    ''' </summary>
    Private Sub PropList()

        If GrScope = 1 And ComboBox1.Text <> Domname Then
            ListView1.Items.Clear()
            ListView1.Enabled = False
        Else
            ListView1.Enabled = True
        End If
        Dim dt As String
        dt = ComboBox1.Text()

        islocal = False
        TContainer = dt
        Doit2()

    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Ignores the change events raised while FrmINit is filling the combo before Load
        ' finishes.
        If Initialized = False Then Exit Sub
        PropList()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Hands the picked list back through the same global that FrmINit emptied, and the caller
    ''' reads it after the dialog returns OK.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        GLobals.DomGroupGroups = sgroups.Text
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    ''' <summary>
    ''' Builds "DOMAIN\name" for each selected row and appends it to sgroups with ";". For example,
    ''' with "CORP.COM" selected and rows "Admins" and "Bob", existing text "X" becomes
    ''' "X;CORP.COM\Admins;CORP.COM\Bob".
    ''' </summary>
    Private Sub AddtoPickedList()
        Dim a As Integer
        Dim ck As String = String.Empty
        Dim ss As String
        Dim c As String = sgroups.Text
        ss = ""
        For Each a In ListView1.SelectedIndices
            If ss.Length = 0 Then
                ss = ss + ComboBox1.Text + "\" + ListView1.Items(a).Text
            Else
                ss = ss + ";" + ComboBox1.Text + "\" + ListView1.Items(a).Text
            End If
        Next
        ss = ss.Replace(";;", ";")
        If c.Length > 0 Then
            sgroups.Text = c & ";" & ss
        Else
            sgroups.Text = ss
        End If
    End Sub

    Private Sub bnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click
        AddtoPickedList()
    End Sub


    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        AddtoPickedList()
    End Sub
    ''' <summary>
    ''' Resolves one entry of sgroups to a canonical name, or returns an empty string. A name whose
    ''' first backslash is past position 2, such as "CORP\bob", is checked directly through
    ''' VerifyUser("CORP", "bob"). Otherwise, if the combo holds three or more domains, a selSearch
    ''' dialog searches all of them at once. With fewer domains, each domain is searched in turn and
    ''' the first non-empty answer wins.
    ''' </summary>
    Private Function VerifyDomainUser(ByVal Username As String) As String
        Dim things(), tst1 As String
        Dim z As Integer
        Dim dfound As String
        Try
            If InStr(Username, "\") > 2 Then
                tst1 = Username
                If InStr(tst1, "\\") = 1 Then
                    tst1 = tst1.Replace("\\", "")
                End If
                things = tst1.Split("\")
                Return VerifyUser(things(0), things(1))
            End If
        Catch ex As Exception
        End Try
        If ComboBox1.Items.Count > 2 Then
            Dim ll As String

            For z = 0 To ComboBox1.Items.Count - 1
                ' Items containing "\\" are left out of the search roots. The remaining names are
                ' joined with ";" for the dialog.
                If InStr(ComboBox1.Items.Item(z), "\\") = 0 Then
                    ll = ll & ComboBox1.Items.Item(z)
                    If z < ComboBox1.Items.Count - 1 Then ll = ll + ";"
                End If
            Next

            x1 = New selSearch
            SearchResponse = String.Empty
            x1.SearchRoot = ll
            x1.SearchFor = Username
            If x1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then SearchCancelled = True
            x1.Dispose()
            Return SearchResponse
        Else

            Dim cmp As String
            For z = 0 To ComboBox1.Items.Count - 1
                cmp = ComboBox1.Items.Item(z)
                If InStr(cmp, "\\") = 0 Then
                    dfound = verifyDomainUser1(cmp, Username)
                    If dfound IsNot Nothing AndAlso dfound.Length > 0 Then Return dfound
                End If
            Next
            Return String.Empty


        End If
    End Function
    Private Function VerifyUser(ByVal dom As String, ByVal Usr As String) As String
        Try
            If GetObject("WinNT://" + dom + "/" + Usr) IsNot Nothing Then
                Return UCase(dom + "\" + Usr)
            Else
                Return String.Empty
            End If

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Escapes characters that would break the LDAP filter. The backslash is replaced first so that
    ''' the escapes added for the other characters are not escaped again; for example, "a(b" becomes
    ''' "a\28b".
    ''' </summary>
    Private Function EscapeLdapValue(ByVal s As String) As String
        If s Is Nothing Then Return s
        Return s.Replace("\", "\5c").Replace("(", "\28").Replace(")", "\29").Replace(ControlChars.NullChar, "\00")
    End Function
    ''' <summary>
    ''' Prefix search: finds users and groups whose name begins with SearchMask under thepath. More
    ''' than one hit opens selSearch and returns the user's picks. Exactly one user returns
    ''' "thepath\name". Otherwise the first group found is returned, and no hits give an empty
    ''' string. An exception shows a message and the function returns Nothing, which
    ''' VerifyDomainUser checks for.
    ''' </summary>
    Private Function verifyDomainUser1(ByVal thepath As String, ByVal SearchMask As String) As String
        ' Searches AD for entries matching a criteria
        Dim r1, r2 As SearchResultCollection
        Try
            Dim sr1, sr2 As DirectorySearcher
            Dim ldappath As String = thepath
            Dim r1cnt As Integer = 0
            Dim r2cnt As Integer = 0
            Dim cnt As Integer = 0
            ' Lets plain domain names from the combo, such as "CORP.COM", be passed in.
            If InStr(ldappath.ToUpper, "LDAP://") = 0 Then ldappath = "LDAP://" + ldappath
            sr1 = New System.DirectoryServices.DirectorySearcher(ldappath)
            sr1.PageSize = 1000
            sr1.Filter = "(&(objectCategory=user)(name=" + EscapeLdapValue(SearchMask) + "*))"


            sr1.SearchRoot.Path = ldappath

            r1 = sr1.FindAll()

            ' r1cnt holds the user count and r2cnt holds the group count.
            r1cnt = r1.Count

            cnt = cnt + r1.Count
            sr2 = New System.DirectoryServices.DirectorySearcher(ldappath)
            sr2.PageSize = 1000

            sr2.Filter = "(&(objectCategory=group)(name=" + EscapeLdapValue(SearchMask) + "*))"

            sr2.SearchRoot.Path = ldappath

            r2 = sr2.FindAll
            r2cnt = r2.Count
            cnt = cnt + r2.Count
            If cnt > 1 Then
                x1 = New selSearch
                SearchResponse = String.Empty
                x1.SearchRoot = thepath
                x1.SearchFor = SearchMask
                If x1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then SearchCancelled = True
                x1.Dispose()
                Return SearchResponse
            End If
            If r1cnt = 1 Then
                Dim res As SearchResult
                For Each res In r1
                    Dim subentry As New DirectoryEntry(res.Path)
                    Dim col(4) As String
                    col(0) = subentry.Name
                    ' Strips a leading "CN=" from the entry name. For example, "CN=bob" under
                    ' "CORP.COM" is returned as "CORP.COM\bob".
                    If InStr(col(0).ToUpper, "CN=") = 1 Then col(0) = Mid(col(0), 4, col(0).Length)
                    col(1) = thepath
                    col(2) = subentry.Properties.Item("description").Value
                    Return (thepath + "\" + col(0))

                Next


            Else
                If Not r2 Is Nothing Then
                    Dim res As SearchResult
                    For Each res In r2
                        Dim subentry As New DirectoryEntry(res.Path)

                        Dim col(4) As String
                        col(0) = subentry.Name
                        If InStr(col(0).ToUpper, "CN=") = 1 Then col(0) = Mid(col(0), 4, col(0).Length)
                        col(1) = thepath


                        col(2) = subentry.Properties.Item("description").Value

                        Return (thepath + "\" + col(0))
                    Next


                End If
            End If
            Return String.Empty
        Catch ex As Exception
            MsgBox("Error during VerifyDomainUser:" + ex.Message)
        Finally
            ' Both collections are disposed on every exit path, including the early return after
            ' the selSearch dialog.
            If r1 IsNot Nothing Then r1.Dispose()
            If r2 IsNot Nothing Then r2.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Accumulates frmSelCorrect's chosen names as a ";"-joined list. A Remove event clears the
    ''' whole response whatever Name it carries.
    ''' </summary>
    Private Sub flc_ModEntry(ByVal Name As String, ByVal Remove As Boolean) Handles flc.ModEntry
        If Remove = True Then
            flcresponse = String.Empty
        Else
            If flcresponse.Length = 0 Then
                flcresponse = Name
            Else
                flcresponse = flcresponse + ";" + Name
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each selection in selSearch appends "loc\name". SearchResponse is emptied just before every
    ''' dialog is shown, so it holds only that dialog's picks.
    ''' </summary>
    Private Sub x1_showdata(ByVal name As String, ByVal loc As String, ByVal otype As String, ByVal rdata As String) Handles x1.Showdata
        Dim lc As String = loc
        If InStr(lc, "=") > 0 Then
        End If
        If SearchResponse.Length = 0 Then
            SearchResponse = loc + "\" + name
        Else
            SearchResponse = SearchResponse + ";" + loc + "\" + name
        End If
    End Sub

    ''' <summary>
    ''' Splits sgroups on ";" and replaces each entry with its resolved form. An unresolved entry is
    ''' left unchanged unless a search was cancelled, in which case frmSelCorrect may supply a
    ''' replacement. Because SearchCancelled is cleared only once, one cancel makes every later
    ''' unresolved entry in the same run offer frmSelCorrect as well.
    ''' </summary>
    Private Sub SearchForUser()
        Dim things() As String
        Dim z As Integer
        Dim dt, tt As String
        Dim foundus As Boolean
        If sgroups.Text.Length = 0 Then Exit Sub
        things = sgroups.Text.Split(";")
        SearchCancelled = False
        For z = 0 To things.Length - 1
            dt = things(z)
            Try
                tt = dt
                foundus = False

                dt = VerifyDomainUser(tt)
                If dt.Length = 0 Then
                    'since dt.length = 0, the user appears to be invalid...
                    'let's check on the user clicking cancel button on our search
                    If SearchCancelled = True Then
                        Me.Cursor = Cursors.Default
                        flcresponse = String.Empty
                        flc = New frmSelCorrect
                        flc.EntryName = tt
                        If flc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                            ' If the user removed everything in frmSelCorrect, flcresponse is
                            ' empty, and the entry is dropped when the list is rebuilt below.
                            things(z) = flcresponse
                        End If
                        flc.Dispose()
                    End If

                Else
                    'user is ok...let's replace away
                    things(z) = dt
                End If
            Catch ex As Exception
                MsgBox("Error during SearchForUser:" + ex.Message)
            End Try
        Next
        Dim st As String
        Try
            st = String.Empty
            For z = 0 To things.Length - 1
                ' Empty entries, whether from cleared corrections or doubled separators, are
                ' skipped here.
                If things(z).Length > 0 Then st = st + things(z) + ";"
            Next
            ' Removes the trailing separator, so "A;B;" becomes "A;B".
            If st.Length > 0 Then st = Mid(st, 1, st.Length - 1)
            sgroups.Text = st
        Catch ex As Exception
            MsgBox("An unexpected error occurred")
        End Try
    End Sub

    Private Sub bncheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bncheck.Click
        ' The wait cursor is set here, and frmSelCorrect sets it back to the default before it
        ' opens.
        Me.Cursor = Cursors.WaitCursor
        SearchForUser()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DmGroupAdd_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    End Sub
End Class
