' A dialog for choosing local or domain users and groups, which collects them as a
' semicolon-separated list in tb1. On load it fills ComboBox1 from the computer named in
' GLobals.LoGroupStruct: first "\\computer", then, if that computer's parent is a domain, the
' domain and its directly trusted domains. Choosing an entry refills ListView1, through the WinNT
' provider for the computer entry or through LDAP searches for domain entries. Add and
' double-click append the selected items to tb1. Button3 resolves typed names against the computer
' and then the domains, using selSearch for ambiguous matches and frmSelCorrect after a cancelled
' search. OK copies tb1 to GLobals.LoGroupsToAdd.
Imports System.Runtime.InteropServices
Public Class LoUserAddtoGrp
    ''' <summary>
    ''' Copy of GLobals.LoGroupStruct taken by FormInit during construction; its grDevice names the
    ''' computer that seeds ComboBox1 when the form loads.
    ''' </summary>
    Dim logst As LANBRowser.GLobals.loGrouptoModify
    ''' <summary>
    ''' Set by ComboBox1_SelectedIndexChanged, True when the chosen entry contains "\\", i.e. the
    ''' computer rather than a domain; EnumUsersOld reads it.
    ''' </summary>
    Dim IsLocal As Boolean = False
    ''' <summary>
    ''' Reset once at the start of SearchForUser and set whenever a selSearch dialog is cancelled;
    ''' it decides whether unresolved names are offered to frmSelCorrect.
    ''' </summary>
    Dim SearchCancelled As Boolean = False
    ''' <summary>
    ''' Receives the frmSelCorrect result through flc_ModEntry; it is cleared before the dialog
    ''' opens, so closing without an event leaves it empty.
    ''' </summary>
    Dim flcresponse As String = String.Empty
    ''' <summary>
    ''' Accumulates the picks raised by selSearch's Showdata event; it is cleared before each
    ''' selSearch dialog and returned after it closes.
    ''' </summary>
    Dim SearchResponse As String = String.Empty
    ''' <summary>
    ''' Held WithEvents so x1_showdata and flc_ModEntry are wired to whichever dialog instance is
    ''' current.
    ''' </summary>
    Private WithEvents x1 As selSearch
    Private WithEvents flc As frmSelCorrect

    ''' <summary>
    ''' FormInit runs in the constructor, so logst is filled before the Load event reads
    ''' logst.grDevice.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        FormInit()

    End Sub

    Private Sub FormInit()
        logst = GLobals.LoGroupStruct
    End Sub
    ''' <summary>
    ''' Adds well-known principals with fixed WinNT paths, only for the computer view. Image index 3
    ''' marks them, and AddSelected writes them as "\Name" without the computer prefix.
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
    ''' The image index 3 set here is the marker AddSelected tests to tell built-ins apart from
    ''' computer accounts.
    ''' </summary>
    Private Sub doBuiltIns(ByVal sname As String, ByVal path As String)
        Dim s1 As New ListViewItem(sname)
        s1.ImageIndex = 3
        s1.Tag = path
        ListView1.Items.Add(s1)

    End Sub

    ''' <summary>
    ''' Setting ComboBox1.SelectedIndex inside EnumContainer raises SelectedIndexChanged, so the
    ''' first listing happens during Load.
    ''' </summary>
    Private Sub LoUserAddtoGrp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EnumContainer((logst.grDevice))
    End Sub
    ''' <summary>
    ''' When "\\" occurs, the first two characters are dropped, e.g. "\\PC01" becomes "PC01". The
    ''' WinNT computer object is bound and its Parent ADsPath (domain or workgroup) is bound next.
    ''' Item 0 is always "\\computer", which EnumUsers and VerifyDomainUser depend on.
    ''' </summary>
    Private Sub EnumContainer(ByVal Dname As String)
        Dim container As String = Dname
        If InStr(container, "\\") > 0 Then container = Mid(container, 3, container.Length)
        Dim subcont As ActiveDs.IADsComputer
        subcont = GetObject("WinNT://" & container & ",computer")
        Dim a1 As ActiveDs.IADs
        ' Parent is an ADsPath string, bound on the next line to get the container's name.
        Dim s1 As String = subcont.Parent
        a1 = GetObject(s1)
        Dim s As String = a1.Class
        ' For a domain, the list becomes computer, domain, then each trusted NetBIOS name;
        ' VerifyDomainUser treats more than two entries as "trusts present".
        If GLobals.IsADomain(a1.Name) Then
            ComboBox1.Items.Add("\\" & container)

            ComboBox1.Items.Add(a1.Name)
            GetTrusts(a1.Name)
            ComboBox1.SelectedIndex = 0
        Else
            ComboBox1.Items.Add("\\" & container)
            ComboBox1.SelectedIndex = 0
        End If

    End Sub
    ''' <summary>
    ''' Finds a DC for the domain and asks DsEnumerateDomainTrusts for direct trusts. It walks the
    ''' returned native array of DS_DOMAIN_TRUSTS, adds each NetBIOS name to ComboBox1, then frees
    ''' the buffer. On a nonzero return code it only logs, and the combo keeps the computer and
    ''' domain entries.
    ''' </summary>
    Private Sub GetTrusts(ByVal S As String)
        Dim DomainName As String = S
        Dim DomainCount As Integer
        Dim strGetDC As Object = GetDCName(DomainName)
        Dim its As DS_DOMAIN_TRUSTS
        ' Inbound &H20 Or outbound &H2 gives &H22, so trusts in either direction are returned.
        Dim flags As Integer = DS_DOMAIN_DIRECT_INBOUND Or DS_DOMAIN_DIRECT_OUTBOUND
        Dim intRetVal As Integer
        Dim ptrDomInfo As IntPtr
        intRetVal = DsEnumerateDomainTrusts(CStr(strGetDC), flags, ptrDomInfo, DomainCount)
        Dim i As Integer
        Dim tmpAddr, ptrCurrent As System.IntPtr
        If intRetVal = 0 Then
            ptrCurrent = ptrDomInfo
            For i = 0 To DomainCount - 1
                ' PtrToStructure copies the strings into managed memory, which is why freeing the
                ' native buffer after the loop is fine.
                its = CType(Marshal.PtrToStructure(ptrCurrent, GetType(DS_DOMAIN_TRUSTS)), DS_DOMAIN_TRUSTS)
                ComboBox1.Items.Add(its.lpszNetBIOSDomainName)
                ' Advances by Marshal.SizeOf, the unmanaged size of one element. Going through
                ' ToInt64 keeps the address from being truncated in a 64-bit process.
                tmpAddr = New IntPtr(ptrCurrent.ToInt64() + Marshal.SizeOf(its))
                ptrCurrent = tmpAddr
            Next
            NetApiBufferFree(ptrDomInfo)
        Else
            GLobals.ZAddtolog("DsEnumerateDomainTrusts failed: " & intRetVal.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Passes Nothing as the computer, so the local machine does the lookup, and flag 16, the same
    ''' value as DS_DIRECTORY_SERVICE_REQUIRED declared below. The structure is copied out before
    ''' NetApiBufferFree releases the buffer, and the DC name is returned. Any nonzero return code
    ''' yields an empty string.
    ''' </summary>
    Public Function GetDCName(ByVal Domain As String) As String
        Dim dcinfo As DOMAIN_CONTROLLER_INFO
        Dim infoPtr As IntPtr
        Dim domainguid As Guid
        Dim sitename As String = Nothing
        Dim retval As Integer
        retval = DsGetDcName(Nothing, Domain, domainguid, sitename, 16, infoPtr)
        If retval = 0 Then
            dcinfo = CType(Marshal.PtrToStructure(infoPtr, GetType(DOMAIN_CONTROLLER_INFO)), DOMAIN_CONTROLLER_INFO)
            NetApiBufferFree(infoPtr)
            Return dcinfo.DomainControllerName
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Assigning DialogResult on a modal form closes it.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Publishes tb1 as typed; names are resolved only when Button3 has been pressed beforehand.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        GLobals.LoGroupsToAdd = tb1.Text
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    ''' <summary>
    ''' WinNT enumeration of a container. In domain mode groups go straight into the sorted
    ''' ListView1 and users are parked in ListView2. The users are copied in at the end, so groups
    ''' come first and users follow. If reading Name or Description fails, the values from the
    ''' previous object are kept.
    ''' </summary>
    Private Sub EnumUsersOld(ByVal Container As String)
        ListView1.Items.Clear()
        ListView2.Items.Clear()
        Dim subcont As ActiveDs.IADsContainer
        Try
            If IsLocal Then
                subcont = GetObject("WinNT://" & Container & ",computer")
            Else
                subcont = GetObject("WinNT://" & Container)
            End If
        Catch ex As Exception
            MsgBox("Unable to communicate with " & Container)
            Exit Sub
        End Try

        Dim userADSpath, fName, userName As String
        Dim subitem As ActiveDs.IADs
        Try
            ListView1.Sorting = SortOrder.Ascending
            For Each subitem In subcont
                If subitem.Class.ToUpper = "USER" Or subitem.Class.ToUpper = "GROUP" Then
                    Try
                        userName = subitem.Name
                        fName = CStr(CObj(subitem).Description)
                        userADSpath = FixADSPath(subitem.ADsPath)
                    Catch ex As Exception
                    End Try
                    ' In computer mode groups are not listed here; only users reach ListView2.
                    If subitem.Class.ToUpper = "GROUP" And Not IsLocal Then
                        Dim litem As New ListViewItem(New String() {userName, fName})
                        Dim tmp2 As Integer
                        tmp2 = CInt(subitem.Get("grouptype"))
                        ' Bit 4 is what Grouptype labels DomLocal. For example, 0x80000004 has it
                        ' set and is skipped, while 0x80000002 is listed.
                        If (tmp2 And &H4) <> 4 Then
                            litem.Tag = subitem.ADsPath
                            Select Case subitem.Class.ToUpper
                                Case "USER" : litem.ImageIndex = 1
                                Case "GROUP" : litem.ImageIndex = 0
                                Case Else : litem.ImageIndex = 2
                            End Select
                            ListView1.Items.Add(litem)
                        End If

                    ElseIf subitem.Class.ToUpper = "USER" Then
                        Dim litem As New ListViewItem(New String() {userName, fName})
                        litem.Tag = subitem.ADsPath
                        Select Case subitem.Class.ToUpper
                            Case "USER" : litem.ImageIndex = 1
                            Case "GROUP" : litem.ImageIndex = 0
                            Case Else : litem.ImageIndex = 2
                        End Select
                        ListView2.Items.Add(litem)
                    End If
                End If
            Next subitem
            ' Sorting is turned off before built-ins and copied users are added, so they stay in
            ' insertion order after the sorted groups.
            ListView1.Sorting = SortOrder.None
        Catch ex As Exception
        End Try
        If IsLocal Then AddbuiltIns()
        ' New items are built because one ListViewItem cannot sit in two ListViews. The copies
        ' carry text, description and icon but not the Tag path.
        If ListView2.Items.Count > 0 Then
            For i As Integer = 0 To ListView2.Items.Count - 1
                Dim litem As New ListViewItem(New String() {ListView2.Items(i).Text, ListView2.Items(i).SubItems(1).Text})
                litem.ImageIndex = ListView2.Items(i).ImageIndex
                ListView1.Items.Add(litem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Lists the computer's users and groups into ListView2, with the icon chosen by class.
    ''' Built-ins are then appended to ListView1, followed by copies of the ListView2 entries. An
    ''' object that fails to read is skipped silently; a failure to bind the computer shows a
    ''' message.
    ''' </summary>
    Private Sub EnumerateLocal(ByVal container As String)
        Dim subcont As ActiveDs.IADsContainer
        Dim subitem As ActiveDs.IADs

        Try
            subcont = GetObject("WinNT://" & container & ",computer")
            ListView1.Sorting = SortOrder.Ascending
            For Each subitem In subcont
                If subitem.Class.ToUpper = "USER" Or subitem.Class.ToUpper = "GROUP" Then
                    Dim userADSpath, fName, userName As String
                    Try
                        userName = subitem.Name
                        fName = CStr(CObj(subitem).Description)
                        userADSpath = FixADSPath(subitem.ADsPath)


                        Dim litem As New ListViewItem(New String() {userName, fName})
                        litem.Tag = subitem.ADsPath
                        Select Case subitem.Class.ToUpper
                            Case "USER" : litem.ImageIndex = 1
                            Case "GROUP" : litem.ImageIndex = 0
                            Case Else : litem.ImageIndex = 2
                        End Select
                        ListView2.Items.Add(litem)
                    Catch ex As Exception
                    End Try
                End If
            Next subitem
            ' ListView1 received nothing while sorted, so the final order is built-ins in fixed
            ' order, then the computer accounts in enumeration order.
            ListView1.Sorting = SortOrder.None
            AddbuiltIns()
            If ListView2.Items.Count > 0 Then
                For i As Integer = 0 To ListView2.Items.Count - 1
                    Dim litem As New ListViewItem(New String() {ListView2.Items(i).Text, ListView2.Items(i).SubItems(1).Text})
                    litem.ImageIndex = ListView2.Items(i).ImageIndex
                    ListView1.Items.Add(litem)
                Next
            End If
        Catch ex As Exception
            MsgBox("Unable to communicate with " & container & ". " & ex.Message)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' LDAP search for person objects under the domain, capped at GLobals.MaxObjectsToDisplay. Each
    ''' row shows the name with the distinguished name as the second column and the Tag, uses icon
    ''' 4, and goes directly into the sorted ListView1. Any exception becomes a single "Error ..."
    ''' row.
    ''' </summary>
    Private Sub EnumDomUsers(ByVal Container As String)
        Try
            ListView1.Sorting = SortOrder.Ascending
            ListView2.Sorting = SortOrder.Ascending
            Dim domEntry As New DirectoryServices.DirectoryEntry("LDAP://" & Container)
            Dim deSearch As New DirectoryServices.DirectorySearcher(domEntry)
            deSearch.SearchRoot.Path = "LDAP://" & Container
            'This search filter excludes machine "user" objects
            deSearch.Filter = "(&(objectClass=User)(objectCategory=Person))"
            deSearch.SizeLimit = GLobals.MaxObjectsToDisplay
            Dim resCollection As DirectoryServices.SearchResultCollection
            Dim ObjResult As DirectoryServices.SearchResult
            Dim pCollection As DirectoryServices.ResultPropertyCollection
            Dim fname As String
            Dim lt As String
            Dim cn As String
            Dim ee, val As Object
            resCollection = deSearch.FindAll
            For Each ObjResult In resCollection

                pCollection = ObjResult.Properties
                fname = String.Empty
                lt = String.Empty
                cn = String.Empty
                ee = pCollection("distinguishedName")
                ' Property values come back as collections; the loop keeps the last value, and the
                ' string stays empty when no value is present.
                For Each val In CType(ee, IEnumerable)
                    lt = CType(val, String)
                    cn = lt
                Next
                ee = pCollection("name")
                For Each val In CType(ee, IEnumerable)
                    lt = CType(val, String)
                    fname = lt
                Next
                Dim litem As New ListViewItem(New String() {fname, cn})
                litem.Tag = cn
                litem.ImageIndex = 4
                ListView1.Items.Add(litem)
            Next
            resCollection.Dispose()
            deSearch.Dispose()
            domEntry.Dispose()
        Catch ex As Exception
            ListView1.Items.Add("Error " & ex.Message)
        End Try
        ListView1.Sorting = SortOrder.None
    End Sub
    ''' <summary>
    ''' Same search pattern for groups, skipping domain-local ones. Results go to the sorted
    ''' ListView2 and are then copied in ascending order after the users that EnumDomUsers already
    ''' put in ListView1.
    ''' </summary>
    Private Sub EnumDomGroups(ByVal Container As String)
        Try
            ListView1.Sorting = SortOrder.Ascending
            ListView2.Sorting = SortOrder.Ascending
            Dim domEntry As New DirectoryServices.DirectoryEntry("LDAP://" & Container)
            Dim deSearch As New DirectoryServices.DirectorySearcher(domEntry)
            deSearch.SearchRoot.Path = "LDAP://" & Container
            deSearch.Filter = "(objectCategory=group)"
            deSearch.SizeLimit = GLobals.MaxObjectsToDisplay

            Dim resCollection As DirectoryServices.SearchResultCollection
            Dim ObjResult As DirectoryServices.SearchResult
            Dim pCollection As DirectoryServices.ResultPropertyCollection
            Dim fname As String
            Dim lt As String
            Dim cn As String
            Dim ee As Object
            Dim val As Object
            Dim grpType, itmGroupType As Integer
            resCollection = deSearch.FindAll
            For Each ObjResult In resCollection
                pCollection = ObjResult.Properties
                fname = String.Empty
                lt = String.Empty
                cn = String.Empty
                ee = pCollection("distinguishedName")
                For Each val In CType(ee, IEnumerable)
                    lt = CType(val, String)
                    cn = lt
                Next
                ee = pCollection("name")
                For Each val In CType(ee, IEnumerable)
                    lt = CType(val, String)
                    fname = lt
                Next
                ee = pCollection("grouptype")
                For Each val In CType(ee, IEnumerable)
                    itmGroupType = CInt(val)
                    grpType = itmGroupType
                Next

                ' The same bit-4 test as in EnumUsersOld drops groups that Grouptype would label
                ' DomLocal.
                If (grpType And &H4) <> 4 Then
                    Dim litem As New ListViewItem(New String() {fname, cn})
                    litem.Tag = cn
                    litem.ImageIndex = 1
                    ListView2.Items.Add(litem)
                End If
            Next
            resCollection.Dispose()
            deSearch.Dispose()
            domEntry.Dispose()
        Catch ex As Exception
            ListView1.Items.Add("Error " & ex.Message)
        End Try
        ' Copying happens outside the Try, so any groups collected before an error are still
        ' shown.
        ListView1.Sorting = SortOrder.None
        If ListView2.Items.Count > 0 Then
            For i As Integer = 0 To ListView2.Items.Count - 1
                Dim litem As New ListViewItem(New String() {ListView2.Items(i).Text, ListView2.Items(i).SubItems(1).Text})
                litem.ImageIndex = ListView2.Items(i).ImageIndex
                ListView1.Items.Add(litem)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Both lists are cleared first. Index 0 (the computer) is bound over WinNT as a reachability
    ''' check, released, and then enumerated by EnumerateLocal. Any other index is treated as a
    ''' domain name and searched for users, then groups. A failed bind shows one message and leaves
    ''' the lists empty.
    ''' </summary>
    Private Sub EnumUsers(ByVal Container As String)
        ListView1.Items.Clear()
        ListView2.Items.Clear()
        Dim subcont As ActiveDs.IADsContainer
        Try
            If ComboBox1.SelectedIndex = 0 Then
                subcont = GetObject("WinNT://" & Container & ",computer")
                subcont = Nothing
                EnumerateLocal(Container)
            Else
                EnumDomUsers(Container)
                EnumDomGroups(Container)
            End If
        Catch ex As Exception
            MsgBox("Unable to communicate with " & Container)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a label from group-type bits. For example -2147483646 (0x80000002) is widened to Long
    ''' with its sign, so the top-bit test succeeds and the result is " Security  Global ". A
    ''' positive 2 gives " Distribution  Global ".
    ''' </summary>
    Private Function Grouptype(ByVal Gtype As Integer) As String
        Grouptype = String.Empty
        If Gtype And &H80000000L Then
            Grouptype &= " Security "
        Else
            Grouptype &= " Distribution "
        End If
        If Gtype And 1 Then Grouptype &= " system "
        If Gtype And 2 Then Grouptype &= " Global "
        If Gtype And 4 Then Grouptype &= " DomLocal "
        If Gtype And 8 Then Grouptype &= " Universal "
    End Function
    Private Function FixADSPath(ByVal InPath As String) As String
        Dim dentry As DirectoryServices.DirectoryEntry
        Dim x As String = InPath
        dentry = New DirectoryServices.DirectoryEntry(x)

        Dim m As String = "test"
    End Function
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim Container As String = ComboBox1.Text
        If InStr(Container, "\\") > 0 Then
            Container = Mid(Container, 3, Container.Length)
            IsLocal = True
        Else
            IsLocal = False
        End If
        EnumUsers(Container)
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged


    End Sub

    ''' <summary>
    ''' Add becomes usable only after the list has been clicked once.
    ''' </summary>
    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        bnAdd.Enabled = True

    End Sub
    ''' <summary>
    ''' Builds "container\name;" for each selected item and appends the result to tb1. With "\\PC01"
    ''' selected, Bob gives "PC01\Bob;" and the built-in Everyone gives "\Everyone;". With "DOM1"
    ''' selected, Bob gives "DOM1\Bob;". Existing text "A" becomes "A;PC01\Bob;". The trailing ";"
    ''' is harmless because SearchForUser skips empty segments.
    ''' </summary>
    Private Sub AddSelected()
        Dim x As String = tb1.Text
        Dim y As String = ""
        Dim indx As Integer
        For Each indx In ListView1.SelectedIndices
            If InStr(ComboBox1.Text, "\\") > 0 Then
                If ListView1.Items(indx).ImageIndex = 3 Then
                    y &= "\" & ListView1.Items(indx).Text
                Else
                    y &= Mid(ComboBox1.Text, 3, ComboBox1.Text.Length) & "\" & ListView1.Items(indx).Text
                End If
            Else
                y &= ComboBox1.Text & "\" & ListView1.Items(indx).Text
            End If
            y &= ";"
        Next
        ' Collapses doubled separators only within the newly built part; the join with the
        ' existing text can still produce ";;".
        y = y.Replace(";;", ";")
        If x.Length > 0 Then
            tb1.Text = x & ";" & y
        Else
            tb1.Text = y
        End If
    End Sub

    Private Sub bnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click
        AddSelected()
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        AddSelected()
    End Sub
    ''' <summary>
    ''' A name whose first "\" is at position 3 or later is split and checked directly: "DOM1\Bob"
    ''' calls VerifyUser("DOM1","Bob"), and that result, even an empty one, is returned. Otherwise,
    ''' when trusts are listed, selSearch searches every domain entry at once. With only the
    ''' computer and a domain, each domain is tried in turn and the first non-empty result wins.
    ''' </summary>
    Private Function VerifyDomainUser(ByVal Username As String) As String
        Try
            If InStr(Username, "\") > 2 Then
                Dim t As String = Username
                If InStr(t, "\\") = 1 Then t = t.Replace("\\", "")
                Dim NameParts() As String = t.Split(CChar("\"))
                Return VerifyUser(NameParts(0), NameParts(1))
            End If
        Catch
        End Try
        Dim i As Integer
        Dim m As String
        If ComboBox1.Items.Count > 2 Then
            For i = 0 To ComboBox1.Items.Count - 1
                If InStr(CStr(ComboBox1.Items(i)), "\\") = 0 Then
                    ' The separator is added unless the index is last. Item 0 is the skipped
                    ' computer entry, so {"\\PC01","DOM1","DOM2"} gives "DOM1;DOM2". In VB, m
                    ' starting as Nothing concatenates as empty.
                    m &= ComboBox1.Items(i)
                    If i < ComboBox1.Items.Count - 1 Then m &= ";"
                End If
            Next
            x1 = New selSearch
            SearchResponse = String.Empty
            x1.SearchRoot = m
            x1.SearchFor = Username
            ' SearchResponse is filled by x1_showdata while the dialog is open. A cancel is
            ' recorded so SearchForUser can offer frmSelCorrect.
            If x1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then SearchCancelled = True
            x1.Dispose()
            Return SearchResponse
        Else
            Dim thepath As String
            For i = 0 To ComboBox1.Items.Count - 1
                thepath = CStr(ComboBox1.Items(i))
                If InStr(thepath, "\\") = 0 Then
                    Dim s As String = verifyDomainUser1(thepath, Username)
                    If s.Length > 0 Then Return s
                End If
            Next
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' Success is judged only by whether the WinNT bind returns an object. A bind failure throws
    ''' and is turned into an empty string. For example, "dom1","bob" gives "DOM1\BOB", always
    ''' upper-cased.
    ''' </summary>
    Private Function VerifyUser(ByVal dom As String, ByVal Usr As String) As String
        Try
            Dim logon As Object
            logon = GetObject("WinNT://" & dom & "/" & Usr)
            If Not logon Is Nothing Then
                logon = Nothing
                Return UCase(dom & "\" & Usr)
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Backslash is escaped first so the backslashes introduced by the later replacements are not
    ''' escaped again, e.g. "a(b)" becomes "a\28b\29". "*" is left as is, so it still acts as a
    ''' wildcard in the filter.
    ''' </summary>
    Private Function EscapeLdapFilterValue(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("\", "\5c").Replace("(", "\28").Replace(")", "\29").Replace(ControlChars.NullChar, "\00")
    End Function
    ''' <summary>
    ''' Runs prefix searches for users and groups whose name starts with SearchMask. More than one
    ''' hit in total opens selSearch. Exactly one user returns "thepath\name". With no users, the
    ''' first group is returned. No hit returns an empty string. For example, "DOM1" with mask "bob"
    ''' uses the filter (&amp;(objectCategory=user)(name=bob*)), and a single entry named "CN=Bob
    ''' Smith" gives "DOM1\Bob Smith".
    ''' </summary>
    Private Function verifyDomainUser1(ByVal thepath As String, ByVal SearchMask As String) As String
        Dim cresults As DirectoryServices.SearchResultCollection = Nothing
        Dim gresults As DirectoryServices.SearchResultCollection = Nothing
        Dim usearch As DirectoryServices.DirectorySearcher = Nothing
        Dim gsearch As DirectoryServices.DirectorySearcher = Nothing
        Try
            Dim tpath As String = thepath
            Dim Cusr, Cgrp As Integer
            Dim [CAll] As Integer = 0
            If InStr(tpath.ToUpper, "LDAP://") = 0 Then tpath = "LDAP://" & tpath
            usearch = New DirectoryServices.DirectorySearcher(tpath)
            ' A nonzero PageSize makes FindAll page through results instead of stopping at the
            ' server's per-query limit.
            usearch.PageSize = 1000
            usearch.Filter = "(&(objectCategory=user)(name=" & EscapeLdapFilterValue(SearchMask) & "*))"
            usearch.SearchRoot.Path = tpath
            cresults = usearch.FindAll


            Cusr = cresults.Count
            [CAll] = [CAll] + cresults.Count
            gsearch = New DirectoryServices.DirectorySearcher(tpath)
            gsearch.PageSize = 1000
            gsearch.Filter = "(&(objectCategory=group)(name=" & EscapeLdapFilterValue(SearchMask) & "*))"
            gsearch.SearchRoot.Path = tpath
            gresults = gsearch.FindAll
            Cgrp = gresults.Count
            [CAll] = [CAll] + gresults.Count
            ' One user plus one group also counts as ambiguous (CAll = 2), so the dialog decides.
            If [CAll] > 1 Then
                x1 = New selSearch
                SearchResponse = String.Empty
                x1.SearchRoot = thepath
                x1.SearchFor = SearchMask
                If x1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then SearchCancelled = True
                x1.Dispose()
                Return SearchResponse
            Else
                If Cusr = 1 Then
                    Dim sr As DirectoryServices.SearchResult
                    For Each sr In cresults
                        Dim de As New DirectoryServices.DirectoryEntry(sr.Path)
                        Dim Tresults(4) As String
                        Tresults(0) = de.Name
                        ' DirectoryEntry.Name is the relative name such as "CN=Bob"; Mid from
                        ' position 4 drops the "CN=".
                        If InStr(Tresults(0).ToUpper, "CN=") = 1 Then Tresults(0) = Mid(Tresults(0), 4, Tresults(0).Length)
                        Tresults(1) = thepath
                        Tresults(2) = CStr(de.Properties("description").Value)
                        de.Dispose()
                        Return thepath & "\" & Tresults(0)
                    Next
                Else
                    If Not gresults Is Nothing Then
                        Dim sr As DirectoryServices.SearchResult
                        For Each sr In gresults
                            Dim de As New DirectoryServices.DirectoryEntry(sr.Path)
                            Dim Tresults(4) As String
                            Tresults(0) = de.Name
                            If InStr(Tresults(0).ToUpper, "CN=") = 1 Then Tresults(0) = Mid(Tresults(0), 4, Tresults(0).Length)
                            Tresults(1) = thepath
                            Tresults(2) = CStr(de.Properties("description").Value)
                            de.Dispose()
                            Return thepath & "\" & Tresults(0)
                        Next
                    End If
                End If
                Return String.Empty
            End If
        Catch ex As System.Exception
            MsgBox("Error during VerifyDomainUser:" & ex.Message)
            Return String.Empty
        Finally
            ' Finally also runs after the early Returns inside the Try, so both searchers and both
            ' result sets are disposed on every path.
            If Not cresults Is Nothing Then cresults.Dispose()
            If Not gresults Is Nothing Then gresults.Dispose()
            If Not usearch Is Nothing Then usearch.Dispose()
            If Not gsearch Is Nothing Then gsearch.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Remove clears the answer and anything else keeps the name; SearchForUser reads flcresponse
    ''' after frmSelCorrect returns OK.
    ''' </summary>
    Private Sub flc_ModEntry(ByVal Name As String, ByVal Remove As Boolean) Handles flc.ModEntry
        If Remove Then flcresponse = String.Empty Else flcresponse = Name
    End Sub

    ''' <summary>
    ''' Each pick is appended as "loc\name", separated by ";", so two picks give
    ''' "DOM1\Bob;DOM1\Ann".
    ''' </summary>
    Private Sub x1_showdata(ByVal name As String, ByVal loc As String, ByVal otype As String, ByVal rdata As String) Handles x1.Showdata
        Dim TheCN As String = loc
        If InStr(TheCN, "=") > 0 Then

        End If
        If SearchResponse.Length = 0 Then
            SearchResponse = loc & "\" & name
        Else
            SearchResponse &= ";" & loc & "\" & name
        End If
    End Sub
    ''' <summary>
    ''' Binds the computer after removing a leading "\\" and compares every user and group name
    ''' case-insensitively and exactly. A match returns "\\PC01\Name" in the object's own casing. A
    ''' failed bind throws to the caller.
    ''' </summary>
    Private Function VerifyLocalUser1(ByVal thepath As String, ByVal m As String) As String
        Dim tpath As String = thepath
        If InStr(tpath, "\\") = 1 Then tpath = Mid(tpath, 3, tpath.Length)
        Dim subcont As Object
        subcont = GetObject("WinNT://" & tpath & ",computer")
        Dim subitem As ActiveDs.IADs
        For Each subitem In subcont
            Select Case subitem.Class.ToUpper
                Case "USER"
                    If subitem.Name.ToUpper = m.ToUpper Then
                        Return "\\" & tpath & "\" & subitem.Name
                    End If
                Case "GROUP"
                    If m.ToUpper = subitem.Name.ToUpper Then
                        Return "\\" & tpath & "\" & subitem.Name
                    End If
            End Select
        Next
        Return String.Empty
    End Function
    ''' <summary>
    ''' Tries each combo entry that starts with "\\" and returns the first match, or an empty
    ''' string.
    ''' </summary>
    Private Function VerifyLocalUser(ByVal UsrName As String) As String
        Dim i As Integer
        Dim thepath As String
        For i = 0 To ComboBox1.Items.Count - 1
            thepath = CStr(ComboBox1.Items(i))
            If InStr(thepath, "\\") = 1 Then
                Dim s As String = VerifyLocalUser1(thepath, UsrName)
                If s.Length > 0 Then Return s
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Splits tb1 on ";" and resolves each non-empty entry, trying an exact match on the computer
    ''' first and the domain route second. A resolved entry replaces the typed text. An unresolved
    ''' entry after a cancelled search goes to frmSelCorrect, where OK replaces it, possibly with an
    ''' empty string that drops it. Otherwise the entry is left as typed. Empty entries vanish when
    ''' the text is rebuilt.
    ''' </summary>
    Private Sub SearchForUser()
        If tb1.Text.Length = 0 Then Exit Sub
        Dim users() As String = tb1.Text.Split(CChar(";"))
        Dim i As Integer
        Dim t As String
        Dim FixedUserName As Boolean = False
        ' Reset once per run, not per entry, so after one cancel every later unresolved entry is
        ' also offered to frmSelCorrect.
        SearchCancelled = False
        For i = 0 To users.Length - 1
            t = users(i)
            If t.Length = 0 Then Continue For
            Try
                Dim x As String = t
                FixedUserName = False
                t = VerifyLocalUser(x)
                If t.Length = 0 Then
                    t = VerifyDomainUser(x)
                    If t.Length = 0 Then
                        If SearchCancelled Then
                            flcresponse = String.Empty
                            flc = New frmSelCorrect
                            flc.EntryName = x
                            If flc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then users(i) = flcresponse
                            flc.Dispose()
                        End If
                    Else
                        users(i) = t
                    End If
                Else
                    users(i) = t
                End If
            Catch ex As System.Exception
                MsgBox("Error during SearchForUser:" & ex.Message)
            End Try
        Next
        Try
            Dim ns As String = String.Empty
            For i = 0 To users.Length - 1
                If users(i).Length > 0 Then ns &= users(i) & ";"
            Next
            ' Removes the trailing ";", so "a;;b" ends as "a;b" once each part is resolved or
            ' kept.
            If ns.Length > 0 Then ns = Mid(ns, 1, ns.Length - 1)
            tb1.Text = ns
        Catch ex As Exception
            MsgBox("SearchForUser: An unexpected error occurred. " & ex.Message)

        End Try

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The wait cursor covers the whole resolution, including any dialogs it opens.
        Me.Cursor = Cursors.WaitCursor
        SearchForUser()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sequential layout in the native field order lets PtrToStructure copy the buffer DsGetDcName
    ''' returns. CharSet Auto matches the Auto declaration of DsGetDcName, so the string fields are
    ''' read with the same width.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure DOMAIN_CONTROLLER_INFO
        Public DomainControllerName As String
        Public DomainControllerAddress As String
        Public DomainControllerAddressType As Integer
        Public DomainGuid As Guid
        Public DomainName As String
        Public DomainForestName As String
        Public Flags As Integer
        Public DcSiteName As String
        Public ClientSiteName As String
    End Structure


    Private Declare Ansi Function LookupAccountSidP2 Lib "advapi32.dll" Alias "LookupAccountSidA" (ByVal lpSystemName As String, ByVal Sid As Integer, _
        ByVal name As String, ByRef cbName As Integer, ByVal ReferencedDomainName As String, ByRef cbReferencedDomainName As Integer, _
        ByRef peUse As Integer) As Integer
    'DsEnumerateDomainTrusts
    Private Declare Auto Function DsEnumerateDomainTrusts Lib "Netapi32" (ByVal Servername As String, ByVal Flags As Integer, _
        ByRef Domains As IntPtr, ByRef domainCount As Integer) As Integer

    ''' <summary>
    ''' VB structures default to sequential layout. The field order and the LPTStr strings must
    ''' match the native element, because GetTrusts steps through the array by Marshal.SizeOf of
    ''' this type.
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

    ''' <summary>
    ''' The flag values belong to different API flag sets, which is why 0x10 appears twice.
    ''' GetTrusts combines only the DIRECT values, and GetDCName passes 16 as a literal.
    ''' </summary>
    Const DS_DIRECTORY_SERVICE_REQUIRED As Integer = &H10
    Const DS_DOMAIN_IN_FOREST As Integer = &H1
    Const DS_DOMAIN_DIRECT_OUTBOUND As Integer = &H2
    Const DS_DOMAIN_TREE_ROOT As Integer = &H4
    Const DS_DOMAIN_PRIMARY As Integer = &H8
    Const DS_DOMAIN_NATIVE_MODE As Integer = &H10
    Const DS_DOMAIN_DIRECT_INBOUND As Integer = &H20
    Const DS_IS_FLAT_NAME As Integer = &H10000
    Const DS_IS_DNS_NAME As Integer = &H20000
    Const DS_RETURN_DNS_NAME As Integer = &H40000000
    ''' <summary>
    ''' The top bit, written as a signed Integer.
    ''' </summary>
    Const DS_RETURN_FLAT_NAME As Integer = -2147483648
    ''' <summary>Obtains the name of a domain controller.</summary> 
    Public Declare Auto Function DsGetDcName Lib "netapi32" (ByVal ComputerName As String, ByVal DomainName As String, ByRef DomainGuid As Guid, ByVal SiteName As String, _
        ByVal Flags As Integer, ByRef DomainControllerInfo As IntPtr) As Integer
    ''' <summary>
    ''' Releases the buffers that DsGetDcName and DsEnumerateDomainTrusts allocate; both callers
    ''' invoke it only after copying the data out.
    ''' </summary>
    Private Declare Function NetApiBufferFree Lib "netapi32" (ByVal Buffer As IntPtr) As Integer
End Class
