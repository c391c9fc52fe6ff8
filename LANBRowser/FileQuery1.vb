Imports ADODB
Imports System.Data.SqlClient
Imports System.Management
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.IO


Public Class FileQuery1
    Inherits System.Windows.Forms.Form
    Dim DUMMY = "_DUMMY"
    Dim Initialized As Boolean = False
    Dim SearchParms As GLobals.SearchParameters
    Dim SelDeviceList As New Queue
    ''' <summary>
    ''' True only when DetailedQuery, upper-cased, is "DOMAIN USERS" or "DOMAINGROUPS" (set in
    ''' FrmInit); the lists then hold workgroup and domain names instead of devices, and GetFromList
    ''' adds nothing.
    ''' </summary>
    Dim DoingDomains As Boolean = False

    ''' <summary>
    ''' The caption set here is overwritten again in FileQuery1_Load, which also maps NTFSPERMS to a
    ''' friendlier title.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Text = GLobals.DetailedQuery
        ' FrmInit must run after InitializeComponent because it fills ListView1, ListView2,
        ' ddbDomains and ddbDevices, which exist only once the designer code has created them; it
        ' therefore runs before the Load event.
        FrmInit()

    End Sub

    ''' <summary>
    ''' Saves the include-file checkbox, the path text and the recursion depth so GetFileRegSetting
    ''' can restore them the next time the form opens for the same query kind.
    ''' </summary>
    Private Sub SetFileRegSetting()
        Dim incfile As String
        Dim recurse As String
        Dim PropName As String
        Dim val As String
        Dim reccount As String
        Dim path As String
        ' The three value names per query kind must match the ones in GetFileRegSetting exactly,
        ' or saved settings are never found on reload; an unknown kind shows a message and writes
        ' nothing.
        Select Case GLobals.DetailedQuery.ToUpper
            Case "NTFSPERMS"
                incfile = "FileSecurityIncludeFile"
                path = "FileSecurityPath"
                recurse = "FileSecurityrecurse"


            Case "FILEPROPERTIES"
                incfile = "FilePropertiesIncludeFile"
                path = "FilePropertyPath"
                recurse = "FilePropertyrecurse"

            Case "FILECONTENT"
                incfile = "FileContentIncludeFile"
                path = "FileContentPath"
                recurse = "FileContentrecurse"

            Case Else
                MsgBox("SetFileRegsetting:Error Unknown Procedure " & GLobals.DetailedQuery)
                Exit Sub
        End Select
        ' Stored as "1" or "0"; GetFileRegSetting ticks the box only when Val of the stored text
        ' equals 1.
        If cbFileSec.Checked Then
            val = "1"
        Else
            val = "0"
        End If
        If tbQueryString.Text.Length > 0 Then
            PropName = tbQueryString.Text
        Else
            PropName = String.Empty
        End If
        ' "0" stands for "recurse all"; any other depth is stored as the raw textbox text. For
        ' example rbreconly with "3" stores "3", and on reload a nonzero value selects rbreconly
        ' and puts "3" back in the textbox.
        If rbrecall.Checked Then
            reccount = "0"
        Else
            reccount = tbreccount.Text
        End If

        Me.SetFileRegSettings(incfile, val)
        SetFileRegSettings(path, PropName)
        SetFileRegSettings(recurse, reccount)

    End Sub
    ''' <summary>
    ''' Opens GLobals.AppRegParmPath under HKEY_LOCAL_MACHINE for writing, stores one string value
    ''' and closes the key, so each of the three calls from SetFileRegSetting opens and closes the
    ''' key separately.
    ''' </summary>
    Private Sub SetFileRegSettings(ByVal kname As String, ByVal kval As String)
        Dim reg As RegistryKey
        Dim Val As String

        ' OpenSubKey returns Nothing when the key does not exist; nothing here catches what
        ' SetValue then raises, so it reaches the calling handler.
        reg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(GLobals.AppRegParmPath, True)

        Val = kval
        reg.SetValue(kname, Val)
        reg.Close()
        reg = Nothing

    End Sub
    ''' <summary>
    ''' Mirror of SetFileRegSetting: reads the three values for the current query kind and pushes
    ''' them into cbFileSec, tbQueryString and the recursion radio buttons; any exception inside the
    ''' Try is swallowed and leaves the remaining controls as the designer set them.
    ''' </summary>
    Private Sub GetFileRegSetting()
        Dim incfile As String
        Dim recurse As String
        Dim PropName As String
        Dim incval As String
        Dim reccount As String
        Dim path As String
        Select Case GLobals.DetailedQuery.ToUpper
            Case "NTFSPERMS"
                incfile = "FileSecurityIncludeFile"
                path = "FileSecurityPath"
                recurse = "FileSecurityrecurse"


            Case "FILEPROPERTIES"
                incfile = "FilePropertiesIncludeFile"
                path = "FilePropertyPath"
                recurse = "FilePropertyrecurse"

            Case "FILECONTENT"
                incfile = "FileContentIncludeFile"
                path = "FileContentPath"
                recurse = "FileContentrecurse"

            Case Else
                MsgBox("GetFileRegsetting:Error Unknown Procedure " & GLobals.DetailedQuery)
        End Select
        Try
            incval = Me.ReadRegval(incfile)
            PropName = Me.ReadRegval(path)
            reccount = Me.ReadRegval(recurse)
            ' Val("1") = 1 ticks the box; any other text, including an empty string (Val gives 0),
            ' clears it.
            If Val(incval) = 1 Then
                cbFileSec.Checked = True
            Else
                cbFileSec.Checked = False
            End If
            If PropName.Length > 0 Then
                tbQueryString.Text = PropName
            Else
                tbQueryString.Text = String.Empty

            End If
            ' An empty count leaves the radio buttons unchanged. A stored "0" selects rbrecall;
            ' "2" selects rbreconly with textbox "2". A non-numeric value such as "abc" makes CDbl
            ' throw, which the Catch below swallows.
            If reccount.Length > 0 Then
                Dim cnt As Integer = CInt(Val(reccount))
                If CDbl(reccount) = 0 Then
                    rbrecall.Checked = True

                Else
                    rbreconly.Checked = True
                    rbrecall.Checked = False
                    tbreccount.Text = reccount.ToString
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the parameter key read-only and returns the named value converted with CStr; if
    ''' GetValue throws, String.Empty is returned instead.
    ''' </summary>
    Private Function ReadRegval(ByVal Valu As String) As String
        Dim retval As String
        Dim reg As RegistryKey

        reg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(GLobals.AppRegParmPath, False)
        Try
            retval = CStr(reg.GetValue(Valu))
        Catch ex As Exception
            retval = String.Empty
            Return retval
        End Try
        reg.Close()
        reg = Nothing
        Return retval

    End Function
    ''' <summary>
    ''' Runs after FrmInit (called from the constructor), so the device lists are already filled
    ''' when the saved file settings and the where-clause dropdowns are loaded here.
    ''' </summary>
    Private Sub FileQuery1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = GLobals.DetailedQuery
        If GLobals.DetailedQuery.ToUpper = "NTFSPERMS" Then
            Me.Text = "NTFS Permissions"

        End If
        Dim Helpcode As Integer
        Dim S As String

        GetFileRegSetting()
        ' The position of each entry matters: GetDropDownIndex turns a field name back into its
        ' index here, so Options.Field1 stores 0 for Device, 1 for File, 2 for Path and 3 for
        ' Permissions. Reordering or inserting entries changes what stored options mean.
        Where1.Items.Clear()
        Where1.Items.Add("Device")
        Where1.Items.Add("File")
        Where1.Items.Add("Path")
        Where1.Items.Add("Permissions")
        Where1.Text = CStr(Where1.Items(0))

        ' The operator text chosen here is copied verbatim into each where line by Button5_Click
        ' and later into Options.op1 by GetSearchParms2, so these exact strings are what the
        ' search receives.
        Whereopts.Items.Clear()
        Whereopts.Items.Add("Equals")
        Whereopts.Items.Add("Not equal to")
        Whereopts.Items.Add("Contains")
        Whereopts.Items.Add("Does not contain")
        Whereopts.Items.Add("is greater than")
        Whereopts.Items.Add("is less then")
        Whereopts.Items.Add("Begins with")
        Whereopts.Items.Add("ends with")
        Whereopts.Items.Add("is blank")
        Whereopts.Items.Add("is not blank")
        Whereopts.Text = CStr(Whereopts.Items(0))
    End Sub
    ''' <summary>
    ''' Fills ddbDomains with "All" followed by workgroups, NT domains and AD domains (the AD names
    ''' resolved to a fully qualified name through ADDevClass and passed through GLobals.FixName),
    ''' then fills ddbDevices with the device-type filters.
    ''' </summary>
    Private Sub ShowDomainTypes()
        Dim loopcounter As Integer
        Dim I As Integer
        Dim ADClass As ADDevClass
        Dim upperbound As Integer

        ddbDomains.Items.Clear()
        ddbDevices.Items.Clear()
        ' "All" must stay at index 0: SelectionChanged rebuilds the domain list only for
        ' SelectedIndex 0, and GetFromList treats the text "ALL" as matching every domain.
        ddbDomains.Items.Add("All")
        For I = 0 To GLobals.Win_WorkGroups.Count - 1
            ddbDomains.Items.Add(GLobals.Win_WorkGroups(I).Name)

        Next

        For I = 0 To GLobals.NT_DomainList.Count - 1
            ddbDomains.Items.Add(GLobals.NT_DomainList(I).Name)
        Next I
        ADClass = New ADDevClass
        For I = 0 To GLobals.AD_DomainList.Count - 1
            ddbDomains.Items.Add(GLobals.FixName(ADClass.GetDomainFQDN(GLobals.AD_DomainList(I).Name)))
        Next I
        If ddbDomains.Items.Count > 0 Then
            ddbDomains.Text = CStr(ddbDomains.Items(0))
        End If

        ddbDevices.Items.Clear()

        ' Each label must equal a Case in SelectionChanged exactly, including capitalisation,
        ' because that Select Case compares the raw dropdown text.
        ddbDevices.Items.Add("All")
        ddbDevices.Items.Add("Workstations")
        ddbDevices.Items.Add("Domain Controllers")
        ddbDevices.Items.Add("Non Domain Controllers")
        ddbDevices.Items.Add("Servers")
        ddbDevices.Items.Add("NON Windows")
        ddbDevices.Items.Add("Windows")
        ddbDevices.Text = CStr(ddbDevices.Items(0))

    End Sub


    ''' <summary>
    ''' Rebuilds the available list from the current dropdown choices and then drops every name
    ''' already chosen. Unlike SelectionChanged, the device branch appends to ListView1 without
    ''' clearing it first, and the domain branch acts only when ddbDomains is at index 0.
    ''' </summary>
    Private Sub RefreshAllDevs()
        Dim loopcounter As Integer
        Dim S As String
        Dim I As Integer
        Dim ADClass As ADDevClass
        Dim lstItem As ListViewItem
        Dim strar() As String

        If DoingDomains Then

            Select Case ddbDomains.SelectedIndex
                Case 0
                    ListView1.Items.Clear()
                    For I = 0 To GLobals.Win_WorkGroups.Count - 1
                        ReDim strar(1)
                        strar(0) = GLobals.Win_WorkGroups(I).Name
                        strar(1) = "Workgroup"

                        lstItem = New ListViewItem(strar)
                        ListView1.Items.Add(lstItem)
                        lstItem = Nothing
                    Next

                    For I = 0 To GLobals.NT_DomainList.Count - 1
                        ReDim strar(1)
                        strar(0) = GLobals.NT_DomainList(I).Name
                        strar(1) = "NT Domain"
                        lstItem = New ListViewItem(strar)
                        ListView1.Items.Add(lstItem)
                        lstItem = Nothing
                    Next I
                    ADClass = New ADDevClass
                    For I = 0 To GLobals.AD_DomainList.Count - 1
                        ReDim strar(1)
                        strar(0) = GLobals.FixName(ADClass.GetDomainFQDN(GLobals.AD_DomainList(I).Name))
                        strar(1) = "AD"

                        lstItem = New ListViewItem(strar)
                        ListView1.Items.Add(lstItem)
                        lstItem = Nothing
                    Next I
                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = CStr(ddbDomains.Items(0))
                    End If
            End Select

        Else
            Select Case ddbDevices.Text
                Case "All"
                    Call Me.GetFromList("DC")
                    Call Me.GetFromList("PDC")
                    Call Me.GetFromList("BDC")
                    Call Me.GetFromList("SERVER")
                    Call Me.GetFromList("Workstation")
                    Call Me.GetFromList("Windows")

                Case "Workstations"
                    Call Me.GetFromList("WORKSTATION")

                Case "Primary Domain Controllers"
                    Call Me.GetFromList("DC")
                    Call Me.GetFromList("PDC")

                Case "Backup Domain Controllers"
                    Call Me.GetFromList("BDC")

                Case "Non Domain Controllers"
                    Call Me.GetFromList("SERVER")

                Case "All NT Type Devices"
                    Call Me.GetFromList("DC")
                    Call Me.GetFromList("PDC")
                    Call Me.GetFromList("BDC")
                    Call Me.GetFromList("SERVER")
                    Call Me.GetFromList("Workstation")

                Case "NON Windows"
                    Call Me.GetFromList("NON WINDOWS")

                Case "Windows Devices"
                    Call Me.GetFromList("WINDOWS")

                Case "Servers"
                    Call Me.GetFromList("SERVER")
            End Select
        End If

        'remove domain selection
        For loopcounter = 0 To ListView2.Items.Count - 1
            For I = ListView1.Items.Count - 1 To 0 Step -1
                If ListView1.Items(I).Text = ListView2.Items(loopcounter).Text Then
                    'remove
                    ListView1.Items.RemoveAt(I)
                End If
            Next I
        Next loopcounter

    End Sub
    ''' <summary>
    ''' Appends to ListView1 each main-window row whose type column (SubItems(1)) equals S ignoring
    ''' case, so "Server" matches "SERVER", and whose domain column (SubItems(2)) equals the
    ''' ddbDomains text or ddbDomains reads "All". In domain mode the type may match but nothing is
    ''' added. Callers clear ListView1 first when they want a fresh list.
    ''' </summary>
    Private Sub GetFromList(ByVal S As String)
        Dim x As Long
        Dim j As Integer
        Dim Iteminlist() As String
        Dim LstItem As ListViewItem
        Dim ToBig As Boolean
        If LANBmain.MainForm.ListView1.Items.Count = 0 Then
            Exit Sub
        End If
        ' The progress bar appears only for more than 200 rows; Maximum is the row count and Value
        ' runs from 0 to count-1, so it always stays within range.
        If LANBmain.MainForm.ListView1.Items.Count > 200 Then
            ToBig = True
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = LANBmain.MainForm.ListView1.Items.Count

            ProgressBar1.Visible = True
        Else
            ToBig = False
        End If

        For x = 0 To LANBmain.MainForm.ListView1.Items.Count - 1
            If ToBig Then
                ProgressBar1.Value = CInt(x)
            End If
            ' Called once for every row scanned, before that row is compared.
            LANBmain.DoEvents()
            If LANBmain.MainForm.ListView1.Items(CInt(x)).SubItems(1).Text.ToUpper = S.ToUpper Then

                If Not DoingDomains Then

                    ' The domain test ignores case, so a dropdown entry "CORP" matches a row whose
                    ' domain column reads "corp".
                    If LANBmain.MainForm.ListView1.Items(CInt(x)).SubItems(2).Text.ToUpper = ddbDomains.Text.ToUpper Or ddbDomains.Text.ToUpper = "ALL" Then

                        ReDim Iteminlist(1)
                        Iteminlist(0) = LANBmain.MainForm.ListView1.Items(CInt(x)).Text
                        Iteminlist(1) = LANBmain.MainForm.ListView1.Items(CInt(x)).SubItems(1).Text
                        LstItem = New ListViewItem(Iteminlist)
                        ListView1.Items.Add(LstItem)
                        LstItem = Nothing
                    End If
                End If
            End If
        Next x
        If ToBig Then
            ProgressBar1.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Sets the mode from DetailedQuery and fills both lists. In device mode each main-window row
    ''' goes to ListView2 if it was selected there and to ListView1 otherwise, so devices picked
    ''' before opening the form arrive already chosen.
    ''' </summary>
    Private Sub FrmInit()
        Dim i As Integer
        Dim ADClass As ADDevClass
        Dim loopcounter As Integer
        Dim lstItem As ListViewItem
        Dim Strar() As String

        Initialized = True
        ListView1.Items.Clear()
        ListView2.Items.Clear()

        ' The comparison uses the upper-cased query name, so "Domain Users" also enters domain
        ' mode; "DOMAINGROUPS" has no space.
        Select Case GLobals.DetailedQuery.ToUpper
            Case "DOMAIN USERS", "DOMAINGROUPS"
                DoingDomains = True
            Case Else
                DoingDomains = False
        End Select

        If DoingDomains Then
            ListView1.Items.Clear()
            For loopcounter = 0 To GLobals.Win_WorkGroups.Count - 1
                ReDim Strar(1)
                Strar(0) = GLobals.Win_WorkGroups(loopcounter).Name
                Strar(1) = "Workgroup"
                lstItem = New ListViewItem(Strar)
                ListView1.Items.Add(lstItem)
                lstItem = Nothing

            Next loopcounter
            For loopcounter = 0 To GLobals.NT_DomainList.Count - 1
                ReDim Strar(1)
                Strar(0) = GLobals.NT_DomainList(loopcounter).Name
                Strar(1) = "NT Domain"
                lstItem = New ListViewItem(Strar)
                ListView1.Items.Add(lstItem)
                lstItem = Nothing
            Next loopcounter
            ADClass = New ADDevClass
            For loopcounter = 0 To GLobals.AD_DomainList.Count - 1
                ReDim Strar(1)
                Strar(0) = GLobals.FixName(ADClass.GetDomainFQDN(GLobals.AD_DomainList(loopcounter).Name))
                Strar(1) = "AD"
                lstItem = New ListViewItem(Strar)
                ListView1.Items.Add(lstItem)
                lstItem = Nothing
            Next loopcounter
            ' Both filters are disabled in domain mode because GetFromList never adds rows then,
            ' so changing them could only empty the list.
            ddbDomains.Enabled = False
            ddbDevices.Enabled = False
        Else
            For i = 0 To LANBmain.MainForm.ListView1.Items.Count - 1
                ReDim Strar(1)
                Strar(0) = LANBmain.MainForm.ListView1.Items(i).Text
                Strar(1) = LANBmain.MainForm.ListView1.Items(i).SubItems(1).Text
                lstItem = New ListViewItem(Strar)
                ' Only the main window's selection state decides the list; the row text and type
                ' are copied into a new ListViewItem either way.
                If Not LANBmain.MainForm.ListView1.Items(i).Selected Then
                    ListView1.Items.Add(lstItem)
                Else
                    ListView2.Items.Add(lstItem)
                End If
                lstItem = Nothing

            Next i

        End If


        ' Copies the current global search parameters and then fills the dropdowns;
        ' ShowDomainTypes clears both dropdowns before refilling them.
        SearchParms = GLobals.SearchStuff
        ShowDomainTypes()

    End Sub
    ''' <summary>
    ''' Moves the selected available rows into the chosen list by name. Each row is added to
    ''' ListView2 only if no ListView2 row has the same text, but it is removed from ListView1 in
    ''' every case, so a name never sits in both lists. An exception stops the move part way and is
    ''' swallowed.
    ''' </summary>
    Private Sub lvAddtoSelected()
        Dim itemselected As Boolean
        Dim K As Integer
        Dim LoopCounter As Integer
        Dim J As Integer
        Dim iarray() As Integer
        Dim ColIndex As Integer

        Dim lstitem As ListViewItem
        Dim Iteminlist() As String

        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Try

            J = 0
            ' The selected indices are copied before anything is removed, because each removal
            ' changes the live SelectedIndices collection being read.
            ReDim iarray(ListView1.SelectedIndices.Count - 1)
            K = 0

            For Each ColIndex In ListView1.SelectedIndices
                iarray(K) = ColIndex
                K = K + 1
            Next ColIndex

            ' Working from the last copied index to the first keeps the remaining indices valid.
            ' With rows 1 and 4 selected, row 4 goes first and row 1 is unaffected; in the other
            ' order the old row 4 would have shifted to index 3.
            For LoopCounter = (iarray.Length - 1) To 0 Step -1
                itemselected = False
                For J = ListView2.Items.Count - 1 To 0 Step -1
                    If iarray(LoopCounter) < ListView1.Items.Count Then
                        If ListView2.Items(J).Text = ListView1.Items(iarray(LoopCounter)).Text Then
                            'end loop
                            itemselected = True
                            Exit For
                        End If
                    End If
                    If itemselected Then
                        Exit For
                    End If
                Next J
                If Not itemselected Then
                    'add selected
                    ReDim Iteminlist(1)
                    Iteminlist(0) = ListView1.Items(iarray(LoopCounter)).Text
                    Iteminlist(1) = ListView1.Items(iarray(LoopCounter)).SubItems(1).Text

                    lstitem = New ListViewItem(Iteminlist)
                    ListView2.Items.Add(lstitem)
                    lstitem = Nothing
                End If

                ' Runs whether or not the name was added, so a duplicate selection simply
                ' disappears from the available list.
                ListView1.Items(iarray(LoopCounter)).Remove()

            Next LoopCounter
        Catch ex As Exception

        End Try
    End Sub
    Private Sub lvAddtoSelectedO()


        If ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim itemselected As Boolean
        Dim K As Integer
        Dim LoopCounter As Integer
        Dim J As Integer
        Dim iarray() As Integer
        Dim ColIndex As Integer
        Dim lstitem As ListViewItem
        Dim Iteminlist() As String

        K = 0
        ReDim iarray(ListView1.SelectedIndices.Count - 1)
        For ColIndex = 0 To ListView1.SelectedIndices.Count - 1
            J = ListView1.SelectedIndices(ColIndex)
            iarray(ColIndex) = J
        Next ColIndex
        For LoopCounter = (iarray.Length - 1) To 0
            itemselected = False
            For J = ListView2.Items.Count - 1 To 0 Step -1
                If iarray(LoopCounter) < ListView2.Items.Count Then
                    If ListView2.Items(J).Text = ListView1.Items(iarray(LoopCounter)).Text Then
                        'end loop
                        itemselected = True
                        Exit For
                    End If
                End If
                If itemselected Then
                    Exit For
                End If
            Next J
            If Not itemselected Then
                'add selected
                ReDim Iteminlist(1)
                Iteminlist(0) = ListView1.Items(iarray(LoopCounter)).Text
                Iteminlist(1) = ListView1.Items(iarray(LoopCounter)).SubItems(1).Text

                lstitem = New ListViewItem(Iteminlist)
                ListView2.Items.Add(lstitem)
                lstitem = Nothing
            End If

            ListView1.Items(iarray(LoopCounter)).Remove()

        Next LoopCounter
    End Sub


    ''' <summary>
    ''' The button and a double click on ListView1 share lvAddtoSelected, so both behave
    ''' identically.
    ''' </summary>
    Private Sub bAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAdd.Click
        Call lvAddtoSelected()
    End Sub
    ''' <summary>
    ''' Mirror of lvAddtoSelected: copies the selected ListView2 indices, then from the highest
    ''' index down puts each name back into ListView1 unless it is already there, and removes it
    ''' from ListView2. Exceptions are swallowed.
    ''' </summary>
    Private Sub lvRemoveFromSelected()
        Dim K As Integer
        Dim I As Integer
        Dim itemselected As Boolean
        Dim LoopCounter As Integer
        Dim iarray() As Integer
        Dim ColIndex As Integer
        Dim lstitem As ListViewItem
        Dim Iteminlist() As String

        If ListView2.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        K = 0
        Try

            ReDim iarray(ListView2.SelectedItems.Count - 1)
            For Each ColIndex In ListView2.SelectedIndices
                iarray(K) = ColIndex
                K = K + 1
            Next ColIndex

            ' Descending order keeps earlier indices valid after each Remove; with rows 0 and 2
            ' selected, row 2 is removed before row 0.
            For LoopCounter = (iarray.Length - 1) To 0 Step -1

                itemselected = False
                For I = ListView1.Items.Count - 1 To 0 Step -1
                    If iarray(LoopCounter) < ListView2.Items.Count Then
                        If ListView1.Items(I).Text = ListView2.Items(iarray(LoopCounter)).Text Then
                            'end loop
                            itemselected = True
                            Exit For
                        End If
                    End If
                    If itemselected Then
                        Exit For
                    End If
                Next I
                If Not itemselected Then
                    'add selected
                    ReDim Iteminlist(1)
                    Iteminlist(0) = ListView2.Items(iarray(LoopCounter)).Text
                    Iteminlist(1) = ListView2.Items(iarray(LoopCounter)).SubItems(1).Text

                    lstitem = New ListViewItem(Iteminlist)
                    ListView1.Items.Add(lstitem)
                    lstitem = Nothing
                End If

                ListView2.Items(iarray(LoopCounter)).Remove()

            Next LoopCounter
        Catch ex As Exception

        End Try
    End Sub
    Private Sub lvRemoveFromSelectedO()
        Dim K As Integer
        Dim I As Integer
        Dim itemselected As Boolean
        Dim LoopCounter As Integer
        Dim iarray() As Integer
        Dim ColIndex As Integer
        Dim lstitem As ListViewItem
        Dim Iteminlist() As String
        If ListView2.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        ReDim iarray(ListView2.SelectedItems.Count - 1)

        K = 0
        For ColIndex = 0 To ListView2.SelectedIndices.Count - 1
            I = ListView2.SelectedIndices(ColIndex)
            iarray(ColIndex) = I
        Next ColIndex
        For LoopCounter = (iarray.Length - 1) To 0
            itemselected = False
            For I = ListView1.Items.Count - 1 To 0 Step -1
                If iarray(LoopCounter) < ListView2.Items.Count Then
                    If ListView1.Items(I).Text = ListView2.Items(iarray(LoopCounter)).Text Then
                        'end loop
                        itemselected = True
                        Exit For
                    End If
                End If
                If itemselected Then
                    Exit For
                End If
            Next I
            If Not itemselected Then
                'add selected
                ReDim Iteminlist(1)
                Iteminlist(0) = ListView2.Items(iarray(LoopCounter)).Text
                Iteminlist(1) = ListView2.Items(iarray(LoopCounter)).SubItems(1).Text
                lstitem = New ListViewItem(Iteminlist)
                ListView1.Items.Add(lstitem)
                lstitem = Nothing
            End If

            ListView2.Items(iarray(LoopCounter)).Remove()

        Next LoopCounter
    End Sub

    Private Sub bRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemove.Click
        Call lvRemoveFromSelected()
    End Sub

    ''' <summary>
    ''' Walks ListView1 from last to first so RemoveAt(LoopCounter) never shifts an unvisited row,
    ''' and ends with ListView1 empty. Names already in ListView2 are only removed. For example
    ''' ListView1 [A, B] with ListView2 [B] removes B, then adds A, giving ListView2 [B, A]; new
    ''' names are appended in reverse of their ListView1 order.
    ''' </summary>
    Private Sub bAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAddAll.Click
        Dim itemselected As Boolean
        Dim LoopCounter As Integer
        Dim I As Integer
        Dim lstitem As ListViewItem
        Dim Iteminlist() As String
        For LoopCounter = ListView1.Items.Count - 1 To 0 Step -1
            itemselected = False
            For I = 0 To ListView2.Items.Count - 1
                If ListView2.Items(I).Text = ListView1.Items(LoopCounter).Text Then
                    'end loop
                    itemselected = True
                    Exit For
                End If
                If itemselected Then
                    Exit For
                End If
            Next I
            If Not itemselected Then
                'add selected
                ReDim Iteminlist(1)
                Iteminlist(0) = ListView1.Items(LoopCounter).Text
                Iteminlist(1) = ListView1.Items(LoopCounter).SubItems(1).Text
                lstitem = New ListViewItem(Iteminlist)
                ListView2.Items.Add(lstitem)
                lstitem = Nothing
            End If
            ListView1.Items.RemoveAt(LoopCounter)

        Next LoopCounter

    End Sub

    ''' <summary>
    ''' Mirror of bAddAll_Click: ListView2 always ends empty, and every name not already in
    ''' ListView1 is appended to it in reverse of its ListView2 order.
    ''' </summary>
    Private Sub bRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRemoveAll.Click
        Dim itemselected As Boolean
        Dim LoopCounter As Integer
        Dim I As Integer
        Dim lstitem As ListViewItem
        Dim Iteminlist() As String

        For LoopCounter = ListView2.Items.Count - 1 To 0 Step -1
            itemselected = False
            For I = 0 To ListView1.Items.Count - 1
                If ListView2.Items(LoopCounter).Text = ListView1.Items(I).Text Then
                    'end loop
                    itemselected = True
                    Exit For
                End If
                If itemselected Then
                    Exit For
                End If
            Next I
            If Not itemselected Then
                'add selected
                ReDim Iteminlist(1)
                Iteminlist(0) = ListView2.Items(LoopCounter).Text
                Iteminlist(1) = ListView2.Items(LoopCounter).SubItems(1).Text
                lstitem = New ListViewItem(Iteminlist)
                ListView1.Items.Add(lstitem)
                lstitem = Nothing
            End If
            ListView2.Items.RemoveAt(LoopCounter)

        Next LoopCounter

    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Double-clicking a row selects it first, so lvAddtoSelected moves it together with any other
    ''' rows still selected.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Call lvAddtoSelected()
    End Sub

    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        Call lvRemoveFromSelected()

    End Sub
    ''' <summary>
    ''' Clears and rebuilds the available list from the two dropdowns, then removes the names
    ''' already chosen and updates the device count. In domain mode the list is rebuilt only when
    ''' ddbDomains is at index 0; any other index leaves ListView1 empty.
    ''' </summary>
    Private Sub SelectionChanged()

        ListView1.Items.Clear()
        Dim loopcounter As Long
        Dim J As Long
        Dim I As Integer
        Dim ADClass As ADDevClass
        Dim lstItem As ListViewItem
        Dim strar() As String
        Dim LstCount As Integer
        Dim S As String

        If DoingDomains Then

            Select Case ddbDomains.SelectedIndex
                Case 0
                    ListView1.Items.Clear()
                    For loopcounter = 0 To GLobals.Win_WorkGroups.Count - 1
                        ReDim strar(1)
                        strar(0) = GLobals.Win_WorkGroups(CInt(loopcounter)).Name
                        strar(1) = "Workgroup"

                        lstItem = New ListViewItem(strar)
                        ListView1.Items.Add(lstItem)
                        lstItem = Nothing
                    Next loopcounter

                    For loopcounter = 0 To GLobals.NT_DomainList.Count - 1
                        ReDim strar(1)
                        strar(0) = GLobals.NT_DomainList(CInt(loopcounter)).Name
                        strar(1) = "NT Domain"
                        lstItem = New ListViewItem(strar)
                        ListView1.Items.Add(lstItem)
                        lstItem = Nothing
                    Next loopcounter
                    ADClass = New ADDevClass
                    For loopcounter = 0 To GLobals.AD_DomainList.Count - 1
                        ReDim strar(1)
                        strar(0) = GLobals.FixName(ADClass.GetDomainFQDN(GLobals.AD_DomainList(CInt(loopcounter)).Name))
                        strar(1) = "AD"
                        lstItem = New ListViewItem(strar)
                        ListView1.Items.Add(lstItem)
                        lstItem = Nothing
                    Next loopcounter
                    If ddbDomains.Items.Count > 0 Then
                        ddbDomains.Text = CStr(ddbDomains.Items(0))
                    End If
            End Select

        Else
            ' GetFromList compares types ignoring case, so "Server" and "SERVER" select the same
            ' rows. "Domain Controllers" collects five spellings of controller types (DC, PDC,
            ' PrimaryDC, BackupDC, BDC) so every form the main list may use is included.
            S = ddbDevices.Text
            Select Case S
                Case "All"
                    Call Me.GetFromList("DC")
                    Call Me.GetFromList("PDC")
                    Call Me.GetFromList("BDC")
                    Call Me.GetFromList("Server")
                    Call Me.GetFromList("WorkStation")

                Case "Workstations"
                    Call Me.GetFromList("Workstation")
                Case "Domain Controllers"
                    Call Me.GetFromList("DC")
                    Call Me.GetFromList("PDC")
                    Call Me.GetFromList("PrimaryDC")
                    Call Me.GetFromList("BackupDC")
                    Call Me.GetFromList("BDC")
                Case "Backup Domain Controllers"
                    Call Me.GetFromList("BDC")
                    Call Me.GetFromList("BackupDC")

                Case "Non Domain Controllers"
                    Call Me.GetFromList("Server")
                    Call Me.GetFromList("Workstation")

                Case "All NT Devices"
                    Call Me.GetFromList("DC")
                    Call Me.GetFromList("PDC")
                    Call Me.GetFromList("BDC")
                    Call Me.GetFromList("PrimaryDC")
                    Call Me.GetFromList("BackupDC")
                    Call Me.GetFromList("Server")
                    Call Me.GetFromList("WorkStation")

                Case "NON Windows"
                    Call Me.GetFromList("NON WINDOWS")
                Case "Windows"
                    Call Me.GetFromList("WINDOWS")
                Case "Servers"
                    Call Me.GetFromList("Server")

            End Select
        End If


        ' For each chosen name, scans ListView1 from the end and removes only the first match it
        ' finds there, then stops because of Exit For.
        For loopcounter = 0 To ListView2.Items.Count - 1

            For J = ListView1.Items.Count - 1 To 0 Step -1
                If ListView2.Items(CInt(loopcounter)).Text = ListView1.Items(CInt(J)).Text Then
                    ListView1.Items(CInt(J)).Remove()
                    Exit For
                End If
            Next J

        Next loopcounter

        ' The count is taken after chosen names were removed, so it shows only what is still
        ' available to add.
        AllCount.Text = "Devices:" & ListView1.Items.Count.ToString

    End Sub


    ''' <summary>
    ''' Both dropdowns feed SelectionChanged, which reads the current value of both; changing either
    ''' rebuilds ListView1 from scratch.
    ''' </summary>
    Private Sub ddbDevices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddbDevices.SelectedIndexChanged
        Call Me.SelectionChanged()
    End Sub

    Private Sub ddbDevices_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ddbDevices.MouseUp

    End Sub

    Private Sub ddbDevices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.Click

    End Sub

    Private Sub ddbDevices_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddbDevices.ContextMenuChanged

    End Sub

    Private Sub ddbDomains_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddbDomains.SelectedIndexChanged

        Call Me.SelectionChanged()
    End Sub

    ''' <summary>
    ''' Closes without touching GLobals or the registry, so nothing chosen on the form takes effect.
    ''' </summary>
    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Close()
    End Sub
    ''' <summary>
    ''' Appends each chosen name to GLobals.GlobalCollection in ListView2 order; the queue is not
    ''' cleared first, so the names follow anything already queued.
    ''' </summary>
    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)
        Dim loopcounter As Integer

        For loopcounter = 0 To ListView2.Items.Count - 1
            GLobals.GlobalCollection.Enqueue(ListView2.Items(loopcounter).Text)
        Next loopcounter
        GLobals.SearchStuff.QueryType = GLobals.DetailedQuery
    End Sub
    ''' <summary>
    ''' Create a permission struct from the path and recursion settings
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTEMPNTFS_REAL() As GLobals.NTFSPermStruct
        Dim DirParms As GLobals.NTFSPermStruct
        Dim where As String
        Dim TempPerms As GLobals.NTFSPermStruct
        Dim UB As Integer
        Dim Sar() As String

        ' Same path and mask split as GetTempNTFS below, but without the Math.Max guard and
        ' returning the permission structure itself instead of packed parameters.
        where = tbQueryString.Text
        Sar = where.Split("\"c)
        UB = Sar.GetUpperBound(0)
        If InStr(1, Sar(UB), "*") > 0 Then
            TempPerms.DeviceMask = Sar(UB)
            TempPerms.DevicePaths = Mid(where, 1, Len(where) - (Len(Sar(UB)) + 1))
        Else
            TempPerms.DevicePaths = where
            TempPerms.DeviceMask = "*.*"
        End If

        TempPerms.filesec = cbFileSec.Checked
        If rbrecall.Checked Then
            TempPerms.recall = True
            TempPerms.reconly = False
            TempPerms.reccount = 0
        Else
            TempPerms.reconly = True
            TempPerms.recall = False
            TempPerms.reccount = CInt(Val(tbreccount.Text))
            If TempPerms.reccount = 0 Then
                MsgBox("The recursive count must be at least 1")
                Return DirParms
            End If
        End If

        Return TempPerms

    End Function
    ''' <summary>
    ''' create a FILE search parameter
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTempNTFS() As GLobals.SearchParameters
        Dim Perms As GLobals.SearchParameters
        Dim where As String
        Dim TempPerms As GLobals.NTFSPermStruct
        Dim UB As Integer
        Dim Sar() As String

        ' Splits the path on backslashes; if the last segment contains "*" it becomes the mask and
        ' the text before it, less the joining backslash, becomes the path.
        ' "Windows\System32\*.dll" (22 characters) gives mask "*.dll" and Mid(where, 1, 22 - 6) =
        ' "Windows\System32". Without a "*", the whole text is the path and the mask is "*.*".
        where = tbQueryString.Text
        Sar = where.Split("\"c)
        UB = Sar.GetUpperBound(0)
        If InStr(1, Sar(UB), "*") > 0 Then
            TempPerms.DeviceMask = Sar(UB)
            ' Math.Max keeps the length from going negative when the text is only a mask: "*.txt"
            ' gives 5 - 6 = -1, clamped to 0, so the path is empty and the mask "*.txt".
            TempPerms.DevicePaths = Mid(where, 1, Math.Max(0, Len(where) - (Len(Sar(UB)) + 1)))
        Else
            TempPerms.DevicePaths = where
            TempPerms.DeviceMask = "*.*"
        End If

        ' Recursion is stored twice: recall/reconly flags plus a depth that is 0 for "all levels".
        TempPerms.filesec = cbFileSec.Checked
        If rbrecall.Checked Then
            TempPerms.recall = True
            TempPerms.reconly = False
            TempPerms.reccount = 0
        Else
            TempPerms.reconly = True
            TempPerms.recall = False
            ' Val reads the leading number of the text, so "3 levels" gives 3, while "", "0" and
            ' "abc" all give 0 and trigger the message below.
            TempPerms.reccount = CInt(Val(tbreccount.Text))
            If TempPerms.reccount = 0 Then
                MsgBox("The recursive count must be at least 1")
                ' The structure returned on this path has no OtherParameters; GetSearchParms2 then
                ' fails when it reads OtherParameters(0), shows its own error message and returns
                ' nothing, so bnOk_Click stops.
                Return Perms
            End If
        End If
        Perms.QueryType = GLobals.DetailedQuery
        ReDim Perms.OtherParameters(0)
        ' Packs six fields separated by tabs in a fixed order: path, mask, recall, reconly, depth,
        ' filesec, with booleans as "True"/"False". For example "Windows\System32", "*.dll", depth
        ' 2 and the box ticked give Windows\System32<TAB>*.dll<TAB>False<TAB>True<TAB>2<TAB>True;
        ' anything reading this string depends on that order.
        Perms.OtherParameters(0) = TempPerms.DevicePaths & vbTab & TempPerms.DeviceMask & vbTab & TempPerms.recall.ToString & vbTab & TempPerms.reconly.ToString & vbTab & TempPerms.reccount.ToString & vbTab & TempPerms.filesec.ToString
        Return Perms

    End Function

    ''' <summary>
    ''' Order matters: the parameters are built and checked before anything global is changed, so a
    ''' bad where clause or a zero recursion depth leaves GLobals, the queue and the registry
    ''' untouched and keeps the form open.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click
        If ListView2.Items.Count = 0 Then
            MsgBox("No devices selected.  Click Cancel or modify your search criterea")

            Exit Sub
        End If
        Dim Parms As GLobals.SearchParameters = GetSearchParms2()
        ' GetSearchParms2 returns a default structure, with OtherParameters Nothing, whenever
        ' parsing failed or the recursion depth was rejected, after it or GetTempNTFS has already
        ' shown a message.
        If Parms.OtherParameters Is Nothing Then
            Exit Sub
        End If
        ' Only after the checks pass are the chosen names queued, the parameters stored globally
        ' and the file settings saved; setting DialogResult then closes the form when it was
        ' opened with ShowDialog.
        GetGlobalSelectionsDev(GLobals.DetailedQuery)
        GLobals.SearchStuff = Parms
        SetFileRegSetting()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ddbDomains_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ddbDomains.MouseUp

    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Select Case e.Node.ImageIndex

            Case 1

            Case 2

        End Select

    End Sub

    ''' <summary>
    ''' Uses the first selected row of the available list, or failing that of the chosen list, as
    ''' the starting device for the folder picker; GLobals.FileSelPath is cleared first so an old
    ''' selection is not reused.
    ''' </summary>
    Private Sub bnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnBrowse.Click
        GLobals.FileSelPath = ""
        If ListView1.SelectedIndices.Count > 0 Then
            GLobals.FileStartDev = ListView1.SelectedItems(0).Text
        ElseIf ListView2.SelectedIndices.Count > 0 Then
            GLobals.FileStartDev = ListView2.SelectedItems(0).Text
        Else
            MsgBox("You have to click on a device to browse")
            Exit Sub
        End If

        Dim frm As fileDirSelect

        frm = New fileDirSelect
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim S As String
            Dim p As Integer
            S = GLobals.FileSelPath
            ' The search for a backslash starts at position 3, which skips a leading drive such as
            ' "C:" and drops it. "C:\Windows\Temp" finds the backslash at 3 and gives
            ' "Windows\Temp\*.*"; a path with no backslash from position 3 onward, such as "C:",
            ' keeps the whole text and gives "C:\*.*".
            p = InStr(3, GLobals.FileSelPath, "\")
            If p > 0 Then
                tbQueryString.Text = Mid(GLobals.FileSelPath, p + 1, Len(GLobals.FileSelPath)) & "\*.*"
            Else
                tbQueryString.Text = GLobals.FileSelPath & "\*.*"
            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the file exclusions dialog modally with this form as its owner; nothing is read back
    ''' from it here.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim frm As FileExclusions

        frm = New FileExclusions
        frm.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Saves the current devices and search settings as a named favorite. The parameters are built
    ''' first, and nothing more happens when no devices are chosen or the favorites dialog is
    ''' cancelled; the full favorite name is then read from LANBmain.SaveFaveName.
    ''' </summary>
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click

        Dim x As Integer
        Dim i As Integer
        Dim TS() As String
        Dim TSParms As GLobals.SearchParameters

        ' Any exception here ends the save with a failure message.
        Try
            Dim LBFav As New LBFavs

            TSParms = GetSearchParms2()
            If ListView2.Items.Count = 0 Then
            Else
                Dim frm As frmAddFavs
                Dim path As String
                frm = New frmAddFavs
                frm.DefaultContainer = GLobals.DetailedQuery
                If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    Dim N As String
                    Dim ds() As String
                    N = LANBmain.SaveFaveName
                    If N Is Nothing Then
                        Exit Sub
                    End If
                    If N.Length = 0 Then
                        Exit Sub
                    End If
                    Dim TrimFLoc As String
                    TrimFLoc = String.Empty
                    Dim SN() As String
                    SN = N.Split("\"c)
                    ' The name must contain "\FAVORITES" (any case); i is the position of that
                    ' backslash, so i + 11 skips the ten characters of "\Favorites" plus the
                    ' following separator.
                    i = InStr(N.ToUpper, "\FAVORITES")
                    If i = 0 Then
                        MsgBox("Error saving favorites.  Invalid path!")
                        Exit Sub
                    End If
                    TrimFLoc = N
                    TrimFLoc = Mid(TrimFLoc, i + 11, TrimFLoc.Length)
                    ' Reduces the name to the subfolder under Favorites.
                    ' "D:\App\Favorites\Files\MyQuery" gives i = 7, the remainder "Files\MyQuery",
                    ' and after dropping the last segment the folder "Files".
                    ' "D:\App\Favorites\MyQuery" leaves only "MyQuery", which equals the last
                    ' segment, so GLobals.DefDir & "Favorites" is used. N then becomes the bare
                    ' name, "MyQuery".
                    If TrimFLoc.ToUpper <> SN(SN.Length - 1).ToUpper Then
                        TrimFLoc = Mid(TrimFLoc, 1, TrimFLoc.Length - (SN(SN.Length - 1).Length + 1))
                    Else
                        TrimFLoc = GLobals.DefDir & "Favorites"
                    End If
                    N = SN(SN.Length - 1)
                    ReDim TS(ListView2.Items.Count - 1)
                    For x = 0 To ListView2.Items.Count - 1
                        TS(x) = ListView2.Items(x).Text
                    Next


                    ' Only NTFSPERMS passes the packed file parameters as the extra data; the
                    ' other kinds pass ds, which this method leaves unassigned. A query kind not
                    ' listed here saves nothing and shows no message.
                    Select Case GLobals.DetailedQuery.ToUpper
                        Case "NTFSPERMS"
                            If Not LBFav.SaveFavorites(GLobals.DetailedQuery, TS, TSParms, N, TSParms.OtherParameters, TrimFLoc) Then MsgBox("Save Favorites Failed")

                        Case "FILEPROPS", "FILEPROPERTIES"

                            If Not LBFav.SaveFavorites(GLobals.DetailedQuery, TS, TSParms, N, ds, TrimFLoc) Then MsgBox("Save Favorites Failed")

                        Case "FILECONTENTS", "FILECONTENT"

                            If Not LBFav.SaveFavorites(GLobals.DetailedQuery, TS, TSParms, N, ds, TrimFLoc) Then MsgBox("Save Favorites Failed")

                        Case "FILECOMPARE"
                            If Not LBFav.SaveFavorites(GLobals.DetailedQuery, TS, TSParms, N, ds, TrimFLoc) Then MsgBox("Save Favorites Failed")
                    End Select

                End If
            End If
        Catch ex As Exception
            MsgBox("Save Favorites Failed")
        End Try


    End Sub
    ''' <summary>
    ''' gets the plain VB type search Parameters (ands,ors, device information etc.)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSearchParms2() As GLobals.SearchParameters
        Dim temp2 As GLobals.SearchParameters
        Dim nf() As String
        Dim di As Integer
        Dim L1 As String
        Dim L2 As String
        Dim L3 As String
        Dim BC As Integer
        Dim FPstruct As GLobals.SearchParameters
        Dim TND As GLobals.NTFSPermStruct
        Dim tndIncFile As Integer
        Dim fi As Integer
        Dim ii As Integer
        Dim jj As Integer

        Try
            ' Lines added by Button5_Click are joined with CR LF, so splitting on CR leaves a
            ' leading LF on every line after the first; it is stripped just below. Empty pieces
            ' are skipped.
            nf = TextBox2.Text.Split(vbCr.ToCharArray)

            BC = 0

            For di = 0 To nf.Length - 1
                If nf(di).Length > 0 Then
                    Dim tmp As String
                    Dim u3 As Integer
                    Dim andor As Integer
                    tmp = nf(di)
                    u3 = InStr(tmp, vbLf)
                    If u3 > 0 Then
                        tmp = Mid(tmp, u3 + 1, tmp.Length)
                    End If
                    tmp = Trim(tmp)

                    fi = 0
                    andor = 0
                    ' A line starting with "AND '" sets andoroption 1, "OR '" sets 2, and no
                    ' prefix leaves 0; the prefix is then cut at the first " '" so the line starts
                    ' with the quoted field.
                    ii = InStr(tmp.ToUpper, "AND '")
                    If ii = 1 Then andor = 1
                    ii = InStr(tmp.ToUpper, "OR '")
                    If ii = 1 Then andor = 2
                    If andor > 0 Then
                        jj = InStr(tmp, " '")
                        tmp = Mid(tmp, jj, tmp.Length)
                    End If


                    If andor > 0 And nf.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Function
                    End If

                    tmp = Trim(tmp)
                    ' Parses 'Field' Op 'Value'. For "AND 'File' Contains 'log'": after the prefix
                    ' is cut, the closing quote at position 6 gives L1 = "'File'", and the rest
                    ' "Contains 'log'" splits at " '" (position 9) into L2 = "Contains" and L3 =
                    ' "'log'". The result is Field1 "1", op1 "Contains", field2 "log", andoroption
                    ' 1.
                    ii = InStr(2, tmp, "'")
                    If ii > 0 Then
                        L1 = Mid(tmp, 1, ii)
                        tmp = Mid(tmp, ii + 1, tmp.Length)
                        tmp = Trim(tmp)
                    End If
                    ii = InStr(2, tmp, " '")
                    If ii > 0 Then
                        L3 = Mid(tmp, ii, tmp.Length)
                        tmp = Mid(tmp, 1, ii - 1)
                        tmp = Trim(tmp)
                        L2 = Trim(tmp)
                        L3 = Trim(L3)
                        L2 = Trim(L2)
                        L1 = Trim(L1)

                    End If
                    ' Options grows by one entry per non-empty line, so Options(k) always
                    ' corresponds to the k-th non-empty line of the where box.
                    ReDim Preserve temp2.Options(BC)
                    ii = BC
                    ' Field1 holds the Where1 index as text, "0" to "3", or "-1" when the field
                    ' name is not in that list; field2 has every single quote removed.
                    temp2.Options(ii).Field1 = CStr(Me.GetDropDownIndex(L1))
                    temp2.Options(ii).op1 = L2
                    temp2.Options(ii).field2 = L3.Replace("'", "")
                    temp2.Options(ii).andoroption = andor

                    ' Cleared so that a line missing a part cannot reuse text from the line
                    ' before.
                    L1 = String.Empty
                    L2 = String.Empty
                    L3 = String.Empty

                    BC = BC + 1
                End If
            Next

            ' The file path, mask and recursion settings come from GetTempNTFS, which has already
            ' shown a message if the depth was zero; in that case reading OtherParameters(0) here
            ' throws and lands in the Catch.
            FPstruct = Me.GetTempNTFS
            ReDim temp2.OtherParameters(0)
            temp2.OtherParameters(0) = FPstruct.OtherParameters(0)
            Return temp2

        Catch ex As Exception
            ' The function then ends without a Return, so the caller gets a default structure
            ' whose OtherParameters is Nothing, which is what bnOk_Click checks for.
            MsgBox("Error in Where Statement ")
        End Try


    End Function
    ''' <summary>
    ''' Strips single quotes and compares ignoring case, so "'path'" returns 2; a name not in Where1
    ''' returns -1.
    ''' </summary>
    Private Function GetDropDownIndex(ByVal vname As String) As Integer
        Dim loopc As Integer
        Dim s2 As String
        Dim s1 As String
        s2 = vname.Replace("'", "")
        For loopc = 0 To Where1.Items.Count - 1
            s1 = CStr(Where1.Items(loopc))
            If s1.ToUpper = s2.ToUpper Then
                Return loopc
            End If

        Next
        Return -1
    End Function


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim sand As String

        ' Builds one line in the form 'Field' Op 'Value', the exact shape GetSearchParms2 parses
        ' back.
        sand = "'" & Where1.Text & "' " & Whereopts.Text & " '" & WhereData.Text & "'"
        ' The AND/OR radios are hidden until a first line exists, so the first line never has a
        ' prefix and every later one does.
        If rband.Visible Then
            If rband.Checked Then
                sand = "AND " & sand

            Else
                sand = "OR " & sand
            End If
        End If

        If TextBox2.Text.Length > 0 Then

            TextBox2.Text = TextBox2.Text & vbCrLf & sand

        Else
            TextBox2.Text = sand

        End If
        ' After the first line the radios appear with OR checked, so the second line defaults to
        ' OR unless AND is picked.
        If Not rband.Visible Then
            If TextBox2.Text.Length > 0 Then
                rband.Visible = True
                rbor.Visible = True
                rbor.Checked = True
            End If
        End If
        ' Only the value box is cleared, so the next line can reuse the same field and operator.
        WhereData.Text = ""

    End Sub

    ''' <summary>
    ''' Hiding the radios again makes the next added line prefix-free, as the first line of a new
    ''' clause must be.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        TextBox2.Text = ""
        rband.Visible = False
        rbor.Visible = False

    End Sub

    Private Sub tpgeneral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpgeneral.Click

    End Sub

    Private Sub ListView2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged

    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Toggles between ascending and descending on every click; with no custom sorter the
        ' ListView sorts by item text, the name column, whichever column header was clicked.
        If ListView1.Sorting = Windows.Forms.SortOrder.None Or ListView1.Sorting = Windows.Forms.SortOrder.Descending Then
            ListView1.Sorting = Windows.Forms.SortOrder.Ascending
        Else
            ListView1.Sorting = Windows.Forms.SortOrder.Descending
        End If
        ListView1.Sort()
    End Sub

    Private Sub bnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnHelp.Click
        Dim S As String

        ' The help keys are spaced names such as "FILE CONTENTS"; any other query kind, apart from
        ' NTFSPERMS, opens lbfeatures.htm.
        S = GLobals.DetailedQuery.ToUpper
        Select Case S
            Case "FILE CONTENTS"
                System.Windows.Forms.Help.ShowHelp(Me, GLobals.Helpfile, "FileCont.htm")
            Case "FILE PROPERTIES"
                System.Windows.Forms.Help.ShowHelp(Me, GLobals.Helpfile, "FileProps.htm")

            Case "FILE SECURITY", "NTFSPERMS"
                System.Windows.Forms.Help.ShowHelp(Me, GLobals.Helpfile, "NTFSPerms.htm")
            Case Else
                System.Windows.Forms.Help.ShowHelp(Me, GLobals.Helpfile, "lbfeatures.htm")
        End Select
    End Sub
End Class
