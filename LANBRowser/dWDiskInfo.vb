' Reads disk and share information from a named machine through three routes: NetAPI32 disk
' enumeration for drive names, kernel32 calls for volume names and byte counts on administrative
' shares, and WMI for logical disk properties. Results reach callers either as return values or
' through the ShowDrives, DrivePcnt and DiskData events. The byte counts from the most recent
' GetDiskFreeSpaceEx call are kept in the fields Rf, RB and Rt. The percentage and text getters
' only read those fields, so one of the GetDrSpace methods has to run before them. GetDRSpaceEV2
' takes no arguments and reads its inputs from the public fields DServ, DDrive, DId, DPcnt and DW,
' so these must be set before it is called.
Option Strict Off
Option Explicit On 
Imports System.runtime.InteropServices
Imports System.drawing
Imports System.net
Imports System.Management
Friend Class dWDiskInfo
    ''' <summary>
    ''' Holds one string per Win32_LogicalDisk property, each named with a wm_ prefix.
    ''' </summary>
    Private Structure LogicalDisk
        Dim wm_Access As String
        Dim wm_Availability As String
        Dim wm_BlockSize As String
        Dim wm_Caption As String
        Dim wm_Compressed As String
        Dim wm_ConfigManagerErrorCode As String
        Dim wm_ConfigManagerUserConfig As String
        Dim wm_CreationClassName As String
        Dim wm_Description As String
        Dim wm_DeviceID As String
        Dim wm_DriveType As String
        Dim wm_ErrorCleared As String
        Dim wm_ErrorDescription As String
        Dim wm_ErrorMethodology As String
        Dim wm_FileSystem As String
        Dim wm_FreeSpace As String
        Dim wm_InstallDate As String
        Dim wm_LastErrorCode As String
        Dim wm_MaximumComponentLength As String
        Dim wm_MediaType As String
        Dim wm_Name As String
        Dim wm_NumberOfBlocks As String
        Dim wm_PNPDeviceID As String
        Dim wm_PowerManagementCapabilities As String
        Dim wm_PowerManagementSupported As String
        Dim wm_ProviderName As String
        Dim wm_Purpose As String
        Dim wm_QuotasDisabled As String
        Dim wm_QuotasIncomplete As String
        Dim wm_QuotasRebuilding As String
        Dim wm_Size As String
        Dim wm_Status As String
        Dim wm_StatusInfo As String
        Dim wm_SupportsDiskQuotas As String
        Dim wm_SupportsFileBasedCompression As String
        Dim wm_SystemCreationClassName As String
        Dim wm_SystemName As String
        Dim wm_VolumeDirty As String
        Dim wm_VolumeName As String
        Dim wm_VolumeSerialNumber As String
    End Structure
    Private Structure SHARE_INFO_0
        Dim netname As Integer
        Dim junk1 As Byte
        Dim junk2 As Byte
    End Structure
    ''' <summary>
    ''' Layout read from the buffer that NetShareGetInfo returns at level 1; GetShareType reads only
    ''' nType, and netname and nRemark hold addresses as Integer.
    ''' </summary>
    Private Structure SHARE_INFO_1
        Dim netname As Integer
        Dim nType As Integer
        Dim nRemark As Integer
    End Structure
    ''' <summary>
    ''' The ANSI entry point writes the volume label into lpVolumeNameBuffer and the file system
    ''' name into lpFileSystemNameBuffer, so both must be passed as strings already sized to the
    ''' lengths given.
    ''' </summary>
    Private Declare Function GetVolumeINformation Lib "kernel32"  Alias "GetVolumeInformationA"(ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Long, ByVal lpMaximumComponentLength As Integer, ByVal lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer
    ''' <summary>
    ''' Fills three byte counts (free to the caller, total, and total free) for a root path, which
    ''' may be a UNC share such as \\server\C$\. It returns False on failure.
    ''' </summary>
    Private Declare Function GetDiskFreeSpaceEx Lib "Kernel32"  Alias "GetDiskFreeSpaceExA"(ByVal Dirname As String, ByRef bytesavail As long, ByRef totalbyts As Long, ByRef totalfreebytes As long) As boolean
    ''' <summary>
    ''' bufptr receives the address of a buffer allocated by the API, which the caller must release
    ''' with NetAPIBufferFree.
    ''' </summary>
    Private Declare Auto Function NetShareGetInfo Lib "NetAPI32.dll" (ByVal lpzname As String, ByVal netname As String, ByVal dlevel As Integer,ByRef bufptr As integer) As Integer
    ''' <summary>
    ''' At level 0 the returned buffer holds the drive entries, and totalentries gives how many
    ''' there are; a non-zero result is an error status.
    ''' </summary>
    Private Declare Auto Function NetServerDiskEnum Lib "NetAPI32.dll" (ByVal lpzname As String, ByVal level As Integer, ByRef lpBuffer As Integer, ByRef prefmaxlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByVal resume_handle As Integer) As Integer
    Private Declare Sub NetAPIBufferFree Lib "NetAPI32.dll" Alias "NetApiBufferFree" (ByVal Ptr As Integer)
    Public Event ShowDrives(ByVal Drivename As String)
    ''' <summary>
    ''' PcntUsed carries either the percentage used as text or a message that starts with "Error:".
    ''' </summary>
    Public Event DrivePcnt(ByVal ID As Integer, ByVal PcntUsed As String, ByVal OverThreashold As Boolean, ByVal dw As DWMod.DWEntries)
    ''' <summary>
    ''' Raised once per WMI logical disk, or once with Device "Error" and the exception message in
    ''' DiskName when the connection fails.
    ''' </summary>
    Public Event DiskData(ByVal Device As String, ByVal DiskName As String, ByVal DiskType As String, ByVal DiskVoume As String, ByVal FileSystem As String, ByVal TotalSize As String, ByVal FreeSpace As String, ByVal tasknumber As Integer)
    ''' <summary>
    ''' DServ, DDrive and DId are the machine name, the drive (only its first letter is used) and
    ''' the task id that GetDRSpaceEV2 reads.
    ''' </summary>
    Public DServ As String
    Public DDrive As String
    Public DId As Integer
    ''' <summary>
    ''' Threshold in percent used; DrivePcnt reports OverThreashold as True when usage is equal to
    ''' or above it.
    ''' </summary>
    Public DPcnt As Integer
    Public DW As DWMod.DWEntries
    Private UseAuthentication As Boolean = False
    Private ErrorCode As Long
    Private ErrorDesc As String
    ''' <summary>
    ''' Free-to-caller, total and total-free bytes from the last successful GetDiskFreeSpaceEx call;
    ''' every failed call resets all three to zero.
    ''' </summary>
    Private Rf As Decimal
    Private RB As Decimal
    Private Rt As Decimal
    ''' <summary>
    ''' Set through SetDataFormat; when True, the text getters return values scaled by fixnum, and
    ''' when False they return the raw Str of the byte count.
    ''' </summary>
    Private Formatz As Boolean
    ''' <summary>
    ''' Holds the last non-zero NetServerDiskEnum status and is read through DErrorCode; a later
    ''' successful call does not reset it.
    ''' </summary>
    Private lErrCode As Integer
    ''' <summary>
    ''' Filled by GetDrives with one entry per enumerated disk and read by GetDriveName.
    ''' </summary>
    Private RdriveCount As Short
    Private rdrives() As String


    ''' <summary>
    ''' Rt/RB is the fraction of space that is free, so the result is its complement; with RB =
    ''' 200000000000 and Rt = 50000000000, Rat is 25 and the function returns 75.
    ''' </summary>
    Public Function GetpercentUsed() As Integer
        Dim Rat As Decimal

        ' A failed read zeroes RB, and this guard keeps the division away from it.
        If RB = 0 Then
            GetpercentUsed = 0
            Exit Function
        End If
        Rat = CType(100 * CType(Rt / RB, Double), Decimal)
        GetpercentUsed = 100 - Rat
    End Function

    ''' <summary>
    ''' Returns the percentage free. When Rt is zero the result is 0 either way, and because Rt and
    ''' RB are set together, a non-zero Rt implies a non-zero RB. For example, 50 of 200 bytes free
    ''' gives 25.
    ''' </summary>
    Public Function Getpercentfree() As Integer
        Dim Rat As Long
        If Rt = 0 Then
            Getpercentfree = 0
            Exit Function
        End If
        Rat = 100 * (Rt / RB)
        Getpercentfree = Rat
    End Function

    ''' <summary>
    ''' RB minus Rt is total bytes minus total free bytes, which is the space in use; 200000000000
    ''' total with 50000000000 free returns " 150(GB)".
    ''' </summary>
    Public Function GetFreeAvail() As String
        If Formatz = True Then
            Debug.WriteLine("RB=" & RB & "rt=" & Rt)
            Return fixnum(RB - Rt)
        Else
            Return Str(RB - Rt)
        End If
    End Function

    ''' <summary>
    ''' GB and MB use powers of 1000 while Kb divides by 1024. Format rounds to two decimals, and
    ''' Str adds a leading space for positive values. The comparisons are strictly greater, so
    ''' exactly 1000000000 falls into the MB branch and gives " 1000(MB)", and 2500000 gives "
    ''' 2.5(MB)". Because zval is a copy, the caller's Decimal stays unchanged despite ByRef.
    ''' </summary>
    Private Function fixnum(ByRef zlng As Decimal) As String
        Dim ptype As String
        Dim zval As Decimal = zlng

        If CType(zval, Long) = 0 Then Return " 00.00"
        If CType(zval, Long) > 1000000000 Then
            ptype = "(GB)"
            zval = CType(CType(zval, Double) / 1000000000, Decimal)
            Return Str(CType(Format(zval, "##.##"), Double)) & ptype
        ElseIf CType(zval, Long) > 1000000 Then
            ptype = "(MB)"
            Return Str(CType(Format(zval / 1000000, "##.##"), Double)) & ptype
        Else
            ptype = "(Kb)"
            Return Str(CType(Format(zval / 1024, "###.##"), Double)) & ptype
        End If
    End Function
    ''' <summary>
    ''' Reports Rt, the total free bytes, and not Rf, the bytes free to the caller.
    ''' </summary>
    Public Function GetBytesFree() As String
        If Formatz = True Then
            Return fixnum(Rt)
        Else
            Return Str(Rt)
        End If
    End Function
    ''' <summary>
    ''' Zero until a disk enumeration fails; after that it holds the failing status.
    ''' </summary>
    Public ReadOnly Property DErrorCode() As Integer
        Get
            DErrorCode = lErrCode
        End Get
    End Property

    ''' <summary>
    ''' Reports RB, the total size from the last successful read.
    ''' </summary>
    Public Function GetTotalSpace() As String
        If Formatz = True Then
            Return fixnum(RB)
        Else
            Return Str(RB)
        End If
    End Function
    ''' <summary>
    ''' Uses GetDrives only for the loop count, and the path on every pass is built from DServ and
    ''' the first letter of DDrive. If the enumeration returns 0 or -1, the loop never runs and no
    ''' event is raised. The first successful read raises a single DrivePcnt event and stops.
    ''' </summary>
    Public Sub GetDRSpaceEV2()
        Dim devname As String = DServ
        Dim Volname As String = DDrive
        Dim TaskId As Integer = DId
        Dim ldevnames As Integer
        Dim adevname As String

        Dim pcntFree As Decimal
        Dim totalDrives As Integer
        Dim bytesfreetocaller As Decimal
        Dim bytestotal As Decimal
        Dim totalfreebytes As Decimal
        Dim i As Integer
        Dim Vi As Integer
        Dim zvolname As String
        Dim ldr As String
        Dim zbytetotal As Decimal
        Dim zbytesfreecaller As Decimal
        Dim ztotalfree As Decimal
        Dim zpcntused As Decimal
        Dim zpcntfree As Integer
        Dim zptotal As Decimal
        Dim zpused As Decimal

        Try
            bytesfreetocaller = 0
            bytestotal = 0
            totalfreebytes = 0
            ' Also rebuilds rdrives and RdriveCount, and on failure updates lErrCode.
            totalDrives = GetDrives(devname)

            'get the freespace for each drive..There may be at least one and maybe more..
            If Mid(devname, 1, 2) <> "\\" Then
                adevname = "\\" & Trim(devname) & ControlChars.NullChar    'give it  a few slashes infront of it
            Else
                adevname = Trim(devname) & ControlChars.NullChar
            End If
            ' Later getter calls will return scaled text such as " 2.5(MB)".
            SetDataFormat(True)
            For i = 0 To totalDrives - 1
                bytestotal = 0
                bytesfreetocaller = 0
                totalfreebytes = 0
                zvolname = GetVolumeINfo("\\" & Trim(devname) & "\" & Trim(Mid(Volname, 1, 1)) & "$\")
                ' With DServ "srv1" and DDrive "C:" this becomes \\srv1\C$\, the administrative
                ' share for drive C.
                adevname = "\\" & devname & "\" & Mid(Volname, 1, 1) & "$\"
                If GetDiskFreeSpaceEx(adevname, bytesfreetocaller, bytestotal, totalfreebytes) = True Then
                    zbytesfreecaller = CDec(bytesfreetocaller)
                    zbytetotal = CDec(bytestotal)
                    ztotalfree = CDec(totalfreebytes)
                    Rf = zbytesfreecaller
                    RB = zbytetotal
                    Rt = ztotalfree
                    Formatz = True
                    ' ldr is text, and Option Strict Off converts it back to a number for the
                    ' division; with Rt = 50000000000 and RB = 200000000000, zptotal is 25, so 75
                    ' is reported as used.
                    ldr = Rt
                    zptotal = CDec(100 * CType(CDec(ldr / RB), Double))
                    ' CInt rounds halves to the nearest even number, so a free figure of 24.5
                    ' becomes 24, and 76 is reported as used.
                    zpcntfree = CInt(zptotal)
                    If (100 - zpcntfree) >= DPcnt Then
                        RaiseEvent DrivePcnt(DId, CStr(100 - zpcntfree), True, DW)
                    Else
                        RaiseEvent DrivePcnt(DId, CStr(100 - zpcntfree), False, DW)
                    End If
                    ' Leaves after the first successful drive, so one call raises DrivePcnt once
                    ' at most.
                    Exit Sub
                Else
                    ' With the fields zeroed, GetpercentUsed returns 0 and the formatted getters
                    ' return " 00.00" until a later read succeeds.
                    Rf = 0
                    RB = 0
                    Rt = 0
                End If
            Next i
        Catch ex As Exception
            ' Reports the failure with TaskId, the copy of DId taken on entry.
            RaiseEvent DrivePcnt(TaskId, "Error:" & ex.Message, False, DW)
        End Try
    End Sub
    ''' <summary>
    ''' Does the same work as GetDRSpaceEV2 but takes arguments and returns the percentage used
    ''' instead of raising an event. If no drives are enumerated or no read succeeds, the result is
    ''' the default 0, the same value as for a drive with no used space.
    ''' </summary>
    Public Function GetDrSpaceEV(ByRef devname As String, ByRef Volname As String) As Integer
        Dim ldevnames As Integer
        Dim adevname As String
        Dim bytesfreetocaller As Decimal
        Dim pcntFree As Decimal
        Dim totalDrives As Integer
        Dim bytestotal As Decimal
        Dim totalfreebytes As Decimal
        Dim i As Integer
        Dim Vi As Integer
        Dim zvolname As String
        Dim ldr As String
        Dim zbytetotal As Decimal
        Dim zbytesfreecaller As Decimal
        Dim ztotalfree As Decimal
        Dim zpcntused As Decimal
        Dim zpcntfree As Integer
        Dim zptotal As Decimal
        Dim zpused As Decimal

        totalDrives = GetDrives(devname)

        'get the freespace for each drive..There may be at least one and maybe more..
        If Mid(devname, 1, 2) <> "\\" Then
            adevname = "\\" & Trim(devname) & ControlChars.NullChar    'give it  a few slashes infront of it
        Else
            adevname = Trim(devname) & ControlChars.NullChar
        End If
        SetDataFormat(True)
        For i = 0 To totalDrives - 1
            zvolname = GetDriveName(i)
            bytesfreetocaller = 0
            bytestotal = 0
            totalfreebytes = 0
            Err.Clear()
            zvolname = GetVolumeINfo("\\" & Trim(devname) & "\" & Trim(Mid(Volname, 1, 1)) & "$\")
            adevname = "\\" & devname & "\" & Mid(Volname, 1, 1) & "$\"
            If GetDiskFreeSpaceEx(adevname, bytesfreetocaller, bytestotal, totalfreebytes) = True Then
                zbytesfreecaller = CDec(bytesfreetocaller)
                zbytetotal = CDec(bytestotal)
                ztotalfree = CDec(totalfreebytes)
                Rf = zbytesfreecaller
                RB = zbytetotal
                Rt = ztotalfree
                Formatz = True
                ldr = Rt
                zptotal = CDec(100 * CType(CDec(ldr / RB), Double))
                zpcntfree = CInt(zptotal)
                GetDrSpaceEV = 100 - zpcntfree
                Exit Function
            Else
                Rf = 0
                RB = 0
                Rt = 0
            End If
        Next i
    End Function
    ''' <summary>
    ''' Reads the byte counts for devname taken as a complete root path, so a value such as
    ''' "srv1\C$\" becomes "\\srv1\C$\". Returns 0 after filling Rf, RB and Rt, or 1 after zeroing
    ''' them. It leaves Formatz as it was, so the getters keep the last format chosen.
    ''' </summary>
    Public Function GetDrSpace(ByRef devname As String) As Integer
        Dim ldevnames As Integer
        Dim adevname As String
        Dim bytesfreetocaller As Decimal
        Dim pcntFree As Decimal
        Dim totalDrives As Integer
        Dim bytestotal As Decimal
        Dim totalfreebytes As Decimal
        Dim i As Integer
        Dim Vi As Integer
        Dim zvolname As String
        Dim ldr As String
        Dim zbytetotal As Decimal
        Dim zbytesfreecaller As Decimal
        Dim ztotalfree As Decimal
        Dim zpcntused As Decimal
        Dim zpcntfree As Integer
        Dim zptotal As Decimal
        Dim zpused As Decimal
        Dim l As Integer

        If Mid(devname, 1, 2) <> "\\" Then
            adevname = "\\" & Trim(devname) & ControlChars.NullChar    'give it  a few slashes infront of it
        Else
            adevname = Trim(devname) & ControlChars.NullChar
        End If

        bytesfreetocaller = 0
        bytestotal = 0
        totalfreebytes = 0
        Err.Clear()
        If GetDiskFreeSpaceEx(adevname, bytesfreetocaller, bytestotal, totalfreebytes) = True Then
            Debug.WriteLine("FreeAvail=" & bytesfreetocaller.ToString)
            Debug.WriteLine("Bytesfree=" & bytestotal.ToString)
            Debug.WriteLine("TotalFree=" & totalfreebytes.ToString)
            Rf = CDec(bytesfreetocaller)
            RB = CDec(bytestotal)
            Rt = CDec(totalfreebytes)
            Return 0
        Else
            Rf = 0
            RB = 0
            Rt = 0
            Return 1
        End If
    End Function


    ''' <summary>
    ''' Valid only for indexes 0 to RdriveCount - 1 after a successful GetDrives; before that call,
    ''' or after one that found nothing, rdrives is Nothing and the lookup throws.
    ''' </summary>
    Public Function GetDriveName(ByRef index As Short) As String
        GetDriveName = rdrives(index)
    End Function
    ''' <summary>
    ''' Only stores the flag; it does not change Rf, RB or Rt.
    ''' </summary>
    Public Function SetDataFormat(ByRef ZF As Boolean)
        Formatz = ZF
    End Function
    ''' <summary>
    ''' Returns "Drive Not Ready" when the last DLL error is 21 (the Win32 not-ready code), and
    ''' "N/A" when the label buffer trims to empty. Otherwise it returns the text of the
    ''' file-system-name buffer up to its first null character, for example NTFS.
    ''' </summary>
    Public Function GetVolumeINfo(ByVal zpath As String) As String
        Dim rvalue As Integer
        Dim mserial As Integer
        Dim vOffset As Long
        Dim zbuff As String
        Dim zvolume As String
        Dim str255 As String
        Dim result As Integer

        Dim failed As Boolean
        Dim Vserial As Long
        Dim pflags, lmp As Integer
        Dim zfstype As String

        ' The API writes into the memory of these strings, so they must already hold 255
        ' characters, and Len tells it how much room there is.
        str255 = New String(" ", 255)
        zvolume = New String(" ", 255)
        zbuff = zpath & ControlChars.NullChar


        rvalue = 256
        '----------------------------------------------
        'get the name of the volume.  ltrim to remove requestors buffer area
        result = GetVolumeINformation(zbuff, str255, Len(str255), Vserial, lmp, pflags, zvolume, Len(zvolume))
        If Err.LastDllError = 21 Then
            GetVolumeINfo = "Drive Not Ready"
            Exit Function
        End If

        If Len(Trim(str255)) = 0 Then
            GetVolumeINfo = "N/A"
        Else
            vOffset = InStr(zvolume, ControlChars.NullChar)
            If vOffset > 0 Then zvolume = Mid(zvolume, 1, vOffset - 1)

            GetVolumeINfo = Trim(zvolume)
        End If
    End Function
    ''' <summary>
    ''' Returns the share type code as text, or "0" when SharePath is empty. If NetShareGetInfo
    ''' fails, nothing is assigned and the result is Nothing.
    ''' </summary>
    Public Function GetShareType(ByVal Devname As String, ByVal SharePath As String) As String
        Dim response As Integer
        Const SIZE As Integer = 6
        Dim bufptr As Integer
        Dim shinfo1 As SHARE_INFO_1
        Dim verr As Integer
        Dim Total As Integer
        Dim sPath As String
        Dim eni As Integer
        Const MAX_PREFERRED_LENGTH As Integer = 8
        Dim shname As String

        If SharePath = "" Then
            GetShareType = CStr(0) ' nothng passed return nothging
            Exit Function
        End If
        sPath = SharePath
        shname = Devname
        eni = MAX_PREFERRED_LENGTH
        Total = 0
        verr = NetShareGetInfo(shname, sPath, 1, bufptr)
        If verr = 0 Then
            ' PtrToStructure copies the values out into shinfo1, so they stay valid after the
            ' buffer is released below.
            shinfo1 = Marshal.PtrToStructure(New IntPtr(bufptr), GetType(SHARE_INFO_1))
            response = shinfo1.nType
            Debug.WriteLine("Share Type for " & shname & " is " & response.ToString)
            GetShareType = response
        End If
        ' The buffer is released whenever the API handed back an address, on the success path and
        ' on the failure path.
        If bufptr <> 0 Then NetAPIBufferFree(bufptr)
    End Function
    ''' <summary>
    ''' Connects to \\Devicename\root\cimv2 and walks every Win32_LogicalDisk instance. It raises
    ''' DiskData once per disk with Name, DriveType, VolumeName, FileSystem, Size and FreeSpace, and
    ''' returns the number of disks reported. A failed connection returns 0.
    ''' </summary>
    Public Function GetDrivesWMI(ByRef Devicename As String, Optional ByVal taskid As Integer = 0, Optional ByVal username As String = "", Optional ByVal userpass As String = "") As Integer
        Dim ldevice As String
        Dim lfile As String
        Dim lvolume As String
        Dim lfreespace As String
        Dim lfilesystem As String
        Dim ldrivetype As String
        Dim lsize As String
        Dim bb As String
        Dim x As System.Management.ManagementObject
        Dim Y As System.Management.PropertyData
        Dim sync As Boolean
        Dim p As ManagementObject
        Dim n As New ConnectionOptions()
        Dim path As String
        Dim ObjectQuery1 As SelectQuery
        Dim mc As ManagementClass
        Dim os As ManagementScope
        Dim k As ManagementObjectCollection
        Dim mPath As ManagementPath
        Dim mv As ManagementBaseObject
        Dim username1 As String
        Dim userpass1 As String
        Dim objs As ManagementObjectSearcher
        Dim f As Long

        ' UseAuthentication starts False, so unless it is changed the scope connects with empty
        ' credentials.
        If UseAuthentication = True Then
            username1 = "UserName=" & username
            userpass1 = "Password=" & userpass
            n.Username = username1
            n.Password = userpass1
        Else
            username1 = "UserName="""
            userpass1 = "Password="""
            n.Username = ""
            n.Password = ""
        End If

        ldevice = Devicename

        f = 0
        ObjectQuery1 = New SelectQuery("Win32_LogicalDisk")

        os = New ManagementScope("\\" & Devicename & "\root\cimv2", n)
        Try
            os.Options = n
            os.Connect()

        Catch ex As Exception
            RaiseEvent DiskData("Error", ex.Message, "", "", "", False, "", taskid)
            GetDrivesWMI = 0
            Exit Function
        End Try
        mc = New ManagementClass("Win32_LogicalDIsk")
        mc.Scope = os
        k = mc.GetInstances
        For Each p In k
            For Each prop As PropertyData In p.Properties
                ' Property names are upper-cased so the match does not depend on case. A Null
                ' value, such as VolumeName on an empty drive, leaves that variable as Nothing for
                ' the disk.
                Select Case UCase(prop.Name)
                    Case "NAME"
                        lfile = prop.Value

                    Case "DRIVETYPE"
                        ldrivetype = prop.Value
                    Case "VOLUMENAME"
                        lvolume = prop.Value
                    Case "FILESYSTEM"
                        lfilesystem = prop.Value
                    Case "SIZE"
                        lsize = prop.Value
                    Case "FREESPACE"
                        lfreespace = prop.Value

                End Select
            Next
            ' The variables are declared outside the loop, so each DiskData carries the values
            ' read for the current instance.
            RaiseEvent DiskData(Devicename, lfile, ldrivetype, lvolume, lfilesystem, lsize, CStr(lfreespace), taskid)
            f = f + 1
        Next
        GetDrivesWMI = CType(f, Integer)
    End Function
    ''' <summary>
    ''' Its only effect is GetDrives refreshing rdrives and RdriveCount for Stuff.node, and setting
    ''' lErrCode on failure.
    ''' </summary>
    Public Sub GetDriveInfo(ByRef Stuff As DWMod.DWEntries)
        Dim ltotaldrives As Integer
        Dim i As Integer

        ltotaldrives = GetDrives(Stuff.node)

        For i = 0 To ltotaldrives - 1

        Next i
    End Sub


    ''' <summary>
    ''' Returns the first enumerated entry that exactly matches drive (for example "C:"), "0" for an
    ''' empty DeviceName, or "-1" with the status in lErrCode on failure. When nothing matches it
    ''' returns CStr(RdriveCount), which is "0" because the count is reset above and never
    ''' increased.
    ''' </summary>
    Public Function GetDrives2(ByRef DeviceName As String, ByRef drive As String) As String
        Dim response As Integer
        Const SIZE As Integer = 6
        Dim bufptr As Integer
        Dim cbuf() As Byte
        Dim verr As Integer
        Dim Total As Integer
        Dim sPath As String
        Dim eni As Integer
        Const MAX_PREFERRED_LENGTH As Integer = 8

        Dim shname As String
        Dim strbuf As String
        Dim ZZ As Integer
        Dim lentriesread As Integer
        Dim ltotalentry As Integer


        ReDim cbuf(200)
        RdriveCount = 0
        Erase rdrives

        If DeviceName = "" Then
            GetDrives2 = CStr(0) ' nothng passed return nothging
            Exit Function
        End If
        shname = DeviceName
        eni = MAX_PREFERRED_LENGTH
        Total = 0
        verr = NetServerDiskEnum(shname, 0, bufptr, eni, lentriesread, ltotalentry, 0)
        If verr > 0 Then
            GetDrives2 = CStr(-1)
            lErrCode = verr
            Exit Function
        End If
        If verr = 0 Then
            ZZ = bufptr
            ' Each entry is read as a null-terminated string starting at bufptr, and bufptr then
            ' moves forward by SIZE bytes; ZZ keeps the start of the buffer so it can be freed.
            For Total = 0 To ltotalentry - 1
                strbuf = Marshal.PtrToStringAuto(New IntPtr(bufptr))
                eni = 0
                If strbuf = drive Then
                    ' strbuf is already a managed copy, so the native buffer can be released
                    ' before the early return.
                    If ZZ <> 0 Then NetAPIBufferFree(ZZ)
                    GetDrives2 = strbuf
                    Exit Function

                End If
                bufptr = bufptr + SIZE
            Next
        End If
        If ZZ <> 0 Then NetAPIBufferFree(ZZ)
        GetDrives2 = CStr(RdriveCount)
    End Function
    ''' <summary>
    ''' Raises ShowDrives once per enumerated entry. RdriveCount is not reset first, so the count
    ''' grows across calls, and rdrives is left untouched.
    ''' </summary>
    Public Sub GetDrivesOnly(ByRef Devicename As String)
        Dim response As Integer
        Const SIZE As Integer = 6
        Dim bufptr As Integer
        Dim cbuf() As Byte
        Dim verr As Integer
        Dim Total As Integer
        Dim sPath As String
        Dim eni As Integer
        Const MAX_PREFERRED_LENGTH As Integer = 8

        Dim shname As String
        Dim strbuf As String
        Dim ZZ As Integer
        Dim lentriesread As Integer
        Dim ltotalentry As Integer


        ReDim cbuf(200)

        If Devicename = "" Then

            Exit Sub
        End If
        shname = Devicename
        eni = MAX_PREFERRED_LENGTH
        Total = 0
        verr = NetServerDiskEnum(shname, 0, bufptr, eni, lentriesread, ltotalentry, 0)
        If verr > 0 Then
            lErrCode = verr
            Exit Sub
        End If
        If verr = 0 Then
            ZZ = bufptr
            For Total = 0 To ltotalentry - 1
                strbuf = Marshal.PtrToStringAuto(New IntPtr(bufptr))
                eni = 0
                RaiseEvent ShowDrives(strbuf)
                RdriveCount = RdriveCount + 1
                bufptr = bufptr + SIZE

            Next
        End If
        If ZZ <> 0 Then NetAPIBufferFree(ZZ)
    End Sub
    ''' <summary>
    ''' Rebuilds rdrives from scratch and returns the number of entries, 0 for an empty name, or -1
    ''' with the status kept in lErrCode. For example, three entries "A:", "C:" and "D:" leave
    ''' rdrives holding those three strings and return 3.
    ''' </summary>
    Public Function GetDrives(ByRef DeviceName As String) As Integer
        Dim response As Integer
        Const SIZE As Integer = 6
        Dim bufptr As Integer
        Dim cbuf() As Byte
        Dim verr As Integer
        Dim Total As Integer
        Dim sPath As String
        Dim eni As Integer
        Const MAX_PREFERRED_LENGTH As Integer = 8

        Dim shname As String
        Dim strbuf As String
        Dim ZZ As Integer
        Dim lentriesread As Integer
        Dim ltotalentry As Integer


        ReDim cbuf(200)
        RdriveCount = 0
        ' Erase sets rdrives to Nothing, so an early exit leaves GetDriveName with no array to
        ' index.
        Erase rdrives

        If DeviceName = "" Then
            GetDrives = 0
            Exit Function
        End If
        shname = DeviceName
        eni = MAX_PREFERRED_LENGTH
        Total = 0
        verr = NetServerDiskEnum(shname, 0, bufptr, eni, lentriesread, ltotalentry, 0)
        If verr > 0 Then
            GetDrives = -1
            lErrCode = verr
            Exit Function
        End If
        If verr = 0 Then
            ZZ = bufptr
            For Total = 0 To ltotalentry - 1
                strbuf = Marshal.PtrToStringAuto(New IntPtr(bufptr))
                eni = 0
                ' Grows the array by one element per entry while keeping the earlier entries.
                ReDim Preserve rdrives(RdriveCount)
                rdrives(RdriveCount) = strbuf
                RdriveCount = RdriveCount + 1
                bufptr = bufptr + SIZE

            Next
        End If
        If ZZ <> 0 Then NetAPIBufferFree(ZZ)
        GetDrives = CInt(RdriveCount)
    End Function
End Class
