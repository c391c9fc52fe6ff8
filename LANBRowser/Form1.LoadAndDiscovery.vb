' Handles startup, device discovery and toolbar dispatch for the main form. On load it first swaps
' a pending .new executable into place, then reads the license status, search options and saved
' window placement. It then fills ListView1 from one of three sources: a list file named after
' "LOAD:" on the command line, the saved auto-load list, or discovery of the domains in
' Search.def. Discovery clears the list and walks each selected domain through Active Directory or
' network enumeration, while a cancel dialog runs on its own thread. Include-file rows and
' manually inserted devices are added only when IsInList finds no match. Toolbar clicks are routed
' by button caption.
Imports System.IO
Imports Microsoft.Win32
Imports System.Threading
Imports System.Management
Imports System.ServiceProcess
Imports ADODB


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Each new fInsertDev is assigned here so that its AddNewDev event reaches Finsert_ReceiveDev.
    ''' Because the field is WithEvents, assigning a new instance unhooks the handlers from the
    ''' previous one.
    ''' </summary>
    Private WithEvents FInsert As fInsertDev

#End Region

#Region "Form Proc"
    ''' <summary>
    ''' Stores the window position and size under the value names mfrmx, mfrmy, mfrmW and mfrmH.
    ''' GetFormLocationAndSize reads the same names on the next load.
    ''' </summary>
    Private Sub SetFormLocationAndSize()
        Dim X, Y, W As Integer
        X = Me.Location.X
        Y = Me.Location.Y
        W = Me.Width
        Dim z As Integer
        z = Me.Height
        GLobals.SetRegValue(GLobals.AppRegParmPath, "mfrmx", X.ToString)
        GLobals.SetRegValue(GLobals.AppRegParmPath, "mfrmy", Y.ToString)
        GLobals.SetRegValue(GLobals.AppRegParmPath, "mfrmW", W.ToString)
        GLobals.SetRegValue(GLobals.AppRegParmPath, "mfrmH", z.ToString)
    End Sub
    Private Sub GetFormLocationAndSize()
        Dim Txml, Tyml, TWml, THml As String
        Txml = GLobals.GetRegSettings("mfrmx")
        Tyml = GLobals.GetRegSettings("mfrmy")
        TWml = GLobals.GetRegSettings("mfrmW")
        THml = GLobals.GetRegSettings("mfrmH")
        ' A missing X value skips the whole restore. So does any other missing or negative value,
        ' and the form keeps its designer placement.
        If Txml Is Nothing Then
        Else
            If Tyml Is Nothing Then Exit Sub
            If TWml Is Nothing Then Exit Sub
            If THml Is Nothing Then Exit Sub
            If CDbl(Txml) < 0 Then Exit Sub
            If CDbl(Tyml) < 0 Then Exit Sub
            If CDbl(TWml) < 0 Then Exit Sub
            If CDbl(THml) < 0 Then Exit Sub
            Dim TempPt As System.Drawing.Point
            Dim W, H As Integer
            ' Val is used for the conversion even though CDbl already checked the values, so a
            ' fractional string such as "10.7" truncates when it is assigned to an Integer.
            TempPt = New Point(Val(Txml), Val(Tyml))
            W = Val(TWml)
            H = Val(THml)
            Me.Location = TempPt
            Me.Width = W
            Me.Height = H
        End If

    End Sub
    ''' <summary>
    ''' If a .new file exists, the current .exe is moved aside to a time-stamped name and the .new
    ''' file is renamed into its place. If the old file cannot be moved aside, the swap is abandoned
    ''' so the existing .exe is not lost.
    ''' </summary>
    Private Sub CheckForUpdatetoSWupdate()
        Try
            Dim srcfile As String
            Dim dstfile As String
            Dim newFileName, oldfilename As String
            srcfile = GLobals.DefDir + "softupdate20.new"
            dstfile = GLobals.DefDir + "softupdate20.exe"
            If File.Exists(srcfile) Then
                If File.Exists(dstfile) Then
                    Try
                        ' The suffix joins month, day, hour and minute without padding. For
                        ' example, 3 March at 09:05 gives ".3395", so two different times can
                        ' produce the same name and make the move fail.
                        newFileName = dstfile + "." + Now.Month.ToString + Now.Day.ToString + Now.Hour.ToString + Now.Minute.ToString
                        File.Move(dstfile, newFileName)
                    Catch ex As Exception
                        GLobals.ZAddtolog("Error renaming " + dstfile + ".  Rename the file and to softupdate20.old and rename softupdate20.new to softupdate20.exe. Error " + ex.Message)
                        Exit Sub
                    End Try
                End If
                oldfilename = srcfile
                newFileName = dstfile
                Try
                    File.Move(srcfile, dstfile)
                    GLobals.ZAddtolog("Softupdate was updated.")
                Catch ex As Exception
                    GLobals.ZAddtolog("Error renaming Softupdate20.new to Softupdate20.exe. " + ex.Message)
                End Try
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Maps the option strings from GetSearchOpts onto the global filters. Indexes 0, 1 and 2 are
    ''' on only when Val gives 1, so a blank or non-numeric entry counts as off.
    ''' </summary>
    Private Sub SearchOpts()
        Dim opts() As String
        opts = GLobals.GetSearchOpts()
        If Val(opts(0)) = 1 Then
            GLobals.ShowServers = True
        Else
            GLobals.ShowServers = False
        End If
        If Val(opts(1)) = 1 Then
            GLobals.ShowWorkstations = True
        Else
            GLobals.ShowWorkstations = False
        End If
        If Val(opts(2)) = 1 Then
            GLobals.ShowWindows = True
        Else
            GLobals.ShowWindows = False
        End If
        Dim TI As Integer
        ' Index 4 is a bit mask that is stored whole in IncludeOpt. Only the bit worth 4 is tested
        ' here, so "6" gives 6 And 4 = 4 and turns IncNonWin on.
        TI = CInt(Val(opts(4)))
        GLobals.IncludeOpt = TI
        If TI And 4 Then
            GLobals.IncNonWin = True
        Else
            GLobals.IncNonWin = False
        End If
    End Sub
    ''' <summary>
    ''' Each line of Search.def becomes one domain after Trim, blank lines included. Discovery runs
    ''' only when the file has at least one line. Errors are swallowed.
    ''' </summary>
    Private Sub LoadDefault()
        'read in the default domain list
        If Not File.Exists(GLobals.DefDir + "Search.def") Then Exit Sub

        ' The reader is closed only on the success path. If a read fails, the exception is
        ' discarded and discovery does not run.
        Try
            Dim coll As New Collection
            Dim sr As StreamReader
            Dim line As String
            sr = New StreamReader(GLobals.DefDir + "Search.def")
            line = sr.ReadLine()
            Do While Not line Is Nothing
                coll.Add(Trim(line))
                line = sr.ReadLine
            Loop
            sr.Close()
            If coll.Count > 0 Then
                GLobals.SelectedDomains = coll
                DiscoverDevices()
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns True as soon as one LBUpdate*.txt file is found in the tmp folder under DefDir. If
    ''' the folder is missing, GetFiles throws, and the error is logged and False is returned.
    ''' </summary>
    Private Function ArethereReadmefiles() As Boolean
        Try
            Dim TopDir As String
            Dim TFiles() As String
            Dim file As String
            TopDir = GLobals.DefDir + "tmp"
            TFiles = Directory.GetFiles(TopDir, "LBUpdate*.txt")
            Dim result As Boolean
            result = False
            For Each file In TFiles
                result = True
                Exit For
            Next
            ArethereReadmefiles = result
        Catch ex As Exception
            GLobals.ZAddtolog("Error loading readme file for the recent update.  The error was " + ex.Message + ".  Browse to the [LANBrowser\tmp\] folder to view the readme files.")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Order matters here. The executable swap runs before anything else. MainForm is published
    ''' before the options are read. The readme notice is shown modally before any list is loaded,
    ''' so discovery waits until it is dismissed.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CheckForUpdatetoSWupdate()
        StartTimerIfNeeded()
        LicModule.LicStatus = LicModule.GetLicStatus()
        If LicModule.LicStatus Then
            Me.Text = "LANBrowser Licensed Version"
        Else
            Me.Text = "LANBrowser Demo Version"
        End If

        LANBmain.MainForm = Me
        SearchOpts()
        GetFormLocationAndSize()
        HelpProvider1.HelpNamespace = GLobals.DefDir + "LANBrows20.chm"
        GLobals.Helpfile = HelpProvider1.HelpNamespace.ToString
        'show readme Files
        'in tmp\LBUpdate
        If ArethereReadmefiles() Then
            Dim frmUpd As New frmUpdateNotice
            frmUpd.ShowDialog(Me)
        End If

        If UsingCommandline Then
            'look for clParse
            Dim astr As String
            Dim I As Integer
            ' The command-line arguments are rejoined with single spaces so that a path split
            ' across arguments becomes one string again.
            For I = 0 To CommandlineString.Length - 1
                astr = astr + CommandlineString(I)
                If I < CommandlineString.Length - 1 Then
                    astr = astr + " "
                End If
            Next I
            Dim K As Integer
            K = InStr(astr.ToUpper, "LOAD: ")
            If K > 0 Then
                Dim fn1 As String
                ' K is the 1-based position of the "L" in "LOAD: ", so K+5 lands on the space
                ' after the colon, and Trim removes it. For "/x LOAD: C:\a.lst", K is 4, Mid
                ' starts at 9 and gives " C:\a.lst", and the file name becomes "C:\a.lst".
                fn1 = Trim(Mid(astr, K + 5, astr.Length))
                AutoLoadDevList(fn1)
                Try
                    ' The list file is deleted once it has been loaded, so it is used for one
                    ' start only. A failed delete is ignored.
                    File.Delete(fn1)
                Catch ex As Exception

                End Try
            End If
            ' Cleared so the command-line path is taken only on this first load.
            UsingCommandline = False
        Else
            Dim Res As Integer
            Dim AutoLoadFileName As String
            AutoLoadFileName = GLobals.ReadRegValue(GLobals.AppRegParmPath, "AutoLoadFileName")
            ' CInt needs the stored value to be numeric.
            Res = CInt(GLobals.ReadRegValue(GLobals.AppRegParmPath, "AutoLoad"))
            ' AutoLoad = 1 loads the saved list, and an optional timer starts verification a
            ' second later. Any other value falls back to the default domains in Search.def.
            If Res = 1 Then
                AutoLoadDevList(AutoLoadFileName)
                If GLobals.VerifyAfterLoad Then
                    Timer2.Interval = 1000
                    Timer2.Enabled = True
                End If
            Else
                LoadDefault()
            End If
        End If
        Dim tStr As String
        tStr = modImpersonate.GetIdentity()
        StatusBar1.Panels(3).Text = GLobals.MyDomainName + "\" + GLobals.MyUserName
        UpdateStatusBarCount()
        GetToolsList()
        StatusBar1.Panels(2).Text = "Tasks Running: 0"
    End Sub
    ''' <summary>
    ''' Panel 0 shows the number of rows in ListView1. Panel 1 shows NT and AD domains added
    ''' together, then workgroups. For example, 2 NT domains, 1 AD domain and 3 workgroups give
    ''' "Domains/Workgroups:3/3".
    ''' </summary>
    Private Sub UpdateStatusBarCount()
        StatusBar1.Panels(0).Text = "DEVICES:" + CStr(ListView1.Items.Count)
        StatusBar1.Panels(1).Text = "Domains/Workgroups:" + CStr(GLobals.NT_DomainList.Count + GLobals.AD_DomainList.Count) + "/" + CStr(GLobals.Win_WorkGroups.Count)
    End Sub
    ''' <summary>
    ''' Same parsing as ReadInclude, but run once per searched domain. Unlike ReadInclude, it gives
    ''' no icon to a type of "DC".
    ''' </summary>
    Private Sub ReadInclude2(ByVal dom As String)
        Dim IncFN1 As String
        Dim sr As StreamReader
        Dim st As String
        Dim sarry() As String
        Dim addit As Boolean
        Dim litem As System.Windows.Forms.ListViewItem
        Try
            Dim ucase As String
            IncFN1 = GLobals.DefDir + "Incdev.ini"
            If Not File.Exists(IncFN1) Then Exit Sub
            sr = New StreamReader(IncFN1)
            st = sr.ReadLine
            Do While Not st Is Nothing
                ' Each tab-separated field becomes one column of the row. Field 0 is the name,
                ' field 1 the type, field 4 the IP address that IsInList compares, and field 7 the
                ' include flag.
                sarry = st.Split(CChar(ControlChars.Tab))
                Try
                    addit = True
                    ' A line with fewer than eight fields throws here. The inner Catch then skips
                    ' that line and reading goes on with the next one.
                    If sarry(7).ToUpper <> "YES" Then addit = False
                    If addit And Not GLobals.IncNonWin Then
                        If (InStr(sarry(1).ToUpper, "NON WINDOWS") > 0) Then addit = False
                    End If
                    ' Because And does not short-circuit, IsInList runs even for excluded lines.
                    ' The Else branch is taken both for duplicates and for lines excluded by the
                    ' flag or the filter, and both are logged with the same message.
                    If addit And Not IsInList(sarry(0), sarry(4)) Then
                        litem = New ListViewItem(sarry)
                        ucase = sarry(1).ToUpper
                        ' Types that match none of these captions keep the default ImageIndex of
                        ' -1, so they show without an icon.
                        If ucase = "PRIMARYDC" Then
                            litem.ImageIndex = 0
                        ElseIf ucase = "BACKUPDC" Then
                            litem.ImageIndex = 1
                        ElseIf ucase = "SERVER" Then
                            litem.ImageIndex = 2
                        ElseIf ucase = "WORKSTATION" Then
                            litem.ImageIndex = 3
                        ElseIf ucase = "WINDOWS" Then
                            litem.ImageIndex = 4
                        ElseIf ucase = "NON-WINDOWS" OrElse ucase = "NON WINDOWS" Then
                            litem.ImageIndex = 5
                        End If
                        ListView1.Items.Add(litem)
                    Else
                        GLobals.ZAddtolog("Device " & sarry(0) & " is in the include list but is already visible")
                    End If
                Catch ex As Exception
                    'probably an invalid line we'll try to read another line
                End Try
                st = sr.ReadLine()
            Loop
            sr.Close()
        Catch ex As Exception
            MsgBox("Error reading include file.  " + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds every device flagged "YES" in Incdev.ini that is not already listed. It skips text
    ''' containing "NON WINDOWS" unless IncNonWin is set; that test matches only the spelling with a
    ''' space, not "NON-WINDOWS".
    ''' </summary>
    Private Sub ReadInclude()
        Dim IncFN1 As String
        Dim sr As StreamReader
        Dim st As String
        Dim sarry() As String
        Dim addit As Boolean
        Dim litem As System.Windows.Forms.ListViewItem
        Try
            Dim ucase As String
            IncFN1 = GLobals.DefDir + "Incdev.ini"
            If Not File.Exists(IncFN1) Then Exit Sub
            sr = New StreamReader(IncFN1)
            st = sr.ReadLine
            Do While Not st Is Nothing
                sarry = st.Split(CChar(ControlChars.Tab))
                Try
                    addit = True
                    ' items 7 is the include item
                    addit = sarry(7).ToUpper = "YES"
                    If addit AndAlso Not GLobals.IncNonWin Then
                        If InStr(sarry(1).ToUpper, "NON WINDOWS") > 0 Then addit = False
                    End If
                    If addit Then
                        If Not IsInList(sarry(0), sarry(4)) Then
                            litem = New ListViewItem(sarry)
                            ucase = sarry(1).ToUpper
                            ' "DC" shares icon 0 with "PrimaryDC" here.
                            If ucase = "PRIMARYDC" OrElse ucase = "DC" Then
                                litem.ImageIndex = 0
                            ElseIf ucase = "BACKUPDC" Then
                                litem.ImageIndex = 1
                            ElseIf ucase = "SERVER" Then
                                litem.ImageIndex = 2
                            ElseIf ucase = "WORKSTATION" Then
                                litem.ImageIndex = 3
                            ElseIf ucase = "WINDOWS" Then
                                litem.ImageIndex = 4
                            ElseIf ucase = "NON-WINDOWS" OrElse ucase = "NON WINDOWS" Then
                                litem.ImageIndex = 5
                            End If
                            ListView1.Items.Add(litem)
                        Else
                            GLobals.ZAddtolog("Device " & sarry(0) & " is in the include list but is already visible")
                        End If

                    End If
                Catch ex As Exception

                End Try
                st = sr.ReadLine()
            Loop
            sr.Close()
        Catch ex As Exception
            MsgBox("Error reading include file.  " + ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' The six arguments form the columns in the same order as the include file, so the IP address
    ''' sits in column 4, where IsInList looks for it. Inserted devices always get icon 0.
    ''' </summary>
    Private Sub Finsert_ReceiveDev(ByVal name As String, ByVal type As String, ByVal domain As String, ByVal version As String, ByVal ip As String, ByVal adpath As String) Handles FInsert.AddNewDev
        Dim itm() As String = {name, type, domain, version, ip, adpath}

        If Not IsInList(name, ip) Then
            Dim litem As New System.Windows.Forms.ListViewItem(itm)
            litem.ImageIndex = 0
            ListView1.Items.Add(litem)
        Else
            GLobals.ZAddtolog("Device " & name & " was not included because it is already in the list")
        End If
    End Sub
    Private Function IsInList(ByVal Dev As String, ByVal bip As String) As Boolean
        IsInList = False
        Dim I As Integer
        For I = 0 To ListView1.Items.Count - 1
            If ListView1.Items(I).Text.ToUpper = Dev.ToUpper Then
                IsInList = True : Exit Function
            ElseIf InStr(ListView1.Items(I).Text.ToUpper, Dev.ToUpper + ".") = 1 Then
                If ListView1.Items(I).SubItems(4).Text.ToUpper = bip.ToUpper Then
                    IsInList = True
                    Exit Function
                End If
            End If
            ' This is the reverse prefix test: Dev is the longer, dotted name. It is checked even
            ' when the previous branch found the prefix but a different IP.
            If InStr(Dev.ToUpper, ListView1.Items(I).Text.ToUpper + ".") = 1 Then
                If ListView1.Items(I).SubItems(4).Text.ToUpper = bip.ToUpper Then
                    IsInList = True
                    Exit Function
                End If
            End If

        Next

    End Function
    ''' <summary>
    ''' The insert form is modeless, and each call creates a new one. Rows arrive later through the
    ''' AddNewDev event.
    ''' </summary>
    Private Sub InsertDevice()
        FInsert = New fInsertDev()
        FInsert.Show()

    End Sub
    Private Sub ListView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyUp
        If e.KeyValue = Keys.Insert Then
            'insert key
            InsertDevice()
        End If
    End Sub
#End Region
#Region "other procs"
    ''' <summary>
    ''' Discovery runs only when the criteria dialog returns OK. DiscoverDevices overwrites panel 0
    ''' with the count, so the "Done" text replaces that count until UpdateStatusBarCount runs
    ''' again.
    ''' </summary>
    Private Sub SearchForDevices()
        Dim TFrm As New frSearchCri()
        Dim rButton As DialogResult
        rButton = TFrm.ShowDialog(Me)
        If rButton = Windows.Forms.DialogResult.OK Then
            StatusBar1.Panels(0).Text = "Searching.."
            DiscoverDevices()
            StatusBar1.Panels(0).Text = "Done"
        End If


    End Sub
    ''' <summary>
    ''' Builds the device list anew from GLobals.SelectedDomains, under the cancel dialog. An entry
    ''' holding "DC=" is an Active Directory domain or container: ADDevAdd walks it and reports each
    ''' computer through NewDevList (sub-containers come back through NewDevList2). Any other entry
    ''' is a workgroup or NT domain, enumerated through CNetEnum with the same server, workstation
    ''' and Windows filters. Devices of the include list (Incdev.ini) are added as IncludeOpt says.
    ''' </summary>
    Private Sub DiscoverDevices()
        ' CancelUp stays True while discovery should continue. The cancel dialog can clear it, and
        ' it is checked before each domain and before each enumerated device.
        ListView1.Items.Clear()
        GLobals.CancelUp = True
        ccl = New CancelClass
        Dim dlgthread As New Thread(AddressOf ccl.StartCancelDlg)
        ' The cancel dialog runs a Windows Forms form on its own thread, so that thread is set to
        ' single-threaded apartment before it starts.
        dlgthread.SetApartmentState(ApartmentState.STA)
        dlgthread.Start()
        ADDevAdd = New ADDevClass
        ' Exclusions are loaded once before the loop, and the same ADDevAdd instance serves every
        ' domain.
        ADDevAdd.LoadExclusions()
        Dim dom As String
        For Each dom In GLobals.SelectedDomains
            If GLobals.CancelUp = False Then Exit For
            If InStr(dom.ToUpper, "DC=") > 0 Then
                ccl.AddTxtToThread1("Searching " & dom)
                ADDevAdd.GetDirectoryDevs(dom, GLobals.ShowServers, GLobals.ShowWorkstations, GLobals.ShowWindows, True)
            Else
                ccl.AddTxtToThread1("Searching " & dom)
                Dim netenum As New CNetEnum
                ' If DEVICES throws, count stays 0, so the domain contributes no rows but the loop
                ' moves on to the next domain.
                Dim count As Integer = 0
                Try
                    count = netenum.DEVICES(dom, GLobals.ShowServers, GLobals.ShowWorkstations, GLobals.ShowWindows)
                Catch ex As Exception
                    GLobals.ZAddtolog("DiscoverDevices: unable to enumerate " & dom & ". " & ex.Message)
                End Try
                For i As Integer = 0 To count - 1
                    If GLobals.CancelUp = False Then Exit For
                    ' Names that ADDevAdd.IsInList reports are skipped before any row is built.
                    If ADDevAdd.IsInList(netenum.GetDevName(i)) Then Continue For
                    Try
                        ' Each device is added through the same handler used by the Active
                        ' Directory walk. Its type first goes through AdDomainController, so DCs
                        ' of known AD domains are relabelled.
                        ADDevAdd_NewDevList(netenum.GetDevName(i), AdDomainController(netenum.GetDeviceType(i), dom), dom, netenum.GetVersion(i))
                    Catch ex As Exception
                        GLobals.ZAddtolog("DiscoverDevices: " & netenum.GetDevName(i) & " in " & dom & " not added. " & ex.Message)
                    End Try
                Next
            End If
            ' Include rows are read per domain when the domonly bits are set in IncludeOpt.
            If (GLobals.IncludeOpt And GLobals.IncludeOpts.domonly) = GLobals.IncludeOpts.domonly Then ReadInclude2(dom)
        Next
        ' After the loop, the whole include file is read once when masking IncludeOpt with domonly
        ' gives includeall.
        If (GLobals.IncludeOpt And GLobals.IncludeOpts.domonly) = GLobals.IncludeOpts.includeall Then ReadInclude()
        ' The dialog may still be opening on its own thread; it is closed once it is up.
        Do While dlgthread.IsAlive AndAlso Not ccl.CheckIfUp()
            Thread.Sleep(50)
        Loop
        ' OkToClose is set before the close request is sent to the dialog.
        GLobals.OkToClose = True
        If dlgthread.IsAlive Then ccl.SendCloseToDLG()
        UpdateStatusBarCount()
    End Sub
    Private Sub Start_Here_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Start_Here.Click
        SearchForDevices()
        UpdateStatusBarCount()

    End Sub
    ''' <summary>
    ''' Only the exact, case-sensitive types "PrimaryDC" and "BackupDC" are considered, and only
    ''' when ZDomain matches an AD domain name, ignoring case. For example, ("BackupDC", "corp")
    ''' with "CORP" in AD_DomainList returns "Domain Controller". Any other input returns OldType
    ''' unchanged.
    ''' </summary>
    Private Function AdDomainController(ByVal OldType As String, ByVal ZDomain As String) As String
        Dim I As Integer
        AdDomainController = OldType
        Select Case OldType
            Case "PrimaryDC"
            Case "BackupDC"
            Case Else
                Exit Function
        End Select
        For I = 0 To GLobals.AD_DomainList.Count - 1
            If ZDomain.ToUpper = GLobals.AD_DomainList(I).Name.ToUpper Then
                AdDomainController = "Domain Controller"
                Exit Function
            End If
        Next I

    End Function
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        'using the button.text value select the correct action

        Dim cmd As String
        ' Dispatch uses the upper-cased button caption, so renaming a button's text without
        ' changing the matching Case sends it to the "Unknown" message.
        cmd = e.Button.Text.ToUpper

        Select Case cmd
            Case "SAVE SELECTED"
                SaveSelected()
            Case "SAVE LIST"
                SaveFile()
            Case "SAVE TO AUTOLOAD"
                SaveAutoLoad()
            Case "EXIT"
                CloseDown()
            Case "SEARCH"
                SearchForDevices()
            Case "REFRESH"
                Refreshit()
            Case "PRINT"
                Doprint()
            Case "SERVICES"
                Dim ItemCount As Integer
                Try
                    ItemCount = ListView1.SelectedItems.Count
                    ' A single selected device opens the one-device view. Zero or several selected
                    ' devices go to the multi-device routine.
                    If ItemCount = 1 Then
                        OpenServices()
                    Else
                        Ent_Services()
                    End If
                Catch ex As Exception

                End Try
            Case "CONNECTIONS"
                Try
                    Dim ItemCount As Integer
                    ItemCount = ListView1.SelectedItems.Count
                    If ItemCount = 1 Then
                        ' Both branches record the selections with GetGlobalSelections before
                        ' calling their routine.
                        GetGlobalSelections("Connections")
                        Connections_ENT()
                    Else
                        GetGlobalSelections("Connections")
                        Connect_Ent()
                    End If
                Catch ex As Exception

                End Try

            Case "SHARES"
                Try
                    Dim ItemCount As Integer
                    ItemCount = ListView1.SelectedItems.Count
                    If ItemCount = 1 Then
                        OpenShares()
                    Else
                        Ent_Shares()
                    End If
                Catch ex As Exception

                End Try
            Case "LOCAL USERS", "DOMAIN USERS"
                Dim I As Integer
                Dim hasdc, hasOther As Boolean
                hasdc = False : hasOther = False
                Dim mtype As String
                Try
                    ' Every selected row is classed as DC or non-DC from column 1. Types outside
                    ' these cases count as neither and so never block the mix check.
                    For Each I In ListView1.SelectedIndices
                        'get the device type
                        mtype = ListView1.Items(I).SubItems(1).Text.ToUpper
                        Select Case mtype
                            Case "WORKSTATION", "SERVER"
                                hasOther = True
                            Case "MEMBER"
                                hasOther = True
                            Case "DC"
                                hasdc = True
                            Case "PRIMARYDC"
                                hasdc = True
                            Case "BACKUPDC"
                                hasdc = True
                            Case Else
                        End Select
                    Next I
                    If hasdc And hasOther Then
                        MsgBox("You must select either all Domain Controllers or All non domain controllers but not both")
                        Exit Sub
                    End If
                Catch ex As Exception

                End Try
                Try
                    Dim ItemCount As Integer
                    ItemCount = ListView1.SelectedItems.Count
                    If ItemCount = 1 Then
                        GetGlobalSelectionsDev("USERS")
                        Dim dtype As String
                        dtype = GetDeviceType()
                        If dtype.Length = 0 Then Exit Sub
                        Dim MyThread As Thread
                        ' For a single device, the users query runs on a worker thread.
                        ' UseAuthentication is cleared before the thread starts, and the UI thread
                        ' then pauses for one second.
                        MyThread = New Thread(AddressOf UsersThread)
                        WMIGlobals.UseAuthentication = False
                        MyThread.Start()
                        StartTimerIfNeeded()
                        System.Threading.Thread.Sleep(1000)
                    Else
                        LocUser_Ent()
                    End If
                Catch ex As Exception

                End Try


            Case "LOCAL GROUPS", "DOMAIN GROUPS"
                Tools_Groups()

            Case "EVENTLOGS"
                doeventlogs()

            Case "DISK INFORMATION"
                DoDiskInfo()
            Case "OPEN FILES"
                DoOpenfiles()
            Case "PROCESSES"
                doprocesses()
            Case "INSTALLED PROGRAMS"
                doinstalledprograms()
            Case "NETWORK INFORMATION"
                donetworkinfo()
            Case "COMPUTER INFORMATION"
                docompinfo()
            Case "TERMINAL SERVICES"
                DoTermServ()
            Case "SCHEDULED JOBS"
                DoschedJobs()
            Case "EXPLORE"
                ExploreIT()
            Case "INSERT DEVICE"
                InsertDevice()
            Case "REMOVE DEVICE"
                RemoveDevice()
            Case "NTFS PERMISSIONS"
                DoNTFSPerm()
            Case "FILE PROPERTIES"
                dofileprops()
            Case "FILE CONTENTS"
                DoFileContents()
            Case "FILE COMPARE"
                dofilecompare()
            Case "FILE COPY"
                docopyfiles()

            Case Else
                MsgBox("Unknown " + cmd)
        End Select
    End Sub
    ''' <summary>
    ''' The shutdown flag and task cancellation are set before settings are saved and the form
    ''' closes.
    ''' </summary>
    Private Sub CloseDown()
        Shuttingdown = True
        GLobals.TaskAndValue = 5
        GLobals.CancelAllTasks()
        GLobals.SaveRegistrySettings()
        Me.Close()
    End Sub
#End Region

#Region " Help about menus and Options"
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Enterprise_top.Click

    End Sub
    Private Sub doSearch_Browse(ByVal Domname As String)
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles about_help.Click
        Dim fsr As New FrmAbout
        fsr.ShowDialog(Me)

    End Sub


#End Region

    Private Sub Form1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If Initialized Then
            ' The list keeps a 20-pixel margin in width and a 150-pixel margin in height. An
            ' 800×600 form gives a 780×450 list. The thresholds stop the size from going negative,
            ' and ListView2 copies ListView1's size.
            If Me.Width > 20 Then
                ListView1.Width = Me.Width - 20
                ListView2.Width = ListView1.Width
            End If
            If Me.Height > 150 Then
                ListView1.Height = Me.Height - 150
                ListView2.Height = ListView1.Height
            End If
        End If
    End Sub
    Private Sub tools_top_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tools_Top.Click
        If ListView1.SelectedItems.Count = 0 Then

        End If
    End Sub
    Private Sub ListView1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
