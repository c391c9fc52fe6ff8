' Wraps the Windows Terminal Services API (wtsapi32) and the netapi32 domain controller lookup for
' a host application. The domain functions call DsGetDcName, copy the returned native block into
' DOMAIN_CONTROLLER_INFO, free it with NetApiBufferFree and return one field. The session and
' per-user profile functions open a server handle or pass a server name, query or set values
' through WTS calls, and release WTS-allocated buffers with WTSFreeMemory. Server names and
' session details reach listeners through the showservs and showdata events rather than return
' values. Failures surface as message boxes or exceptions, depending on the method.
Option Strict On
Option Explicit On 
Imports System
Imports System.Runtime.InteropServices
Imports System.Activator
Imports Microsoft.Win32

''' <summary>
''' Instance members raise events, so a listener needs a WTSD instance to use EnumerateServers and
''' EnumerateWTSSessionInfo. The profile and session helpers are Shared.
''' </summary>
Public Class WTSD

#Region "WTSD Structs"
    ''' <summary>
    ''' Managed image of the block DsGetDcName allocates. The wrappers read it with
    ''' Marshal.PtrToStructure, which copies each string into a managed String, so the fields stay
    ''' valid after NetApiBufferFree releases the native block. Field order and the 32-bit Integer
    ''' sizes must match the native layout, or every later field is read from the wrong offset.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure DOMAIN_CONTROLLER_INFO
        Public DomainControllerName As String  'The domain controller name
        Public DomainControllerAddress As String 'The domain controller IP address
        Public DomainControllerAddressType As Integer 'The domain controller IP address type. This member is a member of the DS_INET_ADDRESS_TYPE(?) enumeration.
        Public DomainGuid As Guid  'The GUID for this domain.
        Public DomainName As String     'The name of the domain. This name may be a NetBIOS name or a DNS name.
        Public DomainForestName As String   'The name of the tree. This name is a DNS name.
        Public Flags As Integer     'A set of bit flags that specify the attributes of the domain controller.
        'The DS_SERVER_WRITABLE flag indicates that the server is running a Windows 2000 or later version of the operating system. 
        'The DS_SERVER_CLOSEST flag indicates that the server is in the closest site to a designated client computer. 
        'The DS_DNS_CONTROLLER flag indicates that the DomainControllerName parameter contains a DNS name. 
        'If the bit is not set then the DomainControllerName parameter contains a NetBIOS name.
        Public DcSiteName As String     'The name of the site that contains the domain controller.
        Public ClientSiteName As String      'The name of the site to which the client computer belongs. 
    End Structure

    ''' <summary>
    ''' Same fields as DOMAIN_CONTROLLER_INFO, but the address type and flags are 64-bit Long and
    ''' there is no StructLayout or CharSet attribute, so its layout differs. The DsGetDcName
    ''' wrappers in this class marshal into DOMAIN_CONTROLLER_INFO instead.
    ''' </summary>
    Public Structure PDOMAIN_CONTROLLER_INFO
        Public DomainControllerName As String  'The domain controller name
        Public DomainControllerAddress As String 'The domain controller IP address
        Public DomainControllerAddressType As Long 'The domain controller IP address type. This member is a member of the DS_INET_ADDRESS_TYPE(?) enumeration.
        Public DomainGuid As Guid  'The GUID for this domain.
        Public DomainName As String     'The name of the domain. This name may be a NetBIOS name or a DNS name.
        Public DnsForestName As String   'The name of the tree. This name is a DNS name.
        Public Flags As Long     'A set of bit flags that specify the attributes of the domain controller.
        'The DS_SERVER_WRITABLE flag indicates that the server is running a Windows 2000 or later version of the operating system. 
        'The DS_SERVER_CLOSEST flag indicates that the server is in the closest site to a designated client computer. 
        'The DS_DNS_CONTROLLER flag indicates that the DomainControllerName parameter contains a DNS name. 
        'If the bit is not set then the DomainControllerName parameter contains a NetBIOS name.
        Public DcSiteName As String     'The name of the site that contains the domain controller.
        Public ClientSiteName As String      'The name of the site to which the client computer belongs. 
    End Structure


    ''' <summary>
    ''' Holds only the address of a server-name string. Its single Integer makes each record 4
    ''' bytes, which is the stride EnumerateServers uses when walking the array.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Public Structure WTS_SERVER_INFO
        Public pServername As Integer
    End Structure

    ''' <summary>
    ''' One record of the array WTSEnumerateSessions returns. EnumerateWTSSessions reads records at
    ''' multiples of Marshal.SizeOf of this structure, so adding or reordering fields changes that
    ''' stride.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Public Structure WTS_SESSION_INFO
        Public SessionID As Integer
        ''' <summary>
        ''' LPTStr makes PtrToStructure copy the station name into a managed string, which is why
        ''' EnumerateWTSSessions can free the native array before it shows the names.
        ''' </summary>
        <MarshalAs(UnmanagedType.LPTStr)> _
        Public pWinStationName As String
        Public state As Integer
    End Structure

    ''' <summary>
    ''' Info class numbers for WTSQuerySessionInformation. EnumerateWTSSessionInfo loops over the
    ''' raw numbers 0 to 15 rather than these names, and stores each result at the index equal to
    ''' its class number.
    ''' </summary>
    Enum WTS_INFO_CLASS
        initprogram = &H1
        applicationname = &H2
        workingdirectory = &H3
        OEMid = &H4
        sessionid = &H5
        userName = &H6
        winStationName = &H7
        DomainName = &H8
        connectState = &H9
        ClientBuildNumber = &HA
        ClientName = &HB
        ClientDirectory = &HC
        ClientProductid = &HD
        ClientHardwareID = &HE
        ClientAddress = &HF
        ClientDisplay = &H10
        ClientProtocolType = &H11
    End Enum

    Private Structure bufftest
        Dim buffer As String
    End Structure

    ' missing from .NET structure definitions
    Enum WTS_CONFIG_CLASS
        ''' <summary>
        ''' Members carry no explicit values, so they number from 0 in declaration order, and that
        ''' integer is what reaches WTSSetUserConfig and WTSQueryUserConfig. Inserting a member
        ''' shifts every value after it.
        ''' </summary>
        WTSUserConfigInitialProgram
        WTSUserConfigWorkingDirectory
        WTSUserConfiginherititinitialProgram
        WTSUserConfigAllowLogonTermalServer
        WTSUserConfigTimeOUtSettingsConnections
        WTSUserConfigTimeoutSettingsDisconnections
        WTSUserConfigTimeoutSettingsidle
        WTSUserConfigDeviceClientDrives
        WTSUserConfigDeviceClientPrinters
        WTSUserConfigDeviceClientDefaultPrinters
        WTSUserConfigBrokenTimeoutSettings
        WTSUserConfigReconnnectSettings
        WTSUserConfigModemCallbackSettings
        WTSUserCOnfigModemCallbackPhoneNumber
        WTSUserConfigShadowingSettings
        ''' <summary>
        ''' Value 15, the class hard-coded by SetProfilePathForUser and GetProfilePathForUser.
        ''' </summary>
        WTSUserCOnfigTerminalServerProfilePath
        WTSUserConfigTerminalServerHomeDir
        WTSUserConfigTerminalServerHomeDirDrive
        WTSUserConfigTerminalServerRemoteHomeDir
    End Enum
#End Region

#Region "WTSD Views"


#End Region

#Region "Control Code"

    ''' <summary>
    ''' Raised once per server name found by EnumerateServers, in the order the native array lists
    ''' them.
    ''' </summary>
    Public Event showservs(ByVal Name As String)
    ''' <summary>
    ''' Raised once per EnumerateWTSSessionInfo call, carrying the strings stored for info classes
    ''' 5, 7, 10 and 11 in that order. A slot stays Nothing when its query returned zero bytes.
    ''' </summary>
    Public Event showdata(ByVal user As String, ByVal domain As String, ByVal c As String, ByVal d As String)

    ''' <summary>
    ''' A String constant holding Nothing, so passing it to the WTS calls gives a null server name.
    ''' </summary>
    Public Const WTS_CURRENT_SERVER_NAME As String = Nothing
    ' DsGetDcName  API call const
    ' Bit masks for DsGetDcName:
    Private Const DS_FORCE_REDISCOVERY As Integer = &H1
    ''' <summary>
    ''' Flag bits combined into the Flags argument of DsGetDcName. GetDomDCName and GetDCName pass
    ''' DS_DIRECTORY_SERVICE_REQUIRED alone.
    ''' </summary>
    Private Const DS_DIRECTORY_SERVICE_REQUIRED As Integer = &H10
    Private Const DS_DIRECTORY_SERVICE_PREFERRED As Integer = &H20
    Private Const DS_GC_SERVER_REQUIRED As Integer = &H40
    Private Const DS_PDC_REQUIRED As Integer = &H80
    Private Const DS_BACKGROUND_ONLY As Integer = &H100
    Private Const DS_IP_REQUIRED As Integer = &H200
    Private Const DS_KDC_REQUIRED As Integer = &H400
    Private Const DS_TIMESERV_REQUIRED As Integer = &H800
    Private Const DS_WRITABLE_REQUIRED As Integer = &H1000
    Private Const DS_GOOD_TIMESERV_PREFERRED As Integer = &H2000
    Private Const DS_AVOID_SELF As Integer = &H4000
    Private Const DS_ONLY_LDAP_NEEDED As Integer = &H8000
    Private Const DS_IS_FLAT_NAME As Integer = &H10000
    Private Const DS_IS_DNS_NAME As Integer = &H20000
    Private Const DS_RETURN_DNS_NAME As Integer = &H40000000
    ''' <summary>
    ''' Bit 31 as an Integer literal. &amp;H80000000 is negative in VB, but it passes the same
    ''' 32-bit pattern to DsGetDcName. GetDomFlatName uses it to ask for the flat form of the domain
    ''' name.
    ''' </summary>
    Private Const DS_RETURN_FLAT_NAME As Integer = &H80000000

    ''' <summary>
    ''' Takes a domain name string instead of a server handle. A nonzero return means success, and
    ''' ppSessionInfo then holds a WTS-allocated array that EnumerateServers frees with
    ''' WTSFreeMemory.
    ''' </summary>
    <DllImport("wtsapi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function WTSEnumerateServers(ByVal hServer As String, ByVal Reserved As Integer, ByVal Version As Integer, ByRef ppSessionInfo As IntPtr, ByRef pCount As Integer) As Integer
    End Function

    ''' <summary>
    ''' Runs DsGetDcName against the local computer name with DS_RETURN_FLAT_NAME set and returns
    ''' the DomainName field of the result. For a DNS-style domain, the answer therefore comes back
    ''' in flat NetBIOS form.
    ''' </summary>
    Public Function GetDomFlatName(ByVal DomainName As String) As String
        Dim localname As String = SystemInformation.ComputerName
        Dim domle As DOMAIN_CONTROLLER_INFO
        Dim domvoid As System.Guid
        Dim sitename As String = String.Empty
        Dim result As Integer
        Dim buffer As IntPtr

        ' An exception from the call, such as the entry point not being found, is shown in a
        ' message box and turned into String.Empty.
        Try
            result = DsGetDcName(localname, DomainName, domvoid, sitename, DS_RETURN_FLAT_NAME, buffer)
        Catch ex As Exception
            MessageBox.Show("DSGetDCName is not supported:" & ex.Message)
            Return String.Empty
        End Try
        ' Zero is the success code. Only then does buffer point to a block that must be copied and
        ' freed.
        If result = 0 Then
            domle = DirectCast(Marshal.PtrToStructure _
                    (buffer, GetType(DOMAIN_CONTROLLER_INFO)), DOMAIN_CONTROLLER_INFO)
            ' The block belongs to netapi32 and is released here, after PtrToStructure has already
            ' copied the strings out.
            NetApiBufferFree(buffer)
            Return domle.DomainName
        Else

        End If
    End Function

    ''' <summary>
    ''' Same sequence as GetDomFlatName, but with DS_DIRECTORY_SERVICE_REQUIRED, and it returns the
    ''' controller's name instead of the domain name.
    ''' </summary>
    Public Function GetDomDCName(ByVal DomainName As String) As String
        Dim localname As String = SystemInformation.ComputerName
        Dim domle As DOMAIN_CONTROLLER_INFO
        Dim domvoid As System.Guid
        Dim sitename As String = String.Empty
        Dim result As Integer
        Dim buffer As IntPtr

        Try
            result = WTSD.DsGetDcName(localname, DomainName, domvoid, sitename, DS_DIRECTORY_SERVICE_REQUIRED, buffer)
        Catch ex As Exception
            MessageBox.Show("DSGetDCName is not supported:" & ex.Message)
            Return String.Empty
        End Try
        If result = 0 Then
            domle = DirectCast(Marshal.PtrToStructure _
                    (buffer, GetType(DOMAIN_CONTROLLER_INFO)), DOMAIN_CONTROLLER_INFO)
            NetApiBufferFree(buffer)
            Return domle.DomainControllerName
        Else

        End If
    End Function


    ''' <summary>
    ''' Works like GetDomDCName but passes Nothing as the computer name and has no Try, so
    ''' exceptions from the call reach the caller. Any nonzero status yields an empty string.
    ''' </summary>
    Public Function GetDCName(ByVal Domain As String) As String
        Dim dc As DOMAIN_CONTROLLER_INFO
        Dim buffer As IntPtr
        Dim cGuid As System.Guid
        Dim iret As Integer
        Dim strComputer As String = Nothing
        Dim sitename As String = Nothing
        iret = DsGetDcName(strComputer, Domain, cGuid, sitename, DS_DIRECTORY_SERVICE_REQUIRED, buffer)

        If iret = 0 Then
            dc = DirectCast(Marshal.PtrToStructure(buffer, _
                                               GetType(DOMAIN_CONTROLLER_INFO)), DOMAIN_CONTROLLER_INFO)
            NetApiBufferFree(buffer)
            Return dc.DomainControllerName
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Convenience overload that opens the handle with a null server name.
    ''' </summary>
    Private Shared Function OpenServerHandle() As IntPtr
        Return OpenServerHandle(CType(Nothing, String))
    End Function

    ''' <summary>
    ''' A zero handle becomes an exception carrying the Win32 error code, read right away because
    ''' WTSOpenServer is declared with SetLastError. The caller owns the returned handle and must
    ''' pass it to WTSCloseServer.
    ''' </summary>
    Private Shared Function OpenServerHandle(ByVal Server As String) As IntPtr
        Dim hServer As IntPtr = WTSOpenServer(Server)

        If hServer = IntPtr.Zero Then
            Throw New Exception(String.Format("WTSOpenServer error. Error Code: {0}.", _
                Marshal.GetLastWin32Error()))
        End If

        Return hServer
    End Function


    ''' <summary>
    ''' Writes an integer setting through the ANSI WTSSetUserConfigA entry. The value is wrapped in
    ''' an IntPtr, passed by reference, with a byte count of 4. Only a return of exactly 1 counts as
    ''' success; anything else, or an exception, shows a message box and returns False boxed as
    ''' Object.
    ''' </summary>
    Shared Function SetTSProfileInt(ByVal Servername As String, ByVal Uname As String, _
                            ByVal configclass As WTS_CONFIG_CLASS, ByVal value As Integer) As Object

        Dim T_Servname As String = Servername
        Dim T_uname As String = Uname
        Dim T_value As Integer = value
        Dim L As Integer = Len(T_value)
        Dim LB As Integer = Len(T_value)
        Dim P As IntPtr = New IntPtr(T_value)
        Try
            If WTSSetUserConfigInt2(T_Servname, T_uname, configclass, _
                    P, 4) <> 1 Then
                MsgBox("Error setting " & configclass.ToString & "  for user " & Uname & " " & Err.LastDllError)
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox("Error setting " & configclass.ToString & " for user " & Uname & " " & ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Same as SetTSProfileInt, but it passes the Integer itself by reference through
    ''' WTSSetUserConfigInt3, so the native side receives the address of the 4-byte value. For
    ''' example, value 1 arrives as the DWORD 1.
    ''' </summary>
    Shared Function SetTSProfileIntT(ByVal Servername As String, ByVal Uname As String, _
                           ByVal configclass As WTS_CONFIG_CLASS, ByVal value As Integer) As Object
        Dim T_Servname As String = Servername
        Dim T_uname As String = Uname
        Dim T_value As Integer
        ' Val of an Integer gives back the same number, so T_intvalue equals value.
        Dim T_intvalue As Integer = CInt(Val(value))
        T_value = value

        Dim L As Integer = Len(T_value)
        Dim LB As Integer = Len(T_value)
        Dim P As IntPtr = New IntPtr(T_value)
        Try
            If WTSSetUserConfigInt3(T_Servname, T_uname, configclass, _
                    T_intvalue, 4) <> 1 Then
                MsgBox("Error setting " & configclass.ToString & "  for user " & Uname & " " & Err.LastDllError)
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox("Error setting " & configclass.ToString & " for user " & Uname & " " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes a string setting through the Auto-charset WTSSetUserConfig. CInt turns the Boolean
    ''' result into 0 for False and -1 for True, so only 0 is treated as failure. L is the length in
    ''' characters.
    ''' </summary>
    Shared Function SetTSProfileString(ByVal Servername As String, ByVal Uname As String, _
                                ByVal configclass As WTS_CONFIG_CLASS, ByVal value As String) As Object
        Dim T_Servname As String = Servername
        Dim T_uname As String = Uname
        Dim T_value As String = value
        Dim L As Integer = T_value.Length    ' need to offset as 1 byte = 2 Bytes of unicode data i.e. nullchar.
        Dim q As Integer
        Try
            q = CInt(WTSSetUserConfig(T_Servname, T_uname, configclass, _
                                T_value, L))

            If q = 0 Then
                MsgBox("Error setting " & configclass.ToString & "  for user " & Uname & " " & Err.LastDllError)
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox("Error setting " & configclass.ToString & " for user " & Uname & " " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same path as SetTSProfileString with the class fixed to the profile path (15). It returns a
    ''' Boolean instead of an Object.
    ''' </summary>
    Public Shared Function SetProfilePathForUser(ByVal Servername As String, ByVal Uname As String, _
                                                ByVal ProfPath As String) As Boolean

        Dim T_Servname As String = Servername
        Dim T_uname As String = Uname
        Dim T_ProfilePath As String = ProfPath
        Dim L As Integer = T_ProfilePath.Length  ' need to offset as 1 byte = 2 Bytes of unicode data i.e. nullchar.
        Dim q As Integer
        Try
            q = CInt(WTSSetUserConfig(T_Servname, T_uname, _
                WTS_CONFIG_CLASS.WTSUserCOnfigTerminalServerProfilePath, _
                                T_ProfilePath, L))
            If q = 0 Then
                MsgBox("Error setting profilepath for user " & Uname & " " & Err.LastDllError)
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox("Error setting profilepath for user " & Uname & " " & ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Reads a numeric setting: buff receives a WTS-allocated block and L its size in bytes. Up to
    ''' four 32-bit values are copied out, and only the first is returned. For example, L = 4 copies
    ''' one integer, while any L below 4 makes L \ 4 zero, so nothing is copied and 0 is returned.
    ''' </summary>
    Shared Function GetTSProfileWord(ByVal Servname As String, ByVal Uname As String, _
                                ByRef ClassName As WTS_CONFIG_CLASS) As Integer
        ' gets profile settings using Flags enums for values
        Dim q As Integer
        Dim buff As IntPtr
        Dim L As Integer
        Dim t(3) As Integer
        Try
            q = CInt(WTSQueryUserConfigIO(Servname, Uname, ClassName, buff, L))
            System.Runtime.InteropServices.Marshal.Copy(buff, t, 0, Math.Min(L \ 4, t.Length))
            ' The block belongs to WTS and is freed once the values are in t.
            WTSFreeMemory(buff)
            Return t(0)
        Catch ex As Exception
            ' After an exception the function ends without a Return, so VB yields the default 0.
            ' The buffer is freed only when its address is positive.
            If buff.ToInt32 > 0 Then WTSFreeMemory(buff)
        End Try
    End Function

    Shared Function GetTSProfileBool(ByVal Servname As String, ByVal Uname As String, _
                                 ByRef ClassName As WTS_CONFIG_CLASS) As Boolean
        Dim buff As IntPtr
        Dim L As Integer
        If WTSQueryUserConfig(Servname, Uname, ClassName, buff, L) Then
            ' The first 4 bytes are read before the buffer is freed. A failed query falls through
            ' the empty Else, so the function returns the default False.
            Dim v As Integer = Marshal.ReadInt32(buff)
            WTSFreeMemory(buff)
            ' The setting comes back as a DWORD, so any non-zero value reads as True.
            Return v <> 0
        Else

        End If
    End Function

    ''' <summary>
    ''' PtrToStringAuto copies the text up to the first null before the buffer is freed. A failed
    ''' query leaves the function returning Nothing.
    ''' </summary>
    Shared Function GetTSProfileString(ByVal Servname As String, ByVal Uname As String, _
                       ByVal ClassName As WTS_CONFIG_CLASS) As String
        Dim buff As IntPtr
        Dim L As Integer
        Dim s As String
        If WTSQueryUserConfig(Servname, Uname, ClassName, buff, L) Then
            s = Marshal.PtrToStringAuto(buff)
            WTSFreeMemory(buff)
            Return s
        Else

        End If
    End Function

    ''' <summary>
    ''' GetTSProfileString with the class fixed to the profile path. It returns Nothing when the
    ''' query fails.
    ''' </summary>
    Public Shared Function GetProfilePathForUser(ByVal servname As String, ByVal Uname As String) As String
        Dim buff As IntPtr
        Dim L As Integer
        Dim s As String
        If WTSQueryUserConfig(servname, Uname, WTS_CONFIG_CLASS.WTSUserCOnfigTerminalServerProfilePath, _
                                            buff, L) Then
            s = Marshal.PtrToStringAuto(buff)
            WTSFreeMemory(buff)
            Return s
        Else

        End If
    End Function


    ''' <summary>
    ''' Opens a handle to host and asks for version 1 session records. It copies each record into a
    ''' managed array, frees the native array, shows one message box per session, closes the handle
    ''' and returns the array. On failure the handle is closed before the exception is thrown.
    ''' </summary>
    Public Shared Function EnumerateWTSSessions(ByVal host As String) As WTS_SESSION_INFO()
        Dim sessioncount As Integer
        Dim ppSessions As IntPtr
        Dim si_size As Integer = Marshal.SizeOf(GetType(WTS_SESSION_INFO))
        Dim i As Integer
        Dim si() As WTS_SESSION_INFO
        Dim hserver As IntPtr = OpenServerHandle(host)

        If WTSEnumerateSessions(hserver, 0, 1, ppSessions, sessioncount) = 0 Then
            ' The error code is captured before WTSCloseServer, since that call can overwrite the
            ' last error.
            Dim errCode As Integer = Marshal.GetLastWin32Error()
            WTSCloseServer(hserver)
            Throw New Exception(String.Format("EnumerateWTSSessions error. Error Code: {0}.", _
                errCode))
        End If
        If sessioncount > 0 Then
            ReDim si(sessioncount - 1)
            For i = 0 To si.Length - 1
                ' Record i sits at base + si_size * i. With three sessions, the reads start at
                ' offsets 0, si_size and 2 * si_size from a base taken as a 32-bit integer.
                Dim itemPtr As New IntPtr(ppSessions.ToInt32 + si_size * i)
                si(i) = DirectCast(Marshal.PtrToStructure(itemPtr, _
                GetType(WTS_SESSION_INFO)), WTS_SESSION_INFO)
            Next
        End If

        ' Freed before the message boxes because PtrToStructure has already copied every field,
        ' including the station name.
        WTSFreeMemory(ppSessions)

        For i = 0 To si.Length - 1
            MessageBox.Show(String.Format("Name: {0}{3}SessionID: {1}{3}State: {2}", _
                   si(i).pWinStationName, si(i).SessionID, si(i).state, Environment.NewLine))
        Next
        WTSCloseServer(hserver)
        Return si
    End Function


    ''' <summary>
    ''' Enumerates servers through WTSEnumerateServers and raises showservs for each name instead of
    ''' returning a collection.
    ''' </summary>
    Public Sub EnumerateServers(ByVal Host As String)
        Dim count As Integer
        Dim i As Integer
        Dim ppdata As IntPtr
        Dim ppd As Integer
        Dim hservname As String

        ' Len gives 0 for both an empty string and Nothing. Either one is replaced by a string
        ' holding a single null char, which the native side reads as an empty string.
        If Len(Host) = 0 Then
            hservname = Chr(0)
        Else
            hservname = Host
        End If

        ' Zero means failure, and the Win32 error code goes into the exception.
        If WTSEnumerateServers(hservname, 0, 1, ppdata, count) = 0 Then
            Throw New Exception(String.Format("WTSEnumerateServers error. Error Code: {0}.", _
                Marshal.GetLastWin32Error()))
        End If
        ' Walks the array with a 32-bit address advanced by 4 bytes per record, the size of
        ' WTS_SERVER_INFO. With count = 3, records are read at base, base + 4 and base + 8.
        ppd = ppdata.ToInt32
        For i = 0 To count - 1
            Dim ador As IntPtr = New IntPtr(ppd)
            Dim si As WTS_SERVER_INFO = DirectCast(Marshal.PtrToStructure(ador, GetType(WTS_SERVER_INFO)), WTS_SERVER_INFO)
            ' Second dereference: the record holds only a pointer, and the name is read from where
            ' it points.
            ador = New IntPtr(si.pServername)
            Dim s As String = Marshal.PtrToStringAuto(ador)
            ' readd serv to list

            RaiseEvent showservs(s)

            ppd += 4
        Next
        ' Every name was already copied into a managed string, so the array is released once after
        ' the loop.
        WTSFreeMemory(ppdata)
    End Sub


    ''' <summary>
    ''' Queries info classes 0 to 15 for session sessid on Host and keeps a string copy of each
    ''' non-empty result at the index of its class. It then raises showdata with four of them. The
    ''' handle is closed on both the error path and the normal path.
    ''' </summary>
    Public Sub EnumerateWTSSessionInfo(ByVal Host As String, _
        ByVal sessid As Integer)
        Dim len As Integer
        Dim hServer As IntPtr
        Dim buffptr As IntPtr
        Dim i As Integer
        Dim itemvalue(16) As String
        hServer = OpenServerHandle(Host)
        Dim j As Integer = 15
        For i = 0 To 15

            ' j mirrors i and is the class number the query receives.
            j = i
            If WTSQuerySessionInformation( _
            hServer, sessid, j, buffptr, len) = 0 _
            Then
                Dim errCode As Integer = Marshal.GetLastWin32Error()
                WTSCloseServer(hServer)
                Throw New Exception(String.Format _
                ("WTSQuerySessionInfo error. Error Code: {0}.", _
                errCode))
            End If
            ' Each result, numeric ones included, is read as text with PtrToStringAuto. A zero
            ' length leaves the slot Nothing.
            If len > 0 Then
                Dim s As String = Marshal.PtrToStringAuto(buffptr)
                itemvalue(i) = s
            End If
            ' Freed on every pass, whether or not anything was read, because each successful query
            ' hands back its own buffer.
            WTSFreeMemory(buffptr)
        Next
        RaiseEvent showdata(itemvalue(5), itemvalue(7), _
            itemvalue(10), itemvalue(11))

        WTSCloseServer(hServer)
    End Sub


    ''' <summary>
    ''' Auto charset with SetLastError, so the string value is marshaled in the platform's native
    ''' character set and the error code is kept after a failure.
    ''' </summary>
    <DllImport("wtsapi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function WTSSetUserConfig( _
    ByVal pServerName As String, ByVal pUserName As  _
    String, ByVal WTSConfigClass As Integer, ByVal _
    pBuffer As String, ByVal pBytes As Integer) As Boolean
    End Function

    Private Declare Auto Function WTSSetUserConfigInt Lib "wtsapi32.dll" Alias "WTSSetUserConfigA" ( _
    ByVal pServerName As String, ByVal pUserName As  _
    String, ByVal WTSConfigClass As Integer, _
    ByVal pBuffer As Integer, ByVal pBytes As Integer) As Integer

    ''' <summary>
    ''' A plain Declare without Auto marshals strings as ANSI, matching the WTSSetUserConfigA entry
    ''' named in the alias. pBuffer is a ByRef IntPtr, so the native side gets the address of the
    ''' slot holding the value.
    ''' </summary>
    Private Declare Function WTSSetUserConfigInt2 Lib "wtsapi32.dll" _
    Alias "WTSSetUserConfigA" (ByVal pServerName As String, _
    ByVal pUserName As String, ByVal WTSConfigClass As _
    Integer, ByRef pBuffer As IntPtr, ByVal pBytes As  _
    Integer) As Integer

    ''' <summary>
    ''' Like WTSSetUserConfigInt2, but the buffer is a ByRef Integer; used by SetTSProfileIntT.
    ''' </summary>
    Private Declare Function WTSSetUserConfigInt3 Lib "wtsapi32.dll" _
    Alias "WTSSetUserConfigA" (ByVal pServerName As String, _
    ByVal pUserName As String, ByVal WTSConfigClass As _
    Integer, ByRef pBuffer As Integer, ByVal pBytes As  _
    Integer) As Integer

    ''' <summary>
    ''' Fills buffptr with a WTS-allocated block for one info class and buffcount with its byte
    ''' size. A zero return means failure.
    ''' </summary>
    Private Declare Auto Function WTSQuerySessionInformation Lib _
    "wtsapi32.dll" (ByVal hServer As IntPtr, ByVal sessid As  _
    Integer, ByVal zclass As Integer, _
    ByRef buffptr As IntPtr, ByRef buffcount As  _
    Integer) As Integer

    <DllImport("wtsapi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function WTSOpenServer(ByVal pServerName As String) As IntPtr
    End Function

    ' following should return buff length AND pointer to string value
    Private Declare Auto Function WTSQueryUserConfigI Lib "wtsapi32.dll" Alias "WTSQueryUserConfig" ( _
       ByVal pServerName As String, ByVal pUserName As String, _
       ByVal WTSConfigClass As Integer, ByRef ppBuffer As Integer, _
       ByRef pBytesReturned As Integer) As Boolean

    Private Declare Auto Function WTSQueryUserConfigIO Lib "wtsapi32.dll" Alias "WTSQueryUserConfig" ( _
       ByVal pServerName As String, ByVal pUserName As String, _
       ByVal WTSConfigClass As Integer, ByRef ppBuffer As IntPtr, _
       ByRef pBytesReturned As Integer) As Boolean


    Private Declare Auto Function WTSQueryUserConfigDWORD Lib "wtsapi32.dll" ( _
       ByVal pServerName As String, ByVal pUserName As String, _
       ByVal WTSConfigClass As Integer, ByRef ppBuffer As Integer, _
       ByRef pBytesReturned As Integer) As Boolean

    ''' <summary>
    ''' Main query used by the Bool, String and profile path readers. On success, ppBuffer must be
    ''' released with WTSFreeMemory.
    ''' </summary>
    Private Declare Auto Function WTSQueryUserConfig Lib "wtsapi32.dll" ( _
            ByVal pServerName As String, _
            ByVal pUserName As String, _
            ByVal WTSConfigClass As Integer, _
            ByRef ppBuffer As IntPtr, _
            ByRef pBytesReturned As Integer) As Boolean

    <DllImportAttribute("wtsapi32.dll", SetLastError:=True)> _
    Private Shared Function OWTSQueryUserConfig( _
        ByVal pServerName As String, _
        ByVal pUserName As String, _
        ByVal WTSConfigClass As Integer, _
        ByRef ppBuffer As IntPtr, _
        ByRef pBytesReturned As Integer) As Boolean
    End Function


    ''' <summary>
    ''' Takes an open server handle. EnumerateWTSSessions passes 0 as reserved and 1 as version.
    ''' </summary>
    Private Declare Auto Function WTSEnumerateSessions Lib "wtsapi32.dll" ( _
        ByVal hServer As IntPtr, _
        ByVal Reserved As Integer, _
        ByVal Version As Integer, _
        ByRef ppSessionInfo As IntPtr, _
        ByRef pCount As Integer) As Integer

    ''' <summary>
    ''' Releases the blocks handed back by the WTS query and enumerate calls.
    ''' </summary>
    <DllImport("wtsapi32.dll")> _
       Private Shared Sub WTSFreeMemory(ByVal pMemory As IntPtr)
    End Sub

    ''' <summary>
    ''' Releases the block from DsGetDcName, which comes from netapi32 and so is freed by its own
    ''' routine rather than WTSFreeMemory.
    ''' </summary>
    Private Declare Function NetApiBufferFree Lib "netapi32" _
      (ByVal Buffer As IntPtr) As Integer
    ' DSGetDCName
    Public Declare Auto Function DsGetDcName Lib "netapi32" (ByVal ComputerName As String, _
        ByVal DomainName As String, ByRef DomainGuid As System.Guid, _
        ByVal SiteName As String, ByVal Flags As Int32, _
        ByRef DomainControllerInfo As IntPtr) As Integer

    Public Declare Auto Function oDsGetDCName Lib "netapi32" Alias "DsGetDcNameA" (ByVal Computername As String, _
    ByVal Domainname As String, _
    ByRef Domainguid As System.Guid, _
    ByVal Sitename As String, ByVal Flags As Integer, _
    ByRef DomainControllerInfo As DOMAIN_CONTROLLER_INFO) As Integer

    ''' <summary>
    ''' Closes a handle from OpenServerHandle. The two methods that open one call it on both their
    ''' success and error paths.
    ''' </summary>
    <DllImportAttribute("wtsapi32.dll", SetLastError:=True)> _
    Private Shared Function WTSCloseServer(ByVal hServer As IntPtr) As Int32
    End Function


#End Region


End Class
