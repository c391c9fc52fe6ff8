' Lets the user add a network device, or edit one, and hands the entered values to whoever handles
' AddDev. On load, a device waiting in xfer1 switches the form to modify mode, fills the fields,
' and clears xfer1 so it is used only once; its ID is kept and sent back with the event. The
' device-info button resolves name and IP through DNS, pings the device, then fills type from
' CNetEnum (falling back to a WMI domain-role query) and version and domain from the WinNT and
' LDAP directory providers. CHeckButton keeps each lookup button enabled only when the field it
' needs has text.
Option Strict Off
Option Explicit On
Imports ActiveDs
Imports System.DirectoryServices
Imports System.Net
Imports System.Net.Sockets
Imports System.Management
Public Class frmInsDev2

    ''' <summary>
    ''' ID of the device being modified, copied from xfer1 on load; empty when adding, and always
    ''' passed as the last AddDev argument so the handler gets back the ID it supplied.
    ''' </summary>
    Dim IDstring As String = String.Empty
    ''' <summary>
    ''' Raised only by Button3 once name, type and IP are filled in; every value is passed as the
    ''' text shown in its control.
    ''' </summary>
    Public Event AddDev(ByVal name As String, ByVal ztype As String, ByVal dom As String, ByVal zver As String, ByVal ziP As String, ByVal zGroup As String, ByVal autoload As String, ByVal ID As String)
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' CHeckButton runs before the type list is filled, so cbtype.SelectedIndex is not yet 1 or 4
    ''' and only the name and IP rules apply at that point.
    ''' </summary>
    Private Sub frmInsDev2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CHeckButton()
        cbtype.Items.Clear()
        Changing = False
        cbautoload.Items.Clear()
        cbautoload.Items.Add("As specified")
        cbautoload.Items.Add("No")
        cbautoload.Items.Add("Always")
        cbautoload.Text = "No"
        cbtype.Items.Add("Workstation")
        cbtype.Items.Add("Windows")
        cbtype.Items.Add("Server")
        cbtype.Items.Add("DC")
        cbtype.Items.Add("NON Windows")

        cbtype.Text = cbtype.Items(0)
        Me.Text = "Add Device"

        ' A non-empty xfer1.name means a device was staged for editing. Its fields are blanked
        ' after copying, so the next opening of the form is an Add unless xfer1 is filled again.
        If (xfer1.name.Length > 0) Then
            Changing = True
            Me.Text = "Modify Device"
            tbName.Text = xfer1.name
            cbtype.Text = xfer1.type
            tbver.Text = xfer1.version
            tbDomain.Text = xfer1.domain
            ' Any failure setting the autoload text falls back to "No".
            Try
                cbautoload.Text = xfer1.autoload
            Catch ex As Exception
                cbautoload.Text = "No"
            End Try
            tbIP.Text = xfer1.ip
            cbGroup.Text = xfer1.mgroup
            xfer1.name = String.Empty
            xfer1.domain = String.Empty
            xfer1.mgroup = String.Empty
            xfer1.type = String.Empty
            xfer1.ip = String.Empty
            xfer1.version = String.Empty
            Try
                xfer1.autoload = "No"
            Catch ex As Exception
                xfer1.autoload = "No"
            End Try

            IDstring = xfer1.ID
        Else
            IDstring = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Name, type and IP are required; domain, version and group are optional. In add mode the form
    ''' stays open with the main fields cleared for the next entry (group and autoload keep their
    ''' values). In modify mode it closes after the single save.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim name As String = tbName.Text
        Dim ztype As String = cbtype.Text
        Dim dom, zver, ziP, zGroup As String
        dom = tbDomain.Text
        zver = tbver.Text
        ziP = tbIP.Text
        zGroup = cbGroup.Text

        If (name.Length > 0 And ztype.Length > 0 And ziP.Length > 0) Then
            Dim autoload As String = cbautoload.Text
            RaiseEvent AddDev(name, ztype, dom, zver, ziP, zGroup, autoload, IDstring)

            tbName.Text = String.Empty
            cbtype.Text = cbtype.Items(0)
            tbver.Text = String.Empty
            tbIP.Text = String.Empty
            tbDomain.Text = String.Empty

            ztype = String.Empty
            dom = String.Empty
            zver = String.Empty
            zGroup = String.Empty
            If (Changing) Then
                Me.Close()
            End If
        Else
            MsgBox("All required fields have not been entered")
        End If
    End Sub

    ''' <summary>
    ''' Returns the first address DNS gives for the name, or an empty string on any failure; callers
    ''' treat empty as "leave the IP box unchanged".
    ''' </summary>
    Private Function Lookupip(ByVal s As String) As String
        Try
            Return Dns.GetHostByName(s).AddressList(0).ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Forward lookup first: the name fills the IP box when it resolves. Then a reverse lookup
    ''' replaces the name with the DNS host name, or with the IP text when that fails, before
    ''' GetAllInfo runs. Any exception here is swallowed, so the button gives no message of its own.
    ''' </summary>
    Private Sub FillInStuff()
        Try
            Dim s, s2 As String
            If (tbName.Text.Length > 0) Then
                Dim s1 As String = tbName.Text
                s1 = Lookupip(s1)
                If (s1.Length > 0) Then
                    tbIP.Text = s1
                End If
            End If
            s2 = tbIP.Text
            Try
                s = Dns.GetHostByAddress(s2).HostName.ToString
                tbName.Text = s
            Catch ex As Exception
                tbName.Text = s2
            End Try
            GetAllInfo()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnlookup.Click
        Dim s As String = tbName.Text
        Dim s1 As String
        If (s.Length = 0) Then
            MsgBox("A name is required")
        Else
            s1 = Lookupip(s)
            If (s1.Length > 0) Then
                tbIP.Text = s1
            End If

        End If
    End Sub
    ''' <summary>
    ''' Unlike Lookupip, a failed reverse lookup throws to the caller instead of returning an empty
    ''' string.
    ''' </summary>
    Private Function Resolveit(ByVal s As String) As String
        Return Dns.GetHostByAddress(s).HostName.ToString
    End Function


    ''' <summary>
    ''' When reverse lookup fails, the IP text is copied into the name box, so the name field is
    ''' never left empty by this button.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnresolve.Click
        Dim s As String
        Dim s1 As String = tbIP.Text
        Try
            s = Dns.GetHostByAddress(s1).HostName.ToString
            tbName.Text = s
        Catch ex As Exception
            tbName.Text = s1
        End Try
    End Sub

    ''' <summary>
    ''' The form caption is replaced while working, and wasText is written back before each early
    ''' exit and at the end.
    ''' </summary>
    Private Sub GetAllInfo()
        Dim zver As String = String.Empty
        Dim zipaddress As String = String.Empty
        Dim zparent As String = String.Empty
        Dim site As String = String.Empty

        Dim wasText = Me.Text
        Me.Text = "Getting Device Information.."
        Dim dbi As New LANBROWSER.DBICMP
        Dim zName As String

        Dim dname As String = tbName.Text
        zName = dname
        Dim zcomment As String

        Dim ztype As String
        Dim zdom As String
        Dim zversion As String
        Dim zipa As String
        Dim zgroup As String
        Dim znewname As String
        ztype = cbtype.Text
        zipa = tbIP.Text
        zgroup = cbGroup.Text
        znewname = tbName.Text
        zdom = tbDomain.Text
        If (zdom Is Nothing) Then zdom = ""
        If zdom.Length = 0 Then

        End If
        zversion = tbver.Text
        ' At least one of name or IP must be present; otherwise nothing is queried.
        If (dname.Length = 0 And zipa.Length = 0) Then
            MsgBox("All required fields have not been entered")
            Me.Text = wasText
            Exit Sub
        End If
        'Ping the sucker first
        Try
            ' zName is the name as it was typed before any lookup. The device counts as reachable
            ' only if the ping result contains "REPLY" in any case; a thrown exception is also
            ' treated as unreachable.
            Dim z As String = dbi.PingByName(zName, DefaultTTL, DefaultTout)
            If (InStr(z.ToUpper, "REPLY") = 0) Then
                MsgBox("Device is Unreachable")
                Me.Text = wasText
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("Device is Unreachable")
            Me.Text = wasText
            Exit Sub
        End Try

        If (dname.Length > 0 AndAlso zipa.Length = 0) Then
            zipaddress = Lookupip(dname)
            tbIP.Text = zipaddress
        End If
        If (zipa.Length > 0 AndAlso dname.Length = 0) Then
            dname = Resolveit(dname)
        End If

        ' Reverse lookup of whatever is now in the IP box sets the name box to the DNS host name;
        ' later queries (CNetEnum, WinNT) use that name, not zName.
        Try
            zipaddress = Dns.GetHostByAddress(tbIP.Text).HostName.ToString
            tbName.Text = zipaddress
            dname = tbName.Text
        Catch ex As Exception
            dname = ""
        End Try
        ' CNetEnum is tried first; WMI is queried only if it throws. A Nothing result from either
        ' path becomes an empty type.
        Try
            Dim nb As New LANBROWSER.CNetEnum
            ztype = nb.Ztype(tbName.Text)
            If (ztype Is Nothing) Then ztype = ""
            nb = Nothing

        Catch ex As Exception
            Dim zret As String
            ztype = ""
            Try
                zret = GetWMIDeviceRole(zName)
                ztype = zret
            Catch
                ztype = ""
            End Try


        End Try
        'For windows devices their version is nice
        Try
            Dim Adcomputer As ActiveDs.IADs = GetObject("WinNT://" & tbName.Text & ",computer")
            zver = Adcomputer.Get("OperatingSystemVersion")
            zdom = Adcomputer.Parent
            Dim z As Integer = InStr(zdom, "//")
            If (z > 0) Then zdom = Mid(zdom, z + 2, zdom.Length)
            'next determine if this is a workgroup or a domain
            ' to do that we will try to get the domain FQDN form a windows workstation
            Dim zdomainfqdn As String
            ' A naming context such as "DC=corp,DC=example,DC=com" is trimmed after the first
            ' "DC=" to "corp,DC=example,DC=com", then ",DC=" becomes ".", giving
            ' "corp.example.com". A result without "DC=" leaves the short name from Parent in
            ' place.
            zdomainfqdn = GetDomainFQDN(zdom)
            If InStr(zdomainfqdn, "DC=") > 0 Then

                zdomainfqdn = Mid(zdomainfqdn, InStr(zdomainfqdn.ToUpper, "DC=") + 3, zdomainfqdn.Length)
                zdomainfqdn = zdomainfqdn.Replace(",DC=", ".")
                zdom = zdomainfqdn
            End If
            zparent = Adcomputer.Parent
        Catch
            ' If the directory query fails partway, values already read are kept and the rest stay
            ' empty.
            If (zparent.Length = 0) Then zparent = "-"
            If (zdom.Length = 0) Then zdom = ""
            If (zver.Length = 0) Then zver = ""
        End Try
        ' Checks the values captured on entry, not the looked-up ones. Because of the earlier
        ' name-or-IP check, the Else branch is the usual path.
        If (znewname.Length = 0 And ztype.Length = 0 And zipa.Length = 0) Then
            MsgBox("All required fields have not been entered")
            Me.Text = wasText
        Else
            tbver.Text = zver
            tbDomain.Text = zdom
            If (zdom Is Nothing) Then zdom = ""
            ' Windows types with no domain only get a warning. A type of the form "Unknown:Error
            ' 53" is cut after the colon to "Error 53", then after "ERROR " to "53", and Val("53")
            ' is passed to ErrText for the message.
            If (zdom.Length = 0) Then
                Select Case ztype.ToUpper
                    Case "WORKSTATION", "DC"
                        MsgBox("For Windows Devices a Domain should be entered.  If no domain was returned then you may not have permission to this device.")
                    Case "SERVER"
                        MsgBox("For Windows Devices a Domain should be entered.  If no domain was returned then you may not have permission to this device.")
                    Case Else
                        'Can either be an unknown or some other non-win device
                        If (InStr(ztype.ToUpper, "UNKNOWN:") = 1) Then
                            Try
                                Dim s As String = ztype
                                Dim i As Integer = InStr(ztype, ":")
                                If (i > 0) Then s = Mid(ztype, i + 1, ztype.Length)
                                If (InStr(s.ToUpper, "ERROR ") = 1) Then s = Mid(s, 7, s.Length)
                                If (s.Length > 0) Then
                                    MsgBox("An error " & ErrText(Val(s)) & " was returned.")
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                End Select
            End If
            ' The detected type replaces the user's choice, even when it is empty or an "Unknown:"
            ' string.
            cbtype.Text = ztype
            Me.Text = wasText
        End If
    End Sub


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bndevinfo.Click
        Me.Cursor = Cursors.WaitCursor
        FillInStuff()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Binds rootDSE of the given domain over LDAP and returns its defaultNamingContext. If binding
    ''' or the read throws, the Catch falls through with no value, so the caller gets Nothing.
    ''' GetAllInfo then keeps the short domain, because it acts only on text containing "DC=".
    ''' </summary>
    Function GetDomainFQDN(ByVal s As Object) As String
        'If a member of domain, return RootDSE, else "ERROR"
        Try
            Dim RootDSE As ActiveDs.IADs
            Dim tmp As Object
            Dim FQDN As Object

            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            tmp = "LDAP://" & s
            RootDSE = GetObject(tmp & "/rootDSE")
            If Err.Number Then
                GetDomainFQDN = "ERROR: Error Connecting to RootDSE"
                Exit Function
            End If

            FQDN = RootDSE.Get("defaultNamingContext")
            If Err.Number Then
                GetDomainFQDN = "ERROR: Error getting DefaultNamingContext"
                Exit Function
            End If
            Return FQDN
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Connects to root\cimv2 on the device, with the global credentials when UseAuthentication is
    ''' set. A failed connection returns "N/A". DomainRole of Win32_ComputerSystem is mapped: 0 and
    ''' 1 (standalone or member workstation) become Workstation, 2 and 3 become Server, 4 and 5
    ''' (domain controllers) become DC. Other values, or no instances, leave the function returning
    ''' Nothing, which GetAllInfo turns into an empty type.
    ''' </summary>
    Private Shared Function GetWMIDeviceRole(ByVal Devname As String) As String
        Dim options As New System.Management.ConnectionOptions()
        Dim scope As System.Management.ManagementScope
        Dim m_UserName As String
        Dim m_Password As String
        If UseAuthentication Then
            m_UserName = "UserName=" & zUserName
            m_Password = "Password=" & zPassWord
            options.Username = zUserName
            options.Password = zPassWord
            scope = New System.Management.ManagementScope("\\" & Devname & "\root\cimv2", options)
            scope.Options = options
        Else
            m_UserName = "UserName="""
            m_Password = "Password="""
            options.Username = ""
            options.Password = ""
            scope = New System.Management.ManagementScope("\\" & Devname & "\root\cimv2")

        End If

        Dim ipaddr As Object = Devname
        Dim ipport As Long = 0

        Dim query As New System.Management.SelectQuery("Win32_ComputerSystem")
        Try
            scope.Connect()
        Catch ex As Exception
            Return "N/A"
        End Try
        Dim localclass As New System.Management.ManagementClass("Win32_ComputerSystem")
        localclass.Scope = scope
        Dim Localcollection As System.Management.ManagementObjectCollection = localclass.GetInstances()
        Dim n As System.Management.ManagementObject

        For Each n In Localcollection
            Dim o As System.Management.PropertyData
            For Each o In n.Properties
                If UCase$(o.Name) = "DOMAINROLE" Then
                    Try
                        ' A DomainRole value that cannot convert to a byte is logged and reported
                        ' as "N/A".
                        Dim myval As Short = Convert.ToByte(o.Value)
                        Select Case myval
                            Case 0
                                Return "Workstation"
                            Case 1
                                Return "Workstation"
                            Case 2
                                Return "Server"
                            Case 3
                                Return "Server"
                            Case 4
                                Return "DC"
                            Case 5
                                Return "DC"
                        End Select

                    Catch ex As Exception
                        ZAddtolog("GetWMIDevicerole error:" & ex.Message)
                        Return "N/A"
                    End Try
                End If

            Next

        Next

    End Function

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' True only when the form was opened to modify a device; Button3 uses it to decide whether to
    ''' close after saving.
    ''' </summary>
    Dim Changing As Boolean
    ''' <summary>
    ''' Lookup needs a name, Resolve needs an IP, and Device Info needs either one. Type index 1 or
    ''' 4 ("Windows" or "NON Windows" in the load order) then disables Device Info whatever the
    ''' fields hold.
    ''' </summary>
    Private Sub CHeckButton()
        Dim bb As Boolean = False
        Dim cc As Boolean = False
        Try
            If Len(Trim(tbName.Text)) > 0 Then bb = True
        Catch ex As Exception
        End Try
        Try
            If Len(Trim(tbIP.Text)) > 0 Then cc = True
        Catch ex As Exception

        End Try
        If Not (bb) Then
            bnlookup.Enabled = False
        Else
            bnlookup.Enabled = True
        End If

        If Not (cc) Then
            bnresolve.Enabled = False
        Else
            bnresolve.Enabled = True
        End If
        If (bb = False And cc = False) Then
            bndevinfo.Enabled = False
        Else
            bndevinfo.Enabled = True
        End If
        Select Case cbtype.SelectedIndex
            Case 1, 4
                bndevinfo.Enabled = False
        End Select


    End Sub

    Private Sub tbName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbName.TextChanged
        CHeckButton()
    End Sub

    Private Sub tbIP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbIP.TextChanged
        CHeckButton()
    End Sub

    Private Sub cbGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroup.SelectedIndexChanged
        CHeckButton()
    End Sub

    ''' <summary>
    ''' For indexes 1 and 4 only Device Info is disabled, leaving Lookup and Resolve as they were;
    ''' any other selection recomputes all three buttons.
    ''' </summary>
    Private Sub cbtype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbtype.SelectedIndexChanged
        Select Case cbtype.SelectedIndex
            Case 1, 4
                bndevinfo.Enabled = False
            Case Else
                CHeckButton()
        End Select

    End Sub
End Class
