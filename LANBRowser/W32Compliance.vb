Imports System
Imports System.Security.Cryptography
Imports System.IO
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Net.Dns
Imports System.Management
''' <summary>
''' Compares each device listed in the settings file with the values the file gives. tmpstruct holds
''' what was read from the file and is the standard. sourceStruct is refilled with what is found on
''' one device at a time. Results go out through MsgStatus as tab-separated fields: device, status,
''' item, value found on the device, expected value.
''' </summary>
Public Class W32Compliance

    ' Event declaration:
    Public Event MsgStatus(ByVal s As String, ByVal Taskid As Integer)
    Public Event ThreadStatus(ByVal s As Integer, ByVal Taskid As Integer)
    Private Taskid As Integer
    Private Infile As String
    Private tmpstruct As GLobals.ComplianceStruct
    Private TmpWMIOUtput As String = String.Empty
    Private sourceStruct As GLobals.ComplianceStruct
    ''' <summary>
    ''' Shared, so every instance of this class fills and walks the same device list. ReadTheFIle
    ''' erases it before loading, so the most recent file read decides which devices any instance
    ''' checks.
    ''' </summary>
    Private Shared devices() As String
    Public Sub New(ByVal thefile As String, ByVal mytasknumber As Integer)
        Infile = thefile
        Taskid = mytasknumber
    End Sub
    ''' <summary>
    ''' Loads key=value lines into tmpstruct and devices. Keys are matched without regard to case,
    ''' unknown keys are ignored, and a repeated key other than DEVICE keeps its last value. The
    ''' first line without "=" makes the whole read return False, and a blank line counts as such a
    ''' line.
    ''' </summary>
    Private Function ReadTheFIle() As Boolean
        '------------------------------------------------------------------------------------------------------
        ' Get the saved options from the temp file and load them into memory
        '------------------------------------------------------------------------------------------------------
        Dim s As String
        Try
            Dim sw As New StreamReader(Infile)

            s = sw.ReadLine
            Try
                ' Clears any devices from an earlier read so a new file's devices are not appended
                ' to them.
                Erase devices

            Catch ex As Exception
            End Try
            Do While Not s Is Nothing
                Dim tstr As String = s
                ' The split is at the first "=", so a value may contain "=" itself. Example:
                ' "WMI=Win32_BIOS:Version" gives key "WMI" and value "Win32_BIOS:Version".
                Dim ipos As Integer = InStr(tstr, "=")
                Dim mykey As String
                Dim myval As String
                If ipos = 0 Then
                    GLobals.ZAddtolog("ReadFile:  During the compliance operations, and error occurred reading the temporary file " & Infile & " Line " & s & " was in error")
                    Return False
                End If
                mykey = Mid(tstr, 1, ipos - 1)
                ' Mid stops at the end of the string, so passing the full length takes everything
                ' after the "=".
                myval = Mid(tstr, ipos + 1, tstr.Length)
                Select Case mykey.ToUpper
                    Case "PRIMARYDEVICE"
                        ' Names the reference device. Its name heads the Source lines, and its WMI
                        ' results are the expected values for every other device.
                        tmpstruct.PrimarySearchDev = myval
                    Case "RAM"
                        tmpstruct.RAM = myval
                    Case "PARTITIONS"
                        tmpstruct.PartSizes = myval
                    Case "VOLUMES"
                        tmpstruct.volumes = myval
                    Case "CPU"
                        tmpstruct.Cpu = myval
                    Case "SERVICES"
                        tmpstruct.Service = myval
                    Case "SERVICEPACKS"
                        tmpstruct.SPLevels = myval
                    Case "PROGRAMS"
                        tmpstruct.Programs = myval
                    Case "WMI"
                        tmpstruct.WMI = myval
                    Case "OS"
                        tmpstruct.OSVersion = myval
                    Case "DEVICE"
                        Try
                            ' The first DEVICE creates a one-element array, and each later one
                            ' grows it by one, keeping file order. That is the order Doit checks
                            ' them in. Duplicates are kept and checked again.
                            If devices Is Nothing Then
                                ReDim devices(0)
                                devices(0) = myval
                            Else
                                Dim iend As Integer = devices.Length
                                ReDim Preserve devices(iend)
                                devices(iend) = myval
                            End If

                        Catch ex As Exception
                            Return False
                        End Try
                End Select

                s = sw.ReadLine
            Loop
            sw.Close()
            Return True
        Catch ex As Exception
            GLobals.ZAddtolog("Error: Readfile: During compliance, and error occured loading devices." & ex.Message)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Returns the display names of all services on devname, tab-separated, so SERVICES entries in
    ''' the file must use display names. An empty string means no services were returned.
    ''' </summary>
    Private Function Showservs(ByVal devname As String) As String

        ' This call sits before the Try, so an exception from it is not turned into "N/A" and goes
        ' to the caller.
        Dim srv As ServiceController() = ServiceController.GetServices(devname)
        Dim srvc As Object
        Try
            Dim mystring As String = String.Empty
            For Each srvc In srv
                If mystring.Length = 0 Then
                    mystring = srvc.displayname

                Else
                    mystring = mystring & vbTab & srvc.displayname

                End If
            Next
            Return mystring
        Catch ex As Exception
            GLobals.ZAddtolog("Error: Error in compliance during service check " & ex.Message)
            Return "N/A"
        End Try
    End Function
    ''' <summary>
    ''' Returns one tab-separated entry per logical disk: drive letter, ":", then size, e.g. "C:80.0
    ''' GB". Caption and Size come from two separate queries and are paired by position, so both
    ''' must list the disks in the same order and number.
    ''' </summary>
    Private Function GetVolumes(ByVal devname As String) As String

        '-----------------------------------------------------------------------------
        ' Get the logical drive list and the size of each drive on the remote
        '-----------------------------------------------------------------------------
        Dim compinfo As New CompSysInfo
        Dim s31() As String
        Dim icount As Integer
        Dim s1 As String
        Dim s2() As String
        Dim s4() As String
        Dim s As String: Dim es As String
        Dim l As Long
        Dim ipos As Integer, ipos2 As Integer
        Try
            s1 = compinfo.GetWMIData2(devname, "Win32_LogicalDisk", "Caption")
            s2 = s1.Split(vbTab)
            s = compinfo.GetWMIData2(devname, "Win32_LogicalDisk", "Size")
            s4 = s.Split(vbTab)
            es = String.Empty
            For icount = 0 To s4.Length - 1
                If es.Length > 0 Then es = es & ","
                ' Sizes are bytes scaled by powers of ten: above 1,000,000,000 they are shown in
                ' GB, otherwise in MB, so exactly 1,000,000,000 shows as "1000 MB". Example:
                ' 80026361856 / 1e9 = 80.026361856. Str gives " 80.026361856", the cut gives "
                ' 80.0", and the Trim below yields "C:80.0 GB". A disk with no size reads as 0 and
                ' gives "0 MB".
                l = Val(s4(icount))
                If l > 1000000000 Then
                    s4(icount) = Str(l / 1000000000)
                    ipos = InStr(s4(icount), ".")
                    ' Cut only when three or more digits follow the point, leaving one. With one
                    ' or two digits the text is kept as it is: " 1.25" stays " 1.25", "
                    ' 80.026361856" becomes " 80.0". Digits are dropped, never rounded.
                    If ipos > 0 And ipos + 2 < s4(icount).Length Then
                        s4(icount) = Mid(s4(icount), 1, ipos + 1)
                    End If
                    s4(icount) = s4(icount) & " GB"
                Else
                    s4(icount) = Str(l / 1000000)
                    ipos2 = InStr(s4(icount), ".")
                    If ipos2 > 0 And ipos2 + 2 < s4(icount).Length Then
                        s4(icount) = Mid(s4(icount), 1, ipos2 + 1)
                    End If
                    s4(icount) = s4(icount) & " MB"

                End If
                ' Only the first character of Caption is kept, so "C:" becomes "C".
                es = es & Mid(s2(icount), 1, 1) & ":" & Trim(s4(icount))
            Next

            ' Entries are joined with commas and then turned into a tab list. Str always writes
            ' "." as the decimal mark, so a size never contains a comma.
            s31 = es.Split(",")
            Dim iloop As Integer
            Dim s3 As String = String.Empty
            For iloop = 0 To s31.Length - 1
                s3 = s3 & s31(iloop)
                If iloop < s31.Length - 1 Then s3 = s3 & vbTab

            Next
            Return s3


        Catch ex As Exception

            ' After the message box the function reaches its end without a Return, so the caller
            ' gets Nothing rather than "N/A".
            MsgBox("Error getting Volume Information " & ex.Message)
            GoTo tryagain
        End Try
tryagain:
        compinfo = Nothing
    End Function
    Private Function getVolumesO(ByVal devname As String) As String
        '-------------------------------------------------------------------------------------
        ' get volume information
        '-----------------------------------------------------------------------------
        Dim compinfo As New CompSysInfo
        Dim s31() As String
        Dim icount As Integer
        Dim s1 As String
        Dim s2() As String

        Dim s4() As String
        Dim s As String
        Dim l As Long
        Dim ipos As Integer, ipos2 As Integer
        Try
            s1 = compinfo.GetWMIData2(devname, "Win32_LogicalDisk", "Caption")
            s2 = s1.Split(vbTab)
            s = compinfo.GetWMIData2(devname, "Win32_LogicalDisk", "Size")
            s4 = s.Split(vbTab)
            Dim s3 As String = String.Empty
            Dim ts As String = String.Empty

            For icount = 0 To s4.Length - 1
                If s3.Length > 0 Then s3 = s3 & ","
                s3 = s3 & s2(icount) & "/" & s4(icount)
            Next

            s31 = s3.Split(",")
            For icount = 0 To s31.Length - 1
                l = Val(s4(icount))
                If l > 1000000000 Then
                    s4(icount) = Str(l / 1000000000)
                    ipos = InStr(s4(icount), ".")
                    If ipos > 0 And ipos + 2 < s4(icount).Length Then
                        s4(icount) = Mid(s4(icount), 1, ipos + 1)
                    End If
                    s4(icount) = s4(icount) & " GB"
                Else
                    s4(icount) = Str(l / 1000000)
                    ipos2 = InStr(s4(icount), ".")
                    If ipos2 > 0 And ipos2 + 2 < s4(icount).Length Then
                        s4(icount) = Mid(s4(icount), 1, ipos2 + 1)
                    End If
                    s4(icount) = s4(icount) & " MB"
                End If
                s3 = s3 & "Drive " & s2(icount) & " (" & s4(icount) & ")"

                If ts.Length = 0 Then
                    ts = s31(icount)
                Else
                    ts = ts & vbTab & s31(icount)
                End If
            Next
            Return ts
        Catch ex As Exception
            GLobals.ZAddtolog("Error: Error getting Volume Information for " & devname & " " & ex.Message)

            Return "N/A"
        End Try
    End Function
    ''' <summary>
    ''' SourceInfo has the form "Class:Property", e.g. "Win32_BIOS:Version", and text after a second
    ''' ":" is ignored. Without any ":" the fixed message is returned as the value and compared like
    ''' any other.
    ''' </summary>
    Private Function GetWMI(ByVal DEVName As String, ByVal SourceInfo As String) As String
        '-----------------------------------------------------------------------------------------------
        ' attempt a remote wmi query
        '-----------------------------------------------------------------------------------------------
        Dim CompInfo As New CompSysInfo
        Dim s1() As String
        Dim rs As String

        If InStr(SourceInfo, ":") = 0 Then
            Return "Invalid syntax for WMI call"
        End If
        s1 = SourceInfo.Split(":")
        Dim mylist As String = String.Empty
        Try

            rs = CompInfo.GetWMIData2(DEVName, s1(0), s1(1))
            CompInfo = Nothing
            Return rs
        Catch ex As Exception
            Return "Error " & ex.Message

        End Try

    End Function

    ''' <summary>
    ''' Returns one tab-separated entry per physical disk: its position in the WMI result, ":", then
    ''' size with no space, e.g. "0:80.0GB". The number is the order WMI returns the disks in, not a
    ''' drive letter. Sizes are scaled and cut as in GetVolumes.
    ''' </summary>
    Private Function GetParts(ByVal DEVName As String) As String
        Dim CompInfo As New CompSysInfo
        Dim s1 As String = String.Empty
        Dim rs As String
        Dim ldev As Integer
        Dim s2() As String
        Dim l As Long
        Dim ipos As Integer, ipos2 As Integer
        Try
            rs = CompInfo.GetWMIData2(DEVName, "Win32_DiskDrive", "Size")
            s2 = rs.Split(vbTab)
            For ldev = 0 To s2.Length - 1
                l = Val(s2(ldev))
                If l > 1000000000 Then
                    s2(ldev) = Str(l / 1000000000)
                    ipos = InStr(s2(ldev), ".")
                    If ipos > 0 And ipos + 2 < s2(ldev).Length Then
                        s2(ldev) = Mid(s2(ldev), 1, ipos + 1)
                    End If
                    s2(ldev) = Trim(s2(ldev)) & "GB"
                Else
                    s2(ldev) = Str(l / 1000000)
                    ipos2 = InStr(s2(ldev), ".")
                    If ipos2 > 0 And ipos2 + 2 < s2(ldev).Length Then
                        s2(ldev) = Mid(s2(ldev), 1, ipos2 + 1)
                    End If
                    s2(ldev) = Trim(s2(ldev)) & "MB"

                End If
                If s1.Length = 0 Then
                    s1 = ldev.ToString & ":" & s2(ldev)
                Else
                    s1 = s1 & vbTab & ldev.ToString & ":" & s2(ldev)

                End If
            Next
            Return s1


        Catch ex As Exception

            ' The function then ends without a Return, so the caller gets Nothing.
            MsgBox("Error getting partition Information " & ex.Message)
            GoTo tryagain
        End Try
tryagain:
        CompInfo = Nothing
    End Function
    Private Function getPartsO(ByVal devname As String) As String
        Dim CompInfo As New CompSysInfo
        Dim rs As String
        Dim ldev As Integer
        Dim s2() As String
        Dim s1 As String
        Try


            rs = CompInfo.GetWMIData2(devname, "Win32_DiskDrive", "Size")
            s2 = rs.Split(vbTab)
            s1 = String.Empty
            For ldev = 0 To s2.Length - 1
                If s1.Length = 0 Then
                    s1 = ldev.ToString & ":" & s2(ldev)
                Else
                    s1 = s1 & vbTab & ldev.ToString & ":" & s2(ldev)

                End If
            Next
            Return s1
        Catch ex As Exception
            GLobals.ZAddtolog("Error: getting partition Information for " & devname & " " & ex.Message)
            GoTo tryagain
        End Try
tryagain:
        CompInfo = Nothing
    End Function
    ''' <summary>
    ''' Reads CSDVersion from the remote HKLM. It returns Nothing when the value is absent and "N/A"
    ''' on a registry error, and GetSourceinfo treats the two differently.
    ''' </summary>
    Private Function ShowServicePack(ByVal devname As String) As String
        '---------------------------------------------------------------------------------------
        ' Read the service pack level
        '---------------------------------------------------------------------------------------
        Try
            Dim Key2Open As String
            Dim BaseKey As RegistryKey
            Dim ServicePack As String

            Key2Open = "SOFTWARE\MICROSOFT\Windows NT\Currentversion"

            BaseKey = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, devname)        'This is a top registry Key

            Dim Key As RegistryKey = BaseKey.OpenSubKey(Key2Open, False)
            ServicePack = Key.GetValue("CSDVersion")
            Key.Close()
            BaseKey.Close()
            Return ServicePack
        Catch ex As Exception
            GLobals.ZAddtolog("Error:Unable to read remote device registry. " & ex.Message)
            Return "N/A"
        End Try
    End Function
    ''' <summary>
    ''' Builds the same list as GetHotfixes but returns "N/A" on failure instead of an empty string.
    ''' </summary>
    Public Function DisplayHotfixes(ByVal devname As String) As String
        '---------------------------------------------------------------------------------------
        ' Read the hotfix keys
        '---------------------------------------------------------------------------------------
        Try
            Dim Key2Open As String
            Dim BaseKey As RegistryKey
            Dim HotFixes() As String
            Dim subkey As String

            Key2Open = "SOFTWARE\MICROSOFT\Windows NT\Currentversion\hotfix"

            BaseKey = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, devname)        'This is a top registry Key
            Dim Key As RegistryKey = BaseKey.OpenSubKey(Key2Open, False)
            Dim Des As RegistryKey = BaseKey.OpenSubKey(Key2Open, False)
            HotFixes = Des.GetSubKeyNames()
            Dim sresult As String = String.Empty

            For Each subkey In HotFixes
                Dim offset As RegistryKey = BaseKey.OpenSubKey(Key2Open + "\" + subkey, False)
                Dim Comments As String = offset.GetValue("Comments", "N/A")
                If sresult.Length = 0 Then
                    sresult = subkey

                Else
                    sresult = sresult & vbTab & subkey

                End If


            Next
            BaseKey.Close()
            Return sresult
        Catch ex As Exception
            GLobals.ZAddtolog("ERROR: getting hotfix information " & ex.Message)

            Return "N/A"
        End Try
    End Function

    ''' <summary>
    ''' Only the first processor's name is returned, so a device with several processors reports one
    ''' value. Trim drops surrounding spaces so they alone cannot make names differ.
    ''' </summary>
    Private Function getCPU(ByVal devname As String) As String
        Dim CompInfo As New CompSysInfo
        Dim s As String
        Dim s1() As String
        Try


            s = CompInfo.GetWMIData2(devname, "Win32_Processor", "Name")
            s1 = s.Split(vbTab)
            CompInfo = Nothing
            Return Trim(s1(0))
        Catch ex As Exception
            GLobals.ZAddtolog("Error: getting CPU Information " & ex.Message)
            Return "N/A"
        End Try

    End Function
    ''' <summary>
    ''' TotalPhysicalMemory is in bytes and is scaled like the disk sizes. Example: 536330240 / 1e6
    ''' = 536.33024, Str gives " 536.33024", and the cut gives " 536.3 MB". No Trim follows, so the
    ''' result keeps the leading space Str puts before a positive number.
    ''' </summary>
    Private Function getRam(ByVal devname As String) As String
        Dim CompInfo As New CompSysInfo
        Try

            Dim s As String
            Dim s2 As String
            Dim ipos As Integer
            s = CompInfo.GetWMIData2(devname, "Win32_ComputerSystem", "TotalPhysicalMemory")
            CompInfo = Nothing
            Dim l As Long = Val(s)
            If l > 1000000000 Then
                s = Str(l / 1000000000)
                s2 = " GB"
            Else
                s = Str(l / 1000000)
                s2 = " MB"

            End If
            ipos = InStr(s, ".")
            If ipos > 0 And ipos + 2 < s.Length Then
                s = Mid(s, 1, ipos + 1)
            End If
            s = s & s2
            Return (s)

        Catch ex As Exception
            GLobals.ZAddtolog("Error: getting RAM Information " & ex.Message)

            Return "N/A"
        End Try

    End Function
    ''' <summary>
    ''' Returns the subkey names under the hotfix key, tab-separated; only the names are used. Any
    ''' failure gives an empty string, which the caller cannot tell apart from a device with no
    ''' hotfixes.
    ''' </summary>
    Public Function GetHotfixes(ByVal devname As String) As String
        '----------------------------------------------------------------------------------------------------
        ' READ THE HOTFIXES
        '----------------------------------------------------------------------------------------------------
        Try

            Dim Key2Open As String
            Dim BaseKey As RegistryKey
            Dim Key As RegistryKey
            Dim HotFixes() As String
            Dim subkey As String

            Key2Open = "SOFTWARE\MICROSOFT\Windows NT\Currentversion\hotfix"

            BaseKey = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, devname)  'This is a top registry Key
            Key = BaseKey.OpenSubKey(Key2Open, False)
            Dim des As RegistryKey = BaseKey.OpenSubKey(Key2Open, False)
            HotFixes = des.GetSubKeyNames()
            Dim sReturn As String = String.Empty

            For Each subkey In HotFixes
                Dim offset As RegistryKey = BaseKey.OpenSubKey(Key2Open + "\" + subkey, False)
                Dim Comments As String = offset.GetValue("Comments", "N/A")
                If sReturn.Length > 0 Then
                    sReturn = sReturn & vbTab & subkey
                Else
                    sReturn = subkey
                End If

            Next

            BaseKey.Close()
            Return sReturn
        Catch ex As Exception
            GLobals.ZAddtolog("ERROR: getting hotfix information " & ex.Message)

            Return String.Empty

        End Try
    End Function
    ''' <summary>
    ''' Reads the two properties through the ADSI WinNT provider and joins them with a space. This
    ''' text must equal an OS value in the file, ignoring case.
    ''' </summary>
    Private Function GetOS(ByVal devname As String) As String
        Dim tdev As GLobals.DEVINFO
        Try
            Dim co As ActiveDs.IADs

            Dim osa As String, osv As String

            co = GetObject("WinNT://" & devname & ",computer") 'winnt://<domain>/<computer>,computer

            osv = co.Get("OperatingSystemVersion")

            osa = co.Get("OperatingSystem")
            Return osa & " " & osv
        Catch ex As Exception
            ' Besides returning "N/A", an unreachable device is also reported here as an ERROR
            ' event, before the OS comparison reports it as Different.
            RaiseEvent MsgStatus(devname & ControlChars.Tab & "ERROR" & ControlChars.Tab & devname & " is unreachable." & ControlChars.Tab & ex.Message, Taskid)
            Return "N/A"
        End Try

    End Function

    ''' <summary>
    ''' Lists the display names found under the Uninstall key of the remote HKLM, using
    ''' QuietDisplayName when DisplayName is absent. An entry with neither name is skipped. An entry
    ''' whose fallback read throws adds "N/A".
    ''' </summary>
    Private Function ShowProgs(ByVal devname As String) As String
        Dim Cregvals As String
        Dim UninstRoot As String = "SOFTWARE\Microsoft\Windows\Currentversion\Uninstall"
        Dim Key As RegistryKey
        Try

            Dim BaseKey As RegistryKey = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, devname)
            Dim key3 As RegistryKey = BaseKey.OpenSubKey(UninstRoot, False)
            Cregvals = ""
            Dim s() As String = key3.GetSubKeyNames
            Dim i As Integer
            Dim keyname As String
            Dim lstr As String = String.Empty
            Dim regkey As RegistryKey
            For i = 0 To s.Length - 1
                Try
                    keyname = UninstRoot + "\" + s(i)
                    Key = BaseKey.OpenSubKey(keyname, False)
                    Cregvals = Key.GetValue("DisplayName")
                Catch ex As Exception
                End Try
                If Cregvals Is Nothing Then
                    Try

                        keyname = UninstRoot + "\" + s(i)
                        regkey = BaseKey.OpenSubKey(keyname, False)
                        Cregvals = regkey.GetValue("QuietDisplayName")

                    Catch ex As Exception
                        Cregvals = "N/A"
                    Finally

                    End Try

                End If

                If Not Cregvals Is Nothing Then
                    If lstr.Length = 0 Then
                        lstr = Cregvals
                    Else
                        lstr = lstr & vbTab & Cregvals
                    End If
                End If


            Next
            Return lstr

        Catch ex As Exception
            GLobals.ZAddtolog("Error: ERROR Connectinng to device " & ex.Message)
            ' The function then reaches its end without a Return, so the caller gets Nothing.
            GoTo nextway

        End Try
nextway:


    End Function
    ''' <summary>
    ''' Runs the whole check: load the file, report the expected values once, then compare each
    ''' device in file order.
    ''' </summary>
    Public Sub Doit()
        If ReadTheFIle() = False Then
            'THE FILE DIDN'T LOAD CORRECTLY. Generate an error message
            RaiseEvent MsgStatus("An error occurred during a Compliance operation.  See the log file for details", Taskid)
            Exit Sub
        End If

        ' ReadTheFIle succeeds without any DEVICE line, and that leaves devices as Nothing.
        If devices Is Nothing Then
            RaiseEvent MsgStatus("ERROR: No Devices Specified", Taskid)
            Exit Sub
        End If
        '-------------------------------------------------------------------------'
        ' Collect the source information
        '-------------------------------------------------------------------------'
        LoadSource(tmpstruct.PrimarySearchDev)
        '-------------------------------------------------------------------------'
        ' Loop through the selected devices
        '-------------------------------------------------------------------------'
        Dim dev As String
        '-----------------------------------------------------------------------------------'
        ' Cycle through the devices and process their information
        '-----------------------------------------------------------------------------------'
        For Each dev In devices
            GLobals.AddTaskinfo(Taskid, "processing " + dev)

            ' Checked once per device, so a stop request ends the loop only before the next device
            ' is contacted. The current device always finishes.
            If GLobals.GetTaskStatus(Taskid) = GLobals.TaskStatuses.terminating Then
                GoTo tryagain
            End If
            GetSourceinfo(dev)
        Next

        Exit Sub
tryagain:

    End Sub

    ''' <summary>
    ''' A tab-separated value is sent as one Source event per entry, so "A", tab, "B" gives two
    ''' events.
    ''' </summary>
    Private Sub SourceSend(ByVal devname As String, ByVal keyw As String, ByVal Theval As String)
        If InStr(Theval, vbTab) > 0 Then

            Dim tarr() As String = Theval.Split(vbTab)
            Dim x As Integer
            For x = 0 To tarr.Length - 1
                RaiseEvent MsgStatus(devname & ControlChars.Tab & "Source" & ControlChars.Tab & keyw & ControlChars.Tab & tarr(x), Taskid)
            Next
        Else
            RaiseEvent MsgStatus(devname & ControlChars.Tab & "Source" & ControlChars.Tab & keyw & ControlChars.Tab & Theval, Taskid)
        End If
    End Sub

    ''' <summary>
    ''' Reports the expected values from the file as Source lines under the reference device name;
    ''' nothing is queried here. Turning Nothing fields into "" must happen before GetSourceinfo
    ''' runs. GetSourceinfo reads .Length on the OS, service pack, CPU, RAM, partition, program,
    ''' volume, service and WMI fields without checking them first.
    ''' </summary>
    Private Sub LoadSource(ByVal devname As String)
        '------------------------------------------------------------------------------------------------
        ' This routine loads the source information.  This is the standard we will be measuring our
        ' remote devices to.
        '------------------------------------------------------------------------------------------------
        If tmpstruct.SPLevels Is Nothing Then tmpstruct.SPLevels = ""
        If tmpstruct.OSVersion Is Nothing Then tmpstruct.OSVersion = ""
        If tmpstruct.Cpu Is Nothing Then tmpstruct.Cpu = ""
        If tmpstruct.PartSizes Is Nothing Then tmpstruct.PartSizes = ""
        If tmpstruct.Programs Is Nothing Then tmpstruct.Programs = ""
        If tmpstruct.RAM Is Nothing Then tmpstruct.RAM = ""
        If tmpstruct.Service Is Nothing Then tmpstruct.Service = ""
        If tmpstruct.volumes Is Nothing Then tmpstruct.volumes = ""
        If tmpstruct.WMI Is Nothing Then tmpstruct.WMI = ""
        If tmpstruct.Cpu.Length > 0 Then SourceSend(devname, "CPU", tmpstruct.Cpu)

        If tmpstruct.OSVersion.Length > 0 Then SourceSend(devname, "OS", tmpstruct.OSVersion)

        If tmpstruct.SPLevels.Length > 0 Then SourceSend(devname, "SERVICEPACKS", tmpstruct.SPLevels)

        If tmpstruct.RAM.Length > 0 Then SourceSend(devname, "RAM", tmpstruct.RAM)

        If tmpstruct.Programs.Length > 0 Then SourceSend(devname, "PROGRAMS", tmpstruct.Programs)

        If tmpstruct.volumes.Length > 0 Then SourceSend(devname, "VOLUMES", tmpstruct.volumes)

        If tmpstruct.PartSizes.Length > 0 Then SourceSend(devname, "PARTITIONS", tmpstruct.PartSizes)

        ' Reported under "SERVICE", while the settings key is "SERVICES".
        If tmpstruct.Service.Length > 0 Then SourceSend(devname, "SERVICE", tmpstruct.Service)
        ' TmpWMIOUtput is filled only during the device comparisons. When this runs first from
        ' Doit it is still empty, so the line shows only the WMI spec in brackets.
        If tmpstruct.WMI.Length > 0 Then SourceSend(devname, "WMI", "(" & tmpstruct.WMI & ")" & TmpWMIOUtput)

    End Sub
    Private Sub LoadSourceO(ByVal devname As String)
        '------------------------------------------------------------------------------------------------
        ' This routine loads the source information.  This is the standard we will be measuring our
        ' remote devices to.
        '------------------------------------------------------------------------------------------------
        If tmpstruct.SPLevels Is Nothing Then tmpstruct.SPLevels = ""
        If tmpstruct.OSVersion Is Nothing Then tmpstruct.OSVersion = ""
        If tmpstruct.Cpu Is Nothing Then tmpstruct.Cpu = ""
        If tmpstruct.PartSizes Is Nothing Then tmpstruct.PartSizes = ""
        If tmpstruct.Programs Is Nothing Then tmpstruct.Programs = ""
        If tmpstruct.RAM Is Nothing Then tmpstruct.RAM = ""
        If tmpstruct.Service Is Nothing Then tmpstruct.Service = ""
        If tmpstruct.volumes Is Nothing Then tmpstruct.volumes = ""


        If tmpstruct.Cpu.Length > 0 Then
            RaiseEvent MsgStatus(devname & ControlChars.Tab & "Source" & ControlChars.Tab & "CPU" & ControlChars.Tab & tmpstruct.Cpu, Taskid)
        End If


        If tmpstruct.OSVersion.Length > 0 Then
            RaiseEvent MsgStatus(devname & ControlChars.Tab & "Source" & ControlChars.Tab & "OS" & ControlChars.Tab & tmpstruct.OSVersion, Taskid)
        End If


        If tmpstruct.SPLevels.Length > 0 Then
            RaiseEvent MsgStatus(devname & ControlChars.Tab & "Source" & ControlChars.Tab & "SERVICEPACKS" & ControlChars.Tab & tmpstruct.SPLevels, Taskid)
        End If


        If tmpstruct.RAM.Length > 0 Then
            RaiseEvent MsgStatus(devname & ControlChars.Tab & "Source" & ControlChars.Tab & "RAM" & ControlChars.Tab & tmpstruct.RAM, Taskid)
        End If


        If tmpstruct.Programs.Length > 0 Then
            RaiseEvent MsgStatus(devname & ControlChars.Tab & "Source" & ControlChars.Tab & "PROGRAMS" & ControlChars.Tab & tmpstruct.Programs, Taskid)
        End If


        If tmpstruct.volumes.Length > 0 Then
            RaiseEvent MsgStatus(devname & ControlChars.Tab & "Source" & ControlChars.Tab & "VOLUMES" & ControlChars.Tab & tmpstruct.volumes, Taskid)
        End If


        If tmpstruct.PartSizes.Length > 0 Then
            RaiseEvent MsgStatus(devname & ControlChars.Tab & "Source" & ControlChars.Tab & "PARTITIONS" & ControlChars.Tab & tmpstruct.PartSizes, Taskid)
        End If


        If tmpstruct.Service.Length > 0 Then
            RaiseEvent MsgStatus(devname & ControlChars.Tab & "Source" & ControlChars.Tab & "SERVICE" & ControlChars.Tab & tmpstruct.Service, Taskid)
        End If
    End Sub
    Private Function GetNearestSP(ByVal sp As String) As String
        '--------------------------------------------------------------------------------------------
        ' Get the nearest service pack to the pack supplied by the param list
        '--------------------------------------------------------------------------------------------
        If sourceStruct.SPLevels.Length > 0 Then
            If InStr(sourceStruct.SPLevels, vbTab) = 0 Then
                If InStr(sp.ToUpper, "SERVICE PACK") > 0 Then
                    If InStr(sourceStruct.SPLevels.ToUpper, "SERVICE PACK") > 0 Then
                        Return sourceStruct.SPLevels
                    Else

                    End If
                Else
                    Return sp & " not found"
                End If
            Else
            End If
        Else
            Return "Patches not found"
        End If


    End Function
    Private Function issPinSource_Old(ByVal sp As String) As Boolean
        '-----------------------------------------------------------------------
        ' This routine checks that the service pack value in the param list
        ' is installed on the remote device
        '------------------------------------------------------------------------
        If sourceStruct.SPLevels.Length > 0 Then
            If InStr(sourceStruct.SPLevels, vbTab) = 0 Then
                If sourceStruct.SPLevels.ToUpper <> sp.ToUpper Then
                    Return False
                Else
                    Return True
                End If
            Else
                Dim tarr() As String = sourceStruct.SPLevels.Split(vbTab)
                Dim i As Integer
                For i = 0 To tarr.Length - 1
                    If tarr(i).ToUpper <> sp.ToUpper Then
                        Return False
                    End If

                Next
                Return True
            End If

        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Exact match, ignoring case, of sp against the device's hotfix and service pack list, with no
    ''' trimming. An empty device list always gives False.
    ''' </summary>
    Private Function issPinSource(ByVal sp As String) As Boolean
        '-----------------------------------------------------------------------
        ' This routine checks that the service pack value in the param list
        ' is installed on the remote device
        '------------------------------------------------------------------------
        If sourceStruct.SPLevels.Length > 0 Then
            If InStr(sourceStruct.SPLevels, vbTab) = 0 Then
                If sourceStruct.SPLevels.ToUpper <> sp.ToUpper Then
                    Return False
                Else
                    Return True
                End If
            Else
                Dim tarr() As String = sourceStruct.SPLevels.Split(vbTab)
                Dim i As Integer
                For i = 0 To tarr.Length - 1
                    If tarr(i).ToUpper = sp.ToUpper Then Return True
                Next
                Return False
            End If

        Else
            Return False
        End If
    End Function
    Private Function isWMIinSource(ByVal sp As String) As Boolean

        If sourceStruct.WMI.Length > 0 Then
            If InStr(sourceStruct.WMI, vbTab) = 0 Then
                If sourceStruct.WMI.ToUpper <> sp.ToUpper Then
                    Return False
                Else
                    Return True
                End If
            Else
                Dim tarr() As String = sourceStruct.WMI.Split(vbTab)
                Dim i As Integer
                For i = 0 To tarr.Length - 1
                    If Trim(tarr(i).ToUpper) = Trim(sp.ToUpper) Then Return True
                Next
                Return False
            End If

        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Matches against service display names, ignoring case. In the list case, surrounding spaces
    ''' are trimmed as well.
    ''' </summary>
    Private Function isservinSource(ByVal sp As String) As Boolean
        '----------------------------------------------------------------------------
        ' This routine checks to see if the service in the param list is instaled
        ' on the remote device
        '----------------------------------------------------------------------------
        If sourceStruct.Service.Length > 0 Then
            If InStr(sourceStruct.Service, vbTab) = 0 Then
                If sourceStruct.Service.ToUpper <> sp.ToUpper Then
                    Return False
                Else
                    Return True
                End If
            Else
                Dim tarr() As String = sourceStruct.Service.Split(vbTab)
                Dim i As Integer
                For i = 0 To tarr.Length - 1
                    If Trim(tarr(i).ToUpper) = Trim(sp.ToUpper) Then
                        Return True


                    End If

                Next
                Return False
            End If

        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' sp is one file entry such as "0:10GB". The first character is the disk number and the size
    ''' starts at the third character. Returns "OK", the device's entry when the size differs, or a
    ''' message when the disk is absent or the device lists none.
    ''' </summary>
    Private Function IsParinSource(ByVal sp As String) As String
        '-------------------------------------------------------------------------------------
        ' This function checks the partition value in the param list against the
        ' partition sizes found on the device
        ' Sample
        ' 0:10GB
        ' means drive 0 with a size of 10GB
        '-------------------------------------------------------------------------------------
        Try


            Dim tdrive As String
            Dim tsize As String
            Dim tax() As String
            Dim ti As Integer: Dim tsrcdrive As String: Dim tsrcsize As String
            tdrive = Mid(sp, 1, 1)
            tsize = Mid(sp, 3, sp.Length)
            '----------------------------------------------------------------------------------------
            ' We have the drive and size split into separate strings
            '----------------------------------------------------------------------------------------
            If sourceStruct.PartSizes.Length > 0 Then
                If InStr(sourceStruct.PartSizes, vbTab) = 0 Then

                    '-------------------------------------------------------------------------------------
                    ' there is only one partition listed
                    '-------------------------------------------------------------------------------------
                    tsrcdrive = Mid(sourceStruct.PartSizes, 1, 1)
                    tsrcsize = Mid(sourceStruct.PartSizes, 3, sourceStruct.PartSizes.Length)
                    If tdrive.ToUpper = tsrcdrive.ToUpper Then
                        If tsrcsize.ToUpper = tsize.ToUpper Then Return "OK"
                        Return tsrcdrive & ":" & tsrcsize

                    Else
                        Return "Volume " & tdrive & " not found"
                    End If
                Else


                    tax = sourceStruct.PartSizes.Split(vbTab)
                    For ti = 0 To tax.Length - 1
                        ' The first device entry with the same disk number decides. Later entries
                        ' with that number are not examined.
                        If Mid(tax(ti), 1, 1).ToUpper = Mid(sp, 1, 1).ToUpper Then
                            Dim tc1 As String = Mid(tax(ti), 3, tax(ti).Length)
                            Dim tc2 As String = tsize
                            ' Exact comparison here, case included.
                            If tc1 <> tc2 Then Return tax(ti)
                            Return "OK"
                        End If

                    Next
                    Return "Volume " & tdrive & " not found"
                End If
            Else
                Return "No partition found"
            End If
        Catch ex As Exception
            Return "Error " & ex.Message
        End Try

    End Function
    Private Function isParinSourceO(ByVal sp As String) As String
        If sourceStruct.PartSizes.Length > 0 Then
            If InStr(sourceStruct.PartSizes, vbTab) = 0 Then
                If sourceStruct.PartSizes.ToUpper <> sp.ToUpper Then
                    Return False
                Else
                    Return True
                End If
            Else
                Dim tarr() As String = sourceStruct.PartSizes.Split(vbTab)
                Dim i As Integer
                For i = 0 To tarr.Length - 1
                    If tarr(i).ToUpper = sp.ToUpper Then
                        Return True

                    End If
                Next
                Return False
            End If

        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Matches against the program display names from ShowProgs, ignoring case. In the list case,
    ''' surrounding spaces are trimmed as well.
    ''' </summary>
    Private Function isProginSource(ByVal sp As String) As Boolean
        If sourceStruct.Programs.Length > 0 Then
            If InStr(sourceStruct.Programs, vbTab) = 0 Then
                If sourceStruct.Programs.ToUpper <> sp.ToUpper Then
                    Return False
                Else
                    Return True

                End If
            Else
                Dim tarr() As String = sourceStruct.Programs.Split(vbTab)
                Dim i As Integer
                For i = 0 To tarr.Length - 1
                    If Trim(tarr(i).ToUpper) = Trim(sp.ToUpper) Then
                        Return True

                    End If
                Next
                Return False
            End If

        Else
            Return False
        End If

    End Function
    Private Function GetSvolfromS(ByVal sp As String) As String
        '-----------------------------------------------------------------------------------------------
        ' This routine gets the source string that corresponds with the remote string in the param list
        ' Ex.:  Source has C and D in it.  Remote has C.  Return the source version of C
        '-----------------------------------------------------------------------------------------------

        Dim tdrive As String
        tdrive = Mid(sp, 1, 1)
        If sourceStruct.volumes.Length > 0 Then
            If InStr(sourceStruct.volumes, vbTab) = 0 Then
                If Mid(sourceStruct.volumes.ToUpper, 1, 1) <> tdrive.ToUpper Then

                    Return ""
                Else

                    Return sourceStruct.volumes
                End If
            Else
                Dim tarr() As String = sourceStruct.volumes.Split(vbTab)
                Dim i As Integer: Dim j As String
                Dim ssdrive As String
                ssdrive = Mid(sp, 1, 1)
                For i = 0 To tarr.Length - 1
                    j = Mid(tarr(i), 1, 1)

                    If j.ToUpper = ssdrive.ToUpper Then
                        Return tarr(i)
                    End If
                Next
                Return ""

            End If

        Else
            Return ""
        End If

    End Function
    ''' <summary>
    ''' sp is one file entry such as "C:80.0 GB". The drive letter is the first character and the
    ''' size text, starting at the third, must match GetVolumes' text. Returns "OK", the device's
    ''' entry when the size differs, or a message.
    ''' </summary>
    Private Function isVolinSource(ByVal sp As String) As String
        '-------------------------------------------------------------------------------------------------------
        ' This routine checks to see if a volume is located on the remote computer.
        '-------------------------------------------------------------------------------------------------------
        Try


            Dim tdrive, tax() As String, ti As Integer, ts2 As String: Dim tsrcdrive, tsrcsize As String

            tdrive = Mid(sp, 1, 1)
            ts2 = Mid(sp, 3, sp.Length)
            If sourceStruct.volumes.Length > 0 Then
                '------------------------------------------------------------------------------------------------------
                ' See if the drive is in the source list
                '------------------------------------------------------------------------------------------------------
                If InStr(sourceStruct.volumes, vbTab) = 0 Then

                    tsrcdrive = Mid(sourceStruct.volumes, 1, 1)
                    tsrcsize = Mid(sourceStruct.volumes, 3, sourceStruct.volumes.Length)
                    If tdrive.ToUpper = tsrcdrive.ToUpper Then
                        If tsrcsize.ToUpper = ts2.ToUpper Then Return "OK"
                        Return tsrcdrive & ":" & tsrcsize

                    Else
                        Return "Volume " & tdrive & " not found"
                    End If
                Else
                    tax = sourceStruct.volumes.Split(vbTab)
                    For ti = 0 To tax.Length - 1
                        If Mid(tax(ti), 1, 1).ToUpper = Mid(sp, 1, 1).ToUpper Then
                            Dim t1 As String = Mid(tax(ti), 3, tax(ti).Length)
                            Dim t2 As String = ts2
                            ' Exact comparison here, case included.
                            If t1 <> t2 Then Return tax(ti)
                            Return "OK"
                        End If
                    Next
                    Return "Volume " & tdrive & " not found"
                End If
            Else
                Return "No drives found"
            End If
        Catch ex As Exception
            Return "Error " & ex.Message
        End Try

    End Function
    ''' <summary>
    ''' Collects the requested items from one device into sourceStruct, then compares them with
    ''' tmpstruct and raises one event per checked value. Every field is cleared first so nothing
    ''' from the previous device carries over. Only items that have a value in the file are queried.
    ''' </summary>
    Private Sub GetSourceinfo(ByVal devname As String)
        '-------------------------------------------------------------------------------------------------
        ' get the information on the device and send it to the listbox
        '-------------------------------------------------------------------------------------------------
        sourceStruct.PrimarySearchDev = String.Empty
        sourceStruct.OSVersion = String.Empty
        sourceStruct.Cpu = String.Empty
        sourceStruct.PartSizes = String.Empty
        sourceStruct.Programs = String.Empty
        sourceStruct.RAM = String.Empty
        sourceStruct.volumes = String.Empty
        sourceStruct.Service = String.Empty
        sourceStruct.SPLevels = String.Empty
        sourceStruct.WMI = String.Empty

        sourceStruct.PrimarySearchDev = devname
        '---------------------------------------------------------------------------------------------
        ' populate only the info that was requested
        '---------------------------------------------------------------------------------------------
        If tmpstruct.OSVersion.Length > 0 Then sourceStruct.OSVersion = GetOS(devname)


        ' Hotfix subkey names and the CSDVersion text go into one tab list, hotfixes first, so a
        ' SERVICEPACKS entry in the file may name either. A failed hotfix read gives an empty
        ' string and leaves only the service pack. A missing CSDVersion gives Nothing, which is
        ' turned into "" here. A registry error from ShowServicePack adds "N/A" as an entry.
        If tmpstruct.SPLevels.Length > 0 Then
            Dim hf As String = GetHotfixes(devname)
            If hf Is Nothing Then hf = ""
            Dim servpk As String = ShowServicePack(devname)
            If servpk Is Nothing Then servpk = ""
            If hf.Length > 0 Then sourceStruct.SPLevels = hf
            If sourceStruct.SPLevels Is Nothing Then sourceStruct.SPLevels = ""
            If servpk.Length > 0 Then
                If sourceStruct.SPLevels.Length > 0 Then
                    sourceStruct.SPLevels = sourceStruct.SPLevels & vbTab & servpk
                Else
                    sourceStruct.SPLevels = servpk
                End If
            End If
        End If


        If tmpstruct.Cpu.Length > 0 Then sourceStruct.Cpu = getCPU(devname)

        If tmpstruct.RAM.Length > 0 Then sourceStruct.RAM = getRam(devname)


        If tmpstruct.PartSizes.Length > 0 Then sourceStruct.PartSizes = GetParts(devname)


        If tmpstruct.Programs.Length > 0 Then sourceStruct.Programs = ShowProgs(devname)


        If tmpstruct.volumes.Length > 0 Then sourceStruct.volumes = GetVolumes(devname)


        If tmpstruct.Service.Length > 0 Then sourceStruct.Service = Showservs(devname)
        ' Only the spec is copied here. The WMI queries run in the comparison below, against both
        ' the reference device and this one.
        If tmpstruct.WMI.Length > 0 Then
            sourceStruct.WMI = tmpstruct.WMI

        End If
        '-------------------------------------------------------------------------------------------------
        ' now that we have the old information, get the new and do the comparisons
        '-------------------------------------------------------------------------------------------------
        If tmpstruct.OSVersion.Length > 0 Then
            If InStr(tmpstruct.OSVersion, vbTab) = 0 Then
                If tmpstruct.OSVersion.ToUpper <> sourceStruct.OSVersion.ToUpper Then

                    ' The status text is "Different " with a trailing space in the OS results, and
                    ' "OK " in the CPU result below. Anything matching status text exactly sees
                    ' these as separate values.
                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "Different " & ControlChars.Tab & "OS" & ControlChars.Tab & sourceStruct.OSVersion & ControlChars.Tab & tmpstruct.OSVersion, Taskid)

                Else
                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "OS" & ControlChars.Tab & sourceStruct.OSVersion & ControlChars.Tab & tmpstruct.OSVersion, Taskid)
                End If
            Else


                ' A tab list in the OS setting is a set of accepted values, and an exact match
                ' with any of them, ignoring case, is OK.
                Dim tarr() As String = tmpstruct.OSVersion.Split(vbTab)
                Dim tb As Boolean = False
                Dim i As Integer
                For i = 0 To tarr.Length - 1
                    If sourceStruct.OSVersion.ToUpper = tarr(i).ToUpper Then tb = True

                Next
                If tb = False Then

                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "Different " & ControlChars.Tab & "OS" & ControlChars.Tab & sourceStruct.OSVersion & ControlChars.Tab & tmpstruct.OSVersion, Taskid)
                Else

                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "OS" & ControlChars.Tab & sourceStruct.OSVersion & ControlChars.Tab & tmpstruct.OSVersion, Taskid)
                End If

            End If

        End If


        If tmpstruct.SPLevels Is Nothing Then tmpstruct.SPLevels = ""
        If tmpstruct.SPLevels.Length > 0 Then
            Dim nearestsp As String = GetNearestSP(tmpstruct.SPLevels)
            ' A single SERVICEPACKS value is checked as one name. A tab list checks each name
            ' separately and raises one event for each.
            If InStr(tmpstruct.SPLevels, vbTab) = 0 Then
                '-------------------------------------------------------------------------
                ' one service pack value submitted
                '-------------------------------------------------------------------------
                If Not issPinSource(tmpstruct.SPLevels) Then


                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "Missing" & ControlChars.Tab & "SERVICEPACKS" & ControlChars.Tab & "-" & ControlChars.Tab & tmpstruct.SPLevels, Taskid)

                Else
                    nearestsp = tmpstruct.SPLevels

                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "SERVICEPACKS" & ControlChars.Tab & nearestsp & ControlChars.Tab & tmpstruct.SPLevels, Taskid)


                End If

            Else
                '---------------------------------------------------------------------------------
                ' list of service pack values submitted
                '---------------------------------------------------------------------------------
                Dim tarr() As String = tmpstruct.SPLevels.Split(vbTab)
                Dim i As Integer
                For i = 0 To tarr.Length - 1
                    If Not issPinSource(tarr(i)) Then

                        RaiseEvent MsgStatus(devname & ControlChars.Tab & "Missing" & ControlChars.Tab & "SERVICEPACKS" & ControlChars.Tab & "-" & ControlChars.Tab & tarr(i), Taskid)
                    Else

                        RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "SERVICEPACKS" & ControlChars.Tab & tarr(i) & ControlChars.Tab & tarr(i), Taskid)
                    End If

                Next
            End If
        End If


        If tmpstruct.Cpu Is Nothing Then tmpstruct.Cpu = ""
        If tmpstruct.Cpu.Length > 0 Then
            ' CPU and RAM are compared exactly, case included, against the text getCPU and getRam
            ' build. The file's RAM value has to match getRam's format, leading space included.
            If tmpstruct.Cpu <> sourceStruct.Cpu Then

                RaiseEvent MsgStatus(devname & ControlChars.Tab & "Different" & ControlChars.Tab & "CPU" & ControlChars.Tab & sourceStruct.Cpu & ControlChars.Tab & tmpstruct.Cpu, Taskid)
            Else

                RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK " & ControlChars.Tab & "CPU" & ControlChars.Tab & sourceStruct.Cpu & ControlChars.Tab & tmpstruct.Cpu, Taskid)
            End If
        End If


        If tmpstruct.RAM Is Nothing Then tmpstruct.RAM = ""
        If tmpstruct.RAM.Length > 0 Then
            If tmpstruct.RAM <> sourceStruct.RAM Then

                RaiseEvent MsgStatus(devname & ControlChars.Tab & "Different" & ControlChars.Tab & "RAM" & ControlChars.Tab & sourceStruct.RAM & ControlChars.Tab & tmpstruct.RAM, Taskid)
            Else

                RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "RAM" & ControlChars.Tab & sourceStruct.RAM & ControlChars.Tab & tmpstruct.RAM, Taskid)
            End If
        End If


        If tmpstruct.Programs Is Nothing Then tmpstruct.Programs = ""
        If tmpstruct.Programs.Length > 0 Then
            If InStr(tmpstruct.Programs, vbTab) = 0 Then


                ' With only one program in the file, only a missing program raises an event and a
                ' found one is not reported. The list form below reports both.
                If Not isProginSource(tmpstruct.Programs) Then

                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "Missing" & ControlChars.Tab & "PROGRAMS" & ControlChars.Tab & "-" & ControlChars.Tab & tmpstruct.Programs, Taskid)

                End If
            Else
                Dim tarr() As String = tmpstruct.Programs.Split(vbTab)
                Dim i As Integer
                For i = 0 To tarr.Length - 1
                    If Not isProginSource(tarr(i)) Then

                        ' The device column reads "Not found" here, where the single-program case
                        ' writes "-".
                        RaiseEvent MsgStatus(devname & ControlChars.Tab & "Missing" & ControlChars.Tab & "PROGRAMS" & ControlChars.Tab & "Not found" & ControlChars.Tab & tarr(i), Taskid)

                    Else

                        RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "PROGRAMS" & ControlChars.Tab & tarr(i) & ControlChars.Tab & tarr(i), Taskid)

                    End If

                Next
            End If

        End If


        If tmpstruct.volumes Is Nothing Then tmpstruct.volumes = ""
        If tmpstruct.volumes.Length > 0 Then
            If InStr(tmpstruct.volumes, vbTab) = 0 Then
                '--------------------------------------------------------------------------------------
                ' only one volume specified
                '--------------------------------------------------------------------------------------

                Dim tproblem As String = isVolinSource(tmpstruct.volumes)
                ' isVolinSource returns "OK", the device's entry for that drive when the size
                ' differs, or a not-found or error message. Anything but "OK" is reported as
                ' Different with that text in the device column.
                If tproblem.ToUpper = "OK" Then

                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "VOLUMES" & ControlChars.Tab & tmpstruct.volumes & ControlChars.Tab & tmpstruct.volumes, Taskid)
                Else
                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "Different" & ControlChars.Tab & "VOLUMES" & ControlChars.Tab & tproblem & ControlChars.Tab & tmpstruct.volumes, Taskid)
                End If
            Else

                Dim tarr1() As String = tmpstruct.volumes.Split(vbTab)
                Dim tarr2() As String = sourceStruct.volumes.Split(vbTab)
                Dim ti As String
                Dim i As Integer
                ' Each file entry is looked up by drive letter, so drives present only on the
                ' device are never reported.
                For i = 0 To tarr1.Length - 1
                    ti = isVolinSource(tarr1(i))
                    If ti.ToUpper = "OK" Then

                        RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "VOLUMES" & ControlChars.Tab & tarr1(i) & ControlChars.Tab & tarr1(i), Taskid)
                    Else

                        RaiseEvent MsgStatus(devname & ControlChars.Tab & "Different" & ControlChars.Tab & "VOLUMES" & ControlChars.Tab & ti & ControlChars.Tab & tarr1(i), Taskid)
                    End If
                Next
            End If

        End If

        If tmpstruct.PartSizes Is Nothing Then tmpstruct.PartSizes = ""
        If tmpstruct.PartSizes.Length > 0 Then


            If InStr(tmpstruct.PartSizes, vbTab) = 0 Then
                '------------------------------------------------------------------------------------
                ' one partition specified
                '------------------------------------------------------------------------------------
                Dim tproblem As String = IsParinSource(tmpstruct.PartSizes)
                If tproblem.ToUpper = "OK" Then

                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "PARTITIONS" & ControlChars.Tab & tmpstruct.PartSizes & ControlChars.Tab & tmpstruct.PartSizes, Taskid)
                Else

                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "Different" & ControlChars.Tab & "PARTITIONS" & ControlChars.Tab & tproblem & ControlChars.Tab & tmpstruct.PartSizes, Taskid)

                End If
            Else
                '------------------------------------------------------------------------------
                ' multiple partitions specified
                '------------------------------------------------------------------------------
                Dim tarr1() As String = tmpstruct.PartSizes.Split(vbTab)
                Dim tarr2() As String = sourceStruct.PartSizes.Split(vbTab)
                Dim tl As Integer
                Dim tpro As String
                ' Each file entry is looked up by disk number, so disks present only on the device
                ' are never reported.
                For tl = 0 To tarr1.Length - 1
                    tpro = IsParinSource(tarr1(tl))
                    If tpro.ToUpper = "OK" Then

                        RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "PARTITIONS" & ControlChars.Tab & tarr1(tl) & ControlChars.Tab & tarr1(tl), Taskid)
                    Else

                        RaiseEvent MsgStatus(devname & ControlChars.Tab & "Different" & ControlChars.Tab & "PARTITIONS" & ControlChars.Tab & tpro & ControlChars.Tab & tarr1(tl), Taskid)
                    End If
                Next
            End If

        End If

        If tmpstruct.Service Is Nothing Then tmpstruct.Service = ""
        If tmpstruct.Service.Length > 0 Then
            If InStr(tmpstruct.Service, vbTab) = 0 Then

                If Not isservinSource(tmpstruct.Service) Then

                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "Not installed" & ControlChars.Tab & "SERVICE" & ControlChars.Tab & "N/A" & ControlChars.Tab & tmpstruct.Service, Taskid)

                Else

                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "SERVICE" & ControlChars.Tab & tmpstruct.Service & ControlChars.Tab & tmpstruct.Service, Taskid)
                End If
            Else
                Dim tarr() As String = tmpstruct.Service.Split(vbTab)
                Dim i As Integer
                For i = 0 To tarr.Length - 1
                    If Not isservinSource(tarr(i)) Then

                        RaiseEvent MsgStatus(devname & ControlChars.Tab & "Not installed" & ControlChars.Tab & "SERVICE" & ControlChars.Tab & "N/A" & ControlChars.Tab & tarr(i), Taskid)

                    Else

                        RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "SERVICE" & ControlChars.Tab & tarr(i) & ControlChars.Tab & tarr(i), Taskid)

                    End If
                Next
            End If
        End If


        If tmpstruct.WMI Is Nothing Then tmpstruct.WMI = ""
        If tmpstruct.WMI.Length > 0 Then
            If InStr(tmpstruct.WMI, vbTab) = 0 Then

                ' The reference device is queried again for every device checked and for every WMI
                ' entry, so its current value is compared, not a stored one. TmpWMIOUtput keeps
                ' only the last reference result. Error and syntax messages come back from GetWMI
                ' as text and are compared like values.
                TmpWMIOUtput = GetWMI(tmpstruct.PrimarySearchDev, tmpstruct.WMI)
                Dim tmpwmi As String = GetWMI(devname, tmpstruct.WMI)
                If tmpwmi.ToUpper <> TmpWMIOUtput.ToUpper Then

                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "Different" & ControlChars.Tab & "WMI" & ControlChars.Tab & tmpwmi & ControlChars.Tab & TmpWMIOUtput, Taskid)
                Else

                    RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "WMI" & ControlChars.Tab & tmpwmi & ControlChars.Tab & TmpWMIOUtput, Taskid)
                End If
            Else
                Dim tarr() As String = tmpstruct.WMI.Split(vbTab)
                Dim i As Integer
                For i = 0 To tarr.Length - 1
                    TmpWMIOUtput = GetWMI(tmpstruct.PrimarySearchDev, tarr(i))
                    Dim ct As String = GetWMI(devname, tarr(i))
                    If ct.ToUpper <> TmpWMIOUtput.ToUpper Then

                        RaiseEvent MsgStatus(devname & ControlChars.Tab & "Different" & ControlChars.Tab & "WMI" & ControlChars.Tab & ct & ControlChars.Tab & TmpWMIOUtput, Taskid)
                    Else

                        RaiseEvent MsgStatus(devname & ControlChars.Tab & "OK" & ControlChars.Tab & "WMI" & ControlChars.Tab & ct & ControlChars.Tab & TmpWMIOUtput, Taskid)
                    End If
                Next
            End If
        End If
    End Sub

End Class
