' Shows a picker of user accounts in a chosen domain and passes the chosen account's distinguished
' name back through GLobals.NewDMManagedByUsername. During construction, FrmINit turns the DN left
' in GLobals.DomGroupGroups into a DNS domain name and makes it the first ComboBox1 item.
' GetTrusts then uses DsGetDcName and DsEnumerateDomainTrusts to append the trusted domains.
' Loading the form, or changing the combo selection, runs Doit2. Doit2 searches the selected
' domain, fills the sorted ListView2, and copies its rows in that order into ListView1 for
' display. A double-click or Button1 returns the first selected row's DN and closes the dialog
' with OK.
Imports System.DirectoryServices
Imports System.Runtime.InteropServices

Public Class DMGroupsManagedBy
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        FrmINit()
    End Sub

    ''' <summary>
    ''' GroupToAddTo holds the DN taken from GLobals.DomGroupGroups. Domname holds the DNS domain
    ''' name derived from that DN.
    ''' </summary>
    Dim GroupToAddTo As String
    Dim Domname As String
    Dim GrScope As Integer


    ''' <summary>
    ''' The field order must match the native structure, because PtrToStructure copies it field by
    ''' field. Auto charset pairs with the Auto declare of DsGetDcName.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Structure DOMAIN_CONTROLLER_INFO
        Dim DomainControllerName As String
        Dim DomainControllerAddress As String
        Dim DomainControllerAddressType As Integer
        Dim DomainGuid As Guid
        Dim DomainName As String
        Dim DomainForestName As String
        Dim Flags As Integer
        Dim DcSiteName As String
        Dim ClientSiteName As String
    End Structure
    Private Const ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP = 4
    Private Const ADS_GROUP_TYPE_GLOBAL_GROUP = 2
    Private Const ADS_GROUP_TYPE_UNIVERSAL_GROUP = 8
    Private Const ADS_GROUP_TYPE_SECURITY_ENABLED = &H80000000
    ''' <summary>
    ''' There is no layout attribute, so VB's default sequential layout applies. Marshal.SizeOf of
    ''' this structure is used as the stride between array entries in GetTrusts, so its size must
    ''' equal the native entry size.
    ''' </summary>
    Private Structure DS_DOMAIN_TRUSTS
        <MarshalAs(UnmanagedType.LPTStr)> Public lpszNetBIOSDomainName As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpszDNSDomainName As String
        Public luFlags As Integer
        Public luParentIndex As Integer
        Public luTrustType As Integer
        Public luTrustAttributes As Integer
        Public pSID As IntPtr
        Public gGUID As Guid
    End Structure
    Private Declare Auto Function DsEnumerateDomainTrusts Lib "Netapi32" (ByVal Servername As String, ByVal Flags As Integer, ByRef Domains As IntPtr, ByRef domainCount As Integer) As Integer

    Private Declare Function NetApiBufferFree Lib "netapi32" (ByVal Buffer As IntPtr) As Int32

    ''' <summary>
    ''' This is a flag for DsGetDcName. It asks for a domain controller that runs the directory
    ''' service.
    ''' </summary>
    Const DS_DIRECTORY_SERVICE_REQUIRED As Integer = &H10

    ''' <summary>
    ''' These are trust-selection flags for DsEnumerateDomainTrusts. GetTrusts passes only
    ''' DS_DOMAIN_DIRECT_INBOUND.
    ''' </summary>
    Const DS_DOMAIN_IN_FOREST As Integer = &H1
    Const DS_DOMAIN_DIRECT_OUTBOUND As Integer = &H2
    Const DS_DOMAIN_TREE_ROOT As Integer = &H4
    Const DS_DOMAIN_PRIMARY As Integer = &H8
    Const DS_DOMAIN_NATIVE_MODE As Integer = &H10
    Const DS_DOMAIN_DIRECT_INBOUND As Integer = &H20


    Const DS_IS_FLAT_NAME As Integer = (&H10000)
    Const DS_IS_DNS_NAME As Integer = (&H20000)
    Const DS_RETURN_DNS_NAME As Integer = (&H40000000)
    Const DS_RETURN_FLAT_NAME As Integer = (&H80000000)

    Public Declare Auto Function DsGetDcName Lib "netapi32" (ByVal ComputerName As String, ByVal DomainName As String, ByRef DomainGuid As Guid, ByVal SiteName As String, ByVal Flags As Integer, ByRef DomainControllerInfo As IntPtr) As Integer

    Private Sub FrmINit()
        ' The global is cleared once it has been read, so a later form does not pick up the same
        ' DN.
        GroupToAddTo = GLobals.DomGroupGroups
        GLobals.DomGroupGroups = String.Empty

        Dim pos As Integer
        Dim s As String = GroupToAddTo
        ' Example: "CN=Admins,OU=Groups,DC=corp,DC=example" is cut to "DC=corp,DC=example". The
        ' commas become dots, and the upper-cased text loses its "DC=" parts, giving
        ' "CORP.EXAMPLE". A DN without any "DC=" leaves the combo empty and queries no trusts.
        pos = InStr(s.ToUpper, "DC=")
        If pos > 0 Then
            s = Mid(s, pos, s.Length)
            s = s.Replace(",", ".")
            s = s.ToUpper.Replace("DC=", "")

            Domname = s
            ComboBox1.Items.Add(Domname)
            ComboBox1.Text = ComboBox1.Items.Item(0)

            GetTrusts(Domname)
        End If
    End Sub
    Private Group_Scope As Integer = GLobals.DMGroupScope


    Private Sub DMGroupsManagedBy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Doit2()
    End Sub

#Region " Getnearest DC"

    Public Function GetDCName(ByVal Domain As String) As String
        Dim DCDetails As DOMAIN_CONTROLLER_INFO
        Dim dwDCPointer As IntPtr
        Dim domguid As Guid
        Dim dwStatus As Integer
        Dim Site As String
        Dim pComputer As String = Nothing
        Site = Nothing
        ' A null computer name and null site let the call locate a domain controller for the given
        ' domain.
        dwStatus = DsGetDcName(pComputer, _
        Domain, _
        domguid, _
        Site, _
        DS_DIRECTORY_SERVICE_REQUIRED, _
        dwDCPointer)
        If (dwStatus = 0) Then
            ' The native buffer must be read into the structure before NetApiBufferFree releases
            ' it. Any other status returns an empty string.
            DCDetails = CType(Runtime.InteropServices.Marshal.PtrToStructure(dwDCPointer, GetType(DOMAIN_CONTROLLER_INFO)), DOMAIN_CONTROLLER_INFO)
            NetApiBufferFree(dwDCPointer)
            Return DCDetails.DomainControllerName
        Else
            Return ""
        End If
    End Function
#End Region

#Region " get trusts"

    Private Sub GetTrusts(ByVal S As String)
        Dim Domain As String = S
        Dim DomainCount As Integer
        Dim rc As Integer
        Dim Trusts As IntPtr
        Dim pComputer As Object = GetDCName(Domain)
        ' On success, Trusts points to one contiguous native array of DomainCount entries, which
        ' is freed as a whole after the loop.
        rc = DsEnumerateDomainTrusts(pComputer, DS_DOMAIN_DIRECT_INBOUND, Trusts, DomainCount)
        If rc = 0 Then
            Dim TrustStructure As DS_DOMAIN_TRUSTS
            Dim pTrusts As IntPtr
            Dim i As Integer
            pTrusts = Trusts
            For i = 0 To DomainCount - 1
                TrustStructure = CType(Runtime.InteropServices.Marshal.PtrToStructure(pTrusts, GetType(DS_DOMAIN_TRUSTS)), DS_DOMAIN_TRUSTS)
                ComboBox1.Items.Add(TrustStructure.lpszDNSDomainName)
                ' The pointer is advanced by one structure size through Int64 arithmetic, so the
                ' walk does not depend on the process bitness.
                Dim iter As New IntPtr(pTrusts.ToInt64 + Runtime.InteropServices.Marshal.SizeOf(TrustStructure))
                pTrusts = iter
            Next i
            NetApiBufferFree(Trusts)
        Else
            ' On failure, only the log gets an entry, and the combo keeps just the starting
            ' domain.
            GLobals.ZAddtolog("DsEnumerateDomainTrusts failed: " & rc.ToString)
        End If
    End Sub

#End Region

    Private Sub Doit2()
        ListView1.Items.Clear()
        ListView2.Items.Clear()
        ' Sorting 0 is SortOrder.None. ListView1 therefore keeps the order in which Copy2To1 adds
        ' rows, and ListView2 does the alphabetical sorting.
        ListView1.Sorting = 0
        ListView2.Sorting = SortOrder.Ascending

        Try
            ListView2.Sorting = SortOrder.Ascending
            Dim oDE As DirectoryEntry
            Dim objDES As DirectorySearcher
            Dim oSR As SearchResult
            Dim SearchAttribute As ResultPropertyCollection
            Dim SearchPropertyValueCollection As Object
            Dim sTemp As String
            Dim DN As Object
            Dim desc As String
            Dim account As String
            Dim AdsPath As String
            Dim accountDN As String
            ' The search root is the domain name as shown in the combo, bound without an explicit
            ' server.
            oDE = New DirectoryEntry("LDAP://" & ComboBox1.Text)
            Using oDE

            ' Create DirectorySearcher with filter and search root
            '
            objDES = New DirectorySearcher(oDE)
            objDES.Filter = "(&(objectClass=User)(objectCategory=Person))"
            ' A nonzero PageSize makes FindAll fetch results in pages, so domains with more users
            ' than the server's size limit are still fully listed.
            objDES.PageSize = 1000

            ' FindAll returns a collection of SearchResult objects
            Using oResults As SearchResultCollection = objDES.FindAll()
            For Each oSR In oResults
                SearchAttribute = oSR.Properties
                sTemp = String.Empty
                desc = String.Empty
                account = String.Empty
                accountDN = String.Empty
                AdsPath = String.Empty

                DN = SearchAttribute("distinguishedName")
                ' Each of these loops keeps the last value of a property. For the single-valued
                ' attributes read here, that is the one value.
                For Each sTemp In DN
                    accountDN = sTemp
                Next

                SearchPropertyValueCollection = SearchAttribute("name")
                For Each sTemp In SearchPropertyValueCollection
                    account = sTemp
                Next
                Try
                    SearchPropertyValueCollection = SearchAttribute("description")
                    For Each sTemp In SearchPropertyValueCollection
                        desc = sTemp
                    Next
                Catch ex As Exception
                    desc = ""
                End Try
                SearchPropertyValueCollection = SearchAttribute("adspath")
                For Each sTemp In SearchPropertyValueCollection
                    ' The raw ADsPath is replaced by a readable domain-and-container path. See
                    ' FixLDAPPath.
                    AdsPath = FixLDAPPath(sTemp)
                Next
                Dim s(1) As String
                s(0) = account
                s(1) = AdsPath

                Dim lvi As New ListViewItem(s)
                ' The DN is kept in the Tag, and SelectUser hands it back from there.
                lvi.Tag = accountDN
                lvi.ImageIndex = 2
                ListView2.Items.Add(lvi)

            Next
            End Using
            End Using
        Catch ex As Exception
            ' The error text becomes a ListView1 row. Rows already collected in ListView2 are
            ' still copied after it and are counted in the title.
            ListView1.Items.Add("Error " & ex.Message)
        End Try

        ListView1.Sorting = 0
        Copy2To1()
        InSearch = False
        Me.Text = "Found " & ListView1.Items.Count.ToString & " groups"
    End Sub

    ''' <summary>
    ''' Each row is rebuilt as a new ListViewItem, because a ListViewItem cannot belong to two
    ''' ListViews at once. Text, subitem, Tag and image are copied over.
    ''' </summary>
    Private Sub Copy2To1()
        Dim iy As Integer
        For iy = 0 To ListView2.Items.Count - 1
            Try
                Dim st(1) As String
                st(0) = ListView2.Items(iy).Text
                st(1) = ListView2.Items(iy).SubItems(1).Text
                Dim itm As New ListViewItem(st)
                itm.Tag = ListView2.Items(iy).Tag
                itm.ImageIndex = ListView2.Items(iy).ImageIndex
                ListView1.Items.Add(itm)
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private StopLooking As Boolean = False
    Private InSearch As Boolean = False

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Doit2()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub SelectUser()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        ' Only the first selected row is used. Its Tag holds the DN set in Doit2.
        Dim acccountname As String = ListView1.SelectedItems(0).Tag
        GLobals.NewDMManagedByUsername = acccountname
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        SelectUser()
        ' DialogResult is set to OK again after SelectUser, so Button1 closes the form with OK
        ' whether or not a row is selected.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        SelectUser()
    End Sub

    Private Function FixLDAPPath(ByVal s As String) As String
        s = Mid(s, 8, s.Length)
        ' The lookbehind splits only on commas not preceded by a backslash, so escaped commas
        ' inside a name stay in one component.
        Dim bits As String() = System.Text.RegularExpressions.Regex.Split(s, "(?<!\\),")
        Dim i As Integer
        Dim domFromDN As String = ComboBox1.Text & "\"
        Dim ou As String = String.Empty
        ' Starting at index 1 skips the object's own RDN. Example:
        ' "CN=User1,OU=Staff,OU=HQ,DC=corp,DC=example" with the combo showing "CORP.EXAMPLE" gives
        ' "CORP.EXAMPLE\Staff\HQ". The three-character "OU=" or "CN=" prefix is cut from each kept
        ' part.
        For i = 1 To bits.Length - 1
            If InStr(bits(i).ToUpper, "DC=") = 0 Then
                If ou.Length > 0 Then ou = ou & "\"
                ou = ou & Mid(bits(i), 4, bits(i).Length)
            End If
        Next
        Return domFromDN & ou
    End Function

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub
End Class
