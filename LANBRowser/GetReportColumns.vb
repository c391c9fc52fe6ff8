''' <summary>
''' Maps a report name to its ordered list of column headings and delivers each heading to listeners
''' through the ShowData event. A caller attaches a handler to ShowData and then calls GetColumnsFor
''' with the report name. The handler runs once per heading, in the order listed under the matching
''' case, before GetColumnsFor returns. The Boolean result tells the caller whether the name was
''' recognised. The class keeps no state between calls, so one instance can be asked for several
''' reports in turn.
''' </summary>
Public Class GetReportColumns

    ''' <summary>
    ''' Raised once per column heading and synchronously, so a handler receives every heading of one
    ''' report before GetColumnsFor returns. Every value passed here is a String, even though the
    ''' parameter is typed Object. If no handler is attached, RaiseEvent does nothing and only the
    ''' return value reports the outcome.
    ''' </summary>
    Event ShowData(ByVal valdata As Object)

    ''' <summary>
    ''' Returns True for any name matched by a Case, whether or not that case raises headings. For
    ''' an unknown name it returns False after showing a message box. A Nothing FieldName throws at
    ''' the ToUpper call before any event is raised.
    ''' </summary>
    Function GetColumnsFor(ByVal FieldName As String) As Boolean

        ' Default result. Only the Case Else path leaves it unchanged, so False means the name
        ' matched no case.
        GetColumnsFor = False
        ' Upper-casing makes the match case-insensitive, so "Disk Information" and "disk
        ' information" both reach the "DISK INFORMATION" case. Select Case runs only the first
        ' Case whose list contains the value, which decides the outcome where a name appears in
        ' more than one Case.
        Select Case FieldName.ToUpper

            ' This case has no Exit Function of its own. Control drops past End Select to the Exit
            ' Function at the end, which has the same effect.
            Case "SYSTEM UPTIME"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("System Uptime")
                GetColumnsFor = True

            ' This case comes before the combined "DOMAIN USERS", "LOCAL USERS" case. "LOCAL
            ' USERS" therefore always gets these 13 headings, from "UserName" through "Groups".
            Case "LOCAL USERS"

                RaiseEvent ShowData("UserName")
                RaiseEvent ShowData("DeviceName")
                RaiseEvent ShowData("Description")
                RaiseEvent ShowData("FullName")
                RaiseEvent ShowData("Disabled")
                RaiseEvent ShowData("IsAcctLocked")
                RaiseEvent ShowData("LastLogin")
                RaiseEvent ShowData("HomeDir")
                RaiseEvent ShowData("loginScript")
                RaiseEvent ShowData("Profile")
                RaiseEvent ShowData("MaxStorage")
                RaiseEvent ShowData("ADSPath")
                RaiseEvent ShowData("Groups")
                GetColumnsFor = True
                Exit Function

            ' "LOCAL USERS" is already matched by the case above, so only "DOMAIN USERS" reaches
            ' this list of 37 headings.
            Case "DOMAIN USERS", "LOCAL USERS"

                RaiseEvent ShowData("UserName")
                RaiseEvent ShowData("DeviceName")
                RaiseEvent ShowData("Description")
                RaiseEvent ShowData("Dept")
                RaiseEvent ShowData("Firstname")
                RaiseEvent ShowData("FullName")
                RaiseEvent ShowData("Lastname")
                RaiseEvent ShowData("middleName")
                RaiseEvent ShowData("Disabled")
                RaiseEvent ShowData("IsAcctLocked")
                RaiseEvent ShowData("LastLogin")
                RaiseEvent ShowData("BadPasswordTime")
                RaiseEvent ShowData("BadLoginCount")
                RaiseEvent ShowData("Exp. Date")
                RaiseEvent ShowData("PassaExpDate")
                RaiseEvent ShowData("PassLastChanged")
                RaiseEvent ShowData("PassRequired")
                RaiseEvent ShowData("HomeDir")
                RaiseEvent ShowData("loginScript")
                RaiseEvent ShowData("Wrkstations")
                RaiseEvent ShowData("Profile")
                RaiseEvent ShowData("MaxStorage")
                RaiseEvent ShowData("ADSPath")
                RaiseEvent ShowData("Manager")
                RaiseEvent ShowData("personalTitle")
                RaiseEvent ShowData("generationQualifier")
                RaiseEvent ShowData("OfficeLocations")
                RaiseEvent ShowData("thumbNailPhoto")
                RaiseEvent ShowData("PostalAddr")
                RaiseEvent ShowData("PostalCodes")
                RaiseEvent ShowData("Tel-Mobile")
                RaiseEvent ShowData("Tel #")
                RaiseEvent ShowData("Tel-Home")
                RaiseEvent ShowData("Tel Pager")
                RaiseEvent ShowData("Title")
                RaiseEvent ShowData("HomePage")


                ' "Groups" comes last here as it does in the local list, so both user reports end
                ' on the same heading.
                RaiseEvent ShowData("Groups")
                GetColumnsFor = True
                Exit Function

            ' Like the uptime case, this one reaches the final Exit Function through End Select
            ' rather than its own exit.
            Case "IIS"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Name")
                RaiseEvent ShowData("Type")
                RaiseEvent ShowData("Path")
                RaiseEvent ShowData("Status")
                RaiseEvent ShowData("Bindings")
                GetColumnsFor = True


            ' Example: "Disk Information" raises nine events, starting with "Device" and ending
            ' with "% Used", then returns True.
            Case "DISK INFORMATION"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Drive")
                RaiseEvent ShowData("Label")
                RaiseEvent ShowData("Volume Type")
                RaiseEvent ShowData("File System")
                RaiseEvent ShowData("Total Space")
                RaiseEvent ShowData("Used Space")
                RaiseEvent ShowData("% Free")
                RaiseEvent ShowData("% Used")
                GetColumnsFor = True
                Exit Function
            Case "SHARES"
                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Share")
                RaiseEvent ShowData("Path")
                RaiseEvent ShowData("Share Type")
                RaiseEvent ShowData("Comment")
                RaiseEvent ShowData("Share Permissions")
                RaiseEvent ShowData("NTFS Permissions")
                GetColumnsFor = True
                Exit Function

            Case "CPU UTILIZATION"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("CPU Utilization")
                GetColumnsFor = True
                Exit Function

            Case "SEARCH REGISTRY"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Registry Path")
                RaiseEvent ShowData("Value")
                GetColumnsFor = True
                Exit Function

            ' Returns True without raising any heading, so a handler receives nothing for this
            ' report. For this name, a True result does not mean columns were supplied.
            Case "DOMAIN USER PROPERTIES"
                GetColumnsFor = True
                Exit Function

            Case "CONNECTIONS"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Remote Machine")
                RaiseEvent ShowData("Remote User")
                RaiseEvent ShowData("Opens")
                RaiseEvent ShowData("Time")
                RaiseEvent ShowData("Idle Time")
                RaiseEvent ShowData("Guest")
                GetColumnsFor = True
                Exit Function

            ' The plural and singular names both produce the same eleven headings, from "Device"
            ' through "Text".
            Case "EVENTLOGS", "EVENTLOG"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Eventlog")
                RaiseEvent ShowData("Status")
                RaiseEvent ShowData("Date")
                RaiseEvent ShowData("Time")
                RaiseEvent ShowData("Source")
                RaiseEvent ShowData("Category")
                RaiseEvent ShowData("Event")
                RaiseEvent ShowData("Computer")
                RaiseEvent ShowData("User")
                RaiseEvent ShowData("Text")
                GetColumnsFor = True
                Exit Function

            ' Twelve headings that describe one network card, each preceded by the device it
            ' belongs to.
            Case "NETINFO"
                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Network Card")
                RaiseEvent ShowData("IP Address")
                RaiseEvent ShowData("SubnetMask")
                RaiseEvent ShowData("DefaultGateway")
                RaiseEvent ShowData("DomainName")
                RaiseEvent ShowData("DHCP")
                RaiseEvent ShowData("DHCP Server")
                RaiseEvent ShowData("HostName")
                RaiseEvent ShowData("Domain SearchList")
                RaiseEvent ShowData("DNS Servers")
                RaiseEvent ShowData("Wins Servers")
                GetColumnsFor = True
                Exit Function

            ' Ten headings, starting with "Device" and ending with "Serial Number". The domain
            ' variant below repeats them in the same order.
            Case "COMPUTERS"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Location")
                RaiseEvent ShowData("Memory")
                RaiseEvent ShowData("CPU")
                RaiseEvent ShowData("Cpu Count")
                RaiseEvent ShowData("OS Version")
                RaiseEvent ShowData("Service Pack")
                RaiseEvent ShowData("Drive Information")
                RaiseEvent ShowData("Volume Information")
                RaiseEvent ShowData("Serial Number")
                GetColumnsFor = True
                Exit Function

            ' The same ten headings as "COMPUTERS", in the same order, with "Password Last Set"
            ' appended as the eleventh.
            Case "DOMAINCOMPUTERS"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Location")
                RaiseEvent ShowData("Memory")
                RaiseEvent ShowData("CPU")
                RaiseEvent ShowData("Cpu Count")
                RaiseEvent ShowData("OS Version")
                RaiseEvent ShowData("Service Pack")
                RaiseEvent ShowData("Drive Information")
                RaiseEvent ShowData("Volume Information")
                RaiseEvent ShowData("Serial Number")
                RaiseEvent ShowData("Password Last Set")
                GetColumnsFor = True
                Exit Function

            ' The second heading is "Domain", where the local-groups case below uses "Device". The
            ' order also differs: the group name comes first, ahead of where it sits in the
            ' device-based reports.
            Case "DOMAINGROUPS"

                RaiseEvent ShowData("Groupname")
                RaiseEvent ShowData("Domain")
                RaiseEvent ShowData("Comment")
                RaiseEvent ShowData("Grouptype")
                RaiseEvent ShowData("Members")
                GetColumnsFor = True
                Exit Function

            Case "LOCALGROUPS"

                RaiseEvent ShowData("Groupname")
                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Comment")
                RaiseEvent ShowData("Members")
                GetColumnsFor = True
                Exit Function

            Case "OPEN FILES"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Fileid")
                RaiseEvent ShowData("File name")
                RaiseEvent ShowData("User")
                GetColumnsFor = True
                Exit Function

            ' This case wins for "PROGRAM SEARCH", so that name gets the "Application Name"
            ' heading. The later Case that lists "PROGRAM SEARCH" again is reached only by
            ' "INSTALLED PROGRAMS".
            Case "PROGRAM SEARCH"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Application Name")
                GetColumnsFor = True
                Exit Function

            ' Only "INSTALLED PROGRAMS" arrives here. It gets "Device" followed by "Application".
            Case "INSTALLED PROGRAMS", "PROGRAM SEARCH"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Application")
                GetColumnsFor = True
                Exit Function

            Case "SERVICES"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("ServiceName")
                RaiseEvent ShowData("Status")
                RaiseEvent ShowData("Startup")
                RaiseEvent ShowData("Account")
                GetColumnsFor = True
                Exit Function

            Case "SCHEDULED JOBS"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Command")
                RaiseEvent ShowData("DaysofMonth")
                RaiseEvent ShowData("DaysofWeek")
                RaiseEvent ShowData("Flags")
                RaiseEvent ShowData("Jobid")
                RaiseEvent ShowData("JobTime")
                GetColumnsFor = True
                Exit Function

            Case "REMOTETIME"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Local Time Zone")
                RaiseEvent ShowData("GMT Time Zone")
                GetColumnsFor = True
                Exit Function

            Case "DISPLAY HOTFIX"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Hotfix")
                RaiseEvent ShowData("Comment")
                GetColumnsFor = True
                Exit Function

            ' Unlike most reports here, this one raises no "Device" heading, only the hotfix and
            ' its status.
            Case "SEARCH FOR HOTFIX"

                RaiseEvent ShowData("Hotfix")
                RaiseEvent ShowData("Status")
                GetColumnsFor = True
                Exit Function

            ' Starts with "DeviceName" rather than "Device", and the user comes second.
            Case "LOGGEDONLOCALLY"

                RaiseEvent ShowData("DeviceName")
                RaiseEvent ShowData("UserName")
                GetColumnsFor = True
                Exit Function

            ' The three file reports share "Device", "Path" and "File" as their first three
            ' headings. Each then adds headings of its own.
            Case "FILE CONTENTS"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Path")
                RaiseEvent ShowData("File")
                RaiseEvent ShowData("Text")
                GetColumnsFor = True
                Exit Function

            Case "FILE PROPERTIES"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Path")
                RaiseEvent ShowData("File")
                RaiseEvent ShowData("Product Name")
                RaiseEvent ShowData("Product Version")
                RaiseEvent ShowData("Company Name")
                RaiseEvent ShowData("File Version")
                RaiseEvent ShowData("File Description")
                RaiseEvent ShowData("Original FileName")
                RaiseEvent ShowData("Legal CopyRight")
                RaiseEvent ShowData("Internal Name")
                RaiseEvent ShowData("Debug")
                RaiseEvent ShowData("Filesize")
                RaiseEvent ShowData("Created")
                RaiseEvent ShowData("Modified")
                GetColumnsFor = True
                Exit Function

            Case "FILE SECURITY"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Path")
                RaiseEvent ShowData("File")
                RaiseEvent ShowData("Permissions")
                RaiseEvent ShowData("Owner")
                GetColumnsFor = True
                Exit Function

            Case "SHUTDOWN/RESTART"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Status")
                GetColumnsFor = True
                Exit Function

            ' Both names share these seven headings, so either spelling gives the same columns.
            Case "TERMINALSERVICES", "TERMINALSERVICESD"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("Connected to")
                RaiseEvent ShowData("Session ID")
                RaiseEvent ShowData("State")
                RaiseEvent ShowData("User")
                RaiseEvent ShowData("Domain")
                RaiseEvent ShowData("Machine Name")
                GetColumnsFor = True
                Exit Function

            ' The largest list, with 25 headings from "Device" through "Modules", raised in this
            ' order.
            Case "PROCESSES"

                RaiseEvent ShowData("Device")
                RaiseEvent ShowData("ProcessName")
                RaiseEvent ShowData("Id")
                RaiseEvent ShowData("Total Processor Time")
                RaiseEvent ShowData("User Processor Time")
                RaiseEvent ShowData("Private Mem Size")
                RaiseEvent ShowData("Base Priority")
                RaiseEvent ShowData("Handle")
                RaiseEvent ShowData("HandleCount")
                RaiseEvent ShowData("MainModule")
                RaiseEvent ShowData("Min WorkingSet")
                RaiseEvent ShowData("Max WorkingSet")
                RaiseEvent ShowData("Peaked Working Set")
                RaiseEvent ShowData("NonPaged Mem Size")
                RaiseEvent ShowData("Paged Memory Size")
                RaiseEvent ShowData("Paged System Mem Size")
                RaiseEvent ShowData("Peaked Paged Mem Size")
                RaiseEvent ShowData("Peaked Virtual Mem Size")
                RaiseEvent ShowData("Priority")
                RaiseEvent ShowData("Priv Processor Time")
                RaiseEvent ShowData("StartTime")
                RaiseEvent ShowData("Threads")
                RaiseEvent ShowData("Virtual Mem Size")
                RaiseEvent ShowData("Working Set")
                RaiseEvent ShowData("Modules")

                GetColumnsFor = True
                Exit Function


            ' Any name not listed above lands here. A modal message box names the unmatched value,
            ' and the function returns the default False with no events raised.
            Case Else
                MsgBox("GetColumnsFor:Unable to find columns for " & FieldName)

        End Select

        ' Reached after Case Else and after the two cases without their own Exit Function. The
        ' function returns whatever value was last assigned to GetColumnsFor.
        Exit Function

    End Function

End Class
