' Lists the shares on a computer through the NetAPI share calls, reads a share's access list out
' of its security descriptor, and removes shares either through the ADSI WinNT provider or through
' NetShareDel. GetMshares or GetMshares2 must run first: each empties the private Shares array and
' refills it with one record per share found. The indexed properties such as GetShareName and
' GetSharePath then read that array by position. GetShareSecurity and GetShareSecurity2 stand
' apart from the array. They take a server and share name, turn every access entry into readable
' text, and GetShareSecurity2 also raises SharePermInfo once for each entry. Native addresses are
' carried as 32-bit Integer values in the structures and declarations, so the layouts below line
' up with the native records only in a 32-bit process.
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.DirectoryServices
Imports System.Management

Public Class W32Shares

    Private Structure SecurityRecord
        Dim Who As String
        Dim Grights As String
        Dim Srights As String
        Dim Granthow As String
    End Structure

    ''' <summary>
    ''' Copies cbCopy bytes between two raw addresses given as numbers; it is used to copy a SID out
    ''' of an access entry into a block from AllocHGlobal.
    ''' </summary>
    Private Declare Ansi Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByVal hpvDest As Integer, ByVal hpvSource As Integer, ByVal cbCopy As Integer)
    ''' <summary>
    ''' Same native routine, but the destination is a managed Integer passed by reference, so
    ''' copying 4 bytes from an address reads one 32-bit value such as an access mask.
    ''' </summary>
    Private Declare Ansi Sub CopyMemory4 Lib "kernel32" Alias "RtlMoveMemory" (ByRef hpvDest As Integer, ByVal hpvSource As Integer, ByVal cbCopy As Integer)
    ''' <summary>
    ''' Variant that returns the API-allocated info buffer as an Integer address; both security
    ''' methods use it and release the buffer with NetAPIBufferFree in their Finally blocks.
    ''' </summary>
    Private Declare Auto Function NetShareGetInfo2 Lib "netapi32" Alias "NetShareGetInfo" (ByVal Servername As String, ByVal netname As String, ByVal dLevel As Integer, ByRef bufptr As Integer) As Integer
    Private Declare Auto Function NetShareGetInfo Lib "netapi32" Alias "NetShareGetInfo" (ByVal Servername As String, ByVal netname As String, ByVal dLevel As Integer, ByRef bufptr As IntPtr) As Integer
    Private Declare Ansi Function GetAclInformation2 Lib "advapi32.dll" Alias "GetAclInformation" (ByVal pacl As Integer, ByRef pAclInformation As ACL_SIZE_INFORMATION, ByVal nAclInformationLength As Integer, ByVal dwAclInformationClass As Integer) As Integer
    Private Declare Auto Function GetSecurityDescriptorDaclI Lib "advapi32.dll" Alias "GetSecurityDescriptorDacl" (ByVal ByvalpsecurityDescriptor As IntPtr, ByRef lpbDaclPresent As Integer, ByRef pDacl As Integer, ByRef lpbDaclDefaulted As Integer) As Integer
    Private Declare Ansi Function GetFileSecurity Lib "advapi32.dll" Alias "GetFileSecurityA" (ByVal lpFileName As String, ByVal RequestedInformation As Integer, ByVal pSecurityDescriptor As IntPtr, ByVal nLength As Integer, ByRef lpnLengthNeeded As Integer) As Boolean
    Private Declare Ansi Function LookupAccountSidP2 Lib "advapi32.dll" Alias "LookupAccountSidA" (ByVal lpSystemName As String, ByVal Sid As Integer, ByVal name As String, ByRef cbName As Integer, ByVal ReferencedDomainName As String, ByRef cbReferencedDomainName As Integer, ByRef peUse As Integer) As Integer
    Private Declare Ansi Function LookupAccountSidP Lib "advapi32.dll" Alias "LookupAccountSidA" (ByVal lpSystemName As String, ByVal Sid As Integer, ByVal name As String, ByRef cbName As Integer, ByVal ReferencedDomainName As String, ByRef cbReferencedDomainName As Integer, ByRef peUse As Integer) As Integer
    Private Declare Ansi Function LookupAccountSidT Lib "advapi32.dll" Alias "LookupAccountSidA" (ByVal lpSystemName As String, ByVal Sid As IntPtr, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef Name As String, ByRef cbname As Integer, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef ReferencedDomainName As String, ByRef cbReferencedDomainName As Integer, ByRef peUse As Integer) As Integer
    Private Declare Ansi Sub CopyMemory2 Lib "kernel32" Alias "RtlMoveMemory" (ByRef hpvDest As Integer, ByRef hpvSource As Integer, ByVal cbCopy As Integer)
    Private Declare Ansi Function LookupAccountSid Lib "advapi32.dll" Alias "LookupAccountSidA" (ByVal lpSystemName As String, ByRef Sid As Integer, ByVal Name As String, ByVal cbname As Integer, ByVal ReferencedDomainName As String, ByVal cbReferencedDomainName As Integer, ByRef peUse As Integer) As Integer
    Private Declare Ansi Function GetLengthSid Lib "advapi32.dll" (ByRef pSid As Integer) As Integer
    ''' <summary>
    ''' Takes the SID address by value, unlike GetLengthSid above, which passes a reference to an
    ''' Integer; the ACE loops need the by-value form because they already hold the SID's address.
    ''' </summary>
    Private Declare Auto Function GetLengthSidt Lib "advapi32.dll" Alias "GetLengthSid" (ByVal pSid As Integer) As Integer
    ''' <summary>
    ''' GetAce hands back the address of an entry inside the ACL itself rather than a copy, so the
    ''' ACE loops read through that address and never free it.
    ''' </summary>
    Private Declare Auto Function GetAce Lib "advapi32.dll" (ByVal pacl As Integer, ByVal dwAceIndex As Integer, ByRef pace As Integer) As Integer
    Private Declare Ansi Function GetComputerName Lib "kernel32" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
    Private Declare Ansi Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
    Private Declare Ansi Function LookupAccountName Lib "advapi32.dll" Alias "LookupAccountNameA" (ByVal lpSystemName As String, ByVal lpAccountName As String, ByVal Sid As Integer, ByVal cbSid As Integer, ByVal ReferencedDomainName As String, ByVal cbReferencedDomainName As Integer, ByVal peUse As Integer) As Integer
    Private Declare Ansi Function InitializeSecurityDescriptor Lib "advapi32.dll" (ByVal psecurityDescriptor As security_descriptor, ByVal dwRevision As Integer) As Integer
    Private Declare Ansi Function IsValidSecurityDescriptor Lib "advapi32.dll" (ByVal psecurityDescriptor As Integer) As Boolean
    Private Declare Ansi Function GetSecurityDescriptorLength Lib "advapi32.dll" (ByVal psecurityDescriptor As Integer) As Integer
    ''' <summary>
    ''' Unicode-only declaration; it returns 0 when the share was deleted, otherwise a NetAPI or
    ''' Win32 error code that Delshare passes straight to its caller.
    ''' </summary>
    Private Declare Unicode Function NetShareDel Lib "NetAPI32.dll" (ByVal spserver As String, ByVal shname As String, ByVal reserved As Integer) As Integer
    Private Declare Ansi Sub lstrcpyw Lib "kernel32" Alias "lstrcpyW" (ByRef RetVal As Byte, ByVal Ptr As Integer)
    Private Declare Ansi Sub NetAPIBufferFree Lib "NetAPI32.dll" Alias "NetApiBufferFree" (ByVal Ptr As Integer)
    ''' <summary>
    ''' bufptr is ByRef: on success the API replaces the caller's value with the address of a buffer
    ''' it allocated itself, and that buffer must be released with NetApiBufferFree.
    ''' </summary>
    Private Declare Auto Function NetShareEnum Lib "NetAPI32.dll" (ByVal LPServer As String, ByVal dlevel As Integer, ByRef bufptr As Integer, ByRef PrefMaxLen As Integer, ByRef eread As Integer, ByRef totalent As Integer, ByVal reshandle As Integer) As Integer
    Private Declare Ansi Function GlobalLock Lib "kernel32" (ByVal hMem As Int32) As Int32
    Private Declare Ansi Function GlobalUnlock Lib "kernel32" (ByVal hMem As Int32) As Int32
    Private Declare Ansi Function GlobalAlloc Lib "kernel32" (ByVal wflags As Int32, ByVal dwBytes As Int32) As Int32
    Private Declare Ansi Function GlobalFree Lib "kernel32" (ByVal hMem As Int32) As Int32

    ''' <summary>
    ''' Each of these share records holds only 4-byte Integer fields, so Len gives 4 bytes per
    ''' field; the enumeration loops step through the returned array by exactly that size.
    ''' </summary>
    Private Structure SHARE_INFO_0
        Dim shi0_netname As Integer
    End Structure

    Private Structure SHARE_INFO_1
        Dim shi1_netname As Integer
        Dim shi1_type As Integer
        Dim shi1_remark As Integer
    End Structure

    ''' <summary>
    ''' Level-2 share record: 8 Integer fields, so Len(shi2) is 32. The netname, remark, path and
    ''' passwd fields hold addresses of native strings rather than the text itself.
    ''' </summary>
    Private Structure SHARE_INFO_2
        Dim shi2_netname As Integer
        Dim shi2_type As Integer
        Dim shi2_remark As Integer
        Dim shi2_permissions As Integer
        Dim shi2_max_uses As Integer
        Dim shi2_current_uses As Integer
        Dim shi2_path As Integer
        Dim shi2_passwd As Integer
    End Structure

    Private Const MaxEntries As Short = 30
    ''' <summary>
    ''' Receives the account kind that LookupAccountSid writes into its peUse argument; the ACE
    ''' loops fill it but build their text only from the name and domain.
    ''' </summary>
    Private Enum sid_name_use As Integer
        typeuser = 1
        SidTypeGroup = 2
        SidTypeDomain = 3
        SidTypeAlias = 4
        SidTypeWellKnownGroup = 5
        SidTypeDeletedAccount = 6
        SidTypeInvalid = 7
        SidTypeUnknown = 8
        SidTypeComputer = 9

    End Enum
    ''' <summary>
    ''' Level-502 record: the level-2 fields followed by Reserved and the address of the share's
    ''' self-relative security descriptor, the field the security methods test and read.
    ''' </summary>
    Private Structure SHARE_INFO_502
        Dim netname As Integer
        Dim Type As Integer
        Dim Remark As Integer
        Dim permissions As Integer
        Dim max_uses As Integer
        Dim current_uses As Integer
        Dim Path As Integer
        Dim passwd As Integer
        Dim Reserved As Integer
        Dim security_descriptor As Integer
    End Structure

    Private Structure SHARE_INFO_1501
        Dim Reserved As Integer
        Dim security_descriptor As Integer
    End Structure

    Private Structure RSHARE_INFO_502
        Dim netname As String
        Dim Type As Integer
        Dim Remark As String
        Dim permissions As Integer
        Dim max_uses As Integer
        Dim current_uses As Integer
        Dim Path As String
        Dim passwd As String
        Dim Reserved As Integer
        Dim security_descriptor As Integer
    End Structure

    Private DACL_SECURITY_INFORMATION As Object = 4
    Dim FSAclerrorcode As Integer
    Dim FSACLCount As Integer
    Dim FSACL() As String
    Const STANDARD_RIGHTS_ALL As Integer = &H1F0000
    Const READ_CONTROL As Integer = &H20000
    Const STANDARD_RIGHTS_READ As Integer = &H20000
    Const STANDARD_RIGHTS_WRITE As Integer = &H20000
    Const STANDARD_RIGHTS_EXECUTE As Integer = &H20000
    Const STANDARD_RIGHTS_REQUIRED As Integer = &HF0000
    Const SYNChRONIZe As Integer = &H100000
    Const FILE_READ_DATA As Integer = &H1 '/ file & pipe
    Const FILE_LIST_DIRECTORY As Integer = &H1 'directory
    Const FILE_WRITE_DATA As Integer = &H2 'file & pipe
    Const FILE_ADD_FILE As Integer = &H2 'directory
    Const FILE_APPEND_DATA As Integer = &H4 'file
    Const FILE_ADD_SUBDIRECTORY As Integer = &H4 ' directory
    Const FILE_CREATE_PIPE_INSTANCE As Integer = &H4 ' named pipe
    Const FILE_READ_EA As Integer = &H8 ' file & directory
    Const FILE_WRITE_EA As Integer = &H10 ' file & directory
    Const FILE_EXECUTE As Integer = &H20 ' file
    Const FILE_DELETE_CHILD As Integer = &H40 ' directory
    Const FILE_READ_ATTRIBUTES As Integer = &H80 ' all
    Const FILE_WRITE_ATTRIBUTES As Integer = &H100 ' all
    Const FILE_ALL_ACCESS As Integer = &H1F01FF ' STANDARD_RIGHTS_REQUIRED + SYNCHRONIZE + &H1FF

    Const FILE_GENERIC_READ As Integer = &H120089
    Const FILE_GENERIC_WRITE As Integer = &H120116
    Const FILE_GENERIC_EXECUTE As Integer = &H1200A0

    Const TG_A As Integer = &H100000
    Const TG_W As Integer = &H200000
    Const TG_E As Integer = &H400000
    Const TG_R As Integer = &H800000
    Const GENERIC_ALL As Integer = &H10000000
    Const GENERIC_EXECUTE As Integer = &H20000000
    Const GENERIC_WRITE As Integer = &H40000000
    Const DELETE As Integer = &H10000
    Dim sidnames(8) As String

    Const ACCESS_ALLOWED_ACE_TYPE As Integer = &H1
    Const ACCESS_DENIED_ACE_TYPE As Integer = &H2
    Const ACCESS_AUDIT_ACE_TYPE As Integer = &H4
    Const ACCESS_ALARM_ACE_TYPE As Integer = &H8

    ''' <summary>
    ''' An allowed or denied entry is a 4-byte header, then a 4-byte mask, then the SID, which
    ''' starts where SidStart lies; the ACE loops find offsets 4 and 8 by adding Len values rather
    ''' than using these structures.
    ''' </summary>
    Private Structure ACCESS_ALLOWED_ACE
        Dim Header As ACE_HEADER
        Dim Mask As Integer
        Dim SidStart As Integer

    End Structure
    Private Structure ACCESS_DENIED_ACE
        Dim Header As ACE_HEADER
        Dim Mask As Integer
        Dim SidStart As Integer
    End Structure

    Const GMEM_MOVEABLE As Integer = &H2
    Const LMEM_FIXED As Integer = &H0
    Const LMEM_ZEROINIT As Integer = &H40
    ''' <summary>
    ''' Evaluates to &amp;H40 (zero-initialised fixed memory); GetShares16 and GetShares162 pass
    ''' LMEM_FIXED to GlobalAlloc instead.
    ''' </summary>
    Const lptr As Integer = (LMEM_FIXED Or LMEM_ZEROINIT)
    Const GENERIC_READ As Integer = &H80000000
    Const SECURITY_DESCRIPTOR_REVISION As Integer = 1
    Const SECURITY_DESCRIPTOR_MIN_LENGTH As Integer = 20
    Const SD_SIZE As Integer = 65536 + 20
    Const ACL_REVISION2 As Integer = 2
    Const ACL_REVISION As Integer = 2
    Const MAXDWORD As Integer = &HFFFF

    Const SidTypeUser As Integer = 1
    Const AclSizeInformation As Integer = 2

    Private Structure sid_and_attributes
        Dim pSid As Integer
        Dim Attributes As Integer
    End Structure

    Private Structure security_descriptor
        Dim Revision As Byte
        Dim Sbz1 As Byte
        Dim Control As Integer
        Dim Owner As Integer
        Dim group As Integer
        Dim sACL As ACL
        Dim Dacl As ACL
    End Structure

    ''' <summary>
    ''' Filled by GetAclInformation when asked for class 2 (AclSizeInformation). Three Integers give
    ''' Len = 12, the size passed to the call; AceCount bounds the ACE loops.
    ''' </summary>
    Private Structure ACL_SIZE_INFORMATION
        Dim AceCount As Integer
        Dim AclBytesInUse As Integer
        Dim AclBytesFree As Integer
    End Structure

    Private Structure ACL
        Dim AclRevision As Byte
        Dim Sbz1 As Byte
        Dim AclSize As Integer
        Dim AceCount As Integer
        Dim Sbz2 As Integer
    End Structure

    ''' <summary>
    ''' Two bytes and a Short make Len(ACE) = 4, the offset the ACE loops add to an entry's address
    ''' to reach its access mask.
    ''' </summary>
    Private Structure ACE_HEADER
        Dim AceType As Byte
        Dim AceFlags As Byte
        Dim AceSize As Short

    End Structure
    Private TempSecurity As SecurityRecord
    ''' <summary>
    ''' Holds the last nonzero NetShareEnum return code from either enumeration; a successful
    ''' enumeration does not reset it. GetLastErrorLong exposes it.
    ''' </summary>
    Private ZLastError As Integer
    Public Event ShowData(ByVal Devname As String, ByVal path As String, ByVal filez As String, ByVal perms As String, ByVal TaskNumber As Integer)
    Public Event ShareData(ByVal Devname As String, ByVal path As String, ByVal statusdata As String)
    ''' <summary>
    ''' Count of records written during the current enumeration; both enumeration methods reset it
    ''' to zero and return its final value.
    ''' </summary>
    Private Sharecount As Integer
    ''' <summary>
    ''' One enumerated share in managed form: the native strings are copied in, and the numeric type
    ''' is turned into text by ShareTypeName.
    ''' </summary>
    Private Structure MYSHARE_INFO_2
        Dim sharename As String
        Dim SHAREPATH As String
        Dim SHARECOMMENT As String
        Dim SHARETYPE As String
        Dim MAXUses As Integer
    End Structure
    Private Structure MYSHARE_INFO_2O
        Dim sharename As String
        Dim SHAREPATH As String
        Dim SHARECOMMENT As String
        Dim SHARETYPE As String
        Dim SHAREPERMS As String
    End Structure

    ''' <summary>
    ''' Filled by GetShares16 or GetShares162 and read by index through the properties. It is
    ''' Nothing until an enumeration stores at least one share, so reading any property before then
    ''' throws.
    ''' </summary>
    Private Shares() As MYSHARE_INFO_2
    ''' <summary>
    ''' Raised by GetShareSecurity2 once per access entry. fc, ch and reed receive full control,
    ''' write and read/execute in that order. AorD is 1 for a denied entry and 0 otherwise.
    ''' </summary>
    Public Event SharePermInfo(ByVal User As String, ByVal fc As Boolean, ByVal ch As Boolean, ByVal reed As Boolean, ByVal AorD As Integer)
    ''' <summary>
    ''' Default property, so obj(0) gives the first share's maximum connection count as text; the
    ''' share calls report -1 when the number of uses is unlimited. GetShares162 leaves this field
    ''' at 0.
    ''' </summary>
    Default Public ReadOnly Property GetMaxUses(ByVal index As Short) As String
        Get
            GetMaxUses = Shares(index).MAXUses.ToString
        End Get
    End Property
    ''' <summary>
    ''' Removes a share through the ADSI WinNT provider, where LanmanServer's children are the
    ''' shares. The name match ignores case, and only the first match is removed. Returns whether
    ''' a share was removed; an error is thrown to the caller.
    ''' </summary>
    Private Function RemoveShare(ByVal DEVName As String, ByVal Sharename As String) As Boolean
        Dim removed As Boolean = False
        Using serverEntry As New DirectoryServices.DirectoryEntry
            serverEntry.Path = "WinNT://" + DEVName + "/LanmanServer"
            Dim shareEntries = serverEntry.Children

            For Each share As DirectoryServices.DirectoryEntry In shareEntries
                Using share
                    Dim xs As String = share.Name
                    ' Both sides are upper-cased, so "Public" matches a child named "PUBLIC".
                    If xs.ToUpper = Sharename.ToUpper Then
                        shareEntries.Remove(share)
                        ' The removal is written to the server by committing the parent entry, not
                        ' the removed child.
                        serverEntry.CommitChanges()
                        removed = True
                        Exit For
                    End If
                End Using
            Next
        End Using
        Return removed
    End Function

    ''' <summary>
    ''' Removes a share through RemoveShare and returns the text to show.
    ''' </summary>
    Public Function StopSharing(ByVal DEVName As String, ByVal Sharename As String) As String
        ' Any exception from the directory calls, for example an unreachable host or missing
        ' rights, becomes part of the returned text instead of reaching the caller.
        Try
            Dim removed As Boolean = RemoveShare(DEVName, Sharename)


            ' This text is returned only when a share name matched.
            If removed Then
                StopSharing = "Share removed successfully"
            Else
                StopSharing = "Error removing share " + Sharename + " on " + DEVName + ".  Share not found."
            End If
        Catch ex As Exception
            StopSharing = "Error removing share " + Sharename + " on " + DEVName + ".  " + ex.Message
        End Try


    End Function

    ''' <summary>
    ''' Returns the text that ShareTypeName produced for this share, such as "Disk(Drive)" or
    ''' "IPC(Admin)".
    ''' </summary>
    ReadOnly Property GetShareType(ByVal index As Short) As String
        Get
            Return Shares(index).SHARETYPE
        End Get
    End Property

    ''' <summary>
    ''' Returns "QX0000" only when index is 1223; for every other index the result is Nothing.
    ''' Shares is not read.
    ''' </summary>
    ReadOnly Property GetShareZf(ByVal index As Short) As String
        Get
            If index = 1223 Then GetShareZf = "QX0000"
        End Get
    End Property
    ''' <summary>
    ''' Returns the last nonzero code stored by an enumeration, or 0 if none has failed since the
    ''' object was created.
    ''' </summary>
    ReadOnly Property GetLastErrorLong() As Integer
        Get
            GetLastErrorLong = ZLastError
        End Get
    End Property

    ''' <summary>
    ''' Valid indexes run from 0 to the count returned by the last enumeration minus 1; a larger
    ''' index throws, because the array is one element longer than that count at most.
    ''' </summary>
    ReadOnly Property GetSharePath(ByVal index As Short) As String
        Get
            GetSharePath = Shares(index).SHAREPATH
        End Get
    End Property
    ReadOnly Property GetShareName(ByVal index As Short) As String
        Get
            GetShareName = Shares(index).sharename

        End Get
    End Property
    ReadOnly Property GetShareCOMMENT(ByVal index As Short) As String
        Get
            GetShareCOMMENT = Shares(index).SHARECOMMENT
        End Get
    End Property
    ReadOnly Property GetSharePerms(ByVal index As Short) As String
        Get

        End Get
    End Property

    ''' <summary>
    ''' Getter with side effects: it discards the previous list, enumerates ZComputername at level 2
    ''' and returns the number of shares read, 0 on failure.
    ''' </summary>
    ReadOnly Property GetMshares(ByVal ZComputername As String, Optional ByVal mytasknumber As Integer = -1) As Integer
        Get

            ' Clearing first means ReDim Preserve inside the enumeration starts from an empty
            ' array, so no records from an earlier computer survive.
            Shares = Nothing
            Return GetShares16(ZComputername, mytasknumber)
        End Get
    End Property
    ''' <summary>
    ''' Same as GetMshares, but it enumerates through GetShares162, which does not fill MAXUses.
    ''' </summary>
    ReadOnly Property GetMshares2(ByVal ZComputername As String, Optional ByVal mytasknumber As Integer = -1) As Integer
        Get

            Shares = Nothing
            Return GetShares162(ZComputername, mytasknumber)
        End Get
    End Property
    ''' <summary>
    ''' Deletes the share through NetShareDel and returns its code: 0 for success, otherwise the
    ''' NetAPI or Win32 error.
    ''' </summary>
    ReadOnly Property Delshare(ByVal ZComputername As String, ByVal sharename As String) As Integer
        Get
            Dim hservername As String
            Dim hsharename As String
            hservername = ZComputername
            hsharename = sharename
            Delshare = NetShareDel(hservername, hsharename, 0)


        End Get
    End Property
    ''' <summary>
    ''' Enumerates shares at level 2, copies each native record into Shares, and returns the number
    ''' copied. A failing call leaves the count at whatever was read before it.
    ''' </summary>
    Private Function GetShares16(ByRef sdevice As String, ByVal mytasknumber As Integer) As Integer
        Dim Buf() As Byte
        Dim bufptr As Integer
        Dim retval As Boolean
        Dim eread As Integer
        Dim has_more As Boolean
        Dim shnum As Short
        Dim x As Integer
        Dim i1 As Integer
        Dim idx As Integer
        Dim i As Integer
        Dim j As Integer
        Dim ServerName1 As String
        Dim shi2 As SHARE_INFO_2
        Dim bufsize As Integer
        Dim lpg As Integer
        Dim zz As Integer
        Dim lpl As Integer
        Dim svcinf As RSHARE_INFO_502
        Dim retcode As Integer
        Dim zzname As String
        Dim Prefmax As Integer
        Dim totalent As Integer
        Dim reshandle As Integer
        ' SHARE_INFO_2 is 32 bytes, so bufsize and the preferred maximum length are 30 * 32 = 960
        ' bytes.
        bufsize = 30 * Len(shi2)

        idx = 0
        Prefmax = bufsize
        Sharecount = 0
        zzname = sdevice
        reshandle = 0
        ' This GlobalAlloc block is only a starting value for bufptr; NetShareEnum writes its own
        ' buffer address over it. lpg keeps the original handle so it can be freed at the end.
        bufptr = GlobalAlloc(LMEM_FIXED, bufsize)
        lpl = GlobalLock(bufptr)
        ' If the allocation or lock fails, the method shows a message and returns 0 without
        ' touching Shares.
        If lpl = 0 Or bufptr = 0 Then
            MsgBox("Error Allocating Memory for Share Enumeration")
            Return (0)
        End If
        Dim pservername As String
        Dim zrc As Integer
        pservername = "\\" + UCase(sdevice)
        lpg = bufptr
        retcode = 0
        retval = False
        Do While Not retval
            ' With level 2, eread receives how many records were placed in the returned buffer and
            ' totalent how many exist; reshandle carries the resume position between calls.
            retcode = NetShareEnum(zzname, 2, bufptr, Prefmax, eread, totalent, reshandle)

            ' Any nonzero code, including the code that signals more data, stores the code in
            ' ZLastError and leaves the loop. The returned buffer is freed only when the API
            ' replaced the GlobalAlloc address.
            If retcode <> 0 Then
                ZLastError = retcode
                If bufptr <> 0 And bufptr <> lpg Then NetAPIBufferFree(bufptr)
                Exit Do
            End If
            ' zz keeps the start of the API buffer, because bufptr is moved forward record by
            ' record and the whole buffer must be freed from its start.
            zz = bufptr

            ' Upper bound Sharecount + eread gives room for eread new records plus one extra
            ' element. For example, 5 shares on the first pass give Shares(0 To 5), with index 5
            ' left empty.
            ReDim Preserve Shares(CInt(Sharecount + eread))
            For x = 0 To CInt(eread - 1)
                Debug.Assert(bufptr <> 0, "")
                j = bufptr
                If j = 0 Then
                    MsgBox("An Error occurred While getting the Share List")
                End If
                ' Copies the 32-byte record at the current address into a managed structure; the
                ' string fields are still native addresses.
                shi2 = CType(PtrToStructure(New System.IntPtr(bufptr), GetType(SHARE_INFO_2)), SHARE_INFO_2)
                ReDim Buf(512)
                Dim sp As String
                Dim mynewptr As System.IntPtr
                mynewptr = New System.IntPtr(shi2.shi2_netname)
                ' Auto marshaling reads the UTF-16 text that the Auto-declared NetShareEnum
                ' returns, stopping at its terminating null.
                sp = PtrToStringAuto(mynewptr)
                Shares(Sharecount).sharename = sp
                ReDim Buf(512)
                mynewptr = New System.IntPtr(shi2.shi2_remark)
                sp = PtrToStringAuto(mynewptr)
                Shares(Sharecount).SHARECOMMENT = sp
                ReDim Buf(512)

                mynewptr = New System.IntPtr(shi2.shi2_path)
                sp = PtrToStringAuto(mynewptr)
                Shares(Sharecount).SHAREPATH = sp
                ' The numeric type is converted to its decimal text before lookup. Type 0 gives
                ' "0" and then "Disk(Drive)".
                Shares(Sharecount).SHARETYPE = ShareTypeName((shi2.shi2_type.ToString))
                Shares(Sharecount).MAXUses = shi2.shi2_max_uses
                ' Advances to the next record: with 32-byte records the third share starts at
                ' buffer start + 64.
                bufptr = CInt(bufptr + Len(shi2))
                Sharecount = Sharecount + 1
            Next x
            ' Freed only after every string has been copied into managed memory, because the
            ' records point into this buffer.
            NetAPIBufferFree(zz)
            ' Reached only after a zero return code, so a successful call ends the loop after one
            ' pass.
            retval = (retcode = 0)
        Loop
        ' Releases the placeholder block from GlobalAlloc, not the API buffer, which was already
        ' freed through zz.
        lpl = GlobalFree(lpg)

        Erase Buf
        Return (Sharecount)
    End Function
    ''' <summary>
    ''' Same enumeration as GetShares16, step for step, except that MAXUses is not copied into the
    ''' records.
    ''' </summary>
    Private Function GetShares162(ByRef sdevice As String, ByVal mytasknumber As Integer) As Integer
        Dim Buf() As Byte
        Dim bufptr As Integer
        Dim retval As Boolean
        Dim eread As Integer
        Dim has_more As Boolean
        Dim shnum As Short
        Dim x As Integer
        Dim i1 As Integer
        Dim idx As Integer
        Dim i As Integer
        Dim j As Integer
        Dim ServerName1 As String
        Dim shi2 As SHARE_INFO_2
        Dim bufsize As Integer
        Dim lpg As Integer
        Dim zz As Integer
        Dim lpl As Integer
        Dim svcinf As RSHARE_INFO_502
        Dim retcode As Integer
        Dim zzname As String
        Dim Prefmax As Integer
        Dim totalent As Integer
        Dim reshandle As Integer
        bufsize = 30 * Len(shi2)

        idx = 0
        Prefmax = bufsize
        Sharecount = 0
        zzname = sdevice
        reshandle = 0
        bufptr = GlobalAlloc(LMEM_FIXED, bufsize)
        lpl = GlobalLock(bufptr)
        If lpl = 0 Or bufptr = 0 Then
            MsgBox("Error Allocating Memory for Share Enumeration")
            Return (0)
        End If
        Dim pservername As String
        Dim zrc As Integer
        pservername = "\\" + UCase(ServerName1)
        lpg = bufptr
        retcode = 0
        retval = False
        Do While Not retval
            retcode = NetShareEnum(zzname, 2, bufptr, Prefmax, eread, totalent, reshandle)

            If retcode <> 0 Then
                ZLastError = retcode
                If bufptr <> 0 And bufptr <> lpg Then NetAPIBufferFree(bufptr)
                Exit Do
            End If
            zz = bufptr

            ReDim Preserve Shares(CInt(Sharecount + eread))
            For x = 0 To CInt(eread - 1)
                Debug.Assert(bufptr <> 0, "")
                j = bufptr
                If j = 0 Then
                    MsgBox("An Error occurred While getting the Share List")
                End If
                shi2 = CType(PtrToStructure(New System.IntPtr(bufptr), GetType(SHARE_INFO_2)), SHARE_INFO_2)
                ReDim Buf(512)
                Dim sp As String
                Dim mynewptr As System.IntPtr
                mynewptr = New System.IntPtr(shi2.shi2_netname)
                sp = PtrToStringAuto(mynewptr)
                Shares(Sharecount).sharename = sp
                ReDim Buf(512)
                mynewptr = New System.IntPtr(shi2.shi2_remark)
                sp = PtrToStringAuto(mynewptr)
                Shares(Sharecount).SHARECOMMENT = sp
                ReDim Buf(512)

                mynewptr = New System.IntPtr(shi2.shi2_path)
                sp = PtrToStringAuto(mynewptr)
                Shares(Sharecount).SHAREPATH = sp
                ' MAXUses is not assigned here, so every record filled by this method keeps 0 in
                ' that field.
                Shares(Sharecount).SHARETYPE = ShareTypeName((shi2.shi2_type.ToString))

                bufptr = CInt(bufptr + Len(shi2))
                Sharecount = Sharecount + 1
            Next x
            NetAPIBufferFree(zz)
            retval = (retcode = 0)
        Loop
        lpl = GlobalFree(lpg)

        Erase Buf
        Return (Sharecount)
    End Function

    ''' <summary>
    ''' Called from New, so Shares starts out as Nothing and every index property throws until an
    ''' enumeration has run.
    ''' </summary>
    Private Sub Class_Init()
        On Error Resume Next
        Shares = Nothing
        On Error GoTo 0
    End Sub
    Public Sub New()
        Class_Init()
    End Sub


    Private Sub Class_Terminate_Renamed()
        On Error Resume Next
        Shares = Nothing
    End Sub

#Region "Security"
    ''' <summary>
    ''' Reads the level-502 information of one share, checks its security descriptor, walks the DACL
    ''' and returns one text line listing each entry's rights, kind and account. Failures before the
    ''' walk return a status text or show a message box and return Nothing.
    ''' </summary>
    Public Function GetShareSecurity(ByVal Servername As String, ByVal sharename As String) As String
        Dim ahString As String
        Dim jhstr As String
        Dim ZGotevent As Boolean
        Dim SecurityPath As String
        Dim ih As Integer
        Dim hil As Integer
        Dim zhx As Integer
        Dim zpointer As IntPtr
        Dim XBuf(8192) As Byte
        Dim fh As Integer
        Dim apiliberror As Boolean
        Dim fli As Integer
        Dim tcb As Integer
        Dim zc As Boolean
        Dim zfindfirstinfo As Object
        Dim sPath As String
        Dim kX1 As Integer
        Dim xh As Integer
        Dim aaa As Integer
        Dim psid As Integer
        Dim ih1 As Integer
        Dim ihd As Integer
        Dim ild As Integer
        Dim iha As Integer
        Dim k As Integer
        Dim s As Integer
        Dim AceListPtr As Integer
        Dim AceMaskPtr As Integer
        Dim AceMaskPtrb As Integer
        Dim AceListPtrb As Integer
        Dim abSid() As Byte
        Dim ix4 As Integer
        Dim ix5 As Integer
        Dim ACE_ADA As ACCESS_DENIED_ACE
        Dim ACE_AA As ACCESS_ALLOWED_ACE
        Dim ACE As ACE_HEADER
        Dim ACEPtr As Integer
        Dim AceInfo(255) As Byte
        Dim AceType As String
        Dim lpg As Integer
        Dim AceSidPtr As Integer
        Dim Zwho As String = ""
        Dim returnServname As String
        Dim p As Integer
        Dim ZMYSHARE_INFO_502 As SHARE_INFO_502
        Dim qp As Integer
        Dim SHARE_INFO_501 As SHARE_INFO_1501
        Dim sharebuf As String
        Dim sharebuf2 As String
        Dim sharebuf3 As String
        Dim test As String
        Dim Gotright As Boolean
        Dim AccessName As String
        Dim access As Integer
        Dim Rwho As String
        Dim f As Integer
        Dim fx As Integer
        Dim sd As security_descriptor
        Dim junk As Integer
        Dim Name As String
        Dim domainName As String
        Dim i As sid_name_use
        Dim D As Integer
        Dim finish As Integer
        Dim ThenameLen As Integer
        Dim ThedomainNameLen As Integer
        Dim temp2 As String
        Dim n As Integer
        Dim ZServername As String = Servername
        Dim psidx As Integer
        Dim AclSizeInfo As ACL_SIZE_INFORMATION

        ' The name strings are sent with an explicit trailing null character.
        sharebuf2 = Servername + vbNullChar
        sharebuf3 = sharename + vbNullChar
        Dim ZRCX As Integer
        ' Level 502 is requested because it is the level that carries the share's security
        ' descriptor address.
        ZRCX = NetShareGetInfo2(sharebuf2, sharebuf3, 502, psid)
        Dim zdesc As String
        Dim ztype As String
        Dim zremark As String
        Dim mynewptr As System.IntPtr
        Try
        If ZRCX = 0 Then ' Success
            mynewptr = New System.IntPtr(psid)
            ' psid now holds the address of the API-allocated SHARE_INFO_502; its netname, path
            ' and remark are read out as text before the descriptor is examined.
            ZMYSHARE_INFO_502 = CType(PtrToStructure(mynewptr, GetType(SHARE_INFO_502)), SHARE_INFO_502)
            mynewptr = New System.IntPtr(ZMYSHARE_INFO_502.netname)
            Dim zch As String
            zch = PtrToStringAuto(mynewptr)
            zdesc = zch
            mynewptr = New System.IntPtr(ZMYSHARE_INFO_502.Path)
            ztype = PtrToStringAuto(mynewptr)
            mynewptr = New System.IntPtr(ZMYSHARE_INFO_502.Remark)
            zremark = PtrToStringAuto(mynewptr)
            SecurityPath = ztype
            ' Freed at the end, once the descriptor has been read. Only a positive address is
            ' freed; a zero or negative value skips the free.
            psidx = psid
        Else
            MsgBox("Error getting share information for " + sharename + " Return code = " + Str(ZRCX))
            Exit Function
        End If

        ' A zero descriptor address or a descriptor that fails validation yields "No Share
        ' Security" before any length or DACL call is made.
        qp = IsValidSecurityDescriptor(ZMYSHARE_INFO_502.security_descriptor)
        If ZMYSHARE_INFO_502.security_descriptor = 0 Or qp = False Then ' NO SECURITY
            GetShareSecurity = "No Share Security"
            Exit Function
        End If
        ' The descriptor length is read first so that exactly that many bytes are copied into
        ' XBuf.
        s = GetSecurityDescriptorLength(ZMYSHARE_INFO_502.security_descriptor)
        mynewptr = New System.IntPtr(ZMYSHARE_INFO_502.security_descriptor)
        ' Marshal.Copy throws if the descriptor is longer than XBuf's 8193 bytes. In this method
        ' there is no Catch, so the exception reaches the caller.
        Runtime.InteropServices.Marshal.Copy(mynewptr, XBuf, 0, s)
        mynewptr = New System.IntPtr(ZMYSHARE_INFO_502.security_descriptor)
        sd = CType(PtrToStructure(mynewptr, GetType(security_descriptor)), security_descriptor)
        mynewptr = New System.IntPtr(ZMYSHARE_INFO_502.security_descriptor)
        ' f receives whether a DACL is present, AceListPtr the DACL address, and fx whether the
        ' DACL was defaulted. The return code itself is not tested.
        ZRCX = GetSecurityDescriptorDaclI(mynewptr, f, AceListPtr, fx)
        ' Checked after the copy and DACL calls have already run, so a zero length ends the method
        ' only at this point.
        If s = 0 Then ' ERROR
            GetShareSecurity = "Unable to get Security Descriptor. RC:" + s.ToString
            Exit Function
        End If
        Err.Clear()
        ' f = 0 means the descriptor carries no DACL at all, which is reported separately from a
        ' DACL address of zero below.
        If f = 0 Then ' NO DACL PRESENT
            GetShareSecurity = "No ACL information available RC:" + s.ToString
            Exit Function
        End If
        If AceListPtr = 0 Then
            GetShareSecurity = "No ACL Found RC:" + s.ToString
            Exit Function
        End If
        ' Asks only for the size information; its AceCount decides how many times GetAce is
        ' called.
        ZRCX = GetAclInformation2(AceListPtr, AclSizeInfo, Len(AclSizeInfo), AclSizeInformation)
        If ZRCX = 0 Then
            GetShareSecurity = "Unable to get ACL From Descriptor RC:" + Err.LastDllError.ToString
            Exit Function
        End If
        If f <> 0 Then
            If AclSizeInfo.AceCount > 0 Then
                ' s is reused as the entry index, because the descriptor length is no longer
                ' needed once the checks above have passed.
                For s = 0 To AclSizeInfo.AceCount - 1
                    psid = 0
                    ZRCX = GetAce(AceListPtr, s, psid)
                    AceType = ""
                    If ZRCX = 0 Then
                        GetShareSecurity = "Unable to obtain Ace. RC:" + Err.LastDllError.ToString
                        Exit Function
                    End If
                    mynewptr = New System.IntPtr(psid)
                    ' Reads the 4-byte header at the entry's address; AceType decides the wording
                    ' and AceSize is not used.
                    ACE = CType(Runtime.InteropServices.Marshal.PtrToStructure(mynewptr, GetType(ACE_HEADER)), ACE_HEADER)
                    aaa = psid
                    ' Entry layout: a 4-byte header, a 4-byte mask, then the SID. For an entry at
                    ' address A the mask is read from A + 4, and since Len(aaa) is 4, the SID
                    ' starts at A + 8.
                    aaa = aaa + Len(ACE)
                    CopyMemory4(AceMaskPtr, aaa, Len(AceMaskPtr))
                    ahString = ""
                    aaa = aaa + Len(aaa) ' Beginning of SID
                    ' The SID length is read in place and the SID is copied into a separate
                    ' HGlobal block, whose address is then passed to LookupAccountSid and freed
                    ' after the second lookup.
                    ix4 = GetLengthSidt(aaa)
                    Dim pa As System.IntPtr
                    pa = Runtime.InteropServices.Marshal.AllocHGlobal(ix4)
                    CopyMemory(pa.ToInt32, aaa, ix4)
                    ' Kinds 0 to 3 get wording; any other kind leaves AceType empty, so that line
                    ' of the output shows only the rights and the account.
                    If ACE.AceType = 0 Then
                        AceType = " granted to"
                    End If
                    If ACE.AceType = 1 Then
                        AceType = " denied to"
                    End If
                    If ACE.AceType = 2 Then
                        AceType = " being audited for"
                    End If
                    If ACE.AceType = 3 Then
                        AceType = " being audited for"
                    End If
                    Name = Space(255)
                    domainName = Space(255)
                    ThenameLen = 0
                    ThedomainNameLen = 0
                    ZServername = Servername
                    i = 0
                    ' First lookup passes zero lengths, so the call writes the required name and
                    ' domain sizes into ThenameLen and ThedomainNameLen.
                    ZRCX = LookupAccountSidP(ZServername, pa.ToInt32, Name, ThenameLen, domainName, ThedomainNameLen, i)
                    ' Buffers are then sized one character beyond the reported lengths and the
                    ' lookup is repeated to fetch the names themselves.
                    Name = Space(ThenameLen + 1)
                    domainName = Space(ThedomainNameLen + 1)
                    ZRCX = LookupAccountSidP(ZServername, pa.ToInt32, Name, ThenameLen, domainName, ThedomainNameLen, i)
                    Runtime.InteropServices.Marshal.FreeHGlobal(pa)
                    temp2 = Trim(Name)
                    ' The ANSI lookup leaves a null terminator inside the space-filled buffer, so
                    ' the text is cut at the first null.
                    finish = InStr(temp2, vbNullChar)
                    If finish > 0 Then
                        temp2 = Mid(temp2, 1, finish - 1)
                    End If
                    sharebuf = Trim(domainName)
                    finish = InStr(sharebuf, vbNullChar)
                    If finish > 0 Then
                        sharebuf = Mid(sharebuf, 1, finish - 1)
                    End If
                    ' An empty domain or "BUILTIN" shows only the account name, so
                    ' "BUILTIN\Administrators" appears as "Administrators". Any other domain gives
                    ' "DOMAIN\account".
                    If sharebuf = "BUILTIN" Or Len(sharebuf) = 0 Then
                        sharebuf = Trim(temp2)
                    Else
                        sharebuf = sharebuf + "\" + Trim(temp2)

                    End If

                    jhstr = ""
                    AceMaskPtrb = AceMaskPtr
                    'ALL, Write, Execute, Read 
                    If (AceMaskPtrb And GENERIC_ALL) = GENERIC_ALL Then
                        jhstr = "Full Rights"
                    Else
                        If (AceMaskPtrb And GENERIC_WRITE) = GENERIC_WRITE Then
                            jhstr = jhstr + "W"
                        End If
                        If (AceMaskPtrb And GENERIC_EXECUTE) = GENERIC_EXECUTE Then
                            jhstr = jhstr + "X"
                        End If
                        If (AceMaskPtrb And GENERIC_READ) = GENERIC_READ Then
                            jhstr = jhstr + "R"
                        End If
                    End If
                    ' Builds the rights text from the file-access bits. Mask &H1F01FF contains
                    ' every FILE_ALL_ACCESS bit and gives "Full Rights". Mask &H1200A9 has bits
                    ' &H1 and &H20 but not &H2, so it gives "RX".
                    AccessName = ""
                    If (AceMaskPtrb And FILE_ALL_ACCESS) = FILE_ALL_ACCESS Then
                        AccessName = "Full Rights"
                    Else
                        If (AceMaskPtrb And FILE_READ_DATA) = FILE_READ_DATA Then
                            AccessName = AccessName + "R"
                        End If
                        If (AceMaskPtrb And FILE_EXECUTE) = FILE_EXECUTE Then
                            AccessName = AccessName + "X"
                        End If
                        If (AceMaskPtrb And FILE_WRITE_DATA) = FILE_WRITE_DATA Then
                            AccessName = AccessName + "W"
                        End If
                    End If
                    ' Every entry appends one segment, for example "Accessrights [RX]  granted to
                    ' Everyone ", so the result is all entries joined end to end.
                    Zwho = Zwho + "Accessrights [" + AccessName + "] " + AceType + " " + sharebuf + " "
                Next
                GetShareSecurity = Zwho

            Else
                ' A present DACL with no entries is reported as an empty access list.
                GetShareSecurity = "ERROR-Share contains an empty access list"

            End If
        Else

        End If
        Finally
            ' Runs on every exit from the Try, including the early Exit Function statements, so
            ' the level-502 buffer is released whenever psidx was set.
            If psidx > 0 Then NetAPIBufferFree(psidx)
        End Try


    End Function

    ''' <summary>
    ''' Same removal as StopSharing, through RemoveShare. Only the wording of the returned text
    ''' differs.
    ''' </summary>
    Public Function StopShare(ByVal Devname As String, ByVal Sharename As String) As String
        Try
            Dim removed As Boolean = RemoveShare(Devname, Sharename)

            ' This success text is returned only when a child matched Sharename.
            If removed Then
                StopShare = "Share " + Sharename + " on " + Devname + " removed successfully."
            Else
                StopShare = "Share " + Sharename + " on " + Devname + " removal failed. Share not found."
            End If

        Catch ex As Exception
            StopShare = "Share " + Sharename + " on " + Devname + " removal failed. " + ex.Message

        End Try


    End Function


    ''' <summary>
    ''' Performs the same DACL walk and builds the same text as GetShareSecurity, and also raises
    ''' SharePermInfo once for each entry. Exceptions inside the Try show a message box rather than
    ''' reaching the caller.
    ''' </summary>
    Public Function GetShareSecurity2(ByVal Servername As String, ByVal sharename As String) As String
        Dim ahString As String
        Dim jhstr As String
        Dim ZGotevent As Boolean
        Dim SecurityPath As String
        Dim ih As Integer
        Dim hil As Integer
        Dim zhx As Integer
        Dim zpointer As IntPtr
        Dim XBuf(8192) As Byte
        Dim fh As Integer
        Dim apiliberror As Boolean
        Dim fli As Integer
        Dim tcb As Integer
        Dim zc As Boolean
        Dim zfindfirstinfo As Object
        Dim sPath As String
        Dim kX1 As Integer
        Dim xh As Integer
        Dim aaa As Integer
        Dim psid As Integer
        Dim ih1 As Integer
        Dim ihd As Integer
        Dim ild As Integer
        Dim iha As Integer
        Dim k As Integer
        Dim s As Integer
        Dim AceListPtr As Integer
        Dim AceMaskPtr As Integer
        Dim AceMaskPtrb As Integer
        Dim AceListPtrb As Integer
        Dim abSid() As Byte
        Dim ix4 As Integer
        Dim ix5 As Integer
        Dim ACE_ADA As ACCESS_DENIED_ACE
        Dim ACE_AA As ACCESS_ALLOWED_ACE
        Dim ACE As ACE_HEADER
        Dim ACEPtr As Integer
        Dim AceInfo(255) As Byte
        Dim AceType As String
        Dim lpg As Integer
        Dim AceSidPtr As Integer
        Dim Zwho As String = ""
        Dim returnServname As String
        Dim p As Integer
        Dim ZMYSHARE_INFO_502 As SHARE_INFO_502
        Dim qp As Integer
        Dim SHARE_INFO_501 As SHARE_INFO_1501
        Dim sharebuf As String
        Dim sharebuf2 As String
        Dim sharebuf3 As String
        Dim test As String
        Dim Gotright As Boolean
        Dim AccessName As String
        Dim access As Integer
        Dim Rwho As String
        Dim f As Integer
        Dim fx As Integer
        Dim sd As security_descriptor
        Dim junk As Integer
        Dim Name As String
        Dim domainName As String
        Dim i As sid_name_use
        Dim D As Integer
        Dim finish As Integer
        Dim ThenameLen As Integer
        Dim ThedomainNameLen As Integer
        Dim temp2 As String
        Dim n As Integer
        Dim ZServername As String = Servername
        Dim ZEnabled, ZChange, ZRead As Boolean
        Dim ZAorD As Integer
        Dim AclSizeInfo As ACL_SIZE_INFORMATION

        Dim psidx As Integer
        ' Unlike GetShareSecurity, the whole method is inside Try, so an error such as a
        ' descriptor longer than XBuf is caught and shown rather than thrown.
        Try


            sharebuf2 = Servername + vbNullChar
            sharebuf3 = sharename + vbNullChar
            Dim ZRCX As Integer
            ZRCX = NetShareGetInfo2(sharebuf2, sharebuf3, 502, psid)
            Dim zdesc As String
            Dim ztype As String
            Dim zremark As String
            If ZRCX = 0 Then ' Success
                Dim mynewptr As System.IntPtr
                mynewptr = New System.IntPtr(psid)
                ZMYSHARE_INFO_502 = CType(PtrToStructure(mynewptr, GetType(SHARE_INFO_502)), SHARE_INFO_502)
                mynewptr = New System.IntPtr(ZMYSHARE_INFO_502.netname)
                Dim zch As String
                zch = PtrToStringAuto(mynewptr)
                zdesc = zch
                mynewptr = New System.IntPtr(ZMYSHARE_INFO_502.Path)
                ztype = PtrToStringAuto(mynewptr)
                mynewptr = New System.IntPtr(ZMYSHARE_INFO_502.Remark)
                zremark = PtrToStringAuto(mynewptr)
                SecurityPath = ztype
                psidx = psid
            Else
                MsgBox("Error getting share permission information for " + sharename + " Return code = " + Str(ZRCX))
                Exit Function
            End If

            qp = IsValidSecurityDescriptor(ZMYSHARE_INFO_502.security_descriptor)
            If ZMYSHARE_INFO_502.security_descriptor = 0 Or qp = False Then
                ' A share with no descriptor or an invalid one is reported to listeners as
                ' Everyone with full, write and read rights, allowed.
                RaiseEvent SharePermInfo("Everyone", True, True, True, 0) ' YES A SECURITY CHANGE NOTICE
                ' NO SECURITY
                GetShareSecurity2 = "No Share Security"
                Exit Function
            End If
            s = GetSecurityDescriptorLength(ZMYSHARE_INFO_502.security_descriptor)
            Dim mynewptr1 As System.IntPtr
            mynewptr1 = New System.IntPtr(ZMYSHARE_INFO_502.security_descriptor)
            Runtime.InteropServices.Marshal.Copy(mynewptr1, XBuf, 0, s)
            mynewptr1 = New System.IntPtr(ZMYSHARE_INFO_502.security_descriptor)
            sd = CType(PtrToStructure(mynewptr1, GetType(security_descriptor)), security_descriptor)
            mynewptr1 = New System.IntPtr(ZMYSHARE_INFO_502.security_descriptor)
            ZRCX = GetSecurityDescriptorDaclI(mynewptr1, f, AceListPtr, fx)
            If s = 0 Then ' ERROR
                GetShareSecurity2 = "Unable to get Security Descriptor. RC:" + s.ToString
                Exit Function
            End If
            Err.Clear()
            If f = 0 Then ' NO DACL PRESENT
                GetShareSecurity2 = "No ACL information available RC:" + s.ToString
                Exit Function
            End If
            If AceListPtr = 0 Then
                GetShareSecurity2 = "No ACL Found RC:" + s.ToString
                Exit Function
            End If
            ZRCX = GetAclInformation2(AceListPtr, AclSizeInfo, Len(AclSizeInfo), AclSizeInformation)
            If ZRCX = 0 Then
                GetShareSecurity2 = "Unable to get ACL From Descriptor RC:" + Err.LastDllError.ToString
                Exit Function
            End If

            If f <> 0 Then
                If AclSizeInfo.AceCount > 0 Then
                    For s = 0 To AclSizeInfo.AceCount - 1
                        psid = 0
                        ZRCX = GetAce(AceListPtr, s, psid)
                        AceType = ""
                        If ZRCX = 0 Then
                            GetShareSecurity2 = "Unable to obtain Ace. RC:" + Err.LastDllError.ToString
                            Exit Function
                        End If
                        Dim mynewptr2 As System.IntPtr
                        mynewptr2 = New System.IntPtr(psid)
                        ACE = CType(Runtime.InteropServices.Marshal.PtrToStructure(mynewptr2, GetType(ACE_HEADER)), ACE_HEADER)
                        aaa = psid
                        aaa = aaa + Len(ACE)
                        CopyMemory4(AceMaskPtr, aaa, Len(AceMaskPtr))
                        ahString = ""
                        aaa = aaa + Len(aaa) ' Beginning of SID
                        ix4 = GetLengthSidt(aaa)
                        Dim pa As System.IntPtr
                        pa = Runtime.InteropServices.Marshal.AllocHGlobal(ix4)
                        CopyMemory(pa.ToInt32, aaa, ix4)
                        If ACE.AceType = 0 Then
                            AceType = " granted to"
                        End If
                        If ACE.AceType = 1 Then
                            AceType = " denied to"
                        End If
                        If ACE.AceType = 2 Then
                            AceType = " being audited for"
                        End If
                        If ACE.AceType = 3 Then
                            AceType = " being audited for"
                        End If
                        Name = Space(255)
                        domainName = Space(255)
                        ThenameLen = 0
                        ThedomainNameLen = 0
                        ZServername = Servername
                        i = 0
                        ZRCX = LookupAccountSidP(ZServername, pa.ToInt32, Name, ThenameLen, domainName, ThedomainNameLen, i)
                        Name = Space(ThenameLen + 1)
                        domainName = Space(ThedomainNameLen + 1)
                        ZRCX = LookupAccountSidP(ZServername, pa.ToInt32, Name, ThenameLen, domainName, ThedomainNameLen, i)
                        Runtime.InteropServices.Marshal.FreeHGlobal(pa)
                        temp2 = Trim(Name)
                        finish = InStr(temp2, vbNullChar)
                        If finish > 0 Then
                            temp2 = Mid(temp2, 1, finish - 1)
                        End If
                        sharebuf = Trim(domainName)
                        finish = InStr(sharebuf, vbNullChar)
                        If finish > 0 Then
                            sharebuf = Mid(sharebuf, 1, finish - 1)
                        End If

                        If sharebuf = "BUILTIN" Or Len(sharebuf) = 0 Then
                            sharebuf = Trim(temp2)
                        Else
                            sharebuf = sharebuf + "\" + Trim(temp2)
                        End If

                        jhstr = ""
                        AceMaskPtrb = AceMaskPtr
                        'ALL, Write, Execute, Read 
                        If (AceMaskPtrb And GENERIC_ALL) = GENERIC_ALL Then
                            jhstr = "Full Rights"
                        Else
                            If (AceMaskPtrb And GENERIC_WRITE) = GENERIC_WRITE Then
                                jhstr = jhstr + "W"
                            End If
                            If (AceMaskPtrb And GENERIC_EXECUTE) = GENERIC_EXECUTE Then
                                jhstr = jhstr + "X"
                            End If
                            If (AceMaskPtrb And GENERIC_READ) = GENERIC_READ Then
                                jhstr = jhstr + "R"
                            End If
                        End If
                        AccessName = ""
                        If (AceMaskPtrb And FILE_ALL_ACCESS) = FILE_ALL_ACCESS Then
                            AccessName = "Full Rights"
                        Else
                            If (AceMaskPtrb And FILE_READ_DATA) = FILE_READ_DATA Then
                                AccessName = AccessName + "R"
                            End If
                            If (AceMaskPtrb And FILE_EXECUTE) = FILE_EXECUTE Then
                                AccessName = AccessName + "X"
                            End If
                            If (AceMaskPtrb And FILE_WRITE_DATA) = FILE_WRITE_DATA Then
                                AccessName = AccessName + "W"
                            End If
                        End If

                        Zwho = Zwho + "Accessrights [" + AccessName + "] " + AceType + " " + sharebuf + " "
                        ' zd becomes the AorD value of the event: 1 when the entry's wording
                        ' contains "DENIED", otherwise 0.
                        Dim zd As Integer = 0
                        ' Full rights set all three flags. For "[RX]  granted to" the flags are
                        ' change False, write False and read True, and zd is 0.
                        If InStr(AccessName.ToUpper, "FULL") > 0 Then
                            If InStr(AceType.ToUpper, "DENIED") > 0 Then zd = 1
                            ZChange = True
                            ZEnabled = True
                            ZRead = True
                        Else
                            ZChange = False
                            ZEnabled = False
                            ZRead = False
                            If InStr(AceType.ToUpper, "DENIED") > 0 Then zd = 1
                            ' The single letters come from AccessName: W sets the write flag,
                            ' while R or X sets the read flag.
                            If InStr(AccessName.ToUpper, "W") > 0 Then ZEnabled = True
                            If InStr(AccessName.ToUpper, "R") > 0 Then ZRead = True
                            If InStr(AccessName.ToUpper, "X") > 0 Then ZRead = True
                        End If

                        ' The account text passed here is the same one written into the result,
                        ' such as "Administrators" or "DOMAIN\account".
                        RaiseEvent SharePermInfo(sharebuf, ZChange, ZEnabled, ZRead, zd) ' YES A SECURITY CHANGE NOTICE

                    Next
                    GetShareSecurity2 = Zwho

                Else
                    GetShareSecurity2 = "ERROR-Share contains an empty access list"
                    Exit Function
                End If

            Else

            End If
        Catch ex As Exception
            ' The message is shown and the function returns whatever text had been assigned before
            ' the failure, or Nothing.
            MsgBox("An error occurred while processing the share security." + ex.Message)
        Finally
            If psidx > 0 Then NetAPIBufferFree(psidx)
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Maps the decimal text of a share type code to a display name. Codes 0 to 3 are the plain
    ''' types; the same four codes with the high bit set appear as large negative Integer values and
    ''' get the admin names.
    ''' </summary>
    Private Function ShareTypeName(ByVal dval As String) As String
        Select Case dval
            Case "0"
                ShareTypeName = "Disk(Drive)"
                Exit Function
            Case "1"
                ShareTypeName = "Print(Queue)"
                Exit Function
            Case "2"
                ShareTypeName = "Device()"
                Exit Function

            Case "3"
                ShareTypeName = "IPC()"
                Exit Function
            ' -2147483648 is &H80000000 read as a signed Integer, so a disk share with the high
            ' bit set lands here; -2147483647 is the print type with that bit set.
            Case "-2147483648"
                ShareTypeName = "Disk Drive Admin "
                Exit Function
            Case "-2147483647"
                ShareTypeName = "Print Queue Admin "
                Exit Function
            Case "-2147483646"
                ShareTypeName = "Device(Admin)"
                Exit Function
            Case "-2147483645"
                ShareTypeName = "IPC(Admin)"
                Exit Function
            ' Any other code is shown with its number, so type 5 would give "Special Share(5)".
            Case Else
                ShareTypeName = "Special Share(" + dval + ")"
                Exit Function


        End Select
    End Function

End Class
