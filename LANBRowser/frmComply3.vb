' Lists facts about one networked device in ListBox1 so the user can pick entries to hand back to
' the caller. On Load, Routine (upper-cased) selects one routine, which reads the device named by
' Devname through WMI, the remote registry, the service controller or an ADSI WinNT object. In WMI
' mode, ListBox2 instead lists class names read from a file under DefDir, and choosing a class
' fills ListBox3 with that class's property names. Button1 raises ShowData for each selected entry
' or class:property pair, or raises ShowData1 with a drive or partition and its size cut out of
' the displayed text, then closes with OK. Devname and Routine must be set before the form is
' shown, because Load reads them.
Imports Microsoft.Win32
Public Class frmComply3
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region
    Public Devname As String = ""
    ''' <summary>
    ''' Routine is compared after ToUpper in both Load and Button1_Click, so the caller may pass any
    ''' letter case of the strings tested there.
    ''' </summary>
    Public Routine As String = ""


    ''' <summary>
    ''' ShowData carries one chosen entry as text; ShowData1 carries a drive letter or partition
    ''' number together with its size text, as cut apart in Button1_Click.
    ''' </summary>
    Public Event ShowData(ByVal s As String)
    Public Event ShowData1(ByVal s As String, ByVal s1 As String)


    Private Sub frmComply3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'This causes the criteria and second listboxes to be hidden unless overridden 
        ListBox2.Visible = False
        ListBox3.Visible = False
        Label1.Visible = False
        Label2.Visible = False
        Label3.Visible = False
        'Routine specifies which action to take
        Select Case Routine.ToUpper
            Case "OPERATING SYSTEM"
                ShowOS()
            ' Both the service pack and the hotfix names go into ListBox1, with the service pack
            ' entry first.
            Case "SERVICE PACK/HOTFIXES"
                ShowServicePack()
                DisplayHotfixes()
            Case "RAM"
                ShowRam()
            Case "CPU"
                ShowCPU()
            Case "VOLUMES"
                ShowVolumes()
            Case "RAM"
                ShowRam()
            Case "PARTITION SIZE"
                ShowParts()
            Case "SERVICES"
                Showservs()
            Case "PROGRAMS"
                ShowProgs()
            Case "WMI"
                ' The class and property lists replace ListBox1, and because ListBox2 becomes
                ' visible, Button1_Click skips its empty-ListBox1 check.
                ListBox1.Visible = False
                ListBox2.Visible = True
                ListBox3.Visible = True
                Label1.Visible = True
                Label2.Visible = True
                Label3.Visible = True
                ShowWMIClasses()
        End Select

    End Sub
    ''' <summary>
    ''' Fills ListBox2 with one class name per line from WMIClasses.dat in DefDir, building the file
    ''' first through frmWMIBuild when it is absent.
    ''' </summary>
    Private Sub ShowWMIClasses()
        Dim objclass, objWMI As Object
        Dim volpath As String
        Dim f As String
        Try
            ' Connects to root\cimv2 on the local machine, not on Devname; a failure here jumps to
            ' the Catch before the list is touched.
            objWMI = GetObject("winmgmts:\\localhost\root\cimv2")
            volpath = DefDir & "WMIClasses.dat"
            ListBox2.Items.Clear()
            If System.IO.File.Exists(volpath) = False Then
                Dim frm As New frmWMIBuild
                frm.ShowDialog(Me)
            End If
            ' The file is checked again after the build dialog closes, so if no file was written,
            ' ListBox2 simply stays empty.
            If System.IO.File.Exists(volpath) Then
                Dim sr As New System.IO.StreamReader(volpath)
                f = sr.ReadLine
                ' Reads until ReadLine returns Nothing at end of file; a blank line is added as an
                ' empty entry.
                While f Is Nothing = False
                    ListBox2.Items.Add(f)
                    f = sr.ReadLine
                End While
                sr.Close()
            End If
        Catch err As Exception
            MsgBox("Unable to create WMI Class list file " & err.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every ListBox2 selection change and replaces ListBox3 with the property names of the
    ''' selected class.
    ''' </summary>
    Private Sub ChangeProps()
        Dim objlist, wmiobj, prop As Object
        Dim ix As Integer = ListBox2.SelectedIndex
        Dim s As String = ListBox2.Items(ix)
        Dim wquery As New System.Management.SelectQuery(s)
        wmiobj = GetObject("winmgmts:\\localhost\root\cimv2")
        ' Get with a bare class name returns the class definition rather than its instances, so
        ' properties_ lists the class's properties even when no instance exists.
        objlist = wmiobj.Get(s)

        ListBox3.Items.Clear()
        For Each prop In objlist.properties_
            ListBox3.Items.Add(prop.name)
        Next
    End Sub
    ''' <summary>
    ''' Lists program names from the subkeys of the Uninstall key in the device's remote HKLM. Each
    ''' subkey is tried for DisplayName first; when that is missing or its lookup throws,
    ''' QuietDisplayName is tried instead.
    ''' </summary>
    Private Sub ShowProgs()

        Dim UninstallKey As String = _
          "SOFTWARE\Microsoft\Windows\Currentversion\Uninstall"
        Dim appName As String, baseKey, k1 As RegistryKey
        Dim sk1, keyArr() As String
        Dim i As Integer, uiKey, stmpkey As RegistryKey
        Dim subkey As String
        Try
            baseKey = RegistryKey.OpenRemoteBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Devname)
            k1 = baseKey.OpenSubKey(UninstallKey, False)

            appname = ""
            keyarr = k1.GetSubKeyNames
            For i = 0 To keyarr.Length - 1
                'System DIsplayname
                Try
                    subkey = UninstallKey & "\" & keyarr(i)
                    sTmpKey = baseKey.OpenSubKey(subkey, False)
                    ' A missing value makes CStr return Nothing, and a subkey that fails to open
                    ' throws on GetValue; both leave appName Nothing and trigger the
                    ' QuietDisplayName fallback.
                    appName = CStr(sTmpKey.GetValue("DisplayName"))
                Catch err As Exception
                    appName = Nothing
                Finally
                    If sTmpKey IsNot Nothing Then sTmpKey.Close()
                End Try

                'Quiet Displayname
                If appname Is Nothing Then
                    Try
                        sk1 = UninstallKey & "\" & keyArr(i)
                        UIKey = baseKey.OpenSubKey(sk1, False)
                        appname = CStr(UIkey.GetValue("QuietDisplayName"))
                    Catch err As Exception
                        ' A failed fallback lookup still lists the subkey, shown as "N/A".
                        appname = "N/A"
                    Finally
                        If UIKey IsNot Nothing Then UIKey.Close()

                    End Try
                End If

                ' Subkeys with neither name are left out, while "N/A" entries are kept.
                If appName Is Nothing = False Then
                    ListBox1.Items.Add(appName)
                End If

            Next

        Catch ex As Exception
            ' Reached only when the remote hive or the Uninstall key cannot be opened, since each
            ' subkey failure is caught inside the loop.
            MsgBox("ERROR Connectinng to device " & ex.Message)

        Finally
            If k1 IsNot Nothing Then k1.Close()
            If baseKey IsNot Nothing Then baseKey.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Lists the display name of every service on Devname; x is declared Object, so displayname is
    ''' resolved late-bound.
    ''' </summary>
    Private Sub Showservs()
        Dim tmpservs() As ServiceProcess.ServiceController
        Dim x As Object
        Try
            tmpservs = ServiceProcess.ServiceController.GetServices(Devname)

            For Each x In tmpservs
                ListBox1.Items.Add(x.displayname)
            Next
        Catch ex As Exception
            MsgBox("Error getting Service Information " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the tab-separated disk sizes and scales each one by decimal units: GB (10^9) above
    ''' 1,000,000,000 bytes, otherwise MB (10^6).
    ''' </summary>
    Private Sub ShowParts()
        Dim CompSysInfo As New CompSysInfo
        Dim tmpstr As String
        Dim tmpParts() As String
        Dim TotalSpace As Long
        Dim i As Integer
        Dim iDecimal, iDecim As Integer
        Try
            tmpstr = compsysinfo.GetWMIData2(Devname, "Win32_DiskDrive", "Size")
            TmpParts = tmpstr.Split(vbTab)
            For i = 0 To tmpParts.Length - 1
                ' Val turns an empty or non-numeric entry into 0, which then shows as " 0MB".
                TotalSpace = Val(TmpParts(i))
                If TotalSpace > 1000000000 Then
                    tmpParts(i) = Str(TotalSpace / 1000000000)
                    iDecimal = InStr(tmpParts(i), ".")
                    ' This truncates rather than rounds, to one digit after the point, only when
                    ' three or more digits follow it, as W32Compliance does for the values it compares
                    ' these with: " 80.026" is cut to " 80.0", and " 79.93" is left as is.
                    If iDecimal > 0 And iDecimal + 2 < tmpParts(i).Length Then
                        tmpParts(i) = Mid(tmpParts(i), 1, iDecimal + 1)
                    End If
                    tmpParts(i) = tmpParts(i) & "GB"
                Else
                    ' For example, 512000000 bytes gives " 512", which has no point and is kept
                    ' whole as " 512MB"; Str leaves a leading space on positive numbers.
                    tmpParts(i) = Str(TotalSpace / 1000000)
                    iDecim = InStr(tmpParts(i), ".")
                    If iDecim > 0 And iDecim + 2 < tmpParts(i).Length Then
                        tmpParts(i) = Mid(tmpParts(i), 1, iDecim + 1)
                    End If
                    tmpParts(i) = tmpParts(i) & "MB"
                End If
                ' Button1_Click cuts this exact "Partition n (size)" text apart, so changing it
                ' here means changing the parsing there too.
                ListBox1.Items.Add("Partition " & i.ToString & " (" & tmpParts(i) & ")")
            Next
        Catch ex As Exception
            MsgBox("Error getting partition Information " & ex.Message)
        End Try
        CompSysInfo = Nothing

    End Sub
    ''' <summary>
    ''' Captions and sizes come from two separate queries and are paired by position, so both must
    ''' return the drives in the same order. A caption list shorter than the size list makes y(i)
    ''' throw, which the Catch reports.
    ''' </summary>
    Private Sub ShowVolumes()
        Dim CompSysInfo As New CompSysInfo
        Dim tmpstr, tmpstr1, tmpstr2 As String
        Dim tmpvol() As String
        Dim x(), y() As String
        Dim TotalSpace As Long
        Dim i As Integer
        Dim iDecimal, iDecim As Integer
        Try
            tmpstr = compsysinfo.GetWMIData2(Devname, "Win32_LogicalDisk", "Caption")
            y = tmpstr.Split(vbTab)
            tmpstr1 = compsysinfo.GetWMIData2(Devname, "Win32_LogicalDisk", "Size")
            tmpvol = tmpstr1.Split(vbTab)
            tmpstr2 = ""
            For i = 0 To tmpvol.Length - 1
                If tmpstr2.Length > 0 Then tmpstr2 = tmpstr2 & ","
                TotalSpace = Val(tmpvol(i))
                ' For example, 80026361856 bytes gives " 80.026361856", which is cut to " 80.0"
                ' and listed as "Drive C: ( 80.0 GB)"; note the space before the unit, unlike in
                ' ShowParts.
                If TotalSpace > 1000000000 Then
                    tmpvol(i) = Str(TotalSpace / 1000000000)
                    iDecimal = InStr(tmpvol(i), ".")
                    If iDecimal > 0 And iDecimal + 2 < tmpvol(i).Length Then
                        tmpvol(i) = Mid(tmpvol(i), 1, iDecimal + 1)
                    End If
                    tmpvol(i) = tmpvol(i) & " GB"
                Else
                    tmpvol(i) = Str(TotalSpace / 1000000)
                    iDecim = InStr(tmpvol(i), ".")
                    If iDecim > 0 And iDecim + 2 < tmpvol(i).Length Then
                        tmpvol(i) = Mid(tmpvol(i), 1, iDecim + 1)
                    End If
                    tmpvol(i) = tmpvol(i) & " MB"
                End If

                tmpstr2 = tmpstr2 & "Drive " & y(i) & " (" & tmpvol(i) & ")"
            Next

            ' Entries are joined with commas and then split again, so each drive becomes one list
            ' item; Str always writes a point rather than a comma, so sizes are not split.
            x = tmpstr2.Split(",")
            For i = 0 To x.Length - 1
                ListBox1.Items.Add(x(i))
            Next
        Catch ex As Exception
            MsgBox("Error getting Volume Information " & ex.Message)
        End Try
        CompSysInfo = Nothing
    End Sub
    Private Sub ShowCPU()
        Dim CompSysInfo As New CompSysInfo
        Dim x() As String
        Dim tmpstr As String
        Try
            tmpstr = compsysinfo.GetWMIData2(Devname, "Win32_Processor", "Name")
            x = tmpstr.Split(vbTab)
            ' Only the first value is listed, so a machine with several processors still shows one
            ' entry.
            ListBox1.Items.Add(Trim(x(0)))

        Catch ex As Exception
            MsgBox("Error getting CPU Information " & ex.Message)
        End Try
        CompSysInfo = Nothing
    End Sub
    Private Sub ShowRam()
        Dim CompSysInfo As New CompSysInfo
        Dim tmpstr, tmpbyte As String
        Dim iDecimal As Integer
        Dim TotalMemory As Long
        Try
            tmpstr = compsysinfo.GetWMIData2(Devname, "Win32_ComputerSystem", "TotalPhysicalMemory")
            TotalMemory = Val(tmpstr)

            ' For example, 2147483648 bytes gives " 2.147483648"; InStr finds the point at 3, and
            ' 3 + 2 < 12, so the text is cut to " 2.1", giving " 2.1 GB".
            If TotalMemory > 1000000000 Then
                tmpstr = Str(TotalMemory / 1000000000)
                tmpbyte = " GB"
            Else
                tmpstr = Str(TotalMemory / 1000000)
                tmpbyte = " MB"
            End If
            iDecimal = InStr(tmpstr, ".")
            If iDecimal > 0 And iDecimal + 2 < tmpstr.Length Then
                tmpstr = Mid(tmpstr, 1, iDecimal + 1)
            End If
            tmpstr = tmpstr & tmpbyte
            ListBox1.Items.Add(tmpstr)


        Catch ex As Exception
            MsgBox("Error getting RAM Information " & ex.Message)
        End Try
        CompSysInfo = Nothing
    End Sub
    ''' <summary>
    ''' Lists the CSDVersion value from the remote Windows NT CurrentVersion key as a single entry.
    ''' </summary>
    Private Sub ShowServicePack()
        Try
            Dim strRegKey, strCSDV As String
            Dim baseKey, regKey As RegistryKey

            strRegKey = "SOFTWARE\MICROSOFT\Windows NT\Currentversion"
            baseKey = RegistryKey.OpenRemoteBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Devname)
            regKey = baseKey.OpenSubKey(strRegKey, False)

            strCSDV = CStr(regKey.GetValue("CSDVersion"))
            regkey.Close()
            baseKey.Close()

            ListBox1.Items.Add(strCSDV)
        Catch ex As Exception
            MsgBox("Unable to read remote device registry. " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Lists the name of each subkey under the remote CurrentVersion\hotfix key; each subkey's
    ''' Comments value, defaulting to "N/A", is read but not listed.
    ''' </summary>
    Public Sub DisplayHotfixes()
        Dim basekey, regkey, k1, c1 As RegistryKey
        Dim strRegKey, hotfix As String
        Dim arrayhotfix() As String
        Dim hfcmt As String
        Try
            strRegKey = "SOFTWARE\MICROSOFT\Windows NT\Currentversion\hotfix"
            baseKey = RegistryKey.OpenRemoteBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Devname)

            regKey = baseKey.OpenSubKey(strRegKey, False)
            k1 = basekey.OpenSubKey(strRegKey, False)
            arrayhotfix = k1.GetSubKeyNames


            For Each hotfix In arrayhotfix
                c1 = baseKey.OpenSubKey(strRegKey & "\" & hotfix, False)
                hfcmt = CStr(c1.GetValue("Comments", "N/A"))
                c1.Close()
                ListBox1.Items.Add(hotfix)
            Next

        Catch ex As Exception
            MsgBox("ERROR getting hotfix information " & ex.Message)
        Finally
            ' c1 holds the last subkey opened in the loop, so only that one is closed here again.
            If c1 IsNot Nothing Then c1.Close()
            If k1 IsNot Nothing Then k1.Close()
            If regkey IsNot Nothing Then regkey.Close()
            If basekey IsNot Nothing Then basekey.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Binds to the device's WinNT computer object through ADSI and lists its OperatingSystem and
    ''' OperatingSystemVersion joined by a space.
    ''' </summary>
    Private Sub ShowOS()
        Dim devinfo As New GLobals.DEVINFO
        Dim computer As ActiveDs.IADs
        Dim VerSion As String
        Dim OS1 As String

        Try
            computer = GetObject("WinNT://" & Devname & ",computer")
            VerSion = computer.Get("OperatingSystemVersion")
            OS1 = computer.Get("OperatingSystem")
            ListBox1.Items.Add(OS1 & " " & VerSion)

        Catch ex As Exception
            MsgBox("Device " & Devname & " is unreachable.  Error " & ex.Message)
        End Try
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i, j As Integer
        Dim s, s2, s3 As String
        Dim ky As String
        Dim n1, n2 As String
        Dim iBeg As Integer

        ' When ListBox1 is in use and empty, nothing is raised and the dialog stays open; in WMI
        ' mode the selection checks below apply instead.
        If ListBox2.Visible = False Then
            If ListBox1.Items.Count = 0 Then Exit Sub
        End If

        Select Case Routine.ToUpper
            Case "OPERATING SYSTEM", "SERVICE PACK/HOTFIXES", "RAM", "SERVICES", "PROGRAMS", "CPU"
                'Show the multi selected items
                For Each j In ListBox1.SelectedIndices
                    RaiseEvent ShowData(ListBox1.Items(j))
                Next

            Case "WMI"

                If ListBox2.SelectedItems.Count = 0 Then
                    MsgBox("You must select at least 1 class and one propertiy")
                    Exit Sub
                End If

                If ListBox3.SelectedItems.Count = 0 Then
                    MsgBox("You must select at least 1 class and one propertiy")
                    Exit Sub
                End If
                'Show the multi selected items
                i = ListBox2.SelectedIndex
                ' Only the first selected class (SelectedIndex) is used; it is paired with each
                ' selected property as "Class:Property".
                s2 = ListBox2.Items(i)
                For Each j In ListBox3.SelectedIndices
                    s3 = ListBox3.Items(j)
                    s = s2 & ":" & s3
                    RaiseEvent ShowData(s)
                Next
            Case "VOLUMES"
                For Each j In ListBox1.SelectedIndices
                    ky = ListBox1.Items(j)
                    ' "Drive " is six characters, so for "Drive C: ( 80.0 GB)" this gives "C: (
                    ' 80.0 GB)", then n2 = "C" and, after the parentheses are removed and the text
                    ' trimmed, n1 = "80.0 GB".
                    n1 = Mid(ky, 6, ky.Length)
                    n1 = Trim(n1)
                    n2 = Mid(n1, 1, 1)
                    n1 = Mid(n1, 3, n1.Length)
                    n1 = n1.Replace("(", "")
                    n1 = n1.Replace(")", "")
                    n1 = Trim(n1)
                    RaiseEvent ShowData1(n2, n1)
                Next
            Case "PARTITION SIZE"
                For Each j In ListBox1.SelectedIndices
                    ky = ListBox1.Items(j)
                    ' Starting at the space after "Partition" and trimming turns "Partition 0 (
                    ' 80.0GB)" into "0 ( 80.0GB)"; the first space splits it into n2 = "0" and n1
                    ' = "80.0GB".
                    n1 = Mid(ky, 10, ky.Length)
                    n1 = Trim(n1)
                    iBeg = InStr(n1, " ")
                    ' With no space, the item is not in the partition format; the form stays open,
                    ' but events for earlier selections have already been raised.
                    If iBeg = 0 Then
                        MsgBox("Invalid format for Partition")
                        Exit Sub
                    End If
                    n2 = Mid(n1, 1, iBeg - 1)
                    n1 = Mid(n1, iBeg, n1.Length)
                    n1 = n1.Replace("(", "")
                    n1 = n1.Replace(")", "")
                    n1 = Trim(n1)
                    RaiseEvent ShowData1(n2, n1)
                Next
        End Select

        ' Setting DialogResult closes the modal form and returns OK to the ShowDialog caller.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Cancel closes the form without raising any event.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged
        ChangeProps()
    End Sub

End Class
