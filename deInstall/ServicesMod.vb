' Wraps the Windows Service Control Manager through P/Invoke declarations so that services on a
' local or remote machine can be created, reconfigured, queried and deleted, and uninstalls one
' service when run. Each public wrapper follows the same sequence: open the manager, lock its
' database, open the service, make one change or query, then close the service handle, unlock the
' database and close the manager handle. The main routine stores the local machine name in
' mymachinename, stops the module's service if it is running and waits for it, then calls
' DeleteServ. SetServiceFailureActions calls ChangePrivilege, which reads mymachinename, so main
' must have run first. CreateAService reports failures through InstallServiceErrorString rather
' than by throwing.
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Security.Principal


Module ServicesMod

''' <summary>
''' ANSI FormatMessage binding used only by ErrText; lpBuffer is a preallocated String that the API
''' fills in place, and nSize gives its capacity in characters.
''' </summary>
Private Declare Function FormatMessage Lib "Kernel32" _
   Alias "FormatMessageA" _
  (ByVal dwFlags As Integer, _
   ByRef lpSource As Integer, _
   ByVal dwMessageId As Integer, _
   ByVal dwLanguageId As Integer, _
   ByVal lpBuffer As String, _
   ByVal nSize As Integer, _
   ByRef Arguments As Integer) As Integer


''' <summary>
''' Tells FormatMessage to look up dwMessageId in the system message table, so a Win32 error code
''' can be turned into its text.
''' </summary>
Private Const FORMAT_MESSAGE_FROM_SYSTEM As Short = &H1000S
''' <summary>
''' Values passed as dwErrorControl; -1 has the same bit pattern as SERVICE_NO_CHANGE
''' (&amp;HFFFFFFFF), which ChangeServiceConfig reads as "keep the current setting".
''' </summary>
Enum ServiceErrorControl
    SERVICE_ERROR_IGNORE = 0
    SERVICE_ERROR_NORMAL = 1
    SERVICE_ERROR_SEVERE = 2
    SERVICE_ERROR_CRITICAL = 3
    SERVICEERRORCONTROL_NO_CHANGE = -1
End Enum

''' <summary>
''' Start types for dwStartType; the -1 member works as a no-change marker in the same way as the
''' error-control enum.
''' </summary>
Enum ServiceStartType
    SERVICE_BOOT_START = 0
    SERVICE_SYSTEM_START = 1
    SERVICE_AUTO_START = 2
    SERVICE_DEMAND_START = 3
    SERVICE_DISABLED = 4
    SERVICESTARTTYPE_NO_CHANGE = -1
End Enum

''' <summary>
''' Service types for dwServiceType; the values are bit flags, so SERVICE_WIN32_OWN_PROCESS Or
''' SERVICE_INTERACTIVE_PROCESS gives 272.
''' </summary>
Enum ServiceType
    SERVICE_KERNEL_DRIVER = 1
    SERVICE_FILE_SYSTEM_DRIVER = 2
    SERVICE_WIN32_OWN_PROCESS = 16
    SERVICE_WIN32_SHARE_PROCESS = 32
    SERVICE_INTERACTIVE_PROCESS = 256
    SERVICETYPE_NO_CHANGE = -1
End Enum

''' <summary>
''' Numeric service states as the SCM reports them in dwCurrentState.
''' </summary>
Enum ServiceState
    SERVICE_STOPPED = 1
    SERVICE_START_PENDING = 2
    SERVICE_STOP_PENDING = 3
    SERVICE_RUNNING = 4
    SERVICE_CONTINUE_PENDING = 5
    SERVICE_PAUSE_PENDING = 6
    SERVICE_PAUSED = 7
End Enum
Enum ServiceControlType
    SERVICE_CONTROL_STOP = 1
    SERVICE_CONTROL_PAUSE = 2
    SERVICE_CONTROL_CONTINUE = 3
    SERVICE_CONTROL_INTERROGATE = 4
    SERVICE_CONTROL_SHUTDOWN = 5
    SERVICE_CONTROL_PARAMCHANGE = 6
    SERVICE_CONTROL_NETBINDADD = 7
    SERVICE_CONTROL_NETBINDREMOVE = 8
    SERVICE_CONTROL_NETBINDENABLE = 9
    SERVICE_CONTROL_NETBINDDISABLE = 10
    SERVICE_CONTROL_DEVICEEVENT = 11
    SERVICE_CONTROL_HARDWAREPROFILECHANGE = 12
    SERVICE_CONTROL_POWEREVENT = 13
    SERVICE_CONTROL_SESSIONCHANGE = 14
End Enum
''' <summary>
''' Filter values for service enumeration; SERVICE_STATE_ALL (3) is ACTIVE Or INACTIVE.
''' </summary>
Enum ServiceStateRequest
    SERVICE_ACTIVE = 1
    SERVICE_INACTIVE = 2
    SERVICE_STATE_ALL = 3
End Enum
''' <summary>
''' Bit flags a service reports for the controls it accepts; they combine with Or.
''' </summary>
Enum ServiceControlAccepted
    SERVICE_ACCEPT_STOP = 1
    SERVICE_ACCEPT_PAUSE_CONTINUE = 2
    SERVICE_ACCEPT_SHUTDOWN = 4
    SERVICE_ACCEPT_PARAMCHANGE = 8
    SERVICE_ACCEPT_NETBINDCHANGE = 16
    SERVICE_ACCEPT_HARDWAREPROFILECHANGE = 32
    SERVICE_ACCEPT_POWEREVENT = 64
    SERVICE_ACCEPT_SESSIONCHANGE = 128
End Enum
''' <summary>
''' Manager access rights; ALL_ACCESS is STANDARD_RIGHTS_REQUIRED (&amp;HF0000) plus the six low
''' bits &amp;H3F, giving &amp;HF003F. Every wrapper here asks for it, so the caller needs
''' administrative rights on the target machine.
''' </summary>
Enum ServiceControlManagerType
    SC_MANAGER_CONNECT = 1
    SC_MANAGER_CREATE_SERVICE = &H2
    SC_MANAGER_ENUMERATE_SERVICE = &H4
    SC_MANAGER_LOCK = &H8
    SC_MANAGER_QUERY_LOCK_STATUS = &H10
    SC_MANAGER_MODIFY_BOOT_CONFIG = &H20
    SC_MANAGER_ALL_ACCESS = &HF003F
End Enum
''' <summary>
''' Per-service access rights; SERVICE_ALL_ACCESS is &amp;HF0000 plus the nine low bits 1 through
''' &amp;H100, which add up to &amp;H1FF.
''' </summary>
Enum ACCESS_TYPE
    SERVICE_QUERY_CONFIG = 1
    SERVICE_CHANGE_CONFIG = 2
    SERVICE_QUERY_STATUS = 4
    SERVICE_ENUMERATE_DEPENDENTS = 8
    SERVICE_START = &H10
    SERVICE_STOP = &H20
    SERVICE_PAUSE_CONTINUE = &H40
    SERVICE_INTERROGATE = &H80
    SERVICE_USER_DEFINED_CONTROL = &H100
    SERVICE_ALL_ACCESS = &HF01FF
End Enum
 ''' <summary>
 ''' Chooses which structure ChangeServiceConfig2 and QueryServiceConfig2 read or write: 1 means a
 ''' SERVICE_DESCRIPTION, 2 means a failure-actions structure.
 ''' </summary>
 Enum InfoLevel
    SERVICE_CONFIG_DESCRIPTION = 1
    SERVICE_CONFIG_FAILURE_ACTIONS = 2
End Enum
    ''' <summary>
    ''' The action the SCM takes when the service fails; SetServiceFailureActions looks for
    ''' SC_ACTION_REBOOT because that action needs the shutdown privilege enabled first.
    ''' </summary>
    Public Enum SC_ACTION_TYPE
        SC_ACTION_NONE = 0
        SC_ACTION_RESTART = 1
        SC_ACTION_REBOOT = 2
        SC_ACTION_RUN_COMMAND = 3
    End Enum


    Private Const EWX_LOGOFF As Integer = 0
    Private Const EWX_SHUTDOWN As Integer = 1
    Private Const EWX_REBOOT As Integer = 2
    Private Const EWX_FORCE As Integer = 4
    Private Const EWX_POWEROFF As Integer = 8
    Private Const APM_HYBERNATE As Integer = 0
    Private Const APM_SUSPEND As Integer = 1

    ''' <summary>
    ''' Holds the local machine name and is set at the start of main. ChangePrivilege compares it
    ''' with the target name, and calling ToUpper on it before main has set it would throw a
    ''' NullReferenceException.
    ''' </summary>
    Public mymachinename As String

    ''' <summary>
    ''' Privilege names passed to LookupPrivilegeValue; the remote variant is chosen when the target
    ''' machine is not the local one.
    ''' </summary>
    Private Const SE_SHUTDOWN_NAME As String = "SeShutdownPrivilege"
    Private Const SE_REMOTE_SHUTDOWN_NAME As String = "SeRemoteShutdownPrivilege"
    ''' <summary>
    ''' SE_PRIVILEGE_ENABLED is the attribute that turns a privilege on. The token is opened with
    ''' TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY, which is &amp;H28.
    ''' </summary>
    Private Const SE_PRIVILEGE_ENABLED As Integer = &H2
    Private Const TOKEN_ADJUST_PRIVILEGES As Integer = &H20
    Private Const TOKEN_QUERY As Integer = &H8

    ''' <summary>
    ''' Two 32-bit halves of a 64-bit locally unique identifier, in the order the native structure
    ''' uses.
    ''' </summary>
    Private Structure LUID
        Dim LowPart As Integer
        Dim HighPart As Integer
    End Structure
    Private Structure LUID_AND_ATTRIBUTES
        Dim pLuid As LUID
        Dim Attributes As Integer
    End Structure

    ''' <summary>
    ''' Matches the native layout only for a single privilege, because the one entry is placed
    ''' inline instead of in an array: 4 bytes of count plus 8 of LUID plus 4 of attributes, 16
    ''' bytes in all.
    ''' </summary>
    Private Structure TOKEN_PRIVILEGES
        Dim PrivilegeCount As Integer
        Dim Privileges As LUID_AND_ATTRIBUTES
    End Structure

    Private LARGE_INTEGER As Long




    Private Declare Function InitiateSystemShutdownEx Lib "advapi32.dll" Alias "InitiateSystemShutdownExA" (ByVal lpMachineName As String, ByVal lpMessage As String, ByVal dwTimeout As Integer, ByVal bForceAppsClosed As Boolean, ByVal bRebootAfterShutdown As Boolean, ByVal dwReason As Double) As Integer
    Private Declare Function InitiateSystemShutdown Lib "advapi32.dll" Alias "InitiateSystemShutdownA" (ByVal lpMachineName As String, ByVal lpMessage As String, ByVal dwTimeout As Integer, ByVal bForceAppsClosed As Boolean, ByVal bRebootAfterShutdown As Boolean) As Integer
    ''' <summary>
    ''' Declare statements in VB set the last Win32 error on return, so this reads the value left by
    ''' the most recent declared call.
    ''' </summary>
    Private Declare Function GetLastError Lib "kernel32" () As Integer
    ''' <summary>
    ''' Marks the service for deletion. The SCM removes it once it has stopped and all handles to it
    ''' are closed.
    ''' </summary>
    Private Declare Auto Function DeleteService Lib "advapi32.dll" Alias "DeleteService" (ByVal ServiceHandle As Integer) As Integer

    ''' <summary>
    ''' Returns a pseudo-handle for the current process; OpenProcessToken uses it to reach this
    ''' process's own token.
    ''' </summary>
    Private Declare Function GetCurrentProcess Lib "kernel32" () As Integer
    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    Private Declare Function OpenProcessToken Lib "advapi32.dll" _
    (ByVal ProcessHandle As Integer, ByVal DesiredAccess As Integer, _
    ByRef TokenHandle As Integer) As Integer
    ''' <summary>
    ''' Writes the LUID of the named privilege on lpSystemName into lpLuid through the ByRef
    ''' argument; a return of 0 means failure.
    ''' </summary>
    Private Declare Function LookupPrivilegeValue Lib "advapi32.dll" _
    Alias "LookupPrivilegeValueA" (ByVal lpSystemName As String, _
    ByVal lpName As String, ByRef lpLuid As LUID) As Integer
    ''' <summary>
    ''' Both structures are passed ByRef so the API receives pointers. BufferLength gives the size
    ''' of PreviousState, and ReturnLength receives the number of bytes written there.
    ''' </summary>
    Private Declare Function AdjustTokenPrivileges Lib "advapi32.dll" _
    (ByVal TokenHandle As Integer, ByVal DisableAllPrivileges As Integer, _
    ByRef NewState As TOKEN_PRIVILEGES, ByVal BufferLength As Integer, _
    ByRef PreviousState As TOKEN_PRIVILEGES, ByRef ReturnLength As Integer) As Integer
    Private Declare Function AdjustTokenPrivileges2 Lib "advapi32.dll" _
    (ByVal TokenHandle As Integer, ByVal DisableAllPrivileges As Integer, _
    <MarshalAs(UnmanagedType.Struct)> ByVal NewState As TOKEN_PRIVILEGES, ByVal BufferLength As Integer, _
    <MarshalAs(UnmanagedType.Struct)> ByVal PreviousState As TOKEN_PRIVILEGES, ByRef ReturnLength As Integer) As Integer


    ''' <summary>
    ''' Native layout of the failure-actions structure that ChangeServiceConfig2F passes. The
    ''' strings marshal as ANSI pointers, and lpsaActions holds the address of an unmanaged
    ''' SC_ACTION block as a 32-bit Integer.
    ''' </summary>
    Private Structure SERVICE_FAILURE_ACTIONSS
        Dim dwResetPeriod As Integer
        Dim lpRebootMsg As String
        Dim lpCommand As String
        Dim cActions As Integer
        Dim lpsaActions As Integer
    End Structure

    Structure SERVICE_FAILURE_ACTIONS
        Dim dwResetPeriod As Integer
        Dim lpRebootMsg As IntPtr
        Dim lpCommand As IntPtr
        Dim cActions As Integer
        Dim lpsaActions As Integer

    End Structure

    ''' <summary>
    ''' Form in which callers supply failure actions, with a managed array. SetServiceFailureActions
    ''' reads elements 0 to 2, so the array must hold at least three entries.
    ''' </summary>
    Structure SERVICE_FAILURE_ACTIONS_S
        Dim dwResetPeriod As Integer
        Dim lpRebootMsg As String
        Dim lpCommand As String
        Dim cActions As Integer
        Dim lpsaActions() As SC_ACTION
    End Structure

    Public Const STANDARD_RIGHTS_REQUIRED As Integer = &HF0000
    Public Const GENERIC_READ As Integer = &H80000000
    Public Const ERROR_INSUFFICIENT_BUFFER As Integer = 122
    ''' <summary>
    ''' The one field is a pointer to the description text. Passing the structure ByRef gives the
    ''' API the address of that pointer, which is the layout the description level expects.
    ''' </summary>
    Public Structure SERVICE_DESCRIPTION
        Dim lpDescription As String
    End Structure

    Public Structure QUERY_SERVICE_CONFIG
        Dim dwServiceType As Integer
        Dim dwStartType As Integer
        Dim dwErrorControl As Integer
        Dim lpBinaryPathName As String
        Dim lpLoadOrderGroup As String
        Dim dwTagId As Integer
        Dim lpDependencies As String
        Dim lpServiceStartName As String
        Dim lpDisplayName As String
    End Structure

    ''' <summary>
    ''' One failure action: an Int32 action type and a delay in milliseconds, 8 bytes per element,
    ''' so three actions take 24 bytes.
    ''' </summary>
    Public Structure SC_ACTION
        Dim SCActionType As SC_ACTION_TYPE
        Dim Delay As Integer
    End Structure

    ''' <summary>
    ''' RtlMoveMemory bound with an SC_ACTION array parameter, so the marshaler passes the array
    ''' data and ByteLen bytes are copied into the unmanaged block at pDst.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="RtlMoveMemory", CharSet:=CharSet.Auto)>
    Public Sub CopyMemory(ByVal pDst As IntPtr, ByVal pSrc() As SC_ACTION, ByVal ByteLen As Integer)
    End Sub
    ''' <summary>
    ''' &amp;HFFFFFFFF as an Integer is -1, the same value as the NO_CHANGE members of the enums
    ''' above.
    ''' </summary>
    Public Const SERVICE_NO_CHANGE As Integer = (&HFFFFFFFF)
    ''' <summary>
    ''' Cleared at the start of CreateAService and filled with a message on each of its False return
    ''' paths, so callers read it after a False result.
    ''' </summary>
    Public InstallServiceErrorString As String
    Private Declare Function CreateServicez1 Lib "advapi32.dll" Alias "CreateServiceA" (ByVal hSCManager As Integer, ByVal lpServiceName As String, ByVal lpDisplayName As String, ByVal dwDesiredAccess As Integer, ByVal dwServiceType As Integer, ByVal dwStartType As Integer, ByVal dwErrorControl As Integer, ByVal lpBinaryPathName As String, ByVal lpLoadOrderGroup As String, ByRef lpdwTagId As Integer, ByVal lpDependencies As String, ByVal lp As String, ByVal lpPassword As String) As Integer
    ''' <summary>
    ''' lpdwTagId is passed ByVal, so the integer itself goes where the API expects a pointer.
    ''' CreateAService passes a TagId of 0, which arrives as a null pointer, so no tag is requested.
    ''' </summary>
    Private Declare Function CreateService Lib "advapi32.dll" Alias "CreateServiceA" (ByVal hSCManager As Integer, ByVal lpServiceName As String, ByVal lpDisplayName As String, ByVal dwDesiredAccess As Integer, ByVal dwServiceType As Integer, ByVal dwStartType As Integer, ByVal dwErrorControl As Integer, ByVal lpBinaryPathName As String, ByVal lpLoadOrderGroup As String, ByVal lpdwTagId As Integer, ByVal lpDependencies As String, ByVal lp As String, ByVal lpPassword As String) As Integer
    <DllImport("advapi32.dll", EntryPoint:="CreateServiceww", CharSet:=CharSet.Auto)>
    Private Function CreateServiceww(ByVal hSCManager As Integer, ByVal lpServiceName As String, ByVal lpDisplayName As String, ByVal dwDesiredAccess As Integer, ByVal dwServiceType As Integer, ByVal dwStartType As Integer, ByVal dwErrorControl As Integer, ByVal lpBinaryPathName As String, ByVal lpLoadOrderGroup As String, ByRef lpdwTagId As Integer, ByVal lpDependencies As String, ByVal lp As String, ByVal lpPassword As String) As Integer
    End Function
    ''' <summary>
    ''' Failure-actions overload of ChangeServiceConfig2A; the structure is passed ByRef so the
    ''' native side receives its address.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="ChangeServiceConfig2A", CharSet:=CharSet.Auto)>
    Private Function ChangeServiceConfig2F(ByVal hService As Integer, ByVal dwInfoLevel As InfoLevel, <MarshalAs(UnmanagedType.Struct)> ByRef lpInfo As SERVICE_FAILURE_ACTIONSS) As Boolean
    End Function
    ''' <summary>
    ''' SetLastError lets Marshal.GetLastWin32Error report the failure reason. String arguments
    ''' passed as Nothing reach the API as null pointers, and lpdwTagId as Nothing becomes 0, both
    ''' meaning "leave unchanged".
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="ChangeServiceConfigA", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Function ChangeServiceConfig(ByVal hService As Integer, ByVal dwServiceType As ServiceType, ByVal dwStartType As ServiceStartType, ByVal dwErrorControl As ServiceErrorControl, ByVal lpBinaryPathName As String, ByVal lpLoadOrderGroup As String, ByVal lpdwTagId As Integer, ByVal lpDependencies As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpServiceStartName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpPassword As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDisplayName As String) As Boolean
    End Function
    ''' <summary>
    ''' Description overload of ChangeServiceConfig2A, used with
    ''' InfoLevel.SERVICE_CONFIG_DESCRIPTION.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="ChangeServiceConfig2A", CharSet:=CharSet.Auto)>
    Public Function ChangeServiceConfig2(ByVal hService As Integer, ByVal dwInfoLevel As InfoLevel, <MarshalAs(UnmanagedType.Struct)> ByRef lpInfo As SERVICE_DESCRIPTION) As Boolean
    End Function
    <DllImport("advapi32.dll", CharSet:=CharSet.Auto)>
    Public Function CloseServiceHandle(ByVal hSCObject As Integer) As Boolean
    End Function
    <DllImport("advapi32.dll", EntryPoint:="QueryServiceConfi" & ChrW(&HAD) & "gA", CharSet:=CharSet.Auto)>
    Public Function QueryServiceConfig(ByVal hService As Integer, <MarshalAs(UnmanagedType.Struct)> ByRef lpServiceConfig As QUERY_SERVICE_CONFIG, ByVal cbBufSize As Integer, ByVal pcbBytesNeeded As Integer) As Boolean
    End Function
    ''' <summary>
    ''' These overloads all bind QueryServiceConfig2A with different parameter shapes.
    ''' GetServiceDesc uses the raw-buffer form QueryServiceDescription, which returns the required
    ''' size through bufneeded.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="QueryServiceConfig2A", CharSet:=CharSet.Auto)>
    Public Function QueryServiceConfig2o(ByVal hService As Integer, ByVal dwInfoLevel As InfoLevel, <MarshalAs(UnmanagedType.Struct)> ByRef lpInfo As SERVICE_DESCRIPTION) As Boolean
    End Function
    <DllImport("advapi32.dll", EntryPoint:="QueryServiceConfig2A", CharSet:=CharSet.Auto)>
    Public Function QueryServiceConfig2I(ByVal hService As Integer, ByVal dwInfoLevel As InfoLevel, ByVal iptr As IntPtr, ByVal bsize As Integer, ByVal bneeded As Integer) As Boolean
    End Function
    <DllImport("advapi32.dll", EntryPoint:="QueryServiceConfig2A", CharSet:=CharSet.Auto)>
    Public Function QueryServiceConfig2S(ByVal hService As Integer, ByVal dwInfoLevel As InfoLevel, ByVal s As String, ByVal bsize As Integer, ByVal bneeded As Integer) As Boolean
    End Function
    <DllImport("advapi32.dll", EntryPoint:="QueryServiceConfig2A", CharSet:=CharSet.Auto)>
    Public Function QueryServiceConfig2(ByVal hService As Integer, ByVal dwInfoLevel As InfoLevel, <MarshalAs(UnmanagedType.Struct)> ByRef lpInfo As SERVICE_DESCRIPTION, ByVal Buffsize As Integer, ByRef bufneeded As Integer) As Boolean
    End Function
    <DllImport("advapi32.dll", EntryPoint:="QueryServiceConfig2A", CharSet:=CharSet.Auto)>
    Public Function QueryServiceDescription(ByVal hService As Integer, ByVal dwInfoLevel As InfoLevel, ByVal IP As IntPtr, ByVal Buffsize As Integer, ByRef bufneeded As Integer) As Boolean
    End Function
    <DllImport("advapi32.dll", EntryPoint:="QueryServiceConfig2", CharSet:=CharSet.Auto)>
    Public Function QueryServiceRecovery(ByVal hService As Integer, ByVal dwInfoLevel As InfoLevel, ByVal IP As IntPtr, ByVal Buffsize As Integer, ByRef bufneeded As Integer) As Boolean
    End Function
    ''' <summary>
    ''' A machine name of Nothing targets the local machine, and a null database name opens the
    ''' active database. The return is 0 on failure, which every caller checks with "&lt; 1".
    ''' </summary>
    <DllImport("advapi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Function OpenSCManager(ByVal lpMachineName As String, ByVal lpDatabaseName As String, ByVal dwDesiredAccess As ServiceControlManagerType) As Integer
    End Function
    ''' <summary>
    ''' Returns a lock handle, or 0 on failure. While the lock is held the SCM will not start
    ''' services, so each wrapper releases it with UnlockServiceDatabase before returning on its
    ''' normal path.
    ''' </summary>
    <DllImport("advapi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Function LockServiceDatabase(ByVal hSCManager As Integer) As Integer
    End Function
    ''' <summary>
    ''' Takes the lock handle returned by LockServiceDatabase, not the manager handle.
    ''' </summary>
    <DllImport("advapi32.dll", CharSet:=CharSet.Auto)>
    Public Function UnlockServiceDatabase(ByVal hSCManager As Integer) As Boolean
    End Function
    ''' <summary>
    ''' Returns 0 when the service does not exist or access is refused. It has no SetLastError, so
    ''' callers report only the service name.
    ''' </summary>
    <DllImport("advapi32.dll", CharSet:=CharSet.Auto)>
    Public Function OpenService(ByVal hSCManager As Integer, ByVal lpServiceName As String, ByVal dwDesiredAccess As ACCESS_TYPE) As Integer
    End Function


    ''' <summary>
    ''' Module-level name of the service that main stops and deletes. Methods with a ServiceName
    ''' parameter shadow this field inside their bodies.
    ''' </summary>
    Private ServiceName As String = "DEVWATCHR1"

    ''' <summary>
    ''' Copies caller-supplied failure actions into the native structure, places the action array in
    ''' unmanaged memory and applies it with ChangeServiceConfig2 at the failure-actions level. It
    ''' enables the shutdown privilege first when any action is a reboot. Failures in the apply step
    ''' are shown in a message box and not thrown, so True comes back unless opening, locking or
    ''' reading the array throws.
    ''' </summary>
    Public Function SetServiceFailureActions(ByVal UNCDevname As String, ByVal ServiceName As String, ByVal FA As SERVICE_FAILURE_ACTIONS_S) As Boolean
        Const MaxCommandsForService As Integer = 3
        ' Serves only as the SC_ACTION element whose size Marshal.SizeOf measures below.
        Dim lpsaActions(MaxCommandsForService - 1) As SC_ACTION
        Dim ret As Boolean
        Err.Clear()

        Try

            Dim SCManagerHandle As Integer
            SCManagerHandle = OpenSCManager(UNCDevname, vbNullString, ServiceControlManagerType.SC_MANAGER_ALL_ACCESS)
            ' Each failed step releases what was acquired before it, in the reverse order of
            ' acquisition, then throws.
            If SCManagerHandle < 1 Then Throw New Exception("Unable to open the Services Manager.")
            Dim Lockstatus As Integer
            Lockstatus = LockServiceDatabase(SCManagerHandle)
            If Lockstatus < 1 Then CloseServiceHandle(SCManagerHandle) : Throw New Exception("Unable to lock the Services Manager.")
            Dim ServiceHandle As Integer
            ServiceHandle = OpenService(SCManagerHandle, ServiceName, ACCESS_TYPE.SERVICE_ALL_ACCESS)
            If ServiceHandle < 1 Then UnlockServiceDatabase(Lockstatus) : CloseServiceHandle(SCManagerHandle) : Throw New Exception("Unable to open the Service for modification.")

            Dim FAS As SERVICE_FAILURE_ACTIONSS
            FAS.cActions = FA.cActions
            FAS.dwResetPeriod = FA.dwResetPeriod
            FAS.lpCommand = FA.lpCommand
            FAS.lpRebootMsg = FA.lpRebootMsg
            Dim lpsaActions2(MaxCommandsForService - 1) As SC_ACTION
            Dim reboot As Boolean = False
            Dim pi As Integer
            ' Replaces the freshly sized array with a reference to the caller's array. If that
            ' array is Nothing or shorter than three, the loop throws and the outer Catch rethrows
            ' the exception.
            lpsaActions2 = FA.lpsaActions
            ' Sets reboot as soon as any of the three actions is SC_ACTION_REBOOT. Example:
            ' actions Restart, Restart, Reboot set it at index 2.
            For pi = 0 To MaxCommandsForService - 1
                If lpsaActions2(pi).SCActionType = SC_ACTION_TYPE.SC_ACTION_REBOOT Then
                    reboot = True
                    Exit For
                End If
            Next

            Try
                Dim ptrActions As New IntPtr
                ' Allocates 8 × 3 = 24 bytes of unmanaged memory for the action array the native
                ' structure points to.
                ptrActions = Marshal.AllocHGlobal(Marshal.SizeOf(lpsaActions(0)) * MaxCommandsForService)
                CopyMemory(ptrActions, lpsaActions2, Marshal.SizeOf(lpsaActions(0)) * MaxCommandsForService)
                ' The native field is a 32-bit Integer, so the address is narrowed with ToInt32,
                ' which assumes the process uses 32-bit addresses.
                FAS.lpsaActions = ptrActions.ToInt32
                ' The SCM accepts a reboot action only when the caller's token has the shutdown
                ' privilege enabled, so the privilege is enabled before the call.
                If reboot = True Then ChangePrivilege(UNCDevname)
                ret = ChangeServiceConfig2F(ServiceHandle, InfoLevel.SERVICE_CONFIG_FAILURE_ACTIONS, FAS)
                ' The unmanaged block is needed only for the duration of the call and is freed
                ' right after it.
                Marshal.FreeHGlobal(ptrActions)

                If ret = False Then Throw New Exception("Unable to change service failure settings")
            Catch ex As Exception
                MsgBox("Error during ChangeConfig2f:" & ex.Message)
            End Try
            ' Normal cleanup closes the service handle, releases the lock and then closes the
            ' manager handle.
            If ServiceHandle > 0 Then Dim ret2 As Boolean = CloseServiceHandle(ServiceHandle)
            Dim ret6 As Boolean = UnlockServiceDatabase(Lockstatus)
            If SCManagerHandle > 0 Then Dim ret5 As Boolean = CloseServiceHandle(SCManagerHandle)
            Return (True)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Changes the account a service runs under and its password through ChangeServiceConfig. The
    ''' type, start and error-control arguments are NO_CHANGE and the other strings are Nothing, so
    ''' only the account and password change.
    ''' </summary>
    Public Function SeTServiceUserAndPassword(ByVal UNCDevname As String, ByVal ServiceName As String, ByVal NewUser As String, ByVal Passwd As String) As Boolean
        Const MaxCommandsForService As Integer = 3
        Dim lpsaActions(MaxCommandsForService - 1) As SC_ACTION
        Dim newdelaysa As New IntPtr
        Try
            Dim SCManagerHandle As Integer
            SCManagerHandle = OpenSCManager(UNCDevname, vbNullString, ServiceControlManagerType.SC_MANAGER_ALL_ACCESS)
            If SCManagerHandle < 1 Then Throw New Exception("Unable to open the Services Manager.")
            Dim Lockstatus As Integer
            Lockstatus = LockServiceDatabase(SCManagerHandle)
            If Lockstatus < 1 Then Throw New Exception("Unable to lock the Services Manager.")
            Dim ServiceHandle As Integer
            ServiceHandle = OpenService(SCManagerHandle, ServiceName, ACCESS_TYPE.SERVICE_ALL_ACCESS)
            If ServiceHandle < 1 Then Throw New Exception("Unable to open the Service for modification.")
            Dim result = ChangeServiceConfig(ServiceHandle, ServiceType.SERVICETYPE_NO_CHANGE, ServiceStartType.SERVICESTARTTYPE_NO_CHANGE, ServiceErrorControl.SERVICEERRORCONTROL_NO_CHANGE, Nothing, Nothing, Nothing, Nothing, NewUser, Passwd, Nothing)
            ' On failure it closes the service handle, unlocks and closes the manager before
            ' throwing, so the lock is not left held on this path.
            If (result = False) Then CloseServiceHandle(ServiceHandle) : UnlockServiceDatabase(Lockstatus) : CloseServiceHandle(SCManagerHandle) : Throw New Exception("Unable to chane service settings")

            If ServiceHandle > 0 Then Dim ret2 As Boolean = CloseServiceHandle(ServiceHandle)
            Dim ret6 As Boolean = UnlockServiceDatabase(Lockstatus)
            If SCManagerHandle > 0 Then Dim ret5 As Boolean = CloseServiceHandle(SCManagerHandle)
            Return (True)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sets a service's description through ChangeServiceConfig2 at the description level. It
    ''' returns True or throws, and CreateAService calls it after creating a service.
    ''' </summary>
    Public Function SetServiceDesc(ByVal UNCDevname As String, ByVal ServiceName As String, ByVal NewDesc As String) As Boolean
        Const MaxCommandsForService As Integer = 3
        Dim lpsaActions(MaxCommandsForService - 1) As SC_ACTION
        Dim newdelaysa As New IntPtr
        Try
            Dim SCManagerHandle As Integer
            SCManagerHandle = OpenSCManager(UNCDevname, vbNullString, ServiceControlManagerType.SC_MANAGER_ALL_ACCESS)
            If SCManagerHandle < 1 Then Throw New Exception("Unable to open the Services Manager.")
            Dim Lockstatus As Integer
            Lockstatus = LockServiceDatabase(SCManagerHandle)
            If Lockstatus < 1 Then Throw New Exception("Unable to lock the Services Manager.")
            Dim ServiceHandle As Integer
            ServiceHandle = OpenService(SCManagerHandle, ServiceName, ACCESS_TYPE.SERVICE_ALL_ACCESS)
            If ServiceHandle < 1 Then UnlockServiceDatabase(Lockstatus) : CloseServiceHandle(SCManagerHandle) : Throw New Exception("Unable to open the Service for modification.")
            Dim mydesc As SERVICE_DESCRIPTION
            mydesc.lpDescription = NewDesc
            If ChangeServiceConfig2(ServiceHandle, InfoLevel.SERVICE_CONFIG_DESCRIPTION, mydesc) = False Then CloseServiceHandle(ServiceHandle) : UnlockServiceDatabase(Lockstatus) : CloseServiceHandle(SCManagerHandle) : Throw New Exception("Unable to obtain the Description")
            If ServiceHandle > 0 Then Dim ret2 As Boolean = CloseServiceHandle(ServiceHandle)
            Dim ret6 As Boolean = UnlockServiceDatabase(Lockstatus)
            If SCManagerHandle > 0 Then Dim ret5 As Boolean = CloseServiceHandle(SCManagerHandle)
            Return (True)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads a service's description in at most two passes. The first call uses a 4096-byte buffer;
    ''' if it fails and the API reports a larger size, the buffer is freed and reallocated to
    ''' exactly that size for a second call. Example: a description needing 5000 bytes fails the
    ''' first call, BytesNeeded becomes 5000, and the second call succeeds.
    ''' </summary>
    Public Function GetServiceDesc(ByVal UNCDevname As String, ByVal ServiceName As String) As String
        Const MaxCommandsForService As Integer = 3
        Dim lpsaActions(MaxCommandsForService - 1) As SC_ACTION
        Dim newdelaysa As New IntPtr
        Dim ret As Boolean
        Try
            Dim SCManagerHandle As Integer
            SCManagerHandle = OpenSCManager(UNCDevname, vbNullString, ServiceControlManagerType.SC_MANAGER_ALL_ACCESS)
            If SCManagerHandle < 1 Then Throw New Exception("Unable to open the Services Manager.")
            Dim Lockstatus As Integer
            Lockstatus = LockServiceDatabase(SCManagerHandle)
            If Lockstatus < 1 Then CloseServiceHandle(SCManagerHandle) : Throw New Exception("Unable to lock the Services Manager.")
            Dim ServiceHandle As Integer
            ServiceHandle = OpenService(SCManagerHandle, ServiceName, ACCESS_TYPE.SERVICE_ALL_ACCESS)
            If ServiceHandle < 1 Then UnlockServiceDatabase(Lockstatus) : CloseServiceHandle(SCManagerHandle) : Throw New Exception("Unable to open the Service for modification.")
            Dim BufLen As Integer
            ' Starts at 4096 to match the first buffer; the API overwrites it with the required
            ' size when the buffer is too small.
            Dim BytesNeeded As Integer = 4096
            Dim desc As String
            BufLen = 255
            desc = Space(255)

            Dim pi As IntPtr = Marshal.AllocHGlobal(4096)
            ret = QueryServiceDescription(ServiceHandle, InfoLevel.SERVICE_CONFIG_DESCRIPTION, pi, 4096, BytesNeeded)
            If ret = False And BytesNeeded > 0 Then
                Marshal.FreeHGlobal(pi)
                pi = Marshal.AllocHGlobal(BytesNeeded)
                Dim oldsize As Integer
                oldsize = BytesNeeded
                ' Cleared so that the second call's reported size is not mixed up with the first
                ' call's.
                BytesNeeded = 0
                ret = QueryServiceDescription(ServiceHandle, InfoLevel.SERVICE_CONFIG_DESCRIPTION, pi, oldsize, BytesNeeded)
                If ret = False Then Marshal.FreeHGlobal(pi) : CloseServiceHandle(ServiceHandle) : UnlockServiceDatabase(Lockstatus) : CloseServiceHandle(SCManagerHandle) : Throw New Exception("Unable to obtain the Description")
            End If

            ' The SERVICE_DESCRIPTION sits at the start of the buffer, and its string pointer
            ' points into the same buffer. Marshalling copies the text into a managed String,
            ' which has to happen before FreeHGlobal releases the buffer.
            Dim MyService1 As SERVICE_DESCRIPTION = CType(Marshal.PtrToStructure(pi, GetType(SERVICE_DESCRIPTION)), SERVICE_DESCRIPTION)

            desc = MyService1.lpDescription
            Marshal.FreeHGlobal(pi)
            If ServiceHandle > 0 Then Dim ret2 As Boolean = CloseServiceHandle(ServiceHandle)
            Dim ret6 As Boolean = UnlockServiceDatabase(Lockstatus)
            If SCManagerHandle > 0 Then Dim ret5 As Boolean = CloseServiceHandle(SCManagerHandle)
            ' Can be Nothing when the service has no description, because the API then returns a
            ' null string pointer.
            Return (desc)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Switches a service to run as LocalSystem with an empty password, then sets a fixed
    ''' description. The Finally block releases the handles and the lock on every path, both after
    ''' success and after a thrown error.
    ''' </summary>
    Public Sub MainXX(ByVal UNCDevname As String, ByVal ServiceName As String)
        Dim ret As Boolean
        Dim SCManagerHandle As Integer
        Dim Lockstatus As Integer
        Dim ServiceHandle As Integer
        Const MaxCommandsForService As Integer = 3
        Dim lpsaActions(MaxCommandsForService - 1) As SC_ACTION
        Dim newdelaysa As New IntPtr
        Dim mydesc As SERVICE_DESCRIPTION
        Dim myrecovery As SERVICE_FAILURE_ACTIONSS

        Try
            SCManagerHandle = OpenSCManager(UNCDevname, vbNullString, ServiceControlManagerType.SC_MANAGER_ALL_ACCESS)
            If SCManagerHandle < 1 Then Throw New Exception("Unable to open the Services Manager.")
            Lockstatus = LockServiceDatabase(SCManagerHandle)
            If Lockstatus < 1 Then Throw New Exception("Unable to lock the Services Manager.")
            ServiceHandle = OpenService(SCManagerHandle, ServiceName, ACCESS_TYPE.SERVICE_ALL_ACCESS)
            If ServiceHandle < 1 Then Throw New Exception("Unable to open the Service for modification.")

            Dim txt As String = "Test"
            ' The built-in LocalSystem account takes an empty password; NO_CHANGE and Nothing
            ' leave every other setting as it was.
            ret = ChangeServiceConfig(ServiceHandle, ServiceType.SERVICETYPE_NO_CHANGE, ServiceStartType.SERVICESTARTTYPE_NO_CHANGE, ServiceErrorControl.SERVICEERRORCONTROL_NO_CHANGE, Nothing, Nothing, Nothing, Nothing, "LocalSystem", "", Nothing)
            ' Writes the Win32 error from ChangeServiceConfig to the debug output; it is
            ' meaningful because that binding uses SetLastError.
            System.Diagnostics.Debug.Write(Marshal.GetLastWin32Error())
            If ret = False Then Throw New Exception("Unable to change the Service settings.")

            mydesc.lpDescription = "This is my custom description for my Windows Service Application!"
            If ChangeServiceConfig2(ServiceHandle, InfoLevel.SERVICE_CONFIG_DESCRIPTION, mydesc) = False Then Throw New Exception("Unable to set the Service description.")

        Catch ex As Exception
            Throw ex
        Finally
            ' newdelaysa is never allocated, so it stays IntPtr.Zero, and FreeHGlobal on zero does
            ' nothing.
            Marshal.FreeHGlobal(newdelaysa)
            If ServiceHandle > 0 Then Dim ret2 As Boolean = CloseServiceHandle(ServiceHandle)
            Dim ret6 As Boolean = UnlockServiceDatabase(Lockstatus)
            If SCManagerHandle > 0 Then Dim ret5 As Boolean = CloseServiceHandle(SCManagerHandle)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the named service on the given machine. It shows a message box and returns False if
    ''' the manager cannot be opened or locked or the service cannot be found; otherwise it returns
    ''' True, including after an exception inside the delete step.
    ''' </summary>
    Function DeleteServ(ByVal UncDevname As String, ByVal ServiceName As String) As Boolean
        Dim SCManagerHandle As Integer
        Dim Lockstatus As Integer
        Dim ServiceHandle As Integer
        Dim ret As Boolean
        Err.Clear()
        Try
            SCManagerHandle = OpenSCManager(UncDevname, vbNullString, ServiceControlManagerType.SC_MANAGER_ALL_ACCESS)
            ' OpenSCManager sets the last error, so ErrText can turn the code into readable text.
            ' The call result goes to ErrText's ByRef parameter through a temporary copy.
            If SCManagerHandle < 1 Then MsgBox("Unable to open the Services Manager." & ErrText(Marshal.GetLastWin32Error)) : Return (False)

            Lockstatus = LockServiceDatabase(SCManagerHandle)
            If Lockstatus < 1 Then MsgBox("Unable to lock the Services Manager." & ErrText(Marshal.GetLastWin32Error)) : CloseServiceHandle(SCManagerHandle) : Return (False)

            ServiceHandle = OpenService(SCManagerHandle, ServiceName, ACCESS_TYPE.SERVICE_ALL_ACCESS)
            If ServiceHandle < 1 Then MsgBox("Unable to find service " & ServiceName) : UnlockServiceDatabase(Lockstatus) : CloseServiceHandle(SCManagerHandle) : Return (False)

            Try
                ' Marks the service for deletion. main stops a running service before calling here
                ' so the removal is not held up by the running process.
                ret = DeleteService(ServiceHandle)
                If ret = False Then
                    Dim ret5 As Boolean = UnlockServiceDatabase(Lockstatus)
                    MsgBox("Delete Service Error " & ErrText(Marshal.GetLastWin32Error))
                    CloseServiceHandle(ServiceHandle)
                    CloseServiceHandle(SCManagerHandle)
                    Return (False)
                End If
            Catch ex As Exception
                Dim ret5 As Boolean = UnlockServiceDatabase(Lockstatus)
                MsgBox("Delete Service Error " & ex.Message & " " & ErrText(Marshal.GetLastWin32Error))
            End Try

            ' Closing this handle lets the SCM finish removing a service that has been marked for
            ' deletion.
            CloseServiceHandle(ServiceHandle)
            Dim ret4 As Boolean = UnlockServiceDatabase(Lockstatus)
            If SCManagerHandle > 0 Then Dim ret3 As Boolean = CloseServiceHandle(SCManagerHandle)
            Return (True)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Creates a service from the caller's raw CreateService arguments, then sets its description
    ''' through SetServiceDesc, which opens its own connection and lock. Failures to open the
    ''' manager or create the service return False and leave a message in InstallServiceErrorString.
    ''' A failure while setting the description throws, because SetServiceDesc throws and the outer
    ''' Catch rethrows.
    ''' </summary>
    Function CreateAService(ByVal UNCDevname As String, ByVal ServiceName As String, ByVal DisplayName As String, ByVal newdesc As String, ByVal dwDesiredAccess As Integer, ByVal dwServiceType As Integer, ByVal dwStartType As Integer, ByVal dwErrorControl As Integer, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpBinName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal LoadOrder As String, ByVal dwTagid As Integer, <MarshalAs(UnmanagedType.LPTStr)> ByVal dependencies As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lp As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lppass As String) As Boolean
        Dim TagId As Integer
        InstallServiceErrorString = String.Empty
        Err.Clear()
        Dim dwErr = Marshal.GetLastWin32Error()

        Try
            Dim SCManagerHandle As Integer
            SCManagerHandle = OpenSCManager(UNCDevname, vbNullString, ServiceControlManagerType.SC_MANAGER_ALL_ACCESS)
            If SCManagerHandle < 1 Then InstallServiceErrorString = "Unable to open the Services Manager." : Return (False)

            Try
                Dim MyServiceHandle As Integer
                Dim DWError As Integer

                ' Declare-based bindings record the last error, so the code captured on the next
                ' line explains a zero handle. Example: creating a name that already exists gives
                ' 0 here and that error code in the message.
                MyServiceHandle = CreateService(SCManagerHandle, ServiceName, DisplayName, dwDesiredAccess, dwServiceType, dwStartType, dwErrorControl, lpBinName, LoadOrder, TagId, dependencies, lp, lppass)
                DWError = Marshal.GetLastWin32Error()
                If MyServiceHandle = 0 Then
                    If SCManagerHandle > 0 Then Dim ret2 As Boolean = CloseServiceHandle(SCManagerHandle)
                    InstallServiceErrorString = "Unable to create service on " & UNCDevname & ".  Return code=" & CStr(DWError)
                    Return (False)
                End If
                ' The new service's handle is closed immediately; the description step reopens the
                ' service with its own handles.
                CloseServiceHandle(MyServiceHandle)
            Catch ex As Exception
                InstallServiceErrorString = "Error during InstallService:" & ex.Message
                Return (False)
            End Try

            ' The manager handle is closed before SetServiceDesc opens a second connection and
            ' takes the lock again.
            If SCManagerHandle > 0 Then Dim ret As Boolean = CloseServiceHandle(SCManagerHandle)
            If SetServiceDesc(UNCDevname, ServiceName, newdesc) = False Then
                If SCManagerHandle > 0 Then Dim ret As Boolean = CloseServiceHandle(SCManagerHandle)
                InstallServiceErrorString = "CreateService:Unable to set the Description on " & UNCDevname & ".  Return code=" & CStr(Marshal.GetLastWin32Error())
            End If
            Return (True)
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Enables the shutdown privilege in the current process token: the local privilege when
    ''' Devname equals mymachinename ignoring case, the remote one otherwise. Each failure shows a
    ''' message box with style 16 (critical icon), closes the token if it is open and exits, and the
    ''' function returns no value.
    ''' </summary>
    Public Function ChangePrivilege(ByVal Devname As String)
        Dim retval As Integer
        Dim phtok As Integer
        Dim pltpPrevious As New TOKEN_PRIVILEGES
        Dim lngBufferNeeded As Integer
        Dim ptpNew As New TOKEN_PRIVILEGES
        Dim lngBufferSize As Integer
        Dim mydevname As String

        If OpenProcessToken(GetCurrentProcess(), TOKEN_ADJUST_PRIVILEGES _
            Or TOKEN_QUERY, phtok) = 0 Then
            MsgBox("OpenProcessToken Error during reboot. Error code: " _
                & GetLastError, 16, "OpenProcessToken Error")
            Exit Function
        End If


        ' Example: main passes Environment.MachineName, which matches mymachinename and selects
        ' SeShutdownPrivilege; a name such as "\\HOST" never matches and selects the remote
        ' privilege.
        If Devname.ToUpper = mymachinename.ToUpper Then
            mydevname = SE_SHUTDOWN_NAME
        Else
            mydevname = SE_REMOTE_SHUTDOWN_NAME
        End If
        ' Looks the privilege up on the target system and writes its LUID straight into the single
        ' entry of ptpNew.
        If LookupPrivilegeValue(Devname, mydevname, _
            ptpNew.Privileges.pLuid) = 0 Then
            MsgBox("LookupPrivilegeValue Error during reboot. Error code: " _
                & GetLastError, 16, "LookupPrivilegeValue Error")
            CloseHandle(phtok)
            Exit Function
        End If
        ptpNew.PrivilegeCount = 1
        ptpNew.Privileges.Attributes = SE_PRIVILEGE_ENABLED
        ' Len on this structure gives 4 + 8 + 4 = 16 bytes, the size of a TOKEN_PRIVILEGES holding
        ' one entry.
        lngBufferSize = Len(ptpNew)
        ' DisableAllPrivileges is 0, so only the listed privilege changes. The earlier state goes
        ' into pltpPrevious, which has the same 16-byte size.
        retval = AdjustTokenPrivileges(phtok, 0, ptpNew, lngBufferSize, _
            pltpPrevious, lngBufferNeeded)

        If retval = 0 Then
            MsgBox("AdjustTokenPrivileges Error during reboot. Error code: " _
                & GetLastError, 16, "AdjustTokenPrivileges Error")
            CloseHandle(phtok)
            Exit Function
        End If
        CloseHandle(phtok)


    End Function

    ''' <summary>
    ''' Turns a Win32 error code into its system message, keeping only the first line. Example: a
    ''' 17-character message followed by CR LF gives retval 19, Left keeps 18 characters, and the CR
    ''' cut leaves the 17 characters. If FormatMessage returns 0, the text becomes "Error code"
    ''' followed by the number.
    ''' </summary>
    Public Function ErrText(ByRef vlmessageid As Integer) As String
        ' Any runtime error inside this function is skipped and execution goes on with the next
        ' statement.
        On Error Resume Next
        Dim retval As Integer
        If IsNothing(vlmessageid) Then vlmessageid = Marshal.GetLastWin32Error

        ' A 255-character buffer, matching the nSize passed to FormatMessage, so longer messages
        ' are not returned in full.
        Dim temp As String = Space(255)
        ' Language 0 lets the system choose the message language by its default lookup order; the
        ' source and argument parameters are not used with FROM_SYSTEM.
        retval = FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, 0, vlmessageid, 0, temp, 255, 0)
        If retval > 0 Then
            temp = Left$(temp, retval - 1)
        Else
            ' Str$ puts a leading space in front of non-negative numbers, so code 5 gives "Error
            ' code  5" with two spaces.
            temp = "Error code " & Str$(vlmessageid)
        End If
        ' System messages end with CR LF, and some run over several lines; cutting at the first CR
        ' keeps the text to one line.
        retval = InStr(temp, vbCr)
        If retval > 0 Then
            temp = Mid$(temp, 1, retval - 1)
        End If

        Return temp
    End Function


    ''' <summary>
    ''' Entry point: records the local machine name, stops the module's service if it is running,
    ''' then deletes it on this machine. DeleteServ is called whether or not the service was found,
    ''' and if it is absent DeleteServ reports that it cannot find it.
    ''' </summary>
    <STAThread()>
    Public Sub main()

        mymachinename = System.Environment.MachineName
        Dim i As Integer = 0
        Dim fgh As Boolean = False
        Dim myservice1 As System.ServiceProcess.ServiceController
        Dim myservices() As System.ServiceProcess.ServiceController
        Dim needreboot As Boolean = False
        ' Lists the services on the local machine only, which matches the local name later passed
        ' to DeleteServ.
        myservices = System.ServiceProcess.ServiceController.GetServices()
        For Each myservice1 In myservices
            ' The match ignores case, because service names are compared without regard to case.
            If myservice1.ServiceName.ToUpper = ServiceName.ToUpper Then
                If myservice1.Status = ServiceProcess.ServiceControllerStatus.Running Then
                    myservice1.Stop()
                    ' WaitForStatus has no timeout here, so the program blocks until the service
                    ' reports Stopped.
                    myservice1.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped)
                End If


                Exit For

            End If

        Next
        ' mymachinename is passed as the target, which OpenSCManager accepts for the local
        ' machine; failures are reported by DeleteServ's own message boxes, and its result changes
        ' nothing here.
        If DeleteServ(mymachinename, ServiceName) = True Then



        End If
    End Sub
End Module
