' Collects hardware, OS and password-age details for network computers and raises them to the
' caller as events, one event per computer or per WMI instance. A device name or a directory path
' comes in through GetCompInfoByDev, GetCompInfoByOu or the device-available handler, and all of
' them funnel into GetCompInfo. GetCompInfo reads one WMI property at a time through GetWMIData
' and formats the results into comma-separated columns. An optional exclusion list, loaded by
' LoadExclusions into DevExcl and UseExcl, is checked before any device is queried. DOWMIQuery is
' a separate path that returns arbitrary properties of one WMI class as tab-separated rows.
Imports System.Management
Imports System.Threading
Imports System.DirectoryServices
Imports System.Drawing
Public Class CompSysInfo
#Region "Events"
    ''' <summary>
    ''' Carries one formatted row per computer; when WMI cannot be reached, Memory holds the error
    ''' text and the other detail fields are empty strings.
    ''' </summary>
    Public Event ShowCompData(ByVal Devname As String, ByVal Location As String, ByVal Memory As String, ByVal Cpus As String, ByVal CPUCOUnt As String, ByVal OSVer As String, ByVal SPVer As String, ByVal Drivesinfo As String, ByVal Volsinfo As String, ByVal Sersnum As String, ByVal pwdage As String, ByVal showpwdage As Boolean, ByVal mytasknmber As Integer)
    ''' <summary>
    ''' Carries either a tab-separated header (istitle True), one tab-separated data row per
    ''' instance, or an exception message in p1.
    ''' </summary>
    Public Event ShowData1(ByVal Devname As String, ByVal NumberOfProps As Integer, ByVal tasknumber As Integer, ByVal p1 As Object, ByVal istitle As Boolean)
    Private WithEvents devavail As isDevAvailable
#End Region
    ''' <summary>
    ''' Decremented by the device-available handler each time a device check finishes, whether or
    ''' not the device answered.
    ''' </summary>
    Private ThreadCount As Integer
    ''' <summary>
    ''' Upper-cased, trimmed device names read from the exclusion file; stays Nothing until a
    ''' non-empty file has been read.
    ''' </summary>
    Private DevExcl() As String
    Private UseExcl As Boolean = False

#Region "Private_Functions"
    ''' <summary>
    ''' Compares names case-insensitively. When no list is loaded, DevExcl.Length throws on Nothing
    ''' and the Catch turns that into False.
    ''' </summary>
    Private Function IsInList(ByVal Dname As String) As Boolean
        Dim ct As Integer
        Try
            For ct = 0 To DevExcl.Length - 1
                If DevExcl(ct).ToUpper = Dname.ToUpper Then Return True
            Next
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Reads one device name per line, grows DevExcl by one slot for each line, and sets UseExcl
    ''' only if at least one line was read. A missing file turns exclusions off. DevExcl is not
    ''' cleared first, so a second call appends to the existing list. Read errors are swallowed and
    ''' leave UseExcl unchanged.
    ''' </summary>
    Public Sub LoadExclusions()
        Dim ExcFile As String = GLobals.DefDir & "mexclude.cfg"
        If Not System.IO.File.Exists(ExcFile) Then
            UseExcl = False
            Exit Sub
        End If
        Try
            Dim strem As New System.IO.StreamReader(ExcFile)
            Dim evalue As String
            Dim lCt As Integer
            evalue = strem.ReadLine
            Do While Not evalue Is Nothing
                If DevExcl Is Nothing Then
                    ReDim DevExcl(0)
                    DevExcl(0) = Trim$(evalue.ToUpper)
                Else
                    ReDim Preserve DevExcl(DevExcl.Length)
                    DevExcl(DevExcl.Length - 1) = Trim$(evalue.ToUpper)
                End If
                evalue = strem.ReadLine
            Loop
            strem.Close()
            If Not DevExcl Is Nothing Then
                UseExcl = True
            Else
                UseExcl = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs the full query only for a device that answered, but logs completion and decrements
    ''' ThreadCount in both cases, so the count falls once per device checked.
    ''' </summary>
    Private Sub devavail_DeviceAvailable(ByVal Device As String, ByVal Location As String, ByVal showpw As Boolean, ByVal MyTask As Integer, ByVal IsAvail As Boolean) Handles devavail.DeviceAvailable
        If IsAvail Then
            GLobals.AddTaskinfo(MyTask, "Processing " & Device)
            GetCompInfo(Device, Location, showpw, MyTask)
        End If
        GLobals.AddTaskinfo(MyTask, "completed for " & Device)
        ThreadCount = ThreadCount - 1
    End Sub

    ''' <summary>
    ''' Returns String.Empty when the DBICMP lookup throws, so callers can test Length instead of
    ''' catching.
    ''' </summary>
    Private Function GetHostIP(ByVal Dev As String) As String
        Try
            Dim ip As New DBICMP
            Dim str As String
            str = ip.IPFromHostName(Dev)
            Return str
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Treats a device as reachable only when the ping output contains "REPLY FROM" in any letter
    ''' case. An empty address, or any exception, gives False without a ping.
    ''' </summary>
    Public Function IsAvail(ByVal ipaddress As String) As Boolean
        If ipaddress.Length = 0 Then Return False
        Try
            Dim p As New DBICMP
            Dim pngstr As String = p.Ping(ipaddress, DefaultTTL, DefaultTout)
            If InStr(pngstr.ToUpper, "REPLY FROM") > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region
#Region "Public_WMI"
    ''' <summary>
    ''' Enumerates every computer account under a directory path and queries each one in turn,
    ''' checking the task status between computers so that a terminating task stops at the next
    ''' entry. Any exception ends the loop silently, leaving the computers already handled reported.
    ''' </summary>
    Public Sub GetCompInfoByOu(ByVal Device As String, ByVal Location As String, ByVal MyTasknumber As Integer)
        ' Device here is the container path, so the exclusion list is matched against the whole
        ' path string.
        If UseExcl AndAlso IsInList(Device) Then Exit Sub
        Try
            Dim myadpath As String
            If InStr(Device.ToUpper, "LDAP://") > 0 Then
                myadpath = Device
            Else
                myadpath = "LDAP://" & Device
            End If
            Using search As New DirectorySearcher(myadpath)
            ' A non-zero page size makes FindAll page through the results, so containers with more
            ' computers than the server's per-query limit are still fully returned.
            search.PageSize = 1000
            search.Filter = "(&(objectCategory=computer)(objectClass=user))"
            search.SearchRoot.Path = myadpath
            Using myresults As SearchResultCollection = search.FindAll
            Dim tmpStr As String
            Dim strcn As String
            Dim ip As String
            If Not myresults Is Nothing Then

                For Each result As DirectoryServices.SearchResult In myresults
                    Using MYTARGET As New System.DirectoryServices.DirectoryEntry(result.Path)
                    ' Drops the first three characters of the relative name, e.g. "CN=PC01"
                    ' becomes "PC01", which is the host name passed to WMI.
                    strcn = Mid(MYTARGET.Name, 4, MYTARGET.Name.Length)
                    ip = GetHostIP(strcn)
                    If GetTaskStatus(MyTasknumber) = TaskStatuses.terminating Then
                        ZAddtolog("Task " & MyTasknumber.ToString & " terminated")
                        ' Leaving through Exit Sub still disposes the entry, the result collection
                        ' and the searcher through their Using blocks.
                        Exit Sub
                    End If
                    AddTaskinfo(MyTasknumber, "Processing " & strcn)
                    ' Passes the container as the location and the entry's own path, so GetPWAge
                    ' can read pwdLastSet from this computer object.
                    GetCompInfo(strcn, Device, True, MyTasknumber, MYTARGET.Path)
                    AddTaskinfo(MyTasknumber, "completed " & strcn)
                    End Using
                Next
            End If
            End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub
    Private Sub DoNothing()
        ' Lets the Windows Forms message loop process pending messages.
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Public Sub GetCompInfoByDev(ByVal Device As String, ByVal Tasknumber As Integer)
        If UseExcl AndAlso IsInList(Device) Then Exit Sub
        ' Password age is turned off here, because there is no directory path; the location comes
        ' from the WinNT parent lookup, or "N/A".
        GetCompInfo(Device, GetLocation(Device), False, Tasknumber)
    End Sub
    Public Sub GetCompInfo(ByVal Device As String, ByVal location As String, ByVal showpw As Boolean, ByVal MyTasknumber As Integer, Optional ByVal fullpath As String = "")
        Try
            ' Repeated here so the list is also honoured when callers invoke this method directly.
            If UseExcl AndAlso IsInList(Device) Then Exit Sub
            If GetTaskStatus(MyTasknumber) = TaskStatuses.terminating Then
                ZAddtolog("Task " & MyTasknumber.ToString & " terminated")
                Exit Sub
            End If
            Dim cpusinf As String
            ' Used as the reachability probe: "N/A" means GetWMIData could not connect or query,
            ' so a single error row is raised and no other properties are fetched. Several
            ' processors come back tab-separated and become comma-separated, e.g. "CPU A,CPU B".
            cpusinf = GetWMIData(Device, "Win32_Processor", "Name")
            cpusinf = Trim(cpusinf)
            cpusinf = cpusinf.Replace(vbTab, ",")
            If cpusinf.ToUpper = "N/A" Then
                RaiseEvent ShowCompData(Device, location, "ERROR:Unable to communicate with WMI", "", "", "", "", "", "", "", "", showpw, MyTasknumber)
                Exit Sub
            End If
            Dim numberofcpus As String
            ' The string result is kept as returned, so a non-numeric value such as "N/A" is
            ' shown as is in the processor-count column.
            numberofcpus = GetWMIData(Device, "Win32_ComputerSystem", "NumberOfProcessors")
            Dim tmpdrsiz As String
            Dim Drivesinfo() As String
            Dim drsizes() As String
            Dim drivcount As Integer
            Dim tmpl As String
            ' Each physical disk becomes "index(size)", e.g. sizes "500107862016" and
            ' "256060514304" give "0(500107862016),1(256060514304)". An empty WMI result still
            ' splits into one empty element and gives "0()".
            tmpdrsiz = GetWMIData(Device, "Win32_DiskDrive", "Size")
            drsizes = tmpdrsiz.Split(vbTab)
            drivcount = drsizes.Length
            tmpdrsiz = String.Empty
            Dim ct As Integer
            For ct = 0 To drivcount - 1
                If tmpdrsiz.Length > 0 Then tmpdrsiz = tmpdrsiz & ","
                tmpdrsiz = tmpdrsiz & ct.ToString & "(" & drsizes(ct) & ")"
            Next
            Dim VolInf As String
            Dim VolNames() As String
            Dim VolSizes() As String
            Dim VolCount As Integer
            ' Volume captions and sizes come from two separate queries and are paired by position.
            ' Volumes with no size value, such as empty removable drives, show "N/A" from
            ' ObjToString, e.g. "C:(255953203200),D:(N/A)". If the caption list is shorter, the
            ' index fails, the outer Catch swallows it, and no row is raised.
            VolInf = GetWMIData(Device, "Win32_LogicalDisk", "Caption")
            VolNames = VolInf.Split(vbTab)
            VolInf = GetWMIData(Device, "Win32_LogicalDisk", "Size")
            VolSizes = VolInf.Split(vbTab)
            VolInf = String.Empty
            For ct = 0 To VolSizes.Length - 1
                If VolInf.Length > 0 Then VolInf = VolInf & ","
                VolInf = VolInf & VolNames(ct) & "(" & VolSizes(ct) & ")"
            Next
            Dim MEmory As String
            MEmory = GetWMIData(Device, "Win32_ComputerSystem", "TotalPhysicalMemory")
            Dim sp As String
            sp = GetWMIData(Device, "Win32_OperatingSystem", "CSDVersion")
            Dim OSname As String
            OSname = GetWMIData(Device, "Win32_OperatingSystem", "Caption")
            Dim serialnumber As String
            serialnumber = GetWMIData(Device, "Win32_OperatingSystem", "SerialNumber")
            Dim dt As String
            dt = String.Empty
            ' Password age can only be read when a directory path to the computer object was
            ' supplied.
            If showpw Then
                dt = GetPWAge(fullpath)
            Else
                dt = "N/A"
            End If

            RaiseEvent ShowCompData(Device, location, MEmory, cpusinf, numberofcpus, OSname, sp, tmpdrsiz, VolInf, serialnumber, dt, showpw, MyTasknumber)
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "NONWMI"
    ''' <summary>
    ''' Reads the computer account's pwdLastSet value and returns it as a local month/day/year date
    ''' with no zero padding. The result is "Never" for zero and "N/A" for any failure, including an
    ''' empty or unreachable path.
    ''' </summary>
    Private Function GetPWAge(ByVal Device As String) As String
        Try
            Dim myadpath As String
            Dim de As DirectoryEntry
            Dim maxPwdAge As ActiveDs.LargeInteger
            myadpath = Device
            If InStr(myadpath.ToUpper, "LDAP://") = 0 Then myadpath = "LDAP://" & myadpath
            de = New DirectoryEntry(myadpath)
            Try
                ' The directory entry is disposed even if the Get call throws; the outer Catch
                ' then returns "N/A".
                maxPwdAge = de.Invoke("Get", New Object() {"pwdLastSet"})
            Finally
                de.Dispose()
            End Try
            Dim mya As Double
            ' Builds the 64-bit value from its two 32-bit halves. Masking LowPart stops a negative
            ' low half from subtracting, e.g. HighPart 1 and LowPart -1 give 4294967296 +
            ' 4294967295 = 8589934591.
            mya = maxPwdAge.HighPart * 4294967296 + (maxPwdAge.LowPart And &HFFFFFFFFL)
            ' Zero means the password has never been set.
            If mya = 0 Then Return "Never"
            Dim myl As Long
            myl = maxPwdAge.HighPart * 4294967296 + (maxPwdAge.LowPart And &HFFFFFFFFL)
            Dim t1 As DateTime
            ' The value counts 100-nanosecond intervals since 1601 UTC, which is the FILETIME form
            ' that FromFileTimeUtc expects.
            t1 = DateTime.FromFileTimeUtc(myl)
            Dim t2 As TimeZone = TimeZone.CurrentTimeZone
            Dim tmp1 As DateTime = t2.ToLocalTime(t1)
            Return tmp1.Month.ToString & "/" & tmp1.Day.ToString & "/" & tmp1.Year.ToString
        Catch ex As Exception
            Return "N/A"
        End Try

    End Function
    ''' <summary>
    ''' Binds through the WinNT provider and returns the ADsPath of the object's parent container,
    ''' or "N/A" if binding fails.
    ''' </summary>
    Private Function GetLocation(ByVal Devname As String) As String
        Try
            Dim comp As ActiveDs.IADsComputer
            comp = GetObject("WinNT://" & Devname)
            Return comp.Parent
        Catch ex As Exception
            Return "N/A"
        End Try
    End Function
#End Region
#Region "WMIFunctions"
    ''' <summary>
    ''' Same logic as GetWMIData, exposed publicly.
    ''' </summary>
    Public Function GetWMIData2(ByVal DevName As String, ByVal ClassName As String, ByVal Prop As String) As String
        Dim strName As String
        Dim strPass As String

        Dim connOptions As New ConnectionOptions
        Dim mscope As ManagementScope
        If WMIGlobals.UseAuthentication Then
            Try
                strName = WMIGlobals.UserName
                strPass = WMIGlobals.UserPass
                connOptions.Username = strName
                connOptions.Password = WMIGlobals.Userpass
                connOptions.Timeout = New TimeSpan(120)
                mscope = New ManagementScope("\\" & DevName & "\root\cimv2", connOptions)
                ' WMI refuses explicit credentials on a local connection, so Connect is called
                ' only for remote machines; the local scope connects on first use.
                If Not (GLobals.MyMachineName = DevName) Then
                    mscope.Connect()
                End If
            Catch ex As Exception
                Return "N/A"
            End Try
        Else
            Try
                strName = "UserName="""
                strPass = "Password="""
                connOptions.Timeout = New TimeSpan(120)
                connOptions.Username = ""
                connOptions.Password = ""
                connOptions.Impersonation = System.Management.ImpersonationLevel.Impersonate
                ' Without authentication the scope has no options and connects as the current user
                ' when the instances are first enumerated.
                mscope = New ManagementScope("\\" & DevName & "\root\cimv2")
            Catch ex As Exception
                Return "N/A"
            End Try

        End If
        Dim myscope As Object = DevName
        Dim ct As Long = 0
        Dim CompareString As String = String.Empty
        Dim MCt As Integer
        Try
        Catch ex As Exception
            Return "N/A"
        End Try

        Try
            Using mc As New ManagementClass(ClassName)
            mc.Scope = mscope
            Using moc As ManagementObjectCollection = mc.GetInstances
            Dim mo As ManagementObject

            ' Appends the matching property from every instance, tab-separated. Two processors
            ' give "Name1<TAB>Name2", no instances give an empty string, and a connection or query
            ' failure gives "N/A", a difference GetCompInfo relies on.
            For Each mo In moc
                For Each p As System.Management.PropertyData In mo.Properties
                    If p.Name.ToUpper = Prop.ToUpper Then
                        If CompareString.Length > 0 Then CompareString = CompareString & vbTab
                        Dim myvar As Object
                        myvar = p.Value
                        If VarType(myvar) <> VariantType.String Then
                            CompareString = CompareString & ObjToString(myvar)
                        Else
                            CompareString = CompareString & myvar
                        End If
                    End If
                Next
                mo.Dispose()
            Next
            Return CompareString
            End Using
            End Using
        Catch ex As Exception
            Return "N/A"
        End Try
    End Function

    ''' <summary>
    ''' Returns one property of every instance of a WMI class on a device as a single tab-separated
    ''' string. Non-string values go through ObjToString, and any failure returns "N/A".
    ''' </summary>
    Private Function GetWMIData(ByVal DevName As String, ByVal ClassName As String, ByVal Prop As String) As String
        Dim strName As String
        Dim strPass As String
        Dim connOptions As New ConnectionOptions
        Dim mscope As ManagementScope
        If WMIGlobals.UseAuthentication Then
            Try
                strName = WMIGlobals.UserName
                strPass = WMIGlobals.UserPass
                connOptions.Username = strName
                connOptions.Password = WMIGlobals.UserPass
                connOptions.Timeout = New TimeSpan(120)
                mscope = New ManagementScope("\\" & DevName & "\root\cimv2", connOptions)
                ' Credentials cannot be used on a local WMI connection, so only remote scopes
                ' connect eagerly here.
                If Not (GLobals.MyMachineName = DevName) Then
                    mscope.Connect()
                End If
            Catch ex As Exception
                Return "N/A"
            End Try
        Else
            Try
                strName = "UserName="""
                strPass = "Password="""
                connOptions.Timeout = New TimeSpan(120)
                connOptions.Username = ""
                connOptions.Password = ""
                connOptions.Impersonation = System.Management.ImpersonationLevel.Impersonate
                mscope = New ManagementScope("\\" & DevName & "\root\cimv2")
            Catch ex As Exception
                Return "N/A"
            End Try

        End If
        Dim myscope As Object = DevName
        Dim ct As Long = 0
        Dim CompareString As String = String.Empty
        Dim MCt As Integer
        Try
        Catch ex As Exception
            Return "N/A"
        End Try

        Try
            Using mc As New ManagementClass(ClassName)
            mc.Scope = mscope
            Using moc As ManagementObjectCollection = mc.GetInstances
            Dim mo As ManagementObject

            ' The property name is matched case-insensitively against each instance's property
            ' list, and each instance is disposed once it has been read. A null value still adds
            ' an element, which ObjToString turns into "N/A".
            For Each mo In moc
                For Each p As System.Management.PropertyData In mo.Properties
                    If p.Name.ToUpper = Prop.ToUpper Then
                        If CompareString.Length > 0 Then CompareString = CompareString & vbTab
                        Dim myvar As Object
                        myvar = p.Value
                        If VarType(myvar) <> VariantType.String Then
                            CompareString = CompareString & ObjToString(myvar)
                        Else
                            CompareString = CompareString & myvar
                        End If
                    End If
                Next
                mo.Dispose()
            Next
            Return CompareString
            End Using
            End Using
        Catch ex As Exception
            Return "N/A"
        End Try
    End Function
    ''' <summary>
    ''' DirectCast on a boxed value only succeeds when the type matches exactly, so only UInt32,
    ''' UInt64 and UInt16 values are converted. Signed integers, doubles and other types fall
    ''' through to "N/A", as does Nothing.
    ''' </summary>
    Public Function ObjToString(ByVal Theval As Object) As String
        If Theval Is Nothing Then Return "N/A"
        Try
            Return DirectCast(Theval, UInt32).ToString
        Catch ex As Exception
        End Try
        Try
            Return DirectCast(Theval, UInt64).ToString
        Catch ex As Exception
        End Try
        Dim ushrtval As UInt16
        Try
            ushrtval = DirectCast(Theval, UInt16)
            Return ushrtval.ToString
        Catch ex As Exception
        End Try
        Return "N/A"
    End Function

    ''' <summary>
    ''' Lists chosen properties for every instance of one WMI class on a device and raises a
    ''' tab-separated row per instance. An optional header row comes first. Any exception is raised
    ''' as a row holding the message.
    ''' </summary>
    Public Sub DOWMIQuery(ByVal Dev As String, ByVal tasknum As Integer, ByVal QueryString As String, ByVal IsFirSt As Boolean)
        Dim pcount As Integer
        Try
            ' QueryString is "Class;Prop1;Prop2...". For example,
            ' "Win32_BIOS;Manufacturer;Version" gives class Win32_BIOS and two properties. Without
            ' a semicolon, InStr returns 0, Mid starts at 1, and the single property name is the
            ' whole string.
            Dim t() As String = QueryString.Split(";")
            Dim ClassName As String = t(0)
            Dim tmpStr As String = Trim(Mid$(QueryString, InStr(QueryString, ";") + 1, QueryString.Length))
            Dim PropList() As String = tmpStr.Split(";")
            pcount = PropList.Length

            Dim obj As Object = GetObject("winmgmts:\\localhost\root\cimv2")
            Dim objd As Object
            Dim vart As String
            Dim cprop As Integer

            ' The header row begins with a "Device" column, e.g.
            ' "Device<TAB>Manufacturer<TAB>Version", so data rows carry one column fewer than the
            ' header.
            If IsFirSt Then
                Dim StrProps As String = "Device"
                For cprop = 0 To PropList.Length - 1
                    StrProps = StrProps & vbTab & PropList(cprop)
                Next
                RaiseEvent ShowData1(Dev, pcount, tasknum, StrProps, True)
            End If
            Dim strName As String
            Dim strPass As String
            Dim connOptions As New ConnectionOptions
            If WMIGlobals.UseAuthentication Then
                Try
                    strName = WMIGlobals.UserName
                    strPass = WMIGlobals.UserPass
                    connOptions.Username = strName
                    connOptions.Password = WMIGlobals.UserPass
                Catch ex As Exception
                End Try
            Else
                Try
                    strName = "UserName="""
                    strPass = "Password="""
                Catch ex As Exception

                    RaiseEvent ShowData1(Dev, pcount, tasknum, ex.Message, False)
                End Try
            End If

            Dim IsWinAcc As Boolean = False
            Dim ws As New ManagementScope("//" & Dev & "/root/cimv2")
            ' Credentials are attached only for remote devices, because local WMI connections
            ' reject them.
            If WMIGlobals.UseAuthentication AndAlso Not (GLobals.MyMachineName = Dev) Then ws.Options = connOptions
            ' Win32_Account returns domain accounts too, so its records are filtered by the
            ' device-name prefix of their Caption.
            If ClassName.ToUpper = "WIN32_ACCOUNT" Then IsWinAcc = True
            Dim qstr As String = "SELECT * FROM " & ClassName
            Dim oq As New System.Management.SelectQuery(qstr)
            Dim objQuery As ObjectQuery = New ObjectQuery(qstr)
            Dim searcher As New ManagementObjectSearcher(ws, oq)
            Dim pval(pcount) As Object
            Dim ct As Integer = 0
            For Each acquiredItem As ManagementBaseObject In searcher.Get()
                Dim keeprecord As Boolean = True
                Dim compstr As String = String.Empty
                If IsWinAcc Then
                    Dim Winname As String = acquiredItem("Caption")
                    ' Keeps only captions that start with the device name, e.g.
                    ' "PC01\Administrator" for device PC01. The first record that does not match
                    ' ends the whole query with Exit Sub, so no later records are reported.
                    If InStr(Winname.ToUpper, Dev.ToUpper) = 1 Then
                        keeprecord = True
                    Else
                        Exit Sub
                    End If
                End If
                For ct = 0 To PropList.Length - 1
                    If keeprecord = False Then Exit For
                    Try
                        Dim scp As String = PropList(ct)
                        ' A property missing from the class throws here and shows as "N/A" in the
                        ' row.
                        pval(ct) = acquiredItem.Item(PropList(ct))
                    Catch ex As Exception
                        pval(ct) = "N/A"
                    End Try
                    objd = VarType(pval(ct))
                    Dim mytype As VariantType
                    mytype = VarType(pval(ct))

                    Dim sder As String = Nothing
                    ' VarType reports unsigned integers as UserDefinedType. Each unsigned width is
                    ' tried in turn, the last successful unboxing wins, and if none succeeds the
                    ' column reads "UDT Type".
                    If mytype = VariantType.UserDefinedType Then
                        Dim usint64val As UInt64
                        Dim usint16val As UInt16
                        Dim usint32val As UInt32
                        Dim numstr As String = String.Empty
                        Try
                            usint64val = DirectCast(pval(ct), UInt64)
                            numstr = usint64val.ToString

                        Catch ex As Exception
                        End Try

                        Try
                            usint16val = DirectCast(pval(ct), UInt16)
                            numstr = usint16val.ToString
                        Catch ex As Exception
                        End Try
                        Try
                            usint32val = DirectCast(pval(ct), UInt32)
                            numstr = usint32val.ToString
                        Catch ex As Exception
                        End Try
                        If numstr.Length = 0 Then
                            sder = "UDT Type"
                        Else
                            sder = numstr
                        End If
                    ElseIf mytype = VariantType.Boolean Then
                        Dim myval As Boolean
                        myval = pval(ct)
                        sder = myval.ToString
                    ElseIf mytype = VariantType.Byte Then
                        ' Str$ keeps a leading space for non-negative numbers, so 5 shows as " 5";
                        ' the same applies in the other Str$ branches.
                        sder = Str$(pval(ct))
                    ElseIf mytype = VariantType.Null Then
                        sder = ""
                    ElseIf mytype = VariantType.Char Then
                        sder = CStr(pval(ct))
                    ElseIf mytype = VariantType.Currency Then
                        sder = pval(ct).ToString
                    ElseIf mytype = VariantType.DataObject Then
                        sder = CStr(pval(ct))
                    ElseIf mytype = VariantType.Decimal Then
                        sder = Str$(pval(ct))
                    ElseIf mytype = VariantType.Double Then
                        sder = Str$(pval(ct))
                    ElseIf mytype = VariantType.Empty OrElse mytype = VariantType.Null Then
                        sder = ""
                    ElseIf mytype = VariantType.Error Then
                        sder = "Error"
                    ElseIf mytype = VariantType.Integer OrElse mytype = VariantType.Long OrElse mytype = VariantType.Short OrElse mytype = VariantType.Single Then
                        sder = Str$(pval(ct))
                    ElseIf mytype = VariantType.Date Then
                        sder = pval(ct).ToString
                    ElseIf mytype = VariantType.String Then
                        sder = CStr(pval(ct))
                    ElseIf mytype = ((VariantType.UserDefinedType + VariantType.Array) And 4294967295) Then
                        Dim ovt5 As Object = ""
                        If IsArray(pval(ct)) Then
                            Dim mptr As Object
                            For Each mptr In pval(ct)
                                If Not (ovt5) Is Nothing Then
                                    Dim tp As String
                                    Try
                                        tp = CStr(mptr)
                                    Catch ex As Exception
                                        Dim firstval As UInt16 = DirectCast(mptr, UInt16)
                                        tp = firstval.ToString
                                    End Try
                                    Try
                                        Dim secondval As UInt16 = DirectCast(mptr, UInt16)
                                        tp = secondval.ToString
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        Dim thirdval As UInt16 = DirectCast(mptr, UInt16)
                                        tp = thirdval.ToString
                                    Catch ex As Exception

                                    End Try
                                    ovt5 = ovt5 & " " & tp
                                Else
                                    ovt5 = mptr
                                End If

                            Next
                            sder = ovt5.ToString
                        End If

                    ElseIf mytype = VariantType.Array OrElse mytype = ((VariantType.String + VariantType.Array) And 4294967295) Then
                        sder = String.Empty
                        If IsArray(pval(ct)) Then
                            Dim mtv As String
                            Dim mptr As Object
                            For Each mptr In pval(ct)
                                mtv = CStr(mptr)
                                If Not (sder) Is Nothing Then
                                    sder = sder & " " & mtv
                                Else
                                    sder = mtv
                                End If
                            Next
                        End If
                    ElseIf mytype = VariantType.Object Then
                        If IsArray(pval(ct)) Then
                            Dim mptr As Object
                            Dim ost As String
                            For Each mptr In pval(ct)
                                ost = CStr(mptr)
                                If sder.Length > 0 Then
                                    sder = sder & " " & ost
                                Else
                                    sder = ost
                                End If
                            Next
                        Else
                            sder = CStr(pval(ct))
                        End If
                    Else
                        ' Unhandled types are logged, and sder stays Nothing, so the column shows
                        ' "-".
                        ZAddtolog("WmiQueryClass- invalid Type " & objd & " for " & PropList(ct))
                    End If
                    Dim str11 As String = sder
                    ' Any value that converts to Nothing is shown as "-", so each property still
                    ' fills its tab-separated column.
                    If str11 Is Nothing Then str11 = "-"
                    If compstr.Length > 0 Then
                        compstr = compstr & vbTab & str11
                    Else
                        compstr = str11
                    End If

                Next
                ' Raises one data row per instance. The row holds only the property values, with
                ' no device column.
                RaiseEvent ShowData1(Dev, pcount, tasknum, compstr, False)
            Next
        Catch ex As Exception
            RaiseEvent ShowData1(Dev, pcount, tasknum, ex.Message, False)
        End Try
    End Sub
#End Region
End Class
