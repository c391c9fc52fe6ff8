' Measures disk space and lists drives on a named remote machine, mostly through Win32 calls. The
' space methods build an administrative share path such as \\SRV1\C$\ and call GetDiskFreeSpaceEx.
' They keep the results in RB, Rt and Rf, which the percent and size getters then read, and
' SetDataFormat decides whether those getters pass numbers through fixnum. GetDrives fills rdrives
' and RdriveCount from NetServerDiskEnum, and GetDriveName reads them, so GetDrives must run
' first. Results also go out as events: DrivePcnt for threshold checks, ShowDrives for listed
' drives and DiskData for WMI disk records.
Option Strict Off
Option Explicit On 

Imports System.Runtime.InteropServices
Imports System.Management

Friend Class DiskInfo
    ''' <summary>
    ''' DServ, DDrive, DId and DPcnt are the inputs GetDRSpaceEV2 reads: the machine name, a drive
    ''' whose first character becomes the share letter, the id echoed in DrivePcnt, and the
    ''' percent-used threshold.
    ''' </summary>
    Public DServ As String
    Public DDrive As String
    Public DId As Integer
    Public DPcnt As Integer
    ''' <summary>
    ''' Handed back unchanged as the last argument of every DrivePcnt event.
    ''' </summary>
    Public DW As DWGMod.DWEntries

    Private Structure SHARE_INFO_0
        Dim netname As Integer
        Dim junk1 As Byte
        Dim junk2 As Byte
    End Structure

    ''' <summary>
    ''' Read through PtrToStructure in GetShareType as three 4-byte integers, so netname and nRemark
    ''' hold pointers as Integer values; only nType is used.
    ''' </summary>
    Private Structure SHARE_INFO_1
        Dim netname As Integer
        Dim nType As Integer
        Dim nRemark As Integer
    End Structure

    Private Structure LogicalDisk
        Public wm_Access As String
        Public wm_Availability As String
        Public wm_BlockSize As String
        Public wm_Caption As String
        Public wm_Compressed As String
        Public wm_ConfigManagerErrorCode As String
        Public wm_ConfigManagerUserConfig As String
        Public wm_CreationClassName As String
        Public wm_Description As String
        Public wm_DeviceID As String
        Public wm_DriveType As String
        Public wm_ErrorCleared As String
        Public wm_ErrorDescription As String
        Public wm_ErrorMethodology As String
        Public wm_FileSystem As String
        Public wm_FreeSpace As String
        Public wm_InstallDate As String
        Public wm_LastErrorCode As String
        Public wm_MaximumComponentLength As String
        Public wm_MediaType As String
        Public wm_Name As String
        Public wm_NumberOfBlocks As String
        Public wm_PNPDeviceID As String
        Public wm_PowerManagementCapabilities As String
        Public wm_PowerManagementSupported As String
        Public wm_ProviderName As String
        Public wm_Purpose As String
        Public wm_QuotasDisabled As String
        Public wm_QuotasIncomplete As String
        Public wm_QuotasRebuilding As String
        Public wm_Size As String
        Public wm_Status As String
        Public wm_StatusInfo As String
        Public wm_SupportsDiskQuotas As String
        Public wm_SupportsFileBasedCompression As String
        Public wm_SystemCreationClassName As String
        Public wm_SystemName As String
        Public wm_VolumeDirty As String
        Public wm_VolumeName As String
        Public wm_VolumeSerialNumber As String
    End Structure

    Public Event ShowDrives(ByVal Drivename As String)
    ''' <summary>
    ''' PcntUsed carries a whole percent such as "75", "0%" after a failed space query, or "Error:"
    ''' plus a message; OverThreashold is True only when the percent is above DPcnt.
    ''' </summary>
    Event DrivePcnt(ByVal ID As Integer, ByVal PcntUsed As String, ByVal OverThreashold As Boolean, ByVal dw As DWGMod.DWEntries)
    ''' <summary>
    ''' Also raised by GetDrivesWMI with Device "Error" and the connection message as DiskName when
    ''' connecting fails.
    ''' </summary>
    Event DiskData(ByVal Device As String, ByVal DiskName As String, ByVal DiskType As String, ByVal DiskVoume As String, ByVal FileSystem As String, ByVal TotalSize As String, ByVal FreeSpace As String, ByVal tasknumber As Integer)
    ''' <summary>
    ''' Returns the last nonzero NetServerDiskEnum result saved by the drive-listing methods; a
    ''' later success does not clear it.
    ''' </summary>
    Public ReadOnly Property DErrorCode() As Integer
        Get
            DErrorCode = lErrCode
        End Get
    End Property

    ''' <summary>
    ''' While False, GetDrivesWMI connects with a blank user name and password.
    ''' </summary>
    Private UseAuthentication As Boolean = False
    Private ErrorCode As Long
    Private ErrorDesc As String
    ''' <summary>
    ''' Filled from GetDiskFreeSpaceEx in its output order: Rf gets bytes available to the caller,
    ''' RB the total size and Rt the total free bytes; all three are zeroed when a query fails.
    ''' </summary>
    Private Rf As Decimal
    Private RB As Decimal
    Private Rt As Decimal
    ''' <summary>
    ''' True makes the size getters return fixnum text, False gives plain Str output; set by
    ''' SetDataFormat and forced True by the space queries.
    ''' </summary>
    Private Formatz As Boolean
    Private lErrCode As Integer
    ''' <summary>
    ''' GetDrives and GetDrives2 reset these, GetDrives refills them with one name such as "C:" per
    ''' disk, and GetDriveName reads them.
    ''' </summary>
    Private RdriveCount As Short
    Private rdrives() As String
    Public Function GetpercentUsed() As Integer
        ' A zero RB, which is what a failed read leaves behind, returns 0 without dividing.
        If RB = 0 Then
            GetpercentUsed = 0
        Else
            ' With RB = 400 and Rt = 100, free is 25, so 75 is returned as the percent used; the
            ' Decimal result is rounded when converted to Integer.
            Dim mpcntused As Decimal = 100.0 * (Rt / RB)
            GetpercentUsed = 100 - mpcntused
        End If

    End Function


    Public Function Getpercentfree() As Integer
        ' Zero free space returns 0 without dividing, which also covers the zeroed state a failed
        ' query leaves; otherwise the result is the free share of RB, e.g. 25 for Rt = 100 and RB
        ' = 400.
        If Rt = 0 Then
            Getpercentfree = 0
        Else
            Dim mpcntused As Long = 100 * (Rt / RB)
            Getpercentfree = mpcntused
        End If

    End Function

    Public Function GetFreeAvail() As String
        If Formatz Then
            System.Diagnostics.Debug.WriteLine("RB=" & RB & "rt=" & Rt)
            ' Returns RB minus Rt, e.g. 500,000,000,000 - 125,000,000,000 gives " 375(GB)" through
            ' fixnum.
            GetFreeAvail = fixnum(RB - Rt)
        Else
            GetFreeAvail = Str(RB - Rt)
        End If
    End Function
    

    ''' <summary>
    ''' Picks a unit by size, using decimal powers for GB and MB but 1024 for Kb, and writes the
    ''' value through Format and Str; zlng is read only.
    ''' </summary>
    Private Function fixnum(ByRef zlng As Decimal) As String
        'reformats large numbers to be more readable
        Dim Label As String
        Dim numout As Decimal
        numout = zlng
        ' Any value that rounds to zero comes back as the fixed text " 00.00" with no unit.
        If CLng(numout) = 0 Then
            Return " 00.00"
        End If
        If CLng(numout) > 1000000000 Then
            Label = "(GB)"
            numout = numout / 1000000000.0
            ' For 2,500,000,000 the value becomes 2.5, Format gives "2.5", and Str adds its
            ' leading sign space, giving " 2.5(GB)".
            fixnum = Str(CDbl(Format(numout, "##.##"))) & Label
        Else
            If CLng(numout) > 1000000 Then
                Label = "(MB)"
                fixnum = Str(CDbl(Format(numout / 1000000, "##.##"))) & Label
            Else

                Label = "(Kb)"
                ' Values of 1,000,000 or less land here, including negatives; 500,000 gives
                ' 488.28125, formatted to " 488.28(Kb)".
                fixnum = Str(CDbl(Format(numout / 1024, "###.##"))) & Label
            End If
        End If
    End Function


    ''' <summary>
    ''' Returns the total free bytes Rt from the last space query.
    ''' </summary>
    Public Function GetBytesFree() As String

        'asks fixnum to put this in format
        If Formatz Then
            Return fixnum(Rt)
        Else
            Return Str(Rt)
        End If

    End Function

    ''' <summary>
    ''' Returns the total size RB from the last space query.
    ''' </summary>
    Public Function GetTotalSpace() As String

        ' asks fixnum to put this in format
        If Formatz Then
            Return fixnum(RB)
        Else
            Return Str(RB)
        End If

    End Function


    ''' <summary>
    ''' Checks one drive described by DServ, DDrive and DId and reports through DrivePcnt; every
    ''' path, error or not, ends in exactly one DrivePcnt event.
    ''' </summary>
    Public Sub GetDRSpaceEV2()
        Dim cDrive As String 'drive letter to check
        Dim CDevice As String 'device to check
        Dim DevPath As String 'path of the drive on the device
        Dim cID As Integer 'id of the entry being checked
        Dim cntDrives As Integer
        Dim ESysname As String
        Dim ecode As Integer
        'drive letter to check
        cDrive = DDrive
        CDevice = DServ
        cID = DId
        Dim Rft As Decimal 'Total bytes
        Dim rbt As Decimal 'total free bytes
        Dim rtf As Decimal 'bytes available to caller
        Try
            Try
                Rft = 0 'total bytes
                rbt = 0 'total free bytes
                rtf = 0 'bytes available to caller
                ' Run only to detect an unreachable device: -1 means NetServerDiskEnum failed and
                ' its code, kept in lErrCode, is turned into text for the event.
                cntDrives = GetDrives(CDevice) 'get number of drives on device
                If cntDrives = -1 Then
                    RaiseEvent DrivePcnt(cID, "Error:" & DWGMod.ErrText(lErrCode), False, DW)
                    Exit Sub
                End If
            Catch ex As Exception
                RaiseEvent DrivePcnt(cID, "Error:" & ex.Message, False, DW)
                Exit Sub
            End Try
            If Mid(CDevice, 1, 2) <> "\\" Then DevPath = "\\" & Trim(CDevice) & vbNullChar Else DevPath = Trim(CDevice) & vbNullChar 'making sure right form is there
            SetDataFormat(True)  'format large numbers to customer
            rbt = 0
            rtf = 0
            Rft = 0
            Dim VolName As String = GetVolumeINfo("\\" & Trim(CDevice) & "\" & Trim(Mid(cDrive, 1, 1)) & "$\") 'get name of stuff
            ' Strips a leading "\\" from the device and adds the drive letter share, so DServ
            ' "\\SRV1" with DDrive "C:" gives "\\SRV1\C$\".
            DevPath = "\\" & IIf(Mid(CDevice, 1, 2) = "\\", Mid(CDevice, 3), CDevice) & "\" & Mid(cDrive, 1, 1) & "$\"
            ' The first output receives bytes available to the caller, the second the total size
            ' and the third the total free bytes.
            If GetDiskFreeSpaceEx(DevPath, rtf, rbt, Rft) = True Then
                'all goes well get data and set data
                Rf = rtf
                RB = rbt
                Rt = Rft
                Formatz = True
                Dim tmpl As String = Rt
                Dim rt1 As Decimal
                ' Free share of the total, then turned into percent used: Rt = 125 GB and RB = 500
                ' GB give 0.25, 25, then rtsq = 75.
                rt1 = tmpl / RB
                Dim rt2 As Decimal
                rt2 = 100.0 * rt1
                Dim rt3 As Integer
                rt3 = rt2
                Dim rtsq As Integer
                rtsq = 100 - rt3
                ' Strictly greater, so a drive exactly at DPcnt is not flagged; with DPcnt = 70,
                ' 75 raises True.
                If rtsq > DPcnt Then
                    RaiseEvent DrivePcnt(DId, rtsq, True, DW)
                Else
                    RaiseEvent DrivePcnt(DId, rtsq, False, DW)
                End If
                Exit Sub
            Else
                'API didn;t like our input in some way - shouldn't happen
                Rf = 0
                RB = 0
                Rt = 0
                RaiseEvent DrivePcnt(DId, "0%", False, DW)
                ' A warning is written to the log only when Err.Number is positive.
                If Err.Number > 0 Then DWGMod.Zaddtolog("Warning during drive check: Error " & DWGMod.ErrText(Err.Number))
            End If
        Catch ex As Exception
            ' Any other exception is still reported as an event rather than thrown to the caller.
            RaiseEvent DrivePcnt(cID, "Error:" & ex.Message, False, DW)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the percent used from the first successful space query on the share of Volname's
    ''' first letter; returns 0 when no query succeeds, including when GetDrives finds no drives or
    ''' returns -1, since the loop then never runs.
    ''' </summary>
    Public Function GetDrSpaceEV(ByRef devname As String, ByRef Volname As String) As Integer
        'gets drive space on VOl given perfered method
        'returns percent that volume that is in use
        Dim drt As Decimal 'Total bytes
        Dim drb As Decimal 'total free bytes
        Dim drf As Decimal 'bytes available to caller
        Dim i As Integer
        Dim x As String 'device name
        Dim devname1 As String, devname2 As String
        Dim sysname As String
        Dim rpcntused As Integer
        Dim rpcntfree As Integer
        Dim rstr As String
        Dim rt1 As Decimal
        Dim rt2 As Decimal
        Dim cntDrives As Integer
        drb = 0
        cntDrives = GetDrives(devname)
        If Mid(devname, 1, 2) <> "\\" Then devname2 = "\\" & Trim(devname) & vbNullChar Else devname2 = Trim(devname) & vbNullChar 'making sure right form is there
        SetDataFormat(True) 'setting data to nice format
        ' GetDriveName reads rdrives, which the GetDrives call above has just filled.
        For i = 0 To cntDrives - 1
            x = GetDriveName(i)
            drt = 0
            drb = 0
            drf = 0
            Err.Clear()
            Dim VolInfo As String = GetVolumeINfo("\\" & Trim(devname) & "\" & Trim(Mid(Volname, 1, 1)) & "$\") 'get name of stuff
            devname2 = "\\" & devname & "\" & Mid(Volname, 1, 1) & "$\"
            ' On success the fields are updated and the loop stops; on failure they are zeroed and
            ' the next pass tries again.
            If GetDiskFreeSpaceEx(devname2, drf, drb, drt) = True Then
                'all goes well get data and set data
                Me.Rf = drf
                Me.RB = drb
                Me.Rt = drt

                Formatz = True
                rstr = Rt
                rt1 = rstr / Me.RB
                rt2 = 100.0 * rt1
                rpcntfree = rt2

                rpcntused = 100 - rpcntfree

                Exit For
            Else
                'API didn;t like our input in some way - shouldn't happen
                Rf = 0
                RB = 0
                Rt = 0
            End If
        Next i

        GetDrSpaceEV = rpcntused

    End Function

    ''' <summary>
    ''' Fills RB, Rt and Rf for a full path given as devname, with "\\" prepended when missing;
    ''' returns 0 on success and 1 when the call fails, with the fields zeroed.
    ''' </summary>
    Public Function GetDrSpace(ByRef devname As String) As Integer
        'gets drive space on VOl given perfered method
        Dim drt As Decimal 'Total bytes
        Dim drb As Decimal 'total free bytes
        Dim drf As Decimal 'bytes available to caller
        Dim rpcntfree As Integer
        Dim x As String 'device name
        Dim devname2 As String
        ' The appended null ends the string there when it is handed to the API, e.g. "SRV1\C$\"
        ' becomes "\\SRV1\C$\".
        If Mid(devname, 1, 2) <> "\\" Then devname2 = "\\" & Trim(devname) & vbNullChar Else devname2 = Trim(devname) & vbNullChar 'making sure right form is there
        drt = 0
        drb = 0
        drf = 0

        Err.Clear()

        If GetDiskFreeSpaceEx(devname2, drf, drb, drt) = True Then
            'all goes well get data and set data
            Debug.WriteLine("FreeAvail=" & drf.ToString)
            Debug.WriteLine("Bytesfree=" & drb.ToString)
            Debug.WriteLine("TotalFree=" & drt.ToString)
            Me.Rf = drf
            Me.RB = drb
            Me.Rt = drt
            Return 0
        Else
            'API didn;t like our input in some way - shouldn't happen
            Rf = 0
            RB = 0
            Rt = 0
            Return 1
        End If


    End Function

    ''' <summary>
    ''' Valid only for indexes 0 to RdriveCount - 1 after GetDrives has filled rdrives; GetDrives2
    ''' erases the array.
    ''' </summary>
    Public Function GetDriveName(ByRef index As Short) As String
        'called to get the Drive letters found 
        GetDriveName = rdrives(index)
    End Function
    ''' <summary>
    ''' Only switches Formatz; it returns no value.
    ''' </summary>
    Public Function SetDataFormat(ByRef ZF As Boolean)

        Formatz = ZF

    End Function

 
    ''' <summary>
    ''' Returns "Drive Not Ready" for Win32 error 21, "N/A" when the volume-name buffer is still all
    ''' spaces, otherwise the second buffer cut at its first null and trimmed.
    ''' </summary>
    Public Function GetVolumeINfo(ByVal zpath As String) As String
        'drive information lookup not sure if I want to use it at present

        Dim hasidnfo As String = New String(" "c, 255)
        Dim user As String = New String(" "c, 255)
        Dim reslt As Integer
        Dim hname As String
        Dim sserialnum As Integer
        Dim sMaxLen As Integer

        Dim I As Long
        Dim iserial As Long

        hname = zpath & vbNullChar
        ' Both text buffers are 255 spaces, and their lengths are passed as their sizes.
        reslt = GetVolumeINformation(hname, hasidnfo, Len(hasidnfo), iserial, sMaxLen, sserialnum, user, Len(user))

        If Err.LastDllError = 21 Then Return "Drive Not Ready"

        If Len(Trim(hasidnfo)) = 0 Then Return "N/A"
        'strip off null from fixed string
        I = InStr(user, vbNullChar)
        If I > 0 Then
            user = Mid(user, 1, I - 1)
        End If
        Return (Trim(user))

    End Function
    ''' <summary>
    ''' Reads the share at level 1 and returns its type, also written to the debug output. An empty
    ''' SharePath returns "0" at once.
    ''' </summary>
    Public Function GetShareType(ByVal Devname As String, ByVal SharePath As String) As String

        Dim bufptr As Integer
        Dim Retcde As Integer
        Dim nentries As Integer
        Dim TotalEntries As Integer
        Dim resume_handle As Integer
        Dim Sname As String
        Dim DName As String
        Dim Msize As Integer
        Dim index As Integer
        Dim lstruct As SHARE_INFO_1
        Dim DevPtr As String
        Dim Shareptr As String
        If SharePath = "" Then
            GetShareType = 0
            Exit Function
        End If
        'Get information for share on individual server 
        Shareptr = SharePath
        DevPtr = Devname
        ' Level 1 returns a SHARE_INFO_1 block allocated by the API; bufptr receives its address.
        Retcde = NetShareGetInfo(DevPtr, Shareptr, 1, bufptr)
        'Now do some reverse translation
        If Retcde = 0 Then
            Dim ptr1 As New System.IntPtr(bufptr)

            lstruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr1, GetType(SHARE_INFO_1)), SHARE_INFO_1)
            Dim sharetype As Integer = lstruct.nType
            Debug.WriteLine("Share Type for " & DevPtr & " is " & sharetype.ToString)
            ' On a nonzero Retcde nothing is assigned, so the function returns Nothing.
            GetShareType = sharetype
        End If
        ' The API buffer is released whenever one was returned, whether or not it was read.
        If bufptr <> 0 Then
            Call NetAPIBufferFree(bufptr)
        End If
    End Function
    ''' <summary>
    ''' Reads every Win32_LogicalDisk instance on the machine through WMI, raises one DiskData per
    ''' disk and returns how many were sent; a failed connection sends one error event and returns
    ''' 0.
    ''' </summary>
    Public Function GetDrivesWMI(ByRef Devicename As String, Optional ByVal taskid As Integer = 0, Optional ByVal username As String = "", Optional ByVal userpass As String = "") As Integer
        'Somewhat limited
        Dim ConnectingOptions As New System.Management.ConnectionOptions()
        Dim worstring As String
        Dim name1 As String = "UserName="
        Dim pword1 As String = "Password="
        If UseAuthentication = True Then
            name1 = "UserName=" & username
            pword1 = "Password=" & userpass
            ConnectingOptions.Username = name1
            ConnectingOptions.Password = pword1
        Else
            name1 = "UserName="""
            pword1 = "Password="""
            ConnectingOptions.Username = ""
            ConnectingOptions.Password = ""
        End If

        Dim sysname As String
        Dim OEM As String
        Dim Drivetype As String
        Dim FreeSpace As String
        Dim driveName As String
        Dim FileSystem As String
        Dim DriveSize As String
        Dim VolumeName As String
        Dim count As Long = 0
        Dim query As New SelectQuery("Win32_LogicalDisk")

        ' Connects to the root\cimv2 namespace on the remote machine.
        Dim oscope As New ManagementScope("\\" & Devicename & "\root\cimv2", ConnectingOptions)

        Try
            oscope.Options = ConnectingOptions
            oscope.Connect()
        Catch ex As Exception
            ' TotalSize receives False, which becomes the text "False" under Option Strict Off.
            RaiseEvent DiskData("Error", ex.Message, "", "", "", False, "", taskid) 'Signal conection failure
            Return 0
        End Try
        Dim searchProcedure As New ManagementClass("Win32_LogicalDIsk")
        searchProcedure.Scope = oscope
        Dim ManagementObjectCollection As ManagementObjectCollection = searchProcedure.GetInstances()

        'In order to be generic, I am going through Each object 
        'and through each property within the object
        For Each mObject As ManagementObject In ManagementObjectCollection

            For Each p As PropertyData In mObject.Properties
                ' Property names are upper-cased, so matching does not depend on their case.
                Select Case UCase(p.Name)
                    Case "NAME" : driveName = p.Value
                    Case "DRIVETYPE" : Drivetype = p.Value
                    Case "VOLUMENAME" : VolumeName = p.Value
                    Case "FILESYSTEM" : FileSystem = p.Value
                    Case "SIZE" : DriveSize = p.Value
                    Case "FREESPACE" : FreeSpace = p.Value
                End Select
            Next
            RaiseEvent DiskData(Devicename, driveName, Drivetype, VolumeName, FileSystem, DriveSize, FreeSpace, taskid)
            count = count + 1
            mObject.Dispose()
        Next
        ManagementObjectCollection.Dispose()
        searchProcedure.Dispose()
        Return count
    End Function
    ''' <summary>
    ''' Refreshes rdrives and RdriveCount for Stuff.node through GetDrives.
    ''' </summary>
    Public Sub GetDriveInfo(ByRef Stuff As DWGMod.DWEntries)
        Dim cntDrives As Integer
        Dim count1 As Integer
        cntDrives = GetDrives(Stuff.node)
        For count1 = 0 To cntDrives - 1

        Next

    End Sub

    Private Declare Function GetVolumeINformation Lib "kernel32" Alias "GetVolumeInformationA" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Long, ByVal lpMaximumComponentLength As Integer, ByVal lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer

    ''' <summary>
    ''' The A alias takes ANSI strings; the three ByRef values come back in the order
    ''' available-to-caller, total size, total free.
    ''' </summary>
    Private Declare Function GetDiskFreeSpaceEx Lib "Kernel32" Alias "GetDiskFreeSpaceExA" (ByVal Dirname As String, ByRef bytesavail As Long, ByRef totalbyts As Long, ByRef totalfreebytes As Long) As Boolean
    ''' <summary>
    ''' Auto marshals strings as Unicode on Windows NT-based systems, matching the wide-character
    ''' strings the NetAPI32 calls use.
    ''' </summary>
    Private Declare Auto Function NetShareGetInfo Lib "NetAPI32.dll" (ByVal lpzname As String, ByVal netname As String, ByVal dlevel As Integer, ByRef bufptr As Integer) As Integer
    Private Declare Auto Function NetServerDiskEnum Lib "NetAPI32.dll" (ByVal lpzname As String, ByVal level As Integer, ByRef lpBuffer As Integer, ByRef prefmaxlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByVal resume_handle As Integer) As Integer
    Private Declare Sub NetAPIBufferFree Lib "NetAPI32.dll" Alias "NetApiBufferFree" (ByVal Ptr As Integer)


    ''' <summary>
    ''' Looks for drive among the disks NetServerDiskEnum reports: returns the matching name such as
    ''' "C:", "-1" on an API error with lErrCode set, or "0" otherwise, since RdriveCount stays 0
    ''' here.
    ''' </summary>
    Public Function GetDrives2(ByRef DeviceName As String, ByRef drive As String) As String
        ' Seems to work best with setting of volume servername as required by API

        GetDrives2 = ""
        Dim devlist(200) As Byte

        Dim entriesread As Integer
        Dim lpBuffer As Integer
        Dim totalentries As Integer
        Dim resume_handle As Integer
        Dim Offwd As Long
        Dim szname As String
        Dim bufptr As Integer

        Dim Retcde As Integer
        Dim att As Integer
        Dim i As Integer
        Dim j As Integer
        Dim ndrives As Integer
        Dim lLen As Integer
        Dim totalsize As Integer
        Dim lclRetcde As Integer
        ' Each level-0 entry is a drive name of three two-byte characters, such as "C:" and a
        ' null, so the next entry starts 6 bytes on.
        Offwd = 6
        RdriveCount = 0
        Erase rdrives
        ' Return (0) in this String function yields "0".
        If DeviceName = "" Then : Return (0) : Exit Function
            'Getting names of drives without volume name
        End If
        szname = DeviceName
        totalsize = 8
        Retcde = NetServerDiskEnum(szname, 0, lpBuffer, totalsize, entriesread, totalentries, 0)
        If Retcde > 0 Then
            lErrCode = Retcde
            Return (-1)
        ElseIf Retcde = 0 Then
            lclRetcde = lpBuffer
            For ndrives = 0 To totalentries - 1
                Dim ptr1 As New System.IntPtr(lpBuffer)
                szname = System.Runtime.InteropServices.Marshal.PtrToStringAuto(ptr1)

                ' Exact, case-sensitive comparison, so drive must be given in the same form, such
                ' as "C:".
                If szname = drive Then
                    If lclRetcde <> 0 Then
                        ' The saved start address is freed, because lpBuffer has been advanced
                        ' past it.
                        Call NetAPIBufferFree(lclRetcde)
                    End If
                    Return szname
                End If

                lpBuffer = lpBuffer + Offwd
            Next
        End If

        If lclRetcde <> 0 Then
            Call NetAPIBufferFree(lclRetcde)
        End If
       
        Return CStr(RdriveCount)
    End Function

    ''' <summary>
    ''' Raises ShowDrives once per disk name reported for Devicename; an API error only sets
    ''' lErrCode, and RdriveCount keeps counting on from its current value because this method does
    ''' not reset it.
    ''' </summary>
    Public Sub GetDrivesOnly(ByRef Devicename As String)

        Dim devlist(200) As Byte

        Dim entriesread As Integer
        Dim lpBuffer As Integer
        Dim totalentries As Integer
        Dim resume_handle As Integer
        Dim Offwd As Long
        Dim szname As String
        Dim bufptr As Integer

        Dim Retcde As Integer
        Dim att As Integer
        Dim i As Integer
        Dim j As Integer
        Dim ndrives As Integer
        Dim lLen As Integer
        Dim totalsize As Integer
        Dim lclRetcde As Integer
        Offwd = 6

        If Devicename = "" Then : Exit Sub
            'Getting names of drives without volume name
        End If
        szname = Devicename
        totalsize = 8
        Retcde = NetServerDiskEnum(szname, 0, lpBuffer, totalsize, entriesread, totalentries, 0)
        If Retcde > 0 Then
            lErrCode = Retcde
        ElseIf Retcde = 0 Then
            lclRetcde = lpBuffer
            For ndrives = 0 To totalentries - 1
                Dim ptr1 As New System.IntPtr(lpBuffer)
                szname = System.Runtime.InteropServices.Marshal.PtrToStringAuto(ptr1)

                RaiseEvent ShowDrives(szname)
                RdriveCount = RdriveCount + 1
                lpBuffer = lpBuffer + Offwd
            Next
        End If

        If lclRetcde <> 0 Then
            Call NetAPIBufferFree(lclRetcde)
        End If

    End Sub

    ''' <summary>
    ''' Resets rdrives and RdriveCount, then fills them with every reported disk name and returns
    ''' the count: 0 for an empty name and -1 on an API error, with the code kept in lErrCode.
    ''' </summary>
    Public Function GetDrives(ByRef DeviceName As String) As Integer
        ' Seems to work best with setting of volume servername as required by API

        GetDrives = 0
        Dim devlist(200) As Byte

        Dim entriesread As Integer
        Dim lpBuffer As Integer
        Dim totalentries As Integer
        Dim resume_handle As Integer
        Dim Offwd As Long
        Dim szname As String
        Dim bufptr As Integer

        Dim Retcde As Integer
        Dim att As Integer
        Dim i As Integer
        Dim j As Integer
        Dim ndrives As Integer
        Dim lLen As Integer
        Dim totalsize As Integer
        Dim lclRetcde As Integer
        Offwd = 6
        RdriveCount = 0
        Erase rdrives
        If DeviceName = "" Then : Return (0) : Exit Function
            'Getting names of drives without volume name
        End If
        szname = DeviceName
        totalsize = 8
        Retcde = NetServerDiskEnum(szname, 0, lpBuffer, totalsize, entriesread, totalentries, 0)
        If Retcde > 0 Then
            lErrCode = Retcde
            Return (-1)
        ElseIf Retcde = 0 Then
            lclRetcde = lpBuffer
            For ndrives = 0 To totalentries - 1
                Dim ptr1 As New System.IntPtr(lpBuffer)
                szname = System.Runtime.InteropServices.Marshal.PtrToStringAuto(ptr1)

                ' The array grows by one element per entry; a machine with C: and D: ends with
                ' {"C:", "D:"} and returns 2.
                ReDim Preserve rdrives(RdriveCount)
                rdrives(RdriveCount) = szname
                RdriveCount = RdriveCount + 1
                lpBuffer = lpBuffer + Offwd
            Next
        End If

        ' Freed through the saved start address, since lpBuffer has moved 6 bytes per entry.
        If lclRetcde <> 0 Then
            Call NetAPIBufferFree(lclRetcde)
        End If

        Return (RdriveCount)
    End Function
End Class
