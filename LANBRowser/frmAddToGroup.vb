' Lets an operator choose directory users and groups and add them to a list of target groups read
' from an input file. On Load, FrmINit reads the tab-separated input file into lvgroups and
' cbdomains, and GetTrusts appends the domains that have a direct trust with that domain. A
' one-shot timer then starts Doit2, whose worker threads fill the pick lists while the form thread
' pumps messages and polls the shared UsersDone and GroupsDone flags. Picked names collect as
' semicolon-separated text in sgroups. SearchForUser resolves those names through the selSearch
' and frmSelCorrect dialogs, and bnok_Click adds every name to every target group through the
' WinNT provider.
Imports System.Runtime.InteropServices

Public Class frmAddToGroup

    ''' <summary>
    ''' Set to True when a selSearch dialog is cancelled. SearchForUser clears it once per batch and
    ''' reads it to decide whether to offer frmSelCorrect for a name that did not resolve.
    ''' </summary>
    Private SearchCancelled As Boolean = False
    ''' <summary>
    ''' Filled by flc_ModEntry while frmSelCorrect is open. An empty value makes SearchForUser drop
    ''' the entry.
    ''' </summary>
    Private flcresponse As String = String.Empty
    ''' <summary>
    ''' Built up by x1_showdata while a selSearch dialog is open, and cleared just before each
    ''' dialog is shown.
    ''' </summary>
    Private SearchResponse As String = String.Empty

    Dim GroupToAddTo As String
    ''' <summary>
    ''' Lets Timer1_Tick run Doit2 only once, even though later ticks can be dispatched by Doit2's
    ''' own DoEvents loop.
    ''' </summary>
    Dim intimer As Boolean = False
    Dim FileIsOk As Boolean
    ''' <summary>
    ''' Must be set by the caller before the form loads, because FrmINit opens it from the Load
    ''' handler and deletes it after a full read.
    ''' </summary>
    Public GroupToAddtoINputfile As String
    ''' <summary>
    ''' Taken from the DOMAIN line of the input file. It is also the prefix of every path that
    ''' FixLDAPPath builds.
    ''' </summary>
    Private Domname As String
    Dim GrScope As Integer
    ''' <summary>
    ''' Written by the DoUsers worker thread and polled by Doit2 on the form thread.
    ''' </summary>
    Dim UsersDone As Boolean
    ''' <summary>
    ''' Written by the DoGroups worker thread and polled by Doit2 on the form thread.
    ''' </summary>
    Dim GroupsDone As Boolean
    Dim StopLooking As Boolean = False
    Dim InSearch As Boolean = False
    ''' <summary>
    ''' Scope bits of a directory groupType value, tested by Gscope and CheckGroupTypes.
    ''' </summary>
    Private Const ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP As Integer = &H4
    Private Const ADS_GROUP_TYPE_GLOBAL_GROUP As Integer = &H2

    Private Const ADS_GROUP_TYPE_UNIVERSAL_GROUP As Integer = &H8
    Private Const SAM_TRUST_ACCOUNT As Integer = &H30000002
    Private Const ADS_GROUP_TYPE_SECURITY_ENABLED As Integer = &H80000000
    ''' <summary>
    ''' Returns a pointer to an array of DS_DOMAIN_TRUSTS records plus their count. GetTrusts frees
    ''' the array with NetApiBufferFree.
    ''' </summary>
    Private Declare Auto Function DsEnumerateDomainTrusts Lib _
        "Netapi32" Alias "DsEnumerateDomainTrusts" ( _
        ByVal Servername As String, _
        ByVal Flags As System.Int32, ByRef Domains As IntPtr, _
        ByRef domainCount As Integer) As Integer

    ''' <summary>
    ''' Flag values for two different calls. DS_DIRECTORY_SERVICE_REQUIRED goes to DsGetDcName, and
    ''' the DS_DOMAIN_ values go to DsEnumerateDomainTrusts, so the shared value &amp;H10 never
    ''' reaches the same call.
    ''' </summary>
    Private Const DS_DIRECTORY_SERVICE_REQUIRED = &H10
    Private Const DS_DOMAIN_IN_FOREST = &H1
    Private Const DS_DOMAIN_DIRECT_OUTBOUND = &H2
    Private Const DS_DOMAIN_TREE_ROOT = &H4
    Private Const DS_DOMAIN_PRIMARY = &H8
    Private Const DS_DOMAIN_NATIVE_MODE = &H10
    Private Const DS_DOMAIN_DIRECT_INBOUND = &H20
    Private Const DS_IS_FLAT_NAME = &H10000
    Private Const DS_IS_DNS_NAME = &H20000
    Private Const DS_RETURN_DNS_NAME = &H40000000
    Private Const DS_RETURN_FLAT_NAME = &H80000000

    Private Group_Scope As Integer = DMGroupScope

    ''' <summary>
    ''' Field order must match the native record, because PtrToStructure copies fields by position
    ''' and Marshal.SizeOf of this type sets the step between records in GetTrusts.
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

    Private Declare Function NetApiBufferFree Lib "netapi32" ( _
        ByVal Buffer As IntPtr) As Int32

    Public Declare Auto Function DsGetDcName Lib "netapi32" ( _
        ByVal ComputerName As String, _
        ByVal DomainName As String, _
        ByRef DomainGuid As System.Guid, _
        ByVal SiteName As String, _
        ByVal Flags As Integer, _
        ByRef DomainControllerInfo As IntPtr) As Integer

    ''' <summary>
    ''' Declared WithEvents so that x1_showdata receives the dialog's Showdata events.
    ''' </summary>
    Private WithEvents x1 As selSearch
    Private WithEvents flc As frmSelCorrect
    ''' <summary>
    ''' Signatures that AddItem, SetSorting and DomainText use to call themselves again on the form
    ''' thread.
    ''' </summary>
    Private Delegate Sub AddItemDelegate(ByVal lv As ListView, ByVal lvi As ListViewItem)
    Private Delegate Sub SetSortingDelegate(ByVal lv As ListView, ByVal order As SortOrder)
    Private Delegate Function DomainTextDelegate() As String
    Public Sub New()
        MyBase.New()
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Maps groupType bits to 0 for domain local, 1 for global and 2 for universal, testing domain
    ''' local first. A value with none of the three bits returns the Integer default 0. For example,
    ''' &amp;H80000002 And &amp;H4 is 0 but And &amp;H2 is nonzero, so the result is 1.
    ''' </summary>
    Private Function Gscope(ByVal i As Integer) As Integer

        If i And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP Then
            Gscope = 0
        ElseIf i And ADS_GROUP_TYPE_GLOBAL_GROUP Then
            Gscope = 1
        ElseIf i And ADS_GROUP_TYPE_UNIVERSAL_GROUP Then
            Gscope = 2
        End If
    End Function

    ''' <summary>
    ''' Each line is split on tabs. "DOMAIN&lt;tab&gt;name" sets Domname, and
    ''' "ENTRY&lt;tab&gt;a&lt;tab&gt;b" adds a target row with a as its text and b as subitem 1.
    ''' Other keywords are ignored. An ENTRY line with fewer than three fields throws, which stops
    ''' reading, leaves FileIsOk False and leaves the file in place.
    ''' </summary>
    Private Sub FrmINit()
        Dim S As String
        Dim x As IO.StreamReader = Nothing
        Try
            FileIsOk = False
            x = New IO.StreamReader(GroupToAddtoINputfile)
            S = x.ReadLine
            Do
                If S Is Nothing Then Exit Do
                Dim splt() As String = S.Split(ControlChars.Tab)
                Select Case splt(0).ToUpper
                    Case "DOMAIN"
                        Domname = splt(1)
                    Case "ENTRY"
                        Dim t(1) As String
                        t(0) = splt(1)
                        t(1) = splt(2)

                        Dim lvitm As New ListViewItem(t)
                        lvitm.ImageIndex = 0
                        lvgroups.Items.Add(lvitm)
                End Select
                S = x.ReadLine
            Loop
            x.Close()
            ' A failed delete is ignored; the rows already loaded are kept.
            Try
                IO.File.Delete(GroupToAddtoINputfile)
            Catch ex As Exception

            End Try

            ' Reached only after every line has been read and the reader closed.
            FileIsOk = True


        Catch ex As Exception
            FileIsOk = False
            If x IsNot Nothing Then x.Close()
        End Try
        ' Guarantees one item exists, so cbdomains.Items(0) on the next lines cannot fail even
        ' when the file was unreadable or had no DOMAIN line.
        If Domname Is Nothing Then Domname = String.Empty
        cbdomains.Items.Clear()
        cbdomains.Items.Add(Domname)
        cbdomains.Text = cbdomains.Items(0)
        ' Trusted domains are appended after the primary domain, so the primary domain stays at
        ' index 0.
        GetTrusts(Domname)
    End Sub

    ''' <summary>
    ''' Raised by frmSelCorrect. Remove means the entry is to be dropped, otherwise Name replaces
    ''' it.
    ''' </summary>
    Private Sub flc_ModEntry(ByVal Name As String, ByVal Remove As Boolean) Handles flc.ModEntry
        If Remove Then
            flcresponse = String.Empty


        Else
            flcresponse = Name
        End If
    End Sub


    ''' <summary>
    ''' CharSet Auto matches the Auto declaration of DsGetDcName, so the string fields are read with
    ''' the same width the call wrote them in.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> Public Structure DOMAIN_CONTROLLER_INFO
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
    ''' Asks for a domain controller that runs directory services. It returns that controller's
    ''' name, or "" when the call returns a nonzero code.
    ''' </summary>
    Public Function GetDCName(ByVal Domain As String) As String
        Dim Info As DOMAIN_CONTROLLER_INFO
        Dim ptrInfo As IntPtr
        Dim Ret As Integer
        Dim ComputerName As String
        Dim DomainGuid As System.Guid
        Dim SiteName As String
        ComputerName = Nothing
        SiteName = Nothing

        Ret = DsGetDcName(ComputerName, Domain, DomainGuid, _
                          SiteName, DS_DIRECTORY_SERVICE_REQUIRED, _
                          ptrInfo)

        If Ret = 0 Then
            ' The record, with its strings, is copied into managed memory before NetApiBufferFree
            ' releases the native buffer, so Info stays valid afterwards.
            Info = Marshal.PtrToStructure(ptrInfo, _
                                          GetType(DOMAIN_CONTROLLER_INFO))
            NetApiBufferFree(ptrInfo)
            GetDCName = Info.DomainControllerName


        Else

            Return ""

        End If


    End Function

    ''' <summary>
    ''' Uses GetDCName to find a controller for the domain, enumerates the domains it trusts
    ''' directly in either direction, and appends each DNS name to cbdomains. On failure it only
    ''' logs the return code, leaving the primary domain as the only choice.
    ''' </summary>
    Private Sub GetTrusts(ByVal S As String)
        Dim Domain As String = S
        Dim theCount As Integer
        Dim dcname = GetDCName(Domain)
        Dim out As DS_DOMAIN_TRUSTS
        Dim Domains As IntPtr
        Dim Ret As Integer = DsEnumerateDomainTrusts(dcname, _
                           DS_DOMAIN_DIRECT_INBOUND Or DS_DOMAIN_DIRECT_OUTBOUND, _
                           Domains, theCount)

        If Ret = 0 Then
            Dim i As Integer
            Dim DomainPtr As IntPtr = Domains
            For i = 0 To theCount - 1
                out = Marshal.PtrToStructure(DomainPtr, GetType(DS_DOMAIN_TRUSTS))
                cbdomains.Items.Add(out.lpszDNSDomainName)
                ' Steps to the next record by the managed size of the structure. The arithmetic is
                ' done in Int64 so the address is not cut short on 64-bit processes.
                DomainPtr = New IntPtr(DomainPtr.ToInt64 _
                    + Marshal.SizeOf(out))
            Next
            ' Called once for the whole array, after the last record has been copied.
            NetApiBufferFree(Domains)

        Else
            ZAddtolog("DsEnumerateDomainTrusts failed: " & _
                Ret.ToString)
        End If
    End Sub

    ''' <summary>
    ''' DoUsers and DoGroups run on worker threads, so they reach the form's controls through
    ''' AddItem, SetSorting and DomainText, which do the work on the form's thread. Invoke waits
    ''' for it, so the lists are complete when a worker sets its done flag.
    ''' </summary>
    Private Sub AddItem(ByVal lv As ListView, ByVal lvi As ListViewItem)
        If Me.InvokeRequired Then
            Me.Invoke(New AddItemDelegate(AddressOf AddItem), New Object() {lv, lvi})
        Else
            lv.Items.Add(lvi)
        End If
    End Sub

    Private Sub SetSorting(ByVal lv As ListView, ByVal order As SortOrder)
        If Me.InvokeRequired Then
            Me.Invoke(New SetSortingDelegate(AddressOf SetSorting), New Object() {lv, order})
        Else
            lv.Sorting = order
        End If
    End Sub

    Private Function DomainText() As String
        If Me.InvokeRequired Then
            Return CStr(Me.Invoke(New DomainTextDelegate(AddressOf DomainText)))
        Else
            Return cbdomains.Text
        End If
    End Function

    ''' <summary>
    ''' Runs on a worker thread and adds one row per person-class user to lvUsersAndGroups: name, a
    ''' FixLDAPPath location, the distinguished name as Tag, and image 2. Any exception becomes a
    ''' single "Error" row. UsersDone is set outside the Try, so Doit2's wait ends on success and on
    ''' failure.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub DoUsers()

        Try
            UsersDone = False
            SetSorting(ListView2, SortOrder.Ascending)
            Dim dmd As New DirectoryServices.DirectoryEntry("LDAP://" & DomainText())
            Dim SearchTree As New DirectoryServices.DirectorySearcher(dmd)

            SearchTree.SearchRoot.Path = "LDAP://" & DomainText()
            SearchTree.Filter = "(&(objectClass=User)(objectCategory=Person))"
            ' SizeLimit caps the number of results, so at most 1000 users are listed, while
            ' DoGroups sets PageSize and pages through all groups.
            SearchTree.SizeLimit = 1000

            For Each ux As DirectoryServices.SearchResult In SearchTree.FindAll
                Dim propcoll As DirectoryServices.ResultPropertyCollection = ux.Properties
                Dim s As String = String.Empty
                Dim d As String = String.Empty
                Dim n As String = String.Empty
                Dim tapath As String = String.Empty
                Dim Desc As String = String.Empty
                Dim Location As String = String.Empty
                Dim x As String = String.Empty
                Dim y As Object
                ' When a property has several values, the loop keeps the last one.
                y = propcoll("distinguishedName")
                For Each t As String In y
                    x = t
                    d = x
                Next
                y = propcoll("name")
                For Each t As String In y
                    x = t
                    n = x
                Next

                y = propcoll("adspath")
                For Each t As String In y
                    x = t
                    tapath = FixLDAPPath(x)
                Next

                Dim t2(1) As String
                t2(0) = n
                t2(1) = tapath

                Dim lvitm As New ListViewItem(t2)
                lvitm.Tag = d
                lvitm.ImageIndex = 2
                AddItem(lvUsersAndGroups, lvitm)
            Next
        Catch ex As Exception
            ' An error row has one column and no Tag, unlike the two-column rows above it.
            AddItem(lvUsersAndGroups, New ListViewItem("Error " & ex.Message))
        End Try
        SetSorting(lvUsersAndGroups, SortOrder.None)
        UsersDone = True
    End Sub

    ''' <summary>
    ''' Runs on a worker thread and adds one row per group to ListView3 with image 1. Doit2 copies
    ''' those rows into lvUsersAndGroups once both workers finish. GroupsDone is set outside the
    ''' Try, as in DoUsers.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub DoGroups()

        Try
            GroupsDone = False
            Dim dmd As New DirectoryServices.DirectoryEntry("LDAP://" & DomainText())
            Dim SearchTree As New DirectoryServices.DirectorySearcher(dmd)
            SearchTree.SearchRoot.Path = "LDAP://" & DomainText()
            SearchTree.Filter = "(objectCategory=group)"
            SearchTree.PageSize = 1000
            For Each ux As DirectoryServices.SearchResult In SearchTree.FindAll
                Dim propcoll As DirectoryServices.ResultPropertyCollection = ux.Properties
                Dim s As String = String.Empty
                Dim d As String = String.Empty
                Dim n As String = String.Empty
                Dim tapath As String = String.Empty
                Dim Desc As String = String.Empty
                Dim Location As String = String.Empty
                Dim x As String = String.Empty
                Dim y As Object
                y = propcoll("distinguishedName")
                For Each t As String In y
                    x = t
                    d = x
                Next
                y = propcoll("name")
                For Each t As String In y
                    x = t
                    n = x
                Next

                y = propcoll("adspath")
                Dim z As Object = propcoll("grouptype")

                Dim grtype As String = String.Empty
                Dim i As Integer
                Dim m As Integer
                ' Keeps the last groupType value. A group without that property leaves i at 0.
                For Each t As Integer In z
                    i = t
                    m = i
                Next

                ' &HFFFFFFFF is the Integer -1, so the And returns i itself and the test passes
                ' for any nonzero groupType. For example, &H80000004 is listed, while 0 is
                ' skipped.
                If i And &HFFFFFFFF Then
                    For Each t As String In y
                        x = t
                        tapath = FixLDAPPath(x)
                    Next

                    Dim t2(1) As String
                    t2(0) = n
                    t2(1) = tapath

                    Dim lvitm As New ListViewItem(t2)
                    lvitm.Tag = d
                    lvitm.ImageIndex = 1
                    AddItem(ListView3, lvitm)


                End If


            Next
        Catch ex As Exception
            ' Like the DoUsers error row, this has no subitem 1, so Doit2's copy loop throws on it
            ' and skips it.
            AddItem(ListView3, New ListViewItem("Error " & ex.Message))

        End Try

        ' Cleared here only, so it stays True until the group search has ended.
        InSearch = False

        GroupsDone = True
    End Sub

    ''' <summary>
    ''' Appends "domain\name" for each selected row of lvUsersAndGroups to sgroups, using the domain
    ''' now shown in cbdomains. For example, with sgroups "X\c", domain DOM and rows ann and bob
    ''' selected, the result is "X\c;DOM\ann;DOM\bob". With nothing selected and sgroups not empty,
    ''' only a trailing ";" is added; SearchForUser later discards that empty entry.
    ''' </summary>
    Private Sub AddtoPickedList()

        Dim i As Integer
        Dim s As String = String.Empty
        Dim sout As String
        sout = sgroups.Text
        Dim z As String = ""

        For Each i In lvUsersAndGroups.SelectedIndices
            If z.Length = 0 Then
                z = z & cbdomains.Text & "\" & lvUsersAndGroups.Items(i).Text
            Else

                z = z & ";" & cbdomains.Text & "\" & lvUsersAndGroups.Items(i).Text
            End If
        Next

        z = z.Replace(";;", ";")
        If sout.Length > 0 Then
            sgroups.Text = sout & ";" & z
        Else

            sgroups.Text = z
        End If
        If sgroups.Text.Length > 0 Then
            bncheck.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Clears all three lists, runs DoUsers and DoGroups in parallel, then appends the group rows
    ''' after the user rows. cbdomains.Text is read by the workers through DomainText, so the shown
    ''' domain is the search root.
    ''' </summary>
    Private Sub Doit2()
        InSearch = True
        ' No other domain can be picked until both searches are done: a pick would start Doit2
        ' again from the wait loop below, into the same lists and flags.
        cbdomains.Enabled = False
        lvUsersAndGroups.Items.Clear()
        ListView2.Items.Clear()
        ListView3.Items.Clear()
        lvUsersAndGroups.Sorting = SortOrder.None
        ListView2.Sorting = SortOrder.Ascending
        Dim i As Integer

        Dim thrdusers As New Threading.Thread(AddressOf DoUsers)

        Dim thrdgroups As New Threading.Thread(AddressOf DoGroups)

        ' Reset before the threads start, so the wait loop cannot see True left over from an
        ' earlier run.
        UsersDone = False
        GroupsDone = False
        thrdusers.Start()
        thrdgroups.Start()

        ' The workers' Invoke calls block until the form thread runs them, so this loop must keep
        ' pumping messages. Waiting with Join here would leave both sides waiting on each other.
        Do
            Application.DoEvents()
        Loop While Not UsersDone Or Not GroupsDone
        cbdomains.Enabled = True
        lvUsersAndGroups.Sorting = SortOrder.None
        ' Rows without subitem 1, such as the "Error" row, throw on SubItems(1) and are skipped by
        ' the empty Catch.
        For i = 0 To ListView3.Items.Count - 1
            Try
                Dim t(1) As String
                t(0) = ListView3.Items(i).Text
                t(1) = ListView3.Items(i).SubItems(1).Text

                Dim lvitm As New ListViewItem(t)
                lvitm.Tag = ListView3.Items(i).Tag
                lvitm.ImageIndex = ListView3.Items(i).ImageIndex
                lvUsersAndGroups.Items.Add(lvitm)

            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Runs DoUsers into lvUsersAndGroups. When DMGroupsBranch is 0, it then repeats a paged person
    ''' search on the form thread into ListView2, copies those rows into lvUsersAndGroups, and
    ''' empties ListView2.
    ''' </summary>
    Private Sub Doit3()
        InSearch = True
        lvUsersAndGroups.Items.Clear()
        ListView2.Items.Clear()
        lvUsersAndGroups.Sorting = SortOrder.None
        ListView2.Sorting = SortOrder.Ascending


        Dim thrdusers As New Threading.Thread(AddressOf DoUsers)
        thrdusers.Start()
        ' DoUsers fills the lists through this thread, so it is waited for with DoEvents, as in
        ' Doit2, rather than with Join.
        Do
            Application.DoEvents()
        Loop While thrdusers.IsAlive
        If DMGroupsBranch = 0 Then
            Try

                ListView2.Sorting = SortOrder.Ascending

                Dim dmd As New DirectoryServices.DirectoryEntry("LDAP://" & cbdomains.Text)
                Dim SearchTree As New DirectoryServices.DirectorySearcher(dmd)

                SearchTree.SearchRoot.Path = "LDAP://" & cbdomains.Text
                SearchTree.Filter = "(&(objectClass=User)(objectCategory=Person))"
                SearchTree.PageSize = 1000


                For Each ux As DirectoryServices.SearchResult In SearchTree.FindAll
                    Dim propcoll As DirectoryServices.ResultPropertyCollection = ux.Properties
                    Dim s As String = String.Empty
                    Dim d As String = String.Empty
                    Dim n As String = String.Empty
                    Dim tapath As String = String.Empty
                    Dim Desc As String = String.Empty
                    Dim Location As String = String.Empty
                    Dim x As String = String.Empty
                    Dim y As Object
                    y = propcoll("distinguishedName")
                    For Each t As String In y
                        x = t
                        d = x
                    Next
                    y = propcoll("name")
                    For Each t As String In y
                        x = t
                        n = x
                    Next

                    y = propcoll("adspath")
                    For Each t As String In y
                        x = t
                        tapath = FixLDAPPath(x)
                    Next

                    Dim t2(1) As String
                    t2(0) = n
                    t2(1) = tapath

                    Dim lvitm As New ListViewItem(t2)
                    lvitm.Tag = d
                    lvitm.ImageIndex = 2
                    ListView2.Items.Add(lvitm)
                Next
            Catch ex As Exception
                ' This path adds the error text straight to lvUsersAndGroups, while the worker
                ' paths go through AddItem.
                lvUsersAndGroups.Items.Add("Error " & ex.Message)
            End Try
            lvUsersAndGroups.Sorting = SortOrder.None
            Copy2To1()
            ListView2.Items.Clear()
        End If
    End Sub

    Private Function FixLDAPPath(ByVal s As String) As String


        Dim x As String = s
        Dim y As Integer
        Dim path As String
        x = Mid(x, 8, x.Length)
        Dim splt() As String = x.Split(",")

        path = Domname & "\"
        Dim dp As String = String.Empty
        For y = 1 To splt.Length - 1

            If InStr(splt(y).ToUpper, "DC=") = 0 Then
                If dp.Length > 0 Then
                    dp = dp & "\"
                End If
                dp = dp & Mid(splt(y), 4, splt(y).Length)
            End If

        Next
        path = path & dp
        FixLDAPPath = path
    End Function

    ''' <summary>
    ''' Appends a copy of every two-column ListView2 row to lvUsersAndGroups, keeping Tag and image.
    ''' Rows without subitem 1 are skipped by the empty Catch.
    ''' </summary>
    Private Sub Copy2To1()
        Dim i As Integer

        For i = 0 To ListView2.Items.Count - 1
            Try


                Dim t(1) As String
                t(0) = ListView2.Items(i).Text
                t(1) = ListView2.Items(i).SubItems(1).Text
                Dim lvitm As New ListViewItem(t)
                lvitm.Tag = ListView2.Items(i).Tag
                lvitm.ImageIndex = ListView2.Items(i).ImageIndex
                lvUsersAndGroups.Items.Add(lvitm)
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Both buttons are disabled while FrmINit runs. bncheck stays disabled until sgroups gets
    ''' text.
    ''' </summary>
    Private Sub frmAddToGroup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bncheck.Enabled = False
        bnadd.Enabled = False
        Cursor = Cursors.WaitCursor
        FrmINit()
        Cursor = Cursors.Default
        bnadd.Enabled = True
        ' The 500 ms timer defers Doit2 until after Load returns, so the form is on screen before
        ' the search starts.
        Timer1.Interval = 500
        Timer1.Enabled = True

    End Sub

    ''' <summary>
    ''' Decides whether a group of type TargetGroup may be used with a group of scope Group1 (0, 1
    ''' or 2 as from Gscope), under the rule set chosen by DMGroupsBranch. Any combination not
    ''' listed returns the Boolean default False. For example, with branch 0, Group1 1 and
    ''' TargetGroup &amp;H80000008, the And with the global bit is 0, so the result is False.
    ''' </summary>
    Private Function CheckGroupTypes(ByVal Group1 As Integer, ByVal TargetGroup As Object, ByVal adspath As String) As Boolean
        Select Case DMGroupsBranch

            Case 0
                Select Case Group1
                    Case 0  'domain local target group
                        If (TargetGroup And ADS_GROUP_TYPE_GLOBAL_GROUP) Or _
                            (TargetGroup And ADS_GROUP_TYPE_UNIVERSAL_GROUP) Or _
                            (TargetGroup And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) Then
                            CheckGroupTypes = True
                        Else
                            CheckGroupTypes = False
                        End If

                    Case 1 'Global group target
                        If (TargetGroup And ADS_GROUP_TYPE_GLOBAL_GROUP) Then
                            CheckGroupTypes = True
                        Else
                            CheckGroupTypes = False
                        End If

                    Case 2 'Universal group target 
                        If (TargetGroup And ADS_GROUP_TYPE_GLOBAL_GROUP) Or _
                            (TargetGroup And ADS_GROUP_TYPE_UNIVERSAL_GROUP) Then
                            CheckGroupTypes = True
                        Else
                            CheckGroupTypes = False
                        End If
                    Case Else

                End Select
            Case 1
                Select Case Group1
                    Case 0 'Domain local group selected
                        ' InStr returning 0 means the path does not contain "CN=BUILTIN,DC=" in
                        ' any letter case, so groups in the Builtin container are refused here.
                        If (TargetGroup And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) And (InStr(adspath.ToUpper, "CN=BUILTIN,DC=") = 0) Then
                            CheckGroupTypes = True
                        Else
                            CheckGroupTypes = False
                        End If
                    Case 1 'Global group target
                        If (TargetGroup And ADS_GROUP_TYPE_GLOBAL_GROUP) Or _
                            (TargetGroup And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) Or _
                            (TargetGroup And ADS_GROUP_TYPE_UNIVERSAL_GROUP) Then
                            CheckGroupTypes = True
                        Else
                            CheckGroupTypes = False
                        End If


                    Case 2 'Universal group target selected 
                        If (TargetGroup And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP) Or _
                            (TargetGroup And ADS_GROUP_TYPE_UNIVERSAL_GROUP) Then
                            CheckGroupTypes = True
                        Else
                            CheckGroupTypes = False
                        End If

                End Select

        End Select
    End Function

    ''' <summary>
    ''' intimer is set before Doit2 because ticks dispatched by Doit2's DoEvents loop would
    ''' otherwise start it again. The timer is switched off only after Doit2 returns.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If intimer Then Exit Sub
        intimer = True

        Doit2()
        Timer1.Enabled = False

    End Sub

    Private Sub bnadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnadd.Click
        AddtoPickedList()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bncheck.Click
        SearchForUser()

    End Sub

    ''' <summary>
    ''' Checks only cbdomains entries that begin with "\\" and returns the first non-empty match
    ''' from VerifyLocalUser1, or "" if none match.
    ''' </summary>
    Private Function VerifyLocalUser(ByVal UsrName As String) As String
        Dim i As Integer
        Dim s As String
        Dim t1 As String
        For i = 0 To cbdomains.Items.Count - 1
            s = cbdomains.Items(i)
            If InStr(s, "\\") = 1 Then
                t1 = VerifyLocalUser1(s, UsrName)
                If t1.Length > 0 Then
                    Return t1
                End If
            End If


        Next
        Return String.Empty

    End Function

    ''' <summary>
    ''' Resolves each semicolon-separated entry of sgroups with VerifyDomainUser, and a resolved
    ''' name replaces the entry. When an entry resolves to "" and a search dialog was cancelled,
    ''' frmSelCorrect is offered; otherwise the entry is kept as typed. SearchCancelled is cleared
    ''' only once per batch, so after one cancel every later entry that resolves to "" also gets
    ''' frmSelCorrect.
    ''' </summary>
    Private Sub SearchForUser()
        Dim i As Integer
        Dim j() As String

        If sgroups.Text.Length = 0 Then Exit Sub

        '''''checks to see if domaina\user format

        Dim theGroupName As String
        j = sgroups.Text.Split(";")
        SearchCancelled = False
        For i = 0 To j.Length - 1

            theGroupName = j(i)

            Try
                Dim p As String = theGroupName
                Dim tfound As Boolean = False
                theGroupName = VerifyDomainUser(p)
                If theGroupName.Length = 0 Then
                    If SearchCancelled Then
                        flc = New frmSelCorrect
                        flc.EntryName = p
                        If flc.ShowDialog(Me) = DialogResult.OK Then

                            ' An empty flcresponse empties the entry, and the rejoin loop below
                            ' leaves it out.
                            j(i) = flcresponse

                        End If
                        flc.Dispose()

                    End If

                Else
                    j(i) = theGroupName
                End If

            Catch ex As Exception
                MsgBox("Error during SearchForUser:" & ex.Message)

            End Try
        Next
        Try
            Dim TheOutput As String = String.Empty
            For i = 0 To j.Length - 1
                If j(i).Length > 0 Then
                    TheOutput = TheOutput & j(i) & ";"

                End If
            Next
            If TheOutput.Length > 0 Then
                ' Drops the trailing ";". For example, entries "A\x", "" and "B\y" build
                ' "A\x;B\y;", which becomes "A\x;B\y".
                TheOutput = Mid(TheOutput, 1, TheOutput.Length - 1)
            End If
            sgroups.Text = TheOutput
        Catch ex As Exception
            MsgBox("An unexpected error occurred")
        End Try
    End Sub

    Private Function VerifyUser(ByVal dom As String, ByVal Usr As String) As String
        Try

            Dim ent As Object
            ent = GetObject("WinNT://" & dom & "/" & Usr)

            If Not ent Is Nothing Then
                ent = Nothing
                VerifyUser = UCase(dom & "\" & Usr)
                Exit Function
            Else
                VerifyUser = String.Empty
                Exit Function
            End If
        Catch ex As Exception
            VerifyUser = String.Empty
        End Try


    End Function

    ''' <summary>
    ''' A backslash at position 3 or later, or a leading "\\", means the name is qualified. The
    ''' leading "\\" is stripped first so "\\server\name" splits into server and name. Anything after a
    ''' second backslash is ignored. If this block throws, the name falls through to the unqualified
    ''' search below.
    ''' </summary>
    Private Function VerifyDomainUser(ByVal Username As String) As String

        Try
            If InStr(Username, "\") > 2 Or InStr(Username, "\\") = 1 Then
                'splits domain\Username
                Dim tt As String
                tt = Username
                If InStr(tt, "\\") = 1 Then
                    tt = tt.Replace("\\", "")
                End If
                Dim s As String() = tt.Split("\")
                ' A name with no second part makes s(1) throw, and the Catch sends it to the
                ' unqualified search.
                Return VerifyUser(s(0), s(1))
            End If
        Catch ex As Exception

        End Try

        'No domain in username so search for it...
        'Need to test for domain and for local server group .user.
        Dim p As Integer
        Dim s2 As String
        Dim t As String
        ' With more than one domain, every entry not starting with "\\" becomes a search root in a
        ' semicolon list such as "DOM;trust.test". The user picks in selSearch, and the result is
        ' whatever x1_showdata collected, which may be several names joined by ";". s2 starts as
        ' Nothing, which VB concatenation treats as an empty string.
        If cbdomains.Items.Count > 1 Then
            For p = 0 To (cbdomains.Items.Count - 1)
                If InStr(cbdomains.Items(p), "\\") = 0 Then
                    s2 = s2 & cbdomains.Items(p)
                    If p < cbdomains.Items.Count - 1 Then
                        s2 = s2 & ";"
                    End If
                End If
            Next
            x1 = New selSearch
            SearchResponse = String.Empty
            x1.SearchRoot = s2
            x1.SearchFor = Username
            If x1.ShowDialog(Me) = DialogResult.Cancel Then
                SearchCancelled = True
            End If
            x1.Dispose()
            Return SearchResponse

        Else

            ' With a single domain, the search runs directly through verifyDomainUser1 and returns
            ' its first non-empty answer.
            For p = 0 To (cbdomains.Items.Count - 1)

                t = cbdomains.Items(p)

                If InStr(t, "\\") = 0 Then
                    Dim f As String

                    f = verifyDomainUser1(t, Username)
                    If f.Length > 0 Then
                        Return f
                    End If


                End If


            Next
            Return String.Empty
        End If
    End Function

    Private Function VerifyLocalUser1(ByVal thepath As String, ByVal m As String) As String

        Dim thedom As String
        thedom = thepath
        If InStr(thedom, "\\") = 1 Then
            thedom = Mid(thedom, 3, thedom.Length)

        End If

        Dim oDomain As Object = GetObject("WinNT://" & thedom & ",computer")

        Dim oDomainChild As ActiveDs.IADs
        Dim t As String
        For Each oDomainChild In oDomain
            t = oDomainChild.Class.ToUpper

            Select Case t

                Case "USER"

                    If oDomainChild.Name.ToUpper = m.ToUpper Then
                        VerifyLocalUser1 = "\\" & thedom & "\" & oDomainChild.Name
                        Exit Function
                    End If

                Case "GROUP"
                    If m.ToUpper = oDomainChild.Name.ToUpper Then
                        VerifyLocalUser1 = "\\" & thedom & "\" & oDomainChild.Name
                        Exit Function
                    End If

            End Select

        Next
        VerifyLocalUser1 = String.Empty
    End Function

    Private Function EscapeLdapFilter(ByVal s As String) As String
        If s Is Nothing Then Return String.Empty
        ' Backslash is escaped first so the later escapes are not escaped again. For example,
        ' "a(b)" becomes "a\28b\29". An asterisk is left alone and still works as a wildcard in
        ' the filter.
        Return s.Replace("\", "\5c").Replace("(", "\28").Replace(")", "\29").Replace(vbNullChar, "\00")
    End Function

    ''' <summary>
    ''' Runs prefix searches for users and for groups under thepath. If more than one object matches
    ''' in total, the user chooses in selSearch. Otherwise the single match, a user before a group,
    ''' is returned as "thepath\name" with any "CN=" removed. For example, mask "ann" matching only
    ''' "CN=Ann Lee" under DOM gives "DOM\Ann Lee". It returns "" when nothing matches, and errors
    ''' show a message box and return "".
    ''' </summary>
    Private Function verifyDomainUser1(ByVal thepath As String, ByVal SearchMask As String) As String
        'returns the ldapdomain\groupname

        Dim d As DirectoryServices.SearchResultCollection = Nothing
        Dim d2 As DirectoryServices.SearchResultCollection = Nothing

        Try

            Dim thedom As String
            thedom = thepath
            Dim ct1 As Integer = 0
            Dim ct2 As Integer = 0
            Dim uct2 As Integer = 0
            ' Adds the provider prefix when thepath is a bare domain name, so it can be used as a
            ' search root.
            If InStr(thedom.ToUpper, "LDAP://") = 0 Then

                thedom = "LDAP://" & thedom
            End If

            Dim SearchTree As New DirectoryServices.DirectorySearcher(thedom)
            SearchTree.PageSize = 1000
            SearchTree.Filter = "(&(objectCategory=user)(name=" & EscapeLdapFilter(SearchMask) & "*))"

            SearchTree.SearchRoot.Path = thedom
            d = SearchTree.FindAll
            ct1 = d.Count
            uct2 = uct2 + d.Count

            Dim SearchTree2 As New DirectoryServices.DirectorySearcher(thedom)
            SearchTree2.PageSize = 1000
            SearchTree2.Filter = "(&(objectCategory=group)(name=" & EscapeLdapFilter(SearchMask) & "*))"
            SearchTree2.SearchRoot.Path = thedom
            d2 = SearchTree2.FindAll
            ct2 = d2.Count
            uct2 = uct2 + d2.Count
            Debug.Print("Search2:" & SearchTree2.Filter.ToString & " " & ct2.ToString)

            ' uct2 counts user and group matches together, so one user plus one group also opens
            ' the dialog.
            If uct2 > 1 Then


                x1 = New selSearch
                SearchResponse = String.Empty
                x1.SearchRoot = thepath
                x1.SearchFor = SearchMask


                If x1.ShowDialog(Me) = DialogResult.Cancel Then
                    SearchCancelled = True
                End If
                x1.Dispose()
                Return SearchResponse

            End If

            ' Reached only when uct2 is 0 or 1, so d and d2 together hold at most one result and
            ' each loop returns on its first pass.
            If ct1 = 1 Then
                For Each sr As DirectoryServices.SearchResult In d

                    Dim dmbr2 As New DirectoryServices.DirectoryEntry(sr.Path)
                    Dim t(4) As String
                    t(0) = dmbr2.Name

                    ' DirectoryEntry.Name returns the relative name such as "CN=Ann", and Mid from
                    ' position 4 leaves "Ann".
                    If InStr(t(0).ToUpper, "CN=") = 1 Then
                        t(0) = Mid(t(0), 4, t(0).Length)
                    End If
                    t(1) = thepath
                    t(2) = dmbr2.Properties("description").Value
                    dmbr2.Dispose()

                    Return (thepath & "\" & t(0))


                Next

            Else

                If Not d2 Is Nothing Then

                    For Each sr As DirectoryServices.SearchResult In d2

                        Dim dmbr2 As New DirectoryServices.DirectoryEntry(sr.Path)
                        Dim t(4) As String
                        t(0) = dmbr2.Name

                        If InStr(t(0).ToUpper, "CN=") = 1 Then
                            t(0) = Mid(t(0), 4, t(0).Length)
                        End If
                        t(1) = thepath
                        t(2) = dmbr2.Properties("description").Value
                        dmbr2.Dispose()

                        Return (thepath & "\" & t(0))


                    Next
                End If
            End If
            Return String.Empty
        Catch ex As Exception
            MsgBox("Error during VerifyDomainUser:" & ex.Message)
            Return String.Empty
        Finally
            ' Runs on every exit path, including the Return statements inside the loops above.
            If d IsNot Nothing Then d.Dispose()
            If d2 IsNot Nothing Then d2.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Adds "loc\name" for each pick the dialog reports, separated by ";". For example, two events
    ''' give "DOM\ann;DOM\bob".
    ''' </summary>
    Private Sub x1_showdata(ByVal name As String, ByVal loc As String, ByVal otype As String, ByVal rdata As String) Handles x1.Showdata
        Dim x As String = loc
        If InStr(x, "=") > 0 Then
        End If
        If SearchResponse.Length > 0 Then
            SearchResponse = SearchResponse & ";" & loc & "\" & name
        Else
            SearchResponse = loc & "\" & name
        End If

    End Sub

    Private Sub bnrem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub lvUsersAndGroups_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvUsersAndGroups.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Keeps bncheck enabled exactly while sgroups has text, including after SearchForUser rewrites
    ''' it.
    ''' </summary>
    Private Sub sgroups_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sgroups.TextChanged

        If sgroups.Text.Length > 0 Then

            bncheck.Enabled = True
        Else
            bncheck.Enabled = False


        End If
    End Sub

    Private Sub sgroups_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles sgroups.GotFocus

    End Sub

    ''' <summary>
    ''' Filling g from its end reverses the order in which the selected indices are enumerated. For
    ''' example, selections 1, 3 and 4 become g = 4, 3, 1. Rows are then removed from the highest
    ''' index down, so each removal leaves the indices still to be removed unchanged.
    ''' </summary>
    Private Sub bnrem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnrem2.Click
        If lvgroups.SelectedItems.Count = 0 Then Exit Sub

        Dim i As Integer
        Dim g(lvgroups.SelectedItems.Count - 1) As Integer
        Dim y As Integer = g.Length - 1
        For Each i In lvgroups.SelectedIndices
            g(y) = i
            y = y - 1
        Next
        For i = 0 To g.Length - 1
            lvgroups.Items.RemoveAt(g(i))
        Next
    End Sub

    Private Sub bncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bncancel.Click

        ' Setting DialogResult closes a modal form and hands the result to the caller. A modeless
        ' form has to be closed explicitly.
        If Me.Modal Then


            DialogResult = DialogResult.Cancel
        Else
            Me.Close()
        End If

    End Sub

    Private Sub PerformGroupUserAdd()

    End Sub

    Private Sub bnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnok.Click
        Dim r As frmResponse

        If lvgroups.Items.Count > 0 Then
            Try
                Dim groupsapplied() As String = sgroups.Text.Split(";")
                Dim i, y As Integer


                r = New frmResponse
                r.Show()
                For i = 0 To lvgroups.Items.Count - 1
                    For y = 0 To groupsapplied.Length - 1
                        Try

                            Dim LocGroup As ActiveDs.IADsGroup = GetObject("WinNT://" & lvgroups.Items(i).Text & "/" & lvgroups.Items(i).SubItems(1).Text)

                            ' The converted name is stored back in the array, so later target rows
                            ' reuse it; a second Replace finds no backslash and changes nothing.
                            groupsapplied(y) = groupsapplied(y).Replace("\", "/")
                            LocGroup.Add("WinNT://" & groupsapplied(y))


                            LocGroup.SetInfo()
                            ' Lets the response window repaint between additions, since the whole
                            ' loop runs on the form thread.
                            Application.DoEvents()
                            r.TextBox1.Text = r.TextBox1.Text & "User " & groupsapplied(y) & "  successfully added to " & lvgroups.Items(i).Text & "\" & lvgroups.Items(i).SubItems(1).Text & ControlChars.CrLf
                            ZAddtoChangelog("User " & groupsapplied(y) & "  successfully added to " & lvgroups.Items(i).Text & "\" & lvgroups.Items(i).SubItems(1).Text)
                        Catch ex As Exception
                            r.TextBox1.Text = r.TextBox1.Text & "Failed to add user " & groupsapplied(y) & "  to " & lvgroups.Items(i).Text & "\" & lvgroups.Items(i).SubItems(1).Text & " ." & ControlChars.CrLf & "    " & ex.Message & ControlChars.CrLf

                        End Try
                    Next
                Next
            Catch ex As Exception
                MsgBox("Error Adding users " & ex.Message)
            End Try
        End If
        If Me.Modal Then


            DialogResult = DialogResult.OK
        Else
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking a row adds the selection, the same as the Add button.
    ''' </summary>
    Private Sub lvUsersAndGroups_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvUsersAndGroups.DoubleClick
        AddtoPickedList()
    End Sub

    Private Sub cbdomains_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbdomains.SelectedIndexChanged
        ' Reloads both lists for the newly chosen domain.
        Doit2()
    End Sub
End Class
