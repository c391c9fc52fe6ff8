Imports System.DirectoryServices
Imports System.ServiceProcess
Imports System.Math
Imports LANBROWSER.GLobals

Module DWMod

    Structure DWDEFPARMS
        Dim service As String
        Dim parm1 As String
        Dim parm2 As String
        Dim parm3 As String
        Dim UseDefault As Boolean

    End Structure

    Structure DWEntries
        Dim node As String
        Dim service As String
        Dim status As String
        Dim param1 As String
        Dim param2 As String
        Dim param3 As String
        Dim param4 As String
        Dim starttime As String
        Dim endtime As String
        Dim interval As String
        Dim intervalCtr As Integer
        Dim timeleft As Integer
        Dim DaysOfWeek As String
        Dim mailuser As String
        Dim popup As Boolean
        Dim SendMsgTo As String
        Dim action As String
        Dim Isactive As Boolean
        Dim Description As String
        Dim TimesFailed As Integer
        Dim OutageTotal As Integer
        Dim UptimeTotal As Integer
        Dim CurrentlyAlerted As Boolean
        Dim TagID As String
    End Structure


    Public DEVWatch_Default_Parms As DWDEFPARMS
    Public DWDevices() As String
    Public EditEntry As DWEntries
    Public NewEntry As DWEntries
    Public editing As Boolean = False
    Public Default_ttl As Integer = 30
    Public Default_tout As Integer = 30

    ''' <summary>
    ''' Returns True only when the service stops within 20 seconds. It returns False when no service
    ''' matches ServiceName or the service is not Running. If Stopped is not reached in time,
    ''' WaitForStatus throws and the exception goes to the caller.
    ''' </summary>
    Public Function StopDWService() As Boolean
        Dim myservices() As System.ServiceProcess.ServiceController
        myservices = ServiceController.GetServices
        For Each sc As ServiceController In myservices

            ' Service names are compared case-insensitively, so "devwatch" and "DEVWATCH" match
            ' the same service.
            If sc.ServiceName.ToUpper = ServiceName.ToUpper Then
                If sc.Status = ServiceControllerStatus.Running Then
                    sc.Stop()
                    sc.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(20))
                    If sc.Status = ServiceControllerStatus.Stopped Then

                        Return True
                    Else
                        Return False
                    End If
                End If

            End If
        Next


    End Function

    ''' <summary>
    ''' Mirror of StopDWService. It only acts on a Stopped service and returns False when none
    ''' matches or the service is in any other state.
    ''' </summary>
    Public Function StartDWService() As Boolean
        Dim myservices() As System.ServiceProcess.ServiceController
        myservices = ServiceController.GetServices
        For Each sc As ServiceController In myservices

            If sc.ServiceName.ToUpper = ServiceName.ToUpper Then
                If sc.Status = ServiceControllerStatus.Stopped Then
                    sc.Start()
                    sc.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(20))
                    If sc.Status = ServiceControllerStatus.Running Then
                        Return True
                    Else
                        Return False
                    End If
                End If

            End If


        Next

    End Function

    ''' <summary>
    ''' Enabled means the start type is 2 (automatic) or 3 (manual), the Win32 start-type codes. 4
    ''' (disabled) and any other value give False. A missing service or an ADSI error also gives
    ''' False, and the error is logged.
    ''' </summary>
    Public Function IsDWServiceEnabled() As Boolean
        Dim objComputer As Object
        Dim objService As Object
        Dim sn As String
        Dim st As String
        Try
            objComputer = GetObject("WinNT://" & MyMachineName & ",computer")
            ' The WinNT provider lists every child of the computer. The filter limits it to
            ' Service objects; the Class test below repeats that check.
            objComputer.Filter = New Object() {"Service"}
            For Each objService In objComputer
                If objService.Class = "Service" Then
                    sn = objService.displayname
                    ' Matches on display name, not service name, unlike the ServiceController
                    ' functions in this module.
                    If sn.ToUpper = "DEVWATCHR1" Then
                        st = objService.starttype
                        Select Case objService.starttype
                            Case 2
                                IsDWServiceEnabled = True

                            Case 4
                                IsDWServiceEnabled = False
                            Case 3
                                IsDWServiceEnabled = True

                            Case Else
                                IsDWServiceEnabled = False
                        End Select
                        Exit Function
                    End If

                End If
            Next

            IsDWServiceEnabled = False
            Exit Function

        Catch ex As Exception
            ZAddtolog("IsDWServiceEnabled: error " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Result codes: 1 Stopped, 2 Running, 0 any other state or no matching service. CheckIfRunning
    ''' treats only 2 as running.
    ''' </summary>
    Public Function GetServiceStatus() As Integer
        Dim myservices() As System.ServiceProcess.ServiceController
        myservices = ServiceController.GetServices

        For Each sc As ServiceController In myservices

            If sc.ServiceName.ToUpper = ServiceName.ToUpper Then
                Select Case sc.Status

                    Case ServiceControllerStatus.Stopped
                        Return 1
                    Case ServiceControllerStatus.Running
                        Return 2

                    Case Else
                        Return 0

                End Select
            End If

        Next
        Return 0

    End Function

    ''' <summary>
    ''' Checks for a DEVWATCHAPP process first, then the service. If the user agrees to start the
    ''' app, it returns True as soon as the process is launched, without waiting for it to be ready.
    ''' </summary>
    Public Function CheckIfRunning() As Boolean
        Dim myprocs() As Process = Process.GetProcesses
        Dim fFound As Boolean = False
        Dim pctr As Integer
        For Each p As Process In myprocs
            If IsDWProcess(p, "DEVWATCHAPP") Or IsDWProcess(p, "DEVWATCHSVC") Then
                fFound = True
                Return True
            End If
        Next
        If fFound = False Then
            pctr = GetServiceStatus()
            If pctr = 2 Then

                Return True

            Else
                If MsgBox("Devwatch isn't running.  Do you want to start it?", vbYesNo) = vbYes Then
                    ' DefDir is joined with no separator, so it must end with a path separator.
                    ' Process.Start throws if the file is missing.
                    Process.Start((DefDir & "DevWatchApp.exe").Replace("\"c, IO.Path.DirectorySeparatorChar))

                Else
                    Return False
                End If
                Return True
            End If
        Else
        End If

    End Function

    ''' <summary>
    ''' True when p runs the program ProgName (no ".exe", any case): on Windows by its process
    ''' name; under Mono, whose processes are all "mono" (mono-service runs the service so too), by
    ''' the program on its command line in /proc.
    ''' </summary>
    Public Function IsDWProcess(ByVal p As Process, ByVal ProgName As String) As Boolean
        Try
            If p.ProcessName.ToUpper = ProgName.ToUpper Then Return True
            Dim cmdline As String = "/proc/" & p.Id.ToString & "/cmdline"
            Return p.ProcessName.ToUpper.StartsWith("MONO") AndAlso IO.File.Exists(cmdline) _
                AndAlso IO.File.ReadAllText(cmdline).ToUpper.Contains(ProgName.ToUpper & ".EXE")
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Declare Function LockWindowUpdate32 Lib "user32" Alias "LockWindowUpdate" (ByVal Handle As Int32) As Int32
    ''' <summary>
    ''' user32's repaint lock for the DevWatch lists. Where user32 has no such entry (Mono off Windows)
    ''' the lists are filled without it; their BeginUpdate/EndUpdate still hold the repaint.
    ''' </summary>
    Public Function LockWindowUpdate(ByVal Handle As Int32) As Int32
        Try
            Return LockWindowUpdate32(Handle)
        Catch ex As TypeLoadException
            Return 0
        End Try
    End Function
End Module

Class dWProcess
    Private Structure ProccessInfo
        Dim ProcessName As String
        Dim processID As Integer
        Dim ProcessUtil As Integer
    End Structure
    ''' <summary>
    ''' CheckProc2 takes no arguments and reads these four shared fields. Set all of them before
    ''' each call; every caller shares them.
    ''' </summary>
    Public Shared dev As String
    Public Shared ProcessName As String
    Public Shared Index As Integer
    Public Shared dw As DWMod.DWEntries

    Public Event ProcessString(ByVal Devn As String, ByVal procname As String, ByVal pid As String, _
           ByVal Cpupcnt As String, ByVal CpuTime As String, ByVal MemUsg As String, ByVal Mods As String, ByVal mytask As Integer)

    Public Event ProcessString2(ByVal Devn As String, ByVal procname As String, ByVal pid As String, _
           ByVal Cpupcnt As String, ByVal CpuTime As String, ByVal MemUsg As String, ByVal Mods As String, ByVal mytask As Integer)
    ''' <summary>
    ''' Shared events are raised for all handlers, whichever instance made the call.
    ''' </summary>
    Public Shared Event ProcessShort(ByVal Devn As String, ByVal Procname As String, ByVal dw As DWMod.DWEntries)
    Public Shared Event ProcessShort2(ByVal Devn As String, ByVal Procname As String, ByVal Index As Integer, ByVal dw As DWMod.DWEntries)
    Public Shared Event ProcessStatus(ByVal Devn As String, ByVal Procname As String, ByVal IsRunning As Boolean, ByVal Index As Integer, ByVal dw As DWMod.DWEntries)

    Public Shared Sub CheckProc2()
        Dim m_procs() As System.Diagnostics.Process
        Dim m_proc As System.Diagnostics.Process
        Dim myerror As String

        Try
            m_procs = Process.GetProcesses(dev)
            Dim isRunning As Boolean = False
            For Each m_proc In m_procs

                ' ProcessName has no ".exe" extension, so Procname must be given without it. The
                ' comparison ignores case.
                If m_proc.ProcessName.ToUpper = ProcessName.ToUpper Then
                    isRunning = True
                    Exit For

                End If
            Next
            RaiseEvent ProcessStatus(dev, ProcessName, isRunning, Index, dw)
        Catch ex As Exception
            ' Failures arrive on ProcessShort2 with "ERROR " and the message in the process-name
            ' argument, not on ProcessStatus.
            RaiseEvent ProcessShort2(dev, "ERROR " & ex.Message, Index, dw)
        End Try

    End Sub

    ''' <summary>
    ''' Same check as CheckProc2 but with explicit arguments, so concurrent calls do not share
    ''' state.
    ''' </summary>
    Public Sub CHeckProc(ByVal Devname As String, ByVal Procname As String, ByVal Index As Integer, ByVal dw As DWMod.DWEntries)
        Dim m_procs() As System.Diagnostics.Process
        Dim m_proc As System.Diagnostics.Process
        Dim myerror As String

        Try
            m_procs = Process.GetProcesses(Devname)
            Dim isRunning As Boolean = False
            For Each m_proc In m_procs

                If m_proc.ProcessName.ToUpper = Procname.ToUpper Then
                    isRunning = True
                    Exit For

                End If
            Next

            RaiseEvent ProcessStatus(Devname, Procname, isRunning, Index, dw)
        Catch ex As Exception
            RaiseEvent ProcessShort2(Devname, "ERROR " & ex.Message, Index, dw)

        End Try


    End Sub


    Public Sub ShowProcs(ByVal Devname As String)
        Dim m_procs() As System.Diagnostics.Process
        Dim m_proc As System.Diagnostics.Process
        Dim myerror As String

        Try
            m_procs = Process.GetProcesses(Devname)
            For Each m_proc In m_procs

                RaiseEvent ProcessShort(Devname, m_proc.ProcessName, dw)

            Next

        Catch ex As Exception
            RaiseEvent ProcessShort(Devname, "ERROR " & ex.Message, dw)

        End Try


    End Sub
    ''' <summary>
    ''' The return value is always False. Results arrive only as one ProcessString event per
    ''' process, tagged with mytask.
    ''' </summary>
    Public Function GetProcesses(ByVal DevName As String, ByVal mytask As Integer) As Boolean
        Dim procs() As System.Diagnostics.Process
        Dim proc As System.Diagnostics.Process
        Dim myerror As String

        Try
            procs = Process.GetProcesses(DevName)
            For Each proc In procs
                ' The Cpupcnt argument carries privileged processor time, and MemUsg carries
                ' private memory size in bytes.
                RaiseEvent ProcessString(DevName, proc.ProcessName, proc.Id.ToString, ProcTime(proc, False), ProcTime(proc, True), proc.PrivateMemorySize.ToString, "N/A", mytask)
            Next
        Catch ex As Exception

            ' On failure, "ERROR" goes in procname and the exception message in the pid argument.
            RaiseEvent ProcessString(DevName, "ERROR", ex.Message, "", "", "", "", mytask)
        End Try
    End Function

    Public Function GetProcessesf(ByVal DevName As String) As Boolean
        Dim procs() As System.Diagnostics.Process
        Dim proc As System.Diagnostics.Process
        Dim myerror As String

        Try
            procs = Process.GetProcesses(DevName)
            For Each proc In procs
                RaiseEvent ProcessString2(DevName, proc.ProcessName, proc.Id.ToString, ProcTime(proc, False), ProcTime(proc, True), proc.PrivateMemorySize.ToString, "N/A", 0)
            Next
        Catch ex As Exception

            ' Failures are raised on ProcessString with task 0, not on ProcessString2.
            RaiseEvent ProcessString(DevName, "ERROR", ex.Message, "", "", "", "", 0)
        End Try
    End Function

    Private Shared Function ProcTime(ByVal p As System.Diagnostics.Process, ByVal total As Boolean) As String
        Try
            If total Then Return p.TotalProcessorTime.ToString
            Return p.PrivilegedProcessorTime.ToString
        Catch ex As Exception
            Return "N/A"
        End Try
    End Function

End Class

Class DWServices
    Public Event ShowData(ByVal Devname As String, ByVal Servname As String, ByVal Status As String, ByVal Startup As String, ByVal Account As String, ByVal Tasknum As Integer, ByVal dw As DWMod.DWEntries)

    ''' <summary>
    ''' Maps the ADSI service status code to text. Returns Nothing when no service name matches or
    ''' the code is outside 0-7. Errors come back as "Error:" plus the message instead of being
    ''' thrown.
    ''' </summary>
    Public Function GetServiceStatus(ByVal Device As String, ByVal Servicename As String, ByVal dw As DWMod.DWEntries) As String
        Dim objComp As Object
        Dim objserv As Object

        Try
            objComp = GetObject("WinNT://" & Device & ",computer")
            ' No Filter is set here, so every child object is visited and the Class test skips
            ' non-services.
            For Each objserv In objComp
                If objserv.Class = "Service" Then
                    If CStr(objserv.Name).ToUpper = Servicename.ToUpper Then
                        Select Case objserv.status
                            Case 0

                                Return "Unknown"
                            Case 1

                                Return "Stopped"
                            Case 2

                                Return "Start Pending"
                            Case 3

                                Return "Stop Pending"
                            Case 4

                                Return "Started"
                            Case 5

                                Return "Continue Pending"
                            Case 6

                                Return "Pause Pending"
                            Case 7

                                Return "Paused Pending"
                        End Select

                    End If


                End If

            Next

        Catch ex As Exception
            Return "Error:" & ex.Message

        End Try
    End Function
    Public Sub GetServices(ByVal serviceDevname As String, ByVal ServType As String, ByVal mytasknumber As Integer, ByVal dw As DWMod.DWEntries)
        Dim objComp As Object
        Dim objserv As Object
        Dim mysservname As String
        Dim mysstat As String
        Dim myact As String
        Dim mypath As String


        Dim a() As String

        Dim ss As Double
        Dim st As String
        Try
            objComp = GetObject("WinNT://" & serviceDevname & ",computer")
            objComp.Filter = New Object() {"Service"}
            For Each objserv In objComp
                If objserv.Class = "Service" Then
                    mysservname = objserv.DisplayName
                    mypath = objserv.path
                    myact = objserv.serviceaccountname
                    ' Codes listed below become text. Any other code stays as its numeric text.
                    mysstat = objserv.status
                    ss = Val(mysstat)
                    If ss = 0 Then
                        mysstat = "Unknown"
                    Else
                        If ss = 5 Then
                            mysstat = "Continue Pending"
                        Else
                            If ss = 2 Then
                                mysstat = "Start Pending"
                            Else
                                If ss = 3 Then
                                    mysstat = "Stop Pending"
                                Else
                                    If ss = 4 Then
                                        mysstat = "Started"
                                    Else
                                        If ss = 1 Then
                                            mysstat = "Stopped"

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Start type 2, 3 and 4 become Automatic, Manual and Disabled. Other values
                    ' keep their numeric text.
                    st = (objserv.starttype)
                    ss = Val(st)
                    If ss = 2 Then
                        st = "Automatic"
                    Else
                        If ss = 4 Then
                            st = "Disabled"
                        Else
                            If ss = 3 Then
                                st = "Manual"
                            End If

                        End If

                    End If
                    a = {mysservname, mysstat, st, myact, mypath}

                    RaiseEvent ShowData(serviceDevname, mysservname, mysstat, st, myact, mytasknumber, dw)

                End If

            Next

        Catch ex As Exception

            ' Errors are reported with "ERROR" in the device argument, the device name in the
            ' service argument, and the message in the status argument.
            RaiseEvent ShowData("ERROR", serviceDevname, ex.Message, "", "", mytasknumber, dw)

        End Try
        If Err().Number Then
            RaiseEvent ShowData("ERROR", serviceDevname, Err().Number.ToString, "", "", mytasknumber, dw)

        End If
        objComp = Nothing

    End Sub
End Class
