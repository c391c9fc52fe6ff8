' Context-menu actions of the report window act on the rows selected in ListView1, reading the
' device, object name and other values from fixed column positions of each row. Most actions loop
' over SelectedIndices and call a helper class for the remote operation. They append one result
' line per row to the shared frmResponse window held in fr and record successful changes through
' ZAddtoChangelog. Directory moves first reduce a distinguished name to a dotted domain name in
' the shared Browsetarget field, show FrmselOU, and then read Browsetarget again as the
' destination. Service starts, stops and restarts that involve dependencies run under the swClass
' wait dialog, whose events set the shared Done and Cancelled flags.
Imports Microsoft.Win32
Imports System.DirectoryServices
Imports System.Management
Imports System.ServiceProcess


Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads the first selected row (group name in column 0, device in column 1) into the shared
    ''' LoGroupStruct and then opens loGroups modally. With no row selected, SelectedItems.Item(0)
    ''' throws, and the catch shows the message instead of opening the dialog.
    ''' </summary>
    Private Sub ModifyLocalGroups(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ItemNo As Integer = ListView1.SelectedItems.Item(0).Index
            LoGroupStruct.GrName = ListView1.Items(ItemNo).Text
            LoGroupStruct.grDevice = ListView1.Items(ItemNo).SubItems(1).Text
            Dim lgs As New loGroups
            lgs.ShowDialog(Me)
        Catch ex As Exception
            MsgBox("Error opening local Group " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Moves each selected computer to the container picked in FrmselOU. The destination is seeded
    ''' from column 1 of the first selected row and turned into a dotted domain name. It is read
    ''' back from Browsetarget after the dialog closes, so whatever Browsetarget holds then is the
    ''' move target.
    ''' </summary>
    Private Sub DomainComputer_Move(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Dtarget As String
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then 'Nothing selected
            Exit Sub
        End If
        Browsetarget = ListView1.SelectedItems.Item(0).SubItems(1).Text
        Dtarget = Browsetarget
        ' For a "CN=" path, everything up to and including the first "DC=" is dropped and the rest
        ' is joined with dots. For example, "CN=PC1,OU=Labs,DC=sales,DC=local" gives
        ' "sales,DC=local" and then "sales.local".
        If InStr(Browsetarget.ToUpper, "CN=") = 1 Then
            Dim i As Integer
            i = InStr(Dtarget.ToUpper, "DC=")
            If i > 0 Then 'Make this a dns name
                Dtarget = Mid(Dtarget, i + 3, Dtarget.Length)
                Dtarget = Dtarget.Replace(",DC=", ".")
                Browsetarget = Dtarget
            End If
        End If
        ' This second pass handles a value that still contains "DC=", such as a bare domain DN:
        ' "DC=sales,DC=local" loses its leading "DC=" and becomes "SALES.LOCAL" after the
        ' upper-casing replace. A CN path converted above no longer contains "DC=" and skips this
        ' step.
        If InStr(Browsetarget.ToUpper, "DC=") > 0 Then 'Under a domain
            'View broken into DC's
            Dim Strt As Integer
            Strt = InStr(Browsetarget.ToUpper, "DC=")
            If Strt = 1 Then Browsetarget = Mid(Browsetarget, 4, Browsetarget.Length)
            Browsetarget = Browsetarget.ToUpper.Replace(",DC=", ".")
        End If

        Dim fSel As New FrmselOU
        ' Any result other than OK leaves every object where it is.
        If fSel.ShowDialog(Me) <> DialogResult.OK Then
            Exit Sub
        End If
        ' An empty Browsetarget after the dialog means there is no destination, so nothing is
        ' moved.
        If Browsetarget.Length = 0 Then Exit Sub
        Dim i1 As Integer
        Dim UName As String = String.Empty
        Dim UDomain As String = String.Empty
        ' The response window is shown before the moves start, and one Users_FromFrmMods instance
        ' is reused for every selected row.
        fr = New frmResponse
        fr.Show()
        UserChanges = New Users_FromFrmMods
        For Each i1 In ListView1.SelectedIndices
            UName = ListView1.Items(i1).Text
            UDomain = ListView1.Items(i1).SubItems(1).Text
            UName = "LDAP://CN=" & UName & "," & UDomain
            UserChanges.MoveComputer(UName, Browsetarget)
        Next

    End Sub

    ''' <summary>
    ''' Moves the selected domain groups. The move goes ahead whatever the dialog returns and stops
    ''' only when Browsetarget is empty afterwards. Each group's LDAP path comes from
    ''' GetGroupLDAPPathfromIndex rather than being built from the row text.
    ''' </summary>
    Private Sub MoveGlobalGroups(ByVal sender As Object, ByVal e As EventArgs)

        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then 'Nothing selected
            Exit Sub
        End If
        Try
            Dim i As Integer

            Browsetarget = ListView1.SelectedItems.Item(0).SubItems(1).Text
            Dim T As String = Browsetarget
            ' Uses the same reduction as the computer move: the text after the first "DC=" has
            ' ",DC=" turned into dots, so "OU=Groups,DC=sales,DC=local" becomes "sales.local".
            ' Text without "DC=" is kept as it is.
            i = InStr(T.ToUpper, "DC=")
            If i > 0 Then 'Make this a dns name
                T = Mid(T, i + 3, T.Length)
                T = T.Replace(",DC=", ".")
            End If
            Browsetarget = T 'Domainname
            Dim Gsel As FrmselOU
            Gsel = New FrmselOU
            Gsel.ShowDialog(Me)
            If Browsetarget.Length = 0 Then Exit Sub

            Dim UName As String = String.Empty
            Dim UDomain As String = String.Empty
            fr = New frmResponse
            fr.Show()
            UserChanges = New Users_FromFrmMods
            ' i held the "DC=" position above and is reused here as the row index.
            For Each i In ListView1.SelectedIndices
                UName = ListView1.Items(i).Text
                UDomain = GetGroupLDAPPathfromIndex(i)
                UserChanges.MoveGroup(UDomain, Browsetarget)
            Next

        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the selected users. Browsetarget starts as column 1 of the first selected row,
    ''' unchanged and with no domain-name conversion. Failures are written to the log through
    ''' ZAddtolog rather than shown in a message box.
    ''' </summary>
    Private Sub DomainUser_Move(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then 'Nothing selected
            Exit Sub
        End If

        Browsetarget = ListView1.SelectedItems.Item(0).SubItems(1).Text
        Try
            Dim fSel As FrmselOU
            fSel = New FrmselOU
            fSel.ShowDialog(Me)
            If Browsetarget.Length = 0 Then Exit Sub

            Dim i As Integer
            Dim UName As String = String.Empty
            Dim UDomain As String = String.Empty
            fr = New frmResponse
            fr.Show()
            UserChanges = New Users_FromFrmMods
            For Each i In ListView1.SelectedIndices
                UName = ListView1.Items(i).Text
                ' The user's LDAP path comes from GetUserLDAPPathfromIndex for the row index, not
                ' from the row text.
                UDomain = GetUserLDAPPathfromIndex(i)
                UserChanges.MoveUser(UDomain, Browsetarget)
            Next

        Catch ex As Exception
            ZAddtolog("DomainUserMove warning " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the selected open files. Column 0 is passed to W32OpenFiles.CloseFile as the server
    ''' and column 1, read through Val, as the file id; a return of 0 counts as success. Results
    ''' collect in fr, which is shown modally only after every row has been tried.
    ''' </summary>
    Private Sub OcloseFile(ByVal sender As Object, ByVal e As EventArgs)

        If ListView1.Items.Count = 0 Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then 'Nothing selected
            Exit Sub
        End If

        Try
            fr = New frmResponse

            Dim i As Integer
            For Each i In ListView1.SelectedIndices
                Dim s As String = ListView1.Items(i).Text
                ' Val reads the leading number of the text, so a column that does not start with a
                ' digit gives file id 0.
                Dim iFileID As Integer = Val(ListView1.Items(i).SubItems(1).Text)
                Dim o As New W32OpenFiles
                Dim ierr As Integer = o.CloseFile(s, iFileID)
                If ierr = 0 Then
                    fr.TextBox1.Text = fr.TextBox1.Text & "Fileid " & iFileID.ToString & " closed."
                    ZAddtoChangelog("Fileid " & iFileID.ToString & " on " & s & "  closed.")
                Else
                    fr.TextBox1.Text = fr.TextBox1.Text & "Error closing fileid " & iFileID.ToString & ".  Error " & ErrText(ierr)
                End If

            Next

            fr.ShowDialog(Me)
            fr.Dispose()

        Catch ex As Exception
            MsgBox("Error closing file " & ex.Message)
        End Try
    End Sub




    ''' <summary>
    ''' Asks for one command line and splits it once into program and arguments. It then starts that
    ''' program on the device in column 0 of every selected row through WProcess.StartProcess.
    ''' </summary>
    Private Sub Startprocess(ByVal sender As Object, ByVal e As System.EventArgs)
        fr = New frmResponse
        Dim response As String = InputBox("Enter the process to run", "Start Process")
        ' InputBox returns an empty string when cancelled. Both Nothing and empty end the method
        ' before any device is touched.
        If response Is Nothing Then Exit Sub
        If response.Length = 0 Then Exit Sub
        Dim s As String = response

        Dim s1, s2 As String
        Try
            ' A leading quote means the program part runs to the next quote, with both quotes
            ' included. For example, '"C:\My Tools\t.exe" /q' gives s1 '"C:\My Tools\t.exe"' and
            ' s2 '/q'. Input with no closing quote is rejected, and when the closing quote is the
            ' last character no argument part is taken.
            If InStr(s, Chr(34)) = 1 Then    'Parse the cmmand line assume quatation marks surround the command

                Dim i As Integer = InStr(2, s, Chr(34))
                If i = 0 Then  'Error
                    MsgBox("Invalid syntax error in command " & response)
                    Exit Sub
                End If
                s1 = Mid(s, 1, i)
                If i < s.Length Then
                    s2 = Mid(s, i + 1, s.Length)
                    s2 = Trim(s2)
                End If
            Else
                ' Without quotes, the text is trimmed and split at the first space: "notepad
                ' c:\x.txt" gives s1 "notepad" and s2 "c:\x.txt". A single word leaves s2 empty.
                s = Trim(s)
                Dim i As Integer = InStr(s, " ")
                If i > 0 Then
                    s1 = Mid(s, 1, i - 1)
                    s2 = Mid(s, i + 1, s.Length)
                Else
                    s1 = s
                    s2 = String.Empty
                End If
            End If
        Catch ex As Exception
            MsgBox("Invalid syntax error in command " & response & " Please try again")
            Exit Sub
        End Try
        Dim i1, PrNo As Integer
        Dim Device As String
        Dim p As WProcess
        For Each i1 In ListView1.SelectedIndices
            p = New WProcess
            PrNo = Val(ListView1.Items(i1).SubItems(2).Text)
            Device = ListView1.Items(i1).Text
            fr.Show()

            Try
                Dim st As String = p.StartProcess(Device, s1, s2)
                ' Success is judged only from the returned text. Anything not containing "FAILED
                ' TO START", in any case, is reported as started and written to the change log.
                If InStr(st.ToUpper, "FAILED TO START") = 0 Then
                    fr.TextBox1.Text = fr.TextBox1.Text & " process " & s1 & " started on " & Device & vbCrLf
                    ZAddtoChangelog(" process " & s1 & " started on " & Device)
                Else
                    fr.TextBox1.Text = fr.TextBox1.Text & " process " & s1 & " failed to start on " & Device & ".  " & vbCrLf
                End If

            Catch ex As Exception
                ' An exception on one device is shown in a message box, and the loop goes on with
                ' the next selected row.
                MsgBox("Process Start failed on " & Device & " Reason " & ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' For each selected row, kills the process whose number is in column 2 on the machine in
    ''' column 0 and reports the result to fr. Afterwards it removes from the list the rows whose
    ''' returned text contained "KILLED".
    ''' </summary>
    Private Sub killprocess(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i1 As Integer
        Dim icount As Integer = 0
        fr = New frmResponse

        Dim forexdelete() As Integer
        For Each i1 In ListView1.SelectedIndices
            Dim p As New WProcess
            Dim PrNo As Integer = Val(ListView1.Items(i1).SubItems(2).Text)
            Dim MachineName As String = ListView1.Items(i1).Text
            fr.Show()
            Try
                Dim st As String = p.KillProcess(MachineName, PrNo)
                If InStr(st.ToUpper, "KILLED") > 0 Then
                    fr.TextBox1.Text = fr.TextBox1.Text & " processes " & PrNo.ToString & " killed on " & MachineName & vbCrLf
                    ZAddtoChangelog("processes " & PrNo.ToString & " killed on " & MachineName)
                    ' forexdelete grows by one entry for each successful kill. It stays Nothing
                    ' when no kill succeeds, which the removal step below checks before looping.
                    ReDim Preserve forexdelete(icount)
                    forexdelete(icount) = i1
                    icount += 1 'Get ready for another
                Else
                    fr.TextBox1.Text = fr.TextBox1.Text & st & vbCrLf
                End If

            Catch ex As Exception
                ' The response window is hidden while the message box is up and shown again before
                ' the next row is processed.
                fr.Hide()
                MsgBox("Process kill failed on " & MachineName & " Reason " & ex.Message)
                fr.Show()
            End Try

        Next
        Try
            If Not forexdelete Is Nothing Then 'Remove them high to low

                ' Removing from the last recorded index backwards shifts only the rows after each
                ' removed one. With rows 2 and 5 killed, row 5 goes first; removing row 2 first
                ' would move the old row 5 to index 4. This keeps the earlier entries pointing at
                ' the right rows when the selection was enumerated in ascending order.
                For i1 = forexdelete.Length - 1 To 0 Step -1
                    ListView1.Items.RemoveAt(forexdelete(i1))
                Next

            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Fills the shared mDomainGroup with the first selected group's name and its domain, reduced
    ''' from a DN to a dotted name, and then opens frmDMGroups. Nothing further happens on an OK
    ''' result.
    ''' </summary>
    Private Sub ModifyGlobalGroups(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim ItemNo As Integer
        Try
            ItemNo = ListView1.SelectedItems.Item(0).Index
            mDomainGroup.GroupName = ListView1.Items(ItemNo).Text
            Dim Domain As String = ListView1.Items(ItemNo).SubItems(1).Text
            ' "CN=Admins,CN=Users,DC=sales,DC=local" becomes "sales.local", while a domain text
            ' with no "DC=" is kept as written.
            Dim i As Integer = InStr(Domain.ToUpper, "DC=")
            If i > 0 Then 'Make this a dns name
                Domain = Mid(Domain, i + 3, Domain.Length)

                Domain = Domain.Replace(",DC=", ".")
            End If
            mDomainGroup.Domain = Domain
            Dim G As frmDMGroups = New frmDMGroups

            If G.ShowDialog(Me) = DialogResult.OK Then

            End If

        Catch ex As Exception
            Cursor = Cursors.Default

            MsgBox("Error " & ex.Message)


        End Try
    End Sub

    ''' <summary>
    ''' Does not act on the selection. It adds a "Schedule Jobs" entry through AddtoTaskList with
    ''' the "NORMAL" argument and sets the returned task number to the AddJob status.
    ''' </summary>
    Private Sub AddJob(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tasknumber As Integer
        tasknumber = AddtoTaskList("Schedule Jobs ", "Schedule Jobs", "NORMAL")
        SetTaskStatus(tasknumber, TaskStatuses.AddJob)

    End Sub

    ''' <summary>
    ''' For each selected row, deletes the scheduled job numbered in column 5 from the device in
    ''' column 0. Nothing happens unless Part11() returns True, and a nonzero return from DeleteJob
    ''' counts as failure, which is both shown and logged.
    ''' </summary>
    Private Sub Deletejob(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim HelpJob As New W32Schedulejobs
        Dim i As Integer
        If Not Part11() Then Exit Sub
        Try

            Dim j As Integer
            For Each j In ListView1.SelectedIndices
                Dim device As String = ListView1.Items(j).Text
                ' A device name without a leading "\\" gets one, so "PC1" becomes "\\PC1" and
                ' "\\PC1" stays as it is.
                If InStr(device, "\\") <> 1 Then device = "\\" & device
                ' Val reads the leading number of column 5; text without a leading digit gives job
                ' 0.
                Dim jobno As Integer = Val(ListView1.Items(j).SubItems(5).Text)
                i = HelpJob.DeleteJob(device, jobno)
                If i <> 0 Then
                    MsgBox("Error deleting " & jobno & " from " & device)
                    Action_Addtolog("Error deleting " & jobno & " from " & device)
                Else
                    Action_Addtolog("Job " & jobno & " deleted from " & device)
                    ZAddtoChangelog("Job " & jobno & " deleted from " & device)
                End If

            Next
        Catch ex As Exception
            ' The Try wraps the whole loop, so an exception on one row also skips all the
            ' remaining rows.
            MsgBox("Error deleting job " & ex.Message)
            Action_Addtolog("Error deleting job " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Starts a service and waits for it, returning True once it reports Running. A service that is
    ''' already running returns True at once, with no start issued and no change-log entry.
    ''' </summary>
    Private Function StartServ(ByVal Serv As ServiceController) As Boolean

        If Serv.Status = ServiceControllerStatus.Running Then Return True

        Serv.Start()
        ZAddtoChangelog("Service " & Serv.MachineName & "\" & Serv.DisplayName & " start issued.")
        Dim i As Integer = 0
        ' Status is the controller's cached value, so Refresh is needed to see any change. Each
        ' pass sleeps 500 ms, with DoEvents keeping the window responsive. The loop leaves after
        ' 31 sleeps, about 15.5 seconds, and the last refreshed status decides the result.
        Do While Serv.Status <> ServiceControllerStatus.Running
            Application.DoEvents()
            System.Threading.Thread.Sleep(500)
            i = i + 1
            If i > 30 Then Exit Do
            Serv.Refresh()
        Loop
        If Serv.Status = ServiceControllerStatus.Running Then Return True
        Return False

    End Function


    ''' <summary>
    ''' Works like StartServ but for stopping: the same 500 ms polling, the same limit of about 15.5
    ''' seconds, and an immediate True when the service is already stopped.
    ''' </summary>
    Private Function StopServ(ByVal Serv As ServiceController) As Boolean

        If Serv.Status = ServiceControllerStatus.Stopped Then Return True

        Serv.Stop()
        ZAddtoChangelog("Service " & Serv.MachineName & "\" & Serv.DisplayName & " stop issued.")
        Dim i As Integer = 0
        Do While Serv.Status <> ServiceControllerStatus.Stopped
            Application.DoEvents()
            System.Threading.Thread.Sleep(500)
            i += 1
            If i > 30 Then Exit Do
            Serv.Refresh()
        Loop
        If Serv.Status = ServiceControllerStatus.Stopped Then Return True
        Return False

    End Function




    ''' <summary>
    ''' Sets ServiceStartDevice to the first selected device before frmInstallService opens. After
    ''' an OK result, it creates the service described by the shared ServInstallXfer on the device
    ''' of each selected row through CreateAService and then shows the results modally.
    ''' </summary>
    Private Sub InstallService(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("You must select at least 1 device")
            Exit Sub
        End If

        ServiceStartDevice = ListView1.SelectedItems.Item(0).Text
        Dim f As New frmInstallService()
        If f.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

        'Install the service
        Dim ServiceNo As Integer = 0
        ' InstalledOn holds the devices installed successfully in this run, and ServiceNo is their
        ' count. A device selected twice is matched case-insensitively and reported as already
        ' installed instead of being created again. Failed devices are not recorded, so a failed
        ' device is tried again if it appears in another row.
        Dim InstalledOn() As String
        fr = New frmResponse
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim Device As String = ListView1.Items(i).Text
            Dim WasInstalled As Boolean = False
            If ServiceNo > 0 Then 'Check already done
                Dim j As Integer
                For j = 0 To ServiceNo - 1
                    If InstalledOn(j).ToUpper = Device.ToUpper Then 'Already done
                        fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Service " & ServInstallXfer.DisplayName & " was already installed on " & Device
                        WasInstalled = True
                    End If
                Next
            End If
            If Not WasInstalled Then
                If CreateAService(Device, ServInstallXfer.Theservice, ServInstallXfer.DisplayName, ServInstallXfer.Description, &HF003F, ServInstallXfer.SVType, ServInstallXfer.Startype, 1, ServInstallXfer.TheExe, Nothing, 0, ServInstallXfer.Dependents, ServInstallXfer.Tuser, ServInstallXfer.TPASS) = True Then
                    ReDim Preserve InstalledOn(ServiceNo)
                    InstalledOn(ServiceNo) = Device
                    ServiceNo += 1
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & "Service successfully created"
                    ZAddtolog("Service " & ServInstallXfer.DisplayName & " successfully installed on " & Device)


                Else
                    ' On failure, the reason shown and logged is the text of
                    ' InstallServiceErrorString, read straight after CreateAService returns False.
                    fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf & InstallServiceErrorString
                    ZAddtolog("Service " & ServInstallXfer.DisplayName & " installed failed on " & Device & ". Reason " & InstallServiceErrorString)

                End If
            End If


        Next
        fr.ShowDialog(Me)

    End Sub


    ''' <summary>
    ''' Looks up the first selected row's service by device (column 0) and display name (column 1).
    ''' It then opens FrmServDetails with that one controller assigned to both TheServ and ServProp.
    ''' </summary>
    Private Sub ModifyService(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        Dim ItemNo As Integer = ListView1.SelectedItems.Item(0).Index
        Dim Name As String = ListView1.SelectedItems.Item(0).Text
        Dim SVC As ServiceController = GetSVC(ListView1.Items(ItemNo).Text, ListView1.Items(ItemNo).SubItems(1).Text)
        Dim serv As New FrmServDetails
        serv.TheServ = SVC
        serv.ServProp = SVC
        serv.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' After a Yes confirmation, deletes each selected service through DeleteServ, using the
    ''' controller's ServiceName rather than the display name shown in the row. Each deleted row is
    ''' marked "*DELETED*" through UpdateStatus.
    ''' </summary>
    Private Sub RemoveService(ByVal sender As Object, ByVal e As EventArgs)
        If MsgBox("Warning - Delete selected services- Are you sure?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        fr = New frmResponse
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim Device As String = ListView1.Items(i).Text
            Dim SVC As ServiceController = GetSVC(ListView1.Items(i).Text, ListView1.Items(i).SubItems(1).Text)
            fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf
            ' A row whose display name no longer matches any service on the device is reported and
            ' logged, and the loop moves on to the next row.
            If SVC Is Nothing Then
                fr.TextBox1.Text = fr.TextBox1.Text & "Service " & ListView1.Items(i).SubItems(1).Text & " not found on " & Device
                ZAddtolog("Service " & ListView1.Items(i).SubItems(1).Text & " remove failed for " & Device & ". Service not found")
                Continue For
            End If
            If DeleteServ(Device, SVC.ServiceName) Then 'Delete it

                fr.TextBox1.Text = fr.TextBox1.Text & "Service " & SVC.DisplayName & " removed successfully from " & Device
                ZAddtolog("Service " & SVC.DisplayName & " removed successfully for " & Device)
                UpdateStatus(SVC.MachineName, SVC.DisplayName, "*DELETED*")
            Else
                fr.TextBox1.Text = fr.TextBox1.Text & "Service " & SVC.DisplayName & " removed failed."
                ZAddtolog("Service " & SVC.DisplayName & " remove failed for " & Device)
            End If

        Next
        fr.ShowDialog(Me)
        fr = Nothing
    End Sub

    ''' <summary>
    ''' These handlers are bound with Handles, so when WithWaitDialog assigns a new swClass to db,
    ''' they are attached to the new instance automatically. Stuff3 differs from Stuff2 only in also
    ''' setting Cancelled.
    ''' </summary>
    Private Sub db_stuff2() Handles db.Stuff2
        Done = True
    End Sub
    Private Sub db_stuff3() Handles db.Stuff3
        Done = True
        Cancelled = True
    End Sub

    ''' <summary>
    ''' Enumerates every service on the device and returns the first whose display name matches,
    ''' ignoring case. With no match, the function reaches its end and returns Nothing. An exception
    ''' from GetServices is raised outside the Try and reaches the caller.
    ''' </summary>
    Private Function GetSVC(ByVal Devname As String, ByVal DisPName As String) As ServiceController
        Dim SVC() As ServiceController
        Dim S As ServiceController
        SVC = ServiceController.GetServices(Devname)
        Try
            For Each S In SVC
                If S.DisplayName.ToUpper = DisPName.ToUpper Then
                    Return S
                End If
            Next
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Opens the properties of each selected share (share name in column 0, computer in column 1)
    ''' on its own thread through LaunchShareProps, pausing 100 ms between thread starts.
    ''' </summary>
    Private Sub Shareprops(ByVal sender As Object, ByVal e As EventArgs)

        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim sharename As String = ListView1.Items(i).Text
            Dim computer As String = ListView1.Items(i).SubItems(1).Text
            Dim s As New LaunchShareProps(sharename, computer)
            Dim FDGThread As New System.Threading.Thread(AddressOf s.Startit)
            FDGThread.Start()
            System.Threading.Thread.Sleep(100)
        Next

    End Sub


    ''' <summary>
    ''' Opens frmNewShare for the device of the first selected row. The dialog result is not acted
    ''' on, and any exception is discarded.
    ''' </summary>
    Private Sub NewShare(ByVal sender As Object, ByVal e As EventArgs)

        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a device from the list to create a share")
            Exit Sub
        End If
        Try
            Dim ns As New frmNewShare
            ns.DeviceName = ListView1.SelectedItems.Item(0).Text
            If ns.ShowDialog(Me) = DialogResult.OK Then

            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' For each selected row, stops sharing the share named in column 0 on the machine in column 1
    ''' through W32Shares.StopSharing. The text it returns is both logged and listed, and the
    ''' results are then shown modally.
    ''' </summary>
    Private Sub CreateShare(ByVal sender As Object, ByVal e As System.EventArgs)
        fr = New frmResponse
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim sharename As String = ListView1.Items(i).Text
            Dim MachineName As String = ListView1.Items(i).SubItems(1).Text
            Dim W As New W32Shares
            fr.TextBox1.Text = fr.TextBox1.Text & vbCrLf
            Dim s As String = W.StopSharing(sharename, MachineName)
            ZAddtolog(s)
            fr.TextBox1.Text = fr.TextBox1.Text & s

        Next
        fr.ShowDialog(Me)
        fr.Dispose()
    End Sub

#Region "Report actions"
    ''' <summary>
    ''' Service controls of the SERVICES report. Each runs on the service of every selected row
    ''' (device in column 0, display name in column 1), sets the row's status as W32Services
    ''' writes it ("Started", "Paused", "" for stopped) and lists the outcome in a response window.
    ''' A service with services it depends on (start) or services depending on it (stop) is handled
    ''' with them through StartDependentservices / StopDependentservices under the wait dialog;
    ''' restart stops it with its dependents and starts them again.
    ''' </summary>
    Private Sub StartService(ByVal sender As Object, ByVal e As System.EventArgs)
        ServiceAction(0)
    End Sub

    Private Sub StopService(ByVal sender As Object, ByVal e As System.EventArgs)
        ServiceAction(1)
    End Sub

    Private Sub PauseService(ByVal sender As Object, ByVal e As System.EventArgs)
        ServiceAction(2)
    End Sub

    Private Sub ResumeService(ByVal sender As Object, ByVal e As System.EventArgs)
        ServiceAction(3)
    End Sub

    Private Sub RestartService(ByVal sender As Object, ByVal e As System.EventArgs)
        ServiceAction(4)
    End Sub

    ''' <summary>
    ''' The action codes are 0 start, 1 stop, 2 pause, 3 continue and 4 restart, as passed by the
    ''' five handlers above. Each row is handled inside its own Try, so a failure is listed and
    ''' logged and the loop continues with the next row.
    ''' </summary>
    Private Sub ServiceAction(ByVal action As Integer)
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        fr = New frmResponse
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim Device As String = ListView1.Items(i).Text
            Dim Servname As String = ListView1.Items(i).SubItems(1).Text
            Try
                Dim SVC As ServiceController = GetSVC(Device, Servname)
                If SVC Is Nothing Then
                    fr.TextBox1.Text = fr.TextBox1.Text & "Service " & Servname & " not found on " & Device & vbCrLf
                Else
                    Select Case action
                        Case 0
                            Dim started As Boolean
                            ' When GetDeps returns Nothing, the service is started directly.
                            ' Otherwise the dependency-aware start runs under the wait dialog.
                            If GetDeps(SVC) Is Nothing Then
                                started = StartServ(SVC)
                            Else
                                started = WithWaitDialog(Function() StartDependentservices(SVC))
                            End If
                            If started Then
                                UpdateStatus(Device, Servname, "Started")
                                fr.TextBox1.Text = fr.TextBox1.Text & "Service " & Servname & " started on " & Device & vbCrLf
                            Else
                                fr.TextBox1.Text = fr.TextBox1.Text & "Service " & Servname & " did not start on " & Device & vbCrLf
                            End If
                        Case 1
                            Dim stopped As Boolean
                            ' Stopping checks GetDepsT rather than GetDeps, so the direct stop is
                            ' taken only when that lookup returns Nothing.
                            If GetDepsT(SVC) Is Nothing Then
                                stopped = StopServ(SVC)
                            Else
                                stopped = WithWaitDialog(Function() StopDependentservices(SVC))
                            End If
                            If stopped Then
                                UpdateStatus(Device, Servname, "")
                                fr.TextBox1.Text = fr.TextBox1.Text & "Service " & Servname & " stopped on " & Device & vbCrLf
                            Else
                                fr.TextBox1.Text = fr.TextBox1.Text & "Service " & Servname & " did not stop on " & Device & vbCrLf
                            End If
                        Case 2
                            SVC.Pause()
                            ZAddtoChangelog("Service " & Device & "\" & Servname & " pause issued.")
                            ' WaitForStatus throws a timeout exception if the service is not
                            ' Paused within 15 seconds. The catch below then reports the row, and
                            ' "Paused" is not written to its status.
                            SVC.WaitForStatus(ServiceControllerStatus.Paused, TimeSpan.FromSeconds(15))
                            UpdateStatus(Device, Servname, "Paused")
                            fr.TextBox1.Text = fr.TextBox1.Text & "Service " & Servname & " paused on " & Device & vbCrLf
                        Case 3
                            SVC.Continue()
                            ZAddtoChangelog("Service " & Device & "\" & Servname & " continue issued.")
                            ' The same 15-second wait applies, this time for Running after
                            ' Continue.
                            SVC.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(15))
                            UpdateStatus(Device, Servname, "Started")
                            fr.TextBox1.Text = fr.TextBox1.Text & "Service " & Servname & " resumed on " & Device & vbCrLf
                        Case 4
                            ' AndAlso runs RestartDependentServices only when the stop succeeded,
                            ' and both steps run inside one wait dialog. A restart does not update
                            ' the row's status column.
                            If WithWaitDialog(Function() StopDependentservices(SVC) AndAlso RestartDependentServices(SVC)) Then
                                ZAddtoChangelog("Service " & Device & "\" & SVC.DisplayName & " restarted.")
                                fr.TextBox1.Text = fr.TextBox1.Text & "Service " & Servname & " restarted on " & Device & vbCrLf
                            Else
                                fr.TextBox1.Text = fr.TextBox1.Text & "Service " & Servname & " did not restart on " & Device & vbCrLf
                            End If
                    End Select
                End If
            Catch ex As Exception
                fr.TextBox1.Text = fr.TextBox1.Text & "Service " & Servname & " on " & Device & ": " & ex.Message & vbCrLf
                ZAddtolog("ServiceAction " & Servname & " on " & Device & ": " & ex.Message)
            End Try
        Next
        fr.ShowDialog(Me)
        fr.Dispose()
    End Sub

    ''' <summary>
    ''' Runs work under a new wait dialog (db), whose Stuff2/Stuff3 handlers set Done and Cancelled.
    ''' </summary>
    Private Function WithWaitDialog(ByVal work As Func(Of Boolean)) As Boolean
        ' The flags are cleared before each run so that they reflect only the events of this
        ' dialog.
        Done = False
        Cancelled = False
        db = New swClass
        Return db.RunWithDialog(work)
    End Function

    ''' <summary>
    ''' IIS controls of the IIS report (device column 0, site column 1, bindings column 2, type
    ''' column 3 "WWW" or "FTP", status column 5). The state W32IISInfo reads back becomes the
    ''' row's status.
    ''' </summary>
    Private Sub StartIIS(ByVal sender As Object, ByVal e As System.EventArgs)
        IISAction(0)
    End Sub

    Private Sub StopIIS(ByVal sender As Object, ByVal e As System.EventArgs)
        IISAction(1)
    End Sub

    Private Sub PauseIIS(ByVal sender As Object, ByVal e As System.EventArgs)
        IISAction(2)
    End Sub

    Private Sub ContIIS(ByVal sender As Object, ByVal e As System.EventArgs)
        IISAction(3)
    End Sub

    ''' <summary>
    ''' Runs the action code on each selected site using a single W32IISInfo. Rows whose column 3 is
    ''' "FTP", in any case, go to FTPAction, and all others go to WebAction.
    ''' </summary>
    Private Sub IISAction(ByVal action As Integer)
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        fr = New frmResponse
        Dim iis As New W32IISInfo
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim Device As String = ListView1.Items(i).Text
            Dim Site As String = ListView1.Items(i).SubItems(1).Text
            Dim result As String
            If ListView1.Items(i).SubItems(3).Text.ToUpper = "FTP" Then
                result = iis.FTPAction(Device, Site, action)
            Else
                result = iis.WebAction(Device, Site, action)
            End If
            ' Only a recognised state word is written to status column 5. Any other returned text
            ' appears only in the response window.
            Select Case result
                Case "Starting", "Started", "Stopping", "Stopped", "Pausing", "Paused", "Continuing"
                    ListView1.Items(i).SubItems(5).Text = result
            End Select
            fr.TextBox1.Text = fr.TextBox1.Text & Site & " on " & Device & ": " & result & vbCrLf
        Next
        fr.ShowDialog(Me)
        fr.Dispose()
    End Sub

    ''' <summary>
    ''' Opens each selected site in the default browser (ftp:// for FTP sites). The first binding
    ''' "address:port:host header" gives the port and, when set, the host name; otherwise the
    ''' device name is used.
    ''' </summary>
    Private Sub BrowseIIS(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim host As String = ListView1.Items(i).Text
            Dim port As String = String.Empty
            ' Only the first space-separated binding is used. "*:8080:intranet" gives port ":8080"
            ' and host "intranet", while ":80:" gives port ":80" and keeps the device name as
            ' host. A port that Val reads as 0 or less is left out of the address.
            Dim b() As String = Trim(ListView1.Items(i).SubItems(2).Text).Split(" "c)(0).Split(":"c)
            If b.Length >= 2 AndAlso Val(b(1)) > 0 Then port = ":" & b(1)
            If b.Length >= 3 AndAlso b(2).Length > 0 Then host = b(2)
            Dim url As String
            If ListView1.Items(i).SubItems(3).Text.ToUpper = "FTP" Then
                url = "ftp://" & host & port & "/"
            Else
                url = "http://" & host & port & "/"
            End If
            Try
                System.Diagnostics.Process.Start(url)
            Catch ex As Exception
                MsgBox("Error opening " & url & " " & ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Ends the selected sessions of the connections report (server column 0, client machine
    ''' column 1, user column 2) through Connections.DELConnection, which takes 0 as success.
    ''' </summary>
    Private Sub DisconectUser(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        If MsgBox("Disconnect the selected sessions?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
        fr = New frmResponse
        Dim conx As New Connections
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim Server As String = ListView1.Items(i).Text
            Dim Client As String = ListView1.Items(i).SubItems(1).Text
            Dim User As String = ListView1.Items(i).SubItems(2).Text
            ' The server name is passed with a leading "\\". A nonzero return is turned into
            ' readable text by ErrText.
            Dim ierr As Integer = conx.DELConnection("\\" & Server, Client, User, True)
            If ierr = 0 Then
                fr.TextBox1.Text = fr.TextBox1.Text & "Session of " & User & " from " & Client & " on " & Server & " disconnected." & vbCrLf
                ZAddtoChangelog("Session of " & User & " from " & Client & " on " & Server & " disconnected.")
            Else
                fr.TextBox1.Text = fr.TextBox1.Text & "Error disconnecting " & User & " from " & Server & ".  " & ErrText(ierr) & vbCrLf
            End If
        Next
        fr.ShowDialog(Me)
        fr.Dispose()
    End Sub

    ''' <summary>
    ''' Terminal services session controls (server column 0, session id column 2).
    ''' </summary>
    Private Sub DisconnectTermServ(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Disconnecting asks for no confirmation, whereas logging off does.
        TermServAction(0, String.Empty)
    End Sub

    Private Sub LogoffTermServ(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        If MsgBox("Log off the selected sessions?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
        TermServAction(1, String.Empty)
    End Sub

    Private Sub msgTermServ(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim msg As String = InputBox("Enter the message to send", "Send Message")
        If msg Is Nothing OrElse msg.Length = 0 Then Exit Sub
        TermServAction(2, msg)
    End Sub

    Private Sub TermServAction(ByVal action As Integer, ByVal msg As String)
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        fr = New frmResponse
        Dim wts As New WTSClass
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim Server As String = ListView1.Items(i).Text
            ' Val followed by CInt turns the session column into a number, so text that does not
            ' start with a digit gives session 0.
            Dim Sessid As Integer = CInt(Val(ListView1.Items(i).SubItems(2).Text))
            Dim ierr As Integer
            Dim what As String
            Select Case action
                Case 0
                    ierr = wts.DisConnectSession(Server, Sessid)
                    what = "disconnected"
                Case 1
                    ierr = wts.LogoffSession(Server, Sessid)
                    what = "logged off"
                Case Else
                    ' Case Else covers action 2: it sends msg with a title naming the current user
                    ' from GLobals.MyUserName.
                    ierr = wts.SendMessage(Server, Sessid, "Message from " & GLobals.MyUserName, msg)
                    what = "sent the message"
            End Select
            If ierr = 0 Then
                fr.TextBox1.Text = fr.TextBox1.Text & "Session " & Sessid.ToString & " on " & Server & " " & what & "." & vbCrLf
                ' Only disconnects and logoffs are written to the change log; sent messages are
                ' listed in fr only.
                If action < 2 Then ZAddtoChangelog("Session " & Sessid.ToString & " on " & Server & " " & what & ".")
            Else
                fr.TextBox1.Text = fr.TextBox1.Text & "Session " & Sessid.ToString & " on " & Server & ": " & ErrText(ierr) & vbCrLf
            End If
        Next
        fr.ShowDialog(Me)
        fr.Dispose()
    End Sub

    ''' <summary>
    ''' Local group membership of the LOCAL GROUPS report (group column 0, device column 1):
    ''' the selected groups go to frmAddToGroup / frmRemfromGroup through their input file,
    ''' one "ENTRY TAB device TAB group" line each after the "DOMAIN" line.
    ''' </summary>
    Private Sub Addtogroup(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim f As New frmAddToGroup
        f.GroupToAddtoINputfile = WriteGroupEntries()
        f.ShowDialog(Me)
        f.Dispose()
    End Sub

    Private Sub RemoveFromgroup(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim f As New frmRemfromGroup
        f.GroupToAddtoINputfile = WriteGroupEntries()
        f.ShowDialog(Me)
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the selected groups to a new temporary file and returns its path; the file is not
    ''' deleted here. For example, device PC1 with group Admins gives the line "ENTRY", tab, "PC1",
    ''' tab, "Admins".
    ''' </summary>
    Private Function WriteGroupEntries() As String
        Dim fname As String = System.IO.Path.GetTempFileName()
        Dim sw As New System.IO.StreamWriter(fname)
        sw.WriteLine("DOMAIN" & vbTab & GLobals.MyDomainName)
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            sw.WriteLine("ENTRY" & vbTab & ListView1.Items(i).SubItems(1).Text & vbTab & ListView1.Items(i).Text)
        Next
        sw.Close()
        Return fname
    End Function

    ''' <summary>
    ''' Cancels the pending shutdown of every selected device of the SHUTDOWN report.
    ''' </summary>
    Private Sub AbortShutdown(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        fr = New frmResponse
        Dim sd As New zShutdown
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim Device As String = ListView1.Items(i).Text
            ' The Boolean returned by AbortShutdown decides the outcome. On False, the reason
            ' comes from Err.LastDllError, the error code of the most recent platform call.
            If sd.AbortShutdown(Device) Then
                fr.TextBox1.Text = fr.TextBox1.Text & "Shutdown of " & Device & " aborted." & vbCrLf
                ZAddtoChangelog("Shutdown of " & Device & " aborted.")
            Else
                fr.TextBox1.Text = fr.TextBox1.Text & "Unable to abort the shutdown of " & Device & ".  " & ErrText(Err.LastDllError) & vbCrLf
            End If
        Next
        fr.ShowDialog(Me)
        fr.Dispose()
    End Sub

    ''' <summary>
    ''' Clears the event logs of the selected rows (device column 0, log column 1), each
    ''' device and log once.
    ''' </summary>
    Private Sub ClearEventlog(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        If MsgBox("Warning - Clear the selected event logs- Are you sure?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
        fr = New frmResponse
        ' cleared is keyed by "DEVICE\LOG" in upper case. Rows "pc1 / Application" and "PC1 /
        ' application" share the key "PC1\APPLICATION", so that log is cleared once and listed
        ' once.
        Dim cleared As New Collection
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim Device As String = ListView1.Items(i).Text
            Dim LogName As String = ListView1.Items(i).SubItems(1).Text
            Dim key As String = (Device & "\" & LogName).ToUpper
            If Not cleared.Contains(key) Then
                cleared.Add(key, key)
                Try
                    ' Each log gets its own Try, so a failure on one device is listed and the
                    ' remaining logs are still cleared.
                    Dim el As New EventLog(LogName, Device)
                    el.Clear()
                    el.Close()
                    fr.TextBox1.Text = fr.TextBox1.Text & LogName & " log on " & Device & " cleared." & vbCrLf
                    ZAddtoChangelog(LogName & " log on " & Device & " cleared.")
                Catch ex As Exception
                    fr.TextBox1.Text = fr.TextBox1.Text & "Error clearing " & LogName & " log on " & Device & ".  " & ex.Message & vbCrLf
                End Try
            End If
        Next
        fr.ShowDialog(Me)
        fr.Dispose()
    End Sub

    ''' <summary>
    ''' Shell properties of the files of the file reports: column 1 is the path, either a full
    ''' UNC path or one relative to the device in column 0.
    ''' </summary>
    Private Sub ShowFileProps(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim FilePath As String = ListView1.Items(i).SubItems(1).Text
            ' A path that does not start with "\\" is taken relative to the device:
            ' "C$\temp\a.txt" on PC1 becomes "\\PC1\C$\temp\a.txt".
            If InStr(FilePath, "\\") <> 1 Then FilePath = "\\" & ListView1.Items(i).Text & "\" & FilePath
            ' A new ShowFilePropsDLG is assigned to PropsDLG for every file, replacing the
            ' previous reference.
            PropsDLG = New ShowFilePropsDLG
            PropsDLG.FilePath = FilePath
            PropsDLG.ShowProperties()
        Next
    End Sub

    ''' <summary>
    ''' Opens the process list of each selected device of the CPU report, as LaunchProcesses does
    ''' for the main list.
    ''' </summary>
    Private Sub ShowProcesses(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Each device gets its own LaunchProcesses on a new thread. Unlike Shareprops, there is no
        ' pause between thread starts.
        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            Dim lc As New LaunchProcesses(ListView1.Items(i).Text)
            Dim nt As New System.Threading.Thread(AddressOf lc.Startit)
            nt.Start()
        Next
    End Sub
#End Region

End Class
