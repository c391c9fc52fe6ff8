' Enumerates machines on a Windows network through netapi32 (NetServerEnum, NetServerGetInfo,
' NetGetDCName and the NetWksta calls) and exposes their SV_Type bits as properties. DEVICES and
' Refresh run GetMachineInfo, which decodes each enumerated entry, filters it and stores it in
' CDevices for the index-based properties. DevicesNew enumerates the logon domain and raises
' DomainSearch for each entry without storing anything. GetServInfo queries a single machine into
' the Hdevs record that the Z-prefixed properties read, and they query again only when the name
' differs from HDEVLast. Getuserinfo must run first wherever the logon domain is needed, because
' it alone fills pLogonDomain, and DomCT holds the controller name from the latest lookup.
Imports System.Runtime.InteropServices
Public Class CNetEnum
    Inherits System.EventArgs

    Public Declare Auto Sub PassLPWStr Lib "StringLib.Dll" Alias "PassLPWStr" (<MarshalAs(UnmanagedType.LPWStr)> ByVal s As String)

    ''' <summary>
    ''' Filled by GetUinfo from WKSTA_USER_INFO_1 and returned by GetUser and GetpLogonDomain.
    ''' pLogonDomain is also the domain that DevicesNew enumerates.
    ''' </summary>
    Dim pusername As String
    Dim pLogonDomain As String

    ''' <summary>
    ''' Signature of the event that DevicesNew raises once per enumerated entry. Its arguments are
    ''' the device name, the type label it chose (Nothing when the entry was not wanted), the domain
    ''' string the caller passed, the " major.minor" version text, and the fixed address string
    ''' written at the RaiseEvent.
    ''' </summary>
    Public Delegate Sub DomainSearchEventHandler(ByVal Devname As String, ByVal DevType As String, ByVal Domname As String, ByVal version As String, ByVal IP As String)
    ''' <summary>
    ''' Raised synchronously inside DevicesNew's loop. Handlers therefore run on the caller's
    ''' thread, before the next record is decoded.
    ''' </summary>
    Public Event DomainSearch As DomainSearchEventHandler
    Private Const RESOURCETYPE_ANY = 0
    Private Const NOT_A_CONTAINER = -1
    Private Const RESOURCE_CONNECTED = &H1
    Private Const RESOURCE_GLOBALNET = &H2
    Private Const RESOURCE_REServerED = &H3
    Private Const MAX_RESOURCES = 256
    Private Const ERROR_SUCCESS = 0
    Private Const ERROR_MORE_DATA = 234
    Private Const NO_ERROR = 0
    Private Const RESOURCE_ENUM_ALL = -1
    ''' <summary>
    ''' The three Show* filters are set only by DEVICES and read by GetMachineInfo, so Refresh
    ''' reuses whatever the last DEVICES call chose. All three start False, which makes
    ''' GetMachineInfo store nothing.
    ''' </summary>
    Private ShowWindows As Boolean
    Private ShowServers As Boolean
    Private ShowWorkstations As Boolean
    ''' <summary>
    ''' When True, GetMachineInfo skips the domain-controller lookup and DevicesNew passes server 0
    ''' instead of the controller. It is changed through SetBrowsing and is False after
    ''' construction.
    ''' </summary>
    Private LocalBrowsing As Boolean
    Dim mvarGetDomOBJS As Integer
    Dim mvarGetDevName As String
    Dim mvarGetType As String
    Dim mvarRunningSQL As Boolean
    Dim mvarISPrimaryDC As Boolean
    Dim mvarISBackupDC As Boolean
    Dim mvarISTimeSource As Boolean
    Dim mvarISNovell As Boolean
    Dim mvarIsAFP As Boolean
    Dim mvarIsDialin As Boolean
    Dim mvarIsPrint As Boolean
    Dim mvarIsAPPLE As Boolean
    Dim mvarIsNT As Boolean
    Dim mvarIsWFW As Boolean
    Dim mvarIsNDC As Boolean
    Dim mvarBrowseRole As String
    Dim mvarComment As String
    Dim mvarIsServer As Boolean
    Dim mvarIsWorkstation As Boolean
    ''' <summary>
    ''' Re-runs GetMachineInfo for zdomain with the Show* filters left by the last DEVICES call,
    ''' which rebuilds CDevices. The device count it returns is discarded, and the result is always
    ''' True.
    ''' </summary>
    Public Function Refresh(ByRef zdomain As String) As Boolean
        Dim hoko As Integer
        hoko = GetMachineInfo(zdomain)
        Refresh = True
    End Function

    ''' <summary>
    ''' Default property, so obj(i) means obj.IsWorkstation(i). Like the other index properties it
    ''' reads CDevices as filled by the last DEVICES or Refresh call. Valid indexes run from 0 to
    ''' that call's returned count minus one; every index fails when that call stored nothing,
    ''' because CDevices is then erased.
    ''' </summary>
    Default Public ReadOnly Property IsWorkstation(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).Workstation
        End Get
    End Property

    Public ReadOnly Property IsServer(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).server
        End Get
    End Property

    ''' <summary>
    ''' Returns DomCT, which holds whatever the most recent GetDC, GetUinfo, DevicesNew or
    ''' GetMachineInfo call left there. It is an empty string when the last lookup failed or was
    ''' skipped.
    ''' </summary>
    Public ReadOnly Property DomainController() As String
        Get
            Return DomCT
        End Get
    End Property

    ''' <summary>
    ''' Returns the same fixed text for every argument; no lookup is made.
    ''' </summary>
    Public ReadOnly Property MacAddress(ByVal UncDevice As String) As String
        Get
            Return "not available"
        End Get
    End Property

    Public ReadOnly Property comment(ByVal index As Integer) As String
        Get
            Return CDevices(index).comment
        End Get
    End Property

    ''' <summary>
    ''' Filled only by Getuserinfo; before that call it is Nothing.
    ''' </summary>
    Public ReadOnly Property GetUser() As String
        Get
            Return pusername
        End Get
    End Property

    Public ReadOnly Property GetpLogonDomain() As String
        Get
            Return pLogonDomain
        End Get
    End Property

    ''' <summary>
    ''' Checks the browser flags in a fixed priority: backup, domain master, master, potential. A
    ''' machine carrying both the master and domain master bits reports "Domain Master", and one
    ''' carrying none returns Nothing.
    ''' </summary>
    Public ReadOnly Property BrowseRole(ByVal index As Integer) As String
        Get
            Dim role As String
            If CDevices(index).backup_browser Then
                role = "Backup"
            ElseIf CDevices(index).domain_master Then
                role = "Domain Master"
            ElseIf CDevices(index).master_browser Then
                role = "Master"
            ElseIf CDevices(index).pot_browser Then
                role = "Potential"
            End If
            Return role
        End Get
    End Property

    Public ReadOnly Property IsNDC(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).server_ndc
        End Get
    End Property

    Public ReadOnly Property IsWFW(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).wfw
        End Get
    End Property

    Public ReadOnly Property IsNT(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).nt
        End Get
    End Property

    Public ReadOnly Property IsAPPLE(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).mfpn
        End Get
    End Property

    Public ReadOnly Property IsPrint(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).prints
        End Get
    End Property

    Public ReadOnly Property IsDialin(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).dailin
        End Get
    End Property

    Public ReadOnly Property ISNovell(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).novell
        End Get
    End Property

    Public ReadOnly Property ISTimeSource(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).timesource
        End Get
    End Property

    Public ReadOnly Property ISBackupDC(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).BackupDC
        End Get
    End Property

    Public ReadOnly Property ISPrimaryDC(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).PrimaryDC
        End Get
    End Property

    Public ReadOnly Property ISWindows(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).windows
        End Get
    End Property

    Public ReadOnly Property RunningSQL(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).sqlserver
        End Get
    End Property

    Public ReadOnly Property IsDomainServer(ByVal index As Integer) As Boolean
        Get
            Return CDevices(index).domServer
        End Get
    End Property

    ''' <summary>
    ''' Picks the first set flag in the order Workstation, PrimaryDC, BackupDC, windows, server,
    ''' novell, and returns Nothing when none is set. A non-NT record with both the workstation and
    ''' server bits (Type &amp;H3) keeps both flags, and it reports "Workstation" because that flag
    ''' is checked first.
    ''' </summary>
    Public ReadOnly Property GetDeviceType(ByVal index As Integer) As String
        Get
            Dim DevType As String
            If CDevices(index).Workstation Then
                DevType = "Workstation"
            ElseIf CDevices(index).PrimaryDC Then
                DevType = "PrimaryDC"
            ElseIf CDevices(index).BackupDC Then
                DevType = "BackupDC"
            ElseIf CDevices(index).windows Then
                DevType = "WINDOWS9X"
            ElseIf CDevices(index).server Then
                DevType = "Server"
            ElseIf CDevices(index).novell Then
                DevType = "NOVELL"
            End If
            Return DevType
        End Get
    End Property

    ''' <summary>
    ''' Runs GetUinfo, which fills the user name, the logon domain and DomCT. The value is always 0,
    ''' whatever the native calls returned.
    ''' </summary>
    Public ReadOnly Property Getuserinfo() As Integer
        Get
            Return GetUinfo()
        End Get
    End Property

    ''' <summary>
    ''' Looks up the domain's controller through GetDC, which also overwrites DomCT, and makes sure
    ''' a non-blank name starts with "\\". For example, "SRV1" becomes "\\SRV1", "\\SRV1" is kept,
    ''' and an empty result stays empty.
    ''' </summary>
    Public ReadOnly Property GetPrimaryDC(ByVal zdomain As String) As String
        Get
            Dim pdcname As String = GetDC(zdomain)
            If Len(Trim(pdcname)) > 0 AndAlso InStr(pdcname, "\\") <> 1 Then pdcname = "\\" & pdcname
            Return pdcname
        End Get
    End Property

    Public ReadOnly Property GetDevName(ByVal index As Integer) As String
        Get
            Return CDevices(index).Name
        End Get
    End Property

    Public ReadOnly Property GetVersion(ByVal index As Integer) As String
        Get
            Return CDevices(index).version
        End Get
    End Property

    ''' <summary>
    ''' Enumerates machines of every type and reports each one through DomainSearch instead of
    ''' storing it; the return value counts only entries that pass both filters below. The domain
    ''' enumerated is always pLogonDomain, so Getuserinfo has to run first. InDomain is used only as
    ''' the domain reported in the event and stored on the record.
    ''' </summary>
    Public ReadOnly Property DevicesNew(ByVal InDomain As String, ByVal Servers As Boolean, ByVal Workstation As Boolean, ByVal Win9598 As Boolean) As Integer
        Get
            Dim tmppart As String
            Dim ourbuf(512) As Byte
            Dim cdev As Machines
            Dim MCDevicecount As Integer
            Dim hdev As Machines
            Dim DevType As String
            Dim sdevicen As Integer
            Dim sdevicename As String
            Dim hoko As Integer
            Dim devcode As String
            Dim does_exist As Boolean
            Dim entriesread As Integer
            Dim prefmaxlen As Integer
            Dim r As Integer
            Dim lpSvInfo As Integer
            Dim lidium As Integer
            Dim servertype As Integer
            Dim totalentries As Integer
            Dim GetDevicecount As Integer
            Dim tmpstrb As String
            Dim Domainname As String
            Dim psrvinfo As SERVER_info_101
            Dim tmpstr As String
            Dim is_wanted As Short
            Dim MCshowServers As Boolean
            Dim MCshowWindows As Boolean
            ' Local copies of the caller's three filters; the Show* fields used by GetMachineInfo
            ' are left untouched.
            Dim MCShowWorkstations As Boolean = Workstation
            MCshowServers = Servers
            MCshowWindows = Win9598
            ' -1 sets every bit of the type mask, so no server type is excluded from the
            ' enumeration.
            servertype = -1
            MCDevicecount = 0
            DomCT = ""
            ' Clears any active error handler, so a failing marshal or conversion propagates to
            ' the caller.
            On Error GoTo 0
            sdevicename = InDomain
            Domainname = sdevicename
            Dim pindex As Integer
            Dim tmpservtype As Integer
            Dim hg As Short
            Dim ptr As IntPtr
            ' With LocalBrowsing off, the domain controller is resolved, recorded in DomCT and
            ' handed to CopyMemoryStrToPtr to form the server argument. With LocalBrowsing on, or
            ' when no controller is found, 0 is passed so that the local computer performs the
            ' enumeration.
            If LocalBrowsing = False Then
                sdevicen = GetDC(sdevicename)
                tmpstr = sdevicen
                If Len(sdevicen) > 0 Then
                    DomCT = sdevicen
                    sdevicen = CopyMemoryStrToPtr(DomCT, sdevicen)
                Else
                    sdevicen = 0
                End If
            Else
                sdevicen = 0
            End If
            tmpservtype = 0
            ' Replaces the InDomain value copied above: the domain actually enumerated is the one
            ' GetUinfo read.
            sdevicename = pLogonDomain
            does_exist = False
            Do
                ' -1 asks NetServerEnum to allocate one buffer large enough for all entries. That
                ' buffer must later be released through NetApiBufferFree.
                prefmaxlen = -1
                r = NetServerEnum(sdevicen, 101, lpSvInfo, prefmaxlen, entriesread, totalentries, servertype, sdevicename, tmpservtype)
                ' Pumps the Windows Forms message queue during the enumeration. UI handlers may
                ' run here, re-enter this object and change shared fields such as DomCT and Hdevs.
                System.Windows.Forms.Application.DoEvents()
                ' When the first call returns any of these three statuses, the call is repeated
                ' with server 0 so that the local computer answers instead of the controller.
                If r = 6118 Or r = 2 Or r = 2184 Then
                    tmpstr = vbNullChar
                    System.Windows.Forms.Application.DoEvents()
                    r = NetServerEnum(0, 101, lpSvInfo, prefmaxlen, entriesread, totalentries, servertype, sdevicename, tmpservtype)
                End If
                lidium = lpSvInfo
                hg = 0
                ' And binds tighter than Or. A NO_ERROR result is therefore processed whatever
                ' entriesread is, while ERROR_MORE_DATA is processed only when at least one entry
                ' came back.
                If r = NO_ERROR Or r = ERROR_MORE_DATA And entriesread > 0 Then
                    ' The buffer is a contiguous array of level-101 records. pindex walks it one
                    ' record at a time and is advanced at the bottom of the loop.
                    pindex = lpSvInfo
                    For hg = 0 To entriesread - 1
                        ptr = New IntPtr(pindex)
                        ' Copies one record into managed memory. The LPWStr attributes on Name and
                        ' Comment turn the native pointers into managed strings, so the values
                        ' stay readable after the buffer is freed.
                        psrvinfo = CType(Marshal.PtrToStructure(ptr, GetType(SERVER_info_101)), SERVER_info_101)
                        hoko = 0
                        tmpstrb = psrvinfo.Name
                        tmppart = ""
                        ' hdev is reused for every entry, so every flag is cleared before this
                        ' entry's bits are applied.
                        With hdev
                            .afp = False
                            .backup_browser = False
                            .BackupDC = False
                            .comment = ""
                            .dailin = False
                            .Domain = ""
                            .domain_master = False
                            .domServer = False
                            .master_browser = False
                            .mfpn = False
                            .Name = ""
                            .novell = False
                            .nt = False
                            .PrimaryDC = False
                            .pot_browser = False
                            .prints = False
                            .server = False
                            .server_ndc = False
                            .sqlserver = False
                            .timesource = False
                            .wfw = False
                            .windows = False
                            .Workstation = False
                            .Name = tmpstrb
                            .Domain = Domainname
                        End With
                        is_wanted = 0
                        ' Each test combines the type mask with one SV_Type constant using a
                        ' bitwise And; a nonzero result converts to True.
                        If psrvinfo.Type And SV_Type_Workstation Then hdev.Workstation = True
                        tmppart = Space(80)
                        If psrvinfo.Type And SV_Type_Windows Then hdev.windows = True
                        If psrvinfo.Type And SV_Type_Server Then hdev.server = True
                        If psrvinfo.Type And SV_Type_sqlserver Then hdev.sqlserver = True
                        If psrvinfo.Type And SV_Type_Domain_ctrl Then hdev.PrimaryDC = True
                        If psrvinfo.Type And SV_Type_Domain_bakctrl Then hdev.BackupDC = True
                        If psrvinfo.Type And SV_Type_timesource Then hdev.timesource = True
                        If psrvinfo.Type And SV_Type_afp Then hdev.afp = True
                        If psrvinfo.Type And SV_Type_domain_Server Then hdev.domServer = True
                        If psrvinfo.Type And SV_Type_print Then hdev.prints = True
                        If psrvinfo.Type And SV_Type_dailin Then hdev.dailin = True
                        If psrvinfo.Type And SV_Type_mfpn Then hdev.mfpn = True
                        If psrvinfo.Type And SV_Type_nt Then hdev.nt = True
                        If psrvinfo.Type And SV_Type_wfw Then hdev.wfw = True
                        If psrvinfo.Type And SV_Type_server_ndc Then hdev.server_ndc = True
                        If psrvinfo.Type And SV_Type_pot_browser Then hdev.pot_browser = True
                        If psrvinfo.Type And SV_Type_backup_browser Then hdev.backup_browser = True
                        If psrvinfo.Type And SV_Type_master_browser Then hdev.master_browser = True
                        If psrvinfo.Type And SV_Type_domain_master Then hdev.domain_master = True
                        is_wanted = 0
                        ' First filter, applied to the raw bits before normalisation. Three kinds
                        ' of machine can qualify, each only when its option is on: workstations
                        ' that carry neither the Windows bit nor a controller bit, servers without
                        ' the Windows bit, and machines with the Windows bit.
                        If MCShowWorkstations Then If hdev.Workstation And Not hdev.windows And Not hdev.PrimaryDC And Not hdev.BackupDC Then is_wanted = 1
                        If MCshowServers Then If hdev.server And Not hdev.windows Then is_wanted = 1
                        If MCshowWindows AndAlso hdev.windows Then is_wanted = 1
                        ' Normalisation works as follows. A controller is never reported as a
                        ' workstation or as server_ndc. A machine with the Windows bit is neither
                        ' server, workstation nor server_ndc. An NT machine without a controller
                        ' bit loses server, and server_ndc removes Workstation. For Type &H100B
                        ' (workstation, server, primary controller, NT), this leaves PrimaryDC and
                        ' server set.
                        If hdev.PrimaryDC Then
                            hdev.server_ndc = False
                            hdev.Workstation = False
                        End If
                        If hdev.BackupDC Then
                            hdev.server_ndc = False
                            hdev.Workstation = False
                        End If
                        If hdev.windows Then
                            hdev.server = False
                            hdev.Workstation = False
                            hdev.server_ndc = False
                        End If
                        If Not hdev.PrimaryDC And Not hdev.BackupDC And hdev.nt Then hdev.server = False
                        If hdev.server_ndc Then hdev.Workstation = False
                        ' cdev is reused between entries, and only the fields assigned in this
                        ' block are refreshed for each one.
                        cdev.Workstation = hdev.Workstation
                        cdev.PrimaryDC = hdev.PrimaryDC
                        cdev.BackupDC = hdev.BackupDC
                        cdev.windows = hdev.windows
                        cdev.server_ndc = hdev.server_ndc
                        cdev.server = hdev.server
                        cdev.Name = tmpstrb
                        ' Re-applies the normalised flags. server_ndc also turns on server, so a
                        ' machine with the server_ndc bit falls into the Server category.
                        If hdev.server Then cdev.server = True
                        If hdev.PrimaryDC Then cdev.PrimaryDC = True
                        If hdev.BackupDC Then cdev.BackupDC = True
                        If hdev.Workstation And Not hdev.PrimaryDC And Not hdev.BackupDC And Not hdev.server_ndc Then cdev.Workstation = True
                        If hdev.server_ndc Then cdev.server = True
                        cdev.Domain = hdev.Domain
                        ' Str reserves a leading sign position for non-negative values, so major 5
                        ' and minor 2 give " 5.2". Trim removes that space only from the minor
                        ' part.
                        cdev.version = Str(psrvinfo.Version_Major) & "." & Trim(Str(psrvinfo.Version_Minor))
                        cdev.server_ndc = hdev.server_ndc
                        ' Reset for each entry, so an entry that is not wanted is reported with a
                        ' Nothing type.
                        DevType = Nothing
                        ' Labels the device by the first set flag in the order Workstation,
                        ' PrimaryDC, BackupDC, windows, server. An entry with none of these keeps
                        ' a Nothing type and is not counted.
                        If is_wanted = 1 Then
                            If cdev.Workstation Then
                                devcode = "wrk"
                                DevType = "Workstation"
                            ElseIf cdev.PrimaryDC Then
                                devcode = "PrimaryDC"
                                DevType = "PrimaryDC"
                            ElseIf cdev.BackupDC Then
                                devcode = "BackupDC"
                                DevType = "BackupDC"
                            ElseIf cdev.windows Then
                                devcode = "wrk9x"
                                DevType = "WINDOWS9X"
                            ElseIf cdev.server Then
                                devcode = "mbr"
                                DevType = "Server"
                            End If
                            is_wanted = 0
                            ' Second filter, applied to the chosen label. And binds tighter than
                            ' Or here, so PrimaryDC and BackupDC entries are counted whatever
                            ' Servers is, while "Server" needs Servers to be True.
                            If DevType = "PrimaryDC" Or DevType = "BackupDC" Or DevType = "Server" And Servers Then is_wanted = 1
                            If DevType = "Workstation" And Workstation Then is_wanted = 1
                            If DevType = "WINDOWS9X" And Win9598 Then is_wanted = 1
                            If is_wanted = 1 Then GetDevicecount = GetDevicecount + 1
                        End If
                        ' Raised for every entry read, wanted or not, so listeners must check
                        ' DevType for Nothing.
                        RaiseEvent DomainSearch(tmpstrb, DevType, InDomain, cdev.version, "10.10.10.10")
                        tmpstrb = Nothing
                        ' Moves to the next record by the size Len reports for SERVER_info_101.
                        ' That size has to match the native record size for the walk to stay
                        ' aligned.
                        pindex = pindex + Len(psrvinfo)
                    Next
                    ' Releases the buffer NetServerEnum allocated for this pass; the release is
                    ' skipped when the address is 0.
                    If lpSvInfo Then NetAPIBufferFree(lpSvInfo)
                End If
            Loop While entriesread < totalentries
            Return GetDevicecount
        End Get
    End Property

    ''' <summary>
    ''' Stores the three filters in the Show* fields, so that later Refresh calls reuse them, and
    ''' rebuilds CDevices for InDomain. It returns the number of devices stored, which bounds the
    ''' index the per-index properties accept.
    ''' </summary>
    Public ReadOnly Property DEVICES(ByVal InDomain As String, ByVal Servers As Boolean, ByVal Workstation As Boolean, ByVal Win9598 As Boolean) As Integer
        Get
            ShowServers = Servers
            ShowWorkstations = Workstation
            ShowWindows = Win9598
            Return GetMachineInfo(InDomain)
        End Get
    End Property

    ''' <summary>
    ''' Queries one machine at level 101 into the shared Hdevs record and returns 0. When
    ''' NetServerGetInfo fails, it returns that nonzero status and leaves Hdevs as it was. The
    ''' Z-prefixed properties call this only when their argument differs from HDEVLast.
    ''' </summary>
    Public ReadOnly Property GetServInfo(ByVal Devname As String) As Integer
        Get
            Dim tmppart As String
            Dim ourbuf(512) As Byte
            ' Recorded before the query, so HDEVLast names Devname even when the call below fails.
            HDEVLast = Devname
            Dim comments As String
            Dim psvinfo As Integer
            Dim pbuf As Integer
            Dim prefmaxlen As Integer
            Dim tmpstrb As String
            Dim psrvinfo As SERVER_info_101
            Dim MCshowServers As Boolean
            Dim MCshowWindows As Boolean
            Dim MCShowWorkstations As Boolean = True
            MCshowServers = True
            MCshowWindows = True
            prefmaxlen = -1
            ' Declared Auto, so the machine name goes out as a Unicode string on NT-based Windows.
            ' The name is passed exactly as the caller gave it.
            psvinfo = NetServerGetInfo(Devname, 101, pbuf)
            If psvinfo = 0 Then
                Dim ptr As IntPtr = New IntPtr(pbuf)
                psrvinfo = CType(Marshal.PtrToStructure(ptr, GetType(SERVER_info_101)), SERVER_info_101)
                tmpstrb = psrvinfo.Name
                tmppart = ""
                ' Clears every flag left by the previous machine before applying this one's bits.
                ' Domain stays empty here; zdomain reads the domain through whatdomain instead.
                With Hdevs
                    .afp = False
                    .backup_browser = False
                    .BackupDC = False
                    .comment = ""
                    .dailin = False
                    .Domain = ""
                    .domain_master = False
                    .domServer = False
                    .master_browser = False
                    .mfpn = False
                    .Name = ""
                    .novell = False
                    .nt = False
                    .PrimaryDC = False
                    .pot_browser = False
                    .prints = False
                    .server = False
                    .server_ndc = False
                    .sqlserver = False
                    .timesource = False
                    .wfw = False
                    .windows = False
                    .Workstation = False
                    .Name = tmpstrb
                End With
                comments = psrvinfo.Comment
                ' An empty comment is stored as "-", so ZComment never returns an empty string for
                ' a machine that was queried successfully.
                If Len(comments) = 0 Then comments = "-"
                Hdevs.comment = comments
                If psrvinfo.Type And SV_Type_Workstation Then Hdevs.Workstation = True
                tmppart = Space(80)
                If psrvinfo.Type And SV_Type_Windows Then Hdevs.windows = True
                If psrvinfo.Type And SV_Type_Server Then Hdevs.server = True
                If psrvinfo.Type And SV_Type_sqlserver Then Hdevs.sqlserver = True
                If psrvinfo.Type And SV_Type_Domain_ctrl Then Hdevs.PrimaryDC = True
                If psrvinfo.Type And SV_Type_Domain_bakctrl Then Hdevs.BackupDC = True
                If psrvinfo.Type And SV_Type_timesource Then Hdevs.timesource = True
                If psrvinfo.Type And SV_Type_novell Then Hdevs.novell = True
                If psrvinfo.Type And SV_Type_afp Then Hdevs.afp = True
                If psrvinfo.Type And SV_Type_domain_Server Then Hdevs.domServer = True
                If psrvinfo.Type And SV_Type_print Then Hdevs.prints = True
                If psrvinfo.Type And SV_Type_dailin Then Hdevs.dailin = True
                If psrvinfo.Type And SV_Type_mfpn Then Hdevs.mfpn = True
                If psrvinfo.Type And SV_Type_nt Then Hdevs.nt = True
                If psrvinfo.Type And SV_Type_wfw Then Hdevs.wfw = True
                If psrvinfo.Type And SV_Type_server_ndc Then Hdevs.server_ndc = True
                If psrvinfo.Type And SV_Type_pot_browser Then Hdevs.pot_browser = True
                If psrvinfo.Type And SV_Type_backup_browser Then Hdevs.backup_browser = True
                If psrvinfo.Type And SV_Type_master_browser Then Hdevs.master_browser = True
                If psrvinfo.Type And SV_Type_domain_master Then Hdevs.domain_master = True
                If MCShowWorkstations Then If Hdevs.Workstation And Not Hdevs.windows And Not Hdevs.PrimaryDC And Not Hdevs.BackupDC Then Hdevs.Workstation = True
                If MCshowServers Then If Hdevs.server And Not Hdevs.windows Then Hdevs.server = True
                ' Same normalisation as in the enumeration methods, so Ztype and the Z flag
                ' properties agree with how GetMachineInfo classifies machines.
                If Hdevs.PrimaryDC Then
                    Hdevs.server_ndc = False
                    Hdevs.Workstation = False
                End If
                If Hdevs.BackupDC Then
                    Hdevs.server_ndc = False
                    Hdevs.Workstation = False
                End If
                If Hdevs.windows Then
                    Hdevs.server = False
                    Hdevs.Workstation = False
                    Hdevs.server_ndc = False
                End If
                If Not Hdevs.PrimaryDC And Not Hdevs.BackupDC And Hdevs.nt Then Hdevs.server = False
                If Hdevs.server_ndc Then Hdevs.Workstation = False
                If Hdevs.Workstation And Not Hdevs.PrimaryDC And Not Hdevs.BackupDC And Not Hdevs.server_ndc Then Hdevs.Workstation = True
                ' Same " major.minor" format as the enumeration paths, including the leading space
                ' from Str.
                Hdevs.version = Str(psrvinfo.Version_Major) & "." & Trim(Str(psrvinfo.Version_Minor))
                ' psrvinfo already holds managed copies of the strings, so the native buffer can
                ' be released before returning.
                NetAPIBufferFree(pbuf)
                Return 0
            Else
                Return psvinfo
            End If
        End Get
    End Property

    ''' <summary>
    ''' Queries again only when zdev differs from the last queried name, compared
    ''' case-insensitively, so "srv1" after "SRV1" reuses Hdevs. The query status is dropped, and
    ''' after a failed query this returns the Hdevs contents left from before.
    ''' </summary>
    Public ReadOnly Property ZIswrk(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.Workstation
        End Get
    End Property

    ''' <summary>
    ''' Returns the name from the server record, which may differ in case or form from zdev.
    ''' </summary>
    Public ReadOnly Property zname(ByVal zdev As String) As String
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.Name
        End Get
    End Property

    Public ReadOnly Property ZIsWin(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.windows
        End Get
    End Property

    Public ReadOnly Property ZIsSrv(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.server
        End Get
    End Property

    Public ReadOnly Property ZIsSqlSrv(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.sqlserver
        End Get
    End Property

    Public ReadOnly Property ZIsPrimaryDC(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.PrimaryDC
        End Get
    End Property

    Public ReadOnly Property ZIsBackupDC(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.BackupDC
        End Get
    End Property

    Public ReadOnly Property ZIsTimeSource(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.timesource
        End Get
    End Property

    Public ReadOnly Property ZIsNovell(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.novell
        End Get
    End Property

    Public ReadOnly Property ZIsAFP(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.afp
        End Get
    End Property

    Public ReadOnly Property ZIsDomServer(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.domServer
        End Get
    End Property

    Public ReadOnly Property ZIsPrint(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.prints
        End Get
    End Property

    Public ReadOnly Property ZIsDial(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.dailin
        End Get
    End Property

    Public ReadOnly Property ZIsMfpn(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.mfpn
        End Get
    End Property

    Public ReadOnly Property ZIsNT(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.nt
        End Get
    End Property

    Public ReadOnly Property ZIsWFW(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.wfw
        End Get
    End Property

    Public ReadOnly Property ZIsServerNdc(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.server_ndc
        End Get
    End Property

    Public ReadOnly Property ZIsPotBrowser(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.pot_browser
        End Get
    End Property

    Public ReadOnly Property ZIsBackupBrowser(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.backup_browser
        End Get
    End Property

    Public ReadOnly Property ZIsmasterBrowser(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.master_browser
        End Get
    End Property

    Public ReadOnly Property ZIsDomainmasterBrowser(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.domain_master
        End Get
    End Property

    ''' <summary>
    ''' The cached query only refreshes Hdevs. The value returned comes from a separate
    ''' NetWkstaGetInfo call that whatdomain makes on every access, without caching.
    ''' </summary>
    Public ReadOnly Property zdomain(ByVal zdev As String) As String
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return whatdomain(zdev)
        End Get
    End Property

    Public ReadOnly Property ZComment(ByVal zdev As String) As String
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.comment
        End Get
    End Property

    Public ReadOnly Property ZIsDomainServer(ByVal zdev As String) As Boolean
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
            End If
            Return Hdevs.domServer
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other cached lookups, this one writes a positive status to the log, using the
    ''' text ErrorTextMod.ErrText gives for it, before Hdevs.version is returned.
    ''' </summary>
    Public ReadOnly Property zversion(ByVal zdev As String) As String
        Get
            If UCase(zdev) <> UCase(HDEVLast) Then
                Dim hoko As Integer = GetServInfo(zdev)
                If hoko > 0 Then GLobals.ZAddtolog("Error " & ErrorTextMod.ErrText(hoko) & " while accessing " & zdev)
            End If
            Return Hdevs.version
        End Get
    End Property

    ''' <summary>
    ''' hoko stays 0 when the cache is reused, so the error suffix appears only when a fresh query
    ''' failed. PrimaryDC and BackupDC both map to "DC", and the plain server flag is not checked. A
    ''' machine whose only bit is SV_Type_Server (&amp;H2) therefore reaches the Else branch and
    ''' reports "Unknown".
    ''' </summary>
    Public ReadOnly Property Ztype(ByVal zdev As String) As String
        Get
            Dim hoko As Integer
            If UCase(zdev) <> UCase(HDEVLast) Then hoko = GetServInfo(zdev)
            If Hdevs.Workstation Then
                Return "Workstation"
            ElseIf Hdevs.PrimaryDC Then
                Return "DC"
            ElseIf Hdevs.BackupDC Then
                Return "DC"
            ElseIf Hdevs.windows Then
                Return "WINDOWS9X"
            ElseIf Hdevs.server_ndc Then
                Return "Server"
            ElseIf Hdevs.novell Then
                Return "NOVELL"
            Else
                If hoko <> 0 Then
                    Return "Unknown:Error " & hoko.ToString()
                Else
                    Return "Unknown"
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same priority as BrowseRole (backup, domain master, master, potential), applied to Hdevs
    ''' after the cached query. Returns Nothing when no browser bit is set.
    ''' </summary>
    Public ReadOnly Property ZBrowseRole(ByVal zdev As String) As String
        Get
            Dim hoko As Integer
            If UCase(zdev) <> UCase(HDEVLast) Then hoko = GetServInfo(zdev)
            Dim role As String
            If Hdevs.backup_browser Then
                role = "Backup"
            ElseIf Hdevs.domain_master Then
                role = "Domain Master"
            ElseIf Hdevs.master_browser Then
                role = "Master"
            ElseIf Hdevs.pot_browser Then
                role = "Potential"
            End If
            Return role
        End Get
    End Property

    Private Const RESOURCETYPE_PRINT = &H2
    ''' <summary>
    ''' One decoded machine: Name and Domain, one Boolean per SV_Type bit after normalisation, the
    ''' comment and the " major.minor" version text. It serves as the element type of CDevices, the
    ''' Hdevs cache and the records inside DevicesNew.
    ''' </summary>
    Private Structure Machines
        Dim Name As String
        Dim Workstation As Boolean
        Dim windows As Boolean
        Dim server As Boolean
        Dim sqlserver As Boolean
        Dim PrimaryDC As Boolean
        Dim BackupDC As Boolean
        Dim timesource As Boolean
        Dim novell As Boolean
        Dim afp As Boolean
        Dim domServer As Boolean
        Dim prints As Boolean
        Dim dailin As Boolean
        Dim mfpn As Boolean
        Dim nt As Boolean
        Dim wfw As Boolean
        Dim server_ndc As Boolean
        Dim pot_browser As Boolean
        Dim backup_browser As Boolean
        Dim master_browser As Boolean
        Dim domain_master As Boolean
        Dim Domain As String
        Dim comment As String
        Dim version As String
    End Structure
    Private Declare Function NetAPIBufferAllocate Lib "netapi32.dll" Alias "NetApiBufferAllocate" (ByVal ByteCount As Integer, ByRef Ptr As Integer) As Integer
    ''' <summary>
    ''' Two aliases for NetApiBufferFree. The Integer form frees buffers whose address is held in an
    ''' Integer, and the IntPtr form frees the buffers NetGetDCName returns.
    ''' </summary>
    Private Declare Function NetAPIBufferFree Lib "netapi32.dll" Alias "NetApiBufferFree" (ByVal Ptr As Integer) As Integer
    Private Declare Function NetAPIBufferFreeP Lib "netapi32.dll" Alias "NetApiBufferFree" (ByVal Ptr As IntPtr) As Integer
    'Can be used in Win NT/2000/XP
    Private Declare Function NetBios Lib "netapi32.dll" Alias "Netbios" (ByRef PNCB As ncbr) As Integer
    Private Declare Function NetServerEnuma Lib "netapi32" (ByVal lpzname As Integer, ByVal level As Integer, ByRef lpBuffer As Integer, ByVal prefmaxlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByVal servertype As Integer, ByVal SDomain As String, ByRef resume_handle As Integer) As Integer
    ''' <summary>
    ''' Declared Unicode, so DomainName is sent as a wide string. Servername is an address, and 0
    ''' means the local computer. PrefMaxLen -1 lets the API size the buffer, and ResumeHandle
    ''' carries the position between calls.
    ''' </summary>
    Public Declare Unicode Function NetServerEnum Lib "Netapi32.dll" (ByVal Servername As Integer, ByVal level As Integer, ByRef buffer As Integer, ByVal PrefMaxLen As Integer, ByRef EntriesRead As Integer, ByRef TotalEntries As Integer, ByVal ServerType As Integer, ByVal DomainName As String, ByRef ResumeHandle As Integer) As Integer
    ''' <summary>
    ''' Name last passed to GetServInfo. The Z-prefixed properties compare it case-insensitively to
    ''' decide whether Hdevs must be refreshed.
    ''' </summary>
    Private HDEVLast As String
    ''' <summary>
    ''' Single machine record shared by GetServInfo and GetMachineInfo and read by the Z-prefixed
    ''' properties. GetMachineInfo also uses it as scratch for each enumerated entry without
    ''' changing HDEVLast, so after an enumeration it holds the last entry processed.
    ''' </summary>
    Dim Hdevs As Machines
    Private Declare Function NetGetAnyDCName Lib "netapi32.dll" (ByVal Servername As String, ByVal domainname As String, ByRef bufptr As IntPtr) As Integer
    ''' <summary>
    ''' Declared Auto to match Marshal.PtrToStringAuto, which GetDC and GetUinfo use to read the
    ''' returned controller name.
    ''' </summary>
    Private Declare Auto Function NetGetDCName Lib "netapi32.dll" (ByVal Servername As String, ByVal domainname As String, ByRef bufptr As IntPtr) As Integer
    Private Declare Auto Function NetServerGetInfo Lib "netapi32" (ByVal sname As String, ByVal level As Integer, ByRef lpBuffer As Integer) As Integer
    Private Declare Function lstrlen Lib "kernel32" Alias "lstrlenA" (ByVal lpString As Integer) As Integer
    Private Declare Function lstrcpy Lib "kernel32" Alias "lstrcpyA" (ByRef lpString1 As Integer, ByVal lpString2 As Integer) As Integer
    Private Declare Function lstrcpyn Lib "kernel32" Alias "lstrcpynA" (ByVal lpString1 As String, ByVal lpString2 As Integer, ByVal iMaxLength As Integer) As Integer
    Private Declare Function WNetEnumResource Lib "mpr.dll" Alias "WNetEnumResourceA" (ByVal hEnum As Integer, ByRef lpcCount As Integer, ByRef lpBuffer As Integer, ByRef lpBufferSize As Integer) As Integer
    Private Declare Function WNetCloseEnum Lib "mpr.dll" (ByVal hEnum As Integer) As Integer
    Private Declare Function WNetOpenEnum Lib "mpr.dll" Alias "WNetOpenEnumA" (ByVal dwScope As Integer, ByVal dwType As Integer, ByVal dwUsage As Integer, ByRef lpNetResource As Integer, ByRef lphEnum As Integer) As Integer
    Private Declare Function NetWkstaUserGetInfo Lib "netapi32.dll" (ByVal Reserved As Integer, ByVal level As Integer, ByRef lpBuffer As Integer) As Integer
    Private Declare Function NetWkstaUserEnum Lib "netapi32.dll" (ByVal sname As Integer, ByVal level As Integer, ByRef lpBuffer As Integer, ByRef prefmaxlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByRef resume_handle As Integer) As Integer
    ''' <summary>
    ''' Takes the server name as a wide string and returns a buffer address, which whatdomain reads
    ''' as WKSTA_INFO_100.
    ''' </summary>
    Private Declare Function NetWkstaGetInfo Lib "netapi32.dll" (<MarshalAs(UnmanagedType.LPWStr)> ByVal LPServer As String, ByVal level As Integer, ByRef lpBuffer As Integer) As Integer
    ''' <summary>
    ''' Devices kept by GetMachineInfo, indexed from 0 in enumeration order and erased at the start
    ''' of each GetMachineInfo run.
    ''' </summary>
    Private CDevices() As Machines
    ''' <summary>
    ''' Native layout of level-1 user information. Each field is a pointer to a wide string, stored
    ''' as Integer and read through Marshal.PtrToStringUni in GetUinfo.
    ''' </summary>
    Private Structure WKSTA_USER_INFO_1
        Dim wkui1_pUserName As Integer
        Dim wkui1_logon_domain As Integer
        Dim wkui1_oth_domains As Integer
        Dim wkui1_logon_server As Integer
    End Structure

    ''' <summary>
    ''' Level-100 workstation information. whatdomain reads langroup, a pointer to the wide domain
    ''' or workgroup name.
    ''' </summary>
    Private Structure WKSTA_INFO_100
        Dim platformid As Integer
        Dim computername As Integer
        Dim langroup As Integer
        Dim ver_maj As Integer
        Dim ver_min As Integer
    End Structure

    Private Structure WKSTA_INFO_102
        Dim wki102_platform_id As Integer
        Dim wki102_computername As Integer
        Dim wki102_langroup As Integer
        Dim wki102_ver_major As Integer
        Dim wki102_ver_minor As Integer
        Dim wki102_lanroot As Integer
        Dim wki102_logged_on_users As Integer
    End Structure
    Private Structure WkstaInfo102
        Dim platformid As Integer
        Dim computername As String
        Dim langroup As String
        Dim VerMajor As Integer
        Dim VerMinor As Integer
        Dim LanRoot As String
        Dim LoggedOnUsers As Integer
    End Structure
    Private Structure SERVER2_INFO_101
        Dim sv101_platform_id As Integer
        Dim sv101_name As Integer
        Dim sv101_version_major As Integer
        Dim sv101_version_minor As Integer
        Dim sv101_type As Integer
        Dim sv101_comment As Integer
    End Structure
    ''' <summary>
    ''' Managed view of level-101 server information. Name and Comment are marshalled from LPWStr
    ''' pointers to strings, and Type is the SV_Type bit mask that all three decoding paths test.
    ''' </summary>
    Private Structure SERVER_info_101
        Dim Platform_ID As Integer
        <MarshalAs(UnmanagedType.LPWStr)> Public Name As String
        Dim Version_Major As Integer
        Dim Version_Minor As Integer
        Dim Type As Integer
        <MarshalAs(UnmanagedType.LPWStr)> Public Comment As String
    End Structure
    ''' <summary>
    ''' Controller name from the most recent lookup. GetDC and GetUinfo write it, DevicesNew and
    ''' GetMachineInfo reset it to "" at their start, and DomainController returns it.
    ''' </summary>
    Dim DomCT As String
    Private Structure HOSTENT
        Dim tname As Integer
        Dim tAliases As Integer
        Dim tAddrType As Short
        Dim tLength As Short
        Dim tAddrList As Integer
    End Structure
    Private Structure wsadata_type
        Dim wVersion As Short
        Dim wHighVersion As Short
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=257), VBFixedString(257)> Public szDescription As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=129), VBFixedString(129)> Public szSystemStatus As String
        Dim iMaxSockets As Short
        Dim iMaxUdpDg As Short
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=200), VBFixedString(200)> Public lpVendorInfo As String
    End Structure
    ''' <summary>
    ''' Masks tested against SERVER_info_101.Type. A record can carry several at once; for example,
    ''' &amp;H1003 combines the Workstation, Server and NT bits.
    ''' </summary>
    Private Const SV_Type_Workstation = &H1
    Private Const SV_Type_domain_enum = &H80000000  ' get domains
    Private Const SV_Type_Windows = &H400000 '             Windows
    Private Const SV_Type_all = &HFFFFFFFF
    Private Const SV_Type_Server = &H2     '             Lanmanager server
    Private Const SV_Type_sqlserver = &H4     '             Any server running with SQL
    Private Const SV_Type_Domain_ctrl = &H8     '             Primary domain controller
    Private Const SV_Type_Domain_bakctrl = &H10    '             Backup domain controller
    Private Const SV_Type_timesource = &H20    '             Server running the timesource Service
    Private Const SV_Type_novell = &H80    '             Novell server
    Private Const SV_Type_afp = &H40    '             Apple File Protocol servers
    Private Const SV_Type_domain_Server = &H100
    Private Const SV_Type_print = &H200    '             Any Server sharing a print queue
    Private Const SV_Type_dailin = &H400    '             Any Server running on RAS Server
    Private Const SV_Type_mfpn = &H4000    '             Microsoft File and Print for NetWare
    Private Const SV_Type_nt = &H1000    '             Windows NT Workstation or Server
    Private Const SV_Type_wfw = &H2000    '             Windows for Workgroups
    Private Const SV_Type_server_ndc = &H8000    '             Windows2000 or above
    Private Const SV_Type_pot_browser = &H10000    '             Potential Browser
    Private Const SV_Type_backup_browser = &H20000    '             Backup Browse Server
    Private Const SV_Type_master_browser = &H40000    '             Master Browse Server
    Private Const SV_Type_domain_master = &H80000    '             Domain Master Browser

    ''' <summary>
    ''' Holds the RtlMoveMemory declaration. CopyMemoryStrToPtr calls it through the class name,
    ''' passing the managed string as the source.
    ''' </summary>
    Private Class WINAPI
        Public Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByVal pDst As IntPtr, ByVal pSrc As String, ByVal ByteLen As Long)
    End Class
    ''' <summary>
    ''' VBFixedArray only records the size, so Initialize must be called to allocate name_ (16
    ''' bytes, indexes 0 to 15) before the structure is filled or passed on.
    ''' </summary>
    Private Structure NAME_BUFFER
        <VBFixedArray(15)> Public name_() As Byte
        Public Sub Initialize()
            ReDim name_(15)
        End Sub
        Dim name_num As Byte
        Dim name_flags As Byte
    End Structure

    Private Structure ADAPTER_STATUS
        ''' <summary>
        ''' Six bytes once Initialize has run; until then the array is Nothing.
        ''' </summary>
        <VBFixedArray(5)> Public adapter_address() As Byte
        Dim rev_major As Byte
        Dim reserved0 As Byte
        Dim adapter_type As Byte
        Dim rev_minor As Byte
        Dim duration As Short
        Dim frmr_recv As Short
        Dim frmr_xmit As Short
        Dim iframe_recv_err As Short
        Dim xmit_aborts As Short
        Dim xmit_success As Integer
        Dim recv_success As Integer
        Dim iframe_xmit_err As Short
        Dim recv_buff_unavail As Short
        Dim t1_timeouts As Short
        Dim ti_timeouts As Short
        Dim Reserved1 As Integer
        Dim free_ncbs As Short
        Dim max_cfg_ncbs As Short
        Dim max_ncbs As Short
        Dim xmit_buf_unavail As Short
        Dim max_dgram_size As Short
        Dim pending_sess As Short
        Dim max_cfg_sess As Short
        Dim max_sess As Short
        Dim max_sess_pkt_size As Short
        Dim name_count As Short
        Public Sub Initialize()
            ReDim adapter_address(5)
        End Sub
    End Structure

    ''' <summary>
    ''' Initialize cascades into ADAPTER_STATUS and sizes NAME_BUFFER to 18 entries, indexes 0 to
    ''' 17. Each NAME_BUFFER entry still needs its own Initialize.
    ''' </summary>
    Private Structure NET_STATUS
        Dim ADAPTER_STATUS As ADAPTER_STATUS
        <VBFixedArray(17)> Public NAME_BUFFER() As NAME_BUFFER
        Public Sub Initialize()
            ADAPTER_STATUS.Initialize()
            ReDim NAME_BUFFER(17)
        End Sub
    End Structure
    'Can be used in Win NT/2000/XP
    Private Structure ncbr
        Dim ncb_command As Byte    '      command code 
        Dim ncb_retcode As Byte    '      return code
        Dim ncb_lsn As Byte        '      local session number 
        Dim ncb_num As Byte        '      number of our network name
        Dim ncb_buffer As Integer '  address of message buffer
        Dim ncb_length As Short '  size of message buffer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16), VBFixedString(16)> Public ncb_callname As String        '   blank-padded name of remote
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16), VBFixedString(16)> Public ncb_name As String        ' blank-padded name of local 
        Dim ncb_rto As Byte        '     recv timeout multiplied by 0.5s
        Dim ncb_sto As Byte        '      send timeout multiplied by 0.5s
        Dim ncb_post As Integer '  POST routine address
        Dim ncb_lana_num As Byte    '  lana (adapter) number 
        Dim ncb_cmd_cplt As Byte    '  command complete flag
        <VBFixedArray(9)> Public ncb_reserve() As Byte   '      reserved, used by BIOS 
        Dim ncb_event As Integer ' event to be signaled on completion
        ''' <summary>
        ''' ReDim ncb_reserve(9) gives ten elements, indexes 0 to 9.
        ''' </summary>
        Public Sub Initialize()
            ReDim ncb_reserve(9)
        End Sub
    End Structure

    Private Structure LANA_ENUM
        Dim Length As Byte
        <VBFixedArray(253)> Public lana() As Byte
        Public Sub Initialize()
            ' Gives 254 elements, indexes 0 to 253.
            ReDim lana(253)
        End Sub

    End Structure
    ''' <summary>
    ''' Returns 1 when the machine has the primary or backup domain controller bit and 0 when it has
    ''' neither. After a failed NetServerGetInfo it returns that call's status instead. A leading "\\"
    ''' is stripped, so "\\SRV1" is queried as "SRV1".
    ''' </summary>
    Public Function WhatDevtype(ByVal Servername As String) As Long
        Dim ourbuf(512) As Byte
        Dim r As Integer
        Dim psrvinfo As SERVER_info_101
        Dim retval As Integer
        Dim pbuf As Integer
        Dim sname As String
        Dim dclocalname As String
        Dim psvinfo As Integer
        If Microsoft.VisualBasic.Left(Servername, 2) = "\\" Then
            dclocalname = Mid(Servername, 3, Len(Servername))
        Else
            dclocalname = Servername
        End If
        ' Queries the stripped name at level 101. 0 and 1 are classifications, and any other value
        ' is the status of the failed call.
        psvinfo = NetServerGetInfo(dclocalname, 101, pbuf)
        If psvinfo <> 0 Then
            WhatDevtype = psvinfo
        Else
            Dim ptr As IntPtr = New IntPtr(pbuf)
            psrvinfo = CType(Marshal.PtrToStructure(ptr, GetType(SERVER_info_101)), SERVER_info_101)
            Dim dvtype As Integer
            dvtype = psrvinfo.Type
            ' Primary and backup controllers both yield 1; the mask test converts a nonzero And
            ' result to True.
            If dvtype And SV_Type_Domain_ctrl Then
                WhatDevtype = 1
            ElseIf dvtype And SV_Type_Domain_bakctrl Then
                WhatDevtype = 1
            Else
                WhatDevtype = 0
            End If
            If pbuf Then NetAPIBufferFree(pbuf)
        End If
        Return WhatDevtype
    End Function

    Dim CDevicecount As Integer
    Dim CDomController As Integer
    ''' <summary>
    ''' Always returns the same fixed text; the argument is not used.
    ''' </summary>
    Private Function GetLol(ByRef sdevice As String) As String
        On Error Resume Next

        GetLol = "not available"
    End Function
    ''' <summary>
    ''' Returns the same fixed text for every device name.
    ''' </summary>
    Private Function GetIPAddress(ByRef Devname As String) As String
        GetIPAddress = "not available"
    End Function
    ''' <summary>
    ''' Rebuilds CDevices for SDomain and returns how many entries it stored. Each entry is decoded
    ''' into Hdevs and passed through a raw-bit filter and a label filter, both driven by the Show*
    ''' fields. It is appended to CDevices when either filter accepts it.
    ''' </summary>
    Private Function GetMachineInfo(ByRef SDomain As String) As Integer
        Dim ourbuf(512) As Byte
        Dim comments As String
        Dim MCDevicecount As Integer
        Dim hdev() As Machines
        Dim tmpstr As String
        Dim tmptag As String
        Dim r As Integer
        Dim pbuf As Integer
        Dim lpbuf As Integer
        Dim retval As Integer
        Dim Domainname As String
        Dim sname As String
        Dim dupe As Boolean
        Dim does_exist As Boolean
        Dim nametype As String
        Dim scopeaddress As String
        Dim resume_handle As Integer
        Dim tmpservtype As Integer
        Dim prefmaxlen As Integer
        Dim psrvinfo As SERVER_info_101
        Dim buffer As Integer
        Dim entriesread As Integer
        Dim totalentries As Integer
        ' 2 is the SV_Type_Server mask, so only machines announcing the server bit are returned;
        ' DevicesNew passes -1 instead.
        Dim servertype As Integer = 2
        Dim pNetResource As Integer
        Dim getnetresource As Integer
        Dim Readed As Integer
        Dim Selected As Boolean
        Dim bufsize As Integer
        Dim totrows As Integer
        Dim seq_start As Boolean
        Dim tagpos As Integer
        Dim pindex As Integer
        Dim servinfo As Integer
        Dim pbuf2 As Integer
        Dim lpSvInfo As Integer
        Dim hoko As Integer
        Dim CurrDom As String
        Dim lidium As Integer
        Dim is_ok As Boolean
        Dim sdevicename As String
        Dim sdevicen As String = ""
        Dim pServerName As String
        Dim psvinfo As Integer
        Dim pServerGetInfo As Integer
        Dim tmpcplen As Integer
        Dim mstatus As NET_STATUS
        Dim post_r As Integer
        Dim phostent As Integer
        Dim inaddr As Integer
        Dim wsadata As wsadata_type
        Dim wsret As Integer
        Dim wsapistr As String
        Dim IPaddrstr As String
        Dim tmppart As String = ""
        Dim partlen As Integer
        Dim is_wanted As Boolean
        Dim lol As String
        Dim tagtmp1 As String
        Dim MPDC As Integer = 0
        Dim DevType As String
        Dim GetDevicecount As Integer = 0
        ' Snapshot of the filters set by DEVICES, which Refresh also reuses.
        Dim MCShowWorkstations As Boolean = ShowWorkstations
        Dim MCshowServers As Boolean = ShowServers
        Dim MCshowWindows As Boolean = ShowWindows
        Dim accessingabnormaldevtout As Boolean
        Dim whattype As Long
        DomCT = ""
        ' Erase runs under Resume Next so that an already empty array cannot stop the rebuild;
        ' GoTo 0 then restores normal exception flow.
        On Error Resume Next
        Erase CDevices
        On Error GoTo 0

        sdevicename = SDomain
        Domainname = sdevicename
        ' The controller lookup only updates DomCT, which DomainController then returns. The
        ' enumeration below always asks the local computer by passing 0 as the server.
        If LocalBrowsing = False Then
            sdevicen = GetDC(sdevicename)
            If Len(sdevicen) > 0 Then
                DomCT = sdevicen
            Else
                psvinfo = 0
            End If
        Else
            psvinfo = 0
        End If
        tmpservtype = 0
        ' An empty SDomain falls back to the logon domain GetUinfo read. Domainname, assigned
        ' above, keeps the empty value, so the stored records get an empty Domain.
        If Len(sdevicename) = 0 Then sdevicename = Me.pLogonDomain
        does_exist = False
        Do
            prefmaxlen = -1
            ' tmpservtype starts at 0 and serves as the resume handle between passes.
            r = NetServerEnum(0, 101, lpSvInfo, prefmaxlen, entriesread, totalentries, servertype, sdevicename, tmpservtype)
            System.Windows.Forms.Application.DoEvents()
            lidium = lpSvInfo
            Dim hg As Integer
            hg = 0
            ' Parenthesised, so both NO_ERROR and ERROR_MORE_DATA are processed only when at least
            ' one entry was read.
            If ((r = NO_ERROR) Or (r = ERROR_MORE_DATA)) And (entriesread > 0) Then
                pindex = lpSvInfo
                For hg = 0 To (entriesread - 1)
                    Dim ptr As IntPtr = New IntPtr(pindex)
                    psrvinfo = CType(Marshal.PtrToStructure(ptr, GetType(SERVER_info_101)), SERVER_info_101)
                    hoko = 0
                    Dim tmpstrb As String
                    tmpstrb = psrvinfo.Name
                    ourbuf = Nothing
                    comments = ""
                    ' Writes into the shared Hdevs cache rather than a local record, after
                    ' clearing the previous machine's flags.
                    With Hdevs
                        .afp = False
                        .backup_browser = False
                        .BackupDC = False
                        .comment = ""
                        .dailin = False
                        .Domain = ""
                        .domain_master = False
                        .domServer = False
                        .master_browser = False
                        .mfpn = False
                        .Name = ""
                        .novell = False
                        .nt = False
                        .PrimaryDC = False
                        .pot_browser = False
                        .prints = False
                        .server = False
                        .server_ndc = False
                        .sqlserver = False
                        .timesource = False
                        .wfw = False
                        .windows = False
                        .Workstation = False
                        .Name = tmpstrb
                        .Domain = Domainname
                    End With
                    comments = psrvinfo.Comment
                    Dim accesstoavoid As Boolean = False
                    ' Empty comments become "-", so the comment property returns "-" rather than
                    ' an empty string.
                    If Len(comments) = 0 Then comments = "-"
                    Hdevs.comment = comments
                    If psrvinfo.Type And SV_Type_Workstation Then Hdevs.Workstation = True
                    tmpcplen = 80
                    tmppart = Space(80)
                    If psrvinfo.Type And SV_Type_Windows Then Hdevs.windows = True
                    If psrvinfo.Type And SV_Type_Server Then Hdevs.server = True
                    If psrvinfo.Type And SV_Type_sqlserver Then Hdevs.sqlserver = True
                    If psrvinfo.Type And SV_Type_Domain_ctrl Then Hdevs.PrimaryDC = True
                    If psrvinfo.Type And SV_Type_Domain_bakctrl Then Hdevs.BackupDC = True
                    If psrvinfo.Type And SV_Type_timesource Then Hdevs.timesource = True
                    If psrvinfo.Type And SV_Type_novell Then Hdevs.novell = True
                    If psrvinfo.Type And SV_Type_afp Then Hdevs.afp = True
                    If psrvinfo.Type And SV_Type_domain_Server Then Hdevs.domServer = True
                    If psrvinfo.Type And SV_Type_print Then Hdevs.prints = True
                    If psrvinfo.Type And SV_Type_dailin Then Hdevs.dailin = True
                    If psrvinfo.Type And SV_Type_mfpn Then Hdevs.mfpn = True
                    If psrvinfo.Type And SV_Type_nt Then Hdevs.nt = True
                    If psrvinfo.Type And SV_Type_wfw Then Hdevs.wfw = True
                    If psrvinfo.Type And SV_Type_server_ndc Then Hdevs.server_ndc = True
                    If psrvinfo.Type And SV_Type_pot_browser Then Hdevs.pot_browser = True
                    If psrvinfo.Type And SV_Type_backup_browser Then Hdevs.backup_browser = True
                    If psrvinfo.Type And SV_Type_master_browser Then Hdevs.master_browser = True
                    If psrvinfo.Type And SV_Type_domain_master Then Hdevs.domain_master = True
                    accesstoavoid = False
                    ' First filter, applied to the raw bits before normalisation. For example,
                    ' Type &H1003 with only ShowServers on is accepted here through its raw server
                    ' bit. Normalisation then clears server because of the NT bit, so the stored
                    ' record reads as a workstation.
                    If MCShowWorkstations Then If Hdevs.Workstation = True And Hdevs.windows = False And Hdevs.PrimaryDC = False And Hdevs.BackupDC = False Then accesstoavoid = True
                    If MCshowServers Then If Hdevs.server = True And Hdevs.windows = False Then accesstoavoid = True
                    If MCshowWindows And Hdevs.windows = True Then accesstoavoid = True

                    ' Normalisation rules identical to GetServInfo. A controller bit clears
                    ' Workstation and server_ndc, the Windows bit clears server, Workstation and
                    ' server_ndc, NT without a controller bit clears server, and server_ndc clears
                    ' Workstation.
                    If Hdevs.PrimaryDC Then
                        Hdevs.server_ndc = False
                        Hdevs.Workstation = False
                    End If
                    If Hdevs.BackupDC Then
                        Hdevs.server_ndc = False
                        Hdevs.Workstation = False
                    End If
                    If Hdevs.windows Then
                        Hdevs.server = False
                        Hdevs.Workstation = False
                        Hdevs.server_ndc = False
                    End If
                    If ((Not Hdevs.PrimaryDC) And (Not Hdevs.BackupDC) And (Hdevs.nt)) Then Hdevs.server = False
                    If Hdevs.server_ndc Then
                        Hdevs.Workstation = False
                    End If
                    ' Label chosen by the priority Workstation, PrimaryDC, BackupDC, windows,
                    ' server. When none applies, DevType is not assigned in this pass.
                    If Hdevs.Workstation = True Then
                        DevType = "Workstation"
                    Else
                        If Hdevs.PrimaryDC Then
                            DevType = "PrimaryDC"
                        Else
                            If Hdevs.BackupDC Then
                                DevType = "BackupDC"
                            Else
                                If Hdevs.windows Then
                                    DevType = "WINDOWS9X"
                                Else
                                    If Hdevs.server = True Then
                                        DevType = "Server"
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Second filter, applied to the label. accesstoavoid is only ever set to True,
                    ' so a device is stored when either filter accepts it.
                    If MCshowServers Then
                        If DevType = "PrimaryDC" Or DevType = "BackupDC" Or (DevType = "Server") Then
                            accesstoavoid = True
                        End If
                    End If

                    If MCShowWorkstations Then
                        If (DevType = "Workstation") Then
                            accesstoavoid = True
                        End If
                    End If

                    If MCshowWindows And (DevType = "WINDOWS9X") Then
                        accesstoavoid = True
                    End If

                    ' Grows CDevices by one slot, keeping earlier entries, and fills the new one.
                    ' For example, Type &H9003 (workstation, server, NT, server_ndc) with
                    ' ShowServers on is accepted by its raw server bit. Normalisation clears
                    ' server and Workstation, and the server_ndc test below sets server again, so
                    ' the record reads as a server.
                    If accesstoavoid Then
                        ReDim Preserve CDevices(0 To GetDevicecount)
                        CDevices(GetDevicecount).Name = tmpstrb
                        If Hdevs.server Then CDevices(GetDevicecount).server = True
                        If Hdevs.PrimaryDC Then CDevices(GetDevicecount).PrimaryDC = True
                        If Hdevs.BackupDC Then CDevices(GetDevicecount).BackupDC = True
                        ' Workstation is kept only for machines that are neither controllers nor
                        ' server_ndc.
                        If Hdevs.Workstation And (Hdevs.PrimaryDC = False) And (Hdevs.BackupDC = False) And (Hdevs.server_ndc = False) Then CDevices(GetDevicecount).Workstation = True
                        If Hdevs.server_ndc Then CDevices(GetDevicecount).server = True
                        CDevices(GetDevicecount).windows = Hdevs.windows
                        CDevices(GetDevicecount).Domain = Hdevs.Domain
                        CDevices(GetDevicecount).version = Str(psrvinfo.Version_Major) & "." & Trim(Str(psrvinfo.Version_Minor))
                        CDevices(GetDevicecount).backup_browser = Hdevs.backup_browser
                        CDevices(GetDevicecount).domain_master = Hdevs.domain_master
                        CDevices(GetDevicecount).master_browser = Hdevs.master_browser
                        CDevices(GetDevicecount).pot_browser = Hdevs.pot_browser
                        CDevices(GetDevicecount).sqlserver = Hdevs.sqlserver
                        CDevices(GetDevicecount).server_ndc = Hdevs.server_ndc
                        CDevices(GetDevicecount).afp = Hdevs.afp
                        CDevices(GetDevicecount).prints = Hdevs.prints
                        CDevices(GetDevicecount).timesource = Hdevs.timesource
                        CDevices(GetDevicecount).domServer = Hdevs.domServer
                        CDevices(GetDevicecount).dailin = Hdevs.dailin
                        CDevices(GetDevicecount).windows = Hdevs.windows
                        CDevices(GetDevicecount).wfw = Hdevs.wfw
                        CDevices(GetDevicecount).nt = Hdevs.nt
                        CDevices(GetDevicecount).mfpn = Hdevs.mfpn
                        CDevices(GetDevicecount).novell = Hdevs.novell
                        CDevices(GetDevicecount).comment = Hdevs.comment
                        GetDevicecount = GetDevicecount + 1
                    End If
                    tmpstrb = Nothing
                    pindex = pindex + Len(psrvinfo)
                Next
                ' Frees this pass's buffer; a resumed pass gets a new one from NetServerEnum.
                NetAPIBufferFree(lpSvInfo)
            End If
        Loop While (r = ERROR_MORE_DATA) And (entriesread < totalentries)
        ' Equals the number of CDevices entries, so valid indexes run from 0 to this value minus
        ' one.
        Return GetDevicecount
    End Function

    ''' <summary>
    ''' Reads the logged-on user and logon domain for the local workstation, then resolves that
    ''' domain's controller into DomCT. It always returns NO_ERROR. When the first call fails,
    ''' pusername and pLogonDomain keep their earlier values and DomCT is left untouched.
    ''' </summary>
    Private Function GetUinfo() As Integer
        Dim pl As IntPtr
        Dim lpbuf As Integer
        Dim r As Integer
        Dim outtmp(100) As Byte
        Dim uinfo As WKSTA_USER_INFO_1
        Dim tmp_str As String
        Dim RegotDC As Integer
        ' Reserved must be 0, and level 1 returns a buffer laid out as WKSTA_USER_INFO_1.
        r = NetWkstaUserGetInfo(0, 1, lpbuf)
        If r = 0 Then
            Dim kk As String
            Dim ptr As IntPtr = New IntPtr(lpbuf)
            uinfo = CType(Marshal.PtrToStructure(ptr, GetType(WKSTA_USER_INFO_1)), WKSTA_USER_INFO_1)
            ptr = New IntPtr(uinfo.wkui1_pUserName)
            ' PtrToStringUni copies the text into a managed string, which is why the buffer can be
            ' freed right after.
            pusername = Marshal.PtrToStringUni(ptr)
            ptr = New IntPtr(uinfo.wkui1_logon_domain)
            pLogonDomain = Marshal.PtrToStringUni(ptr)
            If lpbuf Then NetAPIBufferFree(lpbuf)
            Dim tdomain As String
            tdomain = pLogonDomain
            kk = vbNullString

            ' A null server name asks the local computer for the controller of tdomain.
            RegotDC = NetGetDCName(kk, tdomain, pl)

            If RegotDC = 0 Then
                DomCT = Marshal.PtrToStringAuto(pl)
                NetAPIBufferFreeP(pl)
            Else
                DomCT = ""
            End If
        End If

        GetUinfo = NO_ERROR
    End Function
    ''' <summary>
    ''' Returns the controller name for domain s as a string inside an Object, or "" when
    ''' NetGetDCName fails. It also stores the same value in DomCT.
    ''' </summary>
    Private Function GetDC(ByRef s As String) As Object
        Dim ss As String
        Dim domDC As String
        Dim RegotDC As Integer
        Dim pdcinfo As IntPtr

        ' Adds an explicit NUL terminator; the native side stops reading at the first NUL, so the
        ' name it sees is unchanged.
        ss = s & ControlChars.NullChar
        domDC = ""
        RegotDC = NetGetDCName(domDC, ss, pdcinfo)
        If RegotDC = 0 Then
            ' The returned buffer is copied into DomCT before it is freed, so later reads of DomCT
            ' do not touch native memory.
            DomCT = Marshal.PtrToStringAuto(pdcinfo)
            NetAPIBufferFreeP(pdcinfo)
        Else
            DomCT = ""
        End If
        GetDC = DomCT
    End Function
    ''' <summary>
    ''' Returns the domain or workgroup name that NetWkstaGetInfo at level 100 reports for
    ''' Servername, after stripping a leading "\\". On failure it returns "Error " followed by
    ''' Err.LastDllError in Str format, rather than the status the call returned.
    ''' </summary>
    Private Function whatdomain(ByRef Servername As String) As String
        Dim ourbuf(512) As Byte
        Dim bufptr As Integer
        Dim r As Integer
        Dim md As Integer
        Dim infoo As WKSTA_INFO_100
        Dim GetStruct As String
        Dim dclocalname As String
        Dim nedcin As String
        Dim mederk As IntPtr
        If Microsoft.VisualBasic.Left(Servername, 2) = "\\" Then
            dclocalname = Mid(Servername, 3, Len(Servername))
        Else
            dclocalname = Servername
        End If
        Dim p_temp_server_name As Integer
        CopyMemoryStrToPtr(dclocalname, p_temp_server_name)
        r = NetWkstaGetInfo(dclocalname, 100, bufptr)
        ' Any nonzero status converts to True and is treated as failure.
        If CBool(r) Then
            Return "Error " & Str(Microsoft.VisualBasic.Err.LastDllError)
        Else
            Dim ptr As IntPtr = New IntPtr(bufptr)
            infoo = CType(Marshal.PtrToStructure(ptr, GetType(WKSTA_INFO_100)), WKSTA_INFO_100)
            ptr = New IntPtr(infoo.langroup)
            ' langroup points to a wide string inside the same buffer, so it is copied before the
            ' buffer is freed.
            nedcin = Marshal.PtrToStringUni(ptr)
            If bufptr Then NetAPIBufferFree(bufptr)
            Return nedcin
        End If
    End Function
    ''' <summary>
    ''' Sets LocalBrowsing from UseLocal. It is a Function with no return type or Return statement,
    ''' so callers get Nothing.
    ''' </summary>
    Function SetBrowsing(ByRef UseLocal As Boolean)
        If UseLocal = True Then
            LocalBrowsing = True
        Else
            LocalBrowsing = False
        End If
    End Function


    Private Sub Class_Initialize_Renamed()
        LocalBrowsing = False
    End Sub
    ''' <summary>
    ''' Leaves LocalBrowsing False, so the controller lookups run until SetBrowsing(True) is called.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Allocates Marshal.SizeOf(Target) bytes of unmanaged memory and copies that many bytes from
    ''' Source into it through RtlMoveMemory. It then fills Target from that memory with
    ''' PtrToStructure and releases the memory in Finally. Any exception is logged through
    ''' ShowExError and not rethrown. Target itself is returned, or Nothing when Target is Nothing.
    ''' </summary>
    Private Function CopyMemoryStrToPtr(ByVal Source As String, ByVal Target As Object) As Object
        ' uso:  a = CopyMemoryStrToPtr("Ceci n'est pas une test de la paille", A)
        Dim p_mem As IntPtr
        Dim W As WINAPI

        If Target Is Nothing Then Return Nothing
        W = New WINAPI()

        Try
            p_mem = Marshal.AllocHGlobal(Marshal.SizeOf(Target))

            ' Copy the string to the pointer.
            WINAPI.CopyMemory(p_mem, Source, Marshal.SizeOf(Target))

            ' Convert the pointer back to a Structure
            Marshal.PtrToStructure(p_mem, Target)

        Catch e As System.OutOfMemoryException
            ShowExError(e, "CopyMemoryStrToPtr")
        Catch e As Exception
            ShowExError(e, "CopyMemoryStrToPtr")
        Finally
            ' Free the unmanaged memory.
            Marshal.FreeHGlobal(p_mem)
        End Try
        W = Nothing
        Return Target
    End Function
    ''' <summary>
    ''' Only logs the exception message through GLobals.ZAddtolog; the procedure name passed in is
    ''' not included in the text.
    ''' </summary>
    Private Sub ShowExError(ByVal e As Exception, ByVal ProcName As String)
        GLobals.ZAddtolog("Exception Caught: " & e.Message)
    End Sub
End Class
