' Lets the user pick the targets of a detailed query: devices from the main form's list, or
' workgroups and domains for the domain user and group queries. For event-log queries it also
' picks the logs, event types and day range, plus optional where conditions. The constructor runs
' FrmInit, which fills the left list (ListView1) with candidates and puts rows already selected on
' the main form into the right list (ListView2). The add and remove handlers move rows between the
' two lists, and a filter change rebuilds the left list through SelectionChanged and GetFromList.
' Conditions typed via bnAdd_Click are parsed back by GetSearchParms2, and OK writes the choices
' to the registry, GLobals.SearchStuff and GLobals.GlobalCollection before closing with
' DialogResult OK.
Option Strict Off
Option Explicit On

Public Class frmDetailedQuery3

    ''' <summary>
    ''' FrmInit runs here, before the Load event, so both lists and the where-field list are filled
    ''' as soon as the form object is created.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The title is the query name in GLobals.DetailedQuery, and FrmInit branches on that same
        ' value, so it has to be set before this form is constructed.
        Me.Text = GLobals.DetailedQuery
        FrmInit()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Refills the day-range list on every load; the chosen text is later copied verbatim into
    ''' OtherParameters(2), so whatever reads it sees exactly these strings, for example "30 Days"
    ''' or "All Events".
    ''' </summary>
    Private Sub frmDetailedQuery3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = GLobals.DetailedQuery

        cbdaysback.Items.Clear()
        cbdaysback.Items.Add(New String("1 Day"))
        cbdaysback.Items.Add(New String("2 Days"))
        cbdaysback.Items.Add(New String("3 Days"))
        cbdaysback.Items.Add(New String("7 Days"))
        cbdaysback.Items.Add(New String("30 Days"))
        cbdaysback.Items.Add(New String("60 Days"))
        cbdaysback.Items.Add(New String("180 Days"))
        cbdaysback.Items.Add(New String("365 Days"))
        cbdaysback.Items.Add(New String("All Events"))
        ' The default is set by text and matches the first item added above.
        cbdaysback.Text = "1 Day"
    End Sub
#Region " Global Variable declarations "
    ''' <summary>
    ''' Placeholder child that GetSubFolders adds under each new tree node, so the node shows an
    ''' expander before its real children are listed.
    ''' </summary>
    Private DUMMY As Object = "_DUMMY"
    Private Initialized As Boolean = False
    ''' <summary>
    ''' Snapshot of GLobals.SearchStuff taken in FrmInit.
    ''' </summary>
    Private SearchParms As GLobals.SearchParameters
    ''' <summary>
    ''' Declared WithEvents so each ShowData event raised while GetColumnsFor runs reaches
    ''' fillcombobox_ShowData, which appends one field name to Where1.
    ''' </summary>
    Public WithEvents FillComboBox As GetReportColumns
    Private SelDeviceList As Queue = New Queue
    ''' <summary>
    ''' Set by FrmInit from the query name: True only for "DOMAIN USERS" and "DOMAINGROUPS", where
    ''' the left list holds workgroups and domains instead of devices. SelectionChanged,
    ''' RefreshAllDevs and GetFromList all branch on it.
    ''' </summary>
    Private DoingDomains As Boolean = False
#End Region
#Region " Private Sub ShowDomainTypes() Gets domains and puts them in drop down list"
    ''' <summary>
    ''' "All" is added first on purpose: SelectionChanged in domain mode only rebuilds when
    ''' SelectedIndex is 0, and GetFromList treats the text "ALL" as no domain filter. AD domains
    ''' are shown by FQDN after passing through GLobals.FixName, so they match the names used in the
    ''' other lists.
    ''' </summary>
    Private Sub ShowDomainTypes()
        ddbDomains.Items.Clear()
        ddbDevices.Items.Clear()
        ddbDomains.Items.Add("All")
        Dim sstr As String
        Dim i As Integer
        For i = 0 To GLobals.Win_WorkGroups.Count - 1
            sstr = GLobals.Win_WorkGroups(i).Name
            ddbDomains.Items.Add(New String(sstr))
        Next
        For i = 0 To GLobals.NT_DomainList.Count - 1
            sstr = GLobals.NT_DomainList(i).Name
            ddbDomains.Items.Add(New String(sstr))
        Next
        Dim adDevs As New ADDevClass

        For i = 0 To GLobals.AD_DomainList.Count - 1
            ddbDomains.Items().Add(GLobals.FixName(adDevs.GetDomainFQDN(GLobals.AD_DomainList(i).Name)))
        Next
        If ddbDomains.Items.Count > 0 Then
            ' Selecting the first entry by text can raise SelectedIndexChanged, which runs
            ' SelectionChanged and rebuilds ListView1 from the filters.
            ddbDomains.Text = ddbDomains.Items(0)
        End If
        ' Each label added here has a matching Case in SelectionChanged, which turns it into one
        ' or more device-type strings for GetFromList.
        ddbDevices.Items.Clear()
        ddbDevices.Items.Add(New String("All"))
        ddbDevices.Items.Add(New String("Workstations"))
        ddbDevices.Items.Add(New String("Domain Controllers"))
        ddbDevices.Items.Add(New String("Non Domain Controllers"))
        ddbDevices.Items.Add(New String("Servers"))
        ddbDevices.Items.Add(New String("NON Windows"))
        ddbDevices.Items.Add(New String("Windows"))
        ' "All" is the default, so the first rebuild pulls every device type.
        ddbDevices.Text = ddbDevices.Items(0)

    End Sub
#End Region
    ''' <summary>
    ''' Rebuilds the left list the same way SelectionChanged does, but maps the device-type label
    ''' through an If chain. It then drops every row whose name is already in the right list, so a
    ''' name is never offered on both sides.
    ''' </summary>
    Private Sub RefreshAllDevs()
        ListView1.Items.Clear()
        Dim i, j As Integer
        If DoingDomains Then
            Dim sarray(1) As String
            Dim itm As ListViewItem
            ' In domain mode only index 0 ("All") refills the list; any other selection leaves
            ' ListView1 empty after the clear above.
            Select Case ddbDomains.SelectedIndex
                Case 0
                    Dim itm1 As ListViewItem

                    ListView1.Items.Clear()
                    For i = 0 To GLobals.Win_WorkGroups.Count - 1
                        sarray(0) = GLobals.Win_WorkGroups(i).Name
                        sarray(1) = "Workgroup"
                        itm = New ListViewItem(sarray)
                        ListView1.Items.Add(itm)
                    Next
                    For i = 0 To GLobals.NT_DomainList.Count - 1
                        sarray(0) = GLobals.NT_DomainList(i).Name
                        sarray(1) = "NT Domain"
                        itm1 = New ListViewItem(sarray)
                        ListView1.Items.Add(itm1)
                    Next
                    Dim adDevs As New ADDevClass
                    For i = 0 To GLobals.AD_DomainList.Count - 1
                        sarray(0) = GLobals.FixName(adDevs.GetDomainFQDN(GLobals.AD_DomainList(i).Name))
                        sarray(1) = "AD"
                        itm1 = New ListViewItem(sarray)
                        ListView1.Items.Add(itm1)
                    Next
                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = ddbDomains.Items(0)
                    End If
                Case Else
            End Select

        Else
            Dim T As String
            T = ddbDevices.Text

            If T = "All" Then
                GetFromList("DC")
                GetFromList("PDC")
                GetFromList("BDC")
                GetFromList("SERVER")
                GetFromList("Workstation")
                GetFromList("Windows")
            ElseIf T = "Workstations" Then
                GetFromList("WORKSTATION")
            ElseIf T = "Primary Domain Controllers" Then
                GetFromList("DC")
                GetFromList("PDC")
            ElseIf T = "Backup Domain Controllers" Then
                GetFromList("BDC")
            ElseIf T = "Non Domain Controllers" Then
                GetFromList("SERVER")
            ElseIf T = "All NT Type Devices" Then
                GetFromList("DC")
                GetFromList("PDC")
                GetFromList("BDC")
                GetFromList("SERVER")
                GetFromList("Workstation")
            ElseIf T = "NON Windows" Then
                GetFromList("NON WINDOWS")
            ElseIf T = "Windows Devices" Then
                GetFromList("WINDOWS")
            ElseIf T = "Servers" Then
                GetFromList("SERVER")
            End If
        End If

        ' The inner loop runs backwards so RemoveAt(j) only shifts rows already checked. Example:
        ' left [A,B,A] and right [A] gives j=2 removed, j=1 kept, j=0 removed, leaving [B]; every
        ' duplicate is removed because there is no Exit For.
        For i = 0 To ListView2.Items.Count - 1
            For j = ListView1.Items.Count - 1 To 0 Step -1
                If ListView1.Items(j).Text = ListView2.Items(i).Text Then
                    ListView1.Items.RemoveAt(j)

                End If
            Next
        Next
    End Sub
#Region " Private Sub GetFromList(ByVal S As String)  Gets domain devices from main listview matching type requested"
    ''' <summary>
    ''' Appends to ListView1 each main-form row whose column 1 (device type) equals S, ignoring
    ''' case. Outside domain mode the row's column 2 (domain) must also equal the domain filter, or
    ''' the filter must be "All". Callers clear ListView1 first and then call this once per type
    ''' string, so the results of several calls add up. When the main list is empty it returns at
    ''' once, and in domain mode it adds nothing.
    ''' </summary>
    Private Sub GetFromList(ByVal S As String)
        If LANBmain.MainForm.ListView1.Items.Count = 0 Then
            Return
        End If
        Dim aLong As Integer
        Dim showprogress As Boolean
        ' The progress bar is shown only for lists over 200 rows; its maximum is the row count,
        ' and it is hidden again after the scan.
        If LANBmain.MainForm.ListView1.Items.Count > 200 Then showprogress = True Else showprogress = False
        If showprogress Then
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = LANBmain.MainForm.ListView1.Items.Count
            ProgressBar1.Visible = True
        End If
        For aLong = 0 To LANBmain.MainForm.ListView1.Items.Count - 1
            If showprogress Then ProgressBar1.Value = aLong
            LANBmain.DoEvents()
            ' Both sides are upper-cased, so a caller passing "Server" matches rows typed
            ' "SERVER". Rows need a third column, because the domain test below reads SubItems(2).
            If LANBmain.MainForm.ListView1.Items(aLong).SubItems(1).Text.ToUpper = S.ToUpper Then
                If Not DoingDomains Then
                    If LANBmain.MainForm.ListView1.Items(aLong).SubItems(2).Text.ToUpper = ddbDomains.Text.ToUpper Or ddbDomains.Text.ToUpper = "ALL" Then
                        Dim SA(1) As String
                        SA(0) = LANBmain.MainForm.ListView1.Items(aLong).Text
                        SA(1) = LANBmain.MainForm.ListView1.Items(aLong).SubItems(1).Text
                        Dim itm As ListViewItem
                        itm = New ListViewItem(SA)
                        ListView1.Items.Add(itm)
                    End If
                End If
            End If
        Next

        If showprogress Then
            ProgressBar1.Visible = False
        End If
    End Sub
#End Region
#Region "Private Sub FrmInit() Initialize the form"
    ''' <summary>
    ''' Prepares the form for the query named in GLobals.DetailedQuery. For "EVENTLOG" it shows the
    ''' log checklist and the five event-type boxes, restoring their state from registry values
    ''' EVParm1 and EVParm2 that bnOk_Click writes. It then sets DoingDomains, fills the two lists,
    ''' fills the filter and operator drop-downs, and loads the where-field names.
    ''' </summary>
    Private Sub FrmInit()
        Initialized = True
        ListView1.Items.Clear()
        ListView2.Items.Clear()
        If GLobals.DetailedQuery.ToUpper = "EVENTLOG" Then
            cberror.Visible = True
            cbauds.Visible = True
            cbaudf.Visible = True
            cbinfo.Visible = True
            cbwarning.Visible = True
            Dim stemp As String
            Dim adoit, wdoit, ddoit, sddoit, dsdoit, frsdoit As Boolean
            ' EVParm1 holds the digits of the checked log positions. For example "02" checks
            ' System and Security. InStr returns the match position, and any non-zero value counts
            ' as True here because Option Strict is Off.
            stemp = GLobals.ReadRegValue(GLobals.AppRegParmPath, "EVParm1")
            If InStr(stemp, "0") Then adoit = True Else adoit = False
            If InStr(stemp, "1") Then wdoit = True Else wdoit = False
            If InStr(stemp, "2") Then ddoit = True Else ddoit = False
            If InStr(stemp, "3") Then sddoit = True Else sddoit = False
            If InStr(stemp, "4") Then dsdoit = True Else dsdoit = False
            If InStr(stemp, "5") Then frsdoit = True Else frsdoit = False
            ' The item order must stay System=0 through File Replication Service=5, because
            ' bnOk_Click saves CheckedIndices positions as these digits.
            ddbevlog.Items.Add(New String("System"), adoit)
            ddbevlog.Items.Add(New String("Application"), wdoit)
            ddbevlog.Items.Add(New String("Security"), ddoit)
            ddbevlog.Items.Add(New String("DNS Server"), sddoit)
            ddbevlog.Items.Add(New String("Directory Service"), dsdoit)
            ddbevlog.Items.Add(New String("File Replication Service"), frsdoit)
            ddbevlog.Text = ddbevlog.Items(0)
            ddbevlog.Visible = True
            ' EVParm2 digits map 0 error, 1 warning, 2 information, 3 audit success and 4 audit
            ' failure, the same order bnOk_Click writes them. For example "03" checks error and
            ' audit success.
            stemp = GLobals.ReadRegValue(GLobals.AppRegParmPath, "EVParm2")

            If InStr(stemp, "0") Then cberror.Checked = True Else cberror.Checked = False
            If InStr(stemp, "1") Then cbwarning.Checked = True Else cbwarning.Checked = False
            If InStr(stemp, "2") Then cbinfo.Checked = True Else cbinfo.Checked = False
            If InStr(stemp, "3") Then cbauds.Checked = True Else cbauds.Checked = False
            If InStr(stemp, "4") Then cbaudf.Checked = True Else cbaudf.Checked = False
        Else
            cberror.Visible = False
            cbauds.Visible = False
            cbaudf.Visible = False
            cbinfo.Visible = False
            cbwarning.Visible = False
            ddbevlog.Visible = False
        End If
        ' Only these two upper-cased query names switch the form to domain mode; every other query
        ' works on devices.
        Select Case GLobals.DetailedQuery.ToUpper
            Case "DOMAIN USERS", "DOMAINGROUPS"

                DoingDomains = True
            Case Else
                DoingDomains = False

        End Select

        Dim itm As ListViewItem
        Dim sarray(1) As String

        ' In domain mode each row is a name plus its kind: "Workgroup", "NT Domain" or "AD".
        If DoingDomains Then
            Dim itm1 As ListViewItem
            ListView1.Items.Clear()
            Dim i As Integer
            For i = 0 To GLobals.Win_WorkGroups.Count - 1
                sarray(0) = GLobals.Win_WorkGroups(i).Name
                sarray(1) = "Workgroup"
                itm = New ListViewItem(sarray)
                ListView1.Items.Add(itm)
            Next
            For i = 0 To GLobals.NT_DomainList.Count - 1
                sarray(0) = GLobals.NT_DomainList(i).Name
                sarray(1) = "NT Domain"
                itm1 = New ListViewItem(sarray)
                ListView1.Items.Add(itm1)
            Next
            Dim adDevs As New ADDevClass
            For i = 0 To GLobals.AD_DomainList.Count - 1
                sarray(0) = GLobals.FixName(adDevs.GetDomainFQDN(GLobals.AD_DomainList(i).Name))
                sarray(1) = "AD"
                itm1 = New ListViewItem(sarray)
                ListView1.Items.Add(itm1)
            Next


            ' The domain and device-type filters are disabled because the domain list is not
            ' narrowed by either of them.
            ddbDomains.Enabled = False
            ddbDevices.Enabled = False
        Else
            Dim aLong As Integer

            ' In device mode every main-form row is copied as name and type. Rows selected on the
            ' main form go straight into the right list, so they start out as query targets.
            For aLong = 0 To LANBmain.MainForm.ListView1.Items.Count - 1
                sarray(0) = LANBmain.MainForm.ListView1.Items(aLong).Text
                sarray(1) = LANBmain.MainForm.ListView1.Items(aLong).SubItems(1).Text
                Dim itm1 As ListViewItem
                itm1 = New ListViewItem(sarray)

                If LANBmain.MainForm.ListView1.Items(aLong).Selected Then
                    ListView2.Items.Add(itm1)
                Else
                    ListView1.Items.Add(itm1)
                End If
            Next
        End If

        SearchParms = GLobals.SearchStuff

        ' The filter drop-downs are filled after the candidate lists. If selecting their defaults
        ' raises SelectedIndexChanged, SelectionChanged rebuilds ListView1 from the filters and
        ' drops the names already in ListView2.
        ShowDomainTypes()
        ' These operator texts are written verbatim into condition lines by bnAdd_Click and come
        ' back as op1 from GetSearchParms2, so any reader of op1 sees exactly these strings.
        Whereopts.Items.Clear()
        Whereopts.Items.Add(New String("Equals"))
        Whereopts.Items.Add(New String("Not equal to"))
        Whereopts.Items.Add(New String("Contains"))
        Whereopts.Items.Add(New String("Does not contain"))
        Whereopts.Items.Add(New String("is greater than"))
        Whereopts.Items.Add(New String("is less then"))
        Whereopts.Items.Add(New String("Begins with"))
        Whereopts.Items.Add(New String("ends with"))
        Whereopts.Items.Add(New String("is blank"))
        Whereopts.Items.Add(New String("is not blank"))
        Whereopts.Text = Whereopts.Items(0)
        ' GetColumnsFor fills Where1 through ShowData events. On a False result a message is shown
        ' and the form stays open, with whatever fields arrived so far.
        FillComboBox = New GetReportColumns
        Where1.Items.Clear()
        If FillComboBox.GetColumnsFor(GLobals.DetailedQuery.ToUpper) = False Then
            MsgBox("Unable To Get Report Fields for " & GLobals.DetailedQuery)
            ' Jumps to the label at the end of the method; nothing else follows this check.
            GoTo x
        End If

x:
    End Sub
#End Region
    ''' <summary>
    ''' Entries are appended in event order, and that order fixes the indexes GetDropDownIndex
    ''' returns.
    ''' </summary>
    Private Sub fillcombobox_ShowData(ByVal valdata As Object) Handles FillComboBox.ShowData
        Where1.Items.Add(valdata)
    End Sub

#Region " Private Sub lvAddtoSelected() Adds selected items to the right list view "
    ''' <summary>
    ''' Moves the selected left rows to the right list. Indexes are copied first because removing
    ''' rows changes SelectedIndices, and they are handled from the highest down so each removal
    ''' leaves lower indexes still valid. Example: with [A,B,C,D] and B and D selected, D goes
    ''' first, then B, leaving [A,C]. A name already on the right is not added twice but is still
    ''' removed from the left, and any exception ends the move silently.
    ''' </summary>
    Private Sub lvAddtoSelected()
        Dim x As Integer
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Try
            Dim indices As Integer = 0
            Dim indexAr(ListView1.SelectedIndices.Count - 1), cntr As Integer
            Dim y As Integer
            Dim itm As ListViewItem
            Dim expand As Boolean
            Dim s(1) As String
            For Each y In ListView1.SelectedIndices
                indexAr(indices) = y
                indices = indices + 1
            Next
            For cntr = indexAr.Length - 1 To 0 Step -1
                expand = False
                For x = ListView2.Items.Count - 1 To 0 Step -1

                    ' Guards the stored index against the current length of ListView1 before
                    ' reading that row.
                    If indexAr(cntr) < ListView1.Items.Count Then
                        If ListView2.Items(x).Text = ListView1.Items(indexAr(cntr)).Text Then

                            expand = True
                            Exit For
                        End If
                    End If
                    If expand Then
                        Exit For
                    End If
                Next
                If Not expand Then
                    s(0) = ListView1.Items(indexAr(cntr)).Text
                    s(1) = ListView1.Items(indexAr(cntr)).SubItems(1).Text
                    itm = New ListViewItem(s)
                    ListView2.Items.Add(itm)
                End If
                ListView1.Items(indexAr(cntr)).Remove()
            Next
        Catch vberror As Exception

        End Try
    End Sub
#End Region
#Region " Private Sub lvAddtoSelectedO() Add items to right list view from left list view "
    ''' <summary>
    ''' Same move as lvAddtoSelected, but it collects indexes through SelectedIndices(y) and has no
    ''' exception handler.
    ''' </summary>
    Private Sub lvAddtoSelectedO()
        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim indices As Integer = 0
        Dim indexAr(ListView1.SelectedIndices.Count - 1), cntr As Integer
        Dim y, x As Integer
        For y = 0 To ListView1.SelectedIndices.Count - 1
            x = ListView1.SelectedIndices(y)
            indexAr(y) = x
        Next
        Dim k As Integer
        Dim itm As ListViewItem
        Dim expand As Boolean
        Dim s(1) As String
        For cntr = indexAr.Length - 1 To 0
            expand = False
            For k = ListView2.Items.Count - 1 To 0 Step -1
                If indexAr(cntr) < ListView2.Items.Count Then
                    If ListView2.Items(k).Text = ListView1.Items(indexAr(cntr)).Text Then
                        expand = True
                        Exit For
                    End If
                End If
                If expand Then
                    Exit For
                End If
            Next
            If Not expand Then
                s(0) = ListView1.Items(indexAr(cntr)).Text
                s(1) = ListView1.Items(indexAr(cntr)).SubItems(1).Text
                itm = New ListViewItem(s)
                ListView2.Items.Add(itm)
            End If

            ListView1.Items(indexAr(cntr)).Remove()
        Next
    End Sub
#End Region
#Region " Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click Calls LVAddToSelected"
    ''' <summary>
    ''' The Add button and a double-click on ListView1 both go through lvAddtoSelected.
    ''' </summary>
    Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        lvAddtoSelected()
    End Sub
#End Region
#Region " Remove from selected"
    ''' <summary>
    ''' Mirror of lvAddtoSelected: moves the selected right rows back to the left list, highest
    ''' index first, and skips adding a name the left list already holds. Example: right [X,Y] with
    ''' Y selected and the left list already holding Y, so Y is just removed from the right.
    ''' </summary>
    Private Sub lvRemoveFromSelected()
        Dim z As Integer
        If ListView2.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim cntr As Integer = 0
        Try
            Dim indexAr(ListView2.SelectedItems.Count - 1), y, cnt As Integer
            For Each y In ListView2.SelectedIndices
                indexAr(cntr) = y
                cntr = cntr + 1
            Next
            Dim itm As ListViewItem
            Dim expand As Boolean
            Dim s(1) As String
            For cnt = indexAr.Length - 1 To 0 Step -1
                expand = False
                For z = ListView1.Items.Count - 1 To 0 Step -1
                    If indexAr(cnt) < ListView2.Items.Count Then
                        If ListView1.Items(z).Text = ListView2.Items(indexAr(cnt)).Text Then
                            expand = True
                            Exit For
                        End If
                    End If
                    If expand Then Exit For
                Next
                If Not expand Then
                    s(0) = ListView2.Items(indexAr(cnt)).Text
                    s(1) = ListView2.Items(indexAr(cnt)).SubItems(1).Text
                    itm = New ListViewItem(s)
                    ListView1.Items.Add(itm)
                End If
                ListView2.Items(indexAr(cnt)).Remove()
            Next
        Catch vberror As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Mirror of lvAddtoSelectedO, moving selected right rows back to the left list.
    ''' </summary>
    Private Sub lvRemoveFromSelectedO()
        Dim z As Integer
        If ListView2.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim indexAr(ListView2.SelectedItems.Count - 1), cntr As Integer
        cntr = 0
        Dim y, x, cnt As Integer
        For y = 0 To ListView2.SelectedIndices.Count - 1
            x = ListView2.SelectedIndices(y)
            indexAr(y) = x
        Next
        Dim itm As ListViewItem
        Dim expand As Boolean
        Dim s(1) As String

        For cnt = indexAr.Length - 1 To 0
            expand = False
            For z = ListView1.Items.Count - 1 To 0 Step -1
                If indexAr(cnt) < ListView2.Items.Count Then
                    If ListView1.Items(z).Text = ListView2.Items(indexAr(cnt)).Text Then
                        expand = True
                        Exit For
                    End If
                End If
                If expand Then Exit For
            Next
            If Not expand Then
                s(0) = ListView2.Items(indexAr(cnt)).Text
                s(1) = ListView2.Items(indexAr(cnt)).SubItems(1).Text
                itm = New ListViewItem(s)
                ListView1.Items.Add(itm)
            End If
            ListView2.Items(indexAr(cnt)).Remove()
        Next

    End Sub
    ''' <summary>
    ''' The Remove button and a double-click on ListView2 both go through lvRemoveFromSelected.
    ''' </summary>
    Private Sub bRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemove.Click
        lvRemoveFromSelected()
    End Sub
#End Region
#Region " Private Sub bAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAddAll.Click Add All to right listview"
    ''' <summary>
    ''' Walks the left list from the end so RemoveAt(y) never skips a row. Each row is appended to
    ''' the right list unless its name is already there, so the left list always ends empty.
    ''' Example: left [A,B], right [B] gives B dropped without a copy, A copied, and right [B,A].
    ''' </summary>
    Private Sub bAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAddAll.Click
        Dim z, y As Integer
        Dim expand As Boolean
        For y = ListView1.Items.Count - 1 To 0 Step -1
            expand = False
            For z = 0 To ListView2.Items.Count - 1
                If ListView2.Items(z).Text = ListView1.Items(y).Text Then
                    expand = True
                    Exit For
                End If
                If expand Then
                    Exit For
                End If
            Next

            If Not expand Then
                Dim itm As ListViewItem
                Dim S(1) As String
                S(0) = ListView1.Items(y).Text
                S(1) = ListView1.Items(y).SubItems(1).Text
                itm = New ListViewItem(S)
                ListView2.Items.Add(itm)
            End If
            ListView1.Items.RemoveAt(y)
        Next
    End Sub
#End Region
#Region " Private Sub bRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemoveAll.Click"
    ''' <summary>
    ''' Moves every right row back to the left list, skipping names already present there. The rows
    ''' return without regard to the current domain or device-type filter until the next
    ''' SelectionChanged.
    ''' </summary>
    Private Sub bRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemoveAll.Click
        Dim z, y As Integer
        Dim expand As Boolean
        For y = ListView2.Items.Count - 1 To 0 Step -1
            expand = False
            For z = 0 To ListView1.Items.Count - 1
                If ListView2.Items(y).Text = ListView1.Items(z).Text Then
                    expand = True
                    Exit For
                End If
                If expand Then
                    Exit For
                End If
            Next

            If Not expand Then
                Dim itm As ListViewItem
                Dim S(1) As String
                S(0) = ListView2.Items(y).Text
                S(1) = ListView2.Items(y).SubItems(1).Text
                itm = New ListViewItem(S)
                ListView1.Items.Add(itm)
            End If
            ListView2.Items.RemoveAt(y)

        Next
    End Sub
#End Region
#Region " Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged"
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

#End Region
#Region " Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick  double click"
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        lvAddtoSelected()
    End Sub
#End Region
#Region " Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick "
    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        lvRemoveFromSelected()
    End Sub
#End Region
#Region " Private Sub SelectionChanged()  clicked change in domain or devices list "
    ''' <summary>
    ''' Main rebuild after a domain or device-type change. In device mode each label becomes several
    ''' type strings for GetFromList, whose case-insensitive match makes "Server" and "SERVER"
    ''' equivalent. Names already in the right list are then removed and the device count is shown.
    ''' </summary>
    Private Sub SelectionChanged()
        ListView1.Items.Clear()
        Dim j As Integer
        If DoingDomains Then
            Dim sarray(1) As String
            Dim itm As ListViewItem
            Select Case ddbDomains.SelectedIndex
                Case 0
                    Dim itm1 As ListViewItem

                    ListView1.Items.Clear()
                    For j = 0 To GLobals.Win_WorkGroups.Count - 1
                        sarray(0) = GLobals.Win_WorkGroups(j).Name
                        sarray(1) = "Workgroup"
                        itm = New ListViewItem(sarray)
                        ListView1.Items.Add(itm)
                    Next
                    For j = 0 To GLobals.NT_DomainList.Count - 1
                        sarray(0) = GLobals.NT_DomainList(j).Name
                        sarray(1) = "NT Domain"
                        itm1 = New ListViewItem(sarray)
                        ListView1.Items.Add(itm1)
                    Next
                    Dim adDevs As New ADDevClass
                    For j = 0 To GLobals.AD_DomainList.Count - 1
                        sarray(0) = GLobals.FixName(adDevs.GetDomainFQDN(GLobals.AD_DomainList(j).Name))
                        sarray(1) = "AD"
                        itm1 = New ListViewItem(sarray)
                        ListView1.Items.Add(itm1)
                    Next

                    If ddbDomains.Items.Count > 0 Then
                        ' Resets the shown domain to the first entry, "All".
                        ddbDomains.Text = ddbDomains.Items(0)
                    End If

                Case Else
            End Select

        Else
            ' The Case labels must match the item texts added in ShowDomainTypes. Example: "Domain
            ' Controllers" makes five GetFromList calls (DC, PDC, PrimaryDC, BackupDC, BDC), and
            ' their rows accumulate in ListView1.
            Select Case ddbDevices.Text
                Case "All"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("Server")
                    GetFromList("WorkStation")
                    GetFromList("Windows")
                    GetFromList("NON WINDOWS")
                Case "Workstations"
                    GetFromList("Workstation")
                Case "Domain Controllers"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("PrimaryDC")
                    GetFromList("BackupDC")
                    GetFromList("BDC")
                Case "Backup Domain Controllers"
                    GetFromList("BDC")
                    GetFromList("BackupDC")
                Case "Non Domain Controllers"
                    GetFromList("Server")
                    GetFromList("Workstation")
                Case "All NT Devices"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("PrimaryDC")
                    GetFromList("BackupDC")
                    GetFromList("Server")
                    GetFromList("WorkStation")
                Case "NON Windows"
                    GetFromList("NON WINDOWS")
                Case "Windows"
                    GetFromList("Windows")
                Case "Servers"
                    GetFromList("Server")

            End Select
        End If
        ' The Exit For stops after the first match, so one left row is removed per right-list
        ' name. Example: left [A,A] and right [A] leaves one A on the left.
        Dim cntr As Integer
        For j = 0 To ListView2.Items.Count - 1
            For cntr = ListView1.Items.Count - 1 To 0 Step -1
                If ListView2.Items(j).Text = ListView1.Items(cntr).Text Then
                    ListView1.Items(cntr).Remove()
                    Exit For
                End If
            Next
        Next

        ' The count is taken after right-list names are removed, so it shows only the candidates
        ' still available.
        AllCount.Text = "Devices:" & ListView1.Items.Count.ToString
    End Sub
#End Region
#Region " Private Sub ddbDevices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddbDevices.SelectedIndexChanged "
    ''' <summary>
    ''' Both filter drop-downs route to the same rebuild.
    ''' </summary>
    Private Sub ddbDevices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddbDevices.SelectedIndexChanged
        SelectionChanged()
    End Sub
#End Region
#Region " Private Sub ddbDevices_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ddbDevices.MouseUp "
    Private Sub ddbDevices_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ddbDevices.MouseUp

    End Sub
#End Region
#Region " Private Sub ddbDevices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.Click "
    Private Sub ddbDevices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.Click

    End Sub
#End Region
#Region " Private Sub ddbDevices_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.ContextMenuChanged "
    Private Sub ddbDevices_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.ContextMenuChanged

    End Sub
#End Region
    Private Sub ddbDomains_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddbDomains.SelectedIndexChanged
        SelectionChanged()
    End Sub


    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Appends each right-list name to GLobals.GlobalCollection. The queue is not cleared here, so
    ''' the names land after anything already queued. It then records the query name as
    ''' SearchStuff.QueryType.
    ''' </summary>
    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)
        Dim i As Integer
        For i = 0 To ListView2.Items.Count - 1
            If DoingDomains Then
                GLobals.GlobalCollection.Enqueue(ListView2.Items(i).Text)

            Else
                GLobals.GlobalCollection.Enqueue(ListView2.Items(i).Text)
            End If
        Next
        GLobals.SearchStuff.QueryType = GLobals.DetailedQuery
    End Sub

    ''' <summary>
    ''' Requires at least one target. For event-log queries it also requires a log and an event
    ''' type, saves the choices to the registry and builds GLobals.SearchStuff through
    ''' GetSearchParms2, stopping if parsing failed. It then queues the targets and sets
    ''' DialogResult OK.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click
        Dim eventoptions As String
        Dim evtypes As String
        Dim i As Integer
        If ListView2.Items.Count = 0 Then
            MsgBox("No devices selected.  Click Cancel or modify your search criterea")
            Exit Sub
        End If


        If GLobals.DetailedQuery.ToUpper = "EVENTLOG" Then
            If ddbevlog.CheckedIndices.Count = 0 Then
                MsgBox("Please select an eventlog or press cancel to exit")
                Exit Sub
            End If
            If cberror.Checked = False And cbauds.Checked = False And cbaudf.Checked = False And cbinfo.Checked = False And cbwarning.Checked = False Then
                MsgBox("Please select at least one Event Type")
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor
            GLobals.SearchStuff.OtherParameters = Nothing

            eventoptions = String.Empty

            ' Example: with System and Security checked, eventoptions becomes "02", which is saved
            ' as EVParm1 and read back by FrmInit.
            For Each i In ddbevlog.CheckedIndices
                eventoptions = eventoptions & i.ToString
            Next
            GLobals.SetRegValue(GLobals.AppRegParmPath, "EVParm1", eventoptions)
            ' Gives EventInfo a new, empty queue before each run.
            GLobals.EventInfo.QCollection = New Queue
            GLobals.SearchStuff = GetSearchParms2()
            ' When GetSearchParms2 fails it returns without filling OtherParameters, so the form
            ' stays open with the default cursor.
            If GLobals.SearchStuff.OtherParameters Is Nothing Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ' Rebuilds the type string the same way GetSearchParms2 does: words joined with no
            ' separator, for example error plus warning gives "errorwarning".
            GLobals.SearchStuff.OtherParameters(1) = String.Empty

            If cberror.Checked = True Then GLobals.SearchStuff.OtherParameters(1) = GLobals.SearchStuff.OtherParameters(1) & "error"
            If cbwarning.Checked = True Then GLobals.SearchStuff.OtherParameters(1) = GLobals.SearchStuff.OtherParameters(1) & "warning"
            If cbinfo.Checked = True Then GLobals.SearchStuff.OtherParameters(1) = GLobals.SearchStuff.OtherParameters(1) & "information"
            If cbauds.Checked = True Then GLobals.SearchStuff.OtherParameters(1) = GLobals.SearchStuff.OtherParameters(1) & "audit_success"
            If cbaudf.Checked = True Then GLobals.SearchStuff.OtherParameters(1) = GLobals.SearchStuff.OtherParameters(1) & "audit_failure"

            GLobals.SearchStuff.OtherParameters(2) = cbdaysback.Text
            evtypes = ""

            ' evtypes holds the event-type digits that FrmInit reads from
            ' EVParm2, not the day range.
            If cberror.Checked = True Then evtypes = evtypes & "0"
            If cbwarning.Checked = True Then evtypes = evtypes & "1"
            If cbinfo.Checked = True Then evtypes = evtypes & "2"
            If cbauds.Checked = True Then evtypes = evtypes & "3"
            If cbaudf.Checked = True Then evtypes = evtypes & "4"

            GLobals.SetRegValue(GLobals.AppRegParmPath, "EVParm2", evtypes)
        End If

        ' Runs for every query type, not only event logs, so the targets are always queued.
        GetGlobalSelectionsDev(GLobals.DetailedQuery)
        Me.Cursor = Cursors.Default
        ' Setting DialogResult on a form shown modally closes it and returns OK to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Select Case e.Node.ImageIndex
            Case 1
            Case 2
            Case Else

        End Select
        Dim i As Integer

    End Sub

    ''' <summary>
    ''' Lists the children of the directory entry at ContainerPath, binds each one through GetObject
    ''' as IADs and reads its name and description into locals. A failure on one child skips that
    ''' child only.
    ''' </summary>
    Private Sub EnumEveryThing(ByVal ContainerPath As String)
        Dim CircularReference As Boolean
        Dim path As String = ContainerPath
        Dim root As New DirectoryServices.DirectoryEntry(path)
        Dim nodeparent As DirectoryServices.DirectoryEntry
        CircularReference = False
        Dim cn, sc As String
        Dim iads As ActiveDs.IADs

        For Each nodeparent In root.Children
            Try
                iads = GetObject(nodeparent.Path)
                Try
                    cn = nodeparent.Name
                Catch e As Exception
                    cn = ""
                End Try
                Try
                    sc = CObj(iads).Description
                Catch se As Exception
                    sc = ""
                End Try

            Catch ex As Exception

            End Try


        Next

    End Sub

    ''' <summary>
    ''' Fills a tree node with one child node per directory child. A node whose Tag starts with
    ''' "DC=" is bound through its Text, other nodes through their Tag, and image 11 marks a node
    ''' that is not expanded. Each new node's Tag is the child's relative name plus "," plus the
    ''' parent's Tag, so every Tag holds a full path. Errors go to GLobals.ZAddtolog.
    ''' </summary>
    Private Sub GetSubFolders(ByVal nod As Windows.Forms.TreeNode)
        Dim cn As String
        Dim parentpath As String
        Dim checkouts As Boolean = True
        Try

            Dim root As DirectoryServices.DirectoryEntry
            If InStr(nod.Tag, "DC=") = 1 Then
                root = New DirectoryServices.DirectoryEntry("LDAP://" & nod.Text)
            Else
                parentpath = nod.Tag
                If nod.ImageIndex = 11 Then
                    Return
                End If
                root = New DirectoryServices.DirectoryEntry("LDAP://" & parentpath)
            End If

            Dim sd As Boolean = False
            Dim nodeparent As DirectoryServices.DirectoryEntry
            Dim sNode As Windows.Forms.TreeNode
            For Each nodeparent In root.Children

                If sd Then
                    Select Case UCase(nodeparent.SchemaClassName)

                        Case "ORGANIZATIONALUNIT"
                            checkouts = True
                        Case "BUILTINDOMAIN"
                            checkouts = True
                        Case "CONTAINER"
                            checkouts = True
                        Case "USER"
                            checkouts = False
                        Case Else
                            checkouts = False
                    End Select
                Else
                    checkouts = True
                End If
                If checkouts Then
                    ' Mid from position 4 drops a two-letter prefix and its "=", so "OU=Sales"
                    ' becomes "Sales" and "CN=Users" becomes "Users".
                    sNode = nod.Nodes.Add(Mid(nodeparent.Name, 4, Len(nodeparent.Name)))
                    parentpath = Mid(nodeparent.Path, 8, Len(nodeparent.Name)) & "," & nod.Tag
                    sNode.Tag = parentpath
                    sNode.Nodes.Add(DUMMY)

                    cn = UCase(nodeparent.SchemaClassName)
                    ' Organizational units, built-in domains and containers get image 1; other
                    ' classes keep the default image.
                    Select Case cn

                        Case "ORGANIZATIONALUNIT"
                            sNode.ImageIndex = 1
                            sNode.SelectedImageIndex = 1
                        Case "BUILTINDOMAIN"
                            sNode.ImageIndex = 1
                            sNode.SelectedImageIndex = 1
                        Case "CONTAINER"
                            sNode.ImageIndex = 1
                            sNode.SelectedImageIndex = 1
                        Case Else

                    End Select
                    sNode = Nothing
                End If
            Next
        Catch ex As Exception
            GLobals.ZAddtolog("Error " & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Saves the current targets and options as a favourite. It parses the where text first and
    ''' returns if that fails or no targets are chosen. frmAddFavs leaves the chosen path in
    ''' LANBmain.SaveFaveName, and this method splits it into a folder under Favorites and a final
    ''' name.
    ''' </summary>
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        Dim Path As String
        Dim eldp As LBFavs = New LBFavs
        Dim i As Integer

        Dim sd() As String
        Dim sp As GLobals.SearchParameters = GetSearchParms2()
        If sp.OtherParameters Is Nothing Then Return
        Dim strarr() As String

        If ListView2.Items.Count = 0 Then
            Return
        End If
        Dim dta As New frmAddFavs
        dta.DefaultContainer = GLobals.DetailedQuery
        If dta.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Return
        Dim SaveName As String = LANBmain.SaveFaveName
        If SaveName Is Nothing Then Return
        If SaveName.Length = 0 Then Return
        Path = String.Empty
        Dim FaveName() As String = SaveName.Split("\")

        ' The path is upper-cased before the search, so the folder may be spelled in any case.
        Dim P As Integer = InStr(SaveName.ToUpper, "\FAVORITES")
        If P = 0 Then
            MsgBox("Error saving favorites.  Invalid path!")
            Exit Sub
        End If
        Path = SaveName
        ' P+11 is the first character after "\Favorites\". Example: for
        ' "X:\Data\Favorites\Logs\Daily" this gives "Logs\Daily", the last segment "Daily" is cut
        ' off and Path becomes "Logs". For "X:\Data\Favorites\Daily" the remainder equals the
        ' name, so the default Favorites folder is used instead.
        Path = Mid(Path, P + 11, Path.Length)
        If Path.ToUpper = FaveName(FaveName.Length - 1).ToUpper Then
            Path = GLobals.DefDir & "Favorites"
        Else
            Path = Mid(Path, 1, (Path.Length - (FaveName(FaveName.Length - 1).Length + 1)))
        End If

        SaveName = FaveName(FaveName.Length - 1)
        ReDim strarr(ListView2.Items.Count - 1)


        For i = 0 To ListView2.Items.Count - 1

            strarr(i) = ListView2.Items(i).Text
        Next
        If Not sp.OtherParameters Is Nothing Then
            ReDim sd(sp.OtherParameters.Length - 1)
            For i = 0 To sp.OtherParameters.Length - 1
                sd(i) = sp.OtherParameters(i)
            Next
        End If


        ' Only event-log queries can be saved; any other query shows a failure message.
        Select Case GLobals.DetailedQuery.ToUpper
            Case "EVENTLOG"
                If Not eldp.SaveFavorites(GLobals.DetailedQuery, strarr, sp, SaveName, sd, Path) Then
                    MsgBox("Save Favorites Failed")
                End If

            Case Else
                MsgBox("frMDetailedQuery3:Unable to save Favorite")
        End Select
    End Sub
#Region " Private Function GetSearchParms2() As GLobals.SearchParameters  Gets information in text box on advanced tab"
    ''' <summary>
    ''' Parses each TextBox2 line of the form [AND |OR ]'field' op 'value' into one Options entry.
    ''' It then fills OtherParameters: (0) the checked logs joined by ";", (1) the event-type words,
    ''' (2) the day-range text. Example: "AND 'Source' Contains 'disk'" gives andoroption 1, Field1
    ''' the Where1 index of Source, op1 "Contains" and field2 "disk".
    ''' </summary>
    Private Function GetSearchParms2() As GLobals.SearchParameters
        Dim Parms As GLobals.SearchParameters
        Dim WhereOp As String
        Dim WhereValue, WhereField, s As String

        Dim i, tacnt As Integer
        Try

            ' Splitting on CR leaves the LF of each CRLF at the start of the next piece; the
            ' InStr/Mid step below drops it.
            Dim farray() As String = TextBox2.Text.Split(ControlChars.Cr)
            Dim u As Integer
            Dim AndOr As Integer

            tacnt = 0

            For i = 0 To farray.Length - 1
                If farray(i).Length > 0 Then

                    s = farray(i)
                    u = InStr(s, ControlChars.Lf)
                    If u > 0 Then
                        s = Mid(s, u + 1, s.Length)
                    End If
                    s = Trim(s)

                    Dim pos As Integer = 0
                    Dim Pos2 As Integer
                    AndOr = 0
                    Pos2 = 0
                    ' A prefix counts only at position 1. The cut keeps the text from " '" onward,
                    ' so the leading space is then trimmed away.
                    pos = InStr(s.ToUpper, "AND '")
                    If pos = 1 Then AndOr = 1

                    pos = InStr(s.ToUpper, "OR '")
                    If pos = 1 Then AndOr = 2
                    If AndOr > 0 Then
                        pos = InStr(s, " '")
                        s = Mid(s, pos, s.Length)
                    End If
                    If AndOr > 0 And farray.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Function
                    End If

                    s = Trim(s)
                    ' The search starts at 2 to skip the opening quote. In "'Source' Contains
                    ' 'disk'" the closing quote is at 8, so WhereField is "'Source'" and the rest
                    ' is "Contains 'disk'".
                    pos = InStr(2, s, "'")
                    If pos > 0 Then
                        WhereField = Mid(s, 1, pos)
                        s = Mid(s, pos + 1, s.Length)
                        s = Trim(s)
                    End If
                    ' In "Contains 'disk'" the " '" is found at 9, so WhereValue becomes "'disk'"
                    ' after trimming and the text before it, "Contains", becomes the operator.
                    pos = InStr(2, s, " '")
                    If pos > 0 Then
                        WhereValue = Mid(s, pos, s.Length)
                        s = Mid(s, 1, pos - 1)
                        s = Trim(s)
                        WhereOp = Trim(s)
                        WhereValue = Trim(WhereValue)
                        WhereOp = Trim(WhereOp)
                        WhereField = Trim(WhereField)
                    End If

                    ' Options grows by one entry per non-blank line. Field1 is -1 when the name is
                    ' not in Where1, and every quote is stripped from the value, including any
                    ' inside it.
                    ReDim Preserve Parms.Options(tacnt)
                    With Parms.Options(tacnt)
                        .Field1 = GetDropDownIndex(WhereField)
                        .op1 = WhereOp
                        .field2 = WhereValue.Replace("'", "")
                        .andoroption = AndOr
                    End With

                    WhereField = String.Empty
                    WhereOp = String.Empty
                    WhereValue = String.Empty
                    tacnt = tacnt + 1
                End If

            Next
            ' Three slots are made even for non-event queries; bnOk_Click and bnFav_Click test
            ' this array against Nothing to detect a failed parse.
            ReDim Preserve Parms.OtherParameters(2)
            Dim c As Integer
            For Each c In ddbevlog.CheckedIndices
                Try
                    ' On the first log the slot is Nothing, so .Length throws; the catch adds ";"
                    ' only when the slot is not Nothing. The first name therefore has no leading
                    ' separator, giving for example "System;Security".
                    If Parms.OtherParameters(0).Length > 0 Then
                        Parms.OtherParameters(0) = Parms.OtherParameters(0) & ";"
                    End If
                Catch E As Exception
                    If Not Parms.OtherParameters(0) Is Nothing Then
                        Parms.OtherParameters(0) = Parms.OtherParameters(0) & ";"
                    End If
                End Try
                Parms.OtherParameters(0) = Parms.OtherParameters(0) & ddbevlog.Items(c)
            Next

            Parms.OtherParameters(1) = String.Empty

            If cberror.Checked = True Then Parms.OtherParameters(1) = Parms.OtherParameters(1) & "error"
            If cbwarning.Checked = True Then Parms.OtherParameters(1) = Parms.OtherParameters(1) & "warning"
            If cbinfo.Checked = True Then Parms.OtherParameters(1) = Parms.OtherParameters(1) & "information"
            If cbauds.Checked = True Then Parms.OtherParameters(1) = Parms.OtherParameters(1) & "audit_success"
            If cbaudf.Checked = True Then Parms.OtherParameters(1) = Parms.OtherParameters(1) & "audit_failure"
            Parms.OtherParameters(2) = cbdaysback.Text


            Return Parms
        Catch E As Exception
            MsgBox("Error in Where Statement ")

        End Try
    End Function
#End Region
#Region " Private Function GetDropDownIndex(ByVal vname As String) As Integer  Gets index of a field in the Where list"
    ''' <summary>
    ''' Strips quotes and compares ignoring case, so "'Source'" matches the entry "SOURCE". It
    ''' returns the first matching position in Where1, or -1 when none matches.
    ''' </summary>
    Private Function GetDropDownIndex(ByVal vname As String) As Integer
        Dim s As String
        vname = vname.Replace("'", "")
        Dim i As Integer
        For i = 0 To Where1.Items.Count - 1
            s = Where1.Items(i)
            If s.ToUpper = vname.ToUpper Then
                Return i
            End If
        Next
        Return -1
    End Function
#End Region
#Region " Private Sub bnAdd_Click Adds a condition to the where condition text box"

    ''' <summary>
    ''' Builds "'field' op 'value'" from the three inputs. Example: Source, Contains and disk give
    ''' "'Source' Contains 'disk'", which GetSearchParms2 splits back apart. Lines are joined with
    ''' CRLF to match that parser's split.
    ''' </summary>
    Private Sub bnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click
        Dim S As String
        S = "'" & Where1.Text & "' " & Whereopts.Text & " '" & Wheredata.Text & "'"
        ' rband being visible marks that a condition already exists, so every later line gets an
        ' "AND " or "OR " prefix; the first line never has one.
        If rband.Visible = True Then
            If rband.Checked Then
                S = "AND " & S
            Else
                S = "OR " & S
            End If
        End If
        If TextBox2.Text.Length > 0 Then
            TextBox2.Text = TextBox2.Text & ControlChars.CrLf & S
        Else
            TextBox2.Text = S
        End If


        ' After the first condition the AND/OR choice appears with OR preselected.
        If rband.Visible = False Then
            If TextBox2.Text.Length > 0 Then
                rband.Visible = True
                rbor.Visible = True
                rbor.Checked = True
            End If
        End If
        Wheredata.Text = ""
    End Sub
#End Region

    ''' <summary>
    ''' Hiding the radio buttons resets the prefix state, so the next condition starts a fresh list
    ''' without AND/OR.
    ''' </summary>
    Private Sub bnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnClear.Click
        TextBox2.Text = ""
        rband.Visible = False
        rbor.Visible = False
    End Sub

    Private Sub tpAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpAdvanced.Click

    End Sub

    ''' <summary>
    ''' Opens the help topic for the current query name. Unknown names fall back to the general
    ''' features page, and "EVENTLOGS" and "EVENTLOG" share one page.
    ''' </summary>
    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click

        Select Case GLobals.DetailedQuery.ToUpper
            Case "LOCAL USERS"
                Help.ShowHelp(Me, GLobals.Helpfile, "lousrrpt.htm")
            Case "DOMAIN USERS"
                Help.ShowHelp(Me, GLobals.Helpfile, "domusraccounts.htm")
            Case "DISK INFORMATION"
                Help.ShowHelp(Me, GLobals.Helpfile, "DiskInformation.htm")

            Case "SHARES"
                Help.ShowHelp(Me, GLobals.Helpfile, "ShareInfo.htm")

            Case "CPU UTILIZATION"
                Help.ShowHelp(Me, GLobals.Helpfile, "CpuInformation.htm")

            Case "SEARCH REGISTRY"
                Help.ShowHelp(Me, GLobals.Helpfile, "SearchReg.htm")

            Case "CONNECTIONS"
                Help.ShowHelp(Me, GLobals.Helpfile, "connections.htm")
            Case "EVENTLOGS", "EVENTLOG"

                Help.ShowHelp(Me, GLobals.Helpfile, "EventlogInfo.htm")
            Case "NETINFO"
                Help.ShowHelp(Me, GLobals.Helpfile, "NetworkInfo.htm")
            Case "COMPUTERS"
                Help.ShowHelp(Me, GLobals.Helpfile, "ComputerInfo.htm")
            Case "DOMAINCOMPUTERS"
                Help.ShowHelp(Me, GLobals.Helpfile, "ComputerInfo.htm")
            Case "DOMAINGROUPS"
                Help.ShowHelp(Me, GLobals.Helpfile, "domaingroups.htm")
            Case "LOCALGROUPS"
                Help.ShowHelp(Me, GLobals.Helpfile, "localgroups.htm")

            Case "OPEN FILES"
                Help.ShowHelp(Me, GLobals.Helpfile, "OpenFiles.htm")
            Case "INSTALLED PROGRAMS"
                Help.ShowHelp(Me, GLobals.Helpfile, "InstalledApps.htm")
            Case "SERVICES"
                Help.ShowHelp(Me, GLobals.Helpfile, "ServiceInfo.htm")
            Case "SCHEDULED JOBS"
                Help.ShowHelp(Me, GLobals.Helpfile, "SchedJobs.htm")
            Case "REMOTETIME"
                Help.ShowHelp(Me, GLobals.Helpfile, "RemoteTime.htm")
            Case "DISPLAY HOTFIX"
                Help.ShowHelp(Me, GLobals.Helpfile, "displayhotfix.htm")
            Case "SEARCH FOR HOTFIX"
                Help.ShowHelp(Me, GLobals.Helpfile, "searchhotfix.htm")
            Case "LOGGEDONLOCALLY"
                Help.ShowHelp(Me, GLobals.Helpfile, "lol.htm")
            Case "FILE CONTENTS"
                Help.ShowHelp(Me, GLobals.Helpfile, "FileCont.htm")
            Case "FILE PROPERTIES"
                Help.ShowHelp(Me, GLobals.Helpfile, "FileProps.htm")
            Case "FILE SECURITY"
                Help.ShowHelp(Me, GLobals.Helpfile, "NTFSPerms.htm")

            Case "SHUTDOWN/RESTART"
                Help.ShowHelp(Me, GLobals.Helpfile, "Shutdown.htm")
            Case "TERMINALSERVICES", "TERMINALSERVICESD"
                Help.ShowHelp(Me, GLobals.Helpfile, "TermServ.htm")
            Case "PROCESSES"
                Help.ShowHelp(Me, GLobals.Helpfile, "ProcessInfo.htm")
            Case Else
                Help.ShowHelp(Me, GLobals.Helpfile, "lbfeatures.htm")
        End Select

    End Sub
End Class
