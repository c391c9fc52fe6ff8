Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Domain user editing, as LoUserMod is for local users: DomUsermain opens frmDomUser for the user
''' in DomUserToModify; the dial-in permissions are read and written through the RAS admin API
''' (mprapi) on the domain's PDC. LogonToWorkStations and OtherPhoneStuff carry lists between
''' frmDomUser and its small dialogs (frmDomLogonTo, frmOtherPhone).
''' </summary>
Module DomUserMod
    ''' <summary>
    ''' The user's distinguished name (LDAP path without "LDAP://").
    ''' </summary>
    Public DomUserToModify As String = ""
    Public LogonToWorkStations As String = ""
    Public OtherPhoneStuff As String = ""
    Public ShowTermServTabs As Boolean

    ''' <summary>
    ''' RAS_USER_1 of mprapi.h: privilege flags, the callback number (WCHAR[129]) and the second
    ''' flags byte. LoUserMod uses the same structure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Public Structure RAS_USER_1
        Dim bfPrivilege As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=129)> Dim szphonenumber As String
        Dim bfPrivilege2 As Byte
    End Structure

    Private Declare Unicode Function MprAdminUserSetInfo Lib "mprapi.dll" (ByVal lpszServer As String, ByVal lpszUser As String, ByVal dwLevel As Integer, ByVal lpbBuffer As IntPtr) As Integer
    Private Declare Unicode Function MprAdminUserGetInfo Lib "mprapi.dll" (ByVal lpszServer As String, ByVal lpszUser As String, ByVal dwLevel As Integer, ByVal lpbBuffer As IntPtr) As Integer
    Private Declare Unicode Function MprAdminGetPDCServer Lib "mprapi.dll" (ByVal lpszDomain As String, ByVal lpszServer As String, ByVal lpszPDCServer As StringBuilder) As Integer

    ''' <summary>
    ''' zdom is a domain name, or a server name with a leading "\\". Returns "" when no PDC is found.
    ''' </summary>
    Private Function GetPDC(ByVal zdom As String) As String
        Dim pdc As New StringBuilder(257)
        Dim rc As Integer
        If Mid(zdom, 1, 2) = "\\" Then
            rc = MprAdminGetPDCServer(Nothing, zdom, pdc)
        Else
            rc = MprAdminGetPDCServer(zdom, Nothing, pdc)
        End If
        If rc <> 0 Then
            ZAddtolog("DomUserMod: no PDC for " & zdom & " " & ErrText(rc))
            Return ""
        End If
        Return pdc.ToString
    End Function

    Public Function GetDialInPerms2(ByVal zdom As String, ByVal zusr As String) As RAS_USER_1
        Dim gstruct As RAS_USER_1
        Dim pras_asset As IntPtr
        Dim zx As Integer
        Try
            Dim zserv As String = GetPDC(zdom)
            If zserv.Length = 0 Then
                MsgBox("GetDialinPerms2:Unable to Find Domain Controller for " & zdom)
                Return gstruct
            End If
            pras_asset = Marshal.AllocHGlobal(Marshal.SizeOf(gstruct))
            ' Level 1 makes the API read and write the RAS_USER_1 layout.
            zx = MprAdminUserGetInfo(zserv, zusr, 1, pras_asset)
            If zx = 0 Then gstruct = Marshal.PtrToStructure(pras_asset, GetType(RAS_USER_1))
            Marshal.FreeHGlobal(pras_asset)
            If zx <> 0 Then ZAddtolog("GetDialInPerms2: " & zusr & " " & ErrText(zx))
        Catch ex As Exception
            MsgBox("Error " & ex.Message & " getting dial-in permissions")
        End Try
        Return gstruct
    End Function

    ''' <summary>
    ''' Returns 0 when the settings were written, else the error number (1 on an exception).
    ''' </summary>
    Public Function SetDialInPerms(ByVal zdom As String, ByVal zusr As String, ByVal NewSettings As RAS_USER_1) As Integer
        Dim pras_asset As IntPtr
        Dim zx As Integer
        Try
            Dim zserv As String = GetPDC(zdom)
            If zserv.Length = 0 Then
                MsgBox("SetDialinPerms:Unable to Find Domain Controller for " & zdom)
                Return 1
            End If
            If NewSettings.szphonenumber Is Nothing Then NewSettings.szphonenumber = ""
            pras_asset = Marshal.AllocHGlobal(Marshal.SizeOf(NewSettings))
            Marshal.StructureToPtr(NewSettings, pras_asset, False)
            zx = MprAdminUserSetInfo(zserv, zusr, 1, pras_asset)
            Marshal.FreeHGlobal(pras_asset)
            Return zx
        Catch ex As Exception
            MsgBox("Error " & ex.Message & " setting dial-in permissions")
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Opens frmDomUser for the user with distinguished name UserStuff. The terminal services tabs
    ''' are shown when the user's domain (its DC= parts) has the TermService service installed.
    ''' </summary>
    Sub DomUsermain(ByVal UserStuff As String)
        DomUserToModify = UserStuff
        Dim dom As String = ""
        Dim part As String
        For Each part In UserStuff.Split(","c)
            If part.Trim.ToUpper.StartsWith("DC=") Then
                If dom.Length > 0 Then dom = dom & "."
                dom = dom & part.Trim.Substring(3)
            End If
        Next
        ShowTermServTabs = (dom.Length > 0) AndAlso IsTermServInstalled(dom)
        Dim UserForm As New frmDomUser
        UserForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' True when the remote registry of Devname holds the TermService service.
    ''' </summary>
    Private Function IsTermServInstalled(ByVal Devname As String) As Boolean
        Try
            Dim mainkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenRemoteBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Devname)
            Dim skey As Microsoft.Win32.RegistryKey = mainkey.OpenSubKey("SYSTEM\CurrentControlSet\Services\TermService", False)
            If skey Is Nothing Then Return False
            Return skey.GetValue("DisplayName") IsNot Nothing
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
