Imports System.Runtime.InteropServices

''' <summary>
''' Domain user editing, as LoUserMod is for local users: DomUsermain opens frmDomUser for the user
''' in DomUserToModify; the dial-in permissions are read and written through LoUserMod's
''' loGetDialInPerms2 / loSetDialInPerms. LogonToWorkStations and OtherPhoneStuff carry lists between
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
