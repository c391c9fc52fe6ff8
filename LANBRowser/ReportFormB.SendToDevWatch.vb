' Turns rows selected in the report list into monitoring entries, and builds the form's tools menu
' from a tab-separated settings file. SendtoDW branches on ReportType and copies one device name
' per selected row into the shared DWMod.DWDevices array. It then fills the shared
' DEVWatch_Default_Parms with a service name and up to three parameters, and opens frmDWAdd for
' one device or frmDWAddMulti for several. When several devices are selected in the services,
' processes and file branches, each device entry gets its row's name appended as "device/name",
' and parm1 is cleared. GetToolsList rebuilds the mytools_main menu on every call, starting with
' the manage entry, and ResolveIP wraps DBICMP.
Option Strict Off
Option Explicit On 
Imports System.windows.forms
Imports system.Xml
Imports system.io
Imports System.Data.SqlClient
Imports Microsoft.Win32
Partial Public Class ReportFormB
	Inherits System.windows.forms.form
	
    ''' <summary>
    ''' Each branch that acts on the selection follows the same order: fill the device array, set
    ''' the shared default parameters, then open a dialog chosen by the device count. Branches with
    ''' an empty body leave DWDevices sized to the selection but with no names filled in.
    ''' </summary>
    Private Sub SendtoDW(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lrg As Integer
        Dim x As Integer

        ' Returning here, before the ReDim, leaves whatever DWDevices held from an earlier call
        ' untouched.
        If ListView1.selecteditems.Count = 0 Then Exit Sub

        ' lrg starts at the last slot and counts down, so rows fill the array from its end. With
        ' selected indices 2, 5 and 7 visited in that order, DWDevices becomes row 7, row 5, row
        ' 2, and slot 0 holds the last row visited.
        ReDim DWMod.DWDevices(ListView1.selecteditems.Count - 1)
        lrg = ListView1.selecteditems.Count - 1
        Dim svcnamelist() As String


        Try
            Select Case ReportType.ToUpper
                Case "DISK INFORMATION"
                    ReDim svcnamelist(ListView1.selecteditems.Count - 1)

                    ' x is declared outside the loop, so after Next it still holds the last
                    ' visited index. The parm1 line below therefore reads that row, which is the
                    ' same row stored in DWDevices(0).
                    For Each x In ListView1.SelectedIndices
                        DWMod.DWDevices(lrg) = ListView1.Items(x).Text
                        svcnamelist(lrg) = ListView1.Items(x).Text
                        lrg = lrg - 1
                    Next


                    DEVWatch_Default_Parms.service = "DISKMONITOR"
                    ' Only the last visited row supplies column 1. With several rows selected, the
                    ' other rows' column 1 values are not passed on.
                    DEVWatch_Default_Parms.parm1 = ListView1.Items(x).SubItems(1).Text
                    DEVWatch_Default_Parms.parm2 = String.Empty
                    DEVWatch_Default_Parms.parm3 = String.Empty
                    DEVWatch_Default_Parms.usedefault = True
                    ' At this point the count is at least one, because an empty selection returned
                    ' earlier. So the Else path means two or more devices.
                    If DWDevices.Length = 1 Then
                        Dim tmpfrm As New frmDWAdd
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    Else
                        Dim tmpfrm As New frmDWAddMulti
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    End If
                Case "EVENTLOG"
                    For Each x In ListView1.SelectedIndices
                        ' Here the device name comes from the column named "Computer" through
                        ' GetColumnData, not from the item's own text as in the other branches.
                        DWMod.DWDevices(lrg) = GetColumnData("Computer", x)
                        lrg = lrg - 1
                    Next
                    DEVWatch_Default_Parms.service = "EVENTLOGS"
                    ' parm1 and parm2 come from columns 1 and 2 of the last visited row only.
                    DEVWatch_Default_Parms.parm1 = ListView1.Items(x).SubItems(1).Text
                    DEVWatch_Default_Parms.parm2 = ListView1.Items(x).SubItems(2).Text
                    DEVWatch_Default_Parms.parm3 = String.Empty
                    DEVWatch_Default_Parms.usedefault = True
                    If DWDevices.Length = 1 Then
                        Dim tmpfrm As New frmDWAdd
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    Else
                        Dim tmpfrm As New frmDWAddMulti
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    End If

                Case "CONNECTIONINFORMATION"

                    For Each x In ListView1.SelectedIndices
                        DWMod.DWDevices(lrg) = ListView1.Items(x).Text
                        lrg = lrg - 1
                    Next
                    ' Connection entries carry only device names, so all three parameters are
                    ' cleared.
                    DEVWatch_Default_Parms.service = "CONNECTIONS"
                    DEVWatch_Default_Parms.parm1 = String.Empty
                    DEVWatch_Default_Parms.parm2 = String.Empty
                    DEVWatch_Default_Parms.parm3 = String.Empty
                    DEVWatch_Default_Parms.usedefault = True
                    If DWDevices.Length = 1 Then
                        Dim tmpfrm As New frmDWAdd
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    Else
                        Dim tmpfrm As New frmDWAddMulti
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    End If

                ' A Case with no statements does nothing, and VB Case blocks never fall through,
                ' so these report types open no dialog.
                Case "SHARE INFORMATION"

                Case "CPU UTILIZATION"
                    ReDim svcnamelist(ListView1.selecteditems.Count - 1)

                    For Each x In ListView1.SelectedIndices
                        DWMod.DWDevices(lrg) = ListView1.Items(x).Text
                        svcnamelist(lrg) = ListView1.Items(x).SubItems(1).Text
                        lrg = lrg - 1
                    Next
                    DEVWatch_Default_Parms.service = "CPU UTILIZATION"
                    DEVWatch_Default_Parms.parm1 = String.Empty
                    DEVWatch_Default_Parms.parm2 = String.Empty
                    DEVWatch_Default_Parms.parm3 = String.Empty
                    DEVWatch_Default_Parms.usedefault = True
                    If DWDevices.Length = 1 Then
                        Dim tmpfrm As New frmDWAdd
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    Else
                        Dim tmpfrm As New frmDWAddMulti
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    End If
                Case "IIS"
                    ReDim svcnamelist(ListView1.selecteditems.Count - 1)

                    Dim tmps As String
                    Dim Idx As Integer
                    For Each x In ListView1.SelectedIndices
                        tmps = ListView1.Items(x).SubItems(2).Text
                        Idx = InStr(tmps, ":")
                        If Idx > 0 Then
                            tmps = Mid(tmps, Idx, tmps.Length)
                        End If
                        DWMod.DWDevices(lrg) = ListView1.Items(x).Text & tmps
                        ' Column 1 goes into svcnamelist at the same slot as the device, following
                        ' the same reverse order.
                        svcnamelist(lrg) = ListView1.Items(x).SubItems(1).Text
                        lrg = lrg - 1
                    Next
                    DEVWatch_Default_Parms.service = "HTTPGET"
                    DEVWatch_Default_Parms.parm1 = "/"
                    DEVWatch_Default_Parms.parm2 = String.Empty
                    DEVWatch_Default_Parms.parm3 = String.Empty
                    DEVWatch_Default_Parms.usedefault = True
                    If DWDevices.Length = 1 Then
                        Dim tmpfrm As New frmDWAdd
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    Else
                        Dim tmpfrm As New frmDWAddMulti
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    End If

                Case "LOGGEDONLOCALLY"
                    ReDim svcnamelist(ListView1.selecteditems.Count - 1)

                    For Each x In ListView1.SelectedIndices
                        DWMod.DWDevices(lrg) = ListView1.Items(x).Text
                        svcnamelist(lrg) = ListView1.Items(x).SubItems(1).Text
                        lrg = lrg - 1
                    Next
                    DEVWatch_Default_Parms.service = "LOGGED ON LOCALLY"
                    DEVWatch_Default_Parms.parm1 = String.Empty
                    DEVWatch_Default_Parms.parm2 = String.Empty
                    DEVWatch_Default_Parms.parm3 = String.Empty
                    DEVWatch_Default_Parms.usedefault = True
                    If DWDevices.Length = 1 Then
                        Dim tmpfrm As New frmDWAdd
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    Else
                        Dim tmpfrm As New frmDWAddMulti
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    End If

                Case "NETWORKINFORMATION"

                Case "FILESECURITY"

                Case "OPENFILES"
                    ReDim svcnamelist(ListView1.selecteditems.Count - 1)
                    For Each x In ListView1.SelectedIndices
                        DWMod.DWDevices(lrg) = ListView1.Items(x).Text
                        svcnamelist(lrg) = ListView1.Items(x).SubItems(1).Text
                        lrg = lrg - 1
                    Next
                    DEVWatch_Default_Parms.service = "OPEN FILES"
                    DEVWatch_Default_Parms.parm1 = String.Empty
                    DEVWatch_Default_Parms.parm2 = String.Empty
                    DEVWatch_Default_Parms.parm3 = String.Empty
                    DEVWatch_Default_Parms.usedefault = True
                    If DWDevices.Length = 1 Then
                        Dim tmpfrm As New frmDWAdd
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    Else
                        Dim tmpfrm As New frmDWAddMulti
                        If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        End If
                    End If
                Case "INSTALLEDAPPS"



                Case "SERVICES"
                    Try
                        ' Without an As clause and with Option Strict Off, svcnm is an Object
                        ' array. Its slots line up with DWDevices because both are indexed by lrg.
                        Dim svcnm(ListView1.selecteditems.Count - 1)
                        For Each x In ListView1.SelectedIndices
                            DWMod.DWDevices(lrg) = ListView1.Items(x).Text
                            svcnm(lrg) = ListView1.Items(x).SubItems(1).Text
                            lrg = lrg - 1
                        Next
                        DEVWatch_Default_Parms.service = "SERVICEMONITOR"
                        ' svcnm(0) is the service name of the last visited row. It is what the
                        ' single-device dialog receives as parm1.
                        DEVWatch_Default_Parms.parm1 = svcnm(0)
                        DEVWatch_Default_Parms.parm2 = String.Empty
                        DEVWatch_Default_Parms.parm3 = String.Empty
                        DEVWatch_Default_Parms.usedefault = True
                        If DWDevices.Length = 1 Then
                            Dim tmpfrm As New frmDWAdd
                            If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then
                            End If
                        Else
                            Dim tmpfrm As New frmDWAddMulti
                            ' Each entry gets its own name appended, for example "SRV1" with
                            ' service "Spooler" becomes "SRV1/Spooler". This must happen before
                            ' ShowDialog, and parm1 is then cleared because the names now travel
                            ' inside the device entries.
                            For i As Integer = 0 To DWDevices.Length - 1
                                DWMod.DWDevices(i) = DWMod.DWDevices(i) + "/" & svcnm(i)
                            Next

                            DEVWatch_Default_Parms.parm1 = String.Empty
                            If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then
                            End If
                        End If
                    Catch ex As Exception
                        ' A failure inside this branch is reported here and does not reach the
                        ' outer handler. The same text is used in the processes and file branches.
                        MsgBox("Error adding processes " & ex.Message)
                    End Try
                Case "PROCESSES"
                    Try
                        ' Same pattern as the services branch, with process names from column 1
                        ' taking the place of service names.
                        Dim prnm(ListView1.selecteditems.Count - 1)
                        For Each x In ListView1.SelectedIndices
                            DWMod.DWDevices(lrg) = ListView1.Items(x).Text
                            prnm(lrg) = ListView1.Items(x).SubItems(1).Text
                            lrg = lrg - 1
                        Next
                        DEVWatch_Default_Parms.service = "PROCESSMONITOR"
                        DEVWatch_Default_Parms.parm1 = prnm(0)
                        DEVWatch_Default_Parms.parm2 = String.Empty
                        DEVWatch_Default_Parms.parm3 = String.Empty
                        DEVWatch_Default_Parms.usedefault = True
                        If DWDevices.Length = 1 Then
                            Dim tmpfrm As New frmDWAdd
                            If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then
                            End If
                        Else
                            Dim tmpfrm As New frmDWAddMulti
                            For i As Integer = 0 To DWDevices.Length - 1
                                ' For example, "SRV1" with process "app.exe" becomes
                                ' "SRV1/app.exe" before the multi-device dialog opens.
                                DWMod.DWDevices(i) = DWMod.DWDevices(i) + "/" & prnm(i)
                            Next

                            DEVWatch_Default_Parms.parm1 = String.Empty
                            If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then
                            End If
                        End If
                    Catch ex As Exception
                        MsgBox("Error adding processes " & ex.Message)
                    End Try
                ' These empty Cases do nothing. They do not run the FILEPROPERTIES code that
                ' follows, because VB Cases never fall through.
                Case "SCHEDULEDJOBS"
                Case "REMOTETIME"
                Case "DISPLAYHOTFIX"
                ' Select Case runs only the first matching Case. FILESECURITY is matched by the
                ' empty branch earlier, so this line is never reached.
                Case "FILESECURITY"
                Case "FILEPROPERTIES"
                    Try
                        ' Column 1 is stored exactly as shown in the list, so full paths are used
                        ' here.
                        Dim filenm(ListView1.selecteditems.Count - 1)
                        For Each x In ListView1.SelectedIndices
                            DWMod.DWDevices(lrg) = ListView1.Items(x).Text
                            filenm(lrg) = ListView1.Items(x).SubItems(1).Text
                            lrg = lrg - 1
                        Next
                        ' FILEPROPERTIES and FILECONTENT both create "FILE MODIFIED" entries. They
                        ' differ only in how the path is trimmed.
                        DEVWatch_Default_Parms.service = "FILE MODIFIED"
                        DEVWatch_Default_Parms.parm1 = filenm(0)
                        DEVWatch_Default_Parms.parm2 = String.Empty
                        DEVWatch_Default_Parms.parm3 = String.Empty
                        DEVWatch_Default_Parms.usedefault = True
                        If DWDevices.Length = 1 Then
                            Dim tmpfrm As New frmDWAdd
                            If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then
                            End If
                        Else
                            Dim tmpfrm As New frmDWAddMulti
                            For i As Integer = 0 To DWDevices.Length - 1
                                DWMod.DWDevices(i) = DWMod.DWDevices(i) + "/" & filenm(i)
                            Next
                            DEVWatch_Default_Parms.parm1 = String.Empty
                            If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then
                            End If
                        End If
                    Catch ex As Exception
                        MsgBox("Error adding processes " & ex.Message)
                    End Try
                Case "FILECONTENT"
                    Try
                        Dim filenm(ListView1.selecteditems.Count - 1)
                        Dim flnm As String
                        Dim pos As Integer
                        For Each x In ListView1.SelectedIndices
                            DWMod.DWDevices(lrg) = ListView1.Items(x).Text
                            flnm = ListView1.Items(x).SubItems(1).Text
                            ' The search starts at position 3, so the leading characters are
                            ' skipped and the first backslash after them is found. "C:\logs\a.txt"
                            ' gives pos 3 and keeps "logs\a.txt". "\\srv1\c$\a.txt" gives pos 7
                            ' and keeps "c$\a.txt". A path with no backslash from position 3
                            ' onward is kept whole.
                            pos = InStr(3, flnm, "\")
                            If pos > 0 Then
                                filenm(lrg) = Mid(flnm, pos + 1, flnm.Length)
                            Else
                                filenm(lrg) = ListView1.Items(x).SubItems(1).Text
                            End If
                            lrg = lrg - 1
                        Next
                        DEVWatch_Default_Parms.service = "FILE MODIFIED"
                        DEVWatch_Default_Parms.parm1 = filenm(0)
                        DEVWatch_Default_Parms.parm2 = String.Empty
                        DEVWatch_Default_Parms.parm3 = String.Empty
                        DEVWatch_Default_Parms.usedefault = True
                        If DWDevices.Length = 1 Then
                            Dim tmpfrm As New frmDWAdd
                            If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then
                            End If
                        Else
                            Dim tmpfrm As New frmDWAddMulti
                            For i As Integer = 0 To DWDevices.Length - 1
                                DWMod.DWDevices(i) = DWMod.DWDevices(i) + "/" & filenm(i)
                            Next
                            DEVWatch_Default_Parms.parm1 = String.Empty
                            If tmpfrm.showdialog(Me) = System.Windows.Forms.DialogResult.OK Then
                            End If
                        End If
                    Catch ex As Exception
                        MsgBox("Error adding processes " & ex.Message)
                    End Try
                Case "SEARCHFORHOTFIX"

            End Select
        Catch ex As Exception
            ' Reports any failure not caught by a branch's own handler, then leaves. Any dialog
            ' not yet shown is skipped, but DWDevices keeps whatever names were already written.
            MsgBox("SendtoDW warning " & ex.Message)
            Exit Sub
        End Try
    End Sub
    Private Sub saveopts_file_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles saveopts_file.Click
        ' Opened modally and owned by this form. Nothing is read back from it here.
        Dim ofrm As New frmSaveSet
        ofrm.ShowDialog(Me)
    End Sub

    Public Sub GetToolsList()
        Dim mytoolstbl As DataTable
        Dim fillname As String
        Dim i As Integer
        Dim T As Integer = 0
        Dim MyToolsDB As String
        ' No separator is inserted, so DefDir must already end with one for the path to point
        ' inside that folder.
        MyToolsDB = DefDir & "MyTools.ini"

        ' Clearing first means repeated calls never duplicate tool entries. The manage item is
        ' added before the file check, so it stays as the first item even when the file is missing
        ' or unreadable.
        mytools_main.MenuItems.Clear()
        mytools_main.MenuItems.Add("&Manage my tools", AddressOf MgMytools_Click)

        Dim x As String
        Dim ToolNM As String
        Dim ReadL As String
        Dim fs As fileStream
        Dim s() As String
        Dim ToolScope As String
        Dim ToolCMD As String
        Dim Pos As Integer
        Dim vartmp As String
        Dim AddToolIII As Boolean
        Dim SR As System.IO.StreamReader = Nothing
        Try
            ' With no file, the menu keeps only the manage item.
            If (System.IO.File.Exists(MyToolsDB)) Then
            Else
                Exit Sub
            End If

            SR = New System.IO.StreamReader(MyToolsDB)

            ReadL = SR.ReadLine
            While Not ReadL Is Nothing
                ' Each line holds tab-separated KEY=value fields. For example,
                ' "NAME=Ping<Tab>CMD=ping<Tab>SCOPE=Devices" sets ToolNM to "Ping" and ToolScope
                ' to "Devices", so a "Ping" item is added.
                s = ReadL.Split(ControlChars.Tab)
                ' The three values are reset for every line, so a field missing from one line
                ' never inherits the previous line's value.
                ToolScope = String.Empty
                ToolCMD = String.Empty
                ToolNM = String.Empty
                For i = 0 To s.Length - 1
                    ' A field with no "=" (a blank line included) gives Pos 0 and an empty key, so
                    ' it is skipped.
                    Pos = InStr(s(i).ToUpper, "=")
                    ' When Pos is 0, Pos - 1 is -1, and a negative length would make Mid throw.
                    ' Math.Max turns it into an empty key instead.
                    vartmp = Mid(s(i), 1, Math.Max(Pos - 1, 0))
                    Select Case vartmp.ToUpper
                        Case "NAME"
                            ' The value is everything after the first "=", so "CMD=a=b" gives
                            ' "a=b". Keys match in any case, and a key repeated on one line keeps
                            ' its last value.
                            ToolNM = Mid(s(i), Pos + 1, s(i).Length)
                        Case "CMD"
                            ToolCMD = Mid(s(i), Pos + 1, s(i).Length)
                        Case "SCOPE"
                            ToolScope = Mid(s(i), Pos + 1, s(i).Length)
                    End Select
                Next i

                ' A tool is shown when its scope is empty or missing, or is "ALL" or "DEVICES" in
                ' any case. Any other scope leaves the line out of this menu.
                AddToolIII = False
                If ToolScope Is Nothing Then
                    AddToolIII = True
                ElseIf ToolScope.Length = 0 Then
                    AddToolIII = True
                ElseIf ToolScope.ToUpper = "ALL" Or ToolScope.ToUpper = "DEVICES" Then
                    AddToolIII = True
                End If

                ' And evaluates both sides. ReadL is never Nothing inside the loop, so the Trim
                ' call is always made on a real string.
                If AddToolIII = True And ReadL.Trim.Length > 0 Then
                    ' Every tool item shares the RunMyTools handler. A line without NAME still
                    ' adds an item, with empty text, when its scope allows it. A blank line
                    ' adds none.
                    mytools_main.MenuItems.Add(ToolNM, AddressOf RunMyTools)
                End If

                ReadL = SR.ReadLine
            End While
            ' Closes the reader on the normal path. The catch block closes it on the error path,
            ' since there is no Finally.
            SR.Close()

        Catch ex As Exception
            ' SR stays Nothing if the open itself failed, so the check avoids calling Close on no
            ' object.
            If SR IsNot Nothing Then SR.Close()
            MsgBox("An error occurred reading MyTools.ini.  " & ex.Message)
            ' The same text is shown to the user and also passed to ZAddtolog. Menu items added
            ' before the failure stay in the menu.
            ZAddtolog("An error occurred reading MyTools.ini.  " & ex.Message)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Creates a new DBICMP on each call and returns the result of its resolveip property unchanged.
    ''' </summary>
    Private Function ResolveIP(ByVal Devname As String) As String
        Dim DBID = New DBICMP
        Dim ipadds As String

        ipadds = DBID.resolveip(Devname)
        ' This only drops the local reference. The result is already held in ipadds.
        DBID = Nothing
        Return ipadds
    End Function

End Class
