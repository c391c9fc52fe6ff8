' Keeps an editable list of devices to include in inventory. The list lives in a ListView with
' eight columns (name, type, domain, version, IP, group, autoload, enabled) and is stored as
' tab-separated lines in Incdev.ini under GLobals.DefDir. The file is read when the form loads,
' can be replaced from another tab-separated file, and is written back when the form closes unless
' the user declined saving on exit. Adding and editing go through a frmInsDev2 dialog: EditIt
' copies the selected row into GLobals.xfer1, and the dialog's AddDev event then either appends a
' row or updates the row matched by its "name/IP" ID. Devices are passed on through the shared
' AddNewDev event, and helper methods query remote machines through DNS, the WinNT and LDAP
' directory providers, and WMI's Win32_ComputerSystem class.
Imports System.Net.Dns
Imports System.Threading.Thread
Imports System.ComponentModel
Imports System.IO

Public Class fInsertDev

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Declared WithEvents so that the ThreadEnded and AddNewDevx handlers below attach to
    ''' whichever InsDevCls instance is currently assigned. Assigning a new instance moves the
    ''' handlers to it.
    ''' </summary>
    Private WithEvents thr1 As InsDevCls
    ''' <summary>
    ''' Add/edit dialog. Rows entered in it reach this form only through its AddDev event, so b1
    ''' must point at the dialog instance that is currently open.
    ''' </summary>
    Private WithEvents b1 As frmInsDev2
    ''' <summary>
    ''' Set by every edit and by loading from a file. Only MenuItem10 clears it. MenuItem2 asks
    ''' about saving only while it is True.
    ''' </summary>
    Private haschanged As Boolean = False
    ''' <summary>
    ''' Set when the user answers No to "Save changes?" on exit. The Closing handler then skips
    ''' writing the file.
    ''' </summary>
    Private declinedSave As Boolean = False
    ''' <summary>
    ''' Number of running InsDevCls workers. It goes up when one is started and down in
    ''' thr1_ThreadEnded.
    ''' </summary>
    Private ThreadCount As Integer = 0

    ''' <summary>
    ''' Shared, so listeners subscribe on the class rather than on a form instance. This is what
    ''' lets the shared relay handler below raise it.
    ''' </summary>
    Public Shared Event AddNewDev(ByVal name As String, ByVal [type] As String, ByVal domain As String, ByVal version As String, ByVal ip As String, ByVal adpath As String)

    ''' <summary>
    ''' An empty IDS means a new device: a row is built from the values with Enabled forced to
    ''' "YES", and it gets icon 1 when the type contains "NON " in any case, otherwise icon 0. For
    ''' example, "Non Windows" becomes "NON WINDOWS", which contains "NON ", so the row gets icon 1.
    ''' A non-empty IDS is the "name/IP" key set by EditIt. In that case the matching row's first
    ''' seven columns are overwritten, and its Enabled column and icon are kept.
    ''' </summary>
    Private Sub b1_AddDev(ByVal name As String, ByVal ztype As String, ByVal dom As String, ByVal zver As String, ByVal ziP As String, ByVal zGroup As String, ByVal AutoLoad As String, ByVal IDS As String) Handles b1.AddDev
        Dim sc() As String = {name, ztype, dom, zver, ziP, zGroup, AutoLoad, "YES"}
        Dim litm As ListViewItem
        haschanged = True
        If IDS.Length = 0 Then
            litm = New ListViewItem(sc)
            If InStr(ztype.ToUpper, "NON ") > 0 Then
                litm.ImageIndex = 1
            Else
                litm.ImageIndex = 0
            End If
            ListView1.Items.Add(litm)
        Else
            Dim index As Integer
            ' The key is matched against the row's current name and IP. If that row was renamed,
            ' re-addressed or removed while the dialog was open, the lookup returns -1 and the
            ' edit is dropped with a message.
            index = Findbyid(IDS)
            If index = -1 Then
                MsgBox("Coulnd't find entry")
                Exit Sub
            End If
            ' The row must have at least seven columns for these assignments to succeed.
            With ListView1.Items(index)
                .Text = name
                .SubItems(1).Text = ztype
                .SubItems(2).Text = dom
                .SubItems(3).Text = zver
                .SubItems(4).Text = ziP
                .SubItems(5).Text = zGroup
                .SubItems(6).Text = AutoLoad
            End With
        End If
    End Sub

    Private Function Findbyid(ByVal iDs As String) As Integer
        Dim i As Integer
        Dim toms As String
        For i = 0 To ListView1.Items.Count - 1
            toms = ListView1.Items(i).Text & "/" & ListView1.Items(i).SubItems(4).Text
            If toms.ToUpper = iDs.ToUpper Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' DetDevByThread waits for this count to fall back to zero.
    ''' </summary>
    Private Sub thr1_ThreadEnded() Handles thr1.ThreadEnded
        ThreadCount -= 1
    End Sub
    ''' <summary>
    ''' Relays a worker's device straight out as the class-wide AddNewDev event, with the arguments
    ''' in the same order.
    ''' </summary>
    Private Shared Sub thr1_AddNewDevx(ByVal name As String, ByVal devtype As String, ByVal domain As String, ByVal version As String, ByVal ip As String, ByVal adpath As String) Handles thr1.AddNewDevx
        'create new device & add it to list
        RaiseEvent AddNewDev(name, devtype, domain, version, ip, adpath)
    End Sub
    Private Sub DetDevThread1()
    End Sub

    Private Sub DetDevByThread()
        Dim devic As String, adser As String
        ' Pumps the message loop while more than ten workers run, so the UI stays responsive and
        ' ThreadEnded can lower the count.
        Do While ThreadCount > 10
            Application.DoEvents()
        Loop
        If ThreadCount < 10 Then
            adser = devic
            thr1 = New InsDevCls
            thr1.InsDevName = devic
            ThreadCount += 1
        End If
        ' Waits until every worker has ended, showing the live count in the title bar and sleeping
        ' 100 ms between message pumps.
        Do While ThreadCount > 0
            Me.Text = "Threads:" + ThreadCount.ToString
            Application.DoEvents()
            Sleep(100)
            Application.DoEvents()
        Loop
    End Sub

    Private Sub DetermineDeviceList()
        Dim DC As String
        Dim devname, dno, zrole, dos, domcontrol, dnc As String
        devname = dno
        Try
            DC = System.Net.Dns.GetHostByAddress(devname).HostName.ToString
        Catch exx As Exception
            DC = "unknown"
        End Try

        Try
            Dim TSerx As New ADDevClass
            Dim szr As String
            szr = GetWMIDeviceRole(dno)
            zrole = szr
        Catch exxxx As Exception
            zrole = "unknown"
        End Try
        Try
            Dim adser As ActiveDs.IADs
            adser = GetObject("WinNT://" & dno & ",computer")
            dos = adser.Get("OperatingSystemVersion")
            dnc = adser.Parent
            Dim inx As Integer
            inx = InStr(dnc, "//")
            If inx > 0 Then dnc = Mid(dnc, inx + 2, dnc.Length)
            domcontrol = adser.Parent
        Catch ex As Exception
            ' On failure, only values that are still empty get placeholders: "-" for the
            ' controller path and "unknown" for the domain and OS version. Values read before the
            ' error are kept.
            If Len(domcontrol) = 0 Then domcontrol = "-"
            If Len(dnc) = 0 Then dnc = "unknown"
            If Len(dos) = 0 Then dos = "unknown"
        End Try
        RaiseEvent AddNewDev(DC, zrole, dnc, dos, dno, domcontrol)

    End Sub

    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Binds to the machine's WinNT computer object, wraps it in a DirectoryEntry and reads the
    ''' "operatingsystem" property. Any failure, including an unreachable host, yields "N/A".
    ''' </summary>
    Private Function GetDevVer(ByVal DEVName As String) As String
        Try
            Dim devobj
            devobj = GetObject("WinNT://" & DEVName & ",computer")
            Dim entry As New DirectoryServices.DirectoryEntry(devobj)
            Dim DE As DirectoryServices.PropertyCollection = entry.Properties

            Dim osname As String
            osname = DE("operatingsystem").Value
            Return osname
        Catch ex As Exception
            Return "N/A"
        End Try
    End Function
    Private Function GDevDomain(ByVal DEVName As String) As String
        Try
            Dim devobj
            Dim prop, lastprop As String
            devobj = GetObject("WinNT://" & DEVName & ",computer")
            For Each prop In devobj.properties
                lastprop = prop
            Next
            Dim entry As New DirectoryServices.DirectoryEntry(devobj)
            Dim DE As DirectoryServices.PropertyCollection = entry.Properties
            Dim lastvalue, propvalue, propname As String
            For Each propname In DE.PropertyNames
                propvalue = DE(propname).Value
                lastvalue = propvalue
            Next
            Dim osname As String
            osname = DE("operatingsystem").Value
            Return osname
        Catch ex As Exception
            Return "N/A"
        End Try
    End Function
    ''' <summary>
    ''' Same binding as GetDevVer, but reads "operatingsystemversion". Any failure yields "N/A".
    ''' </summary>
    Private Function GDevVersion(ByVal DEVName As String) As String
        Try
            Dim devobj
            devobj = GetObject("WinNT://" & DEVName & ",computer")
            Dim entry As New DirectoryServices.DirectoryEntry(devobj)
            Dim DE As DirectoryServices.PropertyCollection = entry.Properties

            Dim osversion As String
            osversion = DE("operatingsystemversion").Value
            Return osversion
        Catch ex As Exception
            Return "N/A"
        End Try

    End Function
    ''' <summary>
    ''' Connects to root\cimv2 on the named machine, using the credentials in GLobals when
    ''' WMIGlobals.UseAuthentication is set. It then walks the Win32_ComputerSystem instances to
    ''' find DomainRole, which maps to "Workstation" for 0 or 1, "Server" for 2 or 3 and "DC" for 4
    ''' or 5. For example, a member server reports 3 and returns "Server". A failed connection
    ''' returns "N/A". A role outside 0–5, or no DomainRole property, lets the function end and
    ''' return Nothing.
    ''' </summary>
    Private Function GetWMIDeviceRole(ByVal Devname As String) As String
        'get role
        Dim objScope As System.Management.ManagementScope
        Dim sco As System.Management.ConnectionOptions
        sco = New System.Management.ConnectionOptions
        If WMIGlobals.UseAuthentication Then
            sco.Username = GLobals.zUserName
            sco.Password = GLobals.zPassWord
            objScope = New System.Management.ManagementScope("\\" & Devname & "\root\cimv2", sco)
        Else
            sco.Username = ""
            sco.Password = ""
            objScope = New System.Management.ManagementScope("\\" & Devname & "\root\cimv2")
        End If
        Dim objQuery As New System.Management.SelectQuery("Win32_ComputerSystem")
        Try
            objScope.Connect()
        Catch exx As Exception
            Return "N/A"
        End Try

        Dim ManObj As System.Management.ManagementClass, ManObjc As System.Management.ManagementObject
        ManObj = New System.Management.ManagementClass("Win32_ComputerSystem")
        ManObj.Scope = objScope
        Dim AccCol As System.Management.ManagementObjectCollection
        AccCol = ManObj.GetInstances()
        For Each ManObjc In AccCol
            Dim rp2 As System.Management.PropertyData
            For Each rp2 In ManObjc.Properties
                If UCase(rp2.Name) = "DOMAINROLE" Then
                    Try
                        Dim pzz As Short
                        ' Convert.ToByte throws for a null or out-of-range value. The handler
                        ' below logs that case and returns "N/A".
                        pzz = Convert.ToByte(rp2.Value)
                        Select Case pzz
                            Case 0                    'Standalone Workstation
                                Return "Workstation"
                            Case 1                    'Member Workstation
                                Return "Workstation"
                            Case 2                    'Standalone Server
                                Return "Server"
                            Case 3                    'Member Server
                                Return "Server"
                            Case 4                    'Backup Domain Controller
                                Return "DC"
                            Case 5                    'Primary Domain Controller
                                Return "DC"
                            Case Else
                        End Select
                    Catch ex As Exception
                        GLobals.ZAddtolog("GetWMIDevicerole error:" & ex.Message)
                        Return "N/A"
                    End Try
                End If
            Next
        Next
    End Function
    ''' <summary>
    ''' Uses the same connection steps as GetWMIDeviceRole and returns the first
    ''' Win32_ComputerSystem property whose upper-cased name equals PropToGet. PropToGet must
    ''' therefore be given in upper case: "DOMAIN" matches Domain, but "Domain" never matches. If no
    ''' property matches, the function returns Nothing.
    ''' </summary>
    Private Function GetWMIDeviceInfo(ByVal Devname As String, ByVal PropToGet As String) As String
        Dim objScope As System.Management.ManagementScope
        Dim sco As System.Management.ConnectionOptions
        sco = New System.Management.ConnectionOptions
        If WMIGlobals.UseAuthentication Then
            sco.Username = GLobals.zUserName
            sco.Password = GLobals.zPassWord
            objScope = New System.Management.ManagementScope("\\" & Devname & "\root\cimv2", sco)
        Else
            sco.Username = ""
            sco.Password = ""
            objScope = New System.Management.ManagementScope("\\" & Devname & "\root\cimv2")
        End If
        Dim objQuery As New System.Management.SelectQuery("Win32_ComputerSystem")
        Try
            objScope.Connect()
        Catch exx As Exception
            Return "N/A"
        End Try

        Dim ManObj As System.Management.ManagementClass, ManObjc As System.Management.ManagementObject
        ManObj = New System.Management.ManagementClass("Win32_ComputerSystem")
        ManObj.Scope = objScope
        Dim AccCol As System.Management.ManagementObjectCollection
        AccCol = ManObj.GetInstances()
        For Each ManObjc In AccCol
            Dim rp2 As System.Management.PropertyData
            For Each rp2 In ManObjc.Properties
                If UCase(rp2.Name) = PropToGet Then
                    Try
                        Return rp2.Value
                    Catch ex As Exception
                        Return "ERROR:" & ex.Message
                    End Try
                End If
            Next
        Next
    End Function
    ''' <summary>
    ''' Under On Error Resume Next a failing statement is skipped, so Err.Number is checked right
    ''' after each of the two directory calls. The result is either the defaultNamingContext read
    ''' from the server's rootDSE, such as "DC=corp,DC=local", or a string starting with "ERROR:",
    ''' which callers must test for.
    ''' </summary>
    Public Function GetDomainFQDN(ByVal s) As String
        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor
        Dim objrootdse As Object
        Dim DCPath As Object
        Dim strHostSearchStr As Object
        Dim DefaultNamingContext As Object
        Dim AdoCommand As Object
        Dim AdoConnection As Object
        Dim AdoRecordSet As Object
        strHostSearchStr = "LDAP://" & s
        objrootdse = GetObject(strHostSearchStr & "/rootDSE")
        If Err.Number <> 0 Then
            GetDomainFQDN = "ERROR: Error Connecting to RootDSE"
            Exit Function
        End If
        DefaultNamingContext = objrootdse.Get("defaultNamingContext")
        If Err.Number <> 0 Then
            GetDomainFQDN = "ERROR: Error getting DefaultNamingContext"
            Exit Function
        End If
        GetDomainFQDN = DefaultNamingContext
    End Function
    ''' <summary>
    ''' Replaces the whole list with the lines of a user-chosen file. Each line is split on tabs
    ''' into columns, and the row gets icon 1 when its second field contains "NON ". Unlike form
    ''' load, lines are not padded to eight fields here.
    ''' </summary>
    Private Sub OpenByFile()
        Dim evop As New OpenFileDialog
        If evop.ShowDialog(Me) = DialogResult.OK Then
            Dim fil As System.IO.StreamReader = Nothing
            Try
                fil = New StreamReader(evop.FileName)
                Dim inline As String
                Dim lineItems() As String
                ' The list is cleared before the first line is read, so a read error partway
                ' through leaves only the rows added so far.
                ListView1.Items.Clear()
                inline = fil.ReadLine
                Do Until inline Is Nothing
                    lineItems = inline.Split(vbTab)
                    Dim litm As ListViewItem = New ListViewItem(lineItems)
                    ' Indexing lineItems(1) needs at least two fields. A line without a tab
                    ' throws, which ends the load with the error message.
                    If InStr(lineItems(1).ToUpper, "NON ") > 0 Then
                        litm.ImageIndex = 1
                    Else
                        litm.ImageIndex = 0
                    End If

                    ListView1.Items.Add(litm)
                    inline = fil.ReadLine
                Loop
                fil.Close()
            Catch ex As Exception
                MsgBox("Error reading " + evop.FileName + ".  " + ex.Message)
            Finally
                If fil IsNot Nothing Then fil.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills the index array from its end, so the last selected index lands first, and removes rows
    ''' in that order, from highest to lowest. For example, selecting rows 1, 4 and 6 gives {6, 4,
    ''' 1}. Removing row 6 first leaves rows 4 and 1 where they were, whereas removing row 1 first
    ''' would shift the others down.
    ''' </summary>
    Private Sub removedevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles remove_devices.Click
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim dx As Integer
        Dim xb As Integer
        haschanged = True
        xb = ListView1.SelectedItems.Count - 1
        Dim indexes(xb) As Integer

        For Each dx In ListView1.SelectedIndices
            indexes(xb) = dx
            xb -= 1
        Next
        For xb = 0 To indexes.Length - 1 Step 1
            ListView1.Items.RemoveAt(indexes(xb))
        Next


    End Sub

    Private Sub bnRem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub adddevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles add_devices.Click

        ' Clears the name carried in GLobals.xfer1, which EditIt fills for edits, so the dialog
        ' opens as a new entry.
        GLobals.xfer1.name = String.Empty
        Try
            Dim xptoer As IntPtr
            ' Reading Handle throws when b1 is Nothing or already disposed. The Catch below then
            ' creates a fresh dialog and shows it modally.
            xptoer = b1.Handle
            If b1.Visible = False Then
                Try
                Catch ex As Exception
                End Try
                ' A dialog that exists but is hidden is shown again modally.
                b1.ShowDialog(Me)
                Exit Sub
            End If
        Catch ex As Exception
            b1 = New frmInsDev2
            b1.ShowDialog(Me)
            Exit Sub
        End Try
        ' Reached only when the current dialog is visible. A new dialog replaces b1, so AddDev
        ' events now come from the new instance.
        b1 = New frmInsDev2
        b1.Show()

    End Sub
    ''' <summary>
    ''' Overwrites Incdev.ini with every row in the same eight-field format that Savelist writes and
    ''' form load reads.
    ''' </summary>
    Private Sub dosavechanges()
        Dim fname As String
        Dim i As Integer
        fname = GLobals.DefDir & "Incdev.ini"
        Dim en As StreamWriter = Nothing
        Try
            en = New StreamWriter(fname)
            Dim satan As String
            Dim lineitm() As String
            For i = 0 To ListView1.Items.Count - 1 Step 1
                satan = String.Empty
                ' Eight fields (name, type, domain, version, IP, group, autoload, enabled)
                ' joined by tabs with no quoting. A tab inside any field would shift the
                ' columns when the file is read back. Missing subitems are written as empty
                ' fields.
                lineitm = {ListView1.Items(i).Text, vbTab, SubText(ListView1.Items(i), 1),
                           vbTab, SubText(ListView1.Items(i), 2), vbTab, SubText(ListView1.Items(i), 3),
                           vbTab, SubText(ListView1.Items(i), 4), vbTab, SubText(ListView1.Items(i), 5), vbTab, SubText(ListView1.Items(i), 6), vbTab, SubText(ListView1.Items(i), 7)}
                satan = String.Concat(lineitm)
                en.WriteLine(satan)
            Next
            en.Close()
        Catch ex As Exception
            MsgBox("Unable to read include file.  " + ex.Message())
        Finally
            If en IsNot Nothing Then en.Close()
        End Try
    End Sub
    ''' <summary>
    ''' A missing Incdev.ini leaves the list as the designer built it. Otherwise the file's rows
    ''' replace it.
    ''' </summary>
    Private Sub fInsertDev_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ac As System.IO.StreamReader = Nothing
        Try
            Dim fname As String, Acctmp As String
            fname = GLobals.DefDir & "Incdev.ini"
            If System.IO.File.Exists(fname) = False Then Exit Sub
            ac = New StreamReader(fname)
            Acctmp = ac.ReadLine
            ListView1.Items.Clear()
            Do Until Acctmp Is Nothing
                Dim lineItems() As String
                lineItems = Acctmp.Split(vbTab)
                ' Lines with other than eight fields are cut or padded to eight, and the last
                ' field, Enabled, is then set to "Yes". A line with a single field leaves the
                ' type Nothing, which UCase below reads as an empty type.
                If lineItems.Length <> 8 Then
                    ReDim Preserve lineItems(7)
                    lineItems(7) = "Yes"
                End If
                Dim item As ListViewItem = New ListViewItem(lineItems)
                Dim ty As String
                ' Recognised Windows types get icon 0, and every other type gets icon 5. For
                ' example, "server" becomes "SERVER" and gets 0, while "Non Windows" gets 5.
                ty = UCase(lineItems(1))
                Select Case ty
                    Case "WORKSTATION", "SERVER", "DC", "WINDOWS"
                        item.ImageIndex = 0

                    Case Else
                        item.ImageIndex = 5

                End Select
                ListView1.Items.Add(item)
                Acctmp = ac.ReadLine()
            Loop
            ac.Close()

        Catch ex As Exception
            MsgBox("Unable to read include file.  " + ex.Message())
        Finally
            If ac IsNot Nothing Then ac.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Marked as changed even if the file dialog was cancelled.
    ''' </summary>
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        OpenByFile()
        haschanged = True
    End Sub
    ''' <summary>
    ''' Closes any visible dialog, ignoring the exception when none exists yet. It then copies the
    ''' first selected row into GLobals.xfer1 and opens a new modeless dialog. The row needs at
    ''' least seven columns.
    ''' </summary>
    Private Sub EditIt()
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Try
            If b1.Visible = True Then b1.Close()
        Catch ex As Exception
        End Try
        b1 = New frmInsDev2
        Dim itm As Integer
        itm = ListView1.SelectedItems(0).Index
        GLobals.xfer1.name = ListView1.Items(itm).Text
        GLobals.xfer1.type = ListView1.Items(itm).SubItems(1).Text
        GLobals.xfer1.domain = ListView1.Items(itm).SubItems(2).Text
        GLobals.xfer1.version = ListView1.Items(itm).SubItems(3).Text
        GLobals.xfer1.ip = ListView1.Items(itm).SubItems(4).Text
        GLobals.xfer1.mgroup = ListView1.Items(itm).SubItems(5).Text
        GLobals.xfer1.autoload = ListView1.Items(itm).SubItems(6).Text
        ' This "name/IP" key comes back as IDS in b1_AddDev, where Findbyid uses it to locate the
        ' row again.
        GLobals.xfer1.ID = ListView1.Items(itm).Text & "/" & ListView1.Items(itm).SubItems(4).Text
        b1.Show()

    End Sub
    Private Sub bnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Returns an empty string for a column the row does not have, so saving rows with fewer
    ''' columns writes empty fields instead of throwing.
    ''' </summary>
    Private Function SubText(ByVal itm As ListViewItem, ByVal ix As Integer) As String
        If ix < itm.SubItems.Count Then Return itm.SubItems(ix).Text
        Return String.Empty
    End Function
    ''' <summary>
    ''' Writes every row as eight tab-separated fields to Incdev.ini, replacing the file's previous
    ''' contents.
    ''' </summary>
    Private Sub Savelist()
        Dim en As StreamWriter = Nothing
        Try
            Dim fname As String
            fname = GLobals.DefDir & "Incdev.ini"
            en = New StreamWriter(fname)
            Dim satan As String
            Dim lineitm() As String
            Dim i As Integer
            For i = 0 To ListView1.Items.Count - 1 Step 1
                lineitm = {ListView1.Items(i).Text, vbTab, SubText(ListView1.Items(i), 1),
                           vbTab, SubText(ListView1.Items(i), 2), vbTab, SubText(ListView1.Items(i), 3),
                           vbTab, SubText(ListView1.Items(i), 4), vbTab, SubText(ListView1.Items(i), 5), vbTab, SubText(ListView1.Items(i), 6), vbTab, SubText(ListView1.Items(i), 7)}
                satan = String.Concat(lineitm)
                en.WriteLine(satan)
            Next
            en.Close()
        Catch ex As Exception
            MsgBox("Unable to write include file.  " + ex.Message())
        Finally
            If en IsNot Nothing Then en.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Raises AddNewDev for each row that is enabled ("YES" in any case, so a "Yes" padded in at
    ''' load counts), checked, and has a non-blank IP, passing "-" as the directory path. An
    ''' exception outside the IP check ends the loop without a message.
    ''' </summary>
    Private Sub IncludeChecked()
        'add all devices checked to inventory
        Try
            Dim ix As Integer, xr As Boolean, zipp As String
            For ix = 0 To ListView1.Items.Count - 1 Step 1
                If SubText(ListView1.Items(ix), 7).ToUpper = "YES" Then
                    If ListView1.Items(ix).Checked = True Then
                        xr = True
                        Try
                            zipp = ListView1.Items(ix).SubItems(4).Text
                            If Trim(zipp).Length = 0 Then xr = False
                        Catch ex As Exception
                            xr = False
                        End Try
                        If xr = True Then
                            RaiseEvent AddNewDev(ListView1.Items(ix).Text, ListView1.Items(ix).SubItems(1).Text, ListView1.Items(ix).SubItems(2).Text, ListView1.Items(ix).SubItems(3).Text, ListView1.Items(ix).SubItems(4).Text, "-")
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Asks only when something changed. Yes saves here, and because declinedSave stays False the
    ''' Closing handler saves again. No sets declinedSave so Closing skips saving. With no changes,
    ''' Closing still saves.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        If haschanged Then
            If MsgBox("Save changes?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Savelist()
            Else
                declinedSave = True
            End If
        End If
        Close()
    End Sub

    ''' <summary>
    ''' Keeps a 40-pixel horizontal and 80-pixel vertical margin around the list. For example, a
    ''' 600×400 form gives a 560×320 list. Smaller forms leave the list size unchanged.
    ''' </summary>
    Private Sub fInsertDev_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If Me.Width > 40 Then ListView1.Width = Me.Width - 40
        If Me.Height > 80 Then ListView1.Height = Me.Height - 80
    End Sub

    Private Sub fInsertDev_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The list is written to Incdev.ini when the form closes, unless saving was declined on exit.
        If Not declinedSave Then Savelist()
    End Sub

    ''' <summary>
    ''' Marks selected rows enabled. A row with fewer than eight columns throws, and the swallowed
    ''' exception stops the remaining rows.
    ''' </summary>
    Private Sub enable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles enable_devices.Click
        Dim ix As Integer
        Try
            For Each ix In ListView1.SelectedIndices
                haschanged = True
                ListView1.Items(ix).SubItems(7).Text = "YES"
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Marks selected rows disabled so IncludeChecked skips them.
    ''' </summary>
    Private Sub disable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles disable_devices.Click
        Dim ix As Integer
        Try
            For Each ix In ListView1.SelectedIndices
                haschanged = True
                ListView1.Items(ix).SubItems(7).Text = "NO"
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Marked as changed even when nothing was selected or the edit is later abandoned.
    ''' </summary>
    Private Sub modifydevices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles modify_devices.Click
        EditIt()
        haschanged = True
    End Sub

    Private Sub include_checked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles include_checked.Click
        IncludeChecked()
    End Sub

    ''' <summary>
    ''' Saves and clears the change flag, so exiting afterwards does not prompt.
    ''' </summary>
    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        dosavechanges()
        haschanged = False
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

    End Sub
    ''' <summary>
    ''' Forward lookup returning the first address DNS lists, or an empty string on any failure.
    ''' </summary>
    Private Function Lookupip(ByVal s As String) As String
        Try
            Dim tp As String
            tp = System.Net.Dns.GetHostByName(s).AddressList(0).ToString
            Return tp
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Reverse lookup returning the host name for an address, or an empty string on any failure.
    ''' </summary>
    Private Function Resolveit(ByVal s As String) As String
        Try
            Dim tp As String
            tp = System.Net.Dns.GetHostByAddress(s).HostName.ToString
            Return tp
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Resolves each selected row's name and writes the result into the IP column. A failed lookup
    ''' blanks the IP, which IncludeChecked then treats as not includable.
    ''' </summary>
    Private Sub resolveIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles resolveIP.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim ix As Integer, cx As String
        For Each ix In ListView1.SelectedIndices
            cx = ListView1.Items(ix).Text
            cx = Lookupip(cx)
            ListView1.Items(ix).SubItems(4).Text = cx
        Next

    End Sub

    Private Sub Index_help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Index_help.Click
        Help.ShowHelp(Me, GLobals.Helpfile, HelpNavigator.Index)
    End Sub

    Private Sub about_include_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles about_include.Click
        Help.ShowHelp(Me, GLobals.Helpfile, "Includelist.htm")
    End Sub

    Private Sub cm_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cm.Popup
        cm.MenuItems.Clear()
        ' Reuses the main-menu handlers, so each context-menu action behaves exactly like its
        ' main-menu counterpart on the current selection.
        cm.MenuItems.Add(add_devices.Text, AddressOf adddevice_Click)
        cm.MenuItems.Add(modify_devices.Text, AddressOf modifydevices_Click)
        cm.MenuItems.Add(remove_devices.Text, AddressOf removedevice_Click)
        cm.MenuItems.Add(enable_devices.Text, AddressOf enable_Click)
        cm.MenuItems.Add(disable_devices.Text, AddressOf disable_Click)
        cm.MenuItems.Add(resolveIP.Text, AddressOf resolveIP_Click)
        cm.MenuItems.Add(include_checked.Text, AddressOf include_checked_Click)
        ' A copy is added because a menu item can sit in one menu only, and the original must
        ' stay in the Devices menu. The context menu is rebuilt each time it opens, so its
        ' entries follow the main menu's texts.
        cm.MenuItems.Add(autoload_devices.CloneMenu())
        cm.MenuItems.Add(Groupchange.Text, AddressOf Groupchange_Click)
        cm.MenuItems.Add(changedomain.Text, AddressOf changedomain_Click)

    End Sub

    ''' <summary>
    ''' Flips between ascending and descending on any column click. The ListView's built-in sort
    ''' orders by item text, the name column, whichever column was clicked.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        'sort
        If ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending Then
            ListView1.Sorting = System.Windows.Forms.SortOrder.Descending
        Else
            ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
        End If
        ListView1.Sort()
    End Sub

    ''' <summary>
    ''' Sets the autoload column to "No" for every selected row.
    ''' </summary>
    Private Sub noauto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles noauto.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Try
            Dim iz As Integer
            For Each iz In ListView1.SelectedIndices
                haschanged = True
                ListView1.Items(iz).SubItems(6).Text = "No"
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sets the autoload column to "As specified" for every selected row.
    ''' </summary>
    Private Sub autoasspecified_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles autoasspecified.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Try
            Dim iz As Integer
            For Each iz In ListView1.SelectedIndices
                haschanged = True
                ListView1.Items(iz).SubItems(6).Text = "As specified"
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the autoload column to "Always" for every selected row.
    ''' </summary>
    Private Sub always_autoload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles always_autoload.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Try
            Dim iz As Integer
            For Each iz In ListView1.SelectedIndices
                haschanged = True
                ListView1.Items(iz).SubItems(6).Text = "Always"
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' InputBox returns an empty string on Cancel, so both Cancel and an empty entry leave the
    ''' groups unchanged.
    ''' </summary>
    Private Sub Groupchange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Groupchange.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim ip As String, ix As Integer
        Try
            ip = InputBox("Enter the new group name", "Change Group")
            If ip Is Nothing Then Exit Sub
            If ip.Length = 0 Then Exit Sub
            For Each ix In ListView1.SelectedIndices
                haschanged = True
                ListView1.Items(ix).SubItems(5).Text = ip
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as Groupchange_Click, but writes the domain column. Cancel or an empty entry
    ''' changes nothing.
    ''' </summary>
    Private Sub changedomain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles changedomain.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim ip As String, ix As Integer
        Try
            ip = InputBox("Enter the new domain name", "Change Domain")
            If ip Is Nothing Then Exit Sub
            If ip.Length = 0 Then Exit Sub
            For Each ix In ListView1.SelectedIndices
                haschanged = True
                ListView1.Items(ix).SubItems(2).Text = ip
            Next
        Catch ex As Exception
        End Try

    End Sub
End Class
