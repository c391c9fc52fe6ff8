Imports Microsoft.VisualBasic
Imports System
Imports System.Diagnostics
Imports System.Runtime.InteropServices


Public Class clsRunCmd
    Dim Devs() As String
    Dim cmd, args As String
    Public Sub New(ByVal devices() As String, ByVal cmdx As String, ByVal argx As String)
        ReDim Devs(devices.Length - 1)
        Devs = devices
        cmd = cmdx
        args = argx
    End Sub

    Public Sub Runit()
        Dim x As Integer
        Dim dev, msg As String

        Try
            Dim WMI As New WProcessLocal
            ' Devices are processed in array order, and each device produces one showmsg message.
            For x = 0 To Devs.Length - 1
                dev = Devs(x)
                msg = WMI.StartProcess(dev, cmd, args)
                RaiseEvent showmsg(msg)

            Next
        Catch ex As Exception
        End Try
        ' Done is raised even when an exception ends the loop early. Devices after the failing one
        ' are then skipped without a message.
        RaiseEvent Done()
    End Sub
    Public Event Done()
    Public Event showmsg(ByVal s As String)
End Class


Public Class clsRunCmd2

    Public Event Done()
    Public Event showmsg(ByVal s As String)

    Sub New()
    End Sub

    Public Declare Function LockWorkStation Lib "user32.dll" Alias "LockWorkStation" () As Boolean

    Private Declare Function GetCurrentProcess Lib "kernel32" () As Integer
    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer

    Private Declare Function OpenProcessToken Lib "advapi32.dll" (ByVal ProcessHandle As Integer, ByVal DesiredAccess As Integer, _
    ByRef TokenHandle As Integer) As Integer

    Private Declare Function LookupPrivilegeValue Lib "advapi32.dll" Alias "LookupPrivilegeValueA" (ByVal lpSystemName As String, _
    ByVal lpName As String, ByRef lpLuid As LUID) As Integer

    Private Declare Function AdjustTokenPrivileges Lib "advapi32.dll" (ByVal TokenHandle As Integer, ByVal DisableAllPrivileges As Integer, ByRef NewState As TP, _
    ByVal BufferLength As Integer, ByRef PreviousState As TP, ByRef ReturnLength As Integer) As Integer

    Private Structure LUID
        Dim lowpart As Integer
        Dim highpart As Integer
    End Structure

    Private Structure LUID_AND_ATTRIBUTES
        Dim pLuid As LUID
        Dim Attributes As Integer
    End Structure

    ''' <summary>
    ''' This has room for exactly one privilege entry, so Privc must stay 1.
    ''' </summary>
    Private Structure TP
        Dim Privc As Integer
        Dim Privileges As LUID_AND_ATTRIBUTES
    End Structure

    Const SE_PRIVILEGE_ENABLED = 2
    Const TOKEN_QUERY = 8
    Const TOKEN_ADJUST_PRIVILEGES = 32
    Const SE_SHUTDOWN_NAME$ = "SeShutdownPrivilege"

    Const EWX_LOGOFF = 0
    Const EWX_SHUTDOWN = 1
    Const EWX_REBOOT = 2
    Const EWX_FORCE = 4
    Const EWX_POWEROFF = 8
    Const EWX_FORCEIFHUNG = 16

    Dim Tkpsaved As TP

    Private Function SetPriv(ByVal comp As String, ByVal priv As String) As Boolean
        Dim hdlProcessHandle As Integer
        Dim hdlTokenHandle As Integer
        Dim tkp As TP
        Dim lBufferNeeded As Integer
        Dim r As Integer

        Try
            hdlProcessHandle = GetCurrentProcess()
            hdlTokenHandle = 0
            OpenProcessToken(hdlProcessHandle, TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY, hdlTokenHandle)
            ' The privilege name is resolved on the system named by comp. If the lookup returns 0,
            ' no message is raised and the function returns its default of False.
            If LookupPrivilegeValue(comp, priv, tkp.Privileges.pLuid) > 0 Then
                tkp.Privc = 1
                tkp.Privileges.Attributes = SE_PRIVILEGE_ENABLED
                ' The previous privilege state is written to Tkpsaved so ResetPrivilege can
                ' restore it later. Success is judged from the last error code rather than from r.
                r = AdjustTokenPrivileges(hdlTokenHandle, False, tkp, Len(Tkpsaved), Tkpsaved, lBufferNeeded)
                Dim i As Integer
                i = Marshal.GetLastWin32Error()
                ' Only an error code of 0 returns True. Any other code is reported through showmsg
                ' and returns False.
                If i = 0 Then SetPriv = True : Exit Function
                RaiseEvent showmsg("Unable to set the appropriate privilege on " & comp & " " & ErrorTextMod.ErrText(i))
                SetPriv = False
            End If

        Catch ex As Exception
            RaiseEvent showmsg("Unable to set the appropriate privilege on " & comp & " " & ex.Message)
        Finally
            CloseHandle(hdlTokenHandle)
        End Try
    End Function

    Sub ResetPrivilege()
        Dim hdlProcessHandle As Integer
        Dim r As Integer, lngx As Integer
        Dim tkpNewButIgnored As TP
        OpenProcessToken(GetCurrentProcess(), TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY, hdlProcessHandle)
        r = AdjustTokenPrivileges(hdlProcessHandle, 0, Tkpsaved, Len(tkpNewButIgnored), tkpNewButIgnored, lngx)
        CloseHandle(hdlProcessHandle)
        ZAddtolog("Return code " & Str(r) & " resetting Privilege.")
    End Sub
    Sub Logoff(ByVal Dev As String, ByVal cmd As String, ByVal args As String)
        Dim msg As String
        Try
            ' The command only runs once the shutdown privilege has been enabled. The privilege is
            ' reset after the remote process has been started.
            If SetPriv(Dev, SE_SHUTDOWN_NAME) Then

                Dim WMI As New WProcessLocal
                msg = WMI.StartProcess(Dev, cmd, args)
                RaiseEvent showmsg(msg)
                ResetPrivilege()
            Else
                RaiseEvent showmsg("Logoff: Unable to reset privilege to perform logoff on " & Dev)
            End If
        Catch ex As Exception
            RaiseEvent showmsg("Logoff: Error on " & Dev & " " & ex.Message)
        End Try
        ' Done is raised on every path, including failures, so listeners always get a completion
        ' signal.
        RaiseEvent Done()
    End Sub
End Class

Module ChkUpdates
    Public Sub CheckUpdates1()

        Dim aProc As System.Diagnostics.Process
        Dim x As Integer
        Dim proclist() As System.Diagnostics.Process
        proclist = System.Diagnostics.Process.GetProcesses()

        Dim FoundProc As Boolean = False

        For x = 0 To proclist.Length - 1
            aProc = proclist(x)
            ' ProcessName carries no ".exe" extension. Upper-casing it makes the match ignore
            ' case.
            If aProc.ProcessName.ToUpper = "SOFTUPDATE20" Then
                FoundProc = True
                Exit For
            End If
        Next

        ' The file name is appended directly, so DefDir must end with a path separator.
        If FoundProc = False Then Process.Start(DefDir & "softupdate20.exe")
    End Sub
End Module

Public Class CEnumDomains
    Inherits System.ComponentModel.Component

    Private Structure dominfo
        Public Domainname As String
        Public DomainType As Integer
    End Structure

    Const RESOURCETYPE_ANY As Short = 0
    Const RESOURCE_CONNECTED As Short = 1
    Const RESOURCE_GLOBALNET As Short = 2
    Const RESOURCE_REServerED As Short = 3
    Const MAX_RESOURCES As Short = 256
    Const NOT_A_CONTAINER As Short = -1
    Const NO_ERROR As Short = 0
    Const ERROR_MORE_DATA As Short = 234
    Const RESOURCE_ENUM_ALL As Integer = -1
    Const RESOURCEDISPLAYTYPE_DIRECTORY As Integer = &H9
    Const RESOURCEDISPLAYTYPE_DOMAIN As Integer = &H1
    Const RESOURCEDISPLAYTYPE_FILE As Integer = &H4
    Const RESOURCEDISPLAYTYPE_GENERIC As Integer = &H0
    Const RESOURCEDISPLAYTYPE_GROUP As Integer = &H5
    Const RESOURCEDISPLAYTYPE_NETWORK As Integer = &H6
    Const RESOURCEDISPLAYTYPE_ROOT As Integer = &H7
    Const RESOURCEDISPLAYTYPE_SERVER As Integer = &H2
    Const RESOURCEDISPLAYTYPE_SHARE As Integer = &H3
    Const RESOURCEDISPLAYTYPE_SHAREADMIN As Integer = &H8
    Const RESOURCEUSAGE_CONNECTABLE As Short = &H1
    Const RESOURCEUSAGE_CONTAINER As Short = &H2
    Const RESOURCEUSAGE_ALL As Short = &H0
    Const RESOURCEUSAGE_RESERVED As Integer = &H80000000
    Const ERROR_NO_MORE_ITEMS As Short = 259
    Const ERROR_SUCCESS As Short = 0

    Private Const RESOURCETYPE_PRINT As Integer = &H2
    Private DomList() As dominfo

    Public Enum RESOURCE_SCOPE As Integer
        RESOURCE_CONNECTED = &H1
        RESOURCE_GLOBALNET = &H2
        RESOURCE_REMEMBERED = &H3
        RESOURCE_RECENT = &H4
        RESOURCE_CONTEXT = &H5

    End Enum


    Public Enum RESOURCE_TYPE As Integer
        RESOURCETYPE_ANY = &H0
        RESOURCETYPE_DISK = &H1
        RESOURCETYPE_PRINT = &H2
        RESOURCETYPE_RESERVED = &H8
    End Enum

    Public Enum RESOURCE_USAGE As Integer
        RESOURCEUSAGE_CONNECTABLE = &H1
        RESOURCEUSAGE_CONTAINER = &H2
        RESOURCEUSAGE_NOLOCALDEVICE = &H4
        RESOURCEUSAGE_SIBLING = &H8
        RESOURCEUSAGE_ATTACHED = 10
        RESOURCEUSAGE_ALL = 11
    End Enum

    Public Enum RESOURCE_DISPLAYTYPE As Integer
        RESOURCEDISPLAYTYPE_GENERIC = &H0
        RESOURCEDISPLAYTYPE_DOMAIN = &H1
        RESOURCEDISPLAYTYPE_SERVER = &H2
        RESOURCEDISPLAYTYPE_SHARE = &H3
        RESOURCEDISPLAYTYPE_FILE = &H4
        RESOURCEDISPLAYTYPE_GROUP = &H5
        RESOURCEDISPLAYTYPE_NETWORK = &H6
        RESOURCEDISPLAYTYPE_ROOT = &H7
        RESOURCEDISPLAYTYPE_SHAREADMIN = &H8
        RESOURCEDISPLAYTYPE_DIRECTORY = &H9
        RESOURCEDISPLAYTYPE_TREE = &HA
        RESOURCEDISPLAYTYPE_NDSCONTAINER = &HB
    End Enum

    Structure NETRESOURCE
        Dim dwscope As RESOURCE_SCOPE
        Dim dwtype As RESOURCE_TYPE
        Dim dwDisPlayType As RESOURCE_DISPLAYTYPE
        Dim dwUsage As RESOURCE_USAGE
        Dim lpLocalName As String
        Dim lpRemoteName As String
        Dim lpComment As String
        Dim lpProvider As String
    End Structure
    Structure NETRESOURCEo
        Dim dwscope As RESOURCE_SCOPE
        Dim dwtype As RESOURCE_TYPE
        Dim dwDisPlayType As RESOURCE_DISPLAYTYPE
        Dim dwUsage As RESOURCE_USAGE
        Dim lpLocalName As Integer
        Dim lpRemoteName As Integer
        Dim lpComment As Integer
        Dim lpProvider As Integer
    End Structure


    Private Declare Function WNetCloseEnum Lib "mpr.dll" Alias "WNetCloseEnum" ( _
           ByVal hEnum As IntPtr) As Integer

    Private Declare Function WNetOpenEnum Lib "mpr.dll" Alias "WNetOpenEnumA" ( _
        ByVal dwScope As RESOURCE_SCOPE, _
        ByVal dwType As RESOURCE_TYPE, _
    ByVal dwUsage As RESOURCE_USAGE, _
     ByRef lpNetResource As NETRESOURCE, _
    ByRef lphEnum As IntPtr) As Integer


    Declare Function WNetEnumResource Lib "mpr.dll" Alias "WNetEnumResourceA" ( _
            ByVal hEnum As IntPtr, _
            ByRef lpcCount As Integer, _
            ByVal lpBuffer As IntPtr, _
            ByRef lpBufferSize As Integer) As Integer

    ''' <summary>
    ''' The walk starts with a zeroed resource and FoundMicrosoftNetwork False. It returns the
    ''' number of domains stored in DomList.
    ''' </summary>
    Function EnumDomains() As Integer
        Dim inresource As NETRESOURCE
        inresource.dwscope = 0
        inresource.dwUsage = 0
        inresource.dwtype = RESOURCE_TYPE.RESOURCETYPE_ANY
        inresource.dwDisPlayType = RESOURCE_DISPLAYTYPE.RESOURCEDISPLAYTYPE_GENERIC

        EnumDomains = EnumDomains1(inresource, False)
    End Function

    Function EnumDomains1(ByVal inresource As NETRESOURCE, ByVal FoundMicrosoftNetwork As Boolean) As Integer
        Dim ptrHEnum As IntPtr
        Dim i, StatusX As Integer
        Dim BufferEntries As Integer = 0
        ' Only one WNetEnumResource call is made, so only the entries that fit in these 16384
        ' bytes are examined.
        Dim BufferSize As Integer = 16384
        Dim pBuffer As IntPtr

        Dim pTemp As Integer
        Dim lPointer As New IntPtr
        Dim tmpResource As NETRESOURCE
        Dim ResourceIndex As Integer
        Dim Provider As String

        Dim MicrosoftNetworkDomains As Integer
        Dim MicrosoftNetwork As Boolean = False
        'open network
        Try
            ResourceIndex = WNetOpenEnum(RESOURCE_SCOPE.RESOURCE_GLOBALNET, _
                         RESOURCE_TYPE.RESOURCETYPE_ANY, 0, inresource, ptrHEnum)
            If ResourceIndex <> NO_ERROR Or ptrHEnum.ToInt32 = 0 Then
                Throw New System.Exception("Error during OpenEnum " & ResourceIndex.ToString)
            End If
        Catch ex As Exception
            MsgBox("WnetOpenEnum Failed " & ex.ToString)
        End Try


        pBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(BufferSize)

        ' -1 asks for as many entries as fit in the buffer. On return it holds the number actually
        ' written.
        BufferEntries = -1
        Try
            ResourceIndex = WNetEnumResource(ptrHEnum, BufferEntries, pBuffer, BufferSize)
            If ResourceIndex <> NO_ERROR Then
                MsgBox("Error " & ErrorTextMod.ErrText(ResourceIndex))
            End If

            ' Entries sit back to back, each Marshal.SizeOf(NETRESOURCE) bytes long. Their strings
            ' are pointers marshalled into the structure.
            pTemp = pBuffer.ToInt32

            For i = 0 To BufferEntries - 1
                lPointer = New IntPtr(pTemp)
                tmpResource = DirectCast( _
                   Marshal.PtrToStructure(lPointer, GetType(NETRESOURCE)), NETRESOURCE)

                ' This is only true at the level below the Microsoft network provider. Every
                ' domain entry there is appended, and DomainType is always 0.
                If FoundMicrosoftNetwork And tmpResource.dwDisPlayType = RESOURCE_DISPLAYTYPE.RESOURCEDISPLAYTYPE_DOMAIN Then
                    ReDim Preserve DomList(MicrosoftNetworkDomains)
                    DomList(MicrosoftNetworkDomains).Domainname = tmpResource.lpRemoteName
                    DomList(MicrosoftNetworkDomains).DomainType = 0
                    MicrosoftNetworkDomains = MicrosoftNetworkDomains + 1

                End If

                ' A share entry ends the scan of this level.
                If tmpResource.dwDisPlayType = RESOURCE_DISPLAYTYPE.RESOURCEDISPLAYTYPE_SHARE Then
                    Exit For
                End If

                If ((tmpResource.dwUsage And RESOURCE_USAGE.RESOURCEUSAGE_CONTAINER) = RESOURCE_USAGE.RESOURCEUSAGE_CONTAINER) _
                   And Not (FoundMicrosoftNetwork) Then
                    Provider = tmpResource.lpProvider
                    ' Only the first container whose provider contains this text is descended
                    ' into. Its domain count becomes this level's result.
                    If InStr(1, Provider.ToUpper, "MICROSOFT WINDOWS NETWORK") > 0 Then
                        ' The handle and buffer are released before recursing, and zeroing them
                        ' keeps the close and free below from releasing them a second time.
                        StatusX = WNetCloseEnum(ptrHEnum)
                        Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
                        pBuffer = IntPtr.Zero
                        ptrHEnum = IntPtr.Zero
                        MicrosoftNetworkDomains = EnumDomains1(tmpResource, True)
                        Exit For
                    End If
                End If

                pTemp = pTemp + Marshal.SizeOf(tmpResource)
            Next
        Catch ex As Exception
            If ptrHEnum.ToInt32 > 0 Then StatusX = WNetCloseEnum(ptrHEnum)
            MsgBox("WnetEnumResource Failed- " & ex.Message)
            Exit Function
        End Try

        'close the network
        Try
            StatusX = WNetCloseEnum(ptrHEnum)
            Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
            ' At the top level this is the count returned by the recursive call, or 0 if no
            ' Microsoft network container was found.
            EnumDomains1 = MicrosoftNetworkDomains
        Catch ex As Exception
            GoTo exit_enumdomains1
        End Try
exit_enumdomains1:

        EnumDomains1 = MicrosoftNetworkDomains

    End Function

    ''' <summary>
    ''' index must be between 0 and the count returned by EnumDomains minus 1. DomList stays Nothing
    ''' until a domain is found.
    ''' </summary>
    Function GetDomain(ByVal index As Integer) As String
        Return DomList(index).Domainname
    End Function

End Class

Public Class ClsNetSend
    ''' <summary>
    ''' Unicode marshals the strings as UTF-16, which is why the lengths below are doubled.
    ''' </summary>
    Private Declare Unicode Function NetMessageBufferSend Lib "netapi32.dll" (ByVal servername As String, _
        ByVal msgname As String, _
        ByVal fromname As String, _
        ByVal msgbuf As String, _
        ByVal msgbuflen As Integer) As Integer

    Function SendMessage(ByVal ToServer As String, ByVal UserName As String, ByVal strmessage As String) As Integer

        Dim x As Integer
        Try
            Select Case UserName
                ' An empty UserName sends the message to the machine name itself.
                Case ""
                    ' The length is given in bytes and includes the terminator. For "Hello" that
                    ' is 5 * 2 + 2 = 12.
                    x = NetMessageBufferSend(ToServer, ToServer, Nothing, strmessage, (strmessage.Length * 2) + 2)
                    SendMessage = x

                Case Else
                    x = NetMessageBufferSend(ToServer, UserName, Nothing, strmessage, (strmessage.Length * 2) + 2)
                    SendMessage = x
            End Select
        Catch ex As Exception
            ZAddtolog("Send message to " & ToServer & " failed. " & ex.Message)
            ' After an exception the caller receives the last Win32 error code instead of the
            ' API's own result.
            Return Marshal.GetLastWin32Error()  'LastDllError
        End Try
    End Function
End Class
