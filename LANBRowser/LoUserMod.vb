Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Module LoUserMod
    Friend LoUserForm As frmLoUser
    Public loShowTermServTabs As Boolean
    ''' <summary>
    ''' RAS_USER_0 of mprapi.h: privilege flags and the callback number (WCHAR[129]), as RAS_USER_1
    ''' without its second flags byte. The field order fixes the unmanaged layout that
    ''' Marshal.SizeOf and PtrToStructure use; reordering the fields changes what is read.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Public Structure RAS_USER_0
        Dim bfPrivilege As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=129)> Dim szphonenumber As String
    End Structure
    ''' <summary>
    ''' Each flag is a distinct power of two, so they can be combined in bfPrivilege.
    ''' </summary>
    Public Const RASPRIV_NoCallback As Integer = 1
    Public Const RASPRIV_AdminSetCallback As Integer = 2
    Public Const RASPRIV_CallerSetCallback As Integer = 4
    Public Const RASPRIV_DialinPrivilege As Integer = 8
    ' Buffer length for the PDC name returned by MprAdminGetPDCServer (MAX_COMPUTERNAME_LENGTH + 3).
    Private Const PDC_NAME_BUFLEN As Integer = 18

    Private Declare Unicode Function MprAdminUserSetInfo Lib "mprapi.dll" (<MarshalAs(UnmanagedType.LPWStr)> ByVal acctsvr As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal zuser As String, <MarshalAs(UnmanagedType.U4)> ByVal dlevel As Integer, ByVal prasset As IntPtr) As Int32
    Private Declare Auto Function MprAdminGetPDCServer Lib "mprapi.dll" (ByVal acctdmn As String, ByVal lpszserver As String, ByVal rserv As String) As Int32
    Private Declare Unicode Function MprAdminUserGetInfo Lib "mprapi.dll" (<MarshalAs(UnmanagedType.LPWStr)> ByVal acctsvr As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal zuser As String, <MarshalAs(UnmanagedType.U4)> ByVal dlevel As Integer, ByVal prasset As IntPtr) As Int32

    '#####################GLOBAL FUNCTIONS

    Public Function loSetDialInPerms(ByVal zdom As String, ByVal zusr As String, ByRef NewSettings As RAS_USER_1) As Integer
        Dim estruct As RAS_USER_1
        Dim zfac As String 'pdc name for acctdmn
        Dim zserv As String 'pdc name for lpszserver
        Dim zuser As String
        Dim zdlevel As Integer = 1
        Dim pras_asset As IntPtr ' pointer  desc for the hglobal memory allocation
        Dim zsvr As String 'domain controller
        Dim zx As Integer

        zuser = zusr

        'get the primary domain controller
        If Mid(zdom, 1, 2) <> "\\" Then 'its a domain name to the user
            ' looking for domain but no info of a pdc
            Dim wtsi As New WTS
            ' A zdom without a leading "\\" is treated as a domain name and resolved to a domain
            ' controller first.
            zsvr = wtsi.GetDomDCName(zdom)
            If zsvr.Length = 0 Then
                MsgBox("GetDialinPerms2:Unable to Find Domain Controller for " & zdom)
                Return 0
            End If
            zserv = Space(PDC_NAME_BUFLEN)
            zx = MprAdminGetPDCServer(zdom, Nothing, zserv)
            If zx = 0 Then
                ' On success the name ends at the first null, and the buffer is cut
                ' there.
                zserv = Mid(zserv, 1, InStr(zserv & vbNullChar, vbNullChar) - 1)
            End If
        Else
            ' A "\\" prefix marks zdom as a server name.
            zserv = Space(PDC_NAME_BUFLEN) 'received domain name pdc
            zsvr = String.Empty
            zx = MprAdminGetPDCServer(zsvr, zdom, zserv)
            If zx = 0 Then zserv = Mid(zserv, 1, InStr(zserv & vbNullChar, vbNullChar) - 1)
        End If
        'model the incoming structure
        estruct = NewSettings
        Try

            pras_asset = Marshal.AllocHGlobal(Marshal.SizeOf(estruct))
            ' False is passed because the newly allocated block holds no earlier structure whose
            ' contents would need releasing.
            Marshal.StructureToPtr(estruct, pras_asset, False)
            zx = MprAdminUserSetInfo(zserv, zuser, zdlevel, pras_asset)
            Marshal.FreeHGlobal(pras_asset)

            ' zx is returned, so 0 means the permissions were set.
            Return zx
        Catch ex As Exception
            MsgBox("Error " & ex.Message & " getting dial-in permissions")
            Return 1
        End Try
    End Function
    Public Function loGetDialInPerms2(ByVal zdom As String, ByVal zusr As String) As RAS_USER_1
        Dim gstruct As RAS_USER_1
        'RASUSER_0 constants passed as library calls
        Dim zfac As String 'pdc name for acctdmn
        Dim zserv As String 'pdc name for lpszserver
        Dim zuser As String
        ' Level 1 makes the API read and write the RAS_USER_1 layout.
        Dim zdlevel As Integer = 1
        Dim pras_asset As IntPtr ' pointer  desc for the hglobal memory allocation
        Dim zsvr As String 'domain controller
        Dim zx As Int32
        Dim zphone As String

        zuser = zusr

        'get the primary domain controller
        If Mid(zdom, 1, 2) <> "\\" Then 'its a domain name to the user
            ' looking for domain but no info of a pdc
            Dim wtsi As New WTS
            zsvr = wtsi.GetDomDCName(zdom)
            If zsvr.Length = 0 Then
                MsgBox("GetDialinPerms2:Unable to Find Domain Controller for " & zdom)
                Return gstruct
            End If
            ' first param will be a domain name
            zserv = Space(PDC_NAME_BUFLEN)
            zx = MprAdminGetPDCServer(zdom, Nothing, zserv)
            If zx = 0 Then zserv = Mid(zserv, 1, InStr(zserv & vbNullChar, vbNullChar) - 1)
        Else
            zserv = Space(PDC_NAME_BUFLEN) 'received domain name pdc
            zsvr = String.Empty
            zx = MprAdminGetPDCServer(zsvr, zdom, zserv)
            If zx = 0 Then zserv = Mid(zserv, 1, InStr(zserv & vbNullChar, vbNullChar) - 1)
        End If
        'GET PRIVILEGE FROM COMPUTER DOMAIN
        Try

            pras_asset = Marshal.AllocHGlobal(Marshal.SizeOf(gstruct))
            zx = MprAdminUserGetInfo(zserv, zuser, zdlevel, pras_asset)
            If zx <> 0 Then
                Marshal.FreeHGlobal(pras_asset)
                MsgBox("Error " & zx & " getting dial-in permissions")
                Return gstruct
            End If
            ' The structure must be read out of the buffer before FreeHGlobal releases it.
            gstruct = Marshal.PtrToStructure(pras_asset, GetType(RAS_USER_1))
            Marshal.FreeHGlobal(pras_asset)
            zphone = gstruct.szphonenumber
            Return gstruct
        Catch ex As Exception
            ' If an exception is caught, the function ends without a Return and gives back a
            ' default RAS_USER_1.
            MsgBox("Error " & ex.Message & " getting dial-in permissions")
        End Try
    End Function
    '*************************************
    '*** routine attempts to get the metabdate
    '*************************************
    Public Function loGetDialInPerms(ByVal zdom As String, ByVal zusr As String) As loUserMod.RAS_USER_0
        Dim gstruct As RAS_USER_0
        Dim zbio As String
        Dim zb As Integer
        Dim zc As Integer
        Dim zphone As String
        Dim pras_asset As IntPtr 'pointer desc for hglobal memory alloc
        Dim zsvr As String
        Dim zuser As String
        ' Level 0 makes the API read the RAS_USER_0 layout.
        Dim zdlevel As Integer = 0

        zuser = zusr

        'get the primary domain controller
        If Mid(zdom, 1, 2) <> "\\" Then 'its a domain name to the user
            ' looking for domain but no info of a pdc
            Dim wtsi As New WTS
            zsvr = wtsi.GetDomDCName(zdom)
            If zsvr.Length = 0 Then
                MsgBox("GetDialinPerms:Unable to Find Domain Controller for " & zdom)
                Return gstruct
            End If
            ' first param will be a domain name
            zphone = Space(PDC_NAME_BUFLEN)
            zc = MprAdminGetPDCServer(zdom, Nothing, zphone)
            If zc = 0 Then zphone = Mid(zphone, 1, InStr(zphone & vbNullChar, vbNullChar) - 1)
        Else
            ' Removes the leading "\\", so "\\SRV1" becomes "SRV1".
            zphone = Mid(zdom, 3, Len(zdom))
            zsvr = ""
            zc = MprAdminGetPDCServer(zsvr, zphone, zphone)
        End If
        'GET PRIVILEGE
        pras_asset = Marshal.AllocHGlobal(Marshal.SizeOf(gstruct))
        zc = MprAdminUserGetInfo(zphone, zuser, zdlevel, pras_asset)
        If zc <> 0 Then
            Marshal.FreeHGlobal(pras_asset)
            MsgBox("Error " & zc & " getting dial-in permissions")
            Return gstruct
        End If
        gstruct = Marshal.PtrToStructure(pras_asset, GetType(RAS_USER_0))
        Marshal.FreeHGlobal(pras_asset)
        zbio = ""
        zb = 2
        ' Takes every second character from position 2 until the end or the first null; for
        ' example "a1b2" gives "12".
        Do Until zb > Len(gstruct.szphonenumber) OrElse Mid(gstruct.szphonenumber, zb, 1) = vbNullChar
            zbio = zbio & Trim(Mid(gstruct.szphonenumber, zb, 1))
            zb = zb + 2
        Loop
        Return gstruct


    End Function
    ' check terveserv
    Private Function loIsTermServRunning(ByVal Devname As String) As Boolean
        Dim subkey As String = "SYSTEM\CurrentControlSet\Services\TermService"
        Dim skey As Microsoft.Win32.RegistryKey
        Dim mainkey As Microsoft.Win32.RegistryKey
        Try
            ' An unreachable machine or refused remote registry access throws here and ends in
            ' False.
            mainkey = Microsoft.Win32.RegistryKey.OpenRemoteBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Devname)
            skey = mainkey.OpenSubKey(subkey, False)
            ' A missing TermService key leaves skey as Nothing, so GetValue throws and the Catch
            ' returns False. A present DisplayName shows the service is installed, not that it is
            ' started.
            Dim message As String = skey.GetValue("DisplayName")
            If message IsNot Nothing Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            If skey IsNot Nothing Then skey.Close()
            If mainkey IsNot Nothing Then mainkey.Close()
        End Try
    End Function
    Private Function loIsTermServRunningO(ByVal Devname As String) As Boolean
        Dim spdc As ActiveDs.IADsComputer

        Try
            spdc = GetObject("WinNT://" & Devname & ",computer")

            Dim zver As String = spdc.OperatingSystemVersion
            ' Val reads the leading number, so "5.0" gives 5 and returns False, while "5.2" gives
            ' 5.2 and continues.
            If Val(zver) <= 5 Then Return False ' prior to win 2000 server
        Catch ex As Exception
            ZAddtolog("ITSR: Unable to determine OS Version")
            Return False
        End Try
        Try
            Dim zsuite As String = IsTSInstalled(Devname, "Win32_OperatingSystem", "OSProductSuite")
            Dim Tserv As Integer = Val(zsuite)
            ' Only bit 16 of the suite value is tested: 272 (256+16) passes and 256 fails. A blank
            ' or non-numeric result gives Val 0, so the answer is False.
            If (Tserv And 16) = 16 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ZAddtolog("ITSR: Unable to determine OS Version")
            Return False
        End Try
    End Function
    Sub LoUsermain(ByVal UserStuff As String)
        'sets up form for listing user
        Dim DevArr() As String 'array of device names
        Dim UserForm As frmLoUser
        Dim dstuff As String
        dstuff = UserStuff
        ' Only the first "/"-separated field is used, so "PC1/user1" checks PC1. A string without
        ' "/" is used whole.
        DevArr = dstuff.Split("/")
        ShowTermServTabs = loIsTermServRunning(DevArr(0))
        UserForm = New frmLoUser
        UserForm.ShowDialog()

    End Sub
End Module
