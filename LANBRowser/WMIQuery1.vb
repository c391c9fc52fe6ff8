' Lets the user pick target devices, a WMI class with some of its properties, and an optional
' where clause, then passes them to the rest of the program through shared globals. FrmInit splits
' the main form's device list into ListView1 (available) and ListView2 (chosen), fills the domain
' and device-type filters, and loads the class names from a cached file. Picking a class fills the
' property lists from the local WMI class definition. Button2 builds where-clause lines in
' TextBox2, which bnOk parses into GLobals.SearchStuff before queueing the chosen device names
' into GLobals.GlobalCollection. bnFav runs the same parse and saves the result as a favorite
' instead.
Option Explicit On 

Imports System.Management
Imports System.Data
Imports System.IO
Imports System.DirectoryServices
Imports System.Data.SqlClient
Imports ADODB

''' <summary>
''' Dialog form whose state lives mostly in its controls: ListView2 is the chosen device set,
''' ListBox2 the chosen properties and TextBox2 the where clause.
''' </summary>
Public Class WMIQuery1
    Private DUMMY As Object = "_DUMMY"
    ''' <summary>
    ''' Set to True by FrmInit.
    ''' </summary>
    Private Initialized As Boolean = False
    ''' <summary>
    ''' Copied from GLobals.SearchStuff by FrmInit when the form opens.
    ''' </summary>
    Private SearchParms As GLobals.SearchParameters
    Private SelDeviceList As New Queue
    ''' <summary>
    ''' When True, RefreshAllDevs and SelectionChanged list workgroups and domains instead of
    ''' devices, and GetFromList adds nothing.
    ''' </summary>
    Private DoingDomains As Boolean = False

    ''' <summary>
    ''' InitializeComponent must run first, because FrmInit fills controls that it creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Text = GLobals.DetailedQuery
        ' Reads LANBmain.MainForm.ListView1, so the main list must already hold its devices and
        ' their selection.
        FrmInit()
    End Sub

    ''' <summary>
    ''' The operator texts added here go verbatim into each where line built by Button2, and bnOk
    ''' later stores them as op1, so renaming an entry changes the stored operator text.
    ''' </summary>
    Private Sub WMIQuery1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = GLobals.DetailedQuery
        domaindetails.Visible = False
        WhereOpts.Items.Clear()
        WhereOpts.Items.Add("Equals")
        WhereOpts.Items.Add("Not equal to")
        WhereOpts.Items.Add("Contains")
        WhereOpts.Items.Add("Does not contain")
        WhereOpts.Items.Add("is greater than")
        WhereOpts.Items.Add("is less then")
        WhereOpts.Items.Add("Begins with")
        WhereOpts.Items.Add("ends with")
        WhereOpts.Items.Add("is blank")
        WhereOpts.Items.Add("is not blank")
        ' Defaults the operator to "Equals".
        WhereOpts.Text = CStr(WhereOpts.Items(0))
        ' The AND/OR choice stays hidden until Button2 adds the first clause, because the first
        ' line of a where clause carries no connector.
        rband.Visible = False
        rbor.Visible = False
    End Sub

    ''' <summary>
    ''' Fills ddbDomains with "All" followed by every workgroup, NT domain and AD domain, and fills
    ''' ddbDevices with the fixed category names. Each ddbDevices entry matches a Case in
    ''' SelectionChanged.
    ''' </summary>
    Private Sub ShowDomainTypes()
        Dim I As Integer
        Dim ADFunct As ADDevClass
        Dim S As String
        Dim E As Exception

        ddbDomains.Items.Clear()
        ddbDevices.Items.Clear()

        ddbDomains.Items.Add("All")
        For I = 0 To GLobals.Win_WorkGroups.Count - 1
            ddbDomains.Items.Add(GLobals.Win_WorkGroups(I).Name)
        Next I
        For I = 0 To GLobals.NT_DomainList.Count - 1
            ddbDomains.Items.Add(GLobals.NT_DomainList(I).Name)
        Next I
        ADFunct = New ADDevClass
        For I = 0 To GLobals.AD_DomainList.Count - 1
            Try
                ' AD names are shown as the FQDN returned by ADDevClass, passed through FixName. A
                ' lookup that throws is caught by the empty handler, so that one domain is left
                ' out and the loop goes on.
                S = GLobals.FixName(ADFunct.GetDomainFQDN(GLobals.AD_DomainList(I).Name))

                ddbDomains.Items.Add(S)
            Catch E

            End Try
        Next

        ' Starts on the first entry, "All".
        If ddbDomains.Items.Count > 0 Then
            ddbDomains.Text = CStr(ddbDomains.Items(0))
        End If

        ddbDevices.Items.Clear()
        ddbDevices.Items.Add("All")
        ddbDevices.Items.Add("Workstations")
        ddbDevices.Items.Add("Domain Controllers")
        ddbDevices.Items.Add("Non Domain Controllers")
        ddbDevices.Items.Add("Servers")
        ddbDevices.Items.Add("NON NT based Windows Devices")
        ddbDevices.Items.Add("Windows")

        ddbDevices.Text = CStr(ddbDevices.Items(0))

    End Sub
    ''' <summary>
    ''' Fills ListView1 for the current filters and then drops names already chosen. In device mode
    ''' ListView1 is not cleared here, so GetFromList appends to whatever rows it already holds.
    ''' </summary>
    Private Sub RefreshAllDevs()
        Dim I, J As Integer
        Dim ADFunct As ADDevClass
        Dim LVI As ListViewItem
        Dim Arr(1) As String
        Dim LVI1 As ListViewItem
        Dim arr1(1) As String
        Dim LVI2 As ListViewItem
        Dim arr2(1) As String

        ' Only index 0 ("All") is handled in domain mode; any other index leaves ListView1 as it
        ' was.
        If DoingDomains = True Then
            Select Case ddbDomains.SelectedIndex
                Case 0
                    ListView1.Items.Clear()
                    For I = 0 To GLobals.Win_WorkGroups.Count - 1

                        Dim ARR4() As String = {GLobals.Win_WorkGroups(I).Name, "Workgroup"}
                        LVI = New ListViewItem(ARR4)
                        ListView1.Items.Add(LVI)
                    Next I
                    For I = 0 To GLobals.NT_DomainList.Count - 1
                        Dim ARR4() As String = {GLobals.NT_DomainList(I).Name, "NT Domain"}
                        LVI1 = New ListViewItem(ARR4)
                        ListView1.Items.Add(LVI1)
                    Next I
                    ADFunct = New ADDevClass
                    For I = 0 To GLobals.AD_DomainList.Count - 1
                        ' GetDomainFQDN is not wrapped in Try here, so a failing AD lookup
                        ' propagates to the caller.
                        Dim ARR4() As String = {GLobals.FixName(ADFunct.GetDomainFQDN(GLobals.AD_DomainList(I).Name)), "AD"}
                        LVI2 = New ListViewItem(ARR4)
                        ListView1.Items.Add(LVI2)
                    Next I
                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = CStr(ddbDomains.Items(0))
                    End If
            End Select
        Else
            ' Each category asks GetFromList for one or more type texts. GetFromList compares them
            ' ignoring case, so "Workstation" and "WORKSTATION" match the same rows.
            Select Case ddbDevices.Text
                Case "All"
                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("SERVER")
                    GetFromList("Workstation")
                    GetFromList("Windows")

                Case "Workstations"

                    GetFromList("WORKSTATION")

                Case "Primary Domain Controllers"

                    GetFromList("DC")
                    GetFromList("PDC")

                Case "Backup Domain Controllers"

                    GetFromList("BDC")

                Case "Non Domain Controllers"

                    GetFromList("SERVER")

                Case "All NT Type Devices"

                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("SERVER")
                    GetFromList("Workstation")

                Case "Non Windows Devices"

                    GetFromList("NON WINDOWS")

                Case "Windows Devices"

                    GetFromList("WINDOWS")

                Case "Servers"

                    GetFromList("SERVER")

            End Select
        End If
        'THIS part eliminates devices already selected 
        For I = 0 To ListView2.Items.Count - 1
            ' Scans ListView1 from the end so that RemoveAt does not shift the rows still to be
            ' checked, and removes every row whose name is already in ListView2.
            For J = ListView1.Items.Count - 1 To 0 Step -1
                If ListView1.Items(J).Text = ListView2.Items(I).Text Then
                    ListView1.Items.RemoveAt(J)
                End If
            Next J
        Next I


    End Sub
    ''' <summary>
    ''' Appends to ListView1 each main-list row whose column 1 (type) equals S ignoring case and
    ''' whose column 2 equals the selected domain, or any domain when "All" is picked. Only the name
    ''' and type are copied. For example, the main row {"PC1","Workstation","CORP"} with S =
    ''' "WORKSTATION" and domain "corp" adds {"PC1","Workstation"}. Nothing is added while
    ''' DoingDomains is True.
    ''' </summary>
    Private Sub GetFromList(ByVal S As String)
        Dim I As Long
        Dim DoProgress As Boolean
        Dim ADFunct As ADDevClass
        ' An empty main list returns at once, before any progress bar is shown.
        If LANBmain.MainForm.ListView1.Items.Count() = 0 Then
            Return
        End If
        ' The progress bar appears only for more than 200 main-list rows.
        If LANBmain.MainForm.ListView1.Items.Count > 200 Then DoProgress = True
        If DoProgress Then
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = LANBmain.MainForm.ListView1.Items.Count
            ProgressBar1.Visible = True
        Else
            If LANBmain.MainForm.ListView1.Items.Count > 200 Then
            Else
            End If
        End If
        For I = 0 To LANBmain.MainForm.ListView1.Items.Count - 1
            If DoProgress Then ProgressBar1.Value = CInt(I)
            ' Called once per row during the scan.
            LANBmain.DoEvents()
            If LANBmain.MainForm.ListView1.Items(CInt(I)).SubItems(1).Text.ToUpper = S.ToUpper Then
                If DoingDomains = False Then
                    ' Reads SubItems(2), so every main-list row must have at least three columns,
                    ' or an out-of-range exception is raised.
                    If LANBmain.MainForm.ListView1.Items(CInt(I)).SubItems(2).Text.ToUpper = ddbDomains.Text.ToUpper Or ddbDomains.Text.ToUpper = "ALL" Then
                        Dim ARR5() As String = {LANBmain.MainForm.ListView1.Items(CInt(I)).Text, LANBmain.MainForm.ListView1.Items(CInt(I)).SubItems(1).Text}
                        Dim LVI As ListViewItem = New ListViewItem(ARR5)
                        ListView1.Items.Add(LVI)
                    End If
                End If
            End If
        Next I
        If DoProgress Then
            ProgressBar1.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Selected rows of the main list go to ListView2 as already chosen, and the rest go to
    ''' ListView1. Only the name and column 1 are copied. The domain and device filters and the WMI
    ''' class list are loaded afterwards.
    ''' </summary>
    Private Sub FrmInit()
        Dim I As Integer
        Dim lvi As ListViewItem
        Dim Arr(1) As String

        Initialized = True
        ListView1.Items.Clear()
        ListView2.Items.Clear()
        For I = 0 To LANBmain.MainForm.ListView1.Items.Count - 1
            ' Needs at least two columns in each main-list row.
            Dim ARR3() As String = {LANBmain.MainForm.ListView1.Items(I).Text, LANBmain.MainForm.ListView1.Items(I).SubItems(1).Text}
            lvi = New ListViewItem(ARR3)
            If LANBmain.MainForm.ListView1.Items(I).Selected = False Then
                ListView1.Items.Add(lvi)
            Else
                ListView2.Items.Add(lvi)
            End If
        Next I
        SearchParms = GLobals.SearchStuff
        ShowDomainTypes()
        ShowWMIClasses()

    End Sub

    ''' <summary>
    ''' Moves the selected ListView1 rows into ListView2. The selected indexes are copied into SII
    ''' first, because removing rows changes SelectedIndices. SII is then walked from the last entry
    ''' down: with indexes 1 and 3, row 3 is moved first, so removing it cannot renumber row 1. A
    ''' name already in ListView2 is not added twice, but its row is still removed from ListView1.
    ''' Any exception ends the move early and leaves the rows already moved in place.
    ''' </summary>
    Private Sub lvAddtoSelected()
        Dim FoundDup As Boolean
        Dim I, J As Integer
        Dim SII() As Integer
        Dim arr(1) As String
        Dim LVI As ListViewItem
        Dim E As Exception
        Dim itm As Integer

        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        itm = 0
        Try

            ' The reverse pass relies on SII being in ascending order, which is the order
            ' SelectedIndices enumerates.
            ReDim SII(ListView1.SelectedIndices.Count - 1)
            Dim j1 As Integer = 0
            For Each j1 In ListView1.SelectedIndices
                SII(itm) = j1
                itm = itm + 1
            Next
            'I is the Index with respect to the listview

            For I = SII.Length - 1 To 0 Step -1
                FoundDup = False
                For J = ListView2.Items.Count - 1 To 0 Step -1
                    ' Skips the comparison when a stored index is no longer inside ListView1.
                    If SII(I) < ListView1.Items.Count Then
                        If ListView2.Items(J).Text = ListView1.Items(SII(I)).Text Then
                            FoundDup = True
                            Exit For
                        End If
                    End If
                    If FoundDup = True Then Exit For
                Next J
                If FoundDup = False Then
                    arr(0) = ListView1.Items(SII(I)).Text
                    arr(1) = ListView1.Items(SII(I)).SubItems(1).Text
                    LVI = New ListViewItem(arr)
                    ListView2.Items.Add(LVI)
                End If
                ' Runs whether or not the row was copied, so ListView1 loses every processed row.
                ListView1.Items(SII(I)).Remove()
            Next I
        Catch E
            Return
        End Try

    End Sub
    Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        lvAddtoSelected()
    End Sub


    ''' <summary>
    ''' Mirror of lvAddtoSelected: selected ListView2 rows go back to ListView1, highest index
    ''' first. Duplicates are dropped, and there is no exception handler.
    ''' </summary>
    Private Sub lvRemoveFromSelected()
        Dim FoundDup As Boolean
        Dim I, J As Integer
        Dim SII() As Integer
        Dim arr(1) As String
        Dim LVI As ListViewItem
        Dim itm As Integer

        If ListView2.SelectedItems.Count = 0 Then Exit Sub

        ' SelectedItems and SelectedIndices have the same count, so SII has one slot per selected
        ' row.
        ReDim SII(ListView2.SelectedItems.Count - 1)
        itm = 0
        For K As Integer = 0 To ListView2.SelectedIndices.Count - 1
            Dim Idx As Integer = ListView2.SelectedIndices(K)
            SII(K) = Idx
        Next
        'I is the Index with respect to the listview

        For I = SII.Length - 1 To 0 Step -1
            FoundDup = False
            For J = ListView1.Items.Count - 1 To 0 Step -1
                If SII(I) < ListView2.Items.Count Then
                    If ListView1.Items(J).Text = ListView2.Items(SII(I)).Text Then
                        FoundDup = True
                        Exit For
                    End If
                End If
                If FoundDup = True Then Exit For
            Next J
            If FoundDup = False Then
                arr(0) = ListView2.Items(SII(I)).Text
                arr(1) = ListView2.Items(SII(I)).SubItems(1).Text
                LVI = New ListViewItem(arr)
                ListView1.Items.Add(LVI)
            End If
            ' Removed even when the name was already in ListView1, which only drops the duplicate.
            ListView2.Items(SII(I)).Remove()
        Next I

    End Sub
    Private Sub bRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemove.Click
        lvRemoveFromSelected()
    End Sub


    ''' <summary>
    ''' Moves every ListView1 row into ListView2 and leaves ListView1 empty. It walks backwards so
    ''' RemoveAt(I) never disturbs rows not yet visited. Rows added during the loop take part in
    ''' later duplicate checks, so two ListView1 rows with the same name end up as one row in
    ''' ListView2.
    ''' </summary>
    Private Sub bAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAddAll.Click
        Dim I, J As Integer
        Dim FoundDup As Boolean
        Dim arr(1) As String
        Dim LVI As ListViewItem
        For I = ListView1.Items.Count - 1 To 0 Step -1
            FoundDup = False
            For J = 0 To ListView2.Items.Count - 1
                If ListView2.Items(J).Text = ListView1.Items(I).Text Then
                    FoundDup = True
                    Exit For
                End If
                If FoundDup = True Then Exit For
            Next J
            If FoundDup = False Then
                arr(0) = ListView1.Items(I).Text
                arr(1) = ListView1.Items(I).SubItems(1).Text
                LVI = New ListViewItem(arr)
                ListView2.Items.Add(LVI)
            End If
            ListView1.Items.RemoveAt(I)
        Next I

    End Sub

    ''' <summary>
    ''' Mirror of bAddAll_Click: empties ListView2 into ListView1, skipping names already there.
    ''' </summary>
    Private Sub bRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemoveAll.Click
        Dim I, J As Integer
        Dim FoundDup As Boolean
        Dim arr(1) As String
        Dim LVI As ListViewItem
        For I = ListView2.Items.Count - 1 To 0 Step -1
            FoundDup = False
            For J = 0 To ListView1.Items.Count - 1
                If ListView2.Items(I).Text = ListView1.Items(J).Text Then
                    FoundDup = True
                    Exit For
                End If
                If FoundDup = True Then Exit For
            Next J
            If FoundDup = False Then
                arr(0) = ListView2.Items(I).Text
                arr(1) = ListView2.Items(I).SubItems(1).Text
                LVI = New ListViewItem(arr)
                ListView1.Items.Add(LVI)
            End If
            ListView2.Items.RemoveAt(I)
        Next I

    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub


    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' Double-clicking a row is the same as pressing Add.
        lvAddtoSelected()
    End Sub

    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        ' Double-clicking a chosen row is the same as pressing Remove.
        lvRemoveFromSelected()
    End Sub
    ''' <summary>
    ''' Runs when either dropdown changes. It clears ListView1, rebuilds it from the current
    ''' filters, removes names already chosen, shows domaindetails only for an AD domain, and
    ''' updates the device count.
    ''' </summary>
    Private Sub SelectionChanged()
        Dim found As Boolean
        Dim I, J As Long

        ListView1.Items.Clear()
        If DoingDomains = True Then
            Select Case ddbDomains.SelectedIndex
                Case 0
                    ListView1.Items.Clear()
                    For I = 0 To GLobals.Win_WorkGroups.Count - 1
                        Dim ARR4() As String = {GLobals.Win_WorkGroups(CInt(I)).Name, "Workgroup"}
                        Dim LVI As ListViewItem = New ListViewItem(ARR4)
                        ListView1.Items.Add(LVI)
                    Next I
                    For I = 0 To GLobals.NT_DomainList.Count - 1
                        Dim ARR4() As String = {GLobals.NT_DomainList(CInt(I)).Name, "NT Domain"}
                        Dim LVI As ListViewItem = New ListViewItem(ARR4)
                        ListView1.Items.Add(LVI)
                    Next I
                    Dim ADFunct As ADDevClass = New ADDevClass
                    For I = 0 To GLobals.AD_DomainList.Count - 1
                        Dim ARR4() As String = {GLobals.FixName(ADFunct.GetDomainFQDN(GLobals.AD_DomainList(CInt(I)).Name)), "AD"}
                        Dim LVI As ListViewItem = New ListViewItem(ARR4)
                        ListView1.Items.Add(LVI)
                    Next I
                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = CStr(ddbDomains.Items(0))
                    End If
            End Select
        Else
            ' GetFromList matches exact type texts, so each category asks for every spelling that
            ' means it. For example, "Domain Controllers" asks for DC, PDC, PrimaryDC, BackupDC
            ' and BDC.
            Select Case ddbDevices.Text
                Case "All"

                    GetFromList("DC")
                    GetFromList("PDC")
                    GetFromList("BDC")
                    GetFromList("Server")
                    GetFromList("WorkStation")
                    GetFromList("PrimaryDC")
                    GetFromList("BackupDC")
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

                Case "Non Windows Devices"

                    GetFromList("NON WINDOWS")

                Case "Servers"

                    GetFromList("Server")

                Case "NON NT based Windows Devices"

                    GetFromList("NON WINDOWS")

                Case "Windows"

                    GetFromList("Windows")

            End Select
        End If
        ' The inner loop stops at the first match, so each chosen name removes only its last
        ' matching row from ListView1.
        For I = 0 To ListView2.Items.Count - 1
            For J = ListView1.Items.Count - 1 To 0 Step -1
                If ListView2.Items(CInt(I)).Text = ListView1.Items(CInt(J)).Text Then
                    ListView1.Items(CInt(J)).Remove()
                    Exit For
                End If
            Next J
        Next I
        ' domaindetails is shown only when the domain filter names an AD domain.
        If GLobals.IsAdDomain(ddbDomains.Text) = True Then
            domaindetails.Visible = True
        Else
            domaindetails.Visible = False
        End If
        ' Counts what is left after the chosen devices have been removed.
        AllCount.Text = "Devices:" + ListView1.Items.Count.ToString
    End Sub
    Private Sub ddbDevices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddbDevices.SelectedIndexChanged
        SelectionChanged()
    End Sub

    Private Sub ddbDevices_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ddbDevices.MouseUp
    End Sub


    Private Sub ddbDevices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.Click

    End Sub

    Private Sub ddbDevices_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.ContextMenuChanged

    End Sub

    Private Sub ddbDomains_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddbDomains.SelectedIndexChanged
        SelectionChanged()
    End Sub
    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        ' Closes without writing GLobals.SearchStuff or GlobalCollection, since only bnOk writes
        ' them.
        Close()
    End Sub

    ''' <summary>
    ''' Queues the chosen device names into GLobals.GlobalCollection and sets the query type, under
    ''' the GLobals.GlobalInUse flag shared with other code. While the flag is set it shows a
    ''' GlInUse notice and waits.
    ''' </summary>
    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)
        Dim GlInUseF As GlInUse
        Dim I As Integer
        If GLobals.GlobalInUse = True Then
            GlInUseF = New GlInUse
            GlInUseF.Show()
        End If
        ' A busy wait that pumps messages, so the code holding the flag can run and clear it.
        While GLobals.GlobalInUse = True
            Application.DoEvents()
        End While
        Try
            ' If the flag was never set, GlInUseF is Nothing; reading Visible then throws, and the
            ' empty handler absorbs it.
            If (GlInUseF.Visible = True) Then GlInUseF.Close()
        Catch E As Exception

        End Try
        ' Claims the flag so no other code touches GlobalCollection while names are queued.
        GLobals.GlobalInUse = True

        For I = 0 To ListView2.Items.Count - 1
            ' Enqueue appends to whatever the queue already holds; it is not cleared here.
            GLobals.GlobalCollection.Enqueue(ListView2.Items(I).Text)
        Next I
        GLobals.SearchStuff.QueryType = GLobals.DetailedQuery
        GLobals.GlobalInUse = False

    End Sub

    ''' <summary>
    ''' Needs at least one chosen device and one chosen property. It stores the class and
    ''' properties, parses the where clause, hands over the devices, and then ends the dialog with
    ''' OK. Picking class Win32_OperatingSystem with Caption and Version gives WMIQueryParameters =
    ''' "Win32_OperatingSystem;Caption;Version".
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click
        Dim T As GLobals.SearchParameters
        Dim TAR() As String
        Dim LT As Integer
        Dim LastOp As Integer
        Dim S As String
        Dim K As Integer
        Dim I As Integer
        Dim Field1 As String = Nothing, op1 As String = Nothing, Field2 As String = Nothing

        If ListView2.Items.Count = 0 Then
            MsgBox("No devices selected.  Click Cancel or modify your search criterea")
            Return
        End If
        If ListBox2.SelectedItems.Count = 0 Then
            MsgBox("No properties selected.  Click Cancel or modify your search criterea")
            Return
        End If

        'NOTE, the list contains the WMI Class name and property name  Properties are separated by ";" 
        S = ComboBox1.Text
        For Each I In ListBox2.SelectedIndices
            S = S & ";" & ListBox2.Items(I)
        Next
        ' Written before the parse, so it keeps the new value even if the parse later fails and
        ' the dialog stays open.
        WMIGlobals.WMIQueryParameters = S
        Try
            TAR = TextBox2.Text.Split(ControlChars.Cr)
            LT = 0
            For I = 0 To TAR.Length - 1
                If TAR(I).Length > 0 Then
                    S = TAR(I)
                    K = InStr(S, vbLf)
                    If K > 0 Then S = Mid(S, K + 1, S.Length)
                    S = Trim(S)
                    Dim O As Integer = 0
                    LastOp = 0
                    ' LastOp is 0 for the first clause, 1 for a line starting "AND '" and 2 for
                    ' one starting "OR '".
                    K = InStr(S.ToUpper, "AND '")
                    If K = 1 Then
                        LastOp = 1
                    End If
                    K = InStr(S.ToUpper, "OR '")
                    If K = 1 Then
                        LastOp = 2
                    End If
                    If LastOp > 0 Then
                        ' Cuts off the connector: for "OR 'Caption' Contains 'Win'" K is 3, and
                        ' after the trim S is "'Caption' Contains 'Win'".
                        K = InStr(S, " '")
                        S = Mid(S, K, S.Length)
                    End If
                    If LastOp > 0 And TAR.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Sub
                    End If
                    S = Trim(S)
                    ' Finds the closing quote of the property name: in "'Caption' Contains 'Win'"
                    ' K = 9, so Field1 = "'Caption'" and S becomes "Contains 'Win'".
                    K = InStr(2, S, "'")
                    If K > 0 Then
                        Field1 = Mid(S, 1, K)
                        S = Mid(S, K + 1, S.Length)
                        S = Trim(S)
                    End If
                    ' Splits the operator from the value: K = 9 gives op1 = "Contains" and Field2
                    ' = "'Win'". Lines made by Button2 always end with a quoted value, even an
                    ' empty '' for "is blank". A line without one leaves Field2 as Nothing, its
                    ' Replace throws, and the handler reports the error.
                    K = InStr(2, S, " '")
                    If K > 0 Then
                        Field2 = Mid(S, K, S.Length)
                        S = Mid(S, 1, K - 1)
                        S = Trim(S)
                        op1 = Trim(S)
                        Field2 = Trim(Field2)
                        op1 = Trim(op1)
                        Field1 = Trim(Field1)
                    End If
                    ' Grows Options by one for each non-empty line; LT counts the lines accepted
                    ' so far.
                    ReDim Preserve T.Options(LT)
                    ' Field1 is stored as the 1-based position of the property in Where1, as text,
                    ' and is "-1" when the name is not listed.
                    T.Options(LT).Field1 = CStr(GetDropDownIndex(Field1))
                    T.Options(LT).op1 = op1
                    ' The quotes are removed, so 'Win' is stored as Win.
                    T.Options(LT).field2 = Field2.Replace("'", "")
                    T.Options(LT).andoroption = LastOp
                    ' Slot 0 holds the class and slots 1..n the selected properties. The array is
                    ' rebuilt with the same contents on every line, so an empty where box leaves T
                    ' with no Options and no OtherParameters.
                    ReDim Preserve T.OtherParameters(ListBox2.SelectedItems.Count)
                    T.OtherParameters(0) = (ComboBox1.Text)
                    Dim K1 As Integer = 1
                    For Each K In ListBox2.SelectedIndices
                        T.OtherParameters(K1) = ListBox2.Items(K)
                        K1 = K1 + 1
                    Next
                    ' Clears the parts so the next line cannot inherit values from this one.
                    Field1 = String.Empty
                    op1 = String.Empty
                    Field2 = String.Empty
                    LT = LT + 1
                End If
            Next
            GLobals.SearchStuff = T
        Catch ex As Exception
            MsgBox("Error in Where Statement ")
            Return
        End Try
        'Get all selected Devices
        GetGlobalSelectionsDev(GLobals.DetailedQuery)
        ' Setting DialogResult closes the dialog when it is shown modally and reports OK to the
        ' caller.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ddbDomains_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ddbDomains.MouseUp

    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Select Case e.Node.ImageIndex
            Case 1
            Case 2
        End Select
    End Sub
    ''' <summary>
    ''' Binds each child of the directory entry at ContainerPath through ADSI and reads its name and
    ''' Description. Each child sits in its own Try, so one that fails to bind or has no Description
    ''' does not stop the loop.
    ''' </summary>
    Private Sub EnumEveryThing(ByVal ContainerPath As String)
        Dim found As Boolean
        Dim path As String = ContainerPath
        Dim dirEntry As DirectoryEntry = New DirectoryEntry(path)

        found = False

        Dim desc As String
        Dim de As DirectoryEntry
        For Each de In dirEntry.Children
            Try
                Dim ent As ActiveDs.IADs = CType(GetObject(de.Path), ActiveDs.IADs)
                Dim name As String
                Try
                    name = de.Name
                Catch ExT As Exception
                    name = ""
                End Try
                Try
                    ' Late-bound read through CObj; a missing Description leaves desc empty.
                    desc = CStr(CObj(ent).Description)
                Catch ExT As Exception
                    desc = ""
                End Try
            Catch E As Exception
            End Try

        Next de

    End Sub


    ''' <summary>
    ''' Clears FileSelPath and takes row 0 of whichever list has a selection, checking ListView1
    ''' first. Without any selection it only shows a message.
    ''' </summary>
    Private Sub bnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GLobals.FileSelPath = ""
        If ListView1.SelectedIndices.Count > 0 Then
            GLobals.FileStartDev = ListView1.Items(0).Text
        Else
            If ListView2.SelectedIndices.Count > 0 Then
                GLobals.FileStartDev = ListView2.Items(0).Text
            Else
                MsgBox("You have to click on a device to browse")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Fetches the named class definition from root\cimv2 on the local machine and returns True
    ''' only when one of its properties is named Caption, ignoring case; otherwise it returns False.
    ''' </summary>
    Private Function WMIPropisValid(ByVal classname As String) As Boolean
        Dim I As Short
        Dim objCT As Object
        Dim objCT2 As Object
        Dim objCT3 As Object
        Dim S As String
        Dim GetExact As SelectQuery
        Dim lookin As String


        WMIPropisValid = False
        lookin = classname
        GetExact = New SelectQuery(lookin)

        objCT2 = GetObject("winmgmts:\\localhost\root\cimv2")
        Dim exact As Object = objCT2.Get(lookin)

        For Each objCT3 In exact.properties_
            S = objCT3.name.toupper
            If S.ToUpper = "CAPTION" Then Return True
        Next

    End Function


    ''' <summary>
    ''' Reads the class-name cache like ShowWMIClasses, but without an error handler. If the file
    ''' still does not exist after the build dialog, it writes the combo box items to that path.
    ''' </summary>
    Private Sub OldShowWMIClasses()
        Dim reader As Object
        Dim stuff As String
        Dim pathToook As String
        Dim objCT As Object

        objCT = GetObject("winmgmts:\\localhost\root\cimv2")
        pathToook = GLobals.DefDir & "WMIClasses.dat"
        ComboBox1.Items.Clear()
        If (Not System.IO.File.Exists(pathToook)) Then
            Dim FBuild As frmWMIBuild = New frmWMIBuild
            FBuild.ShowDialog(Me)
        End If
        If System.IO.File.Exists(pathToook) Then
            Dim objReader As System.IO.StreamReader = New System.IO.StreamReader(pathToook)
            stuff = objReader.ReadLine
            Do Until stuff Is Nothing
                ComboBox1.Items.Add(stuff)
                stuff = objReader.ReadLine
            Loop
            objReader.Close()
        End If

        ComboBox1.Text = CStr(ComboBox1.Items(0))
        If Not System.IO.File.Exists(pathToook) Then
            Dim objreader1 As New System.IO.StreamWriter(pathToook)
            For Z As Integer = 0 To ComboBox1.Items.Count - 1
                Dim XL As String = CStr(ComboBox1.Items(Z))
                objreader1.WriteLine(XL)
            Next
            objreader1.Close()
        End If

    End Sub

    ''' <summary>
    ''' WMIClasses.dat in GLobals.DefDir holds one WMI class name per line. If it is missing,
    ''' frmWMIBuild is shown modally to create it; then each line goes into ComboBox1 and the first
    ''' one is selected.
    ''' </summary>
    Private Sub ShowWMIClasses()
        Dim reader As Object
        Dim stuff As String
        Dim pathToook As String
        Dim objCT As Object

        Try

            ' The connection result is not read, but a failure to reach local WMI jumps straight
            ' to the handler, so no classes are loaded.
            objCT = GetObject("winmgmts:\\localhost\root\cimv2")
            pathToook = GLobals.DefDir & "WMIClasses.dat"
            ComboBox1.Items.Clear()
            If (Not System.IO.File.Exists(pathToook)) Then
                Dim FBuild As frmWMIBuild = New frmWMIBuild
                FBuild.ShowDialog(Me)
            End If
            If System.IO.File.Exists(pathToook) Then
                Dim objReader As System.IO.StreamReader = New System.IO.StreamReader(pathToook)
                stuff = objReader.ReadLine
                Do Until stuff Is Nothing
                    ComboBox1.Items.Add(stuff)
                    stuff = objReader.ReadLine
                Loop
                objReader.Close()
                ' An empty file makes Items(0) out of range, and the handler reports it as a
                ' message.
                ComboBox1.Text = CStr(ComboBox1.Items(0))
            End If
        Catch ex As Exception
            MsgBox("Unable to create WMI Class list file " + ex.Message)
        End Try


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim FF As FileExclusions = New FileExclusions
        ' Opens FileExclusions modally.
        FF.ShowDialog(Me)

    End Sub
    ''' <summary>
    ''' Lists every property of the chosen class, taken from the local machine's class definition,
    ''' in ListBox2 (output columns) and Where1 (filter fields). A class with no properties leaves
    ''' Where1 empty, and Items(0) then raises an out-of-range exception.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim I As Integer
        Dim objCT As Object
        Dim objCT2 As Object
        Dim objCT3 As Object
        Dim S As String
        Dim GetExact As SelectQuery
        Dim lookin As String

        I = ComboBox1.SelectedIndex
        lookin = CStr(ComboBox1.Items(I))

        GetExact = New SelectQuery(lookin)

        objCT2 = GetObject("winmgmts:\\localhost\root\cimv2")
        Dim exact As Object = objCT2.Get(lookin)

        ListBox2.Items.Clear()
        Where1.Items.Clear()
        For Each objCT3 In exact.properties_
            ListBox2.Items.Add(objCT3.name)
            Where1.Items.Add(objCT3.name)
        Next

        Where1.Text = CStr(Where1.Items(0))


    End Sub


    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Selecting every property one at a time.
    ''' </summary>
    Private Sub bnSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnSelAll.Click
        Dim I As Integer
        For I = 0 To ListBox2.Items.Count - 1
            ListBox2.SetSelected(I, True)
        Next I
    End Sub

    ''' <summary>
    ''' Clears every property selection.
    ''' </summary>
    Private Sub bnUnSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnUnSelAll.Click
        Dim I As Integer
        For I = 0 To ListBox2.Items.Count - 1
            ListBox2.SetSelected(I, False)
        Next I
    End Sub

    ''' <summary>
    ''' Parses TextBox2 much like bnOk but returns the result instead of storing it. This version
    ''' neither strips the leading LF nor trims each line before checking for AND/OR, and it keeps
    ''' the quotes in field2. Any exception shows a message and returns the default structure.
    ''' </summary>
    Private Function GetSearchParmOptions() As GLobals.SearchParameters
        Try
            Dim TAR() As String
            Dim S As String

            Dim LastOp As Integer
            Dim Field1 As String = Nothing, op1 As String = Nothing, Field2 As String = Nothing
            Dim LT As Integer
            Dim O, K As Integer
            Dim Temp As GLobals.SearchParameters
            TAR = TextBox2.Text.Split(ControlChars.Cr)
            LT = 0
            For I As Integer = 0 To TAR.Length - 1
                If TAR(I).Length > 0 Then
                    S = TAR(I)
                    O = 0

                    LastOp = 0
                    K = InStr(S.ToUpper, "AND '")
                    If K = 1 Then
                        LastOp = 1
                    End If
                    K = InStr(S.ToUpper, "OR '")
                    If K = 1 Then
                        LastOp = 2
                    End If
                    If LastOp > 0 Then
                        K = InStr(S, " '")
                        S = Mid(S, K, S.Length)
                    End If
                    If LastOp > 0 And TAR.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                    End If
                    K = InStr(2, S, "'")
                    If K > 0 Then
                        Field1 = Mid(S, 1, K)
                        S = Mid(S, K + 1, S.Length)
                        S = Trim(S)
                    End If
                    K = InStr(2, S, " '")
                    If K > 0 Then
                        Field2 = Mid(S, K, S.Length)
                        S = S.Remove(K, S.Length)
                        op1 = Trim(S)
                    End If
                    ReDim Preserve Temp.Options(LT)
                    Temp.Options(LT).Field1 = CStr(GetDropDownIndex(Field1))
                    Temp.Options(LT).op1 = op1
                    Temp.Options(LT).field2 = Field2
                    Temp.Options(LT).andoroption = LastOp
                    ReDim Preserve Temp.OtherParameters(ListBox2.SelectedItems.Count)
                    Temp.OtherParameters(0) = (ComboBox1.Text)
                    Dim K1 As Integer = 1
                    For Each K In ListBox2.SelectedItems
                        Temp.OtherParameters(K1) = ListBox2.Items(K)
                        K1 = K1 + 1
                    Next
                    Field1 = String.Empty
                    op1 = String.Empty
                    Field2 = String.Empty
                    LT = LT + 1
                End If
            Next
            GetSearchParmOptions = Temp
        Catch E As Exception
            MsgBox("Error in Statement")
        End Try

    End Function
    ''' <summary>
    ''' Same line parse as bnOk, returned to the caller. OtherParameters is filled once after the
    ''' loop, so it is set even when the where box is empty. On an exception the message is shown
    ''' and the default result comes back with OtherParameters Nothing, which bnFav treats as
    ''' failure.
    ''' </summary>
    Private Function GetSearchParms2() As GLobals.SearchParameters
        Dim TAR() As String
        Dim LastOp As Integer
        Dim Field1 As String = Nothing, op1 As String = Nothing, Field2 As String = Nothing
        Dim S, S1 As String
        Dim LT As Integer
        Dim K, O As Integer
        Dim Temp As GLobals.SearchParameters
        Dim I, J As Integer

        Try
            TAR = TextBox2.Text.Split(ControlChars.Cr)
            LT = 0
            For I = 0 To TAR.Length - 1
                If TAR(I).Length > 0 Then
                    S = TAR(I)
                    O = InStr(S, vbLf)
                    If O > 0 Then S = Mid(S, O + 1, S.Length)
                    S = Trim(S)
                    J = 0
                    LastOp = 0
                    K = InStr(S.ToUpper, "AND '")
                    If K = 1 Then
                        LastOp = 1
                    End If
                    K = InStr(S.ToUpper, "OR '")
                    If K = 1 Then
                        LastOp = 2
                    End If
                    If LastOp > 0 Then
                        K = InStr(S, " '")
                        S = Mid(S, K, S.Length)
                    End If
                    ' Exit Function here also returns the default structure to the caller.
                    If LastOp > 0 And TAR.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Function
                    End If
                    S = Trim(S)
                    K = InStr(2, S, "'")
                    If K > 0 Then
                        Field1 = Mid(S, 1, K)
                        S = Mid(S, K + 1, S.Length)
                        S = Trim(S)
                    End If
                    K = InStr(2, S, " '")
                    If K > 0 Then
                        Field2 = Mid(S, K, S.Length)
                        S = Mid(S, 1, K - 1)
                        S = Trim(S)
                        op1 = Trim(S)
                        Field2 = Trim(Field2)
                        op1 = Trim(op1)
                        Field1 = Trim(Field1)
                    End If
                    ReDim Preserve Temp.Options(LT)
                    Temp.Options(LT).Field1 = CStr(GetDropDownIndex(Field1))
                    Temp.Options(LT).op1 = op1
                    Temp.Options(LT).field2 = Field2.Replace("'", "")
                    Temp.Options(LT).andoroption = LastOp
                    Field1 = String.Empty
                    op1 = String.Empty
                    Field2 = String.Empty
                    LT = LT + 1
                End If
            Next
            ' Slot 0 is the class and slots 1..n are the selected properties, in index order.
            ReDim Preserve Temp.OtherParameters(ListBox2.SelectedItems.Count)
            Temp.OtherParameters(0) = (ComboBox1.Text)
            J = 1
            For Each K In ListBox2.SelectedIndices
                Temp.OtherParameters(J) = ListBox2.Items(K)
                J = J + 1
            Next

            GetSearchParms2 = Temp
        Catch E As Exception
            MsgBox("Error in Where Statement ")
        End Try

    End Function
    ''' <summary>
    ''' Strips quotes from vname and returns the 1-based position of the first Where1 item equal to
    ''' it ignoring case, or -1 when none matches. With Where1 = {"Caption","Version"}, "'version'"
    ''' gives 2. Where1 is refilled by the class change and by the tab switch, so the number refers
    ''' to its contents at parse time. A Nothing vname throws.
    ''' </summary>
    Private Function GetDropDownIndex(ByVal vname As String) As Integer
        Dim I As Integer
        Dim Vn As String
        Dim Vn1 As String

        For I = 0 To Where1.Items.Count - 1
            Vn = CStr(Where1.Items(I))
            Vn1 = vname.Replace("'", "")
            If Vn.ToUpper = Vn1.ToUpper Then
                Return I + 1
            End If

        Next I
        Return -1
    End Function

    ''' <summary>
    ''' Saves the current devices, properties and where clause as a favorite. It needs at least one
    ''' device and one property and a parse that succeeds, then asks for a path through frmAddFavs
    ''' and passes everything to LBFavs.SaveFavorites under the "WMI" type.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        Dim I As Integer
        Dim CNames() As String
        Dim [myClass] As LBFavs = New LBFavs
        Dim Dset As DataSet
        Dim SParms As GLobals.SearchParameters
        Dim ListOfFields() As String
        Dim S, lvname As String
        Dim K As Integer
        Dim Arr() As String
        Dim FAVForm As frmAddFavs
        Dim DefDir As String
        Dim OtherInfo As String

        If ListView2.Items.Count = 0 Then
            MsgBox("Please select at least one device")
            Return
        End If
        'Test THE FORM. GET WHERE CLAUSE
        If ListBox2.SelectedItems.Count = 0 Then
            MsgBox("No Classes are selected.  Please select at least one property before Saving this favorite")
            Return
        End If
        SParms = GetSearchParms2()
        ' GetSearchParms2 always fills OtherParameters when it succeeds, so Nothing here means the
        ' parse failed and was already reported.
        If SParms.OtherParameters Is Nothing Then Return
        '( pull the selected Where Clause )

        ReDim ListOfFields(ListBox2.SelectedItems.Count)
        K = 1
        ListOfFields(0) = ComboBox1.Text
        For Each S In ListBox2.SelectedIndices()
            ListOfFields(K) = ListBox2.Items(CInt(S))
            K = K + 1
        Next

        FAVForm = New frmAddFavs
        FAVForm.DefaultContainer = GLobals.DetailedQuery
        ' Any result other than OK cancels the save.
        If FAVForm.ShowDialog(Me) = DialogResult.OK Then
        Else
            Exit Sub
        End If
        ' The chosen path comes back through LANBmain.SaveFaveName rather than from the dialog
        ' object.
        lvname = LANBmain.SaveFaveName
        If lvname Is Nothing Then Return
        If lvname.Length = 0 Then Return
        OtherInfo = String.Empty
        Arr = lvname.Split(CChar("\"))

        ' The path must contain \Favorites, in any case. With "C:\App\Favorites\Net\MyQuery" K is
        ' 7.
        K = InStr(lvname.ToUpper, "\FAVORITES")
        If K = 0 Then
            MsgBox("Error saving favorites.  Invalid path!")
            Return
        End If
        Try
            OtherInfo = lvname
            ' K + 11 skips the 11 characters of "\Favorites\", leaving "Net\MyQuery".
            OtherInfo = Mid(OtherInfo, K + 11, OtherInfo.Length)
            ' When a subfolder remains, the leaf and its backslash are cut off: 11 - (7 + 1)
            ' leaves "Net". When only the leaf remains, as in "C:\App\Favorites\MyQuery", the
            ' folder becomes GLobals.DefDir & "Favorites".
            If OtherInfo.ToUpper <> Arr(Arr.Length - 1).ToUpper Then
                OtherInfo = Mid(OtherInfo, 1, OtherInfo.Length - (Arr(Arr.Length - 1).Length + 1))
            Else
                OtherInfo = GLobals.DefDir & "Favorites"
            End If
            ' The favorite's name is the last path segment, "MyQuery" in the example.
            lvname = Arr(Arr.Length - 1)
        Catch ex As Exception
        End Try
        'NOW, GET THE SELECTED STUFF
        ReDim CNames(ListView2.Items.Count - 1)
        For I = 0 To ListView2.Items.Count - 1
            CNames(I) = ListView2.Items(I).Text
        Next I
        If [myClass].SaveFavorites("WMI", CNames, SParms, lvname, SParms.OtherParameters, OtherInfo) = False Then
            MsgBox("Save Favorites Failed")
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Clears the where clause and hides AND/OR, so the next clause added is again treated as
        ' the first.
        TextBox2.Text = ""
        rband.Visible = False
        rbor.Visible = False
    End Sub

    ''' <summary>
    ''' Appends one clause line in the form 'Property' Operator 'Value'; the single quotes are what
    ''' bnOk uses to split the parts. Once the radios are visible each new line gets an AND or OR
    ''' prefix, so a second clause of Caption contains Win with OR checked reads "OR 'Caption'
    ''' Contains 'Win'".
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim S As String
        S = "'" & Where1.Text & "' " & WhereOpts.Text & " '" & WhereData.Text & "'"
        If rband.Visible = True Then
            If rband.Checked Then
                S = "AND " + S
            Else
                S = "OR " + S
            End If
        End If
        If TextBox2.Text.Length > 0 Then
            TextBox2.Text = TextBox2.Text + vbCrLf + S
        Else
            TextBox2.Text = S
        End If
        ' After the first line the connector choice appears, with OR preselected.
        If rband.Visible = False Then
            If TextBox2.Text.Length > 0 Then
                rband.Visible = True
                rbor.Visible = True
                rbor.Checked = True
            End If
        End If
        ' Clears the value box for the next clause; the property and operator stay as chosen.
        WhereData.Text = ""
    End Sub

    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click
        ' Opens the WMI topic only when DetailedQuery is "WMI" ignoring case, and the general
        ' features topic otherwise.
        Select Case GLobals.DetailedQuery.ToUpper
            Case "WMI"
                Help.ShowHelp(Me, GLobals.Helpfile, "wmiquery.htm")
            Case Else
                Help.ShowHelp(Me, GLobals.Helpfile, "lbfeatures.htm")
        End Select

    End Sub

    ''' <summary>
    ''' On the second tab, Where1 is refilled with the selected properties, or with all of them when
    ''' none is selected. This changes which positions GetDropDownIndex returns for the where
    ''' clause. Errors are swallowed.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Dim I As Integer
        Try
            I = TabControl1.SelectedIndex
            Select Case I
                Case 1
                    Where1.Items.Clear()
                    If ListBox2.SelectedItems.Count = 0 Then
                        For I = 0 To ListBox2.Items.Count - 1
                            Where1.Items.Add(ListBox2.Items(I))
                        Next
                    Else
                        For Each I In ListBox2.SelectedIndices
                            Where1.Items.Add(ListBox2.Items(I))
                        Next
                    End If
            End Select
        Catch ex As Exception
        End Try

    End Sub
End Class
