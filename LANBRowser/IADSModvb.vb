' Changes passwords, enables, disables and unlocks local and domain accounts through ADSI and
' System.DirectoryServices, and resolves DOMAIN\name strings to LDAP paths of users or groups.
' Each account function catches its own exceptions and returns the outcome as a message string, so
' callers show text instead of handling errors. InsDevCls gathers a host name, WMI domain role,
' domain and OS version for the device in its shared InsDevName and reports them through events.
' isDevAvailable pings a configured address and reports whether it answered through an event.
' Callers set the public or shared fields before calling Doit or CheckDev.
Imports System.Management
Imports Microsoft.Win32
Imports Microsoft.Win32.Registry
Imports System.Runtime.InteropServices
Imports ADODB
Imports System.ServiceProcess.TimeoutException
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory

Module IADSModvb
    ''' <summary>
    ''' Bit 2 of userAccountControl; EnableDomainUser tests and flips only this bit, so the other
    ''' account flags are written back as they were read.
    ''' </summary>
    Const ADS_UF_ACCOUNTDISABLE As Integer = 2

    ''' <summary>
    ''' Binds the user with GetObject on an ADSI path and sets the new password without needing the
    ''' old one; SetInfo writes it, and any failure comes back as text holding the path and the
    ''' exception message.
    ''' </summary>
    Public Function ChangeDomainUserPassword(ByVal WinNTpathtouser As String, ByVal newpwd As String) As String
        Try
            Dim duser As ActiveDs.IADsUser = GetObject(WinNTpathtouser)
            duser.SetPassword(newpwd)
            duser.SetInfo()
            Return "Password changed"
        Catch ex As Exception
            Return "Error changing password for " & WinNTpathtouser & " " & ex.Message
        End Try
    End Function
    ''' <summary>
    ''' How True enables the account and False disables it. The current userAccountControl is read,
    ''' and an account already in the requested state returns early without writing. Otherwise the
    ''' changed flags are put back and committed. For example, 514 has bit 2 set, so enabling gives
    ''' 514 Xor 2 = 512, and disabling 512 gives 512 Or 2 = 514.
    ''' </summary>
    Public Function EnableDomainUser(ByVal PathtoUser As String, ByVal How As Boolean) As String
        Dim Duser As System.DirectoryServices.DirectoryEntry
        Dim flagz As Integer
        Try
            Duser = New System.DirectoryServices.DirectoryEntry(PathtoUser)
            flagz = Duser.Invoke("Get", New Object() {"userAccountControl"})
            If How = False Then
                If (flagz And IADSModvb.ADS_UF_ACCOUNTDISABLE) = IADSModvb.ADS_UF_ACCOUNTDISABLE Then
                    Return "User is already disabled"
                Else
                    flagz = flagz Or IADSModvb.ADS_UF_ACCOUNTDISABLE
                End If
            ElseIf How = True Then
                If (flagz And IADSModvb.ADS_UF_ACCOUNTDISABLE) = IADSModvb.ADS_UF_ACCOUNTDISABLE Then
                    ' Xor clears the bit here only because the If above proved it set; on a clear
                    ' bit Xor would set it.
                    flagz = flagz Xor IADSModvb.ADS_UF_ACCOUNTDISABLE
                Else
                    Return "User is already enabled"
                End If
            End If
            Duser.Invoke("Put", New Object() {"userAccountControl", flagz})
            ' Put only stages the value in the property cache; CommitChanges sends it to the
            ' directory.
            Duser.CommitChanges()
            Return "Ok"
        Catch ex As Exception
            Return "Error " & ex.Message
        End Try

    End Function


    ''' <summary>
    ''' Uses the ADSI AccountDisabled property rather than flag arithmetic, and SetInfo persists the
    ''' change; EnableLocalUser below is the same with False.
    ''' </summary>
    Public Function DisableLocalUser(ByVal pathtouser As String) As String
        Try
            Dim duser As ActiveDs.IADsUser = GetObject(pathtouser)
            duser.AccountDisabled = True
            duser.SetInfo()
            Return "Ok"
        Catch ex As Exception
            Return "Disable user failed " & ex.Message
        End Try
    End Function
    Public Function EnableLocalUser(ByVal pathtouser As String) As String
        Try
            Dim duser As ActiveDs.IADsUser = GetObject(pathtouser)
            duser.AccountDisabled = False
            duser.SetInfo()
            Return "Ok"
        Catch ex As Exception
            Return "Enable failed " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Escapes LDAP filter metacharacters as a backslash plus two hex digits. Backslash must be
    ''' replaced first: if it came later, it would also escape the backslashes just added, so a*b
    ''' would become a\5c2ab instead of a\2ab.
    ''' </summary>
    Private Function EscapeLdapFilterValue(ByVal value As String) As String
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ControlChars.NullChar, "\00")
    End Function

    Public Function GetLDAPPathGroup(ByVal netbiosusername As String) As String
        Try
            Dim strarr() As String = netbiosusername.Split("\")
            If strarr.Length <> 2 Then Return String.Empty
            Dim root As String = strarr(0)
            Dim uname As String = strarr(1)
            Dim Entry As System.DirectoryServices.DirectoryEntry = New System.DirectoryServices.DirectoryEntry("LDAP://" & root)
            Dim mysearcher As System.DirectoryServices.DirectorySearcher = New System.DirectoryServices.DirectorySearcher(Entry)
            mysearcher.Filter = "(&(name=" & EscapeLdapFilterValue(uname) & ")(objectCategory=group))"
            Using groupresults As System.DirectoryServices.SearchResultCollection = mysearcher.FindAll
                For Each resultz As System.DirectoryServices.SearchResult In groupresults
                    Dim path As String = resultz.Path
                    path = Mid(path, 8, path.Length)
                    ' Returning inside the loop keeps only the first hit, and Using still disposes
                    ' the result collection on the way out.
                    Return path
                Next
            End Using
            Return String.Empty
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Function UnlockLocalUser(ByVal PathtoUser As String) As String
        Try
            Dim lockeduser As ActiveDs.IADsUser = GetObject(PathtoUser)
            lockeduser.IsAccountLocked = False
            lockeduser.SetInfo()
            Return "Account unlocked successfully"
        Catch ex As Exception
            Return "Error unlocking account. " & ex.Message
        End Try
    End Function
    Public Function UnlockDomainUser(ByVal PathtoUser As String) As String
        Try
            Dim Duser As DirectoryServices.DirectoryEntry = New DirectoryServices.DirectoryEntry(PathtoUser)

            ' A lockoutTime of zero clears an Active Directory lockout; nothing is written until
            ' CommitChanges.
            Duser.Properties("lockoutTime").Value = 0
            Duser.CommitChanges()
            Return "Account unlocked successfully"
        Catch ex As Exception
            Return "Error unlocking account. " & ex.Message
        End Try

    End Function

    Public Function GetLDAPPath(ByVal netbiosusername As String) As String
        Try
            Dim strarr() As String = netbiosusername.Split("\")
            If strarr.Length <> 2 Then Return String.Empty
            Dim root As String = strarr(0)
            Dim uname As String = strarr(1)
            Dim Entry As System.DirectoryServices.DirectoryEntry = New System.DirectoryServices.DirectoryEntry("LDAP://" & root)
            Dim mysearcher As System.DirectoryServices.DirectorySearcher = New System.DirectoryServices.DirectorySearcher(Entry)
            mysearcher.Filter = "(&(name=" & EscapeLdapFilterValue(uname) & ")(objectCategory=person))"
            Using userresults As System.DirectoryServices.SearchResultCollection = mysearcher.FindAll
                For Each resultz As System.DirectoryServices.SearchResult In userresults
                    Dim path As String = resultz.Path
                    path = Mid(path, 8, path.Length)
                    Return path
                Next
            End Using
            Return String.Empty
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    Public Function IsITAdomain(ByVal dm As String) As Boolean
        Try
            Dim strmydom As String = "WinNT://" & dm & ",domain"
            Dim mydomain As ActiveDs.IADsDomain = GetObject(strmydom)
            If mydomain Is Nothing Then Return False
            mydomain = Nothing
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module


    ''' <summary>
    ''' Looks up one device, named in the shared InsDevName, and hands the results to listeners
    ''' through the shared events.
    ''' </summary>
    Class InsDevCls
        '    InsDevName can be ip address or device name or Netbios name
        Public Shared InsDevName As String
        Public Shared Event ThreadEnded()
        Public Shared Event AddNewDevx(ByVal name As String, ByVal type As String, ByVal domain As String, ByVal version As String, ByVal ip As String, ByVal adpath As String)

        ''' <summary>
        ''' Each lookup has its own Try, so one failure only puts a placeholder in that field and
        ''' the device is still reported. InsDevName is copied once at entry, so it must be set
        ''' before the call. AddNewDevx is raised before ThreadEnded, so listeners receive the
        ''' device before the end notice.
        ''' </summary>
        Public Shared Sub Doit()
            Dim Osver As String = String.Empty
            Dim DevType As String = String.Empty
            Dim DomName As String = String.Empty
            Dim MyadPAth As String = String.Empty
            Dim DevName2 As String
            DevName2 = InsDevName
            Dim hostname As String
            Try
                ' Reverse DNS lookup of the given name or address; if it fails, the host name is
                ' reported as unknown.
                hostname = System.Net.Dns.GetHostByAddress(DevName2).HostName.ToString()
            Catch ex As Exception
                hostname = "unknown"
            End Try
            Try
                Dim x As ADDevClass = New ADDevClass
                Dim r As String = GetWMIDeviceRole(DevName2)
                DevType = r

            Catch ex As Exception
                DevType = "unknown"
            End Try


            Try
                Dim mydev As ActiveDs.IADs
                mydev = GetObject("WinNT://" & DevName2 & ",computer")
                Osver = CType(mydev.Get("OperatingSystemVersion"), String)
                DomName = mydev.Parent
                Dim pos As Integer = InStr(DomName, "//")
                If pos > 0 Then DomName = Mid(DomName, pos + 2, DomName.Length)
                MyadPAth = mydev.Parent

            Catch ex As Exception
                ' Only fields that are still empty get placeholders, so a value read before the
                ' failure is kept, such as the OS version when reading Parent fails.
                If MyadPAth.Length = 0 Then MyadPAth = "-"
                If DomName.Length = 0 Then DomName = "unknown"
                If Osver.Length = 0 Then Osver = "unknown"
            End Try
            RaiseEvent AddNewDevx(hostname, DevType, DomName, Osver, DevName2, MyadPAth)
            RaiseEvent ThreadEnded()
        End Sub


        ''' <summary>
        ''' Connects to root\cimv2 on the device, with the stored credentials when authentication is
        ''' on, and maps the DomainRole of Win32_ComputerSystem: 0 and 1 give Workstation, 2 and 3
        ''' give Server, 4 and 5 give DC. A failed connect gives N/A, and a value that cannot be
        ''' converted is logged and also gives N/A.
        ''' </summary>
        Private Shared Function GetWMIDeviceRole(ByVal Devname As String) As String
            Dim MyConnectionOptions As New ConnectionOptions
            Dim username As String
            Dim passwrd As String
            Dim mySc As ManagementScope
            If WMIGlobals.UseAuthentication = True Then
                username = "UserName=" & zUserName
                passwrd = "Password=" & zPassWord

                MyConnectionOptions.Username = zUserName
                MyConnectionOptions.Password = zPassWord
                mySc = New ManagementScope("\\" & Devname & "\root\cimv2", MyConnectionOptions)
                mySc.Options = MyConnectionOptions
            Else
                username = "UserName="""
                passwrd = "Password="""
                MyConnectionOptions.Username = ""
                MyConnectionOptions.Password = ""
                mySc = New ManagementScope("\\" & Devname & "\root\cimv2")
            End If

            Dim name As Object = Devname
            Dim usedmem As Long = 0
            Dim myQuery As New SelectQuery("Win32_ComputerSystem")
            Dim res As String

            Try
                mySc.Connect()
            Catch ex As Exception
                res = "N/A"
                Return res
            End Try
            Dim Mo4 As ManagementObject

            Dim mysearcher4 As New ManagementClass("Win32_ComputerSystem")
            mysearcher4.Scope = mySc

            Dim mycollection4 As ManagementObjectCollection = mysearcher4.GetInstances
            For Each Mo4 In mycollection4
                For Each mypd As PropertyData In Mo4.Properties

                    ' Property names are compared in upper case, so the match ignores case.
                    If UCase(mypd.Name) = "DOMAINROLE" Then
                        Try
                            Dim domainrole As Short = Convert.ToByte(mypd.Value)
                            Select Case (domainrole)
                                Case 0          ' Standalone Workstation
                                    res = "Workstation"

                                    Return res
                                Case 1           ' Domain Workstation
                                    res = "Workstation"
                                    Return res

                                Case 2           ' Standalone Server
                                    res = "Server"
                                    Return res

                                Case 3           ' Domain Server
                                    res = "Server"
                                    Return res

                                Case 4          ' Domain Primary Controller
                                    res = "DC"
                                    Return res

                                Case 5           ' Domain Backup Controller
                                    res = "DC"
                                    Return res
                            End Select
                        Catch ex As Exception
                            ZAddtolog("GetWMIDevicerole error:" & ex.Message)
                            res = "N/A"
                            Return res
                        End Try
                    End If
                Next
            Next

            Return res
        End Function

    End Class


    ''' <summary>
    ''' Pings one configured device and reports the result through DeviceAvailable. It passes back
    ''' the caller's Devname, Location, Showpw and Tnum so a listener can match each answer to its
    ''' request.
    ''' </summary>
    Class isDevAvailable
        Public Event DeviceAvailable(ByVal Device As String, ByVal Location As String, ByVal showpw As Boolean, ByVal Tnum As Integer, ByVal IsAvail As Boolean)
        Public Devname As String
        Public Location As String
        Public Showpw As Boolean
        Public IPAddress As String
        Public Tnum As Integer
        ''' <summary>
        ''' Resolves a host name to an address through DBICMP; any exception gives an empty string.
        ''' </summary>
        Private Function GetHostIP(ByVal Dev As String) As String
            Try
                Dim mydnsclass As New DBICMP
                Return mydnsclass.IPFromHostName(Dev)
            Catch ex As Exception
                Return String.Empty
            End Try

        End Function
        Public Function IsAvail(ByVal ipaddress As String) As Boolean
            Dim mypp As New DBICMP
            Try
                Dim res As String = mypp.Ping(ipaddress, DefaultTTL, DefaultTout)
                ' The ping counts as answered when its text output contains REPLY FROM, in any
                ' letter case.
                If InStr(res.ToUpper, "REPLY FROM") > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Exit Try
            End Try

        End Function
        ''' <summary>
        ''' Pings the IPAddress field, not Devname. If the ping throws, the catch reports the device
        ''' as unavailable, so listeners still get an event.
        ''' </summary>
        Public Sub CheckDev()
            Dim mypp As New DBICMP
            Try
                Dim res As String = mypp.Ping(IPAddress, DefaultTTL, DefaultTout)
                If InStr(res.ToUpper, "REPLY FROM") > 0 Then
                    RaiseEvent DeviceAvailable(Devname, Location, Showpw, Tnum, True)
                Else
                    RaiseEvent DeviceAvailable(Devname, Location, Showpw, Tnum, False)
                End If
            Catch ex As Exception
                RaiseEvent DeviceAvailable(Devname, Location, Showpw, Tnum, False)
            End Try

        End Sub

    End Class
