' Reads the TCP/IP settings of a Windows machine named by devname and reports them only through
' events. Getinfo and Getinfob open HKEY_LOCAL_MACHINE on that machine and read the bound adapters
' from the Tcpip Linkage Bind list. They match each binding to a Networkcards entry by
' ServiceName, then gather addresses, domain, DNS and, in Getinfob, WINS data from the adapter,
' Tcpip and NetBT keys. GetinfoWMI gets similar data from Win32_NetworkAdapterConfiguration over
' WMI. Getinfo raises SendNetinfo, while Getinfob and GetinfoWMI raise SendNetinfoB and pass the
' caller's task number through.
Imports Microsoft.Win32
Imports System.Management

Public Class W32Netinfo

    ''' <summary>
    ''' Raised only by Getinfo, once per IP address of each matched adapter. If the remote registry
    ''' cannot be opened, it is raised once with the ERROR text in niccard and every other field
    ''' empty.
    ''' </summary>
    Public Event SendNetinfo(ByVal dname As String, ByVal niccard As String, ByVal IPAddress As String, ByVal subnetmask As String, ByVal gateway As String, ByVal DomainName As String, ByVal dhcp As String, ByVal dhcpserver As String, ByVal hostname As String, ByVal domainsearchlist As String, ByVal dnsserves As String)
    ''' <summary>
    ''' Raised by Getinfob and GetinfoWMI, with tasknumber passed through unchanged. The two methods
    ''' fill some fields differently: the registry path sends Yes or No in dhcp and space-joined
    ''' NetBT name servers in winsservers, while the WMI path sends the DHCPEnabled text (True or
    ''' False) in dhcp and primary;secondary in winsservers.
    ''' </summary>
    Public Event SendNetinfoB(ByVal dname As String, ByVal niccard As String, ByVal IPAddress As String, ByVal subnetmask As String, ByVal gateway As String, ByVal DomainName As String, ByVal dhcp As String, ByVal dhcpserver As String, ByVal hostname As String, ByVal domainsearchlist As String, ByVal dnsserves As String, ByVal winsservers As String, ByVal tasknumber As Integer)

    ''' <summary>
    ''' Registry walk that raises SendNetinfoB once per bound address, including WINS servers taken
    ''' from NetBT. Errors resume at the next statement, so the method does not throw to its caller.
    ''' The Integer result is only ever set to False, which converts to 0, so the results arrive
    ''' only through the events.
    ''' </summary>
    Public Function Getinfob(ByVal devname As String, ByVal mytasknumber As Integer) As Integer

        Dim RegRes As Boolean
        Dim strLine As String
        Dim firstchar As Boolean
        Dim returnbuffer(2) As Boolean
        Dim returnvalue As Integer
        Dim dname As String
        Dim nregkey As Microsoft.Win32.RegistryKey
        Dim returnstring(4) As String
        Dim returndat As Integer
        Dim nohit As Boolean
        Dim valueline As String
        Dim nservice As String
        Dim nservices() As String
        Dim regkeyrem As Microsoft.Win32.RegistryKey
        Dim regmainkey As String
        Dim nvaluename As String
        Dim lvtt As Short
        Dim avar As String
        Dim remote As Boolean
        Dim cname As String
        Dim hval As Integer
        Dim datastring(11) As String


        Dim nregkey2 As Microsoft.Win32.RegistryKey
        Dim nregkey3 As Microsoft.Win32.RegistryKey
        Dim nlease As Integer
        Dim dhcpserver As String
        Dim ipaddress(0) As String
        Dim subnets(0) As String
        Dim gateways(0) As String
        Dim domain As String
        Dim hostname As String
        Dim searchli As String
        Dim dhcpenable As String
        Dim dhcpdomain As String
        Dim nameserver(0) As String
        Dim servername As String
        Dim regkeyint As Microsoft.Win32.RegistryKey
        Dim nameserverint As String
        Dim winsserver, t As String
        Dim regkeywinsadapter As Microsoft.Win32.RegistryKey
        Dim winsserveradapter() As String
        Dim schleifdurch As Integer
        Dim iibIpBIndung As Integer
        Dim gefundensowas As Boolean
        Dim nhwadapter As Boolean
        Dim ncardkey As String
        Dim netcarddescr As String
        Dim nservicename As String
        Dim lst_obtain As Integer
        Dim lst_terminate As Integer
        Dim dnssearchli As String
        Dim dnssearchli2 As String
        Dim nameserverint2 As String
        Dim dhcpserver2 As String

        gefundensowas = False

        ' From here a failing statement is skipped. This is also how a failed OpenRemoteBaseKey
        ' leaves regkeyrem as Nothing for the check below.
        On Error Resume Next

        ' Schauen welche Karte wirklich aktiv ist


        RegRes = True

        cname = devname
        dname = devname

        lvtt = 0
        remote = True
        Getinfob = False

        ' Open Registry Key to create list of installed network cards from

        If InStr(cname, "\\") <> 1 Then
            ' InStr returns 1 only when the name already starts with two backslashes, so both HOST
            ' and \\HOST end up as \\HOST.
            servername = "\\" & cname
        Else
            servername = cname
        End If

        regmainkey = "System\CurrentControlSet\Services\Tcpip\Linkage"
        nvaluename = "Bind"
        avar = regmainkey & "\" & nvaluename
        ' Every later key path is relative to this remote HKEY_LOCAL_MACHINE, which is closed
        ' after the outer loop.
        regkeyrem = Microsoft.Win32.RegistryKey.OpenRemoteBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, servername)

        If IsNothing(regkeyrem) Then
            ' Only the failure to connect is reported through the event; the task number is still
            ' sent with it.
            RaiseEvent SendNetinfoB(cname, "ERROR Connecting ", "", "", "", "", "", "", "", "", "", "", mytasknumber)
            Exit Function
        End If

        nregkey = regkeyrem.OpenSubKey(regmainkey, False)
        ' Bind is a multi-string value with one device path per TCP/IP binding, and it drives the
        ' outer loop.
        nservices = nregkey.GetValue("Bind")

        ' Per Liste ALLES durchgucken.
        ' Wenn Karte da, dann Registry Key raussuchen und raussuchen ob Karte aktiv oder nicht
        ' Wenn Karte aktiv schauen was los ist.

        returndat = 0

        For Each nservice In nservices
            ' Registry Eintrag aufsplitten

            hval = InStr(nservice, "\{")
            ' A GUID path such as \Device\{X} has "\{" at position 8, so Mid from position 9
            ' yields "{X}". Any other path is split on backslashes and its last segment is kept,
            ' so \Device\Adapter1 gives Adapter1.
            If hval > 0 Then
                valueline = Mid(nservice, hval + 1, Len(nservice))
                nhwadapter = False
                nohit = True
            Else
                ' Reusing nservices here does not disturb the loop, because For Each took its
                ' enumerator from the original array.
                nservices = nservice.Split("\"c)
                valueline = nservices(UBound(nservices))
                nhwadapter = True
                nohit = False
            End If

            ' Dial-up WAN bindings jump to the label just before Next, which moves straight on to
            ' the next binding.
            If UCase(valueline) = "NDISWANIP" Then
                GoTo spruzumerstn
            End If

            datastring(1) = dname

            cname = valueline
            datastring(2) = cname

            regmainkey = "Software\Microsoft\Windows NT\CurrentVersion\Networkcards"
            nregkey = regkeyrem.OpenSubKey(regmainkey, False)
            ' Every Networkcards entry is checked against each binding, so an adapter is reported
            ' once for each card whose ServiceName equals the binding name.
            For Each ncardkey In nregkey.GetSubKeyNames

                regmainkey = "Software\Microsoft\Windows NT\CurrentVersion\Networkcards"
                nregkey2 = regkeyrem.OpenSubKey(regmainkey & "\" & ncardkey, False)
                ' A missing Description or ServiceName falls back to N/A, so the comparison below
                ' still runs.
                netcarddescr = nregkey2.GetValue("Description", "N/A")
                nservicename = nregkey2.GetValue("ServiceName", "N/A")
                nregkey2.Close()

                If nservicename = valueline Then
                    nohit = False
                    regmainkey = "System\CurrentControlSet\Services\" & valueline & "\Parameters\Tcpip"
                    nregkey2 = regkeyrem.OpenSubKey(regmainkey, False)
                    ' EnableDhcp selects the source of the address values below: 0 means the
                    ' static entries, and any other value means the DHCP-prefixed ones.
                    nlease = nregkey2.GetValue("EnableDhcp")
                    nregkey2.Close()

                    regmainkey = "System\CurrentControlSet\Services\" & valueline & "\Parameters\Tcpip"
                    nregkey3 = regkeyrem.OpenSubKey(regmainkey, False)


                    ' The static values are multi-strings and replace the arrays wholesale, so one
                    ' adapter can report several addresses. A missing value leaves the array as
                    ' Nothing.
                    If nlease = 0 Then   ' NO DHCPp ....

                        ipaddress = nregkey3.GetValue("IPAddress")
                        subnets = nregkey3.GetValue("SubnetMask")
                        gateways = nregkey3.GetValue("DefaultGateway")

                    Else

                        Dim mydhcpipa As String
                        Dim mydhcpnetmask As String

                        mydhcpipa = nregkey3.GetValue("DHCPIPAddress")
                        mydhcpnetmask = nregkey3.GetValue("DHCPSubnetMask")

                        ' The DHCP address and mask are single strings, so the arrays are rebuilt
                        ' with one slot each. The DHCP gateway is a multi-string and replaces its
                        ' array directly.
                        ReDim ipaddress(0)
                        ReDim subnets(0)
                        ReDim gateways(0)
                        ipaddress(0) = mydhcpipa

                        subnets(0) = mydhcpnetmask
                        gateways = nregkey3.GetValue("DHCPDefaultGateway")
                        dhcpserver = nregkey3.GetValue("DHCPServer")
                        lst_obtain = nregkey3.GetValue("LeaseObtainTime")
                        lst_terminate = nregkey3.GetValue("LeaseTerminateTime")

                    End If
                    nregkey3.Close()

                    regmainkey = "System\CurrentControlSet\Services\Tcpip\Parameters"
                    nregkey = regkeyrem.OpenSubKey(regmainkey, False)

                    ' The domain follows the same 0 or nonzero rule. It comes from the global
                    ' Tcpip Parameters key, like hostname and SearchList, so every adapter on the
                    ' machine sends the same domain, hostname and search list.
                    If nlease = 0 Then
                        domain = nregkey.GetValue("Domain")
                    Else
                        domain = nregkey.GetValue("DHCPDomain")
                    End If

                    hostname = nregkey.GetValue("Hostname")

                    dnssearchli = nregkey.GetValue("SearchList")

                    regmainkey = "System\CurrentControlSet\Services\Tcpip\Parameters\Interfaces\" & valueline
                    nregkey = regkeyrem.OpenSubKey(regmainkey, False)


                    ' Here only EnableDhcp equal to 1 selects DHCPNameServer and the Yes flag. For
                    ' example, a value of 2 takes the DHCP addresses above but reports NameServer
                    ' and No here.
                    If nlease = 1 Then
                        nameserverint = nregkey.GetValue("DHCPNameServer")
                    Else
                        nameserverint = nregkey.GetValue("NameServer")
                    End If

                    If nlease = 1 Then
                        dhcpenable = "Yes"
                        ' dhcpserver is declared outside both loops and is only sent together with
                        ' Yes; adapters that are not DHCP get "-" instead.
                        dhcpserver2 = dhcpserver
                    Else
                        dhcpenable = "No"
                        dhcpserver2 = "-"
                    End If

                    dnssearchli2 = dnssearchli
                    nameserverint2 = nameserverint

                    Dim netbtnames As Object
                    Dim dnsserver As String

                    ' WinsServerliste gefunden...


                    regmainkey = "System\CurrentControlSet\Services\NetBT\Parameters\Interfaces\Tcpip_" & valueline
                    ' NetBT stores its per-interface settings under the binding name with a Tcpip_
                    ' prefix, so the bare GUID extracted above is needed here. The list read is
                    ' NameServerList for static adapters and DHCPNameServerList otherwise.
                    regkeywinsadapter = regkeyrem.OpenSubKey(regmainkey, False)

                    If nlease = 0 Then
                        netbtnames = regkeywinsadapter.GetValue("NameServerList")

                    Else
                        netbtnames = regkeywinsadapter.GetValue("DHCPNameServerList")

                    End If

                    ' t is reset for each matched adapter. The entries are joined with single
                    ' spaces and no leading space, so two entries A and B give "A B".
                    t = String.Empty
                    For Each dnsserver In netbtnames
                        If t.Length > 0 Then t &= " "
                        t &= dnsserver
                    Next
                    regkeywinsadapter.Close()

                    nameserverint2 = Trim(nameserverint2)
                    dnssearchli2 = Trim(dnssearchli2)

                    ' One event is raised per bound address, and the same index is used into
                    ' subnets and gateways. A missing gateway is sent as empty. If subnets is
                    ' shorter than ipaddress, On Error Resume Next skips the extra addresses.
                    For iibIpBIndung = 0 To UBound(ipaddress)
                        RaiseEvent SendNetinfoB(devname, netcarddescr, ipaddress(iibIpBIndung), subnets(iibIpBIndung), ItemOrEmpty(gateways, iibIpBIndung), domain, dhcpenable, dhcpserver2, hostname, dnssearchli2, nameserverint2, t, mytasknumber)
                    Next

                End If

            Next

spruzumerstn:
        Next


        regkeyrem.Close()
        Exit Function


    End Function


    ''' <summary>
    ''' Raises SendNetinfoB once per IP-enabled adapter rather than once per address, with
    ''' multi-valued properties flattened into one string. Returns True when the enumeration
    ''' finishes and False on any exception. Events raised before an exception have already been
    ''' delivered.
    ''' </summary>
    Function GetinfoWMI(ByVal devname As String, ByVal mytasknumber As Integer) As Boolean
        Dim objWMIService As Object
        Dim cname As String
        Dim ScopePathString As String
        Dim colSChecked As System.Management.ManagementObjectSearcher
        Dim selQuery As SelectQuery
        Dim query As String
        Dim properyData As PropertyData

        Try

            objWMIService = GetObject("winmgmts:\\localhost\root\cimv2")
            cname = devname

            Dim scope As New System.Management.ManagementScope("\\" & cname & "\root\cimv2")


            Dim ScopePathStringc As System.Management.ManagementScope

            Dim WmiClass As String


            WmiClass = "Win32_NetworkAdapterConfiguration"
            ScopePathStringc = New System.Management.ManagementScope("//" & cname & "/root/cimv2")

            query = "SELECT * FROM " & WmiClass
            selQuery = New SelectQuery(query)
            colSChecked = New ManagementObjectSearcher(ScopePathStringc, selQuery)
            Dim m As New System.Management.ManagementClass("Win32_NetworkAdapterConfiguration")
            Dim mo As System.Management.ManagementObject
            ' Giving the class the remote scope makes GetInstances read devname's adapters instead
            ' of the local ones.
            m.Scope = scope

            Dim mos As System.Management.ManagementObjectCollection
            ' Every adapter configuration is returned, including those without IP; the IPEnabled
            ' test below filters them.
            mos = m.GetInstances()


            For Each mo In mos

                ' The buffers are recreated for each adapter, so a property missing on one adapter
                ' never takes the previous adapter's value.
                Dim strcardname As String = String.Empty
                Dim strcardIP As String = String.Empty
                Dim strcardmask As String = String.Empty
                Dim strcarddomain As String = String.Empty
                Dim strcarddomainsearch As String = String.Empty
                Dim strcardgate As Object
                Dim strcardnameserver As String = String.Empty
                Dim strcarddhcp As String = String.Empty
                Dim strcardhostname As String = String.Empty
                Dim strcardwinsserver As String = String.Empty
                Dim strcarddomainsecondary As String = String.Empty
                Dim lenamess As String = String.Empty
                Dim dnsserverwoiter As String = String.Empty
                Dim strcardipenabled As String = String.Empty
                Dim zeile As String
                Dim propvalue As Object

                For Each properyData In mo.Properties
                    ' zeile is cleared for each property, so a null value is sent as an empty
                    ' string.
                    zeile = String.Empty
                    propvalue = properyData.Value
                    If Not propvalue Is Nothing Then
                        Select Case VarType(propvalue)
                            ' User-defined types, alone or in arrays, produce no text.
                            Case VariantType.Array Or VariantType.UserDefinedType, VariantType.UserDefinedType
                            Case VariantType.Array, VariantType.Array Or VariantType.String
                                Dim newbu As String
                                For Each newbu In propvalue
                                    zeile = zeile & " " & newbu
                                Next
                            Case VariantType.Boolean
                                ' Assigning a Boolean to a String gives "True" or "False", which
                                ' the IPEnabled check compares after upper-casing.
                                zeile = propvalue
                            Case VariantType.String
                                zeile = propvalue


                            Case Else
                                ' Str puts a leading space before non-negative numbers, so 5
                                ' becomes " 5".
                                zeile = Str(propvalue)

                        End Select
                    End If

                    ' Property names are matched in upper case; properties not listed here are
                    ' read but ignored.
                    Select Case properyData.Name.ToUpper

                        Case "DHCPSERVER"
                            strcarddhcp = zeile

                        ' DHCPEnabled is stored in strcarddomainsecondary and sent as the dhcp
                        ' argument, while DHCPServer goes to the dhcpserver argument.
                        Case "DHCPENABLED"
                            strcarddomainsecondary = zeile

                        ' The secondary and primary WINS servers are joined later as
                        ' primary;secondary, so an adapter without WINS sends just ";".
                        Case "WINSSECONDARYSERVER"
                            strcardwinsserver = zeile

                        Case "WINSPRIMARYSERVER"
                            lenamess = zeile

                        Case "IPSUBNET"
                            strcardmask = zeile

                        Case "DNSHOSTNAME"
                            strcardhostname = zeile

                        Case "DNSSERVERSEARCHORDER"
                            strcardnameserver = zeile

                        Case "DNSSERVERSEARCHORDER"
                            strcardnameserver = zeile

                        Case "DNSDOMAINSUFFIXSEARCHORDER"
                            strcarddomainsearch = zeile


                        Case "DESCRIPTION"
                            strcardname = zeile

                        Case "DEFAULTIPGATEWAY"
                            ' strcardgate is an Object but holds the flattened text, so it reaches
                            ' the String parameter as that text.
                            strcardgate = zeile

                        Case "IPADDRESS"
                            strcardIP = zeile

                        Case "IPENABLED"
                            strcardipenabled = zeile

                        Case "DNSDOMAIN"
                            strcarddomain = zeile


                    End Select

                Next
                ' Only IP-enabled configurations are reported; ToUpper makes the comparison ignore
                ' case.
                If strcardipenabled.ToUpper = "TRUE" Then

                    RaiseEvent SendNetinfoB(devname, strcardname, strcardIP, strcardmask, strcardgate, strcarddomain, strcarddomainsecondary, strcarddhcp, strcardhostname, strcarddomainsearch, strcardnameserver, lenamess & ";" & strcardwinsserver, mytasknumber)

                End If
            Next
            GetinfoWMI = True
        Catch ex As Exception

            GetinfoWMI = False

        End Try

    End Function

    ''' <summary>
    ''' Same registry walk as Getinfob, but it raises SendNetinfo, which carries no WINS data and no
    ''' task number. It always reads the static NameServer value, even for DHCP adapters. Errors
    ''' resume at the next statement, and the Integer result is only ever set to False, which is 0.
    ''' </summary>
    Public Function Getinfo(ByVal devname As String) As Integer

        Dim RegRes As Boolean
        Dim strLine As String
        Dim firstchar As Boolean
        Dim returnbuffer(2) As Boolean
        Dim returnvalue As Integer
        Dim dname As String
        Dim nregkey As Microsoft.Win32.RegistryKey
        Dim returnstring(4) As String
        Dim returndat As Integer
        Dim nohit As Boolean
        Dim valueline As String
        Dim nservice As String
        Dim nservices() As String
        Dim regkeyrem As Microsoft.Win32.RegistryKey
        Dim regmainkey As String
        Dim nvaluename As String
        Dim lvtt As Short
        Dim avar As String
        Dim remote As Boolean
        Dim cname As String
        Dim hval As Integer
        Dim datastring(11) As String


        Dim nregkey2 As Microsoft.Win32.RegistryKey
        Dim nregkey3 As Microsoft.Win32.RegistryKey
        Dim nlease As Integer
        Dim dhcpserver As String
        Dim ipaddress(0) As String
        Dim subnets(0) As String
        Dim gateways(0) As String
        Dim domain As String
        Dim hostname As String
        Dim searchli As String
        Dim dhcpenable As String
        Dim dhcpdomain As String
        Dim nameserver(0) As String
        Dim servername As String
        Dim regkeyint As Microsoft.Win32.RegistryKey
        Dim nameserverint As String
        Dim winsserve As String
        Dim regkeywinsadapter As Microsoft.Win32.RegistryKey
        Dim winsserveradapter() As String
        Dim gefundensowas As Boolean
        Dim nhwadapter As Boolean
        Dim ncardkey As String
        Dim netcarddescr As String
        Dim nservicename As String
        Dim lst_obtain As Integer
        Dim lst_terminate As Integer
        Dim dnssearchli As String
        Dim dnssearchli2 As String
        Dim nameserverint2 As String
        Dim dhcpserver2 As String

        gefundensowas = False

        ' As in Getinfob, a failed OpenRemoteBaseKey leaves regkeyrem as Nothing and its error
        ' number in Err for the report below.
        On Error Resume Next

        ' Schauen welche Karte wirklich aktiv ist


        RegRes = True

        cname = devname
        dname = devname

        lvtt = 0
        remote = True
        Getinfo = False

        ' Open Registry Key to create list of installed network cards from

        If InStr(cname, "\\") <> 1 Then
            servername = "\\" & cname
        Else
            servername = cname
        End If

        regmainkey = "System\CurrentControlSet\Services\Tcpip\Linkage"
        nvaluename = "Bind"
        avar = regmainkey & "\" & nvaluename
        regkeyrem = Microsoft.Win32.RegistryKey.OpenRemoteBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, servername)

        If IsNothing(regkeyrem) Then
            ' Err.Number still holds the code left by the failed remote open, so ErrText receives
            ' that number.
            RaiseEvent SendNetinfo(cname, "ERROR " & ErrText(Err.Number), "", "", "", "", "", "", "", "", "")
            Exit Function
        End If

        nregkey = regkeyrem.OpenSubKey(regmainkey, False)
        nservices = nregkey.GetValue("Bind")

        ' Per Liste ALLES durchgucken.
        ' Wenn Karte da, dann Registry Key raussuchen und raussuchen ob Karte aktiv oder nicht
        ' Wenn Karte aktiv schauen was los ist.

        returndat = 0

        For Each nservice In nservices
            ' Registry Eintrag aufsplitten

            hval = InStr(nservice, "\{")
            ' The binding name is extracted as in Getinfob: the GUID after "\{", or else the last
            ' backslash segment.
            If hval > 0 Then
                valueline = Mid(nservice, hval + 1, Len(nservice))
                nhwadapter = False
                nohit = True
            Else
                nservices = nservice.Split("\"c)
                valueline = nservices(UBound(nservices))
                nhwadapter = True
                nohit = False
            End If

            ' Skips dial-up WAN bindings, as in Getinfob.
            If UCase(valueline) = "NDISWANIP" Then
                GoTo spruzum
            End If

            datastring(1) = dname

            cname = valueline
            datastring(2) = cname

            regmainkey = "Software\Microsoft\Windows NT\CurrentVersion\Networkcards"
            nregkey = regkeyrem.OpenSubKey(regmainkey, False)
            For Each ncardkey In nregkey.GetSubKeyNames

                regmainkey = "Software\Microsoft\Windows NT\CurrentVersion\Networkcards"
                nregkey2 = regkeyrem.OpenSubKey(regmainkey & "\" & ncardkey, False)
                netcarddescr = nregkey2.GetValue("Description", "N/A")
                nservicename = nregkey2.GetValue("ServiceName", "N/A")

                If nservicename = valueline Then
                    nohit = False
                    regmainkey = "System\CurrentControlSet\Services\" & valueline & "\Parameters\Tcpip"
                    nregkey2 = regkeyrem.OpenSubKey(regmainkey, False)
                    nlease = nregkey2.GetValue("EnableDhcp")

                    regmainkey = "System\CurrentControlSet\Services\" & valueline & "\Parameters\Tcpip"
                    nregkey3 = regkeyrem.OpenSubKey(regmainkey, False)


                    ' Addresses, masks and gateways are chosen by EnableDhcp as in Getinfob: 0
                    ' means the static multi-strings, and any other value means single DHCP
                    ' strings in one-slot arrays.
                    If nlease = 0 Then

                        ipaddress = nregkey3.GetValue("IPAddress")
                        subnets = nregkey3.GetValue("SubnetMask")
                        gateways = nregkey3.GetValue("DefaultGateway")

                    Else

                        Dim mydhcpipa As String
                        Dim mydhcpnetmask As String

                        mydhcpipa = nregkey3.GetValue("DHCPIPAddress")
                        mydhcpnetmask = nregkey3.GetValue("DHCPSubnetMask")

                        ReDim ipaddress(0)
                        ReDim subnets(0)
                        ReDim gateways(0)
                        ipaddress(0) = mydhcpipa

                        subnets(0) = mydhcpnetmask
                        gateways = nregkey3.GetValue("DHCPDefaultGateway")
                        dhcpserver = nregkey3.GetValue("DHCPServer")
                        lst_obtain = nregkey3.GetValue("LeaseObtainTime")
                        lst_terminate = nregkey3.GetValue("LeaseTerminateTime")

                    End If

                    regmainkey = "System\CurrentControlSet\Services\Tcpip\Parameters"
                    nregkey = regkeyrem.OpenSubKey(regmainkey, False)

                    ' Domain, hostname and search list come from the global Tcpip Parameters key,
                    ' so every adapter sends the same values.
                    If nlease = 0 Then
                        domain = nregkey.GetValue("Domain")
                    Else
                        domain = nregkey.GetValue("DHCPDomain")
                    End If

                    hostname = nregkey.GetValue("Hostname")

                    dnssearchli = nregkey.GetValue("SearchList")

                    regmainkey = "System\CurrentControlSet\Services\Tcpip\Parameters\Interfaces\" & valueline
                    nregkey = regkeyrem.OpenSubKey(regmainkey, False)


                    ' NameServer is read whatever EnableDhcp says, so name servers assigned by
                    ' DHCP are not reported by this method.
                    nameserverint = nregkey.GetValue("NameServer")

                    ' Only EnableDhcp equal to 1 reports Yes and the DHCP server; any other value
                    ' reports No and "-".
                    If nlease = 1 Then
                        dhcpenable = "Yes"
                        dhcpserver2 = dhcpserver
                    Else
                        dhcpenable = "No"
                        dhcpserver2 = "-"
                    End If

                    dnssearchli2 = dnssearchli
                    nameserverint2 = nameserverint


                    nameserverint2 = Trim(nameserverint2)
                    dnssearchli2 = Trim(dnssearchli2)

                    Dim i As Integer
                    ' One event per bound address. gateways may be shorter or Nothing, and
                    ' ItemOrEmpty turns that into an empty string, while subnets is indexed
                    ' directly.
                    For i = 0 To UBound(ipaddress)
                        RaiseEvent SendNetinfo(devname, netcarddescr, ipaddress(i), subnets(i), ItemOrEmpty(gateways, i), domain, dhcpenable, dhcpserver2, hostname, dnssearchli2, nameserverint2)
                    Next

                End If


            Next

spruzum:
        Next

        regkeyrem.Close()

    End Function

    ''' <summary>
    ''' Returns the item at index, or an empty string when the array is Nothing or index is past its
    ''' upper bound. For example, a single gateway with two addresses gives the gateway for index 0
    ''' and "" for index 1. Negative indexes are not checked; the callers start at 0.
    ''' </summary>
    Private Function ItemOrEmpty(ByVal items() As String, ByVal index As Integer) As String
        If items Is Nothing OrElse index > UBound(items) Then Return String.Empty
        Return items(index)
    End Function

End Class
