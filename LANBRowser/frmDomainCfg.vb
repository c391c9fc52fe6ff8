''' <summary>
''' Lets the user choose which discovered workgroups, NT4 domains and AD domains to keep, and writes
''' each chosen set to its own config file. The constructor fills the three "available" list boxes
''' from the shared GLobals collections through Propagate_list. Rediscover runs GetDomainTypes,
''' which classifies every enumerated workgroup through ADDevClass and moves domains out of
''' Win_WorkGroups, then refills the lists. The add and remove buttons move entries between each
''' available list and its selected list. SaveDomainsToFiles2 writes the selected lists one name per
''' line, and the t1 event handlers append to the same GLobals collections.
''' </summary>
Public Class frmDomainCfg
    Public Delegate Function DomainDelegate(ByVal s As String) As String
    ''' <summary>
    ''' Events raised by t1 are handled further down. Each result handler appends a new DomainList
    ''' entry to one of the GLobals collections.
    ''' </summary>
    Private WithEvents t1 As DomainInfo1
    ''' <summary>
    ''' Set to True by every button that moves entries between an available list and a selected
    ''' list.
    ''' </summary>
    Dim ChangesMade As Boolean = False
    ''' <summary>
    ''' Cleared when a rediscovery starts. Set when the user presses Stop or when the scan throws.
    ''' </summary>
    Dim Aborting As Boolean = False

    ''' <summary>
    ''' Propagate_list must run after InitializeComponent, because it fills list boxes that
    ''' InitializeComponent creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Propagate_list()

    End Sub

    ''' <summary>
    ''' Writes one file per category from the selected list boxes. Each StreamWriter is opened on
    ''' the path alone, so an existing file is replaced rather than appended to.
    ''' </summary>
    Sub SaveDomainsToFiles2()
        ' create file
        Try

            Dim Ct As Integer

            ' Ct picks both the file and its source list: 0 writes lbSelectedWG to WGR.CFG, 1
            ' writes lbSelectedNT4 to NT4GR.CFG, and 2 writes lbSelectedAD to ADGR.CFG.
            For Ct = 0 To 2
                Dim ss As String = String.Empty
                Select Case Ct
                    Case 0
                        ss = GLobals.DefDir & "WGR.CFG"
                    Case 1
                        ss = GLobals.DefDir & "NT4GR.CFG"
                    Case 2
                        ss = GLobals.DefDir & "ADGR.CFG"
                End Select
                Dim sr As New IO.StreamWriter(ss)

                Select Case Ct
                    Case 0  ' workgroups
                        Dim W As String
                        For Each W In Me.lbSelectedWG.Items
                            sr.WriteLine(W)
                        Next W
                    Case 1
                        Dim w As String
                        For Each w In Me.lbSelectedNT4.Items
                            sr.WriteLine(w)
                        Next w
                    Case 2
                        Dim w As String, ct2 As Integer, s4 As String
                        For Each w In Me.lbSelectedAD.Items
                            ' isolate name
                            ct2 = InStr(w.ToUpper, "(")
                            ' AD entries are shown as Name(FQDN), so only the text before the
                            ' first "(" is saved. For example, "ABC(xyz)" gives ct2 = 4 and Mid(w,
                            ' 1, 3) = "ABC". An entry with no "(" is written unchanged. ToUpper
                            ' does not move the position of "(".
                            If ct2 > 0 Then
                                s4 = Mid(w, 1, ct2 - 1)
                            Else
                                s4 = w
                            End If
                            sr.WriteLine(s4)
                        Next w

                End Select


                ' Closing flushes each file before the next category is opened.
                sr.Close()
            Next

        Catch ex As Exception
            ' One Try wraps the whole loop, so an exception on one file means the files after it
            ' are not written in this call.
            ZAddtolog("SaveDomainsToFiles: Error saving Domain config files.  " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds only the three available lists from GLobals and leaves the selected lists alone. AD
    ''' entries get their FQDN appended in parentheses, which SaveDomainsToFiles2 strips again.
    ''' </summary>
    Private Sub Propagate_list()
        Me.lbWorkgroups.Items.Clear()
        Me.lbDomains.Items.Clear()
        Me.lbAD.Items.Clear()

        Dim ct As Integer
        For ct = 0 To GLobals.Win_WorkGroups.Count - 1
            lbWorkgroups.Items.Add(GLobals.Win_WorkGroups.Item(ct).Name)
        Next
        For ct = 0 To GLobals.NT_DomainList.Count - 1
            lbDomains.Items.Add(GLobals.NT_DomainList.Item(ct).Name)
        Next
        Dim F As New ADDevClass
        For ct = 0 To GLobals.AD_DomainList.Count - 1
            ' GetDomainFQDN is called once for each AD domain every time the list is rebuilt.
            lbAD.Items.Add(GLobals.AD_DomainList.Item(ct).Name & "(" & F.GetDomainFQDN(GLobals.AD_DomainList.Item(ct).Name) & ")")
        Next

    End Sub


    ''' <summary>
    ''' One button acts as both start and stop. Its caption decides which action runs.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnrediscover.Click

        Dim lstyping As String = String.Empty
        Try

            ' The comparison is upper-cased, so it matches "&Rediscover" whatever the caption's
            ' case.
            If bnrediscover.Text.ToUpper = "&REDISCOVER" Then
                ' change to abort
                If MsgBox("Determining the workgroups and Domains may take a while.  Are you sure?", MsgBoxStyle.YesNo, "Scan domains") <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
                Aborting = False
                bnrediscover.Text() = "&Stop"
                ' Saves the caption before it is replaced. The Catch block only restores the
                ' caption and refreshes the lists when this value is non-empty, which means the
                ' scan had already started.
                lstyping = Me.Text
                Me.Cursor = Cursors.WaitCursor
                Me.Text = "Refreshing.."
                ' The order matters: GetDomainTypes reclassifies the GLobals collections first,
                ' and Propagate_list then shows the new result.
                GetDomainTypes()
                Me.Propagate_list()
                Me.Cursor = Cursors.Default
                Me.Text = lstyping
                bnrediscover.Text() = "&Rediscover"

            Else
                ' change to abort
                bnrediscover.Text() = "&Rediscover"
                Aborting = True
            End If

        Catch ex As Exception
            ' anything could happen
            Aborting = True
            bnrediscover.Text() = "&Rediscover"
            Me.Cursor = Cursors.Default
            ZAddtolog("Rediscover: Error scanning domains.  " & ex.Message)
            ' If the exception came before the scan changed anything, the caption was never
            ' replaced and the lists are left as they were.
            If lstyping <> String.Empty Then
                Me.Text = lstyping
                Try
                    Me.Propagate_list()
                Catch ex2 As Exception
                    ZAddtolog("Rediscover: Error refreshing lists.  " & ex2.Message)
                End Try
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Only logs the name. eCode is not used here.
    ''' </summary>
    Private Sub t1_LookupFailed(ByVal Name As String, ByVal eCode As String) Handles t1.LookupFailed
        ' call returned  - a "name" represent the name we queried argument, "ecode" represents the win32 error code.


        ZAddtolog(Name & " workgroup - failed")

    End Sub

    Private Sub T1_Info(ByVal s As String) Handles t1.Info
        ' message returned
        ZAddtolog(s)
    End Sub

    ''' <summary>
    ''' Adds the reported name as a WORKGROUP entry. There is no duplicate check, so a name reported
    ''' twice appears twice.
    ''' </summary>
    Private Sub t1_WorkGroupInfo(ByVal name As String) Handles t1.WorkGroupInfo
        ' workgroup returned  - a "name" represent the name we queried argument

        Dim D As New DomainList
        D.Name = name
        D.Type = "WORKGROUP"
        GLobals.Win_WorkGroups.Add(D)

    End Sub

    Private Sub t1_NT4DomainInfo(ByVal name As String) Handles t1.NT4DomainInfo
        ' NT4 domain returned  - a "name" represent the name we queried argument
        Dim D As New DomainList
        D.Name = name
        D.Type = "NT4"
        GLobals.NT_DomainList.Add(D)
    End Sub

    ''' <summary>
    ''' Only the name is stored. DNSName is not kept in the DomainList entry.
    ''' </summary>
    Private Sub t1_ADDomainInfo(ByVal name As String, ByVal DNSName As String) Handles t1.ADDomainInfo
        ' AD Domain returned  - a "name" represent the name we queried argument, DNSName represents the first DNS holder

        Dim D As New DomainList
        D.Name = name
        D.Type = "AD"
        GLobals.AD_DomainList.Add(D)
    End Sub

    ''' <summary>
    ''' After GLobals.EnumDomains, checks each workgroup with GetworkgroupType. "WORKGROUP" entries
    ''' stay as workgroups. "DOMAIN(NT)" entries go to NT_DomainList. Any other result triggers an
    ''' FQDN lookup, and a lookup that succeeds puts the entry in AD_DomainList. The same DomainList
    ''' object is added to the domain list, and then the workgroup with the matching name is
    ''' removed. An empty workgroup collection leaves everything as it was.
    ''' </summary>
    Sub GetDomainTypes()

        Dim s2 As String, S3 As String
        Dim objinstance As New ADDevClass  ' all the major guts are here (active directory)

        GLobals.EnumDomains()

        If GLobals.Win_WorkGroups.Count = 0 Then
        Else
            Dim ct As Integer, ct2 As Integer
            For ct = 0 To GLobals.Win_WorkGroups.Count - 1
                ' loop through win workgroups and determine if it's an NT4 domain or see if the FQDN is resolvable
                ' if it is, than an AD domain is real.
                Try
                    ' The Try sits inside the loop, so a failure on one workgroup is logged and
                    ' the rest are still checked.
                    S3 = objinstance.GetworkgroupType(GLobals.Win_WorkGroups(ct).Name.ToString)
                    Select Case S3
                        Case "WORKGROUP"
                            ' do nothing
                        Case "DOMAIN(NT)"
                            ' NT4 domain
                            ' NOTE: NT4 is more specific than AD
                            GLobals.NT_DomainList.Add(GLobals.Win_WorkGroups(ct))
                            ZAddtolog(GLobals.Win_WorkGroups(ct).Name.ToString & " is an NT4 domain")
                        Case Else
                            ' might be a AD either way domain name is returned.
                            s2 = objinstance.GetDomainFQDN(GLobals.Win_WorkGroups(ct).Name)

                            ' A result containing "ERROR " anywhere, in any case, counts as a
                            ' failed lookup, and that entry stays a workgroup.
                            If InStr(s2.ToUpper, "ERROR ") = 0 Then
                                ' everything is a-ok.  AD domain.
                                GLobals.AD_DomainList.Add(GLobals.Win_WorkGroups(ct))
                                ZAddtolog(GLobals.Win_WorkGroups(ct).Name.ToString & " is an AD domain")
                            End If

                    End Select

                Catch ex As Exception
                    ZAddtolog("GetDomainTypes Error " & ex.Message)
                End Try

            Next
            'remove all NT4entries in workgroups and AD domains from workgroups.
            For ct = 0 To GLobals.NT_DomainList.Count - 1
                ' Walks backwards so that RemoveAt cannot shift entries that have not been checked
                ' yet. Exit For removes only the first workgroup with that name for each domain.
                For ct2 = GLobals.Win_WorkGroups.Count - 1 To 0 Step -1
                    If GLobals.Win_WorkGroups(ct2).Name = GLobals.NT_DomainList(ct).Name Then
                        GLobals.Win_WorkGroups.RemoveAt(ct2)
                        Exit For
                    End If
                Next
            Next
            For ct = 0 To GLobals.AD_DomainList.Count - 1
                For ct2 = GLobals.Win_WorkGroups.Count - 1 To 0 Step -1
                    If GLobals.Win_WorkGroups(ct2).Name = GLobals.AD_DomainList(ct).Name Then
                        GLobals.Win_WorkGroups.RemoveAt(ct2)
                        Exit For
                    End If
                Next
            Next
            objinstance = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Copies the highlighted workgroups into the selected list and then removes everything in the
    ''' selected list from the available list. This second step works because removing an item that
    ''' is not present does nothing. Using two loops keeps lbWorkgroups from being changed while its
    ''' SelectedItems is being enumerated.
    ''' </summary>
    Private Sub bnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click
        Try
            Dim s As String
            If lbWorkgroups.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            ChangesMade = True

            For Each s In Me.lbWorkgroups.SelectedItems
                Me.lbSelectedWG.Items.Add(s)
            Next
            For Each s In Me.lbSelectedWG.Items
                Me.lbWorkgroups.Items.Remove(s)
            Next
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as bnAdd_Click for NT4 domains, from lbDomains to lbSelectedNT4.
    ''' </summary>
    Private Sub bnadd2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnadd2.Click
        Try

            Dim s As String
            If Me.lbDomains.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            ChangesMade = True

            For Each s In Me.lbDomains.SelectedItems
                Me.lbSelectedNT4.Items.Add(s)
            Next
            For Each s In Me.lbSelectedNT4.Items
                Me.lbDomains.Items.Remove(s)
            Next
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Does the same move for AD domains. Each entry keeps its "(FQDN)" suffix until it is saved.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Try


            Dim s As String
            If Me.lbAD.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            ChangesMade = True

            For Each s In Me.lbAD.SelectedItems
                Me.lbSelectedAD.Items.Add(s)
            Next
            For Each s In Me.lbSelectedAD.Items
                Me.lbAD.Items.Remove(s)
            Next
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves highlighted workgroups back to the available list. Unlike the other move buttons, it
    ''' has no local Try, so an exception here is not caught in this method.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim s As String
        If Me.lbSelectedWG.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        ChangesMade = True
        For Each s In Me.lbSelectedWG.SelectedItems
            Me.lbWorkgroups.Items.Add(s)
        Next
        For Each s In Me.lbWorkgroups.Items
            Me.lbSelectedWG.Items.Remove(s)
        Next

    End Sub

    ''' <summary>
    ''' Moves highlighted NT4 domains back from lbSelectedNT4 to lbDomains, using the same two-pass
    ''' add-then-remove pattern.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Try

            Dim s As String
            If Me.lbSelectedNT4.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            ChangesMade = True

            For Each s In Me.lbSelectedNT4.SelectedItems
                Me.lbDomains.Items.Add(s)
            Next
            For Each s In Me.lbDomains.Items
                Me.lbSelectedNT4.Items.Remove(s)
            Next
        Catch ex As Exception
            MsgBox("Error:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves highlighted AD entries back from lbSelectedAD to lbAD, using the same two-pass
    ''' pattern.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Try
            Dim s As String
            If Me.lbSelectedAD.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            ChangesMade = True

            For Each s In Me.lbSelectedAD.SelectedItems
                Me.lbAD.Items.Add(s)
            Next
            For Each s In Me.lbAD.Items
                Me.lbSelectedAD.Items.Remove(s)
            Next
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub frmDomainCfg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the form when it is shown modally. The value returned is OK, not
    ''' Cancel.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' cancel out
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub bnclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnclose.Click

    End Sub


End Class
