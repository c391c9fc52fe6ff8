''' <summary>
''' A dialog for choosing an account name, starting from the machine named in HostMachine, which
''' must be set before the form loads. On load, ADSI's WinNT provider finds the container holding
''' that machine. The combo box then gets "\\machine", and, when that container is a domain, the
''' domain and its direct outbound trusts, found through DsGetDcName and DsEnumerateDomainTrusts.
''' Choosing a combo entry sets IsLocal and refills the list with the groups and users of that
''' location. Clicking a list entry writes "location\name" into tb1, and OK copies tb1 into
''' GLobals.ServiceSelectedUser for the caller to read.
''' </summary>
Public Class frmServiceSelUser
	Inherits System.Windows.Forms.Form
    Public HostMachine As String
    ''' <summary>
    ''' Set by the combo handler before each EnumUsers call: True for "\\machine" entries, which
    ''' makes EnumUsers skip groups and list users only.
    ''' </summary>
    Dim IsLocal As Boolean = False

    <System.Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="LookupAccountSidA", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
    Private Overloads Shared Function LookupAccountSidP2(<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpSystemName As String, _
    ByVal Sid As Int32, _
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef name As String, _
    ByRef cbName As Int32, _
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef ReferencedDomainName As String, _
    ByRef cbReferencedDomainName As Int32, _
    ByRef peUse As Int32) As Int32
    End Function
    ''' <summary>
    ''' On success, Domains points to an array of DS_DOMAIN_TRUSTS of length domainCount, which the
    ''' caller must release with NetApiBufferFree.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("Netapi32", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
Private Shared Function DsEnumerateDomainTrusts(<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef Servername As String, ByVal Flags As Int32, ByRef Domains As IntPtr, ByRef domainCount As Integer) As Integer
    End Function
    Private Declare Function NetApiBufferFree Lib "netapi32" (ByVal Buffer As IntPtr) As Int32

    ''' <summary>
    ''' Field order and types must match the native structure exactly, because PtrToStructure reads
    ''' the fields sequentially from the returned buffer.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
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
    ''' <summary>
    ''' Read in a loop by GetTrusts, which steps through the native array using Marshal.SizeOf of
    ''' this structure, so any change to its fields changes that stride.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Private Structure DS_DOMAIN_TRUSTS
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> Public lpszNetBIOSDomainName As String
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> Public lpszDNSDomainName As String
        Public luFlags As Integer
        Public luParentIndex As Integer
        Public luTrustType As Integer
        Public luTrustAttributes As Integer
        Public pSID As IntPtr
        Public gGUID As Guid
    End Structure

    ''' <summary>
    ''' Only DS_DIRECTORY_SERVICE_REQUIRED (for DsGetDcName) and DS_DOMAIN_DIRECT_OUTBOUND (for
    ''' DsEnumerateDomainTrusts) are passed here; equal values such as &amp;H10 do not clash because
    ''' they belong to different calls' flag sets.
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
    <System.Runtime.InteropServices.DllImport("netapi32", EntryPoint:="DsGetDcName", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True, CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)> _
    Public Shared Function DsGetDcName( _
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef ComputerName As String, _
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef DomainName As String, _
    ByRef DomainGuid As Guid, _
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef SiteName As String, ByVal Flags As Integer, ByRef DomainControllerInfo As IntPtr) As Integer

    End Function

    Sub New()
        MyBase.New()
        InitializeComponent()
        FormInit()
    End Sub

    Private Sub FormInit()
    End Sub

    Private Sub frmServiceSelUser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Filling the combo box selects index 0, which raises SelectedIndexChanged, so the user
        ' list is already loaded when the form first appears.
        EnumContainer(HostMachine)
    End Sub

    Private Sub EnumContainer(ByVal Dname As String)
        '======================================================================
        'PURPOSE: Fills the location list with the machine Dname and, when it
        '           belongs to a domain, with that domain and its trusts
        '======================================================================
        Dim S As String = Dname
        Dim lb As ActiveDs.IADsComputer
        Dim lbp As ActiveDs.IADs
        Dim ADsP As String
        Dim Tclass As String

        ' Drops the first two characters when the name contains "\\", for example "\\SRV1" becomes
        ' "SRV1"; the test looks anywhere in the string, not only at its start.
        If InStr(S, "\\") > 0 Then
            S = Mid(S, 3, S.Length)
        End If
        lb = GetObject("WinNT://" & S & ",computer")
        ' Parent is the ADsPath of the container holding the computer, which is either a domain or
        ' a workgroup.
        ADsP = lb.Parent
        lbp = GetObject(ADsP)
        Tclass = lbp.Class

        ' In both branches the machine is entry 0, so selecting index 0 always lists the machine's
        ' own accounts first.
        If GLobals.IsADomain(lbp.Name) Then
            ComboBox1.Items.Add("\\" & S)
            ComboBox1.Items.Add(lbp.Name)
            ' Adds the trusted domain names after the host's domain, so they follow it in the
            ' combo box.
            GetTrusts(lbp.Name)
            ComboBox1.SelectedIndex = 0
        Else
            ComboBox1.Items.Add("\\" & S)
            ComboBox1.SelectedIndex = 0
        End If
    End Sub
    Private Sub GetTrusts(ByVal S As String)
        Dim DomainCount As Integer
        ' Trusts are asked of a domain controller of S rather than of the local machine.
        Dim udc As String = GetDCName(S)
        Dim DC As DS_DOMAIN_TRUSTS
        Dim Domains As IntPtr
        Dim retval As Integer = DsEnumerateDomainTrusts(udc, DS_DOMAIN_DIRECT_OUTBOUND, Domains, DomainCount)
        If retval = 0 Then
            Dim i As Integer
            Dim p As System.IntPtr = Domains
            For i = 0 To DomainCount - 1
                ' Copies one array element into managed memory; its string fields are marshaled
                ' into managed strings here, which is why they remain usable after the buffer is
                ' freed below.
                DC = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(p, GetType(DS_DOMAIN_TRUSTS)), DS_DOMAIN_TRUSTS)
                ComboBox1.Items.Add(DC.lpszNetBIOSDomainName)
                ' Advances by the managed size of the structure, for example by 40 bytes per
                ' element if SizeOf returns 40; this works only while the managed layout matches
                ' the native one.
                p = New IntPtr(p.ToInt64 + Runtime.InteropServices.Marshal.SizeOf(DC))
            Next
            ' One call frees the whole array, because the API returns it as a single buffer.
            NetApiBufferFree(Domains)
        Else
            ' On failure nothing is added and the combo box keeps the entries it already has.
            GLobals.ZAddtolog("DsEnumerateDomainTrusts failed: " & retval.ToString)
        End If
    End Sub
    Function GetDCName(ByVal Domain As String) As String
        Dim DCI As DOMAIN_CONTROLLER_INFO
        Dim pDCI As IntPtr
        Dim DomGuid As Guid
        Dim sname As String
        Dim S As String = Nothing

        ' A Nothing computer name makes the local machine perform the lookup; the flag limits
        ' results to controllers that run a directory service.
        Dim dwRtn As Int32 = DsGetDcName(S, Domain, DomGuid, sname, DS_DIRECTORY_SERVICE_REQUIRED, pDCI)
        If dwRtn = 0 Then
            ' The structure is copied out before the buffer is freed, so the returned name does
            ' not depend on native memory.
            DCI = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(pDCI, GetType(DOMAIN_CONTROLLER_INFO)), DOMAIN_CONTROLLER_INFO)
            NetApiBufferFree(pDCI)
            Return DCI.DomainControllerName
        Else
            ' Callers receive an empty string on any failure code and cannot tell the causes
            ' apart.
            Return ""
        End If

    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The text box is copied as it stands, so a name the user typed by hand is accepted
        ' without checking it against the list.
        GLobals.ServiceSelectedUser = tb1.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub EnumUsers(ByVal Container As String)
        '======================================================================
        'PURPOSE: Enumerates the users and groups of the container and lists
        '           them, groups first, users after them
        '======================================================================
        ListView1.Items.Clear()
        ListView2.Items.Clear()
        Dim udf As String

        Dim mycont As ActiveDs.IADsContainer
        Dim myitem As ActiveDs.IADs
        Dim DS, ST As String
        Dim groupT As Integer

        Try
            Err.Clear()
            ' Err.Number is checked as well as the Try, so a failure reported through Err is also
            ' shown as a communication error and stops the enumeration.
            mycont = GetObject("WinNT://" & Container & ",computer")
            mycont.Filter = "Array(group)"
            If Err.Number > 0 Then
                Throw New Exception("Unable to communicate with " & Container)
            End If
        Catch ex As Exception
            MsgBox("Unable to communicate with " & Container)
            Exit Sub
        End Try

        Try
            ' Groups are added while Sorting is ascending, so they are kept in order; users are
            ' appended after sorting is turned off, which leaves them after the groups in
            ' enumeration order.
            ListView1.Sorting = SortOrder.Ascending
            For Each myitem In mycont

                If myitem.Class.ToUpper = "USER" Or myitem.Class.ToUpper = "GROUP" Then
                    ST = String.Empty
                    DS = String.Empty
                    ' A failure here leaves ST and DS at whatever they had reached, for example a
                    ' name with an empty description when only Description fails.
                    Try
                        ST = myitem.Name
                        DS = CObj(myitem).Description
                        udf = FixADSPath(myitem.ADsPath)
                    Catch ex As Exception
                    End Try

                    If myitem.Class.ToUpper = "GROUP" And Not IsLocal Then
                        Dim lNames() As String = {ST, DS}
                        Dim litem As New System.Windows.Forms.ListViewItem(lNames)
                        groupT = CInt(myitem.Get("grouptype"))
                        ' Groups with bit 4 of grouptype set, which Grouptype labels "DomLocal",
                        ' are left out of the list.
                        If Not (groupT And 4) = 4 Then
                            litem.Tag = myitem.ADsPath
                            Select Case myitem.Class.ToUpper
                                Case "USER"
                                    litem.ImageIndex = 1
                                Case "GROUP"
                                    litem.ImageIndex = 0
                                Case Else
                                    litem.ImageIndex = 2
                            End Select
                            ListView1.Items.Add(litem)
                        End If
                    Else
                        If myitem.Class.ToUpper = "USER" Then
                            Dim lNames() As String = {ST, DS}
                            Dim litem As New System.Windows.Forms.ListViewItem(lNames)
                            litem.Tag = myitem.ADsPath
                            Select Case myitem.Class.ToUpper
                                Case "USER"
                                    litem.ImageIndex = 1
                                Case "GROUP"
                                    litem.ImageIndex = 0
                                Case Else
                                    litem.ImageIndex = 2
                            End Select

                            ' Users are held in ListView2 first, so they can be appended to
                            ' ListView1 after the groups.
                            ListView2.Items.Add(litem)
                        End If
                    End If

                End If
            Next
            ListView1.Sorting = SortOrder.None
        Catch ex As Exception
        End Try
        If ListView2.Items.Count > 0 Then
            Dim i As Integer
            For i = 0 To ListView2.Items.Count - 1
                ' The copies take only the name, description and icon; the ADsPath Tag set on the
                ' originals is not carried over.
                Dim lNames() As String = {ListView2.Items(i).Text, ListView2.Items(i).SubItems(1).Text}
                Dim litem As New System.Windows.Forms.ListViewItem(lNames)
                litem.ImageIndex = ListView2.Items(i).ImageIndex
                ListView1.Items.Add(litem)
            Next

        End If

    End Sub
    ''' <summary>
    ''' Turns group-type bit flags into a label string; for example -2147483646 (bits &amp;H80000000
    ''' and 2) gives " Security  Global ", and a value without the high bit starts with "
    ''' Distribution ".
    ''' </summary>
    Private Function Grouptype(ByVal Gtype As Integer) As String
        Dim str As String = String.Empty
        If CBool(Gtype And &H80000000L) Then
            str = str + " Security "
        Else
            str = str + " Distribution "
        End If

        If CBool(Gtype And 1) Then
            str = str + " system "
        End If
        If CBool(Gtype And 2) Then
            str = str + " Global "
        End If

        If CBool(Gtype And 4) Then
            str = str + " DomLocal "
        End If

        If CBool(Gtype And 8) Then
            str = str + " Universal "

        End If
        Return str
    End Function
    Private Function FixADSPath(ByVal InPath As String) As String
        Dim PrintDN As String
        Dim EN As System.DirectoryServices.DirectoryEntry = New System.DirectoryServices.DirectoryEntry(InPath)
        Return PrintDN
    End Function

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim S As String = ComboBox1.Text
        ' Machine entries are the only ones added with a "\\" prefix, so this test tells machines
        ' from domain names.
        If InStr(S, "\\") > 0 Then
            S = Mid(S, 3, S.Length)
            IsLocal = True
        Else
            IsLocal = False
        End If

        EnumUsers(S)
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
    End Sub
    Private Sub AddSelected()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim Machine As String = ComboBox1.Text
        ' Combines the combo text with the first selected name, for example "\\SRV1" and "alice"
        ' give "\\SRV1\alice", or "CORP" and "alice" give "CORP\alice".
        Dim User As String = Machine & "\" & ListView1.SelectedItems(0).Text
        tb1.Text = User
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        AddSelected()
    End Sub

    ''' <summary>
    ''' Single and double clicks both fill tb1, so one click is enough to choose an entry.
    ''' </summary>
    Private Sub ListView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.Click
        AddSelected()
    End Sub

End Class
