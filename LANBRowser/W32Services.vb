''' <summary>
''' Lists the services on a named machine by joining two sources on display name. The ADSI WinNT
''' provider supplies each service's display name, executable path, logon account and start type.
''' ServiceController.GetServices supplies the live status. Both lookups are made once up front;
''' GetServices then raises ShowData once per ADSI service, or a single error row if anything
''' throws.
''' </summary>
Public Class W32Services
    Public Event ShowData(ByVal Devname As String, ByVal Servname As String, ByVal Status As String, _
                          ByVal Startup As String, ByVal Account As String, ByVal Tasknum As Integer)

    ''' <summary>
    ''' mytasknumber is echoed in every ShowData event. On failure the error row shifts its fields:
    ''' Devname holds "ERROR", Servname holds the machine name and Status holds the exception
    ''' message.
    ''' </summary>
    Public Sub GetServices(ByVal serviceDevname As String, ByVal ServType As String, ByVal mytasknumber As Integer)
        'Returns services on devname
        'Mytasknumber = a randomly generated number to show that notifications for a 
        'specific event were directed to you and not someone else
        'Element 0 = Display Name
        'Element 1 = Status
        'Element 2 = Startup Type
        'Element 3 = Log on as
        'Element 4 = Path to service executable in form "C:\service.exe"
        Try
            Dim WSH As Object
            Dim WshService As Object
            ' Late-bound binding to the machine's computer object, with Filter limiting
            ' enumeration to Service children. Properties are resolved at runtime, so one that is
            ' missing throws into the Catch and ends the whole listing.
            WSH = GetObject("WinNT://" & serviceDevname & ",computer")
            WSH.Filter = New Object() {"Service"}

            Dim controller As System.ServiceProcess.ServiceController()
            ' The status snapshot for all services is fetched once and then scanned linearly for
            ' each ADSI service.
            controller = System.ServiceProcess.ServiceController.GetServices(serviceDevname)




            For Each WshService In WSH
                If WshService.Class = "Service" Then
                    Dim WSHSERVICEdisplayname As String
                    ' Nothing makes status 0, which no ServiceControllerStatus member uses
                    ' (Stopped is 1). A service with no matching display name therefore falls
                    ' through the Select below and shows an empty status, the same as Stopped.
                    Dim status As System.ServiceProcess.ServiceControllerStatus = Nothing
                    Dim starttype As String
                    Dim servicepath As String
                    Dim serviceaccount As String

                    WSHSERVICEdisplayname = WshService.DisplayName
                    servicepath = WshService.path
                    serviceaccount = WshService.serviceaccountname

                    Dim cserv As System.ServiceProcess.ServiceController
                    For Each cserv In controller
                        ' The first controller with an equal display name supplies the status.
                        If cserv.DisplayName = WSHSERVICEdisplayname Then
                            status = cserv.Status()
                            Exit For
                        End If
                    Next
                    Dim WSHstatus As String = String.Empty
                    Select Case status
                        Case ServiceProcess.ServiceControllerStatus.ContinuePending
                            WSHstatus = "Continue Pending"
                        Case ServiceProcess.ServiceControllerStatus.Paused
                            WSHstatus = "Paused"
                        Case ServiceProcess.ServiceControllerStatus.PausePending
                            WSHstatus = "Pause Pending"
                        Case ServiceProcess.ServiceControllerStatus.Running
                            WSHstatus = "Started"
                        Case ServiceProcess.ServiceControllerStatus.StartPending
                            WSHstatus = "Start Pending"
                        Case ServiceProcess.ServiceControllerStatus.Stopped
                            WSHstatus = ""
                        Case ServiceProcess.ServiceControllerStatus.StopPending
                            WSHstatus = "Stop Pending"
                    End Select


                    starttype = WshService.starttype

                    ' Numeric start types 2, 3 and 4 map to Automatic, Manual and Disabled; any
                    ' other value, such as "1", is passed on as its raw number text.
                    Select Case Val(starttype)
                        Case 2
                            starttype = "Automatic"
                        Case 4
                            starttype = "Disabled"
                        Case 3
                            starttype = "Manual"
                    End Select

                    Dim ServiceData(4) As String
                    ServiceData(0) = WSHSERVICEdisplayname
                    ServiceData(1) = WSHstatus
                    ServiceData(2) = starttype
                    ServiceData(3) = serviceaccount
                    ServiceData(4) = servicepath

                    'SEND THE DATA TO CLIENT, FIRING THE DATA EVENT
                    RaiseEvent ShowData(serviceDevname, WSHSERVICEdisplayname, WSHstatus, starttype, serviceaccount, mytasknumber)
                End If
            Next
        Catch ex As Exception

            'SEND ERROR TO CLIENT
            RaiseEvent ShowData("ERROR", serviceDevname, ex.Message, "", "", mytasknumber)
        End Try

    End Sub
End Class
