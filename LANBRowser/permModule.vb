' Lists, deletes and reads or rewrites the permissions of Windows network shares through NetApi32
' and advapi32 calls, holding every native pointer as a 32-bit Integer and copying native records
' into managed structures with Marshal. Enumeration goes through GetMshares into GetShares16,
' which fills the module-level Shares array and Sharecount; the indexed Get* properties then read
' that array, so enumeration must come first. GetShareSecurity and GetShareSecurity2 fetch a
' share's level-502 record, walk each ACE of its DACL, turn each SID into an account name and
' raise SharePermInfo once per ACE while building a summary string. UpdatePermissionsOfShare
' stores the server in RefDevice, builds a new descriptor through AddSecurityDescriptor and
' ConstructAndAddAce, and writes it with NetShareSetInfo. Failures surface as message boxes, the
' PermError event, returned codes or ZLastError.
Imports System.Runtime.InteropServices

Module permModule
    ''' <summary>
    ''' The buffer is passed as a raw Int32 address, so callers must first copy a SHARE_INFO_502
    ''' into unmanaged memory; the VBByRefStr strings are marshalled by reference, and Auto selects
    ''' the Unicode entry point on NT systems.
    ''' </summary>
    Private Declare Auto Function NetShareSetInfo Lib "netapi32.dll" Alias "NetShareSetInfo" (<MarshalAs(UnmanagedType.VBByRefStr)> ByRef strServerName As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef strShareName As String, ByVal dwLevel As Int32, ByVal pBuffer As Int32, ByRef parm_err As Int32) As Int32

    'API constants for advpack/api32
    Private Const ACL_REVISION2 = 2
    Private Const ACL_REVISION = 2
    Private Const SECURITY_DESCRIPTOR_REVISION = 1
    Private Const SECURITY_DESCRIPTOR_MIN_LENGTH = 20
    Private Const SD_SIZE = (65536 + 20)
    Private Const MAXDWORD = &HFFFF
    Private Const SidTypeUser = 1
    ''' <summary>
    ''' These descriptor control bits are read from an old descriptor in AddSecurityDescriptor and
    ''' carried over to the new one, so that its inheritance or protection state is kept.
    ''' </summary>
    Private Const SE_DACL_AUTO_INHERIT_REQ = &H100
    Private Const SE_SACL_AUTO_INHERIT_REQ = &H200
    Private Const SE_DACL_AUTO_INHERITED = &H400
    Private Const SE_SACL_AUTO_INHERITED = &H800
    Private Const SE_DACL_PROTECTED = &H1000
    Private Const SE_SACL_PROTECTED = &H2000
    Private Const ACL_REVISION_DS = 4
    'ACE Types
    Public Const ACCESS_ALLOWED_ACE_TYPE = 0
    Public Const ACCESS_DENIED_ACE_TYPE = 1
    Public Const SYSTEM_AUDIT_ACE_TYPE = 2
    Public Const SYSTEM_ALARM_ACE_TYPE = 3
    Private Const ACCESS_AUDIT_ACE_TYPE = 4
    Private Const ACCESS_ALARM_ACE_TYPE = 8
    'ACL Inheritence
    Private Const ADS_ACEFLAG_INHERIT_ACE = &H10
    Private Const INHERIT_ONLY_ACE = &H8
    Private Const INHERITED_ACE = &H10
    'Possible access rights on NT
    Private Const AclSizeInformation = 2
    Private Const STANDARD_RIGHTS_ALL = &H1F0000
    Private Const READ_CONTROL = &H20000
    Private Const STANDARD_RIGHTS_READ = (READ_CONTROL)
    Private Const STANDARD_RIGHTS_WRITE = (READ_CONTROL)
    Private Const STANDARD_RIGHTS_EXECUTE = (READ_CONTROL)
    Private Const STANDARD_RIGHTS_REQUIRED = &HF0000
    Private Const SYNChRONIZe = &H100000
    Private Const FILE_LIST_DIRECTORY = (&H1)
    Private Const FILE_ADD_FILE = (&H2)
    Private Const FILE_APPEND_DATA = (&H4)
    Private Const FILE_ADD_SUBDIRECTORY = (&H4)
    Private Const FILE_CREATE_PIPE_INSTANCE = (&H4)
    Private Const FILE_READ_EA = (&H8)
    Private Const FILE_WRITE_EA = (&H10)
    Private Const FILE_DELETE_CHILD = (&H40)
    Private Const FILE_READ_ATTRIBUTES = (&H80)
    Private Const FILE_WRITE_ATTRIBUTES = (&H100)
    ''' <summary>
    ''' The file-specific bits below are what GetShareSecurity tests to build its R, X and W
    ''' letters; FILE_ALL_ACCESS must match in every bit before the text "Full Rights" is used
    ''' instead.
    ''' </summary>
    Public Const FILE_READ_DATA = (&H1)
    Public Const FILE_WRITE_DATA = &H2
    Public Const FILE_EXECUTE = &H20
    Public Const FILE_ALL_ACCESS = &H1F01FF
    Public Const FILE_GENERIC_READ = &H120089
    Public Const FILE_GENERIC_WRITE = &H120116
    Public Const FILE_GENERIC_EXECUTE = &H1200A0
    Private Const TG_A = &H100000
    Private Const TG_W = &H200000
    Private Const TG_E = &H400000
    Private Const TG_R = &H800000
    ''' <summary>
    ''' As a VB Integer literal &amp;H80000000 has only the sign bit set and is negative, which is
    ''' why masks are tested with And followed by an equality check rather than by comparing sizes.
    ''' </summary>
    Public Const GENERIC_READ = &H80000000
    Public Const GENERIC_ALL = &H10000000
    Public Const GENERIC_EXECUTE = &H20000000
    Public Const GENERIC_WRITE = &H40000000
    Public Const DELETE = &H10000

    '--- end of API constants for advpack/api32

    Private Structure ACL_SIZE_INFORMATION
        ''' <summary>
        ''' Filled by GetAclInformation2; AceCount bounds the GetAce loops, and AclBytesInUse is the
        ''' starting size when an old ACL is copied into a new one.
        ''' </summary>
        Dim AceCount As Integer
        Dim AclBytesInUse As Integer
        Dim AclBytesFree As Integer
    End Structure


    ''' <summary>
    ''' Only its Len is used, as the starting byte count of a new ACL when no old DACL is copied.
    ''' </summary>
    Private Structure ACL
        Dim AclRevision As Byte
        Dim Sbz1 As Byte
        Dim AclSize As Integer
        Dim AceCount As Integer
        Dim Sbz2 As Integer
    End Structure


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
    ''' Carries the descriptor and ACL blocks that AddSecurityDescriptor allocates back to
    ''' UpdatePermissionsOfShare, which frees them after NetShareSetInfo; a zero field means nothing
    ''' is held.
    ''' </summary>
    Private Structure SDMemInfo
        Dim pSD As Integer
        Dim pAcl As Integer
    End Structure


    Private Enum ADS_ACETYPE_ENUM
        ADS_ACETYPE_ACCESS_ALLOWED = 0
        ADS_ACETYPE_ACCESS_DENIED = 1
        ADS_ACETYPE_SYSTEM_AUDIT = 2
        ADS_ACETYPE_ACCESS_ALLOWED_OBJECT = 5
        ADS_ACETYPE_ACCESS_DENIED_OBJECT = 6
        ADS_ACETYPE_SYSTEM_AUDIT_OBJECT = 7
        ADS_ACETYPE_SYSTEM_ALARM_OBJECT = 8
        ADS_ACETYPE_ACCESS_ALLOWED_CALLBACK = 9
        ADS_ACETYPE_ACCESS_DENIED_CALLBACK = 10
        ADS_ACETYPE_ACCESS_ALLOWED_CALLBACK_OBJECT = 11
        ADS_ACETYPE_ACCESS_DENIED_CALLBACK_OBJECT = 12
        ADS_ACETYPE_SYSTEM_AUDIT_CALLBACK = 13
        ADS_ACETYPE_SYSTEM_ALARM_CALLBACK = 14
        ADS_ACETYPE_SYSTEM_AUDIT_CALLBACK_OBJECT = 15
        ADS_ACETYPE_SYSTEM_ALARM_CALLBACK_OBJECT = 16
    End Enum


    ''' <summary>
    ''' Managed copy of one enumerated share; PtrToStringAuto copies the text into managed strings,
    ''' so entries stay readable after the NetApi buffer is freed.
    ''' </summary>
    Private Structure MYSHARE_INFO_2
        Dim sharename As String
        Dim SHAREPATH As String
        Dim SHARECOMMENT As String
        Dim SHARETYPE As Integer
        Dim MAXUses As Integer
    End Structure

    Private Structure SHARE_INFO_1
        Dim shi1_netname As Integer
        Dim shi1_type As Integer
        Dim shi1_remark As Integer
    End Structure


    Private Structure SHARE_INFO_0
        Dim shi0_netname As Integer
    End Structure

    Private Structure SHARE_INFO_1501
        Public Reserved As Integer
        Public security_descriptor As Integer

    End Structure

    ''' <summary>
    ''' Level-2 record layout as NetShareEnum returns it: the string fields are addresses into the
    ''' API buffer held as 4-byte Integers, so the layout matches only when pointers are 4 bytes.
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

    Private Declare Function InitializeSecurityDescriptor Lib "advapi32.dll" (ByVal pSecurityDescriptor As Integer, ByVal dwRevision As Integer) As Integer
    Private Declare Function InitializeAcl Lib "advapi32.dll" (ByVal pAcl As Integer, ByVal nAclLength As Integer, ByVal dwAclRevision As Integer) As Integer
    Private Declare Function EqualSid Lib "advapi32.dll" (ByVal pSid1 As Integer, ByVal pSid2 As Integer) As Integer
    Private Declare Function AddAce Lib "advapi32.dll" (ByVal pAcl As Integer, ByVal dwAceRevision As Integer, ByVal dwStartingAceIndex As Integer, ByVal pAceList As Integer, ByVal nAceListLength As Integer) As Integer
    Private Declare Function SetSecurityDescriptorDacl Lib "advapi32.dll" (ByVal pSecurityDescriptor As Integer, ByVal bDaclPresent As Integer, ByVal pDacl As Integer, ByVal bDaclDefaulted As Integer) As Integer
    Private Declare Function GetSecurityDescriptorControl Lib "advapi32.dll" (ByVal pSecurityDescriptor As Integer, ByRef pControl As Integer, ByRef lpdwRevision As Integer) As Integer
    Private Declare Function SetSecurityDescriptorControl Lib "advapi32.dll" (ByVal pSecurityDescriptor As Integer, ByVal controlBitsOfInterest As Integer, ByVal controlBitsToSet As Integer) As Integer
    ''' <summary>
    ''' ANSI entry point; called twice per account, first with a zero SID address to learn the
    ''' needed size in cbSid, then with a buffer of that size.
    ''' </summary>
    Private Declare Function LookupAccountName Lib "advapi32.dll" Alias "LookupAccountNameA" (<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpSystemName As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpAccountName As String, ByVal Sid As Integer, ByRef cbSid As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef ReferencedDomainName As String, ByRef cbReferencedDomainName As Integer, ByRef peUse As Integer) As Integer
    Private Declare Unicode Function NetShareDel Lib "NetAPI32.dll" (<MarshalAs(UnmanagedType.VBByRefStr)> ByRef spserver As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef shname As String, ByVal reserved As Integer) As Integer
    Private Declare Sub lstrcpyw Lib "kernel32" Alias "lstrcpyW" (ByRef RetVal As Byte, ByVal Ptr As Integer)
    Private Declare Sub NetAPIBufferFree Lib "NetAPI32.dll" Alias "NetApiBufferFree" (ByVal Ptr As Integer)
    ''' <summary>
    ''' bufptr receives a buffer allocated by the API, which must be released with NetAPIBufferFree;
    ''' PrefMaxLen is a hint to the API for how many bytes to return.
    ''' </summary>
    Private Declare Auto Function NetShareEnum Lib "NetAPI32.dll" (<MarshalAs(UnmanagedType.VBByRefStr)> ByRef LPServer As String, ByVal dlevel As Integer, ByRef bufptr As Integer, ByRef PrefMaxLen As Integer, ByRef eread As Integer, ByRef totalent As Integer, ByVal reshandle As Integer) As Integer
    ''' <summary>
    ''' Both addresses are raw Integers, so this copies between two unmanaged blocks; CopyMemory5
    ''' below has the same signature.
    ''' </summary>
    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByVal hpvDest As Integer, ByVal hpvSource As Integer, ByVal cbCopy As Integer)
    Private Declare Function LookupAccountSidP Lib "advapi32.dll" Alias "LookupAccountSidA" (<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpSystemName As String, ByVal Sid As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef name As String, ByRef cbName As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef ReferencedDomainName As String, ByRef cbReferencedDomainName As Integer, ByRef peUse As Integer) As Integer
    Private Declare Function GlobalLock Lib "kernel32" (ByVal hMem As Integer) As Integer
    Private Declare Function GlobalUnlock Lib "kernel32" (ByVal hMem As Integer) As Integer
    Private Declare Function GlobalAlloc Lib "kernel32" (ByVal wflags As Integer, ByVal dwBytes As Integer) As Integer
    Private Declare Function GlobalFree Lib "kernel32" (ByVal hMem As Integer) As Integer
    Private Declare Auto Function NetShareGetInfo2 Lib "netapi32" Alias "NetShareGetInfo" (<MarshalAs(UnmanagedType.VBByRefStr)> ByRef Servername As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef netname As String, ByVal dLevel As Integer, ByRef bufptr As Integer) As Integer
    Private Declare Function IsValidSecurityDescriptor Lib "advapi32.dll" (ByVal psecurityDescriptor As Integer) As Boolean
    Private Declare Function GetSecurityDescriptorLength Lib "advapi32.dll" (ByVal psecurityDescriptor As Integer) As Integer
    ''' <summary>
    ''' Takes the descriptor as IntPtr; pDacl receives an address inside the descriptor's own
    ''' memory, so the ACL is valid only while that memory lives.
    ''' </summary>
    Private Declare Auto Function GetSecurityDescriptorDaclI Lib "advapi32.dll" Alias "GetSecurityDescriptorDacl" (ByVal ByvalpsecurityDescriptor As IntPtr, ByRef lpbDaclPresent As Integer, ByRef pDacl As Integer, ByRef lpbDaclDefaulted As Integer) As Integer
    Private Declare Function GetAclInformation2 Lib "advapi32.dll" Alias "GetAclInformation" (ByVal pacl As Integer, ByRef pAclInformation As ACL_SIZE_INFORMATION, ByVal nAclInformationLength As Integer, ByVal dwAclInformationClass As Integer) As Integer
    Private Declare Auto Function GetAce Lib "advapi32.dll" (ByVal pacl As Integer, ByVal dwAceIndex As Integer, ByRef pace As Integer) As Integer
    Private Declare Sub CopyMemory5 Lib "kernel32" Alias "RtlMoveMemory" (ByVal hpvDest As Integer, ByVal hpvSource As Integer, ByVal cbCopy As Integer)
    ''' <summary>
    ''' The destination is ByRef, so an Integer variable receives cbCopy bytes read from a raw
    ''' address; this is how a 4-byte ACE mask is read.
    ''' </summary>
    Private Declare Sub CopyMemory4 Lib "kernel32" Alias "RtlMoveMemory" (ByRef hpvDest As Integer, ByVal hpvSource As Integer, ByVal cbCopy As Integer)
    Private Declare Auto Function GetLengthSidt Lib "advapi32.dll" Alias "GetLengthSid" (ByVal pSid As Integer) As Integer

    ''' <summary>
    ''' Raised by UpdatePermissionsOfShare when the share lookup throws an exception.
    ''' </summary>
    Public Event PermError(ByVal msgstring As String)
    ''' <summary>
    ''' Raised once per ACE by the two security readers, and once with all rights true for
    ''' "Everyone" when a share has no valid descriptor; AorD is 1 for a deny entry in
    ''' GetShareSecurity2.
    ''' </summary>
    Public Event SharePermInfo(ByVal User As String, ByVal fc As Boolean, ByVal ch As Boolean, ByVal reed As Boolean, ByVal AorD As Integer)

    ''' <summary>
    ''' Holds the last nonzero NetShareEnum result; successful calls do not reset it, so it keeps
    ''' its value until the next failure.
    ''' </summary>
    Private ZLastError As Integer
    ''' <summary>
    ''' Number of filled entries in Shares after the last enumeration; reset to 0 at the start of
    ''' each one.
    ''' </summary>
    Private Sharecount As Integer
    ''' <summary>
    ''' Filled from index 0 upward; after ReDim Preserve its upper bound is Sharecount +
    ''' EntriesRead, one above the last filled slot.
    ''' </summary>
    Private Shares() As MYSHARE_INFO_2
    ''' <summary>
    ''' Server name set by UpdatePermissionsOfShare before it calls AddSecurityDescriptor, which
    ''' uses it as the system name in account lookups.
    ''' </summary>
    Private RefDevice As String
    Private Const NERR_Success = 0
    Private Const MaxEntries As Short = 30

    ''' <summary>
    ''' One requested permission for UpdatePermissionsOfShare: AceType 0 adds an allow entry and 1 a
    ''' deny entry; pSid 0 asks AddSecurityDescriptor to look the SID up from AccountName, and
    ''' SidPassedByCaller controls whether that SID is freed afterwards.
    ''' </summary>
    Public Structure PermissionInfo
        Public AccountName As String
        Public AccessMask As Integer
        Public AceFlags As Byte
        Public AceType As Byte
        Public pSid As Integer
        Public SidPassedByCaller As Integer
    End Structure

    ''' <summary>
    ''' Four bytes: type, flags and total ACE size. The access mask follows at offset 4 and the SID
    ''' at offset 8.
    ''' </summary>
    Private Structure ACE_HEADER
        Dim AceType As Byte
        Dim AceFlags As Byte
        Dim AceSize As Short
    End Structure

    ''' <summary>
    ''' SidStart covers the first 4 bytes of the SID, so a full ACE takes SizeOf(ACE) + SID length -
    ''' 4 bytes; for example a 28-byte SID gives 12 + 28 - 4 = 36.
    ''' </summary>
    Private Structure ACE
        Dim Header As ACE_HEADER
        Dim Mask As Integer
        Dim SidStart As Integer
    End Structure

    ''' <summary>
    ''' Drops the enumerated share list; On Error Resume Next keeps any error from escaping.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        On Error Resume Next

        Shares = Nothing


    End Sub

    ''' <summary>
    ''' Calls NetShareEnum once at level 2 on sdevice, copies each returned record into Shares, and
    ''' returns the number copied; it returns 0 after a failed allocation or a nonzero API result.
    ''' </summary>
    Private Function GetShares16(ByRef sdevice As String) As Integer
        Dim buffer() As Byte
        Dim bufptr As Integer
        Dim sizer As Integer
        Dim shi2 As SHARE_INFO_2
        Dim plocal As Integer
        Dim res As Integer
        Dim p As Integer
        Dim ptr As Integer
        Dim i As Integer
        Dim If1 As String
        Dim servername As String
        Dim retval As Integer
        Dim EntriesRead As Integer
        Dim totalentries As Integer
        Dim resumehandle As Integer
        Dim MaxLen As Integer

        ' Room for 30 level-2 records: eight Integers make Len(shi2) 32 bytes, so sizer is 960,
        ' and that value is also the preferred maximum length passed to NetShareEnum.
        sizer = 30 * Len(shi2)
        retval = 0
        MaxLen = sizer

        Sharecount = 0
        servername = sdevice
        resumehandle = 0
        bufptr = GlobalAlloc(0, sizer)
        plocal = GlobalLock(bufptr)
        ' p keeps the GlobalAlloc handle because bufptr is reused below for the NetShareEnum
        ' buffer and then advanced record by record.
        p = bufptr

        If ((plocal = 0) Or bufptr = 0) Then
            MsgBox("Error Allocating Memory for Share Enumeration")
            GetShares16 = 0
            Exit Function
        End If

        If1 = UCase(If1)
        res = 0

        Dim working As Boolean = False

        ' The loop ends after the first successful call, and Exit Do ends it on any nonzero
        ' result, including one reporting that more data is available, so at most one batch of
        ' records is read.
        Do Until working = True
            ' Cleared so that NetShareEnum writes the address of its own allocated buffer here.
            bufptr = 0
            res = NetShareEnum(servername, 2, bufptr, MaxLen, EntriesRead, totalentries, resumehandle)
            ' ptr keeps the start of the API buffer so it can be freed later, since bufptr moves
            ' forward with each record.
            ptr = bufptr

            If res <> 0 Then
                ZLastError = res
                Exit Do
            End If
            ' Preserve keeps entries from earlier batches; for example 3 entries read with
            ' Sharecount 0 gives Shares(0 To 3).
            ReDim Preserve Shares(Sharecount + EntriesRead)
            ' Records lie back to back, so record i starts at the buffer start + i * 32 bytes.
            For i = 0 To EntriesRead - 1
                Debug.Assert(bufptr <> 0)
                Select Case bufptr

                    Case Is = 0
                        MsgBox("An Error occurred While getting the Share List")
                End Select
                Dim ptrnew As New System.IntPtr(bufptr)
                ' Copies the 32-byte record into a managed structure; its string fields are still
                ' addresses into the API buffer.
                shi2 = CType(Marshal.PtrToStructure(ptrnew, GetType(SHARE_INFO_2)), SHARE_INFO_2)
                Erase buffer
                ReDim buffer(512)

                ptrnew = New System.IntPtr(shi2.shi2_netname)
                ' Reads the null-terminated name at that address; it must be read before the
                ' buffer is freed at the end of the function.
                Dim sname As String = Marshal.PtrToStringAuto(ptrnew)
                Shares(Sharecount).sharename = sname

                Erase buffer
                ReDim buffer(512)

                ptrnew = New System.IntPtr(shi2.shi2_remark)
                Shares(Sharecount).SHARECOMMENT = Marshal.PtrToStringAuto(ptrnew)

                Erase buffer
                ReDim buffer(512)
                ptrnew = New System.IntPtr(shi2.shi2_path)
                Shares(Sharecount).SHAREPATH = Marshal.PtrToStringAuto(ptrnew)

                Shares(Sharecount).SHARETYPE = shi2.shi2_type
                Shares(Sharecount).MAXUses = shi2.shi2_max_uses
                ' Moves to the next record in the buffer by the 32-byte record size.
                bufptr = bufptr + Len(shi2)
                Sharecount = Sharecount + 1
            Next i
            If res = 0 Then working = True
        Loop

        ' Frees the GlobalAlloc block through p, then the API buffer through ptr, which stays 0 if
        ' NetShareEnum never returned one.
        GlobalUnlock(p)
        plocal = GlobalFree(p)
        If ptr <> 0 Then NetAPIBufferFree(ptr)
        Erase buffer
        Return (Sharecount)
    End Function

    ''' <summary>
    ''' Reading this property has side effects: it discards the previous list and enumerates again,
    ''' so it must be read before the indexed properties below.
    ''' </summary>
    Public ReadOnly Property GetMshares(ByVal ZComputername As String) As Integer
        Get
            Shares = Nothing

            GetMshares = GetShares16(ZComputername)

        End Get
    End Property

    ''' <summary>
    ''' index must lie between 0 and the count returned by GetMshares minus 1; with no enumeration
    ''' done Shares is Nothing and access throws NullReferenceException.
    ''' </summary>
    Public ReadOnly Property GetShareName(ByVal index As Short) As String
        Get
            GetShareName = Shares(index).sharename
        End Get
    End Property

    Public ReadOnly Property GetSharePath(ByVal index As Short) As String
        Get
            GetSharePath = Shares(index).SHAREPATH
        End Get
    End Property

    Public ReadOnly Property GetShareCOMMENT(ByVal index As Short) As String
        Get
            GetShareCOMMENT = Shares(index).SHARECOMMENT
        End Get
    End Property

    Public ReadOnly Property GetShareType(ByVal index As Short) As Integer
        Get
            GetShareType = Shares(index).SHARETYPE
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored maximum-uses value as text.
    ''' </summary>
    Public ReadOnly Property GetMaxUses(ByVal index As Short) As String
        Get
            GetMaxUses = Shares(index).MAXUses.ToString
        End Get
    End Property

    ''' <summary>
    ''' Reading this property deletes the share; it returns the raw NetShareDel code, where 0 is
    ''' NERR_Success.
    ''' </summary>
    Public ReadOnly Property Delshare(ByVal ZComputername As String, ByVal sharename As String) As Integer
        Get


            Dim retv As Integer
            Dim d1, d2 As String

            d1 = ZComputername
            d2 = sharename
            retv = NetShareDel(d1, d2, 0)
            Delshare = retv

        End Get
    End Property

    ''' <summary>
    ''' Exposes ZLastError, the last NetShareEnum failure code.
    ''' </summary>
    Public ReadOnly Property GetLastErrorLong() As Integer
        Get
            GetLastErrorLong = ZLastError
        End Get
    End Property

    ''' <summary>
    ''' Reads a share's level-502 record, walks every ACE of its DACL and returns a text summary
    ''' such as "Accessrights [RX]  granted to SRV\Users ", raising SharePermInfo for each ACE.
    ''' Status strings are returned for a missing descriptor, DACL or ACE, and Nothing after a
    ''' failed share lookup, which shows a message box instead.
    ''' </summary>
    Public Function GetShareSecurity2(ByVal Servername As String, ByVal sharename As String) As String
        Dim smouth As String = ""
        Dim bcnt As Integer
        Dim sd As security_descriptor
        Dim rc As Integer
        Dim ok As Integer

        ' Receives a copy of the descriptor bytes; with 8193 elements, Marshal.Copy throws if the
        ' descriptor is longer than that.
        Dim buf(8192) As Byte
        Dim ACESize As Integer
        Dim aclsize As ACL_SIZE_INFORMATION
        Dim bufptr As Integer
        Dim Daclprsent As Integer
        Dim Dacldef As Integer
        Dim DaclPtr As Integer
        Dim AceReturn As Integer
        Dim aceaddr As Integer
        Dim whatfor As String
#Disable Warning BC42105, BC42106
        Dim AceType As ACE_HEADER
#Enable Warning BC42105, BC42106

        Dim i As Integer

        Dim AceMaskl As Integer
        Dim slen As Integer
        Dim domaenenname As String
        Dim lngAdrOfSid As IntPtr
        Dim namelen As Integer
        Dim accdom As String

        Dim mast As String


        Dim rights As String
        Dim rights2 As String

        Dim retstr As String
        Dim shareinfoz2 As SHARE_INFO_502

        Dim share1501 As SHARE_INFO_1501

        Dim snam, domnam, spfad As String


        Dim discriptor As security_descriptor
        Dim strExtError As String
        Dim Stext As String
        Dim pAce As Integer
        Dim ShareName1 As String
        Dim USername As String
        Dim iFC, iCh, iReed As Boolean
        Dim iAorD As Integer

        ' The strings are null-terminated before being passed by reference to the Auto
        ' declaration.
        ShareName1 = Servername

        snam = Servername & ControlChars.NullChar
        whatfor = sharename & ControlChars.NullChar

        ' Level 502 includes the security descriptor address; bufptr receives an API buffer that
        ' every later exit path releases with NetAPIBufferFree.
        rc = NetShareGetInfo2(snam, whatfor, 502, bufptr)
        Dim InfoPtr As System.IntPtr

        If rc = 0 Then
            'Test Share Security Descriptor 
            'perform api call to get security descriptore

            InfoPtr = New IntPtr(bufptr)
            ' The record and every address in it point into the API buffer, so all reads happen
            ' before it is freed.
            shareinfoz2 = CType(Marshal.PtrToStructure(InfoPtr, GetType(SHARE_INFO_502)), SHARE_INFO_502)

            InfoPtr = New IntPtr(shareinfoz2.netname)
            domnam = (Marshal.PtrToStringAuto(InfoPtr))


            InfoPtr = New IntPtr(shareinfoz2.Path)
            spfad = Marshal.PtrToStringAuto(InfoPtr)

            InfoPtr = New IntPtr(shareinfoz2.Remark)
            snam = Marshal.PtrToStringAuto(InfoPtr)

            retstr = spfad

        Else
            ' No buffer was returned here, so nothing is freed and the function returns Nothing.
            MsgBox("Error getting share information for " & sharename & " Return code = " & Str(rc))
            Exit Function
        End If

        ' The Boolean result is stored in an Integer, where True becomes -1 and False becomes 0,
        ' so only an invalid descriptor gives ok = 0.
        ok = IsValidSecurityDescriptor(shareinfoz2.security_descriptor)

        ' Or evaluates both sides; a share with no valid descriptor is reported as full rights for
        ' Everyone, both through the event and in the returned text.
        If shareinfoz2.security_descriptor = 0 Or ok = 0 Then
            'No Security Descriptor available
            RaiseEvent SharePermInfo("Everyone", True, True, True, 0)
            GetShareSecurity2 = "No Share Security"
            NetAPIBufferFree(bufptr)
            Exit Function
        End If

        ' Length of the descriptor in bytes, used both to size the copy into buf and to detect an
        ' unusable descriptor.
        bcnt = GetSecurityDescriptorLength(shareinfoz2.security_descriptor)
        Dim pntr As New System.IntPtr(shareinfoz2.security_descriptor)
        Call Marshal.Copy(pntr, buf, 0, bcnt)
        Dim pntr2 As New System.IntPtr(shareinfoz2.security_descriptor)
        sd = CType(Marshal.PtrToStructure(pntr2, GetType(security_descriptor)), security_descriptor)
        pntr = New System.IntPtr(shareinfoz2.security_descriptor)

        ' Daclprsent and DaclPtr come from the descriptor in the API buffer, so DaclPtr is valid
        ' only until NetAPIBufferFree.
        rc = GetSecurityDescriptorDaclI(pntr, Daclprsent, DaclPtr, Dacldef)


        ' bcnt is 0 on this path, so the text always ends in "RC:0".
        If bcnt = 0 Then
            GetShareSecurity2 = "Unable to get Security Descriptor. RC:" & bcnt.ToString
            NetAPIBufferFree(bufptr)
            Exit Function
        End If

        Err.Clear()

        ' No DACL is present in the descriptor, so there are no ACEs to list.
        If Daclprsent = 0 Then
            'No security defined for  this object
            GetShareSecurity2 = "No ACL information available RC:" & bcnt.ToString
            NetAPIBufferFree(bufptr)
            Exit Function
        End If

        ' A DACL is marked present but its address is 0, so no list can be read.
        If DaclPtr = 0 Then
            ' security  Daclprsent but object had security removed
            GetShareSecurity2 = "No ACL Found RC:" & bcnt.ToString
            NetAPIBufferFree(bufptr)
            Exit Function
        End If

        ' Fills aclsize; its AceCount bounds the loop below.
        rc = GetAclInformation2(DaclPtr, aclsize, Len(aclsize), AclSizeInformation)
        If rc = 0 Then
            GetShareSecurity2 = "Unable to get ACL From Descriptor RC:" & Err.LastDllError.ToString
            NetAPIBufferFree(bufptr)
            Exit Function
        End If
        'Read share permission (ACE) from DACL an je ACE

        If Daclprsent Then
            If aclsize.AceCount > 0 Then
                ' bcnt is reused here as the ACE index, from 0 to AceCount - 1.
                For bcnt = 0 To aclsize.AceCount - 1
                    AceReturn = 0
                    ' AceReturn receives the address of the ACE inside the ACL itself, with
                    ' nothing copied, so it is read in place.
                    rc = GetAce(DaclPtr, bcnt, AceReturn)
                    rights = ""


                    If rc = 0 Then
                        GetShareSecurity2 = "Unable to obtain Ace. RC:" & Err.LastDllError.ToString
                        NetAPIBufferFree(bufptr)
                        Exit Function
                    End If

                    Dim zpntr As New System.IntPtr(AceReturn)
                    ' Reads the 4-byte header to get the ACE type; the rest of the ACE is read by
                    ' address arithmetic.
                    AceType = CType(Marshal.PtrToStructure(zpntr, GetType(ACE_HEADER)), ACE_HEADER)
                    aceaddr = AceReturn

                    ' Skipping the 4-byte header: for an ACE at address A the mask is at A + 4.
                    aceaddr = aceaddr + Len(AceType)

                    ' Copies the 4-byte access mask from A + 4 into AceMaskl.
                    CopyMemory4(AceMaskl, aceaddr, Len(AceMaskl))
                    whatfor = ""

                    ' Len of an Integer is 4, so aceaddr moves from A + 4 to A + 8, where the SID
                    ' starts.
                    aceaddr = aceaddr + Len(aceaddr)
                    ' The SID is copied into its own AllocHGlobal block of its exact length, which
                    ' is freed once both lookups are done.
                    slen = GetLengthSidt(aceaddr)
                    lngAdrOfSid = Marshal.AllocHGlobal(slen)
                    CopyMemory(lngAdrOfSid.ToInt32, aceaddr, slen)

                    ' ACE types 0 to 3 map to descriptive text; any other type leaves rights
                    ' empty, so no allow or deny word appears.
                    If AceType.AceType = 0 Then
                        rights = " granted to"
                    End If

                    If AceType.AceType = 1 Then
                        rights = " denied to"
                    End If

                    If AceType.AceType = 2 Then
                        rights = " being audited for"
                    End If

                    If AceType.AceType = 3 Then
                        rights = " being audited for"
                    End If

                    ' accdom receives the account name and mast the domain name. The first call
                    ' passes zero lengths so that namelen and slen come back with the sizes
                    ' needed.
                    accdom = Space(255)
                    mast = Space(255)
                    namelen = 0
                    slen = 0
                    domaenenname = Servername
                    Dim lepeUse As sid_name_use = 0
                    ' This call is expected to fail; only the lengths it reports are used to size
                    ' the buffers for the second call.
                    rc = LookupAccountSidP(domaenenname, lngAdrOfSid.ToInt32, accdom, namelen, mast, slen, lepeUse)
                    accdom = Space(namelen + 1)
                    mast = Space(slen + 1)
                    rc = LookupAccountSidP(domaenenname, lngAdrOfSid.ToInt32, accdom, namelen, mast, slen, lepeUse)
                    ' The SID copy is no longer needed once the second lookup is done.
                    Marshal.FreeHGlobal(lngAdrOfSid)
                    ' The ANSI buffers may carry data after the terminator, so each name is cut at
                    ' its first null character.
                    strExtError = Trim(accdom)
                    i = InStr(strExtError, ControlChars.NullChar)
                    If i > 0 Then strExtError = Mid(strExtError, 1, i - 1)
                    Stext = Trim(mast)
                    i = InStr(Stext, ControlChars.NullChar)
                    If i > 0 Then Stext = Mid(Stext, 1, i - 1)

                    ' BUILTIN or empty domains show the bare name; otherwise "DOMAIN\name". For
                    ' example, domain "SRV" with name "Users" gives "SRV\Users", while "BUILTIN"
                    ' with "Administrators" gives "Administrators".
                    If Stext = "BUILTIN" Or Len(Stext) = 0 Then
                        Stext = Trim(strExtError)
                    Else
                        Stext = Stext + "\" & Trim(strExtError)
                    End If
                    mast = ""
                    AceMaskl = AceMaskl

                    If (AceMaskl And GENERIC_ALL) = GENERIC_ALL Then
                        mast = "Full Rights"
                    Else
                        If (AceMaskl And GENERIC_WRITE) = GENERIC_WRITE Then mast = mast & "W"
                        If (AceMaskl And GENERIC_EXECUTE) = GENERIC_EXECUTE Then mast = mast & "X"
                        If (AceMaskl And GENERIC_READ) = GENERIC_READ Then mast = mast & "R"
                    End If

                    rights2 = ""

                    ' Worked example: a mask of &H1200A9 lacks some FILE_ALL_ACCESS bits, has bit
                    ' 1 and &H20 set but not 2, so rights2 becomes "RX".
                    If (AceMaskl And FILE_ALL_ACCESS) = FILE_ALL_ACCESS Then
                        rights2 = "Full Rights"
                    Else
                        If (AceMaskl And FILE_READ_DATA) = FILE_READ_DATA Then rights2 = rights2 & "R"
                        If (AceMaskl And FILE_EXECUTE) = FILE_EXECUTE Then rights2 = rights2 & "X"
                        If (AceMaskl And FILE_WRITE_DATA) = FILE_WRITE_DATA Then rights2 = rights2 & "W"
                    End If

                    ' Each ACE appends one segment, and the leading space in rights doubles the
                    ' gap after the bracket, as in "Accessrights [RX]  granted to SRV\Users ".
                    smouth = smouth & "Accessrights [" & rights2 & "] " & rights & " " & Stext & " "
                    iAorD = 0
                    ' Full rights set all three flags; otherwise W sets ch, and R or X sets reed.
                    ' For "RX" on an allow ACE the event gets fc False, ch False, reed True, AorD
                    ' 0; a deny ACE sets AorD to 1.
                    If InStr(rights2.ToUpper, "FULL") > 0 Then
                        If InStr(rights.ToUpper, "DENIED") > 0 Then iAorD = 1
                        iFC = True
                        iCh = True
                        iReed = True

                    Else
                        iFC = False
                        iCh = False
                        iReed = False

                        If InStr(rights.ToUpper, "DENIED") > 0 Then iAorD = 1
                        If InStr(rights2.ToUpper, "W") > 0 Then iCh = True
                        If InStr(rights2.ToUpper, "R") > 0 Then iReed = True

                        If InStr(rights2.ToUpper, "X") > 0 Then iReed = True
                    End If

                    ' The event carries the resolved account text built above, not the raw SID.
                    RaiseEvent SharePermInfo(Stext, iFC, iCh, iReed, iAorD)

                Next bcnt

                GetShareSecurity2 = smouth
            Else
                GetShareSecurity2 = "ERROR-Share contains an empty access list"
            End If
        End If
        ' Releases the NetShareGetInfo buffer, which also holds the descriptor and the ACL read
        ' above.
        NetAPIBufferFree(bufptr)
    End Function

    ''' <summary>
    ''' Same steps and return values as GetShareSecurity2; only the SharePermInfo arguments differ,
    ''' with reed passed as False and AorD as 0 for every ACE.
    ''' </summary>
    Public Function GetShareSecurity(ByVal Servername As String, ByVal sharename As String) As String
        Dim smouth As String = ""
        Dim bcnt As Integer
        Dim sd As security_descriptor
        Dim rc As Integer
        Dim ok As Integer

        Dim buf(8192) As Byte
        Dim ACESize As Integer
        Dim aclsize As ACL_SIZE_INFORMATION
        Dim bufptr As Integer
        Dim Daclprsent As Integer
        Dim Dacldef As Integer
        Dim DaclPtr As Integer
        Dim AceReturn As Integer
        Dim aceaddr As Integer
        Dim whatfor As String
#Disable Warning BC42105, BC42106
        Dim AceType As ACE_HEADER
#Enable Warning BC42105, BC42106

        Dim i As Integer

        Dim AceMaskl As Integer
        Dim slen As Integer
        Dim domaenenname As String
        Dim lngAdrOfSid As IntPtr
        Dim namelen As Integer
        Dim accdom As String

        Dim mast As String


        Dim rights As String
        Dim rights2 As String

        Dim retstr As String
        Dim shareinfoz2 As SHARE_INFO_502

        Dim share1501 As SHARE_INFO_1501

        Dim snam, domnam, spfad As String


        Dim discriptor As security_descriptor
        Dim strExtError As String
        Dim Stext As String
        Dim pAce As Integer
        Dim ShareName1 As String
        Dim USername As String
        Dim iFC, iCh, iReed As Boolean

        ShareName1 = Servername

        snam = Servername & ControlChars.NullChar
        whatfor = sharename & ControlChars.NullChar

        rc = NetShareGetInfo2(snam, whatfor, 502, bufptr)
        Dim InfoPtr As System.IntPtr

        If rc = 0 Then
            'Test Share Security Descriptor 
            'perform api call to get security descriptore

            InfoPtr = New IntPtr(bufptr)
            shareinfoz2 = CType(Marshal.PtrToStructure(InfoPtr, GetType(SHARE_INFO_502)), SHARE_INFO_502)

            InfoPtr = New IntPtr(shareinfoz2.netname)
            domnam = (Marshal.PtrToStringAuto(InfoPtr))


            InfoPtr = New IntPtr(shareinfoz2.Path)
            spfad = Marshal.PtrToStringAuto(InfoPtr)

            InfoPtr = New IntPtr(shareinfoz2.Remark)
            snam = Marshal.PtrToStringAuto(InfoPtr)

            retstr = spfad

        Else
            MsgBox("Error getting share information for " & sharename & " Return code = " & Str(rc))
            Exit Function
        End If

        ok = IsValidSecurityDescriptor(shareinfoz2.security_descriptor)

        If shareinfoz2.security_descriptor = 0 Or ok = 0 Then
            'No Security Descriptor available
            RaiseEvent SharePermInfo("Everyone", True, True, True, 0)
            GetShareSecurity = "No Share Security"
            NetAPIBufferFree(bufptr)
            Exit Function
        End If

        bcnt = GetSecurityDescriptorLength(shareinfoz2.security_descriptor)
        Dim pntr As New System.IntPtr(shareinfoz2.security_descriptor)
        Call Marshal.Copy(pntr, buf, 0, bcnt)
        Dim pntr2 As New System.IntPtr(shareinfoz2.security_descriptor)
        sd = CType(Marshal.PtrToStructure(pntr2, GetType(security_descriptor)), security_descriptor)
        pntr = New System.IntPtr(shareinfoz2.security_descriptor)

        rc = GetSecurityDescriptorDaclI(pntr, Daclprsent, DaclPtr, Dacldef)


        If bcnt = 0 Then
            GetShareSecurity = "Unable to get Security Descriptor. RC:" & bcnt.ToString
            NetAPIBufferFree(bufptr)
            Exit Function
        End If

        Err.Clear()

        If Daclprsent = 0 Then
            'No security defined for  this object
            GetShareSecurity = "No ACL information available RC:" & bcnt.ToString
            NetAPIBufferFree(bufptr)
            Exit Function
        End If

        If DaclPtr = 0 Then
            ' security  Daclprsent but object had security removed
            GetShareSecurity = "No ACL Found RC:" & bcnt.ToString
            NetAPIBufferFree(bufptr)
            Exit Function
        End If

        rc = GetAclInformation2(DaclPtr, aclsize, Len(aclsize), AclSizeInformation)
        If rc = 0 Then
            GetShareSecurity = "Unable to get ACL From Descriptor RC:" & Err.LastDllError.ToString
            NetAPIBufferFree(bufptr)
            Exit Function
        End If
        'Read share permission (ACE) from DACL an je ACE

        If Daclprsent Then
            If aclsize.AceCount > 0 Then
                For bcnt = 0 To aclsize.AceCount - 1
                    AceReturn = 0
                    rc = GetAce(DaclPtr, bcnt, AceReturn)
                    rights = ""


                    If rc = 0 Then
                        GetShareSecurity = "Unable to obtain Ace. RC:" & Err.LastDllError.ToString
                        NetAPIBufferFree(bufptr)
                        Exit Function
                    End If

                    Dim zpntr As New System.IntPtr(AceReturn)
                    AceType = CType(Marshal.PtrToStructure(zpntr, GetType(ACE_HEADER)), ACE_HEADER)
                    aceaddr = AceReturn

                    aceaddr = aceaddr + Len(AceType)

                    CopyMemory4(AceMaskl, aceaddr, Len(AceMaskl))
                    whatfor = ""

                    aceaddr = aceaddr + Len(aceaddr)
                    slen = GetLengthSidt(aceaddr)
                    lngAdrOfSid = Marshal.AllocHGlobal(slen)
                    CopyMemory(lngAdrOfSid.ToInt32, aceaddr, slen)

                    If AceType.AceType = 0 Then
                        rights = " granted to"
                    End If

                    If AceType.AceType = 1 Then
                        rights = " denied to"
                    End If

                    If AceType.AceType = 2 Then
                        rights = " being audited for"
                    End If

                    If AceType.AceType = 3 Then
                        rights = " being audited for"
                    End If

                    accdom = Space(255)
                    mast = Space(255)
                    namelen = 0
                    slen = 0
                    domaenenname = Servername
                    Dim lepeUse As sid_name_use = 0
                    rc = LookupAccountSidP(domaenenname, lngAdrOfSid.ToInt32, accdom, namelen, mast, slen, lepeUse)
                    accdom = Space(namelen + 1)
                    mast = Space(slen + 1)
                    rc = LookupAccountSidP(domaenenname, lngAdrOfSid.ToInt32, accdom, namelen, mast, slen, lepeUse)
                    Marshal.FreeHGlobal(lngAdrOfSid)
                    strExtError = Trim(accdom)
                    i = InStr(strExtError, ControlChars.NullChar)
                    If i > 0 Then strExtError = Mid(strExtError, 1, i - 1)
                    Stext = Trim(mast)
                    i = InStr(Stext, ControlChars.NullChar)
                    If i > 0 Then Stext = Mid(Stext, 1, i - 1)

                    If Stext = "BUILTIN" Or Len(Stext) = 0 Then
                        Stext = Trim(strExtError)
                    Else
                        Stext = Stext + "\" & Trim(strExtError)
                    End If
                    mast = ""
                    AceMaskl = AceMaskl

                    If (AceMaskl And GENERIC_ALL) = GENERIC_ALL Then
                        mast = "Full Rights"

                    Else
                        If (AceMaskl And GENERIC_WRITE) = GENERIC_WRITE Then mast = mast & "W"
                        If (AceMaskl And GENERIC_EXECUTE) = GENERIC_EXECUTE Then mast = mast & "X"
                        If (AceMaskl And GENERIC_READ) = GENERIC_READ Then mast = mast & "R"
                    End If


                    rights2 = ""

                    If (AceMaskl And FILE_ALL_ACCESS) = FILE_ALL_ACCESS Then
                        rights2 = "Full Rights"

                    Else
                        If (AceMaskl And FILE_READ_DATA) = FILE_READ_DATA Then rights2 = rights2 & "R"
                        If (AceMaskl And FILE_EXECUTE) = FILE_EXECUTE Then rights2 = rights2 & "X"
                        If (AceMaskl And FILE_WRITE_DATA) = FILE_WRITE_DATA Then rights2 = rights2 & "W"

                    End If

                    smouth = smouth & "Accessrights [" & rights2 & "] " & rights & " " & Stext & " "
                    ' Traced for "Full Rights": the upper-cased text contains no W, so iFC ends
                    ' True while iCh ends False; "RX" gives iFC False and iCh False.
                    If InStr(rights2.ToUpper, "FULL") > 0 Then
                        iFC = True
                    Else
                        iFC = False
                    End If

                    If InStr(rights2.ToUpper, "W") > 0 Then
                        iCh = True
                    Else
                        iCh = False
                    End If

                    If InStr(rights2.ToUpper, "R") > 0 Then
                        iReed = True
                    Else
                        iReed = False
                    End If

                    ' iReed is computed above but the literal False is passed here, and AorD is
                    ' always 0, so allow and deny ACEs arrive alike.
                    RaiseEvent SharePermInfo(Stext, iFC, iCh, False, 0)

                Next bcnt

                GetShareSecurity = smouth
            Else
                GetShareSecurity = "ERROR-Share contains an empty access list"
            End If
        End If
        ' Releases the API buffer on the normal exit path.
        NetAPIBufferFree(bufptr)
    End Function

    'this function sets new permissions on the named share.
    '---------------------------------------------------------------------------------------------------
    Public Function UpdatePermissionsOfShare(ByVal ServerName As String, ByVal ShareName As String, ByVal Accounts() As PermissionInfo) As Boolean
        '----------------------------------------------------------------------------
        Dim rc As Integer
        ' Reads the share's level-502 record, builds a new descriptor from Accounts through
        ' AddSecurityDescriptor (passing 0 as the old descriptor, so no existing ACEs are copied),
        ' writes it with NetShareSetInfo and frees everything. It returns True only after a
        ' successful set; every failure path returns False.
        Dim sdInfo As SDMemInfo
        Dim retValue As Boolean
        Dim i As Integer
        Dim shi502 As SHARE_INFO_502
        Dim psd As Integer
        Dim pShare As Integer
        Dim pShare2 As IntPtr
        Dim InfoSize As Integer
        Dim paramerr As Integer
        Dim ss As String
        Dim su As String
        Dim Level As Integer
        Dim ptr As Integer
        Dim ShareBuffer As Integer

        Try
            retValue = False
            ShareBuffer = 0
            ' Must be set before AddSecurityDescriptor runs, because its account lookups use
            ' RefDevice as the system name.
            RefDevice = ServerName
            Level = 502
            ' su carries a terminating null and is reused for NetShareSetInfo below; ss is passed
            ' unchanged.
            su = ShareName & ControlChars.NullChar
            ss = ServerName
            ' Level 502 returns every share field plus the descriptor address, so the record can
            ' be sent back with only the descriptor changed.
            rc = NetShareGetInfo2(ss, su, Level, ShareBuffer)
            If rc <> 0 Then
                MsgBox("NetShareGetInfo failed with error code : " & CStr(rc) & " for share " & ShareName)
                Exit Function
            End If
        Catch e As Exception
            ' Only exceptions from the call reach here; a nonzero result is handled above with a
            ' message box.
            RaiseEvent PermError("NetShareGetInfo failed with error code " & CStr(rc) & " for share " & ShareName)
            Exit Function
        End Try

        Dim InfoPtr As New System.IntPtr(ShareBuffer)
        ' Copying the whole record keeps name, type, path and the other fields as they are when
        ' the record is written back.
        shi502 = CType(Marshal.PtrToStructure(InfoPtr, GetType(SHARE_INFO_502)), SHARE_INFO_502)


        'Get current psd from share into shi502
        psd = shi502.security_descriptor

        ' Accounts is an array, which is a reference type, so the SIDs AddSecurityDescriptor looks
        ' up and then clears are also written to the caller's elements.
        rc = AddSecurityDescriptor(0, Accounts, sdInfo)


        'Add the new permissions into the existing psd
        If rc = 0 Then
            ' AddSecurityDescriptor has already freed its own blocks on failure, so only the share
            ' buffer is released here.
            MsgBox("Unable to create Security Descriptor")
            NetAPIBufferFree(ShareBuffer)
        Else
            'Call NetShareSetInfo with dwLevel = 502(perms info) to add
            'sdinfo.pAcl into place...don't forget to add back the oldpsd
            'to this infostructure before attempting to set the info
            Try

                ' The record now points at the new descriptor, which must stay allocated until
                ' NetShareSetInfo returns.
                shi502.security_descriptor = sdInfo.pSD

                ' NetShareSetInfo takes a raw address, so the structure is copied into a temporary
                ' unmanaged block, which is freed right after the call.
                pShare2 = Marshal.AllocHGlobal(Marshal.SizeOf(shi502))
                Marshal.StructureToPtr(shi502, pShare2, False)
                pShare = pShare2.ToInt32
                paramerr = 0
                ' paramerr receives the index of the parameter that caused a failure when the API
                ' reports one.
                rc = NetShareSetInfo(ss, su, 502, pShare2.ToInt32, paramerr)
                Marshal.FreeHGlobal(pShare2)
                ' On failure the new descriptor, its ACL and the share buffer are all released
                ' before returning False.
                If rc <> 0 Then
                    MsgBox("NetShareSetInfo failed with error code : " & CStr(rc) & " for share " & su)
                    If sdInfo.pSD Then Marshal.FreeHGlobal(New IntPtr(sdInfo.pSD))
                    If sdInfo.pAcl Then Marshal.FreeHGlobal(New IntPtr(sdInfo.pAcl))
                    NetAPIBufferFree(ShareBuffer)

                    Exit Function
                End If

                'put the existing share information back in so it remains the same
                shi502.security_descriptor = psd

                ' Writes the record back, holding its original descriptor address, into the API
                ' buffer that is freed below.
                InfoPtr = New IntPtr(ShareBuffer)
                Marshal.StructureToPtr(CType(shi502, Object), InfoPtr, False)
                ' Set only after NetShareSetInfo returned 0.
                retValue = True

            Catch e As Exception
                ' Exceptions from marshalling or the set call end the function here with False.
                MsgBox("NetShareSetinfo error " & CStr(rc) & " for share " & su)
                Exit Function
            End Try


            'Clean up and free memory
            If sdInfo.pSD Then
                ' The new descriptor and ACL are released only after the set call, because the
                ' descriptor refers to the ACL by address.
                InfoPtr = New System.IntPtr(sdInfo.pSD)
                Marshal.FreeHGlobal(InfoPtr)
            End If
            sdInfo.pSD = 0
            If sdInfo.pAcl Then
                InfoPtr = New System.IntPtr(sdInfo.pAcl)
                Marshal.FreeHGlobal(InfoPtr)
            End If
            sdInfo.pAcl = 0

            If ShareBuffer <> 0 Then NetAPIBufferFree(ShareBuffer)
            ShareBuffer = 0

            ' False unless the set call succeeded.
            UpdatePermissionsOfShare = retValue

        End If
    End Function
    '------------------------------------------------------------------------

    '-------------------------------------------------------------------------------------------------------------
    'following assumes than sids have already been converted from account name.
    'Returns TRUE if the given account sid is equal to any of the
    'ACCOUNTs pSids passed into the function
    '---------------------------------------------------------------------------------------------------------
    Private Function IsEqual(ByVal Accounts() As PermissionInfo, ByVal pSid As Long) As Boolean

        Dim uAcct As Long
        Dim i As Long

        ' UBound of an empty array is -1, so the loop does not run and the function returns the
        ' default False.
        uAcct = UBound(Accounts)
        For i = 0 To uAcct
            If EqualSid(Accounts(i).pSid, pSid) Then Return True
        Next

    End Function


    ''' <summary>
    ''' Builds a new absolute descriptor and a new ACL in global memory, returning 1 with both
    ''' addresses in sdInfo, or 0 with both freed. The ACE order is: deny entries from Accounts,
    ''' then old ACEs not matching an account up to the first one flagged &amp;H10, then allow
    ''' entries, then the remaining old ACEs.
    ''' </summary>
    Private Function AddSecurityDescriptor(ByVal pOldSD As Integer, ByRef Accounts() As PermissionInfo, ByRef sdInfo As SDMemInfo) As Integer
        Dim i As Integer
        Dim retValue As Integer
        Dim cbNewAce As Integer
        Dim cbNewAcl As Integer
        Dim pNewAce As Integer
        Dim pTempAce As Integer
        Dim uAcct As Integer
        Dim usnb As Integer
        Dim rc As Integer
        Dim bDaclPresent As Integer
        Dim pOldAcl As Integer
        Dim bDaclDefaulted As Integer
        Dim cbLength As Integer
        Dim pNewAcl As Integer
        Dim uAce As Integer
        Dim bFoundACEOnExistingACL As Integer
        Dim aclSize As ACL_SIZE_INFORMATION
        Dim newAce As ACE
        Dim emptyAcl As ACL
        Dim bIsAccountInOldAcl As Boolean
        Dim accname As String
        Dim lepeUse As sid_name_use
        Dim dwAccName As Integer
        Dim dwDomainName As Integer
        Dim AceFlags As Integer
        Dim AceType As Integer
        Dim errcode As Integer

        Dim domname As String
        Dim ErrorM As String
        Dim sids As String
        Dim ptr As IntPtr
        Dim ptrbuf As IntPtr

        Dim dwControl As Integer = 0
        Dim dwRevision As Integer

        retValue = 0
        sdInfo.pAcl = 0
        sdInfo.pSD = 0

        ' For an empty Accounts array this is -1, so every account loop is skipped and the DACL
        ' gets no ACEs from Accounts.
        uAcct = UBound(Accounts)

        'first, calculate the size of the ACL needed to incorporate the enw
        'ACL into the existing ACL   sizeof(sAce) + sizeof(sid)-4

        Try
        ' SECURITY_DESCRIPTOR_MIN_LENGTH bytes is the size of an absolute descriptor that refers
        ' to its ACL by address.
        Dim pSD As Integer = GlobalAlloc(0, SECURITY_DESCRIPTOR_MIN_LENGTH)

        If pSD = 0 Then
            ' Err.Raise throws, so control passes straight to the bare Catch with retValue still
            ' 0.
            Err.Raise(0)
            MsgBox("AddSecurityDescriptor: Unable to allocate psd")
            Exit Function
        End If
        sdInfo.pSD = pSD

        ' Revision 1 matches SECURITY_DESCRIPTOR_REVISION; a failure throws through Err.Raise.
        rc = InitializeSecurityDescriptor(pSD, 1)
        If rc = 0 Then Err.Raise(0)
        ' if there was an old SD, turn the OldACL into a NewACL,
        'adding any ACEs contained in the old ACL to the new ACL
        'Then, add this security descriptor to the file/share
        'get current information about the acl of this object in
        'preparation for the modification
        bDaclPresent = 0
        pOldAcl = 0
        ' With an old descriptor that has a DACL, the new ACL starts at the bytes the old one
        ' uses; otherwise it starts at the size of an empty ACL header.
        If pOldSD Then
            ptr = New IntPtr(pOldSD)
            rc = GetSecurityDescriptorDaclI(ptr, bDaclPresent, pOldAcl, bDaclDefaulted)
            If rc = 0 Then Err.Raise(0)

            If bDaclPresent <> 0 And pOldAcl <> 0 Then
                rc = GetAclInformation2(pOldAcl, aclSize, Len(aclSize), AclSizeInformation)
                If rc = 0 Then Err.Raise(0)

                cbNewAcl = aclSize.AclBytesInUse
            Else
                cbNewAcl = Len(emptyAcl)
            End If
        Else          'Nothing, so make an new ACL with the sizeof an empty ACL........


            cbNewAcl = Len(emptyAcl)
        End If

        'Now, make a big enough new ACL
        accname = Space(256)

        ' Each account adds one ACE's size to cbNewAcl; accounts with no SID are looked up first.
        For i = 0 To uAcct
            If Accounts(i).pSid = 0 Then
                'Get the size of the sid associated with the user if not already looked up
                dwAccName = 0
                dwDomainName = 256
                domname = RefDevice

                Try
                    ' First pass: a zero SID address makes the call report the needed SID size in
                    ' dwAccName. accname receives the domain name, and the local AceType receives
                    ' the account's use type, not an ACE type.
                    rc = LookupAccountName(domname, Accounts(i).AccountName, 0, dwAccName, accname, dwDomainName, AceType)
                    ' A SID allocated here is marked for freeing at the end unless
                    ' SidPassedByCaller keeps it.
                    Accounts(i).pSid = GlobalAlloc(0, dwAccName)

                    If Accounts(i).pSid = 0 Then Err.Raise(0)
                    rc = LookupAccountName(domname, Accounts(i).AccountName, Accounts(i).pSid, dwAccName, accname, dwDomainName, AceType)
                    If rc = 0 Then Err.Raise(0)
                Catch ex As Exception
                    ' A failed lookup is noted in errcode and stops the build.
                    errcode = 1
                    ' Rethrowing sends control to the outer bare Catch, so the whole build fails.
                    Throw
                End Try

            End If

            ' For example, with a 28-byte SID, 12 + 28 - 4 = 36 bytes are added for this account's
            ' ACE.
            cbLength = Len(newAce) + GetLengthSidt(Accounts(i).pSid) - 4
            cbNewAcl = cbNewAcl + cbLength
        Next


        'Now, we've calculated out how big the new ACL is going to be
        'so, lets make it.
        pNewAcl = GlobalAlloc(0, cbNewAcl)
        ' The ACL is allocated at the exact computed size; InitializeAcl then formats it at
        ' revision 2.
        If pNewAcl = 0 Then Err.Raise(0)

        'Save it for our trip back
        sdInfo.pAcl = pNewAcl

        'Initialize the ACL
        rc = InitializeAcl(pNewAcl, cbNewAcl, 2)
        If rc = 0 Then Err.Raise(0)
        usnb = 0
        ' Deny entries go in first so that they come before every allow entry in the new ACL.
        For i = 0 To uAcct  'First for deny

            If Accounts(i).AceType = 1 Then

                rc = ConstructAndAddAce(pNewAcl, Accounts(i).AceType, Accounts(i).AceFlags, Accounts(i).AccessMask, Accounts(i).pSid)
                If rc = 0 Then Err.Raise(0)
                usnb = usnb + 1
            End If
        Next
        ' Old ACEs are copied in order, stopping at the first one with flag &H10; uAce keeps that
        ' index for the second copy loop below.
        If bDaclPresent <> 0 And pOldAcl <> 0 And aclSize.AceCount > 0 Then
            For uAce = 0 To aclSize.AceCount - 1
                rc = GetAce(pOldAcl, uAce, pTempAce)
                If rc = 0 Then Err.Raise(0)
                'Turn pTempAce into something we can get information about
                ptrbuf = New IntPtr(pTempAce)


                ' Only the header is needed from this copy, to test its flags and get AceSize.
                newAce = CType(Marshal.PtrToStructure(ptrbuf, GetType(ACE)), ACE)

                'From this point on, we can only copy aces which aren't
                'in the accounts array
                If (newAce.Header.AceFlags And ADS_ACEFLAG_INHERIT_ACE) = ADS_ACEFLAG_INHERIT_ACE Then
                    ' Leaves uAce at this ACE's index, so it is copied by the second loop after
                    ' the allow entries.
                    Exit For
                End If

                ' The SID starts 8 bytes into the ACE; an old ACE for an account listed in
                ' Accounts is dropped, since that account gets a new ACE.
                If Not IsEqual(Accounts, pTempAce + 8) Then
                    rc = AddAce(pNewAcl, 2, MAXDWORD, pTempAce, newAce.Header.AceSize)
                    If rc = 0 Then Err.Raise(0)
                    usnb = usnb + 1
                End If
            Next
        End If

        ' Only AceType 0 (allow) and 1 (deny) from Accounts are ever added; entries of any other
        ' type are skipped by both loops. A failure here shows a message and stops the build.
        For i = 0 To uAcct  'first for allow

            ' Allow entries go after the deny entries and the copied old ACEs.
            If Accounts(i).AceType = 0 Then
                rc = ConstructAndAddAce(pNewAcl, Accounts(i).AceType, Accounts(i).AceFlags, Accounts(i).AccessMask, Accounts(i).pSid)
                If rc = 0 Then
                    MsgBox("Error after call to ConstructandAddAce")
                    Err.Raise(0)
                End If
                usnb = usnb + 1
            End If
        Next

        If bDaclPresent <> 0 And pOldAcl <> 0 And aclSize.AceCount > 0 Then
            ' Starting at the index where the first loop stopped: for 5 old ACEs with index 3
            ' flagged, the first loop handled 0 to 2 and this one copies 3 and 4. If the first
            ' loop ran to the end, uAce equals AceCount and nothing is copied here.
            For uAce = uAce To aclSize.AceCount - 1
                rc = GetAce(pOldAcl, uAce, pTempAce)
                If rc = 0 Then Err.Raise(0)
                'Turn pTempAce into something we can get information about
                ptrbuf = New IntPtr(pTempAce)
                newAce = CType(Marshal.PtrToStructure(ptrbuf, GetType(ACE)), ACE)

                'lastly we have to add the rest of the old ACL to the new ACL
                rc = AddAce(pNewAcl, 2, MAXDWORD, pTempAce, newAce.Header.AceSize)
                If rc = 0 Then Err.Raise(0)
                usnb = usnb + 1
            Next
        End If


        ' Being always True here, only pOldSD decides whether control bits are copied.
        bIsAccountInOldAcl = True

        'now as far as adding the control information from the old SD

        If (bIsAccountInOldAcl) And (pOldSD <> 0) Then
            ' Copies DACL inheritance state from the old descriptor; for example an old control
            ' with &H400 makes the new descriptor get &H100 Or &H400 = &H500.
            rc = GetSecurityDescriptorControl(pOldSD, dwControl, dwRevision)


            If rc <> 0 Then
                Dim bitsToSet As Integer = 0
                Dim bitsOfInterest As Integer = 0

                If ((dwControl And SE_DACL_AUTO_INHERITED) = SE_DACL_AUTO_INHERITED) Then
                    bitsToSet = (SE_DACL_AUTO_INHERIT_REQ Or SE_DACL_AUTO_INHERITED)
                    bitsOfInterest = bitsToSet
                ElseIf ((dwControl And SE_DACL_PROTECTED) = SE_DACL_PROTECTED) Then

                    bitsToSet = SE_DACL_PROTECTED
                    bitsOfInterest = bitsToSet
                End If

                If bitsOfInterest Then
                    ' bitsToSet and bitsOfInterest hold the same value, so their order against the
                    ' declared parameters does not change the result.
                    rc = SetSecurityDescriptorControl(pSD, bitsToSet, bitsOfInterest)
                    If rc = 0 Then Err.Raise(0)
                End If
            End If
        End If
        ' Attaches the new ACL as a present, non-defaulted DACL; the descriptor refers to the ACL
        ' by address, so both blocks must stay allocated until the caller is done with them.
        rc = SetSecurityDescriptorDacl(pSD, 1, pNewAcl, 0)
        If rc = 0 Then Err.Raise(0)


        'points to SD mem.
        retValue = 1
        Catch
            ' retValue stays 0, so the block below frees the new SD and ACL.
        End Try

        'free the sids looked up here
        For i = 0 To uAcct
            ' Not is bitwise on this Integer, so only -1 (what True converts to) yields 0 and
            ' keeps the SID; a value of 1 gives Not 1 = -2, which still counts as true and frees
            ' it.
            If Accounts(i).pSid <> 0 And Not Accounts(i).SidPassedByCaller Then
                ptrbuf = New IntPtr(Accounts(i).pSid)
                Marshal.FreeHGlobal(ptrbuf)
                Accounts(i).pSid = 0                      'extra precaution
            End If
        Next

        ' on failure the new SD and ACL need to be freed
        If retValue = 0 Then
            ' Zeroing both fields after freeing tells the caller that nothing remains to free.
            If sdInfo.pSD Then
                ptrbuf = New IntPtr(sdInfo.pSD)
                Marshal.FreeHGlobal(ptrbuf)
            End If

            sdInfo.pSD = 0
            If sdInfo.pAcl Then
                ptrbuf = New IntPtr(sdInfo.pAcl)
                Marshal.FreeHGlobal(ptrbuf)
            End If

            sdInfo.pAcl = 0
        End If

        ' 1 when every step succeeded; 0 otherwise, with sdInfo cleared.
        AddSecurityDescriptor = retValue

    End Function


    Private Function ConstructAndAddAcez(ByVal pNewACL As Integer, ByVal AceType As Byte, ByVal AceFlags As Byte, ByVal AccessMask As Integer, ByVal TheAccount As String) As Integer

    End Function
    '----------------------------------------------------------------------------
    'this function allocates and fills in an ACE and then calls
    'addAce() to add it to the given ACL
    'parameters:
    '   pNewACL     pointer to new ACL to add this ace to
    '   AceType     type of ace - see winnt.h for list of types
    '   AceFlags    inheritence flags
    '   AccessMask  which access rights are granted to the given account
    '   pSid        sid of the account
    '----------------------------------------------------------------------------
    Private Function ConstructAndAddAce(ByVal pNewACL As Integer, ByVal AceType As Byte, ByVal AceFlags As Byte, ByVal AccessMask As Integer, ByVal pSid As Integer) As Integer
        '----------------------------------------------------------------------------
        Dim cbAce As Integer
        Dim cbSid As Integer
        Dim pAce As IntPtr
        Dim ACE2 As ACE

        Try
            ConstructAndAddAce = 0
            'first, calculate the size of the new ACE and allocate it
            cbSid = GetLengthSidt(pSid)

            ' SidStart overlaps the SID's first 4 bytes; a 12-byte SID gives 12 + 12 - 4 = 20
            ' bytes.
            cbAce = Marshal.SizeOf(ACE2) + cbSid - 4
            pAce = Marshal.AllocHGlobal(cbAce)
            If pAce.ToInt32 = 0 Then Err.Raise(0)


            'next, fill in the ACE
            ACE2.Header.AceType = AceType
            ACE2.Header.AceFlags = AceFlags
            ' The total size is stored as a Short in the header; AddAce reads it to know how many
            ' bytes make up the ACE.
            ACE2.Header.AceSize = cbAce
            ACE2.Mask = AccessMask

            Marshal.StructureToPtr(ACE2, pAce, False)
            ' StructureToPtr wrote header, mask and 4 placeholder bytes; the full SID is then
            ' copied in from offset 8, replacing those bytes.
            CopyMemory5(pAce.ToInt32 + 8, pSid, cbSid)

            ' AddAce copies the ACE into the ACL, so the temporary block can be freed right after;
            ' a nonzero result means success, and any exception leaves the 0 set at the start.
            ConstructAndAddAce = AddAce(pNewACL, 2, MAXDWORD, pAce.ToInt32, cbAce)
            Marshal.FreeHGlobal(pAce)
        Catch e As Exception

        End Try

    End Function


    ''' <summary>
    ''' Level-502 record as NetShareGetInfo returns it; security_descriptor addresses memory in the
    ''' same API buffer, so it is read before NetAPIBufferFree.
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
    ''' <summary>
    ''' Members after typeuser count up from 1, so SidTypeGroup is 2 and SidTypeComputer is 9;
    ''' lepeUse receives one of these values from LookupAccountSid.
    ''' </summary>
    Private Enum sid_name_use
        typeuser = 1
        SidTypeGroup
        SidTypeDomain
        SidTypeAlias
        SidTypeWellKnownGroup
        SidTypeDeletedAccount
        SidTypeInvalid
        SidTypeUnknown
        SidTypeComputer
    End Enum
End Module
