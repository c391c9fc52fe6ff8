' Reads drive lists, volume labels, file systems and space figures for the local machine or remote
' hosts and reports each drive through the DiskData event. The Win32 path calls GetDrives first to
' fill rdrives with the host's drive letters. GetDrSpaceEV then queries each letter's
' administrative share for its volume and space figures and stores them in Rf, RB and Rt. The
' formatting and percentage functions read those three fields, so they reflect only the most
' recent successful or zeroed read. GetDrivesWMI is a separate path that reads the
' Win32_LogicalDisk instances and formats its own figures without touching those fields.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Management
Class DiskInfo
    ''' <summary>
    ''' Raised once per drive, or once with an "ERROR" text in the second argument when a host
    ''' cannot be read. The last argument echoes the caller's task number so a listener can match
    ''' results to the request that produced them.
    ''' </summary>
    Event DiskData(ByVal Device As String, ByVal DiskName As String, ByVal dLAbel As String, ByVal DiskType As String, ByVal Filesystem As String, ByVal TotalSize As String, ByVal freespace As String, ByVal PcntFree As String, ByVal PcntUsed As String, ByVal tasknumber As Integer)
    Private ErrorCode As Long
    Private ErrorDesc As String
    ''' <summary>
    ''' Rf, RB and Rt hold the free-to-caller, total and total-free byte counts from the last
    ''' GetDiskFreeSpaceEx call. They are set to 0 when that call fails.
    ''' </summary>
    Private Rf As Decimal
    Private RB As Decimal
    Private Rt As Decimal
    ''' <summary>
    ''' Set through SetDataFormat. When True, the space getters return fixnum's scaled text; when
    ''' False they return Str of the raw byte count.
    ''' </summary>
    Private Formatz As Boolean
    ''' <summary>
    ''' Set to the NetServerDiskEnum status when GetDrives fails, and exposed through DErrorCode.
    ''' </summary>
    Private lErrCode As Integer
    Private Structure SHARE_INFO_0
        Dim netname As Integer
        Dim junk1 As Byte
        Dim junk2 As Byte
    End Structure
    ''' <summary>
    ''' Mirrors the level-1 share info record read by GetShareType, with the name and remark
    ''' pointers held as Integer.
    ''' </summary>
    Private Structure SHARE_INFO_1
        Dim netname As Integer
        Dim nType As Integer
        Dim nRemark As Integer
    End Structure

    ''' <summary>
    ''' Returns a fixed string only when index is 1223; any other index leaves the result as
    ''' Nothing.
    ''' </summary>
    Public Function GetShareZf(ByRef index As Short) As String
        If index = 1223 Then GetShareZf = "DB7205"
    End Function
    Public Sub New()
    End Sub
#Region "Win32 API Share interfaces"
    ''' <summary>
    ''' rdrives holds one drive name per entry from the last GetDrives call, with RdriveCount
    ''' entries filled.
    ''' </summary>
    Private RdriveCount As Short
    Private rdrives() As String
    Private Declare Function GetVolumeINformation Lib "kernel32" Alias "GetVolumeInformationA" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Long, ByVal lpMaximumComponentLength As Integer, ByVal lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer
    ''' <summary>
    ''' Outputs are the bytes available to the caller, the total bytes and the total free bytes, in
    ''' that order, which map to Rf, RB and Rt.
    ''' </summary>
    Private Declare Function GetDiskFreeSpaceEx Lib "Kernel32" Alias "GetDiskFreeSpaceExA" (ByVal Dirname As String, ByRef bytesavail As Long, ByRef totalbyts As Long, ByRef totalfreebytes As Long) As Boolean

    Private Declare Auto Function NetShareGetInfo Lib "NetAPI32.dll" (ByVal lpzname As String, ByVal netname As String, ByVal dlevel As Integer, ByRef bufptr As Integer) _
     As Integer

    ''' <summary>
    ''' Level 0 returns a packed array of three-character drive strings, which GetDrives walks by a
    ''' fixed stride.
    ''' </summary>
    Private Declare Auto Function NetServerDiskEnum Lib "NetAPI32.dll" (ByVal lpzname As String, ByVal level As Integer, ByRef lpBuffer As Integer, ByRef prefmaxlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByVal resume_handle As Integer) As Integer
    Private Declare Sub NetAPIBufferFree Lib "NetAPI32.dll" Alias "NetApiBufferFree" (ByVal Ptr As Integer)
#End Region
    ''' <summary>
    ''' Used percentage is 100 - 100*Rt/RB, so Rt 20 and RB 80 give 75. Returns 0 when RB is 0,
    ''' the zeroed state after a failed read.
    ''' </summary>
    Public Function GetpercentUsed() As Integer
        If RB = 0 Then
            Return 0
        End If
        Return Convert.ToInt32(100 - CDec(100.0 * (Rt / RB)))
    End Function

    ''' <summary>
    ''' Returns 100*Rt/RB rounded to an integer, so Rt 20 and RB 80 give 25, and it returns 0 when
    ''' Rt is 0.
    ''' </summary>
    Public Function Getpercentfree() As Integer
        If Rt = 0 Then
            Return 0
        End If
        Return CInt(Convert.ToInt64(100 * (Rt / RB)))
    End Function

    ''' <summary>
    ''' One String slot per Win32_LogicalDisk property name, each prefixed with wm_.
    ''' </summary>
    Private Structure LogicalDisk
        Dim wm_Access, wm_Availability, wm_BlockSize As String
        Dim wm_Caption, wm_Compressed, wm_ConfigManagerErrorCode As String
        Dim wm_ConfigManagerUserConfig, wm_CreationClassName, wm_Description As String
        Dim wm_DeviceID, wm_DriveType, wm_ErrorCleared As String
        Dim wm_ErrorDescription, wm_ErrorMethodology, wm_FileSystem As String
        Dim wm_FreeSpace, wm_InstallDate, wm_LastErrorCode, wm_MaximumComponentLength As String
        Dim wm_MediaType, wm_Name, wm_NumberOfBlocks As String
        Dim wm_PNPDeviceID As String
        Dim wm_PowerManagementCapabilities, wm_PowerManagementSupported, wm_ProviderName As String
        Dim wm_Purpose, wm_QuotasDisabled, wm_QuotasIncomplete, wm_QuotasRebuilding As String
        Dim wm_Size, wm_Status, wm_StatusInfo As String
        Dim wm_SupportsDiskQuotas, wm_SupportsFileBasedCompression, wm_SystemCreationClassName As String
        Dim wm_SystemName, wm_VolumeDirty, wm_VolumeName, wm_VolumeSerialNumber As String

    End Structure


    ''' <summary>
    ''' Computes RB - Rt, total bytes minus total free bytes; with RB 80 GB and Rt 20 GB it yields
    ''' 60 GB of text.
    ''' </summary>
    Public Function GetFreeAvail() As String
        If Formatz Then
            Debug.WriteLine("RB=" & RB & "rt=" & Rt)
            Return fixnum(RB - Rt)
        Else
            Return Str(RB - Rt)
        End If
    End Function
    ''' <summary>
    ''' Scales a byte count to GB or MB by powers of 1000, or to Kb by 1024. For example,
    ''' 2,500,000,000 becomes 2.5, and Str adds its sign space, giving " 2.5GB".
    ''' </summary>
    Private Function fixnum(ByRef zlng As Decimal) As String
        Dim zfix As String
        Dim rlng As Decimal = zlng
        Dim tlng As Int64
        tlng = Convert.ToInt64(rlng)
        ' The rounded value is only used to pick the unit; a count that rounds to zero returns
        ' this fixed text.
        If tlng = 0 Then
            fixnum = " 00.00"
            Exit Function
        End If
        If tlng > 1000000000 Then
            zfix = "GB"
            rlng = CDec(rlng / 1000000000.0)
            fixnum = Str(CDbl(Format(rlng, "##.##"))) + zfix
            Exit Function
        End If
        If tlng > 1000000 Then
            zfix = "MB"
            fixnum = Str(CDbl(Format(rlng / 1000000, "##.##"))) + zfix
            Exit Function
        End If
        zfix = "Kb"
        ' Values of 1,000,000 and below fall through to here, so 512,000 bytes is divided by 1024
        ' to give 500 Kb.
        fixnum = Str(CDbl(Format(rlng / 1024, "###.##"))) + zfix
    End Function

    ''' <summary>
    ''' Returns Rt, the total free bytes of the last read, scaled or raw per Formatz.
    ''' </summary>
    Public Function GetBytesFree() As String
        If Formatz Then
            GetBytesFree = fixnum(Rt)
        Else
            GetBytesFree = Str(Rt)
        End If
    End Function
    ''' <summary>
    ''' Reflects only failures recorded by GetDrives; the other calls do not update it.
    ''' </summary>
    Public ReadOnly Property DErrorCode() As Integer
        Get
            DErrorCode = lErrCode
        End Get

    End Property

    ''' <summary>
    ''' Returns RB, the total size from the last read, scaled or raw per Formatz.
    ''' </summary>
    Public Function GetTotalSpace() As String
        If Formatz Then
            GetTotalSpace = fixnum(RB)
        Else
            GetTotalSpace = Str(RB)
        End If
    End Function

    ''' <summary>
    ''' Reports Rt with the same formatting as GetBytesFree, so both return the same text.
    ''' </summary>
    Public Function GetTotalSpaceO() As String
        If Formatz Then
            GetTotalSpaceO = fixnum(Rt)
        Else
            GetTotalSpaceO = Str(Rt)
        End If
    End Function

    ''' <summary>
    ''' Enumerates the host's drives and raises one DiskData event per drive, forcing scaled output
    ''' through SetDataFormat(True). The overall result is 1 when the loop completes and 0 when
    ''' enumeration fails or an exception is caught.
    ''' </summary>
    Public Function GetDrSpaceEV(ByRef devname As String, ByVal mytasknumber As Integer) As Integer
        'returns 0 if error occured, otherwise 1.
        Dim teststr As String

        Dim zlng As Long
        Dim volname As String
        Dim ZstrName As String

        Dim RFreeAvail As Decimal
        Dim RbytesFree As Decimal
        Dim RtotalFree As Decimal

        RFreeAvail = 0
        RbytesFree = 0
        RtotalFree = 0
        Dim drives As Integer
        drives = GetDrives(devname)

        Dim x As Integer
        Dim tempstr As String
        ' GetDrives returns -1 only when NetServerDiskEnum reports an error. An empty name or a
        ' caught exception returns 0 instead, which makes the loop below run zero times and still
        ' return 1.
        If drives = -1 Then
            RaiseEvent DiskData(devname, "ERROR Unable to connect to " & devname, "-", "-", "-", "-", "-", "-", "-", mytasknumber)
            Return (0)
        End If
        Dim zStrPath As String
        ' Normalises the host to a UNC prefix with a trailing null, so "PC1" and "\\PC1" both
        ' become "\\PC1" plus the null.
        If Mid(devname, 1, 2) <> "\\" Then
            zStrPath = "\\" & Trim(devname) + ControlChars.NullChar
        Else
            zStrPath = Trim(devname) + ControlChars.NullChar
        End If

        ' Lets the UI process pending messages before the blocking network calls.
        Application.DoEvents()
        SetDataFormat(True)
        Try
            For x = 0 To drives - 1
                Dim driveindex As Short
                driveindex = CShort(x)
                tempstr = GetDriveName(driveindex)
                x = driveindex
                teststr = tempstr
                RFreeAvail = 0
                RbytesFree = 0
                RtotalFree = 0

                Dim DiskPath(4) As String
                DiskPath(0) = "\\"
                ' Strips the leading backslashes and the trailing null. For "\\PC1" plus the null,
                ' which has length 6, reading 3 characters from position 3 gives "PC1", and the
                ' path built below is "\\PC1\C$\".
                DiskPath(1) = Mid(zStrPath, 3, Len(zStrPath) - 3)
                DiskPath(2) = "\"
                driveindex = CShort(x)
                DiskPath(3) = Trim(Mid(GetDriveName(driveindex), 1, 1))
                x = driveindex
                DiskPath(4) = "$\"
                ZstrName = DiskPath(0) & DiskPath(1) & DiskPath(2) & DiskPath(3) & DiskPath(4)
                volname = New String(" "c, 255)
                Dim VolInfo As String = String.Empty
                Dim volname2 As String = String.Empty
                Dim max_vol_Path As Integer = 0
                Dim flags As Integer = 0
                Dim fsysname As String
                fsysname = New String(" "c, 255)
                Dim retval As Integer
                ' The label and file-system buffers are 255 spaces; the API writes null-terminated
                ' text into them, so each is cut at its first null before use.
                retval = GetVolumeINformation(ZstrName, volname, Len(volname), zlng, max_vol_Path, flags, fsysname, Len(fsysname))
                Dim nv As Integer = InStr(volname, ControlChars.NullChar)
                If nv > 0 Then volname = Mid(volname, 1, nv - 1)
                ' Error 21 means the device is not ready, for example a removable drive with no
                ' media.
                If retval = 0 AndAlso System.Runtime.InteropServices.Marshal.GetLastWin32Error = 21 Then
                    VolInfo = "Drive Not Ready"
                Else
                    ' VolInfo carries the file-system name, but only when the volume has a label;
                    ' an unlabelled volume shows "N/A" in the file-system column.
                    If Len(Trim(volname)) = 0 Then
                        VolInfo = "N/A"
                    Else
                        Dim k As Long = InStr(fsysname, ControlChars.NullChar)
                        If k > 0 Then fsysname = Mid(fsysname, 1, k - 1)
                        VolInfo = Trim(fsysname)
                    End If
                End If
                volname2 = Trim(volname)
                Dim fbytes As Long
                Dim tbytes As Long
                Dim ftotal As Long
                Dim ShareNameForLocalDiskSPace As String = "\\" & DiskPath(1) & "\" & Mid(teststr, 1, 1) & "$\"
                fbytes = RFreeAvail
                tbytes = RbytesFree
                ftotal = RtotalFree
                ' Queries the same administrative share path, built here from the stored drive
                ' name.
                Dim zbyte2 As Boolean = GetDiskFreeSpaceEx(ShareNameForLocalDiskSPace, fbytes, tbytes, ftotal)

                RtotalFree = ftotal
                RbytesFree = tbytes
                RFreeAvail = fbytes
                ' The fields are set before the event is raised because GetTotalSpace,
                ' GetFreeAvail and the percentage functions read them while building the
                ' arguments.
                If zbyte2 Then
                    Rf = RFreeAvail
                    RB = RbytesFree
                    Rt = RtotalFree
                    RaiseEvent DiskData(devname, Mid(teststr, 1, 1) & ":", volname2, "N/A", VolInfo, GetTotalSpace, GetFreeAvail, Getpercentfree, GetpercentUsed, mytasknumber)
                Else
                    ' Zeroing makes later percentage calls return 0 rather than reuse the previous
                    ' drive's figures.
                    Rf = 0
                    RB = 0
                    Rt = 0
                    RaiseEvent DiskData(devname, Mid(teststr, 1, 1) & ":", volname2, "-", VolInfo, "0.00MB", "0.00MB", "0", "0", mytasknumber)
                End If
            Next
        Catch ex As Exception
            ' An exception on one drive ends the whole loop, so drives after it are not reported.
            GLobals.ZAddtolog("Error retrieving disk information for " & devname & " " & ex.Message)
            RaiseEvent DiskData(devname, "ERROR " & ex.Message, "", "", "", "", "", "", "", mytasknumber)
            Return (0)
        End Try
        Return 1
    End Function
    ''' <summary>
    ''' Reads space for the root of the host path and stores it in Rf, RB and Rt. It returns 0 on
    ''' success and 1 on failure, which is the reverse of GetDrSpaceEV.
    ''' </summary>
    Public Function GetDrSpace(ByRef devname As String) As Integer
        Dim RFreeAvail As Decimal
        Dim RbytesFree As Decimal
        Dim RtotalFree As Decimal

        Dim zStrPath As String
        If Mid(devname, 1, 2) <> "\\" Then
            zStrPath = "\\" & Trim(devname) + ControlChars.NullChar
        Else
            zStrPath = Trim(devname) + ControlChars.NullChar
        End If
        Application.DoEvents()
        RFreeAvail = 0
        RbytesFree = 0
        RtotalFree = 0
        Err.Clear()
        Dim tempFree As Int64 = RFreeAvail
        Dim tempBtfree As Long = RbytesFree
        Dim tempTtfree As Long = RtotalFree
        ' The Decimal locals are copied into Long variables because the declaration passes Long by
        ' reference, and the results are copied back afterwards.
        Dim retd As Boolean = GetDiskFreeSpaceEx(zStrPath, tempFree, tempBtfree, tempTtfree)
        RtotalFree = tempTtfree
        RbytesFree = tempBtfree
        RFreeAvail = tempFree
        If retd Then
            Debug.WriteLine("FreeAvail=" & RFreeAvail.ToString)
            Debug.WriteLine("Bytesfree=" & RbytesFree.ToString)
            Debug.WriteLine("TotalFree=" & RtotalFree.ToString)
            Rf = RFreeAvail
            RB = RbytesFree
            Rt = RtotalFree
            Return (0)
        Else
            Rf = 0
            RB = 0
            Rt = 0
            Return (1)
        End If

    End Function
    ''' <summary>
    ''' The index must be between 0 and RdriveCount - 1 from the last GetDrives call.
    ''' </summary>
    Public Function GetDriveName(ByRef index As Short) As String
        GetDriveName = rdrives(index)
    End Function
    ''' <summary>
    ''' Sets the output style for GetTotalSpace, GetBytesFree, GetTotalSpaceO and GetFreeAvail.
    ''' </summary>
    Public Function SetDataFormat(ByRef ZF As Boolean)
        Formatz = ZF
    End Function
    ''' <summary>
    ''' Here zbuffer receives the volume label and volname receives the file-system name, which is
    ''' the name this returns after it is cut at its first null.
    ''' </summary>
    Public Function GetVolumeINfo(ByVal zpath As String) As String
        Dim zbuffer As String
        Dim zlng As Long
        Dim volname As String
        zbuffer = New String(" "c, 255)
        volname = New String(" "c, 255)
        Dim zname As String
        zname = zpath & ControlChars.NullChar
        Dim max_vol_Path As Integer = 0
        Dim flags As Integer = 0

        Dim retval As Integer
        retval = GetVolumeINformation(zname, zbuffer, Len(zbuffer), zlng, max_vol_Path, flags, volname, Len(volname))
        ' Error 21 is the not-ready status checked the same way in GetDrSpaceEV.
        If Err.LastDllError = 21 Then
            Return ("Drive Not Ready")
        End If
        If Len(Trim(zbuffer)) = 0 Then
            Return ("N/A")
        End If
        Dim k As Long = InStr(volname, ControlChars.NullChar)
        If k > 0 Then volname = Mid(volname, 1, k - 1)
        GetVolumeINfo = Trim(volname)

    End Function
    ''' <summary>
    ''' Returns the share type number from level-1 share info as text, or "0" for an empty share
    ''' name.
    ''' </summary>
    Public Function GetShareType(ByVal Devname As String, ByVal SharePath As String) As String
        Dim SHA1 As SHARE_INFO_1
        If SharePath = "" Then GetShareType = 0 : Exit Function
        ' This local shadows the lErrCode field, so DErrorCode is unaffected by this call.
        Dim lErrCode As Integer
        Dim bufptr As Integer
        Dim szname As String = SharePath
        Dim zzname As String = Devname
        Dim tag As Integer = 0
        Dim accuracy As Integer = 8
        lErrCode = NetShareGetInfo(zzname, szname, 1, bufptr)
        If lErrCode = 0 Then
            Dim mybuffer As System.IntPtr = New System.IntPtr(bufptr)
            SHA1 = Marshal.PtrToStructure(mybuffer, GetType(SHARE_INFO_1))
            Dim k As Integer
            k = SHA1.nType
            GetShareType = k
        End If
        ' The buffer is freed whenever a pointer came back, whether or not the call succeeded.
        If bufptr Then NetAPIBufferFree(bufptr)
    End Function
    ''' <summary>
    ''' Returns 0 after reporting every Win32_LogicalDisk instance and 1 when an exception is caught
    ''' and logged. A failure to build the authenticated scope instead raises an error event and
    ''' returns 0.
    ''' </summary>
    Public Function GetDrivesWMI(ByRef Devicename As String, Optional ByVal taskid As Integer = 0, Optional ByVal username As String = "", Optional ByVal userpass As String = "") As Integer

        Try
            Dim CIMClass As ManagementClass
            Dim CimInstance As ManagementObject
            Dim CimProperty As PropertyData
            Dim classname As String
            Dim connectionOptions As ConnectionOptions = New ConnectionOptions
            Dim scope As ManagementScope
            Dim uname As String
            Dim upass As String
            Dim ObjectQuery As SelectQuery
            Dim cimNameSpace As String
            Dim sVolumename As String
            Dim Cfreespace As String
            Dim CFileSystem As String
            Dim CDriveType As String
            Dim CName As String
            Dim CVolumeName As String
            Dim myindex As Long
            ' Credentials are supplied only for remote hosts when WMIGlobals.UseAuthentication is
            ' on; connections to the local machine use the current identity.
            If WMIGlobals.UseAuthentication And Devicename.ToUpper <> GLobals.MyMachineName.ToUpper Then
                uname = "UserName=" & username
                upass = "Password=" & userpass
                connectionOptions.Username = username
                connectionOptions.Password = userpass

                Try
                    scope = New ManagementScope("\\" & Devicename & "\root\cimv2", connectionOptions)

                Catch ex As Exception
                    RaiseEvent DiskData(Devicename, "ERROR " & ex.Message, "", "", "", False, "", "", "", taskid)
                    Return 0
                End Try
            Else
                'If we do not need to authenticate again.
                uname = "UserName="""
                upass = "Password="""
                connectionOptions.Username = ""
                connectionOptions.Password = ""
                scope = New ManagementScope("\\" & Devicename & "\root\cimv2")

            End If

            cimNameSpace = Devicename

            myindex = 0
            ObjectQuery = New SelectQuery("Win32_LogicalDisk")
            CIMClass = New ManagementClass("Win32_LogicalDIsk")
            CIMClass.Scope = scope

            ' Values such as CName live outside the instance loop, so a property missing from one
            ' instance keeps the previous drive's value.
            Dim cimcollection As ManagementObjectCollection = CIMClass.GetInstances
            For Each CimInstance In cimcollection

                ' Properties are matched on their upper-cased names, and only six of them are
                ' read.
                For Each CimProperty In CimInstance.Properties
                    classname = UCase(CimProperty.Name)
                    Select Case classname
                        Case "NAME"
                            CName = CimProperty.Value
                        Case "DRIVETYPE"
                            Dim tempv As UInt32 = CType(CimProperty.Value, UInt32)
                            CDriveType = tempv.ToString
                        Case "VOLUMENAME"
                            CVolumeName = CimProperty.Value
                        Case "FILESYSTEM"
                            CFileSystem = CimProperty.Value
                        ' The Size value is kept in sVolumename and used as the total. When Size
                        ' is null, CType yields 0.
                        Case "SIZE"
                            Dim temp2 As UInt64 = CType(CimProperty.Value, UInt64)
                            sVolumename = temp2.ToString
                        Case "FREESPACE"
                            Dim temp2 As UInt64 = CType(CimProperty.Value, UInt64)
                            Cfreespace = temp2.ToString
                    End Select
                Next
                ' DRIVETYPE text is converted back to an Integer for GetDriveType, and the space
                ' helpers receive the raw byte strings.
                RaiseEvent DiskData(Devicename, CName, CVolumeName, GetDriveType(CDriveType), CFileSystem, Totalspace(sVolumename), Availablespace(sVolumename, Cfreespace), PcntFree(sVolumename, Cfreespace), PcntUsed(sVolumename, Cfreespace), taskid)
                myindex = myindex + 1
                CimInstance.Dispose()
            Next
            cimcollection.Dispose()
            CIMClass.Dispose()
            Return 0
        Catch ex As Exception
            GLobals.ZAddtolog("Attempt to use WMI to retrieve drive information for " & Devicename & " returned " & ex.Message & " for task " & taskid.ToString)
            Return 1
        End Try
    End Function
    ''' <summary>
    ''' Computes 100 - 100*free/total, rounded through Int16. Total 200 with free 50 gives 0.25,
    ''' then 25, then "75".
    ''' </summary>
    Private Function PcntUsed(ByVal rawdata As String, ByVal Rawdata2 As String) As String
        Dim bytedata As Decimal
        Dim bouaf As Decimal

        Dim sdata As String
        Dim nrs As Decimal
        Dim kf As Decimal
        Try
            bytedata = Convert.ToDecimal(rawdata) 'rawdata is total space.
            bouaf = Convert.ToDecimal(Rawdata2)

            ' Division is done in Double, so a zero total gives NaN or infinity, CDec throws, and
            ' the Catch returns 0.
            nrs = CDec(CDbl(Rawdata2) / CDbl(rawdata))
            kf = 100 * nrs
            Dim qw As Decimal = CDec(100 - kf).ToString
            Dim oldway As Short = Convert.ToInt16(qw)
            sdata = oldway.ToString
            Return (sdata)


        Catch ex As Exception
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Computes 100*free/total rounded; total 200 with free 50 gives "25", and a failure returns 0.
    ''' </summary>
    Private Function PcntFree(ByVal rawdata As String, ByVal Rawdata2 As String) As String
        Try
            Dim bytedata As Decimal = Convert.ToDecimal(rawdata) 'rawdata is total space.
            Dim bouaf As Decimal = Convert.ToDecimal(Rawdata2)

            Dim nrs As Decimal = CDec(CDbl(Rawdata2) / CDbl(rawdata))
            Dim kf As Decimal = 100 * nrs
            Dim ha As Integer = Convert.ToInt16(kf)
            Dim sdata As String = ha
            Return (sdata)
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Formats total minus free, which is the used space. For example, 250,000,000,000 minus
    ''' 100,000,000,000 gives "150.0GB", and amounts below 10^9 are shown in MB, so 500,000,000
    ''' gives "500.0MB".
    ''' </summary>
    Private Function Availablespace(ByVal rawdata As String, ByVal Rawdata2 As String) As String
        Dim bytedata As Decimal = Convert.ToDecimal(rawdata) 'rawdata is total space.
        Dim bouaf As Decimal = Convert.ToDecimal(Rawdata2)
        Dim myuse As Decimal = bytedata - bouaf
        Dim sdata As String
        If myuse < 1000000000 Then
            myuse = myuse / 1000000
            sdata = Format(myuse, "#0.0#") & "MB"
        Else
            myuse = myuse / 1000000000
            sdata = Format(myuse, "#0.0#") & "GB"
        End If
        Return (sdata)
    End Function
    ''' <summary>
    ''' Applies the same MB/GB formatting as Totalspace to a single byte count.
    ''' </summary>
    Private Function SpaceUsed(ByVal rawdata As String) As String
        Dim bytedata As Decimal = Convert.ToDecimal(rawdata)
        Dim sdata As String
        If bytedata < 1000000000 Then
            bytedata = bytedata / 1000000
            sdata = Format(bytedata, "#0.0#") & "MB"
        Else
            bytedata = bytedata / 1000000000
            sdata = Format(bytedata, "#0.0#") & "GB"
        End If
        Return (sdata)
    End Function
    ''' <summary>
    ''' Scales by powers of 1000 with one or two decimals, so 0 gives "0.0MB".
    ''' </summary>
    Private Function Totalspace(ByVal rawdata As String) As String
        Dim bytedata As Decimal = Convert.ToDecimal(rawdata)
        Dim sdata As String
        If bytedata < 1000000000 Then
            bytedata = bytedata / 1000000
            sdata = Format(bytedata, "#0.0#") & "MB"
        Else
            bytedata = bytedata / 1000000000
            sdata = Format(bytedata, "#0.0#") & "GB"
        End If
        Return (sdata)
    End Function

    ''' <summary>
    ''' Codes 0 to 6 follow the Win32_LogicalDisk DriveType values; anything else gives "N/A".
    ''' </summary>
    Private Function GetDriveType(ByVal ztype As Integer) As String

        Select Case ztype
            Case 0
                Return ("Unknown")
            Case 1
                Return ("No Root Directory")
            Case 2
                Return ("Removeable(Disk)")
            Case 3
                Return ("Local(Disk)")
            Case 4
                Return ("Network(Drive)")
            Case 5
                Return ("Compact (Disk)")
            Case 6
                Return ("Ram(Disk)")
            Case Else
                Return ("N/A")
        End Select

    End Function
    ''' <summary>
    ''' Fills rdrives from NetServerDiskEnum and returns the count. It returns -1 when the API
    ''' reports an error and 0 for an empty name or a caught exception.
    ''' </summary>
    Public Function GetDrives(ByRef DeviceName As String) As Integer
        Dim entriesread As Int32
        Dim totalentries As Int32

        Dim level As Integer = 0
        Dim bufptr As Integer
        Dim szname As String
        Dim junk As Byte()
        ReDim junk(200)

        Dim tag As Integer = 0
        Dim accuracy As Integer = 8
        Const shift As Long = 6
        Dim retVal As Integer
        Dim ptr As Integer

        Dim zlng As Int32
        RdriveCount = 0
        ' Previous results are cleared first, so a failed call leaves no stale drive names.
        rdrives = Nothing
        If DeviceName = "" Then GetDrives = 0 : Exit Function
        szname = DeviceName
        Dim zzname As String = szname
        Try
            ' The prefmaxlen and resume handle arguments are fixed values, and all entries are
            ' read from the single returned buffer.
            retVal = NetServerDiskEnum(zzname, level, bufptr, accuracy, entriesread, totalentries, tag)
            ' Any nonzero status is logged with its text, kept for DErrorCode, and reported as -1.
            If retVal > 0 Then
                GLobals.ZAddtolog("Error enumerating drives for " & DeviceName & ".  " & ErrorTextMod.ErrText(retVal))
                lErrCode = retVal
                Return -1
            End If
            If retVal = 0 Then
                ' The buffer's start address is kept, because bufptr is advanced while reading and
                ' only the original address may be freed.
                zlng = bufptr

                For myloop As Integer = 0 To totalentries - 1 Step 1

                    ' Each entry is read as a null-terminated string, so "C:" is stored for drive
                    ' C.
                    Dim Mybuffer As System.IntPtr = New System.IntPtr(bufptr)
                    zzname = Marshal.PtrToStringAuto(Mybuffer)
                    ptr = 0
                    ReDim Preserve rdrives(RdriveCount)
                    rdrives(RdriveCount) = zzname
                    RdriveCount = RdriveCount + 1
                    ' Each level-0 entry is three two-byte characters, so the pointer moves 6
                    ' bytes to the next drive.
                    bufptr = bufptr + shift
                Next
            End If
            ' The buffer is freed only when a pointer was returned.
            If zlng <> 0 Then
                NetAPIBufferFree(zlng)
            End If
            GetDrives = RdriveCount
        Catch ex As Exception
            ' After logging, the function returns its default value of 0.
            GLobals.ZAddtolog("GetDrives: Error getting drives for " & DeviceName & ".  " & ex.Message)
            Exit Function
        End Try

    End Function
End Class
