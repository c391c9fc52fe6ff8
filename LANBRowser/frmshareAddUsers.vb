' Lets the user pick users and groups, from the share's own computer or from its domain and the
' domains that domain trusts, and hands the chosen names back through the permsSelected event. On
' load the computer in logst is bound through WinNT ADSI, and its parent decides what goes into
' ComboBox1: the computer entry (prefixed with \\), the domain, and the domains returned by
' DsEnumerateDomainTrusts. Choosing a combo entry refills ListView1, through WinNT for \\ entries
' and through LDAP searches for domains. Picked rows are appended to tb1 as a semicolon list.
' Button3 resolves typed names against local computers and then domains, and Button1 raises
' permsSelected once per non-empty entry and then closes the form. IsLocal, SearchResponse,
' SearchCancelled and flcresponse carry state between these handlers and the selSearch and
' frmSelCorrect dialogs.
Imports System
Imports System.DirectoryServices
Imports ADODB
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Public Class frmshareAddUsers

    Private logst As SharetoModify  'structure containing Computer Name and share name
    ''' <summary>
    ''' True when the selected combo entry starts with \\ (a computer) and False for a domain; set
    ''' in ComboBox1_SelectedIndexChanged and read by the enumeration methods and FindNames.
    ''' </summary>
    Private IsLocal As Boolean = False
    ''' <summary>
    ''' Checked on close to decide whether TThread must be aborted; ComboBox1_SelectedIndexChanged
    ''' clears it before enumerating on the calling thread.
    ''' </summary>
    Private TRunning As Boolean = False
    Private TThread As Thread
    ''' <summary>
    ''' The selected combo text with any leading \\ removed; EnumUserThread reads it here instead of
    ''' taking a parameter.
    ''' </summary>
    Private TContainer As String = String.Empty
    ''' <summary>
    ''' Set when a selSearch dialog is cancelled; SearchForUser clears it once before its loop and
    ''' reads it to decide whether to offer frmSelCorrect.
    ''' </summary>
    Private SearchCancelled As Boolean = False
    ''' <summary>
    ''' Filled by flc_ModEntry while frmSelCorrect is open; an empty value means the entry is to be
    ''' dropped.
    ''' </summary>
    Private flcresponse As String = String.Empty
    ''' <summary>
    ''' Filled by x1_showdata as location\name while selSearch is open, and returned by the verify
    ''' methods after the dialog closes.
    ''' </summary>
    Private SearchResponse As String = String.Empty


    ''' <summary>
    ''' Raised from Button1_Click once for each non-empty entry in tb1, in list order.
    ''' </summary>
    Public Event permsSelected(ByVal name As String)

    Private Const DS_DIRECTORY_SERVICE_REQUIRED As Integer = &H10      ' DC is required to
    ' be running Windows NT 5.0 or later. This flag also causes this function to return the
    ' IP name of the primary domain controller emulator if the specified domain name is a
    ' Windows NT 4.0 or earlier domain name. Otherwise, the primary domain controller
    ' emulator name is not returned. This flag is typically used by applications that run
    ' only on systems running Windows NT 5.0 or later. The Windows NT 4.0 or earlier DC
    ' locator algorithm can be forced by using an empty domain name and setting this
    ' flag.

    Private Const DS_DOMAIN_IN_FOREST As Integer = &H1 ' The domain identified by the DomainName
    ' parameter is in the same forest as the domain of the computer running this function.
    ' If the computer running this function is running Windows NT 4.0 or earlier, or is not
    ' joined to a Windows Active Directory domain, this function fails

    Private Const DS_DOMAIN_DIRECT_OUTBOUND As Integer = &H2 ' The domain identified by the DomainName
    ' parameter has a direct trust with the domain of the computer using this function. DCs
    ' in this domain or its subordinate domains are guaranteed to have knowledge of the
    ' specified domain, and they are able to validate a user in that domain

    Private Const DS_DOMAIN_TREE_ROOT As Integer = &H4 ' The domain identified by the DomainName
    ' parameter is the root of a domain tree

    Private Const DS_DOMAIN_PRIMARY As Integer = &H8 ' The domain identified by the DomainName
    ' parameter is the primary domain of the domain controller receiving the request. DCs
    ' in the root domain never return this value as a domain flag

    Private Const DS_DOMAIN_NATIVE_MODE As Integer = &H10 ' Windows NT 4.0 style replication is disabled.
    ' The domain DCs are running Windows 2000, or the root domain is not running Windows
    ' NT mixed domain mode

    Private Const DS_DOMAIN_DIRECT_INBOUND As Integer = &H20 ' The domain identified by the DomainName
    ' parameter has a direct trust with the domain of the computer using this function. DCs
    ' in this domain or its subordinate domains are guaranteed to have knowledge of the
    ' domain of the computer using this function, and they are able to validate a user in
    ' the domain of the computer using this function

    Private Const DS_IS_FLAT_NAME As Integer = &H10000 ' The DomainName parameter is a NetBIOS name for
    ' the domain

    Private Const DS_IS_DNS_NAME As Integer = &H20000 ' The DomainName parameter is a domain name. This
    ' flag is always ignored and returned by the function

    Private Const DS_RETURN_DNS_NAME As Integer = &H40000000 ' The DomainControllerName field returned
    ' in the DOMAIN_CONTROLLER_INFO, if not NULL, will be in DNS name format. The DcSiteName
    ' and ClientSiteName fields if not NULL, will be in site DNS name format. This flag is
    ' always ignored and returned by the function

    Private Const DS_RETURN_FLAT_NAME As Integer = &H80000000 ' The DomainControllerName field returned
    ' in the DOMAIN_CONTROLLER_INFO, if not NULL, will be in NetBIOS name format. The DcSiteName
    ' and ClientSiteName fields if not NULL, will be in site NetBIOS name

    REM DsGetDcName function returns the following structure:

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> Public Structure DOMAIN_CONTROLLER_INFO

        ''' <summary>
        ''' Field order and types must match the native structure returned by DsGetDcName, because
        ''' GetDCName copies it with PtrToStructure; CharSet.Auto pairs with the Auto declaration of
        ''' DsGetDcName so both use the same string width.
        ''' </summary>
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

    REM this structure gets returned by DsEnumerateDomainTrusts
    Private Structure DS_DOMAIN_TRUSTS

        ''' <summary>
        ''' Field order must match the native trust record: GetTrusts steps through the returned
        ''' array using Marshal.SizeOf of this structure as the stride, so an added or reordered
        ''' field would misread every record after the first.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPTStr)> Dim lpszNetBIOSDomainName As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPTStr)> Dim lpszDNSDomainName As String
        Dim luFlags As Integer
        Dim luParentIndex As Integer
        Dim luTrustType As Integer
        Dim luTrustAttributes As Integer
        Dim pSID As System.IntPtr
        Dim gGUID As System.Guid

    End Structure

    ''' <summary>
    ''' FormInit has to run after InitializeComponent; it copies the shared SharetoMod value into
    ''' logst, whose ShDevice the Load handler enumerates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        FormInit()
    End Sub

    Private Sub FormInit()
        logst = SharetoMod
    End Sub
    ''' <summary>
    ''' Adds the well-known accounts as ListView1 rows with ImageIndex 3 and a WinNT path as Tag;
    ''' AddSelected relies on ImageIndex 3 to give these names a leading backslash instead of the
    ''' computer name.
    ''' </summary>
    Private Sub AddbuiltIns()
        doBuiltIns("Everyone", "WinNT://Everyone")
        doBuiltIns("ANONYMOUS LOGON", "WinNT://NT AUTHORITY/ANONYMOUS LOGON")
        doBuiltIns("Authenticated Users", "WinNT://NT AUTHORITY/Authenticated Users")
        doBuiltIns("BATCH", "WinNT://NT AUTHORITY/BATCH")
        doBuiltIns("CREATOR GROUP", "WinNT://CREATOR GROUP")
        doBuiltIns("CREATOR OWNER", "WinNT://CREATOR OWNER")
        doBuiltIns("DIALUP", "WinNT://NT AUTHORITY/DIALUP")
        doBuiltIns("INTERACTIVE", "WinNT://NT AUTHORITY/INTERACTIVE")
        doBuiltIns("NETWORK", "WinNT://NT AUTHORITY/NETWORK")
        doBuiltIns("SERVICE", "WinNT://NT AUTHORITY/SERVICE")
        doBuiltIns("SYSTEM", "WinNT://NT AUTHORITY/SYSTEM")
        doBuiltIns("TERMINAL SERVER USER", "WinNT://NT AUTHORITY/TERMINAL SERVER USER")

    End Sub
    ''' <summary>
    ''' ImageIndex 3 is the marker AddSelected tests for built-ins, so rows of other kinds must not
    ''' use it.
    ''' </summary>
    Private Sub doBuiltIns(ByVal sname As String, ByVal path As String)
        Dim it As New ListViewItem(sname)
        it.ImageIndex = 3
        it.Tag = path
        Me.ListView1.Items.Add(it)
    End Sub
    Private Sub AddEveryone()
        doBuiltIns("Everyone", "WinNT://Everyone")
    End Sub
    ''' <summary>
    ''' Selecting the first combo entry inside EnumContainer is what triggers the first load of
    ''' ListView1.
    ''' </summary>
    Private Sub frmshareAddUsers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EnumContainer(logst.ShDevice)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub EnumContainer(ByVal Dname As String)
        Dim str As String = Dname
        If InStr(str, "\\") > 0 Then
            str = Mid$(str, 3, str.Length)
        End If
        Dim x As ActiveDs.IADsComputer
        x = CType(GetObject("WinNT://" & str & ",computer"), ActiveDs.IADsComputer)
        Dim c As ActiveDs.IADs
        Dim mstr As String = x.Parent
        c = CType(GetObject(mstr), ActiveDs.IADs)
        Dim Cs As String = c.Class
        If IsADomain(c.Name) Then  'See if the computer is in a Domain
            'include the backup DCs.
            If Not IsAdc(str) Then
                ComboBox1.Items.Add("\\" & str)
            End If
            ComboBox1.Items.Add(c.Name)
            GetTrusts(c.Name)
            ComboBox1.SelectedIndex = 0
        Else
            ComboBox1.Items.Add("\\" & str)
            ComboBox1.SelectedIndex = 0
        End If

    End Sub
    ''' <summary>
    ''' Treats DC, PDC, BDC, PRIMARYDC and BACKUPDC, in any letter case, as a domain controller; any
    ''' other result, or any exception from CNetEnum, gives False, so an unreachable machine is
    ''' still listed as a computer.
    ''' </summary>
    Private Function IsAdc(ByVal Dname As String) As Boolean
        Try
            Dim netEnum As New CNetEnum
            Dim res As String = netEnum.Ztype(Dname)
            Select Case res.ToUpper
                Case "DC", "PDC", "BDC" : Return True
                Case "PRIMARYDC", "BACKUPDC" : Return True
            End Select
            Return False 'not a DC
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Asks the controller found by GetDCName for domains with a direct trust in either direction
    ''' (flags &amp;H20 Or &amp;H2 = &amp;H22) and appends each NetBIOS name to ComboBox1 after the
    ''' domain itself. On a non-zero result nothing is added and the code is logged.
    ''' </summary>
    Private Sub GetTrusts(ByVal S As String)
        Dim DomainName As String = S
        Dim DomainTrusts As Integer
        Dim Domain As Object = Me.GetDCName(DomainName)
        Dim myTrusts As DS_DOMAIN_TRUSTS
        Dim TrustStru As IntPtr
        ' DIRECT_OUTBOUND adds the domains this domain trusts, whose users it can validate.
        ' Domain is "" when GetDCName failed.
        Dim result As Integer = DsEnumerateDomainTrusts(Domain, DS_DOMAIN_DIRECT_INBOUND Or DS_DOMAIN_DIRECT_OUTBOUND, TrustStru, DomainTrusts)
        Dim i As Integer = 0
        If result = 0 Then
            Dim myTrustStru As IntPtr = TrustStru
            ' The API returns one contiguous block of DomainTrusts records; the pointer advances
            ' by the managed size of one record each pass, so for three trusts it reads at offsets
            ' 0, size and 2*size from the start.
            While (i < DomainTrusts)
                myTrusts = Marshal.PtrToStructure(myTrustStru, GetType(DS_DOMAIN_TRUSTS))
                ComboBox1.Items.Add(myTrusts.lpszNetBIOSDomainName)
                myTrustStru = New IntPtr((myTrustStru.ToInt64 + Marshal.SizeOf(myTrusts)))
                i = i + 1
            End While
            'cleanup
            NetApiBufferFree(TrustStru)
        Else
            ZAddtolog("DsEnumerateDomainTrusts failed: " & result.ToString)
        End If
    End Sub
    Private Declare Ansi Function LookupAccountSidP2 Lib "advapi32.dll" Alias "LookupAccountSidA" (ByVal lpSystemName As String, ByVal Sid As Integer, ByVal name As String, ByRef cbName As Integer, ByVal ReferencedDomainName As String, ByRef cbReferencedDomainName As Integer, ByRef peUse As Integer) As Integer
    Private Declare Auto Function DsEnumerateDomainTrusts Lib "Netapi32" (ByVal Servername As String, ByVal Flags As Integer, ByRef Domains As IntPtr, ByRef domainCount As Integer) As Integer
    Private Declare Function NetApiBufferFree Lib "netapi32" (ByVal Buffer As IntPtr) As Integer
    Public Declare Auto Function DsGetDcName Lib "netapi32" (ByVal ComputerName As String, ByVal DomainName As String, ByRef DomainGuid As Guid, ByVal SiteName As String, ByVal Flags As Integer, ByRef DomainControllerInfo As IntPtr) As Integer
    ''' <summary>
    ''' Calls DsGetDcName with no computer or site name and with DS_DIRECTORY_SERVICE_REQUIRED, so
    ''' only a directory-service controller qualifies. On success the structure is copied out before
    ''' NetApiBufferFree releases the buffer, because its string fields point into that buffer; any
    ''' non-zero result returns "".
    ''' </summary>
    Public Function GetDCName(ByVal Domain As String) As String
        Dim lpSystemName As String = Nothing
        Dim DomainGuid As Guid
        Dim lpSiteName As String = Nothing
        Dim DomainControl As IntPtr
        Dim MyDomControl As DOMAIN_CONTROLLER_INFO
        Dim result As Integer = DsGetDcName(lpSystemName, Domain, DomainGuid, lpSiteName, DS_DIRECTORY_SERVICE_REQUIRED, DomainControl)
        If result = 0 Then
            MyDomControl = Marshal.PtrToStructure(DomainControl, GetType(DOMAIN_CONTROLLER_INFO))
            NetApiBufferFree(DomainControl)
            Return MyDomControl.DomainControllerName
        End If
        Return ""
    End Function
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Stores tb1 in the shared LoGroupsToAdd, then raises permsSelected for each entry, skipping
    ''' empty ones such as the middle of "a;;b". The form closes even when nothing was raised.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        LoGroupsToAdd = tb1.Text
        Dim temp As String = LoGroupsToAdd
        Dim d As Integer
        For d = 0 To temp.Split(";").Length - 1
            If temp.Split(";")(d).Length > 0 Then
                RaiseEvent permsSelected(temp.Split(";")(d))
            End If

        Next
        Me.Close()
    End Sub
    ''' <summary>
    ''' Clears ListView1 and runs two paged LDAP searches under the container: person users
    ''' (ImageIndex 1), then groups (ImageIndex 0). Each row shows name and full name and gets no
    ''' Tag, which makes AddSelected prefix the domain name. A failure in one search shows a message
    ''' and the other search still runs.
    ''' </summary>
    Private Sub EnumDomainUsersAD(ByVal Container As String)
        ListView1.Items.Clear()
        Dim entry As DirectoryEntry = New DirectoryEntry("LDAP://" & Container)
        Try
            Dim userSearcher As DirectorySearcher = New DirectorySearcher(entry)
            ' PageSize 1000 makes FindAll page through results instead of stopping at the server's
            ' size limit.
            userSearcher.PageSize = 1000
            userSearcher.Filter = "(&(objectClass=user)(objectCategory=person))"
            Dim name, fullname As String
            Dim Item As String
            Dim user As SearchResult
            For Each user In userSearcher.FindAll()

                Dim cn As Object = user.Properties("name")
                Dim fn As Object = user.Properties("fullName")
                fullname = String.Empty

                ' For a multi-valued property the last value is kept; fullname stays empty when
                ' fullName is missing or unreadable.
                For Each Item In cn
                    name = Item
                Next

                Try
                    For Each Item In fn
                        fullname = Item
                    Next

                Catch ex As Exception

                End Try

                Dim Sar() As String = New String() {name, fullname}
                Dim it As ListViewItem = New ListViewItem(Sar)
                it.ImageIndex = 1
                Me.ListView1.Items.Add(it)
            Next

        Catch ex As Exception
            MsgBox("EnumUsresADU:Error enumerateing Users " & ex.Message)
        End Try
        Try
            Dim UserSearcher2 As DirectorySearcher = New DirectorySearcher(entry)
            UserSearcher2.PageSize = 1000
            UserSearcher2.Filter = "(&(objectClass=group)(objectCategory=group))"

            Dim name, fullname As String
            Dim user As SearchResult
            For Each user In UserSearcher2.FindAll()
                ' Each group is reopened by its path to read name and Fullname; these variables
                ' are declared outside the loop, so a read that throws leaves the previous group's
                ' value in place.
                Dim entry2 As DirectoryEntry = New DirectoryEntry(user.Path)

                Try

                    name = entry2.Properties("name").Value
                Catch ex As Exception

                End Try
                Try
                    fullname = entry2.Properties("Fullname").Value
                Catch ex As Exception

                End Try
                Dim Sar() As String = New String() {name, fullname}
                Dim it As ListViewItem = New ListViewItem(Sar)
                it.ImageIndex = 0
                Me.ListView1.Items.Add(it)
            Next

        Catch ex As Exception
            MsgBox("EnumUsresADG:Error enumerateing Groups " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads ListView1 for TContainer. Domains go to EnumDomainUsersAD; computers are enumerated
    ''' through the WinNT container, with users gathered first in ListView2 and then copied into
    ''' ListView1 after the built-ins.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub EnumUserThread()
        Dim c As String = TContainer
        Dim gname As String
        Me.ListView1.Items.Clear()
        Me.ListView2.Items.Clear()
        Dim Cont As ActiveDs.IADsContainer
        Dim o As ActiveDs.IADs
        Try
            If IsLocal Then
                Cont = CType(GetObject("WinNT://" & c & ",computer"), ActiveDs.IADsContainer)
            Else
                EnumDomainUsersAD(c)
                Exit Sub
            End If


            If Err.Number > 0 Then
                Throw New Exception("Unable to communicate with " & c)
            End If
        Catch ex As Exception
            MsgBox("Unable to communicate with " & c)
            Exit Sub
        End Try

        Dim FType, sPath As String
        Dim lit, lit2 As ListViewItem
        Dim strg() As String
        Dim gType As Integer
        Try
            ' Ascending sort applies only while the loop adds rows; it is switched off again
            ' before built-ins and copied users are appended, so those keep insertion order.
            Me.ListView1.Sorting = SortOrder.Ascending
            For Each o In Cont
                If o.Class.ToUpper = "USER" Or _
                    o.Class.ToUpper = "GROUP" Then
                    'Bad!Bad! Did not test for Null values in OU returned
                    Try
                        FType = o.Name
                        gname = CStr(CType(o, Object).Description)
                        sPath = FixADSPath(o.ADsPath)
                    Catch ex As Exception

                    End Try
                    ' The group branch runs only when IsLocal is False, which this WinNT path
                    ' never reaches, so only users are kept here; groups whose grouptype has the
                    ' &H4 bit, which Grouptype labels DomLocal, are also left out.
                    If o.Class.ToUpper = "GROUP" And Not IsLocal Then
                        strg = New String() {FType, gname}
                        lit = New ListViewItem(strg)
                        gType = CType(o.Get("grouptype"), Integer)
                        If (gType And &H4) <> &H4 Then
                            lit.Tag = o.ADsPath

                            Select Case o.Class.ToUpper
                                Case "USER" : lit.ImageIndex = 1
                                Case "GROUP" : lit.ImageIndex = 0
                                Case Else : lit.ImageIndex = 2
                            End Select

                            ListView1.Items.Add(lit)
                        End If

                    ElseIf (o.Class.ToUpper = "USER") Then
                        strg = New String() {FType, gname}
                        lit2 = New ListViewItem(strg)
                        lit2.Tag = o.ADsPath

                        Select Case o.Class.ToUpper
                            Case "USER" : lit2.ImageIndex = 1
                            Case "GROUP" : lit2.ImageIndex = 0
                            Case Else : lit2.ImageIndex = 2
                        End Select

                        ListView2.Items.Add(lit2)
                    End If
                Else
                End If
            Next
            ListView1.Sorting = SortOrder.None

        Catch ex As Exception

        End Try
        If IsLocal Then
            AddbuiltIns()
        End If
        ' Each copy is rebuilt from text and description only; the Tag holding ADsPath is not
        ' carried over, so AddSelected treats these rows as untagged.
        If ListView2.Items.Count > 0 Then
            For i As Integer = 0 To ListView2.Items.Count - 1
                strg = New String() {ListView2.Items(i).Text, ListView2.Items(i).SubItems(1).Text}
                Dim it As New ListViewItem(strg)
                it.ImageIndex = ListView2.Items(i).ImageIndex
                ListView1.Items.Add(it)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Takes the container as a parameter instead of reading TContainer; apart from that its steps
    ''' match EnumUserThread, so the two produce the same lists.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub EnumUsers(ByVal Container As String)
        Me.ListView1.Items.Clear()
        Me.ListView2.Items.Clear()
        Dim gname As String
        Dim Cont As ActiveDs.IADsContainer
        Dim o As ActiveDs.IADs
        Try
            If IsLocal Then
                Cont = CType(GetObject("WinNT://" & Container & ",computer"), ActiveDs.IADsContainer)
            Else
                EnumDomainUsersAD(Container)
                Exit Sub
            End If


            If Err.Number > 0 Then
                Throw New Exception("Unable to communicate with " & Container)
            End If
        Catch ex As Exception
            MsgBox("Unable to communicate with " & Container)
            Exit Sub
        End Try

        Dim FType, sPath As String
        Dim lit, lit2 As ListViewItem
        Dim strg() As String
        Dim gType As Integer
        Try
            Me.ListView1.Sorting = SortOrder.Ascending
            For Each o In Cont
                If o.Class.ToUpper = "USER" Or _
                    o.Class.ToUpper = "GROUP" Then
                    'Bad!Bad! Did not test for Null values in OU returned
                    Try
                        FType = o.Name
                        gname = CStr(CType(o, Object).Description)
                        sPath = FixADSPath(o.ADsPath)
                    Catch ex As Exception

                    End Try
                    If o.Class.ToUpper = "GROUP" And Not IsLocal Then
                        strg = New String() {FType, gname}
                        lit = New ListViewItem(strg)
                        gType = CType(o.Get("grouptype"), Integer)
                        If (gType And &H4) <> &H4 Then
                            lit.Tag = o.ADsPath

                            Select Case o.Class.ToUpper
                                Case "USER" : lit.ImageIndex = 1
                                Case "GROUP" : lit.ImageIndex = 0
                                Case Else : lit.ImageIndex = 2
                            End Select

                            ListView1.Items.Add(lit)
                        End If

                    ElseIf (o.Class.ToUpper = "USER") Then
                        strg = New String() {FType, gname}
                        lit2 = New ListViewItem(strg)
                        lit2.Tag = o.ADsPath

                        Select Case o.Class.ToUpper
                            Case "USER" : lit2.ImageIndex = 1
                            Case "GROUP" : lit2.ImageIndex = 0
                            Case Else : lit2.ImageIndex = 2
                        End Select

                        ListView2.Items.Add(lit2)
                    End If
                Else
                End If
            Next

            ListView1.Sorting = SortOrder.None

        Catch ex As Exception

        End Try
        If IsLocal Then
            AddbuiltIns()
        End If
        If ListView2.Items.Count > 0 Then
            For i As Integer = 0 To ListView2.Items.Count - 1
                strg = New String() {ListView2.Items(i).Text, ListView2.Items(i).SubItems(1).Text}
                Dim it As New ListViewItem(strg)
                it.ImageIndex = ListView2.Items(i).ImageIndex
                ListView1.Items.Add(it)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Turns a grouptype value into labels: the high bit chooses Security over Distribution, and
    ''' bits &amp;H1, &amp;H2, &amp;H4 and &amp;H8 add system, Global, DomLocal and Universal. For
    ''' example, &amp;H80000002 gives " Security  Global ", with a doubled space between labels.
    ''' </summary>
    Private Function Grouptype(ByVal Gtype As Integer) As String
        Dim S1 As String = String.Empty

        If (Gtype And &H80000000) <> 0 Then
            S1 = S1 + " Security "
        Else
            S1 = S1 + " Distribution "
        End If
        If (Gtype And &H1) <> 0 Then
            S1 = S1 + " system "
        End If
        If (Gtype And &H2) <> 0 Then
            S1 = S1 + " Global "
        End If
        If (Gtype And &H4) <> 0 Then
            S1 = S1 + " DomLocal "
        End If
        If (Gtype And &H8) <> 0 Then
            S1 = S1 + " Universal "
        End If

        Return S1
    End Function
    Private Function FixADSPath(ByVal InPath As String) As String
        Dim mystr As String
        Dim groupEntry As DirectoryEntry = New DirectoryEntry(InPath)
        Dim out2 As String = "test"
        Return mystr
    End Function
    ''' <summary>
    ''' "\\SRV1" sets TContainer to "SRV1" and IsLocal to True, while "CORP" sets IsLocal to False.
    ''' The reload runs on the UI thread and replaces both lists.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim mystr As String = ComboBox1.Text
        If InStr(mystr, "\\") > 0 Then  'remove the back slashes
            mystr = Mid$(mystr, 3, mystr.Length)
            IsLocal = True

        Else
            IsLocal = False
        End If
        TRunning = False
        TContainer = mystr
        EnumUserThread()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' bnAdd stays disabled until the list has been clicked once.
    ''' </summary>
    Private Sub ListView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.Click
        bnAdd.Enabled = True
    End Sub
    ''' <summary>
    ''' Case-insensitive exact match against each semicolon entry already in tb1; an empty box means
    ''' nothing counts as a duplicate. Names within the same batch are not compared with each other.
    ''' </summary>
    Private Function IsDupeSelected(ByVal s As String) As Boolean
        Dim mstr As String = tb1.Text
        If mstr.Length = 0 Then
            'accept everything
            Return False
        Else
            Dim sa() As String = mstr.Split(";")
            For i As Integer = 0 To sa.Length - 1
                If sa(i).ToUpper = s.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds one name per selected row. With a computer selected, "\\SRV1" and user bob give
    ''' "SRV1\bob", while a built-in (ImageIndex 3) gives "\Everyone". With a domain selected, an
    ''' untagged row becomes "CORP\alice" and a tagged row keeps its bare text. Names already in tb1
    ''' are skipped; the rest are joined with ";" and appended after the existing text.
    ''' </summary>
    Private Sub AddSelected()
        Dim k As Integer
        Dim Mout As String
        Dim Lout As String = tb1.Text
        Mout = ""
        For Each k In ListView1.SelectedIndices
            Dim Item As String = String.Empty
            If InStr(ComboBox1.Text, "\\") > 0 Then
                If ListView1.Items(k).ImageIndex = 3 Then
                    Item = Item & "\" & ListView1.Items(k).Text
                Else
                    Item = Item & Mid$(ComboBox1.Text, 3, ComboBox1.Text.Length) & "\" & ListView1.Items(k).Text
                End If
            Else
                If ListView1.Items(k).Tag Is Nothing Then
                    Item = Item & ComboBox1.Text & "\" & ListView1.Items(k).Text
                Else
                    Item = Item & ListView1.Items(k).Text
                End If
            End If
            If Not IsDupeSelected(Item) Then
                If Mout.Length > 0 Then
                    Mout = Mout & ";" & Item
                Else
                    Mout = Item
                End If
            End If

        Next
        If Mout.Length = 0 Then
            Exit Sub
        End If
        ' Collapses doubled separators before the batch is appended.
        Mout = Mout.Replace(";;", ";")
        If Lout.Length > 0 Then
            tb1.Text = Lout & ";" & Mout
        Else
            tb1.Text = Mout
        End If
    End Sub

    Private Sub bnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click
        AddSelected()
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        AddSelected()
    End Sub

    ''' <summary>
    ''' Opens selSearch rooted at the computer name (leading \\ removed) or, for a domain, at the
    ''' distinguished name from GetDomainFQDN when it contains "DC=", otherwise at the combo text.
    ''' Cancelling sets SearchCancelled; picks arrive through x1_showdata.
    ''' </summary>
    Private Function FindNames(ByVal searchmask As String) As String
        Dim AA As String
        If IsLocal Then
            AA = ComboBox1.Text
            AA = Mid$(AA, 3, AA.Length)
            x1 = New selSearch
            x1.SearchRoot = AA
            x1.SearchFor = searchmask
            If x1.ShowDialog(Me) = DialogResult.Cancel Then
                SearchCancelled = True
                x1.Dispose()
                Exit Function
            End If
            x1.Dispose()
        Else
            Dim BB As String = ComboBox1.Text
            ' lets check if BB is a dns name
            Dim DC As New ADDevClass
            Dim t1 As String = DC.GetDomainFQDN(BB)
            If InStr(t1.ToUpper, "DC=") > 0 Then
                BB = t1
            End If
            x1 = New selSearch
            x1.SearchRoot = BB
            x1.SearchFor = searchmask
            If x1.ShowDialog(Me) = DialogResult.Cancel Then
                SearchCancelled = True
                x1.Dispose()
                Exit Function
            End If
            x1.Dispose()
        End If
    End Function
    ''' <summary>
    ''' Records the latest pick as location\name; when several events fire, only the last one
    ''' survives.
    ''' </summary>
    Private Sub x1_showdata(ByVal name As String, ByVal loc As String, ByVal otype As String, ByVal rdata As String) Handles x1.Showdata
        Dim s As String = loc
        If InStr(s, "=") > 0 Then
        End If
        SearchResponse = loc & "\" & name
    End Sub
    ''' <summary>
    ''' Enumerates the children of the WinNT computer object and returns the first user or group
    ''' whose name matches case-insensitively, as "\\SRV1\Name" in the directory's own spelling;
    ''' returns "" when nothing matches. Binding errors propagate to the caller.
    ''' </summary>
    Private Function VerifyLocalUser1(ByVal thepath As String, ByVal m As String) As String
        Dim mpath As String = thepath
        If InStr(mpath, "\\") = 1 Then  'remove the back slashes
            mpath = Mid$(mpath, 3, mpath.Length)
        End If
        Dim y As Object
        y = GetObject("WinNT://" & mpath & ",computer")
        Dim x As ActiveDs.IADs
        For Each x In y
            Select Case x.Class.ToUpper
                Case "USER"
                    If x.Name.ToUpper = m.ToUpper Then
                        Return "\\" & mpath & "\" & x.Name
                    End If
                Case "GROUP"
                    If m.ToUpper = x.Name.ToUpper Then
                        Return "\\" & mpath & "\" & x.Name
                    End If
            End Select
        Next
        Return String.Empty
    End Function
    ''' <summary>
    ''' Backslash is escaped first so the backslashes added for "(", ")" and NUL are not escaped a
    ''' second time; for example, "a(b" becomes "a\28b". "*" is left alone, so it still acts as a
    ''' wildcard in the filters below.
    ''' </summary>
    Private Function EscapeLdapFilter(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        Return value.Replace("\", "\5c").Replace("(", "\28").Replace(")", "\29").Replace(ControlChars.NullChar, "\00")
    End Function
    Private Function verifyDomainUser1(ByVal thepath As String, ByVal SearchMask As String) As String
        Dim ures As SearchResultCollection = Nothing
        Dim gres As SearchResultCollection = Nothing

        Try
            Dim mpath As String = thepath
            Dim TuserCount, myusercount, groupcount As Integer
            myusercount = 0
            groupcount = 0
            TuserCount = 0
            If InStr(mpath.ToUpper, "LDAP://") = 0 Then
                mpath = "LDAP://" & mpath
            End If
            Dim userSearcher As DirectorySearcher = New DirectorySearcher(mpath)
            userSearcher.PageSize = 1000
            userSearcher.Filter = "(&(objectCategory=user)(name=" & EscapeLdapFilter(SearchMask) & "*))"
            userSearcher.SearchRoot.Path = mpath
            Dim user As SearchResult
            ures = userSearcher.FindAll()
            myusercount = ures.Count
            TuserCount = TuserCount + ures.Count
            Dim groupsearcher As DirectorySearcher = New DirectorySearcher(mpath)
            groupsearcher.PageSize = 1000
            groupsearcher.Filter = "(&(objectCategory=group)(name=" & EscapeLdapFilter(SearchMask) & "*))"
            groupsearcher.SearchRoot.Path = mpath
            Dim group As SearchResult
            gres = groupsearcher.FindAll()
            groupcount = gres.Count
            TuserCount = TuserCount + gres.Count
            ' SearchResponse is cleared before the dialog opens so a cancelled or empty search
            ' returns "" rather than an earlier pick.
            If TuserCount > 1 Then
                x1 = New selSearch
                SearchResponse = String.Empty
                x1.SearchRoot = thepath
                x1.SearchFor = SearchMask
                If x1.ShowDialog(Me) = DialogResult.Cancel Then
                    SearchCancelled = True
                End If
                x1.Dispose()
                Return SearchResponse
            ElseIf myusercount = 1 Then
                'a domain user
                For Each user In ures

                    Dim entry2 As DirectoryEntry = New DirectoryEntry(user.Path)
                    Dim s(4) As String
                    s(0) = entry2.Name()
                    ' entry2.Name is the relative name, such as "CN=Alice Smith"; dropping the
                    ' first three characters leaves "Alice Smith".
                    If InStr(s(0).ToUpper, "CN=") = 1 Then
                        s(0) = Mid$(s(0), 4, s(0).Length)
                    End If
                    s(1) = thepath
                    s(2) = CStr(entry2.Properties("description").Value)
                    entry2.Dispose()
                    Return thepath & "\" & s(0)
                Next
            ElseIf gres IsNot Nothing Then
                For Each group In gres

                    Dim entry2 As DirectoryEntry = New DirectoryEntry(group.Path)
                    Dim s(4) As String
                    s(0) = entry2.Name()
                    If InStr(s(0).ToUpper, "CN=") = 1 Then
                        s(0) = Mid$(s(0), 4, s(0).Length)
                    End If
                    s(1) = thepath
                    s(2) = CStr(entry2.Properties("description").Value)
                    entry2.Dispose()
                    Return thepath & "\" & s(0)

                Next
            End If
            Return String.Empty
        Catch ex As Exception
            MsgBox("Error during VerifyDomainUser:" & ex.Message)
            Return String.Empty
        Finally
            If ures IsNot Nothing Then ures.Dispose()
            If gres IsNot Nothing Then gres.Dispose()
        End Try

    End Function

    Private Function VerifyUser(ByVal dom As String, ByVal Usr As String) As String
        Try
            Dim x As Object = GetObject("WinNT://" & dom & "/" & Usr)
            If Not x Is Nothing Then
                x = Nothing
                Return UCase(dom & "\" & Usr)
            End If
            Return String.Empty
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' A name whose first backslash is at position 3 or later, such as "CORP\bob", is checked only
    ''' with VerifyUser, and that result is returned even when empty. Otherwise, with more than two
    ''' combo entries, the non-computer entries are joined, for example as "CORP;TRUST1", to root a
    ''' single selSearch dialog; with two or fewer entries, each domain entry is searched in turn by
    ''' verifyDomainUser1 and the first hit wins.
    ''' </summary>
    Private Function VerifyDomainUser(ByVal Username As String) As String
        Try
            Dim tstr As String
            If InStr(Username, "\") > 2 Then
                'has domain
                tstr = Username
                If InStr(tstr, "\\") = 1 Then
                    tstr = tstr.Replace("\\", "")
                End If
                Dim it() As String = tstr.Split("\")
                Return VerifyUser(it(0), it(1))

            End If
        Catch ex As Exception

        End Try

        If ComboBox1.Items.Count > 2 Then
            Dim mtext As String
            Dim x As Integer
            For x = 0 To ComboBox1.Items.Count - 1
                ' A separator is added unless the item is the last one overall; computer entries,
                ' which EnumContainer puts first, therefore leave no trailing ";".
                If InStr(ComboBox1.Items(x), "\\") = 0 Then
                    mtext = mtext & ComboBox1.Items(x)
                    If x < ComboBox1.Items.Count - 1 Then
                        mtext = mtext & ";"
                    End If
                End If
            Next
            x1 = New selSearch
            SearchResponse = String.Empty
            x1.SearchRoot = mtext
            x1.SearchFor = Username
            If x1.ShowDialog(Me) = DialogResult.Cancel Then
                SearchCancelled = True
            End If
            x1.Dispose()
            Return SearchResponse
        End If
        For x As Integer = 0 To ComboBox1.Items.Count - 1
            Dim csc As String = CStr(ComboBox1.Items(x))
            If InStr(csc, "\\") = 0 Then
                'not a computer
                Dim htext As String = verifyDomainUser1(csc, Username)
                If htext.Length > 0 Then
                    Return htext
                End If
            End If
        Next
        Return String.Empty
    End Function
    ''' <summary>
    ''' Tries each combo entry that starts with \\, in combo order, and returns the first match from
    ''' VerifyLocalUser1, or "" when none matches.
    ''' </summary>
    Private Function VerifyLocalUser(ByVal UsrName As String) As String
        Dim s As String
        Dim x As Integer
        For x = 0 To ComboBox1.Items.Count - 1
            s = ComboBox1.Items(x)
            If InStr(s, "\\") = 1 Then
                Dim res As String = VerifyLocalUser1(s, UsrName)
                If res.Length > 0 Then
                    Return res  'found it
                End If
            End If

        Next
        Return String.Empty
    End Function
    ''' <summary>
    ''' Resolves each semicolon entry in tb1, trying local computers first and then domains. A
    ''' resolved entry is replaced with its qualified name. An unresolved entry stays as typed,
    ''' unless a selSearch dialog was cancelled; then frmSelCorrect may replace it or empty it.
    ''' Empty entries are removed when tb1 is rebuilt, so "bob;;alice" rejoins as two names.
    ''' </summary>
    Private Sub SearchForUser()

        If tb1.Text.Length = 0 Then
            Exit Sub
        End If
        Dim t() As String = tb1.Text.Split(";")
        Dim i As Integer
        Dim m As String
        ' Reset only once, so after one cancel every later unresolved entry also gets the
        ' correction dialog.
        SearchCancelled = False
        For i = 0 To t.Length - 1
            m = t(i)
            Try
                Dim st As String = m
                Dim found As Boolean = False
                m = VerifyLocalUser(st)
                If m.Length = 0 Then
                    'Not a local user
                    m = VerifyDomainUser(st)
                    If m.Length = 0 Then
                        If SearchCancelled Then
                            flc = New frmSelCorrect
                            flc.EntryName = st
                            If flc.ShowDialog(Me) = DialogResult.OK Then
                                ' flcresponse was set by flc_ModEntry during ShowDialog; an empty
                                ' value drops this entry at rebuild.
                                t(i) = flcresponse
                            End If
                            flc.Dispose()
                        End If
                    Else
                        t(i) = m
                    End If
                Else
                    t(i) = m
                End If
            Catch ex As Exception
                MsgBox("Error during SearchForUser:" & ex.Message)
            End Try
        Next
        Try
            Dim mmtext As String = String.Empty
            For i = 0 To t.Length - 1

                If t(i).Length > 0 Then
                    mmtext = mmtext & t(i) & ";"
                End If
            Next
            If mmtext.Length > 0 Then
                ' Removes the trailing separator left by the join loop.
                mmtext = Mid$(mmtext, 1, mmtext.Length - 1)
            End If
            tb1.Text = mmtext
        Catch ex As Exception
            MsgBox("An unexpected error occurred")
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Declared WithEvents so x1_showdata fires while a selSearch dialog is open; each search
    ''' creates a fresh instance and disposes it after ShowDialog.
    ''' </summary>
    Private WithEvents x1 As selSearch
    Private WithEvents flc As frmSelCorrect
    ''' <summary>
    ''' Remove clears flcresponse so SearchForUser drops the entry; otherwise the corrected name
    ''' replaces it.
    ''' </summary>
    Private Sub flc_ModEntry(ByVal Name As String, ByVal Remove As Boolean) Handles flc.ModEntry
        If Remove Then
            flcresponse = String.Empty
        Else
            flcresponse = Name
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        SearchForUser()

    End Sub

    ''' <summary>
    ''' The name check needs text to work on, so Button3 is enabled only while tb1 is non-empty.
    ''' </summary>
    Private Sub tb1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tb1.TextChanged
        If tb1.Text.Length > 0 Then
            Me.Button3.Enabled = True
        Else
            Me.Button3.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' When TRunning is set, TThread is aborted and Join waits until it has stopped, so the thread
    ''' cannot touch the form's controls after closing.
    ''' </summary>
    Private Sub frmshareAddUsers_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If TRunning Then
            TThread.Abort()
            TThread.Join()
        End If
    End Sub

End Class
