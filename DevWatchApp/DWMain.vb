Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Management.ManagementObject
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.ServiceProcess

Module DWMain
    Public DEVSeed As Integer = 0
    Public ServiceStatus As Integer = 0
    Public ServiceName As String = "DEVWatchR1"
    Public UsingCommandLIne As Boolean = False
    Public CommandLineString() As String
    Public CurrentDefault As String
    Public Helpfile As String
    Public CurrentActive As String
    Friend mainFrm As Form1
    Public Entries() As DWEntries
    Public DEFDir As String
    Public ThisMachine As String
    Public ColumnChange() As String

    Public Default_ttl As String = "30"
    Public Default_tout As String = "30"

    Public DefSendFrom As String = "DEVWatch"
    Public NotifyEnable As Boolean
    Public CurrentPath As String

    Public Mainx1 As Integer
    Public Mainy1 As Integer
    Public Mainxw As Integer
    Public Mainyh As Integer
    Public UseImpersonation As Boolean = False
    Public SecurityContext As String = String.Empty
    Public SecurityContextDomain As String = String.Empty
    Public SecurityContextPassword As String = String.Empty
    Public RegPath As String = "Software\MelreNor\Devwatch\Settings"

    Private Function GetRegistrySettings() As Boolean

        Dim regkey As RegistryKey

        regkey = Registry.LocalMachine.OpenSubKey(RegPath, False)
        Try
            DEFDir = regkey.GetValue("DEFDir")
            DevWatchSvc.DWGMod.DEFDir = DEFDir ' read by the service part's checkers (W32Custom)
            CurrentDefault = regkey.GetValue("DefaultLoadFile")
            Default_ttl = regkey.GetValue("DefaultTTL")
            Default_tout = regkey.GetValue("DefaultTout")
            ServiceOption = regkey.GetValue("ServiceOption")
            If ServiceOption = 0 Then
                ServiceOption = 1
            End If

            Dim tmpServiceName As String = regkey.GetValue("DWServiceName")
            If tmpServiceName IsNot Nothing Then
                If tmpServiceName.Length > 0 Then
                    ServiceName = tmpServiceName
                Else
                    ServiceName = "DEVWatchR1"
                End If
            Else
                ServiceName = "DEVWatchR1"
            End If
            Try
                Dim tmpint As Integer = regkey.GetValue("NotifyEnable")
                If Val(tmpint) = 1 Then
                    NotifyEnable = True
                Else
                    NotifyEnable = False
                End If
            Catch ex As Exception
                NotifyEnable = False

            End Try
            Try
                Dim tmpint As Integer = regkey.GetValue("DWSecurity")
                If tmpint = 0 Then
                    UseImpersonation = False
                Else
                    UseImpersonation = True
                    SecurityContext = regkey.GetValue("SecurityContext")
                    SecurityContextDomain = regkey.GetValue("SecurityContextDomain")
                    Dim storedPassword As String = regkey.GetValue("SecurityContextPassword")
                    SecurityContextPassword = unscramblepw(storedPassword)
                End If
            Catch ex As Exception
                Zaddtolog("Error determining security context")
            End Try
            Try
                Dim tmps As String = regkey.GetValue("DefSendFrm")
                If Not tmps Is Nothing AndAlso tmps.Length > 0 Then

                    DefSendFrom = tmps
                End If
            Catch ex As Exception
                DefSendFrom = "DEVWatch"
            End Try
            Try
                MyLogfile = regkey.GetValue("Deflogfile")
                If MyLogfile Is Nothing Then MyLogfile = DEFDir & "Devwatch20.log" : Exit Try
                If MyLogfile.Length = 0 Then
                    MyLogfile = DEFDir & "Devwatch20.log"
                End If
            Catch
                MyLogfile = DEFDir & "Devwatch20.log"

            End Try

            regkey.Close()
            Return True
        Catch ex As Exception
            MsgBox("Error: " & ex.Message & ".  DEVWatch has not been setup correctly. Please reinstalling this application.")
            Return False
        End Try
    End Function

    Public Function SetRegVal(ByVal vname As String, ByVal vvalue As String)
        Dim regkey As RegistryKey

        regkey = Registry.LocalMachine.OpenSubKey(RegPath, True)
        Try


            regkey.SetValue(vname, vvalue)
        Catch ex As Exception

        End Try
        regkey.Close()

    End Function

    Public Function GetRegVal(ByVal vname As String) As String
        Dim regkey As RegistryKey
        Dim tmp As String

        regkey = Registry.LocalMachine.OpenSubKey(RegPath, False)
        Try

            tmp = regkey.GetValue(vname)
        Catch ex As Exception
            tmp = String.Empty
        End Try
        regkey.Close()
        Return tmp
    End Function

    Private Function GetMailRegSettings() As Boolean
        Dim regkey As RegistryKey
        Dim tmp As String
        regkey = Registry.LocalMachine.OpenSubKey(RegPath, False)
        Try

            MailStuff._mMailServer = regkey.GetValue("mMailServer")
            MailStuff._mDomain = regkey.GetValue("mDomain")
            MailStuff._mEmailAccount = regkey.GetValue("mEmailAccount")
            MailStuff._mEmailDisplayName = regkey.GetValue("mEmailDisplayName")
            tmp = regkey.GetValue("mRequiredAuth")
            If Val(tmp) = 1 Then
                MailStuff._mReqAuth = True
            Else
                MailStuff._mReqAuth = False
            End If

            MailStuff._mUserName = regkey.GetValue("mUserName")
            MailStuff._mPassword = unscramblepw(regkey.GetValue("mPassword", ""))
            regkey.Close()

        Catch ex As Exception

        End Try

    End Function

    Public Sub SaveMailRegSettings()
        Dim regkey As RegistryKey
        Try
            regkey = Registry.LocalMachine.OpenSubKey(RegPath, True)

            regkey.SetValue("mMailServer", MailStuff._mMailServer)
            regkey.SetValue("mDomain", MailStuff._mDomain)
            regkey.SetValue("mEmailAccount", MailStuff._mEmailAccount)
            regkey.SetValue("mEmailDisplayName", MailStuff._mEmailDisplayName)
            If MailStuff._mReqAuth Then
                regkey.SetValue("mRequiredAuth", "1")
            Else
                regkey.SetValue("mRequiredAuth", "0")
            End If

            regkey.SetValue("mUserName", MailStuff._mUserName)
            regkey.SetValue("mPassword", scramblepw(MailStuff._mPassword))
            regkey.Close()
        Catch ex As Exception
            Zaddtolog("Error saving mail settings: " & ex.Message)
            MsgBox("Error: " & ex.Message & ".  The mail settings could not be saved.")
        End Try

    End Sub
    Public Sub SaveRegSettings()
        Dim regkey As RegistryKey

        Try
            regkey = Registry.LocalMachine.OpenSubKey(RegPath, True)

            regkey.SetValue("DefaultLoadFile", CurrentDefault)
            regkey.SetValue("DefaultTTL", Default_ttl)
            regkey.SetValue("DefaultTout", Default_tout)
            regkey.SetValue("DefSendFrm", DefSendFrom)
            regkey.SetValue("ServiceOption", ServiceOption)
            If NotifyEnable Then
                regkey.SetValue("NotifyEnable", "1")
            Else
                regkey.SetValue("NotifyEnable", "0")
            End If
            regkey.SetValue("DWServiceName", ServiceName)

            If UseImpersonation Then
                Dim securitypwd As String
                Dim found As Integer
                found = regkey.GetValue("DWSecurity")
                securitypwd = scramblepw(SecurityContextPassword)
                regkey.SetValue("DWSecurity", 1)
                regkey.SetValue("SecurityContext", SecurityContext)
                regkey.SetValue("SecurityContextDomain", SecurityContextDomain)
                regkey.SetValue("SecurityContextPassword", securitypwd)
            Else
                regkey.SetValue("DWSecurity", 0)
                regkey.SetValue("SecurityContext", "")
                regkey.SetValue("SecurityContextDomain", "")
                regkey.SetValue("SecurityContextPassword", "")

            End If

            regkey.Close()
        Catch ex As Exception
            Zaddtolog("Error saving settings: " & ex.Message)
            MsgBox("Error: " & ex.Message & ".  The settings could not be saved.")
        End Try

    End Sub

    Public Function GetSeedNumber() As Integer
        Dim regkey As RegistryKey

        regkey = Registry.LocalMachine.OpenSubKey(RegPath, True)
        Try
            Dim x As Integer
            x = regkey.GetValue("DEVWseed")
            x = x + 1
            regkey.SetValue("DEVWSeed", x)
            regkey.Close()
            Return x
        Catch ex As Exception
            Return 1
        End Try
    End Function
    Public Function setservicestartup(ByVal startuptype As String) As Boolean
        Try
            Dim service As Object
            Dim secondservice As ActiveDs.IADs
            Dim setstartuptoAuto As ActiveDs.IADsService
            service = GetObject("WinNT://" & ThisMachine & ",computer")
            For Each secondservice In service
                If secondservice.Class.ToUpper = "SERVICE" Then
                    If secondservice.Name.ToUpper() = ServiceName.ToUpper() Then
                        'at this point we have the service
                        setstartuptoAuto = secondservice
                        Dim startuptypenum As Integer
                        Select Case startuptype.ToUpper
                            Case "AUTOMATIC"
                                startuptypenum = 2
                            Case "MANUAL"
                                startuptypenum = 3
                            Case "DISABLED"
                                startuptypenum = 4
                        End Select
                        setstartuptoAuto.StartType = startuptypenum
                        setstartuptoAuto.SetInfo()
                        Return True
                    End If
                End If
            Next

            Return False

        Catch ex As Exception
            Return False

        End Try
    End Function


    Public Function getserviceStartupStatus() As String
        Dim siteService As Object
        Dim secondary As ActiveDs.IADs

        Dim sitename As String

        Dim result As String
        Dim readstartuptype As ActiveDs.IADsService
        Try

            siteService = GetObject("WinNT://" + ThisMachine + ",computer")

            For Each secondary In siteService

                If secondary.Class.ToUpper = "SERVICE" Then

                    sitename = secondary.Name.ToUpper()


                    If sitename = ServiceName.ToUpper() Then

                        readstartuptype = secondary
                        Select Case readstartuptype.StartType
                            Case 2
                                result = "Automatic"
                                Exit Try
                            Case 3
                                result = "Manual"
                                Exit Try
                            Case 4
                                result = "Disabled"
                                Exit Try
                        End Select
                        MsgBox("Error getting service information")
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        Return result
    End Function

    Public Sub ResetService()
        If ServiceStatus = 1 Then Exit Sub
        If ServiceOption = 2 Then Exit Sub
        Select Case ServiceStatus
            Case 0
                Exit Sub
            Case 1
            Case 2
                Dim services() As ServiceProcess.ServiceController
                services = ServiceProcess.ServiceController.GetServices()
                Dim serv As ServiceProcess.ServiceController
                For Each serv In services

                    Dim s As String
                    s = serv.ServiceName.ToUpper()
                    If s = ServiceName.ToUpper() Then
                        serv.Start()
                        Try
                            serv.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, TimeSpan.FromSeconds(20))
                        Catch ex As System.ServiceProcess.TimeoutException
                            Zaddtolog("Unable to start the DEVWatch Service")
                        End Try
                        Exit Sub
                    End If
                Next
        End Select

    End Sub

    Private Function GetServiceStatus() As Integer
        Dim services() As ServiceProcess.ServiceController = ServiceProcess.ServiceController.GetServices()
        Dim serv As ServiceProcess.ServiceController
        For Each serv In services

            Dim s As String
            s = serv.ServiceName.ToUpper()
            If s = ServiceName.ToUpper() Then
                Select Case serv.Status
                    Case ServiceProcess.ServiceControllerStatus.Stopped
                        Return 1

                    Case ServiceProcess.ServiceControllerStatus.Running
                        serv.Stop()
                        serv.Refresh()
                        serv.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(20))
                        If serv.Status <> ServiceProcess.ServiceControllerStatus.Stopped Then
                            Zaddtolog("Unable to stop the DEVWatch Service")
                        End If
                        Return 2
                    Case Else
                        Return 0
                End Select
            End If
        Next

    End Function
    Private Sub PreloadICMP()
        Dim sock As DBIcmpS

        Dim ICMPresults As String
        sock = New DBIcmpS

        ICMPresults = String.Empty
        Dim loopcount As Integer
        loopcount = 0

        Do
            ICMPresults = sock.Ping("127.0.0.1", 5, 5)
            loopcount += 1
            Application.DoEvents()
        Loop Until InStr(ICMPresults.ToUpper, "REPLY")

        If loopcount > 1 Then
        End If
        sock = Nothing
    End Sub
    <STAThread()>
    Public Sub main(ByVal szCmdLine() As String)
        Dim tmp As Form1
        Dim loopctr As Integer = 0
        For Each it As String In szCmdLine
            ReDim Preserve CommandLineString(loopctr)
            CommandLineString(loopctr) = it
            loopctr += 1
            UsingCommandLIne = True
        Next
        If Not GetRegistrySettings() Then
            End
        End If

        Helpfile = DEFDir & "LANBrows20.chm"

        Call GetMailRegSettings()
        ThisMachine = System.Environment.MachineName()
        Try
            ServiceStatus = GetServiceStatus()
        Catch ex As Exception
            ' No service manager to ask (Mono has none): the service counts as not found.
        End Try


        tmp = New Form1
        tmp.Show()
        System.Windows.Forms.Application.Run(tmp)

    End Sub

End Module
