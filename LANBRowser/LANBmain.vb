' Startup and environment plumbing: main collects command-line arguments, reads the user and
' domain, requires the install directory from the registry, resolves log paths, waits on the
' splash screen, checks the licence and may launch the update checker before showing Form1
' modally. Results go into GLobals, so DefDir must be set before any routine builds a path from
' it. Known workgroups, NT4 domains and AD domains persist between runs as three one-name-per-line
' .CFG files that GetDomainsFromFiles loads and SaveDomainsToFiles rewrites.
Imports System.IO
Imports Microsoft.Win32

Module LANBmain

    Public Declare Function ShellExecuteA Lib "shell32.dll" _
             (ByVal hWnd As Integer, _
              ByVal lpOperation As String, _
              ByVal lpFile As String, _
              ByVal lpParameters As String, _
              ByVal lpDirectory As String, _
              ByVal nShowCmd As Integer _
             ) As Integer

    Public SeedValue As Long

    ''' <summary>
    ''' Set True by main only when at least one argument was passed; CommandlineString then holds
    ''' them in order, and stays Nothing otherwise.
    ''' </summary>
    Public UsingCommandline As Boolean = False
    Public CommandlineString() As String
    Public Browsetarget As String = String.Empty
    Public DefaultBrowser As String = String.Empty
    Public DestMoveTo As String = String.Empty

    Public UsePart11 As Boolean = False
    ''' <summary>
    ''' main's splash loop spins until this becomes True, so the code that finishes splash
    ''' initialisation must set it or startup never moves on.
    ''' </summary>
    Public SPInitialized As Boolean = False
    Public submit_form As New frmSubmitting
    Public NewPassword As String = String.Empty
    Public UserToChange As String = String.Empty
    Public SaveFaveName As String = String.Empty
    Public Password_Change_Option As Integer = 0

    Public Shuttingdown As Boolean = False
    Public frm_Favorites As frmFavorits
    Friend MainForm As Form1
    Friend ToolForm As frmMyTools

    Public Sub GetMyUserName()
        GLobals.MyUserName = Environment.UserName
    End Sub

    Public Sub GetMyDomain()

        Try
            ' Because Or evaluates both operands, an unset USERDOMAIN throws on .Length and lands
            ' in the Catch with an empty name; only a set-but-empty USERDOMAIN reaches the
            ' USERDNSDOMAIN fallback.
            GLobals.MyDomainName = Environment.GetEnvironmentVariable("USERDOMAIN")
            If GLobals.MyDomainName Is Nothing Or GLobals.MyDomainName.Length = 0 Then
                GLobals.MyDomainName = Environment.GetEnvironmentVariable("USERDNSDOMAIN")
            End If
        Catch ex As Exception
            GLobals.MyDomainName = String.Empty
        End Try
    End Sub

    Private Sub GetMyName()
        GLobals.MyMachineName = Environment.MachineName
    End Sub

    ''' <summary>
    ''' Rebuilds the three domain lists from the .CFG files in DefDir. The loop index doubles as the
    ''' file choice and as DomainList.Type: 0 workgroups, 1 NT4 domains, 2 AD domains. A missing
    ''' file just leaves its list empty.
    ''' </summary>
    Public Sub GetDomainsFromFiles()
        Try
            ' The lists are cleared up front, so an exception part way through leaves them only
            ' partly refilled rather than holding the previous contents.
            GLobals.Win_WorkGroups.Clear()
            GLobals.NT_DomainList.Clear()
            GLobals.AD_DomainList.Clear()

            Dim DomainFilename As String
            Dim rw As String

            For i As Integer = 0 To 2
                DomainFilename = String.Empty
                Select Case i
                    Case 0 : DomainFilename = GLobals.DefDir & "WGR.CFG"
                    Case 1 : DomainFilename = GLobals.DefDir & "NT4GR.CFG"
                    Case 2 : DomainFilename = GLobals.DefDir & "ADGR.CFG"
                End Select
                If File.Exists(DomainFilename) Then
                    'Read the file
                    Dim sr As New StreamReader(DomainFilename)

                    rw = sr.ReadLine
                    Dim netinfo As New CNetEnum
                    Do While Not rw Is Nothing

                        Dim D As New DomainList
                        D.Name = Trim(rw)

                        D.Type = i
                        'if this is an NT or AD Domain then check the domain to ensure it is current
                        Dim gd As Boolean = True

                        ' NT4 and AD names are kept only if a primary DC is found for them now;
                        ' workgroups are never probed. A dropped name is logged, and since
                        ' SaveDomainsToFiles writes only what is in the lists, it leaves the file
                        ' at the next save.
                        If i > 0 Then 'We have an NT4 or AD Domain
                            Dim primarydc As String = netinfo.GetPrimaryDC(rw)
                            If primarydc.Length = 0 Then gd = False
                        End If
                        If gd Then
                            Select Case i
                                Case 0
                                    ' Only workgroups are de-duplicated, case-insensitively, so
                                    ' 'Office' is skipped after 'OFFICE'; repeated NT4 or AD lines
                                    ' each produce an entry.
                                    If Not WorkgroupDupe(D.Name) Then
                                        GLobals.Win_WorkGroups.Add(D)
                                    End If
                                Case 1 : GLobals.NT_DomainList.Add(D)
                                Case 2 : GLobals.AD_DomainList.Add(D)
                            End Select
                        Else
                            GLobals.ZAddtolog("Domain " & rw & " is not available")
                        End If
                        rw = sr.ReadLine
                    Loop
                    sr.Close()

                    netinfo = Nothing
                End If
            Next

        Catch ex As Exception
            GLobals.ZAddtolog("GetDomainsFromFiles: Error reading domain config files.  " & ex.Message)
        End Try

    End Sub

    Private Function WorkgroupDupe(ByVal s As String) As Boolean
        'This function takes the workgroup name from the Browse system and sees if 
        'it exists already.  if it does then return true.  If it doesnt then return false.
        Dim x As Integer
        For x = 0 To GLobals.Win_WorkGroups.Count - 1
            If GLobals.Win_WorkGroups(x).Name.ToUpper = s.ToUpper Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Writes each list's names one per line, in the file order GetDomainsFromFiles reads, so the
    ''' two round-trip. Each file is recreated even when its list is empty, and a failure on one
    ''' file skips the rest.
    ''' </summary>
    Public Sub SaveDomainsToFiles()
        'This routine writes the domain information to disk for the next time 
        'program runs
        Try

            Dim DomainFilename As String
            For i As Integer = 0 To 2
                DomainFilename = String.Empty
                Select Case i
                    Case 0 : DomainFilename = GLobals.DefDir & "WGR.CFG"
                    Case 1 : DomainFilename = GLobals.DefDir & "NT4GR.CFG"
                    Case 2 : DomainFilename = GLobals.DefDir & "ADGR.CFG"
                End Select
                Dim sw As New StreamWriter(DomainFilename)

                Dim x As Integer
                Select Case i
                    Case 0
                        For x = 0 To GLobals.Win_WorkGroups.Count - 1
                            sw.WriteLine(GLobals.Win_WorkGroups(x).Name)
                        Next
                    Case 1
                        For x = 0 To GLobals.NT_DomainList.Count - 1
                            sw.WriteLine(GLobals.NT_DomainList(x).Name)
                        Next

                    Case 2
                        For x = 0 To GLobals.AD_DomainList.Count - 1
                            sw.WriteLine(GLobals.AD_DomainList(x).Name)
                        Next
                End Select
                sw.Close()
            Next
        Catch ex As Exception
            GLobals.ZAddtolog("SaveDomainsToFiles: Error saving Domain config files.  " & ex.Message)
        End Try
    End Sub

    Public Function OpenInBrowser(ByVal URL As String) As Boolean
        Const SW_SHOWNORMAL As Short = 1
        Dim lngRetVal As Integer, strFilename As String
        Dim strOperation As String
        Dim hwnd As Integer = 0

        strFilename = URL
        strOperation = "open"


        Dim str1 As System.String
        Dim str2 As System.String
        str1 = 0
        str2 = 0
        lngRetVal = ShellExecuteA(hwnd, strOperation, strFilename, str1, str2, SW_SHOWNORMAL)

    End Function

    ''' <summary>
    ''' Each log path falls back to a file in DefDir when the registry value is missing, empty or
    ''' unreadable, and that default is written back. DefDir must already be set.
    ''' </summary>
    Private Sub GetLogValues()

        ' Opened read-only; defaults are written back through GLobals.SetRegValue, not through
        ' this key.
        Dim rk As RegistryKey = Registry.LocalMachine.OpenSubKey(GLobals.AppRegParmPath)
        Try
            Dim tempsystemlog As String = rk.GetValue("Systemlog")
            If tempsystemlog Is Nothing Then
                GLobals.Systemlog = GLobals.DefDir & "lb.log"
                GLobals.SetRegValue(GLobals.AppRegParmPath, "Systemlog", GLobals.Systemlog)
                Exit Try
            End If
            If tempsystemlog.Length = 0 Then
                GLobals.Systemlog = GLobals.DefDir & "lb.log"
                GLobals.SetRegValue(GLobals.AppRegParmPath, "Systemlog", GLobals.Systemlog)
                Exit Try
            End If
            GLobals.Systemlog = tempsystemlog
        Catch ex As Exception
            GLobals.Systemlog = GLobals.DefDir & "lb.log"
            GLobals.SetRegValue(GLobals.AppRegParmPath, "Systemlog", GLobals.Systemlog)
        End Try

        Try
            Dim tempchangelog As String = rk.GetValue("Changelog")
            If tempchangelog Is Nothing Then
                GLobals.Changelog = GLobals.DefDir & "lbchanges.log"
                GLobals.SetRegValue(GLobals.AppRegParmPath, "Changelog", GLobals.Changelog)
                Exit Try
            End If
            If tempchangelog.Length = 0 Then
                GLobals.Changelog = GLobals.DefDir & "lbchanges.log"
                GLobals.SetRegValue(GLobals.AppRegParmPath, "Changelog", GLobals.Changelog)
                Exit Try
            End If
            GLobals.Changelog = tempchangelog
        Catch ex As Exception
            GLobals.Changelog = GLobals.DefDir & "lbchanges.log"
            GLobals.SetRegValue(GLobals.AppRegParmPath, "Changelog", GLobals.Changelog)
        End Try
        rk.Close()

    End Sub

    ''' <summary>
    ''' Entry point. DefDir has to come from the registry before the help file, refresh dir, log
    ''' paths or task cleanup can build paths, and the program ends here if it is missing or empty.
    ''' </summary>
    <STAThread()> Sub main(ByVal szCmdLine() As String)
        Dim l As Integer = 0
        Dim timenow As DateTime = DateTime.Now

        ' Grows the array by one slot per argument; with no arguments CommandlineString stays
        ' Nothing.
        For Each i As String In szCmdLine
            ReDim Preserve CommandlineString(l)
            CommandlineString(l) = i
            l = l + 1
            UsingCommandline = True
        Next

        GetMyDomain()
        GetMyUserName()
        GLobals.DefDir = GLobals.GetRegSettings("Defdir")
        If GLobals.DefDir Is Nothing OrElse GLobals.DefDir.Length = 0 Then
            MsgBox("LANBrowser has not been installed correctly.  Please reinstall")
            End
        End If
        GLobals.Helpfile = GLobals.DefDir & "LANBrows20.chm"
        GLobals.Refreshdir = GLobals.DefDir & "tmp"
        GetLogValues()
        frm_Favorites = New frmFavorits
        Dim tmp As FrmSplash = New FrmSplash()

        frm_Favorites.Visible = False
        GLobals.Getseed()

        ' Shows the splash non-modally and pumps messages between short sleeps so it stays
        ' responsive until SPInitialized turns True; there is no timeout.
        tmp.Show()
        Do Until SPInitialized
            DoEvents()
            GLobals.Sleep(100)
        Loop
        tmp.Close()

        'Ensure that Authentication is turned off
        WMIGlobals.UseAuthentication = False

        GetMyName()
        GLobals.GetRegistrySettings()
        CleanUpTaskFiles()

        ' Without a valid licence, SetupAndCheckExpiration gets a second chance; if that also
        ' fails the licence dialog is shown and main returns before Form1 appears and before the
        ' seed is saved.
        LicModule.LicStatus = LicModule.GetLicStatus()
        If Not LicModule.LicStatus Then
            If Not LicModule.SetupAndCheckExpiration() Then
                Dim frm As New frmLicense
                frm.ShowDialog()
                Exit Sub
            End If
        End If


        ' UpdateMethod 0 skips update checks; checkUpdates acts on 1 and 2 and ignores other
        ' values.
        If GLobals.UpdateMethod <> 0 Then
            checkUpdates()
        End If

        Dim mainWindow As Form1 = New Form1
        tmp.Close()
        ' Modal, so the seed is saved and the application exits only after the main window closes.
        mainWindow.ShowDialog()

        GLobals.saveSeed()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Returns the stored timestamp, or a time eight days ago when it is missing or the key cannot
    ''' be read, so checkUpdates sees more than seven days and runs the checker on first use.
    ''' </summary>
    Private Function GetLastCheckRun() As String
        Dim valuename As String = "LastUpdateRun"

        Try
            Dim rk As RegistryKey = Registry.LocalMachine.OpenSubKey(GLobals.AppRegParmPath, True)
            Dim lastcheck As String = rk.GetValue(valuename)
            If lastcheck Is Nothing Then
                Return CStr(DateAdd("d", -8, DateTime.Now))
            End If
            Return lastcheck
        Catch ex As Exception
            Try
                Return CStr(DateAdd("d", -8, DateTime.Now))
            Catch ex2 As Exception

            End Try
        End Try
    End Function

    Private Sub SetLastCheckRun()
        Dim valuename As String = "LastUpdateRun"
        ' Written with the current culture's ToString, matching the culture-dependent
        ' DateTime.Parse in checkUpdates. Write errors are swallowed, so the next start checks
        ' again.
        Dim valuedata As String = DateTime.Now.ToString()

        Try
            Dim rk As RegistryKey = Registry.LocalMachine.OpenSubKey(GLobals.AppRegParmPath, True)
            rk.SetValue(valuename, valuedata)
            rk.Close()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Method 1 runs updatecheck.exe about once a week: a last run 8 days ago gives DateDiff 8,
    ''' which is &gt; 7, so it launches and records now; at exactly 7 days it waits. Method 2
    ''' launches the checker on every start and records nothing.
    ''' </summary>
    Private Sub checkUpdates()
        'See if we should run the updater
        Dim lastrun As String
        Dim lastruntime As DateTime

        Select Case GLobals.UpdateMethod
            Case 1
                lastrun = GetLastCheckRun()
                lastruntime = DateTime.Parse(lastrun)
                'check for an update and run an automated download

                Dim secdif As Long = DateDiff(DateInterval.Day, lastruntime, DateTime.Now)
                If secdif > 7 Then
                    'Time to update check
                    System.Diagnostics.Process.Start(GLobals.DefDir & "updatecheck.exe")
                    SetLastCheckRun()
                End If
            Case 2
                'run an update check
                System.Diagnostics.Process.Start(GLobals.DefDir & "updatecheck.exe")
        End Select
    End Sub

    ''' <summary>
    ''' Deletes leftover lbtask*.txt files from DefDir\tasks and refre* and ~tmp* files from
    ''' DefDir\tmp. Each pattern has its own Try, so a missing folder or locked file stops only that
    ''' pattern; errors are ignored.
    ''' </summary>
    Private Sub CleanUpTaskFiles()
        Try
            Dim SearchDir As String
            Dim DirList() As String

            Dim taskfile As String
            Dim deleted As Boolean = False
            SearchDir = GLobals.DefDir & "tasks"
            DirList = Directory.GetFiles(SearchDir, "lbtask*.txt")
            For Each taskfile In DirList
                File.Delete(taskfile)
                deleted = True
            Next
        Catch ex As Exception
        End Try

        'Delete leftover periodic files
        Try
            Dim SearchDir As String
            Dim DirList() As String

            SearchDir = GLobals.DefDir & "tmp"
            DirList = Directory.GetFiles(SearchDir, "refre*")
            For Each tmpfile As String In DirList
                File.Delete(tmpfile)
            Next
        Catch ex As Exception

        End Try
        'Delete leftover periodic files
        Try
            Dim SearchDir As String
            Dim DirList() As String

            SearchDir = GLobals.DefDir & "tmp"
            DirList = Directory.GetFiles(SearchDir, "~tmp*")
            For Each tmpfile As String In DirList
                File.Delete(tmpfile)
            Next
        Catch ex As Exception

        End Try

    End Sub

    Public Sub DoEvents()
        Application.DoEvents()
    End Sub

End Module
