' Holds the application's shared state as module-level variables, along with the routines that
' load, save and use it: registry-backed settings, a list of tasks with persisted ids, per-task
' refresh files, and plain-text logs. Settings come from the HKLM keys named by AppRegParmPath and
' DWAppRegParmPath through GetRegistrySettings and GetSearchOpts. They go back through
' SaveRegistrySettings, SaveSearchOpts and the Set*RegValue helpers. The task routines share the
' Tasks array under the TaskBusy flag: each pumps Windows messages until the flag clears, sets it,
' works, and clears it before returning normally. Task ids come from a seed that Getseed and
' saveSeed keep in the registry. Cancelling a task moves its status to terminating, and loops that
' receive a task number can poll for that through isCancellingTask.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Module GLobals
    'this module contains global variables, most variables that begin with z
    '     used to store changes to the devwatch registry settings
    '     otherwise they simply duplicate the information in the DevWatch registry
    '     settings --

    'System parameters
    Public ADUserSelPaths() As String
    Public ADUserSelDomain As String

    'temp stuff for busineess objects
    Public MyLicenseCode As String = String.Empty

    '0 = use local machine for verification
    '1 = use master site for verification
    Public VerifyMethod As Integer = 0

    Public FavChange As Boolean
    Public FavChangeName As String = String.Empty

    Public CancelAddFiles As Boolean = False
    Public CloseCancelAddFiles As Boolean = False
    Public CancelRunning As Boolean = False

    ''' <summary>
    ''' Each value's number is the zero-based position of its flag in AllowPermString as read by
    ''' Haspermissions, so createUsers checks character 1 and Resetpasswords checks character 7.
    ''' </summary>
    Public Enum ChangePerms As Integer
        createUsers = 0
        createGroups = 1
        Deleteusers = 2
        Deletegroups = 3
        Modifygroups = 4
        Modifyusers = 5
        Resetpasswords = 6
    End Enum
    Public Systemlog As String
    Public Changelog As String
    ''' <summary>
    ''' One search condition. CreateRefreshFile writes it as four OPTION lines, and
    ''' SetTaskSearchParms copies it field by field into a task entry.
    ''' </summary>
    Public Structure AndOrOptions
        Public andoroption As Integer
        Public Field1 As String
        Public op1 As String
        Public field2 As String
    End Structure
    ''' <summary>
    ''' The search definition kept per task in TaskStuff.Search_Parms and written out by the
    ''' refresh-file routines. Options and OtherParameters may be Nothing, which CreateRefreshFile
    ''' and SetTaskSearchParms check before use.
    ''' </summary>
    Public Structure SearchParameters
        Public QueryType As String
        Public Options() As AndOrOptions
        Public OtherParameters() As String
    End Structure

    Public Structure EventQueues
        Public QCollection As Queue
        Public QueryStrings As Queue
        Public EventTypes As Queue
    End Structure
    Public EventInfo As EventQueues
    Public ReportRoutine As String
    Public SearchStuff As SearchParameters
    Public Structure TargetDomainGroup
        Public Domain As String
        Public GroupName As String
    End Structure
    ''' <summary>
    ''' Seven characters, one per ChangePerms value, where '1' allows that action.
    ''' GetRegistrySettings reloads it from the Allowable value and resets it to all ones if that
    ''' read throws.
    ''' </summary>
    Public AllowPermString As String = "1111111"
    Public AllowPermPWD As String = String.Empty
    Public LogRecords As Integer = 0
    Public Debugging As Boolean = False
    Public ServiceName As String = String.Empty
    Public MaxObjectsToDisplay As Integer = 1000
    Public ToolEditIndex As Integer = -1
    Public DWEntryColumnString As String
    Public DWEventForm As Form
    Public DWAlarmForm As Form
    Public TrmSendTitle As String
    Public TrmSendMsg As String
    Public DevicetoWatchProcesses As String
    Public MyMachineName As String
    Public MyDomainName As String
    Public MyUserName As String
    Public AutoShowFavorites As Boolean

    Public Helpfile As String
    Public Structure LoginInfo
        Public Username As String
        Public password As String
        Public domain As String
    End Structure
    Public Structure ServiceInstallStuff
        Public Theservice As String
        Public DisplayName As String
        Public Dependents As String
        Public TheExe As String 'the path to the exe file
        Public Description As String 'additional starting parameters goes here
        Public Startype As Integer 'type of start
        Public startupparms As String
        Public Tuser As String 'user account to start as
        Public TPASS As String 'password for account
        Public SVType As Integer 'service type
    End Structure

    Public RunLBAs As LoginInfo
    Public ServInstallXfer As ServiceInstallStuff
    Public ManDEVInfo As DEVINFO
    Public xfer1 As xfer0
    Public PingXfer As PingStuff

    Public Structure xfer0
        Public name As String
        Public type As String
        Public domain As String
        Public version As String
        Public ip As String
        Public mgroup As String
        Public autoload As String
        Public ID As String
    End Structure

    Public Structure DEVINFO
        Public dname As String
        Public dtype As String
        Public ddomain As String
        Public dversion As String
        Public dipa As String
        Public dpath As String
        Public IconIndex As Integer
    End Structure

    Public Structure PingStuff
        Public PingOption As Integer
        Public PingRange1 As String
        Public PingRange2 As String
        Public TTL As Integer
        Public TOUT As Integer
        Public DevFile As String
        Public ViewName As String
        Public ResolveList As String
    End Structure

    Public Structure DMGrouptoModify
        Public GrName As String
        Public grDevice As String
    End Structure

    Public DMGroupsBranch As Integer
    Public DMGroupsToAdd As String
    Public GroupDomRunningMode As Integer
    Public mDomainGroup As TargetDomainGroup
    Public DMGroupScope As Integer
    Public NewDMManagedByUsername As String

    Public Structure NTFSPermStruct
        Public DevicePaths As String
        Public DeviceMask As String
        Public recall As Boolean
        Public reconly As Boolean
        Public reccount As Integer
        Public filesec As Boolean
    End Structure

    Public TempNTFS As NTFSPermStruct

    Public Structure FilePropertyStruct
        Public DevicePaths As String
        Public DeviceMask As String
        Public recall As Boolean
        Public reconly As Boolean
        Public reccount As Integer
    End Structure

    Public TempFileProps As FilePropertyStruct

    Public Structure FileContentStruct
        Public DevicePaths As String
        Public DeviceMask As String
        Public CaseSensitive As Boolean
        Public recall As Boolean
        Public reconly As Boolean
        Public reccount As Integer
        Public StopAtFirst As Boolean
        Public Searchstrings As String
    End Structure

    Public Structure FileCompStruct
        Public DevicePaths As String
        Public DeviceMask As String
        Public recall As Boolean
        Public reconly As Boolean
        Public reccount As Integer
        Public CompDate As Boolean
        Public CompSize As Boolean
        Public CompParms As Boolean
        Public PrimarySearchDev As String
    End Structure

    Public Structure ComplianceStruct
        Public PrimarySearchDev As String
        Public OSVersion As String
        Public SPLevels As String
        Public PartSizes As String
        Public volumes As String
        Public Cpu As String
        Public Programs As String
        Public RAM As String
        Public Service As String
        Public WMI As String
    End Structure

    Public TempFileContents As FileContentStruct
    Public TempFileComp As FileCompStruct
    Public TempCompliance As ComplianceStruct
    Public ReportTaskId As Integer
    Public ParmDirectory As String


    Public Structure ReportData
        Public ReportType As String
        Public ReportFile As String
        Public FileType As String
    End Structure

    Public ReportInfoData As ReportData

    Public ReportInUse As Boolean = False
    Public GReportInUse As Boolean = False
    Public DetailedQuery As String
    Public DetailedQueryString As String = ""
    Public GReportType As String
    Public GReportFile As String
    Public TraceRouteVar As String
    Public SelectColumns() As String
    Public MandatoryColumns() As String

    Public Structure ShutdownOptions
        Public Restart As Boolean
        Public ForceClose As Boolean
    End Structure
    Public ServiceSelectedUser As String = String.Empty  'the user being modified in user functions for DMuser
    Public ShutdownParms As ShutdownOptions
    Public starttimer As Boolean = False
    Public LoGroupsToAdd As String

    Public CreateGroupFile As String = String.Empty
    Public CreateUserFile As String = String.Empty
    ''' <summary>
    ''' GetRegistrySettings replaces these with the registry values, turning a stored zero or a
    ''' missing value into 30.
    ''' </summary>
    Public DefaultTTL As Integer = 30
    Public DefaultTout As Integer = 30
    Public DomGroupGroups As String = String.Empty
    Public LoUserToModify As String = String.Empty
    Public DMUserToModify As String = String.Empty
    Public DomUserGroups As String = String.Empty
    Public MlocalUsertoModify As String = ""
    Public MDomainUsertoModify As String = ""
    Public ShowTaskListDLG As Boolean = True
    Public VerifyAfterLoad As Boolean = False
    Public UpdateMethod As Integer = 0
    Public FileSelPath As String = ""
    Public FileStartDev As String = ""
    ''' <summary>
    ''' Bit mask for isCancellingTask. 30 is binary 11110, so the status lookup runs only for
    ''' counters that have bits 2, 4, 8 and 16 all set, such as 30, 31, 62 or 63.
    ''' </summary>
    Public TaskAndValue As Integer = 30

    Public RunningActionDate As Date
    Public CancelUp As Boolean = False

    Public Structure loGrouptoModify
        Public GrName As String
        Public grDevice As String
    End Structure
    Public IncNonWin As Boolean = False
    Public ServiceStartDevice As String = String.Empty
    Public OkToClose As Boolean = True
    Public LoGroupStruct As loGrouptoModify

    Public Structure SharetoModify
        Public ShName As String
        Public ShDevice As String
    End Structure

    Public SharetoMod As SharetoModify

    ''' <summary>
    ''' Set while ZAddtolog or ZAddtoChangelog is writing. A call that finds it set pumps pending
    ''' messages once before writing.
    ''' </summary>
    Private Inlogfile As Boolean = False
    'task stuff for async task list
    Private TaskNumber As Integer = 0

    ''' <summary>
    ''' Hand-rolled lock over Tasks. The task routines loop on Application.DoEvents while it is
    ''' True, set it themselves, and clear it before returning normally.
    ''' </summary>
    Public TaskBusy As Boolean = False

    ''' <summary>
    ''' Holds the in-memory task list, which stays Nothing until the first AddtoTaskList. Entries
    ''' are found by linear search on taskid, and the first match wins.
    ''' </summary>
    Public Tasks() As TaskStuff

    ''' <summary>
    ''' taskfile is the output path AddtoTaskList chooses under DefDir, taskStatus is what
    ''' cancellation moves to terminating, and Search_Parms holds the query copied in by
    ''' SetTaskSearchParms.
    ''' </summary>
    Public Structure TaskStuff
        Public taskid As Integer
        Public taskComment As String
        Public tskinfo As String
        Public taskfile As String
        Public taskStatus As TaskStatuses
        Public taskType As String
        Public taskOutputFormat As String
        Public Search_Parms As SearchParameters
    End Structure

    ''' <summary>
    ''' Stored in TaskStuff.taskStatus. GetTaskStatus reports unknown (0) for an id that is not in
    ''' the list, because that is the default of its result.
    ''' </summary>
    Public Enum TaskStatuses As Integer
        unknown = 0
        starting = 1
        running = 2 'task is currently running
        terminating = 3
        finished = 4
        terminated = 5
        Completed = 6
        ReStarting = 7
        AddJob = 8
        RunCopy = 9
    End Enum
    Public GlobalCollection As New Queue
    Public GlobalInUse As Boolean = False

    'end task stuff for asyn task list

    Public zUserName As String  'stores username used in actions like createdir/createfile

    Public zPassWord As String

    Public ServiceDeviceName As String

    ''' <summary>
    ''' Default WMI namespace path, used as the initial value of zNameSpace.
    ''' </summary>
    Public zNameSpace As String = "root\CIMV2" 'stores default namespace
    Public ImpersonationLevel As String = "Impersonate" 'security impersonation level

    'end of super global variables!

    Public SplashVisible As Boolean

    Public DefDir As String
    Public SelectedDomains As Collection = New Collection

    '0=Browsing servers first, then domain list
    '1=Only DsGetDC calls
    '2=Browsing and then DsGetDC
    Public DevDetermineOrder As Integer = 2
    Public TimerString As String = ""
    Public TimerString2 As String = ""
    ''' <summary>
    ''' Both paths are opened under HKEY_LOCAL_MACHINE by the registry helpers below. Opening them
    ''' writable needs rights to write there; without those rights the save routines catch and log
    ''' the exception.
    ''' </summary>
    Public DWAppRegParmPath As String = "Software\Melrenor\DEVWatch\Settings"
    Public AppRegParmPath As String = "Software\Melrenor\LANBrowser\Settings"
    Public AppRegServicePath As String = "Software\Melrenor\LANBrowser\Services"
    ''' <summary>
    ''' Folder for the per-task refresh, devices and param files. The routines append "\" and the
    ''' file name, so this value is expected without a trailing separator, unlike DefDir.
    ''' </summary>
    Public Refreshdir As String

    ''' <summary>
    ''' Win_WorkGroups is filled by EnumDomains, and IsADomain treats any name found in it as a
    ''' workgroup. The NT and AD lists are cleared by EnumDomains and searched by IsanNTDomain and
    ''' IsAdDomain.
    ''' </summary>
    Public Win_WorkGroups As New DomainCollection
    Public NT_DomainList As New DomainCollection
    Public AD_DomainList As New DomainCollection


    'Object class list filters
    Public IncludeLoL As Boolean
    Public ShowServers As Boolean
    Public ShowWorkstations As Boolean
    Public ShowWindows As Boolean
    ''' <summary>
    ''' Read from and written to the IncludeOpt registry value by GetRegistrySettings and
    ''' SaveReg001; SaveSearchOpts writes the same value from its hd argument.
    ''' </summary>
    Public IncludeOpt As Integer = 0
    ''' <summary>
    ''' Values of IncludeOpt as bits, the way SaveSearchOpts stores them: 1 uses the include list,
    ''' 2 limits it to the selected domains (4, non-Windows devices, is kept in IncNonWin).
    ''' </summary>
    Public Enum IncludeOpts
        noinclude = 0
        includeall = 1
        domonly = 3
    End Enum
    Public DiscoverMethod As Integer

    ''' <summary>
    ''' Writes three files for the task in Refreshdir: refresh&lt;n&gt; with the task name,
    ''' devices&lt;n&gt; with one device per line, and param&lt;n&gt; with searchp as a FilePut
    ''' binary image. For task 12 these are refresh12, devices12 and param12. Any failure is logged
    ''' and the method returns, so some of the files may already be written.
    ''' </summary>
    Sub CreateRefreshFileFavorites(ByVal tasknum As Integer, ByVal taskName As String, ByVal devices() As String, ByRef searchp As SearchParameters)
        Try
            Dim ffname, dps As String, rfi, dsi As IO.StreamWriter, dps2 As String
            dps2 = Refreshdir & "\refresh" & tasknum.ToString
            dsi = New IO.StreamWriter(dps2)
            dsi.WriteLine(taskName)
            dsi.Close()

            dps = Refreshdir & "\devices" & tasknum.ToString
            rfi = New IO.StreamWriter(dps)
            Try
                ' A Nothing devices array throws here; the Finally still closes the writer, and
                ' the outer Catch logs the error.
                For Each ffname In devices
                    rfi.WriteLine(ffname)
                Next
            Finally
                rfi.Close()
            End Try

            ffname = Refreshdir & "\param" & tasknum.ToString
            ' Uses fixed file number 1, so no other FileOpen on number 1 may be open at the same
            ' time. Reading the file back needs FileGet into a SearchParameters of the same
            ' layout.
            FileOpen(1, ffname, OpenMode.Binary)
            FilePut(1, searchp, 1)
            FileClose(1)
            Return
        Catch ex As Exception
            ZAddtolog("CreateRefreshFileFavorites Error: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Writes a single keyed text file, refresh&lt;n&gt;, instead of the three-file layout: DEVICE=
    ''' lines, then four OPTION lines per condition, then PARMS= lines. taskName is not written. For
    ''' devices {"PC1", ""} only DEVICE=PC1 is written. A failure of the whole write is logged and
    ''' also shown in a message box.
    ''' </summary>
    Sub CreateRefreshFile(ByVal tasknum As Integer, ByVal taskName As String, ByVal devices() As String, ByRef searchp As SearchParameters)

        Dim ffname As String = Refreshdir & "\refresh" & tasknum.ToString
        Dim i As Integer
        Dim rfi As IO.StreamWriter
        Try
            rfi = New IO.StreamWriter(ffname)
            'write devices
            If Not devices Is Nothing Then
                For i = 0 To devices.Length - 1 'devices
                    Dim q As String
                    q = "DEVICE=" & devices(i)
                    Try
                        ' Empty names are skipped. A Nothing entry throws on Length and is dropped
                        ' by the inner Catch, so one bad entry does not stop the remaining
                        ' devices.
                        If devices(i).Length > 0 Then
                            rfi.WriteLine(q)
                        End If
                    Catch ex As Exception
                        'do nothing --eat the error!
                    End Try
                Next
            End If

            'write options
            Try
                If Not searchp.Options Is Nothing Then
                    If searchp.Options.Length > 0 Then
                        ' Each condition becomes four consecutive lines in this fixed order, with
                        ' andoroption written as a decimal integer.
                        For i = 0 To searchp.Options.Length - 1
                            rfi.WriteLine("OPTION FIELD1=" & searchp.Options(i).Field1)
                            rfi.WriteLine("OPTION OP=" & searchp.Options(i).op1)
                            rfi.WriteLine("OPTION FIELD2=" & searchp.Options(i).field2)
                            rfi.WriteLine("OPTION ANDOR=" & searchp.Options(i).andoroption.ToString)
                        Next
                    End If
                End If

            Catch ex As Exception

            End Try


            'parameters ------
            Try
                ' Errors in this block are logged under the SaveFavorites name, so log entries
                ' with that prefix can also come from this method.
                If Not searchp.OtherParameters Is Nothing Then
                    If searchp.OtherParameters.Length > 0 Then
                        For i = 0 To searchp.OtherParameters.Length - 1
                            rfi.WriteLine("PARMS=" & searchp.OtherParameters(i))
                        Next
                    End If
                End If
            Catch ex As Exception
                ZAddtolog("SaveFavorites: Error saving Additional Parameters " & ex.Message)
            End Try

            ' Reached even when the options or parameters block fails, because each block has its
            ' own Catch.
            rfi.Close()

        Catch ex As Exception
            ZAddtolog("CreateRefreshFile: Error " & ex.Message)
            MsgBox("CreateRefreshFile: Error " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Produces the same three files as CreateRefreshFileFavorites but has no Try, so an I/O error
    ''' or a Nothing devices array propagates to the caller.
    ''' </summary>
    Sub CreateRefreshFile3(ByVal tasknum As Integer, ByVal taskName As String, ByVal devices() As String, ByRef searchp As SearchParameters)
        'write file

        'write taskname to #1
        Dim ffname As String = Refreshdir & "\refresh" & tasknum.ToString
        Dim rfi, dsi As IO.StreamWriter
        ' The StreamWriter(path) constructor overwrites an existing file, so calling this again
        ' for the same task number replaces its files.
        dsi = New IO.StreamWriter(ffname)
        dsi.WriteLine(taskName)
        dsi.Close()

        'write devices
        Dim dps, ffname3 As String
        dps = Refreshdir & "\devices" & tasknum.ToString
        rfi = New IO.StreamWriter(dps)
        For Each ffname3 In devices
            rfi.WriteLine(ffname3)
        Next

        rfi.Close()

        ffname3 = Refreshdir & "\param" & tasknum.ToString
        ' Uses the same fixed file number 1 as CreateRefreshFileFavorites, so the two must not be
        ' open at the same time.
        FileOpen(1, ffname3, OpenMode.Binary)
        FilePut(1, searchp, 1)
        FileClose(1)

    End Sub

    ''' <summary>
    ''' Blocks the calling thread; when called on the UI thread, the window does not repaint until
    ''' the call returns.
    ''' </summary>
    Sub Sleep(ByVal miliseconds)
        System.Threading.Thread.Sleep(miliseconds)
    End Sub


    ''' <summary>
    ''' FileInfo.Exists returns False for a directory path as well as for a missing file, and a
    ''' malformed path makes the FileInfo constructor throw.
    ''' </summary>
    Function FileExisto(ByVal fpath As String) As Boolean
        Dim fis As IO.FileInfo

        fis = New IO.FileInfo(fpath)
        Return fis.Exists
    End Function
    ''' <summary>
    ''' Deletes refresh&lt;n&gt; only; the devices&lt;n&gt; and param&lt;n&gt; files written by the
    ''' other refresh routines stay on disk. A failed delete is ignored.
    ''' </summary>
    Sub DeleteRefreshFile(ByVal tasknum As Integer)
        Dim ffname As String = Refreshdir & "\refresh" & tasknum.ToString
        Dim dps As String = Refreshdir & "\devices" & tasknum.ToString
        Dim ffname3 As String = Refreshdir & "\param" & tasknum.ToString
        If System.IO.File.Exists(ffname) Then
            Try
                System.IO.File.Delete(ffname)
            Catch ex As Exception

            End Try

        End If
    End Sub
    ''' <summary>
    ''' The result depends on refresh&lt;n&gt; alone, which both refresh layouts write. A missing
    ''' file is logged before returning False.
    ''' </summary>
    Function isRefreshAvailable(ByVal tasknum As Integer) As Boolean
        Dim ffname As String = Refreshdir & "\refresh" & tasknum.ToString
        Dim dps As String = Refreshdir & "\devices" & tasknum.ToString
        Dim ffname3 As String = Refreshdir & "\param" & tasknum.ToString
        If Not System.IO.File.Exists(ffname) Then
            ZAddtolog("Refresh file " & ffname & " does not exist")
            Return False
        Else
            'all files exist 
            Return True
        End If

    End Function
    ''' <summary>
    ''' Loads DefDir from the Defdir value of the settings key and builds the temp file paths by
    ''' plain concatenation, so the stored value must end with a separator. With C:\App\ the group
    ''' file becomes C:\App\$cregroup.tmp. Returns True whether or not the read succeeded.
    ''' </summary>
    Function InitializeApplication() As Boolean
        DefDir = GLobals.ReadRegValue("Software\MelreNor\LANBrowser\Settings", "Defdir")
        ParmDirectory = DefDir
        CreateGroupFile = DefDir & "$cregroup.tmp"
        CreateUserFile = DefDir & "$creuser.tmp"

        Return True
    End Function
    ''' <summary>
    ''' Opens the DWAppRegParmPath key read-only. If the key is missing, zo is Nothing and GetValue
    ''' throws, so the result is an empty string. If only the value is missing, GetValue returns
    ''' Nothing, which callers such as GetRegistrySettings check for.
    ''' </summary>
    Function GetDWRegSettings(ByVal keyname As String) As String
        Dim zo As Microsoft.Win32.RegistryKey
        zo = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(DWAppRegParmPath, False)
        Try
            GetDWRegSettings = zo.GetValue(keyname)
        Catch ex As Exception
            GetDWRegSettings = ""
        End Try
        If Not zo Is Nothing Then zo.Close()
    End Function

    ''' <summary>
    ''' Same lookup as GetDWRegSettings but under AppRegParmPath; the result is an empty string when
    ''' the read throws.
    ''' </summary>
    Function GetRegSettings(ByVal keyname As String) As String
        Dim zo As Microsoft.Win32.RegistryKey
        zo = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppRegParmPath, False)
        Try
            GetRegSettings = zo.GetValue(keyname)
            zo.Close()
        Catch ex As Exception
            GetRegSettings = ""
        End Try

    End Function

    ''' <summary>
    ''' Reads from any HKLM path. On failure the result keeps its default of Nothing, unlike the two
    ''' helpers above, which return an empty string.
    ''' </summary>
    Function ReadRegValue(ByVal Regpath As String, ByVal keyname As String) As String
        Dim zo As Microsoft.Win32.RegistryKey

        zo = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Regpath, False)
        Try
            'retrieve key value
            ReadRegValue = zo.GetValue(keyname)
        Catch ex As Exception
        End Try
        If Not zo Is Nothing Then zo.Close()
    End Function
    ''' <summary>
    ''' Writes the user-changeable settings back under AppRegParmPath, each in its own Try so that
    ''' one failed value does not stop the rest. Booleans are stored as 1 or 0, and
    ''' GetRegistrySettings reads 1 back as True.
    ''' </summary>
    Sub SaveReg001()
        Try
            Dim zstr As String = "DevDetermineOrder"
            Dim test1 As Integer
            ' Opening writable needs write access to HKLM. Without it, the exception goes to the
            ' outer Catch and no value is saved.
            Dim zo As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppRegParmPath, True)
            test1 = DevDetermineOrder
            Try
                If VerifyAfterLoad Then
                    zo.SetValue("VerifyAfterLoad", 1)
                Else
                    zo.SetValue("VerifyAfterLoad", 0)
                End If
            Catch ex As Exception


            End Try

            Try
                zo.SetValue("UpdateMethod", UpdateMethod)
            Catch ex As Exception
                zo.SetValue("UpdateMethod", 0)

            End Try


            Try
                zo.SetValue("VerifyMethod", VerifyMethod)
            Catch ex As Exception
                zo.SetValue("VerfiyMethod", 0)

            End Try

            Try
                zo.SetValue(zstr, test1)
                If ShowTaskListDLG Then
                    zo.SetValue("ShowTaskDLG", 1)
                Else
                    zo.SetValue("ShowTaskDLG", 0)
                End If
            Catch ex As Exception


            End Try
            Try
                zo.SetValue("IncludeOpt", IncludeOpt)
            Catch ex As Exception


            End Try

            Try
                zo.SetValue("Allowable", ScrambleString(AllowPermString))
            Catch ex As Exception

            End Try
            Try
                zo.SetValue("AllowpermPWD", ScrambleString(AllowPermPWD))
            Catch ex As Exception

            End Try
            Try
                Dim IncVal As Integer
                If IncNonWin Then
                    IncVal = 1
                Else
                    IncVal = 0
                End If
                zo.SetValue("IncludeNonWin", IncVal)
            Catch ex As Exception

            End Try

            Try
                zo.SetValue("Systemlog", Systemlog)
            Catch ex As Exception

            End Try
            Try
                zo.SetValue("Changelog", Changelog)
            Catch ex As Exception

            End Try

            zo.Close()
        Catch ex As Exception
            ZAddtolog("SaveReg001: Error " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores SeedValue as TaskSeed so task ids keep rising across runs. AddtoTaskList calls this
    ''' right after incrementing the seed.
    ''' </summary>
    Sub saveSeed()
        Try
            Dim zstr As String = "TaskSeed"
            Dim zo As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppRegParmPath, True)
            zo.SetValue(zstr, SeedValue)
            zo.Close()
        Catch ex As Exception
            ZAddtolog("Warning: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The lower clamp uses TaskNumber, which AddtoTaskList leaves one above the last id it issued.
    ''' Example: after issuing 7, TaskNumber is 8; if the registry holds 3, SeedValue becomes 7, and
    ''' the caller's increment gives 8.
    ''' </summary>
    Sub Getseed()
        Dim zstr As String = "TaskSeed"
        Try
            Dim zo As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppRegParmPath, False)
            SeedValue = zo.GetValue(zstr)
            zo.Close()
        Catch ex As Exception
            SeedValue = 2
        End Try
        If SeedValue < TaskNumber - 1 Then
            SeedValue = TaskNumber - 1
        End If
        ' After wrapping to 1, the next id AddtoTaskList issues is 2.
        If SeedValue > 1000000 Then
            ZAddtolog("Over 1 million items searched")
            SeedValue = 1
        End If

    End Sub
    ''' <summary>
    ''' Saves the settings first and the seed second. Each step catches and logs its own errors, so
    ''' a failure in the first does not block the second.
    ''' </summary>
    Sub SaveRegistrySettings()

        SaveReg001()
        saveSeed()

    End Sub
    ''' <summary>
    ''' Loads settings from AppRegParmPath into the globals, plus two values read through
    ''' GetDWRegSettings. Each value has its own Try with a fallback, so a bad value affects only
    ''' its own setting. Missing values come back as Nothing, which Option Strict Off converts to 0
    ''' for the Integer targets.
    ''' </summary>
    Sub GetRegistrySettings()
        Dim zstr As String = "DevDetermineOrder"
        Dim uret As String
        Dim zo As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppRegParmPath, False)

        Try
            Debugging = False
            Dim ret As String = zo.GetValue("Debugging")
            ' Val parses the stored value as a number, so only a value that reads as 1 turns
            ' debugging on.
            If Val(ret) = 1 Then
                Debugging = True
            Else
                Debugging = False
            End If
        Catch ex As Exception
            Debugging = False
        End Try

        Try
            ' A missing value becomes 0, which means local verification. A value that cannot be
            ' converted throws and also ends at 0.
            VerifyMethod = zo.GetValue("VerifyMethod")
        Catch ex As Exception
            VerifyMethod = 0
        End Try
        Try
            IncludeOpt = zo.GetValue("IncludeOpt")
        Catch ex As Exception
            IncludeOpt = 0
        End Try

        Try
            ' The fallback of 2 applies only when the conversion throws; a missing value converts
            ' to 0 instead.
            DevDetermineOrder = zo.GetValue(zstr)
        Catch ex As Exception
            DevDetermineOrder = 2
            ZAddtolog("Defaulting to Browsing ordered first")
        End Try
        Try
            Dim tval As Integer = zo.GetValue("DefaultTTL")
            ' A stored zero and a missing value both arrive as 0 here, and either one becomes the
            ' default 30.
            If tval = 0 Then
                tval = 30
            End If
            DefaultTTL = tval
        Catch ex As Exception
            DefaultTTL = 30
        End Try
        Try
            Dim tval As Integer = zo.GetValue("DefaultTout")
            If tval = 0 Then
                tval = 30
            End If
            DefaultTout = tval
        Catch ex As Exception
            DefaultTout = 30
        End Try
        Try
            Dim tval As Integer = zo.GetValue("AutoShowfavorites")
            If tval = 1 Then
                AutoShowFavorites = True
            Else
                AutoShowFavorites = False
            End If
        Catch ex As Exception
            ShowTaskListDLG = False
        End Try
        Try
            Dim tval As Integer = zo.GetValue("VerifyAfterLoad")
            If tval = 1 Then
                VerifyAfterLoad = True
            Else
                VerifyAfterLoad = False
            End If
        Catch ex As Exception
            VerifyAfterLoad = False
        End Try
        Try
            Dim tval As Integer = zo.GetValue("ShowTaskDLG")
            If tval = 1 Then
                ShowTaskListDLG = True
            Else
                ShowTaskListDLG = False
            End If
        Catch ex As Exception
            ShowTaskListDLG = False
        End Try

        Try
            ' A missing or empty column string becomes nineteen '1' characters, as does a read
            ' that throws.
            DWEntryColumnString = GetDWRegSettings("DWEntryColumnString")
            If DWEntryColumnString Is Nothing Then
                DWEntryColumnString = "1111111111111111111"
            End If
            If DWEntryColumnString.Length = 0 Then
                DWEntryColumnString = "1111111111111111111"
            End If
        Catch ex As Exception
            DWEntryColumnString = "1111111111111111111"
        End Try
        Try
            ' Nothing or an empty value falls back to a fixed default name, but an exception
            ' leaves ServiceName empty.
            ServiceName = GetDWRegSettings("DWServiceName")
            If ServiceName Is Nothing Then
                ServiceName = "DEVWatchR1"
            End If
            If ServiceName.Length = 0 Then
                ServiceName = "DEVWatchR1"
            End If

        Catch ex As Exception
            ServiceName = String.Empty
        End Try
        Try
            ' Written through ScrambleString by SaveReg001 and read back through UnScrambleString
            ' here. A missing value leaves AllowPermString as Nothing; Haspermissions then throws
            ' on Length, logs it, and returns False for every action.
            Dim taa As String = zo.GetValue("Allowable")

            AllowPermString = UnScrambleString(taa)

        Catch ex As Exception
            AllowPermString = "1111111"

        End Try
        Try
            Dim taa As String = zo.GetValue("AllowpermPWD")

            AllowPermPWD = UnScrambleString(taa)

        Catch ex As Exception

        End Try

        Try
            Dim zc As Integer
            zc = zo.GetValue("IncludeNonWin")
            If zc = 1 Then
                IncNonWin = True
            Else
                IncNonWin = False
            End If

        Catch ex As Exception
            IncNonWin = False
        End Try

        Try

            ' A missing value gives 1. Otherwise Val parses the leading number, so a stored "2x"
            ' gives 2.
            uret = zo.GetValue("UpdateMethod")
            If uret Is Nothing Then
                UpdateMethod = 1
            Else
                UpdateMethod = Val(uret)
            End If

        Catch ex As Exception
            UpdateMethod = 1
        End Try

        zo.Close()
    End Sub
    ''' <summary>
    ''' Creates the file, or truncates an existing one, and writes a single header line. Returns
    ''' False instead of throwing when the path cannot be written.
    ''' </summary>
    Function CreateNewLog(ByVal f As String) As Boolean
        Try
            Dim dsi As IO.StreamWriter
            dsi = New IO.StreamWriter(f)
            dsi.WriteLine("Log file initialized")
            dsi.Close()
            CreateNewLog = True
        Catch ex As Exception
            CreateNewLog = False
        End Try
    End Function

    Function UnScrambleString(ByVal s As String) As String
        Return s
    End Function
    Function ScrambleString(ByVal s As String) As String
        Return s
    End Function

    ''' <summary>
    ''' Allows an action when character (value + 1) of AllowPermString is '1'. With "1101111",
    ''' Deleteusers (2) reads position 3, finds '0', and returns False. A string shorter than the
    ''' position makes Mid return no character, which also gives False; an empty string is first
    ''' reset to all seven allowed.
    ''' </summary>
    Function Haspermissions(ByVal c As ChangePerms) As Boolean
        ' function to determine if certain system actions are allowed --
        Try
            If AllowPermString.Length = 0 Then
                AllowPermString = "1111111"
            End If
            Select Case c
                Case ChangePerms.createUsers
                    Haspermissions = Mid(AllowPermString, 1, 1) = "1"

                Case ChangePerms.createGroups
                    Haspermissions = Mid(AllowPermString, 2, 1) = "1"

                Case ChangePerms.Deleteusers
                    Haspermissions = Mid(AllowPermString, 3, 1) = "1"

                Case ChangePerms.Deletegroups
                    Haspermissions = Mid(AllowPermString, 4, 1) = "1"

                Case ChangePerms.Modifygroups
                    Haspermissions = Mid(AllowPermString, 5, 1) = "1"

                Case ChangePerms.Modifyusers
                    Haspermissions = Mid(AllowPermString, 6, 1) = "1"

                Case ChangePerms.Resetpasswords
                    Haspermissions = Mid(AllowPermString, 7, 1) = "1"

            End Select
        Catch ex As Exception
            ' On an exception, such as AllowPermString being Nothing, the error is logged and the
            ' function returns its default of False.
            ZAddtolog("Permissions error " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns Workstations, Servers, Windows, SearchOpt and IncludeOpt, in that order.
    ''' DevDetermineOrder is also set as a side effect.
    ''' </summary>
    Function GetSearchOpts() As String()
        Dim s As New ArrayList
        Dim r1 As String = "Workstations"
        Dim r2 As String = "Servers"
        Dim r3 As String = "Windows"
        Dim r4 As String = "SearchOpt"
        Dim r5 As String = "DevDetermineOrder"
        Dim r6 As String = "IncludeOpt"
        Dim a1, a2, a3, a4, a5, a6 As String
        ' The Integer 1 and 0 values written by SaveSearchOpts come back here as the strings "1"
        ' and "0".
        Dim zo As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppRegParmPath, False)

        Try
            a1 = zo.GetValue(r1)
            a2 = zo.GetValue(r2)
            a3 = zo.GetValue(r3)
            a4 = zo.GetValue(r4)
            a5 = zo.GetValue(r5)
            a6 = zo.GetValue(r6)

        Catch ex As Exception
            MsgBox("Error Reading Registry")
        End Try
        zo.Close()

        'return array with 
        'workstations = true/false -- string value
        'servers = true/false  --string value
        'windows = true/false   --string

        s.Add(a1)
        s.Add(a2)
        s.Add(a3)
        s.Add(a4)
        s.Add(a6)
        ' This conversion sits outside the Try, so a stored DevDetermineOrder that is not numeric
        ' throws out of this function.
        DevDetermineOrder = CInt(a5)
        Return s.ToArray(GetType(String))
    End Function

    ''' <summary>
    ''' Writes the device-type filters as 1 or 0, srchopt as SearchOpt, and hd as IncludeOpt, under
    ''' the same value names GetSearchOpts reads. Errors, including a lack of write access to HKLM,
    ''' are logged rather than raised.
    ''' </summary>
    Function SaveSearchOpts(ByVal wrk As Boolean, ByVal serv As Boolean, ByVal winx As Boolean, ByVal srchopt As Integer, ByVal clr As Collection, ByVal hd As Integer)
        Dim r1 As String = "Workstations"
        Dim r2 As String = "Servers"
        Dim r3 As String = "Windows"
        Dim r4 As String = "SearchOpt"
        Dim r6 As String = "IncludeOpt"
        Dim icw, ics, icx, v1, v2 As Integer
        Try
            Dim zo As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppRegParmPath, True)
            If wrk Then
                icw = 1
            Else
                icw = 0

            End If
            If serv Then
                ics = 1
            Else
                ics = 0

            End If
            If winx Then
                icx = 1
            Else
                icx = 0

            End If
            v2 = hd
            v1 = srchopt
            zo.SetValue(r1, icw)
            zo.SetValue(r2, ics)
            zo.SetValue(r3, icx)
            zo.SetValue(r4, v1)
            zo.SetValue(r6, v2)
            zo.Close()

        Catch ex As Exception
            ZAddtolog("Error saving default settings." & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Stores NewVal as a string value. If the key is missing, OpenSubKey returns Nothing, SetValue
    ''' throws, and the function logs the error and returns False.
    ''' </summary>
    Function SetDWRegValue(ByVal keyname As String, ByVal NewVal As String) As Boolean
        Try
            Dim zo As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(DWAppRegParmPath, True)

            zo.SetValue(keyname, NewVal)
            zo.Close()
            Return True
        Catch ex As Exception
            ZAddtolog("SetDWRegValue: Error saving " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Works like SetDWRegValue for any HKLM path. The value is written as a string, and readers
    ''' that assign it to an Integer get it converted back under Option Strict Off.
    ''' </summary>
    Function SetRegValue(ByVal Regpath As String, ByVal keyname As String, ByVal NewVal As String) As Boolean
        Try
            Dim zo As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Regpath, True)
            zo.SetValue(keyname, NewVal)
            zo.Close()
            SetRegValue = True
        Catch ex As Exception
            ZAddtolog("Warning: SetRegValue " & ex.Message)
            SetRegValue = False
        End Try


    End Function
    ''' <summary>
    ''' Clears all three domain collections, then adds each name from the CEnumDomains enumerator to
    ''' Win_WorkGroups. The NT and AD lists are left empty by this call, so IsADomain returns False
    ''' for every name added here.
    ''' </summary>
    Sub EnumDomains()
        Dim enumInto As CEnumDomains
        Dim howmany As Integer, i As Integer, ZCompName As String
        enumInto = New CEnumDomains

        Win_WorkGroups.Clear()
        NT_DomainList.Clear()
        AD_DomainList.Clear()
        howmany = enumInto.EnumDomains
        For i = 0 To howmany - 1
            ZCompName = enumInto.GetDomain(i)

            AddtoWrkGrp(ZCompName)

        Next i
        enumInto = Nothing
    End Sub

    ''' <summary>
    ''' Wraps the name in a new DomainList entry. Duplicates are not checked, so a repeated name is
    ''' added twice.
    ''' </summary>
    Private Sub AddtoWrkGrp(ByVal s As String)
        'adds a workgroup name to the workgroup collection
        Dim TGroup As New DomainList
        TGroup.Name = s
        Win_WorkGroups.Add(TGroup)
    End Sub
    Function Part11() As Boolean
        If UsePart11 Then

        Else
            Part11 = True
        End If

    End Function

    Sub Action_Addtolog(ByVal s As String)
        'just a simple little rite and forget routine
        ZAddtolog(s)
    End Sub
    ''' <summary>
    ''' Appends one line to the file named by Changelog, prefixed with the time and with
    ''' MyDomainName\MyUserName from MyMachineName. Append mode creates a missing file. The Create
    ''' fallback covers other open failures, and if that also throws, the exception reaches the
    ''' caller.
    ''' </summary>
    Sub ZAddtoChangelog(ByVal s As String)
        'force to always go into current log-- Inlogfile instead of Logfile = loglocal
        'adds any event to the log file

        If Inlogfile Then
            ' This DoEvents pass runs once, not in a loop, before the flag is set again.
            System.Windows.Forms.Application.DoEvents()
        End If
        Inlogfile = True
        Dim zstring As String
        zstring = Date.Now & " " & MyDomainName & "\" & MyUserName & " from " & MyMachineName & "  " & s
        Dim zfs2 As IO.FileStream, zsw As IO.StreamWriter
        'will try one update but if it fails will eat the error
        Try
            zfs2 = New IO.FileStream(Changelog, IO.FileMode.Append)
        Catch xx As Exception
            zfs2 = New IO.FileStream(Changelog, IO.FileMode.Create)
        End Try

        Try
            zsw = New IO.StreamWriter(zfs2)
            zsw.WriteLine(zstring)
            zsw.Close()
        Catch ex As Exception
        End Try
        Inlogfile = False
    End Sub
    ''' <summary>
    ''' Follows the same pattern as ZAddtoChangelog but writes to Systemlog with only a timestamp
    ''' prefix. Errors from WriteLine and Close are ignored, so a failed write does not reach the
    ''' caller.
    ''' </summary>
    Sub ZAddtolog(ByVal s As String)
        'force to always go into current log-- Inlogfile instead of Logfile = loglocal
        'adds any event to the log file
        'wait for log file to be freed up by any other action
        If Inlogfile Then
            System.Windows.Forms.Application.DoEvents()
        End If
        Inlogfile = True
        Dim zstring As String
        ' Date.Now is converted to text using the current culture, so the timestamp format follows
        ' the machine's regional settings.
        zstring = Date.Now & " " & s
        Dim zfs2 As IO.FileStream, zsw As IO.StreamWriter
        'will try one update but if it fails will eat the error
        Try
            zfs2 = New IO.FileStream(Systemlog, IO.FileMode.Append)
        Catch xx As Exception
            zfs2 = New IO.FileStream(Systemlog, IO.FileMode.Create)
        End Try
        zsw = New IO.StreamWriter(zfs2)
        Try
            zsw.WriteLine(zstring)
            zsw.Close()
        Catch ex As Exception
        End Try
        Inlogfile = False
    End Sub
    ''' <summary>
    ''' Wait pattern shared by the task routines: DoEvents lets other UI work run, including the
    ''' call that holds the flag, until that call clears TaskBusy.
    ''' </summary>
    Function GetTaskSearchParms(ByVal taskid As Integer, ByRef sp As SearchParameters) As Boolean
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        Dim i As Integer

        ' Returns True after copying the matching task's SearchParameters into sp; with no match
        ' or no list, it returns False and leaves sp unchanged. The structure is copied, but its
        ' Options and OtherParameters arrays are the same objects as in the task entry, so
        ' changing their elements through sp changes the stored task.
        If Not Tasks Is Nothing Then
        For i = 0 To Tasks.Length - 1

            If Val(Tasks(i).taskid) = taskid Then
                sp = Tasks(i).Search_Parms
                TaskBusy = False
                Return True
            End If
        Next
        End If
        TaskBusy = False
    End Function

    ''' <summary>
    ''' Builds new Options and OtherParameters arrays in the matching task and copies Sp into them
    ''' element by element, so later changes to Sp's arrays do not reach the task. If Tasks is
    ''' Nothing, Tasks.Length throws and the error is shown in a message box.
    ''' </summary>
    Sub SetTaskSearchParms(ByVal TaskID As Integer, ByVal Sp As SearchParameters)
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        Dim i As Integer, j As Integer, Newone As Integer, k As Integer
        Try
            Newone = 0
            For i = 0 To Tasks.Length - 1
                If Val(Tasks(i).taskid) = TaskID Then
                    'copy search params to task list
                    j = i
                    If Not Sp.Options Is Nothing Then
                        ' ReDim to Length - 1 gives an array of the same length as Sp.Options; a
                        ' zero-length Sp.Options gives ReDim (-1), which makes an empty array.
                        ReDim Tasks(j).Search_Parms.Options(Sp.Options.Length - 1)
                        Tasks(j).Search_Parms.QueryType = Sp.QueryType
                        For k = 0 To Sp.Options.Length - 1
                            Tasks(j).Search_Parms.Options(k).andoroption = Sp.Options(k).andoroption
                            Tasks(j).Search_Parms.Options(k).Field1 = Sp.Options(k).Field1
                            Tasks(j).Search_Parms.Options(k).field2 = Sp.Options(k).field2
                            Tasks(j).Search_Parms.Options(k).op1 = Sp.Options(k).op1
                        Next
                    End If
                    If Not Sp.OtherParameters Is Nothing Then
                        ReDim Tasks(j).Search_Parms.OtherParameters(Sp.OtherParameters.Length - 1)
                        For k = 0 To Sp.OtherParameters.Length - 1
                            Tasks(j).Search_Parms.OtherParameters(k) = Sp.OtherParameters(k)
                        Next
                    End If

                    Newone += 1

                End If
            Next
        Catch ex As Exception
            MsgBox("SetTaskSearchParms: Error " & ex.Message)

        End Try

        TaskBusy = False

    End Sub

    ''' <summary>
    ''' Rebuilds Tasks from the entries whose id differs from taskid, collecting them in tempt.
    ''' Errors are swallowed before TaskBusy is cleared.
    ''' </summary>
    Sub RemoveFromTaskList(ByVal taskid As Integer)
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        Dim i As Integer
        Dim tempt() As TaskStuff
        Dim s As Integer
        Try
            s = 0
            For i = 0 To Tasks.Length - 1
                If Tasks.Length = 1 Then
                    Tasks = Nothing
                    Exit For
                End If
                If Not Val(Tasks(i).taskid) = taskid Then

                    ' Each kept entry grows tempt by one slot, so s ends as the number of entries
                    ' kept.
                    ReDim Preserve tempt(s)
                    tempt(s) = Tasks(i)
                    s += 1
                End If
            Next
            If s > 0 Then
                ReDim Tasks(s) 'dump it all and reload the temp task list
                Tasks = tempt

            End If
        Catch ex As Exception

        End Try

        TaskBusy = False

    End Sub

    ''' <summary>
    ''' Issues the next task id from the persisted seed, appends a TaskStuff with status starting,
    ''' and returns that id. Example: if TaskSeed holds 41, the seed becomes 42, 42 is saved, the
    ''' task file is DefDir &amp; "tasks\lbtask42.txt", and 42 is returned. A leftover file with
    ''' that name is deleted first; if that fails, a random temp name is used instead.
    ''' </summary>
    Function AddtoTaskList(ByVal desc As String, ByVal TaskType As String, ByVal TaskFormat As String) As Integer
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        Dim ue As Integer
        ' Getseed falls back to 2 when the registry read fails, is never below the last id issued
        ' in this run, and wraps past 1,000,000 to 1.
        Getseed()
        seedvalue += 1
        saveSeed()

        If Tasks Is Nothing Then
            TaskNumber = SeedValue
            ' starttimer is raised here when the list was empty before this task was added.
            starttimer = True
        Else
            TaskNumber = SeedValue
        End If
        Try
            ' Tasks.Length on Nothing throws, and the Catch turns that into 0, so the first entry
            ' goes to index 0.
            ue = Tasks.Length
        Catch ex As Exception
            ue = 0
        End Try

        ' ReDim Preserve adds one slot at index ue and keeps the earlier entries.
        ReDim Preserve Tasks(ue)
        Tasks(ue).taskComment = desc
        Tasks(ue).taskid = TaskNumber
        Tasks(ue).taskType = TaskType
        Tasks(ue).taskStatus = TaskStatuses.starting
        Tasks(ue).taskOutputFormat = TaskFormat

        Tasks(ue).taskfile = DefDir & "tasks\lbtask" & TaskNumber.ToString & ".txt"
        If System.IO.File.Exists(Tasks(ue).taskfile) Then
            'if it exists, then delete it
            Try
                System.IO.File.Delete(Tasks(ue).taskfile)
            Catch ex As Exception
                ZAddtolog("Unable to delete temporary file " & Tasks(ue).taskfile)
                Tasks(ue).taskfile = GetTempFileName()

            End Try
        End If

        AddtoTaskList = TaskNumber

        ' The next call reloads TaskNumber from the seed, which Getseed keeps at TaskNumber - 1 or
        ' more, so the next id is above this one.
        TaskNumber += 1
        TaskBusy = False
    End Function


    ''' <summary>
    ''' Matches case-insensitively by upper-casing both names. A Nothing DomainName throws on
    ''' ToUpper when the list is not empty.
    ''' </summary>
    Function IsanNTDomain(ByVal DomainName As String) As Boolean
        Dim i As Integer
        For i = 0 To NT_DomainList.Count - 1
            If NT_DomainList.Item(i).Name.ToUpper = DomainName.ToUpper Then
                Return True
            End If
        Next i
        Return False
    End Function

    ''' <summary>
    ''' Uses the same case-insensitive comparison, against AD_DomainList.
    ''' </summary>
    Function IsAdDomain(ByVal DomainName As String) As Boolean
        Dim i As Integer
        For i = 0 To AD_DomainList.Count - 1
            If AD_DomainList.Item(i).Name.ToUpper = DomainName.ToUpper Then
                Return True
            End If
        Next i
        Return False
    End Function

    ''' <summary>
    ''' Returns the taskType of the first matching task, the same field GetReportType returns, or
    ''' Nothing when no task matches.
    ''' </summary>
    Function GetTaskTitle(ByVal Tasknumber As Integer) As String
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        Dim i As Integer
        Dim t1 As String
        If Not Tasks Is Nothing Then
        For i = 0 To Tasks.Length - 1
            If Tasks(i).taskid = Tasknumber Then
                t1 = Tasks(i).taskType
                Exit For
            End If
        Next
        End If
        TaskBusy = False
        GetTaskTitle = t1
    End Function
    ''' <summary>
    ''' TaskBusy is cleared before the Return inside the loop, since leaving it set would make every
    ''' later task call wait forever. With no match, the result is Nothing.
    ''' </summary>
    Function GetTaskComment(ByVal Tasknumber As Integer) As String
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        Dim i As Integer
        If Not Tasks Is Nothing Then
        For i = 0 To Tasks.Length - 1
            If Tasks(i).taskid = Tasknumber Then
                TaskBusy = False

                Return Tasks(i).taskComment
            End If
        Next
        End If
        TaskBusy = False

    End Function
    ''' <summary>
    ''' Returns the taskfile path chosen by AddtoTaskList, or Nothing for an unknown id.
    ''' </summary>
    Function GetTaskLogFile(ByVal Tasknumber As Integer) As String
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        Dim i As Integer
        Dim t1 As String
        If Not Tasks Is Nothing Then
        For i = 0 To Tasks.Length - 1
            If Tasks(i).taskid = Tasknumber Then
                t1 = Tasks(i).taskfile
                Exit For
            End If
        Next
        End If
        TaskBusy = False
        GetTaskLogFile = t1
    End Function

    ''' <summary>
    ''' Only marks tasks as terminating. Work stops when its code next checks the status through
    ''' isCancellingTask or GetTaskStatus.
    ''' </summary>
    Sub CancelAllTasks()
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        Dim i As Integer
        If Not Tasks Is Nothing Then

            For i = 0 To Tasks.Length - 1
                Select Case Tasks(i).taskStatus
                    Case TaskStatuses.unknown
                    Case TaskStatuses.starting
                    Case TaskStatuses.running
                    Case TaskStatuses.ReStarting
                    Case TaskStatuses.AddJob
                    Case TaskStatuses.RunCopy

                    ' The statuses not listed above are terminating, finished, terminated and
                    ' Completed. They are skipped, so a task that already ended is not turned back
                    ' to terminating.
                    Case Else
                        'already canceled, now  aborted execution
                        GoTo skip1

                End Select
                Tasks(i).taskStatus = TaskStatuses.terminating

skip1:

            Next
        End If
        TaskBusy = False

    End Sub

    ''' <summary>
    ''' Marks the first task with this id as terminating whatever its current status, unlike
    ''' CancelAllTasks, which leaves ended tasks alone.
    ''' </summary>
    Sub CancelTask(ByVal TheNumber As Integer)
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True

        Dim i As Integer
        If Not Tasks Is Nothing Then
        For i = 0 To Tasks.Length - 1
            If Tasks(i).taskid = TheNumber Then
                Tasks(i).taskStatus = TaskStatuses.terminating
                Exit For
            End If

        Next
        End If
        TaskBusy = False

    End Sub

    ''' <summary>
    ''' Replaces, rather than appends to, the tskinfo of the first matching task. With no task list,
    ''' the text goes to the system log instead.
    ''' </summary>
    Sub AddTaskinfo(ByVal Tasknumber As Integer, ByVal somestuff As String)
        'will be used to update the task file with status of the task
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        Dim i As Integer

        If Tasks Is Nothing = False Then
            For i = 0 To Tasks.Length - 1
                If Tasks(i).taskid = Tasknumber Then
                    Tasks(i).tskinfo = somestuff
                    Exit For
                End If

            Next
        Else
            ZAddtolog("Task Error " & somestuff)
        End If

        TaskBusy = False
    End Sub

    ''' <summary>
    ''' Deletes the task's file only when its status is Completed. A failed delete is ignored, and
    ''' the loop moves on to later entries with the same id. The entry itself stays in Tasks.
    ''' </summary>
    Sub DeleteTaskFile(ByVal tasknumber As Integer)
        'will be used to update the task file with status of the task
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        Dim i, p As Integer
        If Not Tasks Is Nothing Then
        For i = 0 To Tasks.Length - 1
            If Tasks(i).taskid = tasknumber Then
                If Tasks(i).taskStatus = TaskStatuses.Completed Then
                    p = i
                    Try
                        System.IO.File.Delete(Tasks(i).taskfile)
                        Exit For
                    Catch ex As Exception

                    End Try
                End If
            End If
        Next
        End If
        TaskBusy = False
    End Sub

    ''' <summary>
    ''' Sets the status of the first task with this id. An unknown id is ignored without a log
    ''' entry, while a missing list is logged.
    ''' </summary>
    Sub SetTaskStatus(ByVal tasknumber As Integer, ByVal Status As TaskStatuses)
        'will be used to update the task file with status of the task
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        Dim i, p As Integer
        If Tasks Is Nothing = False Then

            For i = 0 To Tasks.Length - 1
                If Tasks(i).taskid = tasknumber Then
                    Tasks(i).taskStatus = Status
                    If Status = TaskStatuses.Completed Then
                        p = i
                        Try
                        Catch ex As Exception

                        End Try

                    End If
                    Exit For
                End If

            Next
        Else
            ZAddtolog("SetTaskStatus Error (" & tasknumber.ToString & ")")
        End If

        TaskBusy = False
    End Sub
    ''' <summary>
    ''' Returns taskType, the same field as GetTaskTitle, or Nothing when no task matches.
    ''' </summary>
    Function GetReportType(ByVal Tasknumber As Integer) As String
        'Returns: string value for the report. 
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        Dim i As Integer
        Dim t1 As String
        If Not Tasks Is Nothing Then
        For i = 0 To Tasks.Length - 1
            If Tasks(i).taskid = Tasknumber Then
                t1 = Tasks(i).taskType
                Exit For
            End If
        Next
        End If
        TaskBusy = False
        GetReportType = t1
    End Function

    ''' <summary>
    ''' Takes a running counter and looks up the task status only when the counter matches the
    ''' TaskAndValue mask, which limits how often TaskBusy is taken. With the mask at 30, counter 30
    ''' gives 30 And 30 = 30 and the status is checked, while counter 32 gives 0 and the result is
    ''' False at once. A negative task number exits with the default False.
    ''' </summary>
    Function isCancellingTask(ByVal counter As Integer, ByVal Tasknumber As Integer) As Boolean
        'test for -1 task number
        If (Tasknumber >= 0) Then
            If (counter And TaskAndValue) = TaskAndValue Then
                If GetTaskStatus(Tasknumber) = TaskStatuses.terminating Then
                    ZAddtolog("Task " & Tasknumber.ToString & " terminating")
                    Return True
                End If

            End If
            Return False
        Else
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Reports terminating for any id while Shuttingdown is set, without searching the list.
    ''' Otherwise returns the first matching task's status, or unknown (0) when the id is not found.
    ''' </summary>
    Function GetTaskStatus(ByVal Tasknumber As Integer) As TaskStatuses
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        If Shuttingdown Then
            TaskBusy = False

            Return TaskStatuses.terminating
        End If
        Dim i As Integer
        Dim t1 As TaskStatuses
        If Not Tasks Is Nothing Then
        For i = 0 To Tasks.Length - 1
            If Tasks(i).taskid = Tasknumber Then
                If Tasks(i).taskStatus = TaskStatuses.terminating Then
                    TaskBusy = False
                    Return TaskStatuses.terminating
                Else
                    t1 = Tasks(i).taskStatus
                    Exit For
                End If
            End If
        Next
        End If
        TaskBusy = False

        Return t1
    End Function

    ''' <summary>
    ''' Turns a distinguished name into a dotted domain name: it starts at the first DC= component
    ''' and replaces each ,DC= with a dot. For "CN=Srv,DC=corp,DC=com", DC= is found at position 8,
    ''' the remainder "DC=corp,DC=com" loses its leading DC=, and the result is "corp.com". A string
    ''' with no DC= is returned unchanged.
    ''' </summary>
    Function FixName(ByVal zo As String) As String
        Dim zString, zExtensionObject As String, zBase As String
        Dim zPosition As Integer
        zString = zo
        zBase = zo
        zExtensionObject = zo
        zPosition = InStr(UCase(zExtensionObject), "DC=")
        If zPosition = 1 Then
            'lets get that base path
            zExtensionObject = Mid(zExtensionObject, 4, Len(zExtensionObject))
        Else
            If zPosition > 0 Then
                zExtensionObject = Mid(zExtensionObject, zPosition, Len(zExtensionObject))
            End If
        End If
        ' This search and the Replace match only upper-case DC=, while the first search ignores
        ' case, so "dc=corp,dc=com" comes out as "corp,dc=com".
        zPosition = InStr(zExtensionObject, "DC=")
        If zPosition > 0 Then
            If zPosition = 1 Then
                zExtensionObject = Mid(zExtensionObject, 4, Len(zExtensionObject))
            End If
            zExtensionObject = zExtensionObject.Replace(",DC=", ".")
        End If
        Return zExtensionObject

    End Function
    ''' <summary>
    ''' Returns the output format passed to AddtoTaskList, or Nothing for an unknown id.
    ''' </summary>
    Function GetTaskFormat(ByVal Tasknumber As Integer) As String
        'Returns task format
        While TaskBusy
            Application.DoEvents()
        End While
        TaskBusy = True
        Dim i As Integer
        Dim t1 As String
        If Not Tasks Is Nothing Then
        For i = 0 To Tasks.Length - 1
            If Tasks(i).taskid = Tasknumber Then
                t1 = Tasks(i).taskOutputFormat
                Exit For
            End If
        Next
        End If
        TaskBusy = False
        GetTaskFormat = t1
    End Function
    ''' <summary>
    ''' Waits until ReportInUse is False, then sets it and stores the id. The flag is left set, so
    ''' it must be cleared before the next SetReportID or SetReportData call; otherwise that call
    ''' keeps looping.
    ''' </summary>
    Sub SetReportID(ByVal Repid As Integer)
        While ReportInUse
            Application.DoEvents()
        End While
        ReportInUse = True
        ReportTaskId = Repid
    End Sub

    ''' <summary>
    ''' Claims ReportInUse the same way SetReportID does before filling ReportInfoData, so the flag
    ''' must be cleared between calls to the two.
    ''' </summary>
    Sub SetReportData(ByVal Reptype As String, ByVal Repfile As String, ByVal Repformat As String)
        While ReportInUse
            Application.DoEvents()
        End While
        ReportInUse = True
        ReportInfoData.ReportType = Reptype
        ReportInfoData.ReportFile = Repfile
        ReportInfoData.FileType = Repformat
    End Sub


    ''' <summary>
    ''' Builds DefDir &amp; "tmp\~tmp&lt;n&gt;.txt" with n from 0 to 7253. Randomize reseeds from
    ''' the timer on each call, and the file is neither created nor checked for existence.
    ''' </summary>
    Function GetTempTextFileName() As String
        Dim rn As Integer
        Dim rvv As String

        Randomize()
        rn = Int(Rnd() * 7254)
        rvv = DefDir & "tmp\~tmp" & rn.ToString & ".txt"

        GetTempTextFileName = rvv
    End Function


    ''' <summary>
    ''' Same as GetTempTextFileName but with a .tmp extension. AddtoTaskList falls back to it when
    ''' it cannot delete an old task file.
    ''' </summary>
    Function GetTempFileName() As String
        Dim rn As Integer
        Dim rvv As String

        Randomize()
        rn = Int(Rnd() * 7254)
        rvv = DefDir & "tmp\~tmp" & rn.ToString & ".tmp"

        GetTempFileName = rvv
    End Function

    ''' <summary>
    ''' Returns False when the name is in Win_WorkGroups (compared upper-cased) and True otherwise,
    ''' including for names that are in no list. An exception, such as a Nothing dm with a non-empty
    ''' list, also returns False.
    ''' </summary>
    Function IsADomain(ByVal dm As String) As Boolean
        Dim i As Integer
        Try
            For i = 0 To Win_WorkGroups.Count - 1
                If Win_WorkGroups.Item(i).Name.ToUpper = dm.ToUpper Then
                    IsADomain = False
                    Exit Function
                End If
            Next i
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    'end global code
End Module
