' Finds computers under an Active Directory domain or organizational unit and reports each one
' that passes the caller's filters through events. GetDirectoryDevs and its leaner twin
' GetDirectoryDevsO walk the direct children of one LDAP container. Each computer is checked
' against the exclusion list and probed for reachability by IsDevAvailable, then given an OS
' version from the directory and a role from NetBIOS or WMI in the order set by DevDetermineOrder.
' Matches are raised as NewDevList; child OUs and containers are raised as NewDevList2 so the
' listener decides whether to descend. LoadExclusions must run before a scan, because it fills
' DevExcl and UseExcl, which the scans read. Separate helpers classify a domain as workgroup, NT
' or AD and return its default naming context.
Imports System.DirectoryServices
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Management
Imports ActiveDs

Public Class ADDevClass
    'This class provides a NEW method for Discovering devices in a Active Directory Domain or Organizational Unit.
    'This includes both Pre-Windows 2000 and Windows 2000 domains

    Public Sub Cancelit(ByVal b As Boolean)
        ' Only records the request in Cancelled; the scan loops below stop on the CancelUp flag
        ' instead.
        Cancelled = b
    End Sub
    Public Sub New()
        ' A new instance starts uncancelled, matching the field initializer.
        Cancelled = False
    End Sub

#Region "Enumerators"

    ''' <summary>
    ''' Return codes and NETRESOURCE field values for the mpr.dll WNet calls; TestWMI uses the
    ''' scope, type, display-type and usage values to build its connection request.
    ''' </summary>
    Public Const NO_ERROR As Short = 0
    Public Const CONNECT_UPDATE_PROFILE As Short = 1

    Public Const RESOURCETYPE_DISK As Short = 1
    Public Const RESOURCETYPE_PRINT As Short = 2
    Public Const RESOURCETYPE_ANY As Short = 0

    Public Const RESOURCE_CONNECTED As Short = 1
    Public Const RESOURCE_REMEMBERED As Short = 3
    Public Const RESOURCE_GLOBALNET As Short = 2

    Public Const RESOURCEDISPLAYTYPE_DOMAIN As Short = 1
    Public Const RESOURCEDISPLAYTYPE_GENERIC As Short = 0
    Public Const RESOURCEDISPLAYTYPE_SERVER As Short = 2

    Public Const RESOURCEDISPLAYTYPE_SHARE As Short = 3

    Public Const RESOURCEUSAGE_CONNECTABLE As Short = 1
    Public Const RESOURCEUSAGE_CONTAINER As Short = 2

    Public Const NET_ERROR_ACCESS_DENIED As Short = 5

    Public Const ERROR_ALREADY_ASSIGNED As Short = 85
    Public Const ERROR_BAD_DEV_TYPE As Short = 66
    Public Const ERROR_BAD_DEVICE As Short = 1200
    Public Const ERROR_BAD_NET_NAME As Short = 67
    Public Const ERROR_BAD_PROFILE As Short = 1206
    Public Const ERROR_BAD_PROVIDER As Short = 1204
    Public Const ERROR_BUSY As Short = 170
    Public Const ERROR_CANCELLED As Short = 1223
    Public Const ERROR_CANNOT_OPEN_PROFILE As Short = 1205
    Public Const ERROR_DEVICE_ALREADY_REMEMBERED As Short = 1202
    Public Const ERROR_EXTENDED_ERROR As Short = 1208
    Public Const ERROR_INVALID_PASSWORD As Short = 86
    Public Const ERROR_NO_NET_OR_BAD_PATH As Short = 1203

#End Region

    ''' <summary>
    ''' Raised once for each child OU or container found, with its full LDAP path and the caller's
    ''' filter flags passed through unchanged, so a handler can start another scan on it.
    ''' </summary>
    Public Event NewDevList2(ByVal Sou As String, ByVal W As Boolean, ByVal S As Boolean, ByVal WI As Boolean, ByVal IncludeSubs As Boolean)
    ''' <summary>
    ''' Raised for each accepted computer with its name, detected role, the starting OU as given by
    ''' the caller, and its directory OS version.
    ''' </summary>
    Public Event NewDevList(ByVal D As String, ByVal T As String, ByVal O As String, ByVal V As String)
    ''' <summary>
    ''' Progress text such as "Checking PC01", sent before each computer is probed.
    ''' </summary>
    Public Event CanInfo(ByVal s As String)
    ''' <summary>
    ''' Raised only by GetDirectoryDevs when listing the container fails; the message matches the
    ''' one written to the log.
    ''' </summary>
    Public Event DEVError(ByVal s As String)

    ''' <summary>
    ''' Field order follows the Win32 NETRESOURCE layout, because WNetAddConnection2A receives it
    ''' ByRef and reads the fields by position.
    ''' </summary>
    Public Structure NETRESOURCE
        Public dwScope As Integer
        Public dwType As Integer
        Public dwDisplayType As Integer
        Public dwUsage As Integer
        Public lpLocalName As String
        Public lpRemoteName As String
        Public lpComment As String
        Public lpProvider As String
    End Structure

    Public Structure NETRESOURCEo
        Public dwScope As Integer
        Public dwType As Integer
        Public dwDisplayType As Integer
        Public dwUsage As Integer
        Public LocalName As String
        Public RemoteName As String
        Public Comment As String
        Public Provider As String
    End Structure

    ''' <summary>
    ''' Upper-cased, trimmed computer names from the exclusion file; Nothing until LoadExclusions
    ''' reads at least one line.
    ''' </summary>
    Private DevExcl() As String

    ''' <summary>
    ''' Same layout as NETRESOURCE, but each string is marshalled as a platform-dependent (LPTStr)
    ''' pointer.
    ''' </summary>
    Private Structure NETRESOURCEz
        Public dwScope As Integer
        Public dwType As Integer
        Public dwDisplayType As Integer
        Public dwUsage As Integer
        <MarshalAs(UnmanagedType.LPTStr)> Public LocalName As String
        <MarshalAs(UnmanagedType.LPTStr)> Public RemoteName As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpComment As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpProvider As String
    End Structure

    ''' <summary>
    ''' ANSI entry point, so strings in the passed NETRESOURCE are converted to single-byte text;
    ''' VBByRefStr lets the password and user name strings be passed by reference.
    ''' </summary>
    Declare Function WNetAddConnection2 Lib "mpr.dll" Alias _
        "WNetAddConnection2A" ( _
       ByRef lpNetResource As NETRESOURCE, _
       <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpPassword As String, _
       <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpUserName As String, _
       ByVal dwFlags As Integer) As Integer

    ''' <summary>
    ''' ANSI counterpart for removing a connection by name; fForce is passed as an integer flag.
    ''' </summary>
    Declare Function WNetCancelConnection2 Lib "mpr.dll" Alias _
       "WNetCancelConnection2A" ( _
      <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpName As String, _
      ByVal dwFlags As Integer, ByVal fForce As Integer) As Integer


    ''' <summary>
    ''' Public so other code can set it directly as well as through Cancelit.
    ''' </summary>
    Public Cancelled As Boolean = False
    ''' <summary>
    ''' True only when the exclusion file exists and yielded at least one entry; the scans consult
    ''' IsInList only when this is set.
    ''' </summary>
    Private UseExcl As Boolean = False


    ''' <summary>
    ''' Reads one computer name per line from mexclude.cfg in the default directory and appends it
    ''' to DevExcl. The array is not cleared first, so calling this twice appends the file's names
    ''' again.
    ''' </summary>
    Sub LoadExclusions()
        Dim FileName As String
        Dim Fil As StreamReader
        Dim s As String
        ' Exclusion names are later compared with the text after the first three characters of a
        ' directory entry name, so a file line "pc01 " is stored as "PC01" and matches the entry
        ' "CN=PC01".
        FileName = GLobals.DefDir & "mexclude.cfg"
        If System.IO.File.Exists(FileName) Then
            Try
                Fil = New StreamReader(FileName)
                s = Fil.ReadLine
                ' ReadLine returns Nothing only at end of file; a blank line is kept as an empty
                ' entry.
                While Not s Is Nothing
                    If DevExcl Is Nothing Then
                        ReDim DevExcl(0)
                        DevExcl(0) = Trim(s.ToUpper)
                    Else
                        ' Grows the array by exactly one slot per line: with three names stored,
                        ' Length is 3, so the ReDim gives indexes 0..3 and the new name goes into
                        ' slot 3.
                        ReDim Preserve DevExcl(DevExcl.Length)
                        DevExcl(DevExcl.Length - 1) = Trim(s.ToUpper)
                    End If
                    s = Fil.ReadLine
                End While
                Fil.Close()
                ' An existing but empty file leaves DevExcl Nothing and turns exclusions off. A
                ' read error goes to the empty Catch, which leaves UseExcl at its previous value.
                If Not DevExcl Is Nothing Then
                    UseExcl = True
                Else
                    UseExcl = False
                End If
            Catch ex As Exception

            End Try

        Else
            ' With no file, exclusions are off, but any names loaded by an earlier call stay in
            ' DevExcl.
            UseExcl = False
        End If


    End Sub
    ''' <summary>
    ''' Case-insensitive exact match against the exclusion list. The argument is not trimmed, so "
    ''' PC01" does not match "PC01".
    ''' </summary>
    Friend Function IsInList(ByVal Dname As String) As Boolean
        Dim D As Integer
        Try
            ' If DevExcl is Nothing, reading Length throws and the Catch reports the name as not
            ' excluded.
            For D = 0 To DevExcl.Length - 1
                If DevExcl(D).ToUpper = Dname.ToUpper Then Return True
            Next
        Catch
            Return False
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Lists only the direct children of StartingOU. Computers are filtered first by the
    ''' operatingSystem attribute and then by the probed role; containers are handed back through
    ''' NewDevList2 and are not scanned here. S, W and WI select servers, workstations and Home
    ''' editions. IncludeSubs is only passed through.
    ''' </summary>
    Public Sub GetDirectoryDevs(ByVal StartingOU As String, ByVal S As Boolean, ByVal W As Boolean, ByVal WI As Boolean, ByVal IncludeSubs As Boolean)
        Dim OS As String
        Dim MyDirOU As DirectoryServices.DirectoryEntry
        Dim RetOU As String
        Dim mDevName As String
        Dim UOK As Boolean
        Dim StartString As Boolean
        Dim PingOk As Boolean
        Dim DVer As String
        Dim DevType As String
        Dim DD As Integer
        Dim CDev As DirectoryEntry
        Dim class1 As String

        UOK = True
        If InStr(StartingOU.ToUpper, "LDAP://") Then
            StartString = False
        Else
            StartString = True
        End If

        UOK = True
        Try
            Select Case InStr(StartingOU.ToUpper, "DC=")
                Case 0
                    If StartString = True Then
                        MyDirOU = New DirectoryEntry("LDAP://" & StartingOU)
                    Else
                        MyDirOU = New DirectoryEntry(StartingOU)
                    End If
                Case Else
                    If StartString = True Then
                        MyDirOU = New DirectoryEntry("LDAP://" & StartingOU)
                    Else
                        MyDirOU = New DirectoryEntry(StartingOU)
                    End If
            End Select


            ' Enumerating Children is where the directory is first contacted, so a bad path or
            ' denied bind surfaces here and lands in the outer Catch.
            For Each CDev In MyDirOU.Children
                class1 = UCase(CDev.SchemaClassName)


                ' Schema class names are upper-cased so that "computer" and "Computer" both match.
                Select Case class1
                    Case "COMPUTER", "DOMAIN CONTROLLER"
                        ' Drops the first three characters of the relative name, so "CN=PC01"
                        ' becomes "PC01".
                        mDevName = Mid(CDev.Name, 4, Len(CDev.Name))

                        ' Jumps straight to endd so that excluded entries are still disposed and
                        ' the cancel check still runs.
                        If UseExcl Then
                            If IsInList(mDevName) Then GoTo endd
                        End If


                        ' DoEvents lets the UI show the progress text and react to a cancel before
                        ' the slow probes start.
                        RaiseEvent CanInfo("Checking " & mDevName)
                        Application.DoEvents()

                        ' OkToClose stays False while this computer is being probed and is set
                        ' back to True once its type is known or the entry is finished.
                        OkToClose = False
                        ' The directory's operatingSystem text decides which kinds of machine are
                        ' worth probing at all.
                        OS = CStr(CDev.Properties("OperatingSystem").Value)

                        Dim IsS, IsW, IsHome As Boolean
                        IsS = False
                        IsW = False
                        IsHome = False
                        PingOk = False
                        ' If the OS text is missing or cannot be read, the Catch leaves all three
                        ' flags False, so the computer is skipped without a probe.
                        Try
                            If InStr(OS.ToUpper, "SERVER") > 0 Then IsS = True
                            ' "Windows 2000 Professional" sets IsW; "Windows Server 2003" sets
                            ' IsS; a string containing both words would set both flags.
                            If InStr(OS.ToUpper, "WORKSTATION") > 0 Or InStr(OS.ToUpper, "PROFESSIONAL") > 0 Then IsW = True
                            If InStr(OS.ToUpper, "HOME") > 0 Then IsHome = True

                        Catch ex As Exception
                            DD = 0
                        End Try

                        ' Example: with W only, a computer whose OS text contains "Professional"
                        ' is probed, while a "Server" one is passed over silently.
                        If (IsW And W) Or (IsS And S) Or (WI And IsHome) Then
                            ' Unreachable machines are only logged, so NewDevList never reports
                            ' them.
                            If IsDevAvailable(mDevName) = True Then
                                ' Passes the computer's own LDAP path, so the version comes from
                                ' this computer's operatingSystemVersion attribute.
                                DVer = GDevVersion(mDevName, CDev.Path)
                                ' Cancellation is checked right after each slow call, so a cancel
                                ' during the version lookup stops the scan before the type lookup
                                ' runs.
                                If CancelUp = False Then Exit For

                                ' 2 tries NetBIOS first and falls back to WMI; 1 does the reverse.
                                ' Only a literal "N/A" triggers the fallback; a Nothing from the
                                ' first method skips it and becomes "N/A" on the next line.
                                Select Case DevDetermineOrder
                                    Case 2
                                        DevType = GetDevTypeNB(mDevName)
                                        If DevType = "N/A" Then DevType = GetDEVTYPEWMI(mDevName, StartingOU)
                                        ' Normalizes a Nothing from GetDEVTYPEWMI, so the ToUpper
                                        ' calls below do not throw.
                                        If DevType Is Nothing Then DevType = "N/A"
                                    Case 1
                                        DevType = GetDEVTYPEWMI(mDevName, StartingOU)
                                        If DevType = "N/A" Then DevType = GetDevTypeNB(mDevName)
                                        If DevType Is Nothing Then DevType = "N/A"
                                End Select

                                RetOU = StartingOU
                                OkToClose = True
                                If CancelUp = False Then Exit For

                                ' The probed role decides the final listing. "Workstation" counts
                                ' only when W is set; "DC", "PDC", "BDC" and similar names count
                                ' only when S is set. A type of "N/A" passes none of the tests, so
                                ' that computer is not reported.
                                UOK = (DevType.ToUpper = "WORKSTATION") And W
                                If UOK = False Then
                                    If S Then UOK = DevType.ToUpper = "SERVER" Or DevType.ToUpper = "DC" Or DevType.ToUpper = "PDC" Or DevType.ToUpper = "BACKUPDC" Or DevType.ToUpper = "PRIMARYDC" Or DevType.ToUpper = "BDC"
                                End If

                                ' The position must be exactly 1, so the type text has to begin
                                ' with "WINDOWS"; "Windows XP Home" passes when WI is set.
                                If UOK = False Then UOK = InStr(DevType.ToUpper, "WINDOWS") = 1 And WI

                                If UOK = True Then
                                    RaiseEvent NewDevList(mDevName, DevType, RetOU, DVer)
                                End If
                                ' Reset so that the next computer starts from the default.
                                UOK = True
                            Else

                                ' Logged without any event, so the caller learns of unreachable
                                ' machines only through the log.
                                ZAddtolog("Device " & mDevName & " is unavailable")
                            End If
                        End If
                    ' Containers are not opened here; the NewDevList2 handler receives the path
                    ' and decides whether to scan it.
                    Case "ORGANIZATIONALUNIT", "CONTAINER"
                        OkToClose = True

                        RaiseEvent NewDevList2(CDev.Path, S, W, WI, IncludeSubs)


                End Select

' Common exit for every child, including excluded ones reached by GoTo.
endd:
                ' Frees each child's directory handle before the enumerator moves on to the next
                ' entry.
                CDev.Dispose()

                OkToClose = True
                ' CancelUp False means stop; it is checked once per child, after disposal.
                If CancelUp = False Then Exit For
                Application.DoEvents()
            Next
        Catch ex As Exception
            ' Any failure, including a throw from a type lookup, ends the whole scan of this
            ' container: it is logged and raised as DEVError.
            ZAddtolog("GetDirectoryDevs: Error viewing directory for " & StartingOU & "." & ex.Message)
            RaiseEvent DEVError("GetDirectoryDevs: Error viewing directory for " & StartingOU & "." & ex.Message)
            Exit Sub
        Finally
            ' The last enumerated child may already have been disposed at endd; a second Dispose
            ' is allowed on DirectoryEntry.
            If Not CDev Is Nothing Then CDev.Dispose()
            If Not MyDirOU Is Nothing Then MyDirOU.Dispose()
        End Try
    End Sub

    ' Begin Attempt to optimize functions
    Public Sub GetDirectoryDevsO(ByVal StartingOU As String, ByVal S As Boolean, ByVal W As Boolean, ByVal WI As Boolean, ByVal IncludeSubs As Boolean)
        ' Same walk as GetDirectoryDevs, but without the operatingSystem pre-filter, so every
        ' computer that is not excluded is probed. Children are not disposed, and errors are only
        ' logged, with no DEVError event.
        Dim MyDirOU As DirectoryServices.DirectoryEntry
        Dim RetOU As String
        Dim mDevName As String
        Dim UOK As Boolean
        Dim StartString As Boolean
        Dim DVer As String
        Dim DevType As String
        Dim CDev As DirectoryEntry
        Dim class1 As String

        UOK = True
        If InStr(StartingOU.ToUpper, "LDAP://") Then
            StartString = False
        Else
            StartString = True
        End If

        UOK = True
        Try
            Select Case InStr(StartingOU.ToUpper, "DC=")
                Case 0
                    If StartString = True Then
                        MyDirOU = New DirectoryEntry("LDAP://" & StartingOU)
                    Else
                        MyDirOU = New DirectoryEntry(StartingOU)
                    End If
                Case Else
                    If StartString = True Then
                        MyDirOU = New DirectoryEntry("LDAP://" & StartingOU)
                    Else
                        MyDirOU = New DirectoryEntry(StartingOU)
                    End If
            End Select


            For Each CDev In MyDirOU.Children
                class1 = UCase(CDev.SchemaClassName)


                Select Case class1
                    Case "COMPUTER", "DOMAIN CONTROLLER"
                        ' Same three-character strip: "CN=PC01" becomes "PC01".
                        mDevName = Mid(CDev.Name, 4, Len(CDev.Name))

                        If UseExcl Then
                            If IsInList(mDevName) Then GoTo endd
                        End If


                        RaiseEvent CanInfo("Checking " & mDevName)
                        Application.DoEvents()

                        OkToClose = False


                        ' Reachability is the only gate before the version and type lookups; the
                        ' S, W and WI flags apply only afterwards, to the probed type.
                        If IsDevAvailable(mDevName) = True Then
                            DVer = GDevVersion(mDevName, CDev.Path)
                            If CancelUp = False Then Exit For

                            Select Case DevDetermineOrder
                                Case 2
                                    DevType = GetDevTypeNB(mDevName)
                                    If DevType = "N/A" Then DevType = GetDEVTYPEWMI(mDevName, StartingOU)
                                    If DevType Is Nothing Then DevType = "N/A"
                                Case 1
                                    DevType = GetDEVTYPEWMI(mDevName, StartingOU)
                                    If DevType = "N/A" Then DevType = GetDevTypeNB(mDevName)
                                    If DevType Is Nothing Then DevType = "N/A"
                            End Select

                            RetOU = StartingOU
                            OkToClose = True
                            If CancelUp = False Then Exit For

                            ' Acceptance follows the same three tests as the main scan, so "N/A"
                            ' types are dropped.
                            UOK = (DevType.ToUpper = "WORKSTATION") And W
                            If UOK = False Then
                                If S Then UOK = DevType.ToUpper = "SERVER" Or DevType.ToUpper = "DC" Or DevType.ToUpper = "PDC" Or DevType.ToUpper = "BACKUPDC" Or DevType.ToUpper = "PRIMARYDC" Or DevType.ToUpper = "BDC"
                            End If

                            If UOK = False Then UOK = InStr(DevType.ToUpper, "WINDOWS") = 1 And WI


                            If UOK = True Then
                                RaiseEvent NewDevList(mDevName, DevType, RetOU, DVer)
                            End If
                            UOK = True
                        Else

                            ZAddtolog("Device " & mDevName & " is unavailable")
                        End If
                    Case "ORGANIZATIONALUNIT", "CONTAINER"
                        OkToClose = True

                        RaiseEvent NewDevList2(CDev.Path, S, W, WI, IncludeSubs)


                End Select

endd:

                OkToClose = True
                If CancelUp = False Then Exit For
                Application.DoEvents()
            Next
        Catch ex As Exception
            ' Failures are written to the log only, so a listener sees the scan simply end.
            ZAddtolog("GetDirectoryDevs: Error " & ex.Message)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Decides whether a computer answers, by the method chosen in VerifyMethod. A VerifyMethod
    ''' value outside 0 to 2 matches no Case, and the function returns the default False.
    ''' </summary>
    Private Function IsDevAvailable(ByVal Devname As String) As Boolean
        Dim sss As String
        Dim res As Boolean

        ' The local machine is always treated as reachable, with no probe.
        If Devname.ToUpper = GLobals.MyMachineName.ToUpper Then
            Return True
        End If

        ' 0 pings, 1 checks administrative shares, 2 assumes every computer is reachable.
        Select Case VerifyMethod
            Case 0
                Dim Str As String
                Dim IPN As String
                Dim ICMP1 As New DBICMP()
                ' Resolves the name first and pings that result; if resolution returns an empty
                ' string, the bare name is pinged instead.
                IPN = ICMP1.CResolveit2(Devname)
                Str = IPN
                If Len(Str) > 0 Then
                    sss = ICMP1.Ping(Str, 30, 5)
                Else
                    sss = ICMP1.Ping(Devname, 30, 5)
                End If
                ' Success is judged by the text of the ping result, so only a reply line
                ' containing "Reply from" counts.
                If InStr(sss.ToUpper, "REPLY FROM") > 0 Then
                    Return True
                Else
                    Return False
                End If

            ' Available if any of the c$, d$ or e$ shares can be seen, which needs both network
            ' access and rights on the remote machine.
            Case 1
                res = False
                res = Directory.Exists("\\" & Devname & "\c$")
                If res = False Then res = Directory.Exists("\\" & Devname & "\d$")
                If res = False Then res = Directory.Exists("\\" & Devname & "\e$")
                Return res
            ' Skips probing entirely; unreachable machines then fail later, in the version or type
            ' lookup.
            Case 2
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Binds to the remote root\cimv2 namespace through a WMI moniker with impersonation. Any bind
    ''' error, such as an unreachable host or access denied, returns False.
    ''' </summary>
    Private Function TestWMI3(ByVal DevName As String) As Boolean
        Dim WMIObj As Object
        Try
            ' Only the ability to bind is tested; the object is released at once and nothing is
            ' queried.
            WMIObj = GetObject("winmgmts:{impersonationLevel=Impersonate,authenticationLevel=Pkt}!\\" & DevName & "\root\cimv2")
            If WMIObj Is Nothing Then
                Return False
            Else
                WMIObj = Nothing
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reachability is tested by making an SMB connection to \\name with no local device, using the
    ''' current credentials. True means WNetAddConnection2 returned NO_ERROR.
    ''' </summary>
    Private Function TestWMI(ByVal devname As String) As Boolean
        Dim r As Integer
        Dim nr2 As NETRESOURCE
        ' The scope, type, display and usage values follow the mpr.dll NETRESOURCE conventions
        ' defined in the constants region.
        nr2.dwScope = RESOURCE_GLOBALNET
        nr2.dwType = RESOURCETYPE_DISK
        nr2.dwDisplayType = RESOURCEDISPLAYTYPE_GENERIC
        nr2.dwUsage = RESOURCEUSAGE_CONNECTABLE
        nr2.lpLocalName = vbNullChar
        ' Names the server itself rather than a share, for example "\\PC01".
        nr2.lpRemoteName = "\\" & devname
        Try
            Dim unam As String = vbNullChar
            Dim passwd As String = vbNullChar
            ' Make the connection.
            r = WNetAddConnection2(nr2, unam, passwd, 0)
            ' Any nonzero Win32 error code, such as access denied or a bad network name, maps to
            ' False.
            If r = NO_ERROR Then
                Try

                Catch ex As Exception

                End Try
                Return True ' All Ok!
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Checks WMI reachability by connecting to \\name\root\cimv2 with a 5-second timeout. The
    ''' connection uses the stored credentials when WMIGlobals.UseAuthentication is set, and
    ''' impersonation otherwise; it returns True only if Connect succeeds and IsConnected is True.
    ''' </summary>
    Private Function TestWMIx(ByVal DevName As System.String) As System.Boolean
        ' Set up the options
        Dim options As New System.Management.ConnectionOptions
        With options
            Dim ty2 As String
            Dim myscope As ManagementScope
            ' The timeout is set before the scope is built, so it applies to the Connect below.
            .Timeout = New TimeSpan(0, 0, 5)

            Dim mySearch As New SelectQuery("Win32_ComputerSystem")

            ' A Username and Password are set on the options only when authentication is enabled.
            If WMIGlobals.UseAuthentication Then
                Try

                    ty2 = WMIGlobals.Username

                    options.Username = ty2
                    options.Password = WMIGlobals.UserPass
                    myscope = New ManagementScope("\\" & DevName & "\root\cimv2", options)

                Catch ex As Exception
                    Return False
                End Try
            Else
                Try
                    options.Username = ""
                    options.Password = ""
                    options.Impersonation = System.Management.ImpersonationLevel.Impersonate
                    myscope = New ManagementScope("\\" & DevName & "\root\cimv2", options)

                Catch ex As Exception
                    Return False
                End Try
            End If
            ' Connect is where the network and the credentials are exercised; any exception
            ' returns False.
            Try
                myscope.Connect()
                If myscope.IsConnected Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End With
    End Function


    ''' <summary>
    ''' Reads the operatingSystem attribute of whatever object the given path names; DEVName is not
    ''' consulted. Any error, including a missing attribute, returns "N/A".
    ''' </summary>
    Private Function GetDevVer(ByVal DEVName As String, ByVal OUORDomain As String) As String
        On Error GoTo dError
        Dim DirEnt As New System.DirectoryServices.DirectoryEntry(OUORDomain)
        Dim Pcol As System.DirectoryServices.PropertyCollection
        Dim ws As String
        Pcol = DirEnt.Properties
        ' Value is an Object and is converted implicitly to String.
        ws = Pcol("operatingsystem").Value
        Return ws
dError:
        Return "N/A"
    End Function

    ''' <summary>
    ''' Reads operatingSystemVersion from the entry at the given path. GetDirectoryDevs passes the
    ''' computer's own path, so a typical result is a string such as "5.2 (3790)". Errors return
    ''' "N/A".
    ''' </summary>
    Private Function GDevVersion(ByVal DEVName As String, ByVal OUORDomain As String) As String
        On Error GoTo dError
        Dim DirEnt As New System.DirectoryServices.DirectoryEntry(OUORDomain)
        Dim Pcol As System.DirectoryServices.PropertyCollection
        Dim ws As String
        Pcol = DirEnt.Properties
        ' A missing attribute gives a Nothing value, which is returned as Nothing rather than
        ' "N/A".
        ws = Pcol("operatingsystemversion").Value
        DirEnt.Dispose()
        Return ws
dError:
        ' On the error path the entry may already exist, so it is disposed before "N/A" is
        ' returned.
        If Not DirEnt Is Nothing Then DirEnt.Dispose()
        Return "N/A"
    End Function


    ''' <summary>
    ''' Case-insensitive name match against the global AD_DomainList. An empty list gives False.
    ''' </summary>
    Private Function IsADEnabled(ByVal ZDomain As String) As Boolean
        Dim DD As Integer

        ' Stops at the first match; duplicates in the list make no difference.
        For DD = 0 To AD_DomainList.Count - 1
            If ZDomain.ToUpper = AD_DomainList(DD).Name.ToUpper Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Binds to a computer object by distinguished name and returns its operatingSystem attribute
    ''' when the object's class is "computer"; any other class leaves the result as Nothing.
    ''' </summary>
    Private Function GetADSIDevType(ByVal DevName As String) As String

        Dim dstest As ActiveDs.IADs
        Dim tr As String
        dstest = CType(GetObject("LDAP://" & DevName), ActiveDs.IADs)
        If dstest.Class = "computer" Then
            tr = CType(CType(dstest, Object).operatingsystem, String)
            Return tr
        End If


    End Function

    ''' <summary>
    ''' Gets a type string from CNetEnum.Ztype; any error raised during the call becomes "N/A".
    ''' </summary>
    Private Function GetDevTypeNB(ByVal devname As String) As String
        Dim DTypeNB As String
        Dim zEnum As New CNetEnum
        On Error GoTo dError
        ' The text returned is passed on unchanged.
        DTypeNB = zEnum.Ztype(devname)

        Return DTypeNB

dError:
        Return "N/A"

    End Function

    ''' <summary>
    ''' Picks how to determine a type from the path and the OS version. Paths containing "DC=" go to
    ''' ADSI, which returns the OS name. Otherwise the version decides between WMI and
    ''' CNetEnum.WhatDevtype, in the order set by DevDetermineOrder.
    ''' </summary>
    Private Function GDevType(ByVal DEVName As String, ByVal OUORDomain As String, ByVal dVersion As String) As String
        Dim DNAme As String
        Dim sa As String
        Dim zversion As Double
        ' The test is case-sensitive, so a path written with "dc=" takes the non-directory branch.
        If InStr(OUORDomain, "DC=") > 0 Then

            If InStr(OUORDomain, "LDAP:") = 1 Then
                DNAme = "CN=" & DEVName & "," & Mid(OUORDomain, 8, Len(OUORDomain))
            Else
                DNAme = "CN=" & DEVName & "," & OUORDomain
            End If

            Return GetADSIDevType(DNAme)
        Else
            ' Any DevDetermineOrder value other than 1 or 2 returns Nothing for non-directory
            ' paths.
            Select Case DevDetermineOrder
                Case 1
                    ' Val reads the leading number: "5.2 (3790)" gives 5.2, and "N/A" gives 0, so
                    ' no branch returns and the result is Nothing.
                    zversion = Val(dVersion)
                    If zversion >= 5 Then
                        Return GetDEVTYPEWMI(DEVName, OUORDomain)
                    Else
                        ' Reached only for versions strictly between 4 and 5, such as 4.5. The
                        ' label assigned first in each Case is replaced by "type " plus Str(typ);
                        ' Str puts a leading space before a positive number, so typ 1 gives "type
                        ' 1".
                        If zversion > 4 Then  'Windows Server 2003 is 5.2
                            Dim znenum As New CNetEnum()
                            Dim typ As Integer
                            Try
                                typ = znenum.WhatDevtype(DEVName)
                            Catch ex As Exception
                                znenum = Nothing
                                Return "N/A"
                            End Try

                            ' Every case ends with the same "type n" text, so the returned string
                            ' carries only the number.
                            Select Case typ
                                Case 0
                                    sa = "Domain Controller"
                                    sa = "type " & Str(typ)
                                Case 1
                                    sa = "WorkStation"
                                    sa = "type " & Str(typ)
                                Case Else
                                    sa = "type " & Str(typ)
                            End Select

                            znenum = Nothing
                            Return sa
                        End If
                    End If
                ' With order 2, any version above 4, including 5.x, goes to WhatDevtype. An
                ' exception from it is not caught here.
                Case 2
                    zversion = Val(dVersion)

                    If zversion > 4 Then  'Windows Server 2003 is 5.2
                        Dim znenum2 As New CNetEnum()
                        Dim typ2 As Integer
                        typ2 = znenum2.WhatDevtype(DEVName)
                        Select Case typ2
                            Case 0
                                sa = "Domain Controller"
                                sa = "type " & Str(typ2)
                            Case 1
                                sa = "WorkStation"
                                sa = "type " & Str(typ2)
                            Case Else
                                sa = "type " & Str(typ2)
                        End Select

                        znenum2 = Nothing
                        Return sa
                    Else
                        If zversion >= 5 Then
                            Return GetDEVTYPEWMI(DEVName, OUORDomain)

                        End If
                    End If
            End Select

        End If
    End Function

    ''' <summary>
    ''' Connects to WMI on the named computer and maps the DomainRole property of
    ''' Win32_ComputerSystem to "Workstation", "Server" or "DC". A failed connection returns "N/A";
    ''' no DomainRole property, or a role outside 0 to 5, returns Nothing. ouOrDomain is not used.
    ''' </summary>
    Public Function GetDEVTYPEWMI(ByVal DEVNAme As String, ByVal ouOrDomain As String) As String
        Dim options As New System.Management.ConnectionOptions
        Dim ty2 As String
        Dim myscope As ManagementScope
        Dim mySearch As New SelectQuery("Win32_ComputerSystem")
        ' With authentication on, the stored user and password go into the options passed to the
        ' scope; without it, the scope is built from the path alone.
        If WMIGlobals.UseAuthentication Then
            Try
                ty2 = WMIGlobals.Username
                options.Username = ty2
                options.Password = WMIGlobals.UserPass
                myscope = New ManagementScope("\\" & DEVNAme & "\root\cimv2", options)
            Catch ex As Exception
                Return "N/A"
            End Try
        Else
            Try
                options.Username = ""
                options.Password = ""
                options.Impersonation = System.Management.ImpersonationLevel.Impersonate

                myscope = New ManagementScope("\\" & DEVNAme & "\root\cimv2")
            Catch ex As Exception
                Return "N/A"
            End Try
        End If
        ' Only setup and Connect failures are turned into "N/A"; an exception from GetInstances
        ' below is not caught here and reaches the caller.
        Try
            myscope.Connect()
        Catch ex As Exception
            Return "N/A"
        End Try

        ' The class is bound to the remote scope before GetInstances, so the instances are read
        ' from the remote machine, not the local one.
        Dim computerSystem As New ManagementClass("Win32_ComputerSystem")
        computerSystem.Scope = myscope
        Dim objReturn As ManagementObjectCollection = computerSystem.GetInstances()
        Dim Obj As ManagementObject
        For Each Obj In objReturn

            Dim Dobj As PropertyData
            For Each Dobj In Obj.Properties
                ' Property names are compared in upper case; returns at the first instance that
                ' has a mapped role.
                If UCase(Dobj.Name) = "DOMAINROLE" Then
                    Try
                        Dim RoleValues As Short
                        ' The role is converted through Byte, so a value outside 0 to 255 throws
                        ' and is shown by the MsgBox below.
                        RoleValues = Convert.ToByte(Dobj.Value)
                        ' Win32_ComputerSystem DomainRole codes: 0 and 1 are standalone and member
                        ' workstations, 2 and 3 are standalone and member servers, 4 and 5 are
                        ' backup and primary domain controllers.
                        Select Case RoleValues
                            Case 0
                                Return "Workstation"
                            Case 1
                                Return "Workstation"
                            Case 2
                                Return "Server"
                            Case 3
                                Return "Server"
                            Case 4
                                Return "DC"
                            Case 5
                                Return "DC"
                        End Select
                    Catch ex As Exception

                        ' Shows a modal box on the UI thread and then carries on with the
                        ' remaining properties.
                        MsgBox("Error:" & ex.Message)
                    End Try
                End If
            Next
        Next

        ' Nothing, not "N/A", tells callers that no role was found; GetDirectoryDevs turns it into
        ' "N/A".
        Return Nothing

    End Function

    ''' <summary>
    ''' Binds to the rootDSE of the given server or domain name and returns its
    ''' defaultNamingContext, such as "DC=example,DC=com". An error jumps to dError, which logs it
    ''' and returns Nothing.
    ''' </summary>
    Public Function GetDomainFQDN(ByVal s As Object) As String
        Dim oRootDSE As ActiveDs.IADs
        Dim oDomain As ActiveDs.IADs
        Dim strNamingContext As Object

        On Error GoTo dError
        Dim oCn As ADODB.Connection
        Dim oCmd As ADODB.Command
        Dim oRs As ADODB.Recordset

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        oRootDSE = GetObject("LDAP://" & s & "/rootDSE")
        If Err.Number <> 0 Then
            Return "ERROR: Error Connecting to RootDSE"
        End If
        strNamingContext = oRootDSE.Get("defaultNamingContext")
        If Err.Number <> 0 Then
            Return "ERROR: Error getting DefaultNamingContext"
        End If

        ' The naming context comes back as an Object and is converted to String on return.
        Return strNamingContext

' Exit Function without an assignment returns Nothing, so callers must handle a Nothing result as
' well as the "ERROR:" strings.
dError:
        ZAddtolog("GetDomainFQDN: Error " & Err.Description)

        Exit Function

    End Function

    ''' <summary>
    ''' Classifies a domain name as "WORKGROUP", "DOMAIN(NT)" or "AD", or returns a GETWKT/GetWKT
    ''' error string. Checks run in order: no primary DC found, then rootDSE not reachable, then the
    ''' domain object and its ntMixedDomain value. An unexpected exception is logged and gives
    ''' Nothing.
    ''' </summary>
    Public Function GetworkgroupType(ByVal a As String) As String

        Try
            Dim z As New CNetEnum()

            Dim oRootDSE As ActiveDs.IADs
            Dim oDomain As ActiveDs.IADs
            Dim strNamingContext As Object
            Dim strDefaultDomain As Object
            Dim dcName As String


            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            'Test to see if there is a PDC on the domain

            dcName = z.GetPrimaryDC(a)

            Dim Lc As Boolean
            ' An empty DC name means no domain controller answered for this name, which is treated
            ' as a workgroup.
            If Len(dcName) > 0 Then
                Lc = True
            Else
                Lc = False
                Return "WORKGROUP"
            End If

            Dim RootPath As Object = "LDAP://" & a
            Try
                ' A domain with a PDC but no LDAP rootDSE is reported as an NT-style domain.
                oRootDSE = GetObject(RootPath & "/rootDSE")
            Catch ex As Exception
                Return "DOMAIN(NT)"
            End Try
            ' Without On Error, Err.Number is not set by this call; a failure here throws and
            ' reaches the outer Catch.
            strNamingContext = oRootDSE.Get("defaultNamingContext")
            If Err.Number <> 0 Then
                Return "GETWKT002 Error Finding DefaultNamingContext"
            End If

            Dim AD_Domain As String

            AD_Domain = "LDAP://" & oRootDSE.Get("defaultNamingContext")

            Try
                oDomain = GetObject("LDAP://" & strNamingContext)
                If Err.Number <> 0 Then
                    Return "GETWKT003 Error Getting Domain Object"
                End If

            Catch ex As Exception

                ' Reaching this point means rootDSE and the naming context were both found, so the
                ' domain is reported as AD even though its object could not be opened.
                If AD_Domain.Length > 0 Then
                    Return "AD"
                Else
                    Return "NT4"
                End If

            End Try

            Dim DomainMix As Object

            ' ntMixedDomain is read only to validate it; 0 (native mode) and 1 (mixed mode) both
            ' lead to "AD".
            DomainMix = oDomain.Get("ntMixedDomain")
            If Err.Number <> 0 Then
                Return "GETWKT004 Error determining DomainMix"
            End If

            strDefaultDomain = oDomain.Get("name")
            If Err.Number <> 0 Then
                Return "GETWKT005 Error Determining Domain Name"
            End If

            ' Any other value returns an error string, and the wait cursor is left as it is.
            Select Case DomainMix
                Case 0


                Case 1

                Case Else
                    Return "GetWKT006 Invalid NTMixedDomain Value"
            End Select

            oRootDSE = Nothing
            oDomain = Nothing
            ' The cursor is reset only on this success path; every earlier return leaves the wait
            ' cursor set.
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Return "AD"

        Catch ex As Exception
            ' Logs and falls out of the function, which returns Nothing.
            ZAddtolog("GetworkgroupType: Error " & ex.Message)
        End Try

    End Function


End Class
