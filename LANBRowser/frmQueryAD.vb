' Lets the user pick Active Directory domains, an object class and its properties, and build a
' where clause, then hands the choices to the rest of the program through shared globals.
' Selecting a domain in ListView1 reads that domain's schema classes into ComboBox1. Choosing a
' class fills ListBox2 and the Where1 field list with its optional properties. Button5 appends one
' "'field' operator 'value'" line to TextBox2, with AND or OR in front of every line after the
' first. OK parses those lines into GLobals.SearchStuff, queues the selected domains and sets
' ADQGlobals.ADQUERYPARAMETERS, while the favorites button parses them again and saves them under
' a chosen path. The tree handlers expand LDAP containers one level at a time, using each node's
' Tag as its distinguished name.
Imports System.IO
Imports System.Data.SqlClient
Imports System.DirectoryServices
Imports ADODB

Public Class frmQueryAD

    ''' <summary>
    ''' Sets the caption from GLobals.DetailedQuery and runs FrmInit once the designer controls
    ''' exist, since FrmInit fills ListView1 and Whereopts.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Text = GLobals.DetailedQuery

        FrmInit()
    End Sub

    ''' <summary>
    ''' Sets the caption again on load, to the same value the constructor used.
    ''' </summary>
    Private Sub frmDetailedQuery_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = GLobals.DetailedQuery
    End Sub
    Private Initialized As Boolean = False

    Private SearchParms As GLobals.SearchParameters
    Private SelDeviceList As New Queue
    ''' <summary>
    ''' Adds one ListView1 row per entry in GLobals.AD_DomainList, showing the domain's FQDN passed
    ''' through FixName; unlike FrmInit and Startit it sets no image and does not clear the list
    ''' first.
    ''' </summary>
    Private Sub ShowDomainTypes()

        Dim adct As New ADDevClass
        Dim i As Integer
        Dim lst As ListViewItem
        Dim vstr As String

        For i = 0 To GLobals.AD_DomainList.Count - 1
            vstr = GLobals.FixName(adct.GetDomainFQDN(GLobals.AD_DomainList(i).Name))
            lst = New ListViewItem(vstr)
            Me.ListView1.Items.Add(lst)
        Next


    End Sub
    ''' <summary>
    ''' Set by FrmInit and tested in GetGlobalSelectionsDev when the selected rows are queued.
    ''' </summary>
    Private DoingDomains As Boolean = False
    ''' <summary>
    ''' Set by GetGlobalSelectionsDev and GetSearchParms2 when parsing TextBox2 throws; bnOk_Click
    ''' and bnFav_Click read it right after those calls and stop before using a partial result.
    ''' </summary>
    Private WhereParseFailed As Boolean = False
    ''' <summary>
    ''' Fills the domain list, loads the operator choices and the column source, then calls Startit,
    ''' which clears ListView1 and refills it with the same domain rows, so the rows left on screen
    ''' are Startit's.
    ''' </summary>
    Private Sub FrmInit()
        Initialized = True
        Me.ListView1.Items.Clear()
        DoingDomains = True
        Dim adct As New ADDevClass
        Dim i As Integer
        Dim lst As ListViewItem
        Dim vstr As String

        For i = 0 To GLobals.AD_DomainList.Count - 1
            vstr = adct.GetDomainFQDN(GLobals.AD_DomainList(i).Name)
            vstr = GLobals.FixName(vstr)
            lst = New ListViewItem(vstr)
            lst.ImageIndex = 0
            Me.ListView1.Items.Add(lst)
        Next

        ' Keeps the search stored by an earlier query; the OK path later replaces
        ' GLobals.SearchStuff itself rather than this copy.
        SearchParms = GLobals.SearchStuff

        ' Button5 copies these operator texts into the where lines word for word, and the parser
        ' keeps whatever sits between the two quoted parts as op1, so changing a label changes
        ' what gets stored.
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
        Whereopts.Text = Whereopts.Items(0)

        ' Each ShowData event raised by this object adds its value to Where1 through
        ' fillcombobox_ShowData.
        FillComboBox = New GetReportColumns
        Where1.Items.Clear()

        Startit()
    End Sub
    Public WithEvents FillComboBox As GetReportColumns


    ''' <summary>
    ''' Swaps images 1 and 2 on the expanding node, then drops its children, including the Dummy
    ''' placeholder, and reloads them from the directory. Clearing first means each expand reads the
    ''' directory again instead of adding to earlier children.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        Dim ct As Integer
        Select Case e.Node.ImageIndex
            Case 1 : e.Node.ImageIndex = 2 : e.Node.SelectedImageIndex = 2
            Case 2 : e.Node.ImageIndex = 1 : e.Node.SelectedImageIndex = 1
        End Select
        Try
            e.Node.Nodes.Clear()
            GetSubFolders(e.Node)
        Catch ue As Exception
            MessageBox.Show(ue.ToString, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Binds to the node's directory object and adds one child node per child entry. Each new node
    ''' gets a Dummy child so it shows an expand box, and a Tag holding its own distinguished name
    ''' for the next expand.
    ''' </summary>
    Private Sub GetSubFolders(ByVal nod As TreeNode)
        Dim BaseDir As DirectoryEntry
        Dim BasePath As String
        Dim t1t As Boolean = True
        Try
            ' A Tag starting with DC= marks a domain root, which is bound by its node text; other
            ' nodes are bound by the path kept in their Tag.
            If InStr(nod.Tag, "DC=") = 1 Then
                'fisrt time only - initial folder entries
                BaseDir = New System.DirectoryServices.DirectoryEntry("LDAP://" & nod.Text)
            Else
                BasePath = nod.Tag
                ' Nodes with image 11 are never expanded.
                If nod.ImageIndex = 11 Then Exit Sub
                BaseDir = New System.DirectoryServices.DirectoryEntry("LDAP://" & BasePath)
            End If

            Dim d As DirectoryEntry
            Dim tnod As TreeNode
            Dim vstr As String
            Dim first As Boolean = True
            For Each d In BaseDir.Children
                ' Only the first child's class is tested. If it is not an organizational unit or
                ' container it is skipped, while every later child is added whatever its class.
                If first Then
                    Select Case UCase(d.SchemaClassName)
                        Case "ORGANIZATIONALUNIT" : t1t = True
                        Case "CONTAINER" : t1t = True
                        Case Else : t1t = False
                    End Select

                Else
                    t1t = True

                End If
                ' Mid from position 4 drops the three-character RDN prefix, so "OU=Sales" is shown
                ' as "Sales".
                If t1t Then
                    'add only OU's to the tree
                    tnod = nod.Nodes.Add(Mid(d.Name, 4, Len(d.Name)))

                    vstr = Mid(d.Path, 8, Len(d.Name)) & "," & nod.Tag


                    tnod.Tag = vstr
                    ' The placeholder child gives the node an expand box; BeforeExpand clears it
                    ' before the real children load.
                    tnod.Nodes.Add(Dummy)
                    Select Case UCase(d.SchemaClassName)
                        Case "ORGANIZATIONALUNIT" : tnod.ImageIndex = 1 : tnod.SelectedImageIndex = 1
                        Case "CONTAINER" : tnod.ImageIndex = 1 : tnod.SelectedImageIndex = 1
                        Case "COMPUTER" : tnod.ImageIndex = 8 : tnod.SelectedImageIndex = 8
                        Case "USER" : tnod.ImageIndex = 4 : tnod.SelectedImageIndex = 4
                        Case "GROUP" : tnod.ImageIndex = 12 : tnod.SelectedImageIndex = 12
                        Case Else : tnod.ImageIndex = 5 : tnod.SelectedImageIndex = 5
                    End Select
                    tnod = Nothing
                End If
                ' Each child entry is disposed inside the loop and the base entry after it.
                d.Dispose()
            Next
            BaseDir.Dispose()
        Catch e As Exception
            ' Failures go to the log only, so a node whose children cannot be read keeps just the
            ' children added before the failure; its placeholder was already cleared.
            GLobals.ZAddtolog("GetSubFolders error " & e.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Swaps images 1 and 2 back; unlike BeforeExpand it leaves SelectedImageIndex unchanged.
    ''' </summary>
    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        Select Case e.Node.ImageIndex
            Case 1 : e.Node.ImageIndex = 2
            Case 2 : e.Node.ImageIndex = 1
        End Select
    End Sub
    ''' <summary>
    ''' Clears ListView1 and adds one row per domain in GLobals.AD_DomainList, showing its FQDN
    ''' through FixName with image 0. The text of these rows is what gets queued and saved later.
    ''' </summary>
    Private Sub Startit()
        Dim i, j As Integer
        Dim tstr, tstr2 As String
        Dim compct As Integer


        Me.ListView1.Items.Clear()
        Dim lst As ListViewItem
        Dim names As String
        For j = 0 To GLobals.AD_DomainList.Count - 1
            Dim newad As New ADDevClass
            names = newad.GetDomainFQDN(GLobals.AD_DomainList(j).Name)
            names = GLobals.FixName(names)
            lst = New ListViewItem(names)
            lst.ImageIndex = 0
            Me.ListView1.Items.Add(lst)
        Next
    End Sub
    ''' <summary>
    ''' Each value reported by FillComboBox becomes a choice in the Where1 field list.
    ''' </summary>
    Private Sub fillcombobox_ShowData(ByVal valdata As Object) Handles FillComboBox.ShowData
        Me.Where1.Items.Add(valdata)
    End Sub


    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Queues the text of every selected ListView1 row into GLobals.GlobalCollection and parses
    ''' TextBox2 into GLobals.SearchStuff while holding the GlobalInUse flag.
    ''' </summary>
    Private Sub GetGlobalSelectionsDev(ByVal TheRoutine As String)
        Dim f As GlInUse
        ' GlobalInUse guards the shared GLobals collections. This waits, with DoEvents keeping the
        ' window responsive, until the flag is released and then takes it. It is set back to False
        ' at the end of this routine, or with the queue when a where line fails to parse.
        If GLobals.GlobalInUse = True Then
            f = New GlInUse
            f.Show()
        End If
        Do While GLobals.GlobalInUse = True
            Application.DoEvents()
        Loop
        ' If no wait form was created, f is Nothing and reading Visible throws; the empty Catch
        ' lets the routine go on.
        Try
            'hide the wait in use form if it is not hidden
            If f.Visible = True Then f.Close()
        Catch ue As Exception
        End Try
        GLobals.GlobalInUse = True

        Dim i As Integer
        For Each i In ListView1.SelectedIndices
            If DoingDomains Then
                GLobals.GlobalCollection.Enqueue(ListView1.Items(i).Text)
            Else
                GLobals.GlobalCollection.Enqueue(ListView1.Items(i).Text)
            End If
        Next

        'where
        WhereParseFailed = False
        Try
            ' Button5 joins lines with CrLf, so after splitting on Cr each later line starts with
            ' Lf, which the next steps remove.
            Dim lines() As String = TextBox2.Text.Split(ControlChars.Cr)
            Dim y As Integer = 0
            Dim ind As Integer
            Dim andorpos As Integer
            Dim F1 As String
            Dim op1 As String
            Dim field2 As String
            Dim xline As String
            Dim tpos As Integer
            Dim tempsearch As New GLobals.SearchParameters
            tempsearch.QueryType = GLobals.DetailedQuery
            For ind = 0 To lines.Length - 1
                If lines(ind).Length > 0 Then
                    xline = lines(ind)
                    tpos = InStr(xline, ControlChars.Lf)
                    If tpos > 0 Then xline = Mid(xline, tpos + 1, xline.Length)
                    xline = Trim(xline)
                    Dim qpos As Integer = 0
                    andorpos = 0
                    ' A line starting with "AND '" gets andoroption 1 and one starting with "OR '"
                    ' gets 2; the first line has no prefix and keeps 0.
                    tpos = InStr(Xline.ToUpper, "AND '")
                    If tpos = 1 Then andorpos = 1
                    tpos = InStr(Xline.ToUpper, "OR '")
                    If tpos = 1 Then andorpos = 2
                    Dim npos As Integer
                    If andorpos > 0 Then
                        ' The prefix is cut off at the first space followed by a quote, leaving
                        ' the quoted field, the operator and the value.
                        npos = InStr(Xline, " '")
                        xline = Mid(Xline, npos, xline.Length)


                    End If
                    If andorpos > 0 And lines.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Sub
                    End If
                    xline = Trim(xline)
                    ' Searching from position 2 skips the opening quote. For "'cn' Equals 'bob'",
                    ' qpos is 4, so F1 is "'cn'" and the rest is "Equals 'bob'".
                    qpos = InStr(2, xline, "'")
                    If qpos > 0 Then
                        F1 = Mid(xline, 1, qpos)
                        xline = Mid(xline, qpos + 1, xline.Length)
                        xline = Trim(xline)
                    End If
                    ' The next space followed by a quote splits the operator from the value: in
                    ' "Equals 'bob'", qpos is 7, which gives op1 "Equals" and field2 "'bob'".
                    qpos = InStr(2, xline, " '")
                    If qpos > 0 Then
                        field2 = Mid(xline, qpos, xline.Length)
                        xline = Mid(xline, 1, qpos - 1)
                        xline = Trim(xline)
                        op1 = Trim(xline)
                        field2 = Trim(field2)
                        op1 = Trim(op1)
                        F1 = Trim(F1)
                    End If

                    ' Options grows by one slot per non-empty line, so the indexes follow the
                    ' order in which the lines were typed.
                    ReDim Preserve tempsearch.Options(y)

                    With tempsearch.Options(y)
                        .Field1 = F1
                        .op1 = op1
                        ' The value is stored without its quotes here, so "'bob'" becomes "bob".
                        .field2 = field2.Replace("'", "")
                        .andoroption = andorpos
                    End With
                    y = y + 1
                End If
            Next
            ' QueryType is GLobals.DetailedQuery; bnOk_Click replaces SearchStuff again after this
            ' returns.
            GLobals.SearchStuff = tempsearch
        Catch ue As Exception
            ' Any exception, for example when the first line has no quoted value and field2 is
            ' still Nothing, empties the queued domains and releases GlobalInUse so the next
            ' attempt does not wait forever.
            MsgBox("Error in Where Statement ")
            WhereParseFailed = True
            GLobals.GlobalCollection.Clear()
            GLobals.GlobalInUse = False
            Exit Sub
        End Try
        GLobals.GlobalInUse = False

    End Sub
    ''' <summary>
    ''' Needs at least one selected domain. Runs GetGlobalSelectionsDev, then builds the attribute
    ''' list and parses TextBox2 again into the final GLobals.SearchStuff before closing with OK.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("No devices selected.  Click Cancel or modify your search criterea")
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        ' Stops and resets the cursor if the where text failed to parse; in that case the domain
        ' queue has already been emptied.
        GetGlobalSelectionsDev(GLobals.DetailedQuery)
        If WhereParseFailed Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' ADQUERYPARAMETERS is the class followed by each selected property, separated by
        ' semicolons: class "user" with "cn" and "mail" selected gives "user;cn;mail".
        Dim tstr As String = ComboBox1.Text
        Dim i As Integer
        For i = 0 To ListBox2.SelectedItems.Count - 1
            tstr = tstr & ";" & ListBox2.SelectedItems(i)
        Next
        ADQGlobals.ADQUERYPARAMETERS = tstr

        'where
        Try
            ' Parses the same way as GetGlobalSelectionsDev, but field2 keeps its single quotes.
            ' The three parts are reset after each line, so a later line without a value gets an
            ' empty field2 instead of the previous one.
            Dim lines() As String = TextBox2.Text.Split(ControlChars.Cr)
            Dim y As Integer = 0
            Dim ind As Integer
            Dim andorpos As Integer
            Dim F1 As String
            Dim op1 As String
            Dim field2 As String
            Dim xline As String
            Dim tpos As Integer
            Dim tempsearch As New GLobals.SearchParameters
            tempsearch.QueryType = GLobals.DetailedQuery
            'add other parameters
            For ind = 0 To lines.Length - 1
                If lines(ind).Length > 0 Then
                    xline = lines(ind)
                    tpos = InStr(xline, ControlChars.Lf)
                    If tpos > 0 Then xline = Mid(xline, tpos + 1, xline.Length)
                    xline = Trim(xline)
                    Dim qpos As Integer = 0
                    andorpos = 0
                    tpos = InStr(Xline.ToUpper, "AND '")
                    If tpos = 1 Then andorpos = 1
                    tpos = InStr(Xline.ToUpper, "OR '")
                    If tpos = 1 Then andorpos = 2
                    Dim npos As Integer
                    If andorpos > 0 Then
                        npos = InStr(Xline, " '")
                        xline = Mid(Xline, npos, xline.Length)


                    End If
                    If andorpos > 0 And lines.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Sub
                    End If
                    xline = Trim(xline)
                    qpos = InStr(2, xline, "'")
                    If qpos > 0 Then
                        F1 = Mid(xline, 1, qpos)
                        xline = Mid(xline, qpos + 1, xline.Length)
                        xline = Trim(xline)
                    End If
                    qpos = InStr(2, xline, " '")
                    If qpos > 0 Then
                        field2 = Mid(xline, qpos, xline.Length)
                        xline = Mid(xline, 1, qpos - 1)
                        xline = Trim(xline)
                        op1 = Trim(xline)
                        field2 = Trim(field2)
                        op1 = Trim(op1)
                        F1 = Trim(F1)
                    End If

                    ReDim Preserve tempsearch.Options(y)
                    With tempsearch.Options(y)
                        .Field1 = F1
                        .op1 = op1
                        .field2 = field2
                        .andoroption = andorpos
                    End With
                    F1 = String.Empty
                    op1 = String.Empty
                    field2 = String.Empty
                    y = y + 1
                End If
            Next
            ' ReDim to Count gives Count + 1 slots. Slot 0 holds the class and slots 1
            ' onward hold the selected properties in list order.
            ReDim Preserve tempsearch.OtherParameters(ListBox2.SelectedItems.Count)
            tempsearch.OtherParameters(0) = ComboBox1.Text
            Dim k As Integer = 1
            Dim kj As Integer
            For Each kj In ListBox2.SelectedIndices
                tempsearch.OtherParameters(k) = ListBox2.Items(kj)
                k = k + 1
            Next
            GLobals.SearchStuff = tempsearch
        Catch ue As Exception
            ' On failure the form stays open with no DialogResult, and the domains queued by
            ' GetGlobalSelectionsDev stay in GlobalCollection.
            MsgBox("Error in Where Statement ")
            Exit Sub
        End Try
        Me.Cursor = Cursors.Default
        ' Setting DialogResult closes the modal form, and the caller can then read the globals set
        ' above.
        Me.DialogResult = DialogResult.OK
    End Sub
    Private Sub bnFav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnFav.Click
        'shows existing directories and favorite directories
        'are maintained in (app)\favorites

        Dim fv As New LBFavs
        Dim frm2 As frmAddFavs
        Dim pathname As String
        Dim frmparts() As String
        Dim directory As String
        Dim fname As String

        ' Parses the where lines first, storing each Field1 as the position of its field in
        ' Where1; a parse failure ends the routine here, before the dialog opens.
        Dim searchparams As GLobals.SearchParameters = GetSearchParms2()
        If WhereParseFailed Then Exit Sub
        Dim i As Integer
        Dim onoffFav() As String
        ' Nothing is saved unless at least one domain is selected.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        frm2 = New frmAddFavs
        frm2.DefaultContainer = GLobals.DetailedQuery
        If frm2.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' frmAddFavs leaves the chosen full path in LANBmain.SaveFaveName.
        fname = LANBmain.SaveFaveName
        If fname Is Nothing Then Exit Sub
        If fname.Length = 0 Then Exit Sub
        directory = String.Empty
        frmparts = fname.Split(ChrW(92))
        'make sure we parse the beginning of the path
        i = InStr(fname.ToUpper, "\FAVORITES")
        If i = 0 Then
            MsgBox("Error saving favorites.  Invalid path!", MsgBoxStyle.OkOnly)
            Exit Sub
        Else
            'build the directory (Containername) name
            directory = fname
            ' i + 11 skips the ten characters of "\Favorites" and the backslash after them. For
            ' "C:\App\Favorites\Mine\q1", i is 7 and directory becomes "Mine\q1"; removing the
            ' last part and its backslash leaves "Mine", and the saved name is "q1".
            directory = Mid(directory, i + 11, directory.Length)
            ' A name straight under Favorites, with no folder between, is saved in Favorites itself.
            If directory.ToUpper <> frmparts(frmparts.Length - 1).ToUpper Then
                directory = Mid(directory, 1, directory.Length - (frmparts(frmparts.Length - 1).Length + 1))
            Else
                directory = DefDir & "Favorites"
            End If
            fname = frmparts(frmparts.Length - 1)
            'build the fields name
            Dim zarray(ListView1.SelectedItems.Count - 1) As String
            Dim kj As Integer
            Dim zi As Integer = 0
            For Each kj In ListView1.SelectedIndices
                zarray(zi) = ListView1.Items(kj).Text
                zi = zi + 1
            Next
            ' SaveFavorites is called only when GLobals.DetailedQuery is "ADQUERY", ignoring case;
            ' for any other value nothing is saved and no message appears.
            Select Case GLobals.DetailedQuery.ToUpper
                Case "ADQUERY"
                    If Not fv.SaveFavorites(GLobals.DetailedQuery, zarray, searchparams, fname, onoffFav, directory) Then
                        MsgBox("Save Favorites Failed")
                    End If
            End Select

        End If
    End Sub
    ''' <summary>
    ''' Parses TextBox2 like the other two routines, but each Field1 is the position of its field in
    ''' the Where1 list, and QueryType is left unset. On an exception it returns Nothing and sets
    ''' WhereParseFailed.
    ''' </summary>
    Private Function GetSearchParms2() As GLobals.SearchParameters
        'make sure the where parameters are saved
        'in case they do not click the add button
        Dim ind As Integer
        WhereParseFailed = False
        Try

            Dim lines() As String = TextBox2.Text.Split(ControlChars.Cr)
            Dim y As Integer = 0
            Dim andorpos As Integer
            Dim F1 As String
            Dim op1 As String
            Dim field2 As String
            Dim xline As String
            Dim tpos As Integer

            Dim Results As New GLobals.SearchParameters
            For ind = 0 To lines.Length - 1
                If lines(ind).Length > 0 Then
                    xline = lines(ind)
                    tpos = InStr(xline, ControlChars.Lf)
                    If tpos > 0 Then xline = Mid(xline, tpos + 1, xline.Length)
                    xline = Trim(xline)
                    Dim qpos As Integer = 0
                    andorpos = 0
                    tpos = InStr(Xline.ToUpper, "AND '")
                    If tpos = 1 Then andorpos = 1
                    tpos = InStr(Xline.ToUpper, "OR '")
                    If tpos = 1 Then andorpos = 2
                    Dim npos As Integer
                    If andorpos > 0 Then
                        npos = InStr(Xline, " '")
                        xline = Mid(Xline, npos, xline.Length)


                    End If
                    If andorpos > 0 And lines.Length < 1 Then
                        MsgBox("Invalid entry in Where Clause")
                        Exit Function
                    End If
                    xline = Trim(xline)
                    qpos = InStr(2, xline, "'")
                    If qpos > 0 Then
                        F1 = Mid(xline, 1, qpos)
                        xline = Mid(xline, qpos + 1, xline.Length)
                        xline = Trim(xline)
                    End If
                    qpos = InStr(2, xline, " '")
                    If qpos > 0 Then
                        field2 = Mid(xline, qpos, xline.Length)
                        xline = Mid(xline, 1, qpos - 1)
                        xline = Trim(xline)
                        op1 = Trim(xline)
                        field2 = Trim(field2)
                        op1 = Trim(op1)
                        F1 = Trim(F1)
                    End If


                    ReDim Preserve Results.Options(y)


                    With Results.Options(y)
                        ' A field that is not in Where1 is stored as -1.
                        .Field1 = GetDropDownIndex(F1)
                        .op1 = op1
                        .field2 = field2.Replace("'", "")
                        .andoroption = andorpos
                    End With
                    F1 = String.Empty
                    op1 = String.Empty
                    field2 = String.Empty
                    y = y + 1
                End If
            Next
            Return Results
        Catch ue As Exception
            MsgBox("Error in Where Statement ")
            WhereParseFailed = True
            Exit Function
        End Try

    End Function
    ''' <summary>
    ''' Strips the quotes and compares the name against each Where1 item, ignoring case, returning
    ''' the index of the first match or -1. For example, "'CN'" matches an item "cn".
    ''' </summary>
    Private Function GetDropDownIndex(ByVal vname As String) As Integer
        Dim i As Integer
        vname = vname.Replace("'", "")
        For i = 0 To Where1.Items.Count - 1
            Dim tySTR As String = Where1.Items(i)

            If tySTR.ToUpper = vname.ToUpper Then

                Return i
            End If

        Next
        Return -1
    End Function
    ''' <summary>
    ''' Builds one where line in the form the parsers expect. With field "cn", operator "Equals" and
    ''' value "bob", the first line is "'cn' Equals 'bob'"; later lines get "AND " or "OR " in
    ''' front, depending on rband.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim strin As String = "'" & Where1.Text & "' " & Whereopts.Text & " '" & WhereData.Text & "'"
        If rband.Visible Then
            If rband.Checked Then
                strin = "AND " & strin
            Else
                strin = "OR " & strin
            End If
        End If
        ' Lines are joined with CrLf, which the parsers split on Cr before stripping the Lf.
        If TextBox2.Text.Length > 0 Then
            TextBox2.Text = TextBox2.Text & ControlChars.CrLf & strin
        Else
            TextBox2.Text = strin
        End If
        ' After the first line the AND/OR buttons appear with OR chosen, so every later line
        ' carries a prefix.
        If rband.Visible = False Then
            If TextBox2.Text.Length > 0 Then
                rband.Visible = True
                rbor.Visible = True
                rbor.Checked = True
            End If
        End If
        WhereData.Text = ""
    End Sub
    ''' <summary>
    ''' Clears the where text and hides the AND/OR buttons, so the next line Button5 adds is written
    ''' without a prefix.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TextBox2.Text = ""
        rband.Visible = False
        rbor.Visible = False

    End Sub

    ''' <summary>
    ''' Binds through ADSI to the schema container of the first selected domain and lists every
    ''' entry whose Class is "Class", leaving out the other schema entries. If none is found,
    ''' reading Items(0) throws and the error is shown.
    ''' </summary>
    Private Sub UpdateClassList()
        Try
            If ListView1.SelectedItems.Count = 0 Then Exit Sub

            ComboBox1.Items.Clear()
            Dim dom As String = ListView1.SelectedItems(0).Text
            Dim clobj As Object
            clobj = GetObject("LDAP://" & dom & "/Schema")
            Dim v As Object
            Dim r As Object
            For Each v In clobj
                If UCase(v.Class) = "CLASS" Then

                    ComboBox1.Items.Add(v.Name)
                End If
            Next

            ComboBox1.Text = ComboBox1.Items(0)
        Catch ue As Exception
            MsgBox("Error UpdateCL:" & ue.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Binds to the chosen class in the first selected domain's schema and fills both ListBox2 and
    ''' Where1 with its OptionalProperties, so the return columns and the where fields come from one
    ''' list; MandatoryProperties are not read.
    ''' </summary>
    Private Sub UpdateWhere()
        Try
            Dim dom As String = ListView1.SelectedItems(0).Text
            Dim clobj As Object
            clobj = GetObject("LDAP://" & dom & "/Schema/" & ComboBox1.Text)
            Dim v As Object

            ListBox2.Items.Clear()
            Where1.Items.Clear()
            ' The lists are filled only if the bound object's name equals the chosen class text;
            ' otherwise both stay empty.
            If clobj.name = ComboBox1.Text Then
                For Each v In clobj.OptionalProperties
                    ListBox2.Items.Add(v)
                    Where1.Items.Add(v)
                Next
                ' Where1 starts on the first property; if the class has no optional properties,
                ' Items(0) throws and the error is shown.
                Where1.Text = Where1.Items(0)
                Return
            End If
        Catch ue As Exception
            MsgBox("Error UpdateW:" & ue.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Each class choice reloads the property lists from the directory.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Me.Cursor = Cursors.WaitCursor
        UpdateWhere()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Each selection change binds to the schema again, so the class list follows the first
    ''' selected domain.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        If ListView1.Items.Count = 0 Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        UpdateClassList()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Selects every property in ListBox2, so all of them go into ADQUERYPARAMETERS and
    ''' OtherParameters on OK.
    ''' </summary>
    Private Sub bnSelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnSelAll.Click
        Dim i As Integer
        For i = 0 To ListBox2.Items.Count - 1
            ListBox2.SetSelected(i, True)
        Next
    End Sub

    ''' <summary>
    ''' Clears every property selection, so OK sends the class alone.
    ''' </summary>
    Private Sub bnUnSelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnUnSelAll.Click
        Dim i As Integer
        For i = 0 To ListBox2.Items.Count - 1
            ListBox2.SetSelected(i, False)
        Next
    End Sub
    ''' <summary>
    ''' ADSI groupType flags; the security-enabled flag is the top bit, so as a signed Integer its
    ''' value is negative.
    ''' </summary>
    Private Const ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP As Integer = &H4
    Private Const ADS_GROUP_TYPE_GLOBAL_GROUP As Integer = &H2
    Private Const ADS_GROUP_TYPE_UNIVERSAL_GROUP As Integer = &H8
    Private Const ADS_GROUP_TYPE_SECURITY_ENABLED As Integer = &H80000000

    ''' <summary>
    ''' Text of the placeholder child that GetSubFolders adds under each new node.
    ''' </summary>
    Private Dummy As String = "working.."
End Class
