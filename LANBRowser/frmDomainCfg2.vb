Option Explicit On
Imports System.IO
Public Class frmDomainCfg2
    Dim WithEvents t1 As DomainInfo1
    Dim ChangesMade As Boolean = False
    Dim Aborting As Boolean = False

    ''' <summary>
    ''' The lists are filled and discovery runs during construction, before Load.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Propagate_list()


    End Sub

    '   sub to save changes to domain configuration changes
    Private Sub SaveDomainsToFiles2()
        Dim i As Integer
        Dim filespec As String
        Dim sout As StreamWriter
        Try
            '   process each of the 3 files (hence the file loop 0-2 )
            '   and save each associated list of domains
            For i = 0 To 2
                filespec = String.Empty
                Select Case i
                    Case 0 ' working workgroups
                        filespec = GLobals.DefDir & "WGR.CFG"
                    Case 1 ' nt4 domains
                        filespec = GLobals.DefDir & "NT4GR.CFG"
                    Case 2      'AD domains
                        filespec = GLobals.DefDir & "ADGR.CFG"
                End Select
                '   create the file - silently overwriting an already existing file
                sout = New StreamWriter(filespec)


                '   switch to the case the file is associated with  saving the specific list
                Select Case i
                    Case 0 'working workgroups
                        Dim sl As String
                        For Each sl In lbSelectedWG.Items
                            sout.WriteLine(sl)
                        Next

                    Case 1      'working NT
                        Dim sl As String
                        For Each sl In lbSelectedNT4.Items
                            sout.WriteLine(sl)
                        Next
                    Case 2      'working active directory
                        Dim sl As String
                        Dim stmp As String
                        Dim j As Integer
                        Dim s3 As String
                        For Each sl In lbSelectedAD.Items
                            stmp = sl
                            ' The same "(" rule as in ReDisCover: "CORP(x)" gives j = 5, so "CORP"
                            ' is written.
                            j = InStr(stmp.ToUpper, "(")
                            If j > 0 Then
                                s3 = Mid(stmp, 1, j - 1)
                            Else
                                s3 = stmp
                            End If
                            sout.WriteLine(s3)
                        Next

                End Select
                ' Closing flushes the lines to disk before the next file is opened.
                sout.Close()
            Next
        Catch e As Exception
            GLobals.ZAddtolog("SaveDomainsToFiles: Error saving Domain config files.  " & e.Message)
        Finally
        End Try

    End Sub
    Private Sub ReDisCover()
        Dim i As Integer
        Dim j As Integer
        Dim sDom As String
        ' The bound j - 1 is evaluated once when the loop starts, so reusing j as the inner
        ' counter below does not change how many domains are read.
        Dim e As CEnumDomains = New CEnumDomains

        ' Names already in a working set are skipped below, so a name shows either as discovered
        ' or as selected, never both.
        lbWorkgroups.Items.Clear()
        Try

            ' Returns the number of names found; GetDomain takes indexes 0 to that count minus 1,
            ' and a count of zero leaves the discovered list empty.
            j = e.EnumDomains()

            For i = 0 To j - 1
                sDom = e.GetDomain(i)


                ' if retrieved domain is not in AD list, is not workgroup, is not nt4 domain, add to discovered list

                Dim fFound As Boolean = False
                ' does domain exist as working workgroup
                For j = 0 To GLobals.Win_WorkGroups.Count - 1
                    ' Names are compared without regard to case, since enumeration and the saved
                    ' files may differ in case.
                    If sDom.ToUpper = GLobals.Win_WorkGroups(j).Name.ToUpper Then
                        fFound = True
                        Exit For
                    End If
                Next
                '   no, check if working NT4 domain
                If fFound = False Then
                    For j = 0 To GLobals.NT_DomainList.Count - 1
                        If sDom.ToUpper = GLobals.NT_DomainList(j).Name.ToUpper Then
                            fFound = True
                            Exit For
                        End If
                    Next
                End If
                '   no, check if working AD domain
                Dim k As Integer
                Dim sAD As String
                If fFound = False Then
                    For j = 0 To GLobals.AD_DomainList.Count - 1

                        ' AD names may carry a suffix starting at "(", so only the part before the
                        ' first "(" is compared; "CORP(x)" gives k = 5 and sAD = "CORP".
                        k = InStr(GLobals.AD_DomainList(j).Name, "(")
                        If k > 0 Then
                            sAD = Mid(GLobals.AD_DomainList(j).Name, 1, k - 1)
                        Else
                            sAD = GLobals.AD_DomainList(j).Name
                        End If
                        If sDom.ToUpper = sAD.ToUpper Then
                            fFound = True
                            Exit For
                        End If
                    Next
                End If

                ' if not found, then add into the listbox of discovered domains
                If fFound = False Then

                    lbWorkgroups.Items.Add(sDom)
                End If
            Next
        Catch s As Exception
            MsgBox("Error propagating list with domains." & s.Message)
        Finally

        End Try
    End Sub

    '   function called to propagate the user interface with active domains
    '   purely a init function
    Private Sub Propagate_list()
        Dim i As Integer
        '   clear existing active domains
        lbSelectedWG.Items.Clear()
        lbSelectedNT4.Items.Clear()
        lbSelectedAD.Items.Clear()
        lbWorkgroups.Items.Clear()

        '  fill up working workgroups, nt_domains, ad domains listboxes
        For i = 0 To GLobals.Win_WorkGroups.Count - 1
            lbSelectedWG.Items.Add(GLobals.Win_WorkGroups(i).Name)
        Next
        For i = 0 To GLobals.NT_DomainList.Count - 1
            lbSelectedNT4.Items.Add(GLobals.NT_DomainList(i).Name)
        Next
        Dim dda As New ADDevClass
        For i = 0 To GLobals.AD_DomainList.Count - 1
            lbSelectedAD.Items.Add(GLobals.AD_DomainList(i).Name)
        Next

        ' Must follow the fills above, because discovery drops every name already in a working
        ' set.
        RedisCover()
    End Sub

    ''' <summary>
    ''' The selected boxes are refilled from the working sets, so removals not yet saved are undone.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnrediscover.Click
        '   force a propagation of the active lists by the user
        Propagate_list()

    End Sub
    Private Sub t1_LookupFailed(ByVal Name As String, ByVal eCode As String) Handles t1.LookupFailed


        '   domaininfo function that indicates failure to lookup requested reource
        GLobals.ZAddtolog(Name & " workgroup - failed")
    End Sub
    Private Sub T1_Info(ByVal s As String) Handles t1.Info

        GLobals.ZAddtolog(s)
        '   domaininfo function that indicates a misc message during processing
    End Sub

    Private Sub t1_WorkGroupInfo(ByVal [name] As String) Handles t1.WorkGroupInfo
        '   function to add lan manager workgroup into WorkingSet 
        Dim d1 As New DomainList
        d1.Name = name
        d1.Type = "WORKGROUP"
        ' No duplicate check is made; each event adds a new entry.
        GLobals.Win_WorkGroups.Add(d1)
    End Sub


    Private Sub t1_NT4DomainInfo(ByVal [name] As String) Handles t1.NT4DomainInfo
        '   function to add lan manager domain into WorkingSet
        Dim d1 As New DomainList
        d1.Name = name
        d1.Type = "NT4"
        GLobals.NT_DomainList.Add(d1)
    End Sub

    Private Sub t1_ADDomainInfo(ByVal [name] As String, ByVal DNSName As String) Handles t1.ADDomainInfo

        '   function to add Active Directory workgroup into WorkingSet
        Dim d1 As New DomainList
        d1.Name = name
        d1.Type = "AD"
        GLobals.AD_DomainList.Add(d1)
    End Sub

    Public Sub GetDomainTypes()
        '   for all found domains and workgrouops 
        '   accept user input for domains and workgroups to manage
        Dim TypeList As String

        Dim dda As New ADDevClass
        Dim i As Integer

        ' Fills Win_WorkGroups; every entry starts there and is then moved by type.
        GLobals.EnumDomains()
        '   if win32 enumeratino returns no available workgroups or domains
        '   exit
        If GLobals.Win_WorkGroups.Count = 0 Then
            Exit Sub
        End If
        For i = 0 To GLobals.Win_WorkGroups.Count - 1
            Try

                TypeList = dda.GetworkgroupType(GLobals.Win_WorkGroups(i).Name.ToString)

                Select Case TypeList
                    Case "WORKGROUP"
                        ' do nothing

                    Case "DOMAIN(NT)"

                        GLobals.NT_DomainList.Add(GLobals.Win_WorkGroups(i))
                        GLobals.ZAddtolog(GLobals.Win_WorkGroups(i).Name.ToString & " is an NT4 domain")
                    Case Else
                        Dim s As String = dda.GetDomainFQDN(GLobals.Win_WorkGroups(i).Name)
                        If InStr(s.ToUpper, "ERROR ") = False Then
                            GLobals.AD_DomainList.Add(GLobals.Win_WorkGroups(i))
                            GLobals.ZAddtolog(GLobals.Win_WorkGroups(i).Name.ToString & " is an AD domain")
                        End If

                End Select
            Catch e As Exception
                ' A failure on one entry is logged and the loop goes on with the next.
                GLobals.ZAddtolog("GetDomainTypes Error " & e.Message)
            End Try
        Next
        '   remove any detected domain (AD/NT) from the workgroups list
        Dim k As Integer
        ' Detected domains are removed only after the typing loop, since removing inside it would
        ' shift the indexes it walks.
        For i = 0 To GLobals.NT_DomainList.Count - 1
            ' Scans from the end and stops at the first match, so only the last entry with the
            ' same name is removed; names must match exactly, including case.
            For k = GLobals.Win_WorkGroups.Count - 1 To 0 Step -1
                If GLobals.Win_WorkGroups(k).Name = GLobals.NT_DomainList(i).Name Then
                    GLobals.Win_WorkGroups.RemoveAt(k)
                    Exit For
                End If

            Next
        Next
        For i = 0 To GLobals.AD_DomainList.Count - 1
            For k = GLobals.Win_WorkGroups.Count - 1 To 0 Step -1
                If GLobals.Win_WorkGroups(k).Name = GLobals.AD_DomainList(i).Name Then
                    GLobals.Win_WorkGroups.RemoveAt(k)
                    Exit For
                End If

            Next
        Next


        dda = Nothing
    End Sub

    Public Delegate Function DomainDelegate(ByVal s As String) As String
    Private Function ContainerType(ByVal s As String) As Integer
        Dim res As String
        Try

            Dim dda As New ADDevClass

            res = dda.GetworkgroupType(s)

            Return CType(res, Integer)

        Catch e As Exception
            Return CType("N/A", Integer)

        End Try
    End Function


    '   processe the movement of selected workgroups from the discovered work
    '   group list to proposed working domains and workgroups
    Private Sub bnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click
        '   if selected workgroup(s) exist then
        '   loop rthough each selected entry
        '   determine if domain or workgroup, then
        '   place in proper listbox
        '   remove from working sets/other listboxes

        Try
            '   if no selected workgroups, then exit immediately
            If lbWorkgroups.SelectedItems.Count = 0 Then
                Exit Sub
            End If
            ' Set as soon as anything is selected, even if every entry then fails, so Done will
            ' rebuild and save the lists.
            ChangesMade = True
            Dim stype As String
            Dim dda As New ADDevClass
            Dim d1 As DomainList
            Dim sel(lbWorkgroups.SelectedIndices.Count - 1) As Integer
            lbWorkgroups.SelectedIndices.CopyTo(sel, 0)
            Array.Reverse(sel)
            For Each I1 As Integer In sel
                Try

                    d1 = New DomainList
                    Dim sn As String
                    sn = lbWorkgroups.Items(I1).ToString          '    save name of entry being processed
                    d1.Name = lbWorkgroups.Items(I1).ToString            '   temp store while reading
                    ' The returned type string decides which list gets the entry; an unknown type
                    ' leaves it in the discovered list.
                    stype = dda.GetworkgroupType(d1.Name)
                    Select Case stype
                        Case "WORKGROUP"
                            d1.Type = 0
                            GLobals.Win_WorkGroups.Add(d1)
                            GLobals.NT_DomainList.RemovebyName(lbWorkgroups.Items(I1))
                            GLobals.AD_DomainList.RemovebyName(lbWorkgroups.Items(I1))
                            lbSelectedWG.Items.Add(lbWorkgroups.Items(I1))
                            lbWorkgroups.Items.Remove(d1.Name)

                        Case "DOMAIN(NT)"

                            d1.Type = 1
                            GLobals.AD_DomainList.RemovebyName(lbWorkgroups.Items(I1))
                            lbSelectedNT4.Items.Add(d1.Name)
                            GLobals.NT_DomainList.Add(d1)
                            GLobals.Win_WorkGroups.RemovebyName(lbWorkgroups.Items(I1))
                            lbWorkgroups.Items.Remove(d1.Name)
                            GLobals.ZAddtolog(sn & " is an NT4 domain")

                        Case "AD"
                            d1.Type = 2
                            Dim s As String = dda.GetDomainFQDN(lbWorkgroups.Items(I1))
                            ' A result starting with "ERROR " means the full name could not be
                            ' resolved, and the entry stays in the discovered list.
                            If InStr(s.ToUpper, "ERROR ") <> 1 Then
                                GLobals.AD_DomainList.Add(d1)
                                lbSelectedAD.Items.Add(d1.Name)
                                GLobals.Win_WorkGroups.RemovebyName(lbWorkgroups.Items(I1))
                                GLobals.NT_DomainList.RemovebyName(lbWorkgroups.Items(I1))
                                lbWorkgroups.Items.Remove(d1.Name)
                                GLobals.ZAddtolog(sn & " is an AD domain")
                            Else
                                MsgBox("Error resolving " & lbWorkgroups.Items(I1))
                            End If

                        Case Else
                            MsgBox("Unable to determine type of domain or workgroup " & d1.Name & " is.")
                    End Select
                Catch s As Exception
                    MsgBox("GetDomainTypes Error " & s.Message)
                    GLobals.ZAddtolog("GetDomainTypes Error " & s.Message)
                Finally


                End Try
            Next

            '   reflect the now modified working sets in the proposed workgroup/
            '   domain list

            Dim i As String
            ' Drops any discovered entry that now also appears among the selected workgroups.
            For Each i In lbSelectedWG.Items
                lbWorkgroups.Items.Remove(i)
            Next

        Catch s As Exception
            MsgBox("General Error " & s.Message)
        End Try
        checkdone()

    End Sub
    Private Sub checkdone()
        '   code to make sure that the Done button is active only if 
        '   at least there is one workgroup or domain selected
        If GLobals.Win_WorkGroups.Count > 0 Or GLobals.NT_DomainList.Count > 0 Or GLobals.AD_DomainList.Count > 0 Then
            ' Judged from the working sets, not from the list boxes.
            bnSave.Enabled = True
        Else
            bnSave.Enabled = False
        End If
    End Sub

    '   function to redo the lists of workgroups from the ListBoxes
    Private Sub RedoStuff()
        '   rebuild the working workgroup/domain list from the user interface

        GLobals.Win_WorkGroups.Clear()
        If lbSelectedWG.Items.Count > 0 Then
            ChangesMade = True
            Dim s As DomainList
            Dim ss As String
            For Each ss In lbSelectedWG.Items
                s = New DomainList
                s.Name = ss
                GLobals.Win_WorkGroups.Add(s)
            Next
            For Each ss In lbWorkgroups.Items
                lbSelectedWG.Items.Remove(ss)
            Next

        Else
            lbSelectedWG.Items.Clear()
            GLobals.Win_WorkGroups.Clear()
        End If

        '    nt4 domains
        GLobals.NT_DomainList.Clear()
        If lbSelectedNT4.Items.Count > 0 Then
            ChangesMade = True
            Dim s As DomainList
            Dim ss As String
            For Each ss In lbSelectedNT4.Items
                s = New DomainList
                s.Name = ss
                GLobals.NT_DomainList.Add(s)
                ' Lists are rebuilt in the order workgroups, NT4, AD, so a name in more than one
                ' box ends up only in the later domain list.
                GLobals.Win_WorkGroups.RemovebyName(s.Name)
            Next
        Else
            lbSelectedNT4.Items.Clear()
            GLobals.NT_DomainList.Clear()
        End If

        '    Active Directory domains
        GLobals.AD_DomainList.Clear()
        If lbSelectedAD.Items.Count > 0 Then
            ChangesMade = True
            Dim s As DomainList
            Dim ss As String
            For Each ss In lbSelectedAD.Items
                s = New DomainList
                s.Name = ss
                GLobals.AD_DomainList.Add(s)
                ' As with NT4, an AD name also removes a workgroup with the same name.
                GLobals.Win_WorkGroups.RemovebyName(s.Name)
            Next
        End If
    End Sub
    '   process the removing of selected entries from the working sets and the
    '   proposed working set 
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' remove from proposed workgroup/domain by adding to discovered listbox
        '   working workgroups
        If lbSelectedWG.SelectedItems.Count > 0 Then
            ' Only the list boxes change here; the working sets are rebuilt from them by RedoStuff
            ' when Done is pressed.
            ChangesMade = True
            Dim i As Integer
            Dim i2(lbSelectedWG.SelectedItems.Count - 1) As Integer
            i = i2.Length - 1
            ' locate all items to remove
            For Each i1 As Integer In lbSelectedWG.SelectedIndices
                ' SelectedIndices come in ascending order and are stored from the end, so i2 ends
                ' up descending; indexes 1 and 3 give i2 = {3, 1}.
                i2(i) = i1
                ' add into listbox
                ' it will be removed from the working set and proposed later
                ' on the click event
                i = i - 1
            Next
            Dim s As String
            ' Names are copied before any RemoveAt, because removing items changes the selection.
            For Each s In lbSelectedWG.SelectedItems
                lbWorkgroups.Items.Add(s)
            Next
            ' remove selected proposed workgroups from proposed listbox
            ' from highest to lowest items position
            For i = 0 To i2.Length - 1
                ' Removing the highest index first keeps the lower indexes still in i2 pointing at
                ' the right items.
                lbSelectedWG.Items.RemoveAt(i2(i))
            Next
        End If
        ' remove from proposed NT4 domains
        '   NT4 domains
        If lbSelectedNT4.SelectedItems.Count > 0 Then
            ChangesMade = True
            Dim i As Integer
            Dim i2(lbSelectedNT4.SelectedItems.Count - 1) As Integer
            i = i2.Length - 1
            For Each i1 As Integer In lbSelectedNT4.SelectedIndices
                i2(i) = i1
                i = i - 1
            Next
            Dim s As String
            For Each s In lbSelectedNT4.SelectedItems
                lbWorkgroups.Items.Add(s)
            Next
            For i = 0 To i2.Length - 1
                lbSelectedNT4.Items.RemoveAt(i2(i))
            Next
        End If
        ' Active Directory domains
        If lbSelectedAD.SelectedItems.Count > 0 Then
            ChangesMade = True
            Dim i As Integer
            Dim i2(lbSelectedAD.SelectedItems.Count - 1) As Integer
            i = i2.Length - 1
            For Each i1 As Integer In lbSelectedAD.SelectedIndices
                i2(i) = i1
                i = i - 1
            Next
            Dim s As String
            For Each s In lbSelectedAD.SelectedItems
                lbWorkgroups.Items.Add(s)
            Next
            For i = 0 To i2.Length - 1
                lbSelectedAD.Items.RemoveAt(i2(i))
            Next
        End If
        checkdone()

    End Sub


    ' if changes happened then 
    '       rebuild the working workgroup/domain lists
    '       rewrite back to domain files
    '       exit with 'dialogresult.ok
    Private Sub bnclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnSave.Click
        ' Without changes, the working sets and files are left as they are; the dialog still
        ' closes with OK.
        If ChangesMade Then
            Redostuff()
            LANBmain.SaveDomainsToFiles()
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub frmDomainCfg2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Help.ShowHelp(Me, GLobals.Helpfile, "DomSelect.htm")
    End Sub

End Class
