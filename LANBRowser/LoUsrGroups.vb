' Edits which local groups an account belongs to, through the WinNT provider of Active Directory
' Service Interfaces (ADSI). The account name comes from GLobals.LoUserToModify and may start with
' "\\". The constructor fills ListView1 with the account's current groups and ListView2 with the
' computer's other groups, and stores each group's ADsPath in its item's Tag. It also snapshots
' ListView1 into originalGroups and originalTags. The Add and Remove buttons and double-clicks
' only move items between the lists; Button1 compares ListView1 with the snapshot, adds or removes
' the membership for each difference, and closes the form with OK.
Option Strict On
Option Explicit On 

Imports System.DirectoryServices

Partial Public Class LoUsrGroups

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent so the list views exist, and before Load, so Load sees
        ' lists that are already filled.
        showgroups()
        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Field initializers run right after MyBase.New, so muser is already set when the constructor
    ''' calls showgroups.
    ''' </summary>
    Dim muser As String = GLobals.LoUserToModify
    ''' <summary>
    ''' originalGroups and originalTags are parallel arrays: index i holds a group's name and its
    ''' ADsPath as they were when the form opened. Button1 diffs against them.
    ''' </summary>
    Dim originalGroups() As String
    Dim originalTags() As String
    ''' <summary>
    ''' Button states are set once from the initial item counts and are not updated after items
    ''' move.
    ''' </summary>
    Private Sub LoUsrGroups_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If ListView1.Items.Count = 0 Then
            bnRemove.Enabled = False
        Else
            bnRemove.Enabled = True
        End If
        If ListView2.Items.Count = 0 Then
            bnAdd.Enabled = False
        Else
            bnAdd.Enabled = True
        End If

    End Sub
    Private Sub showgroups()
        Dim uname As String
        Dim a As String
        Dim cp As Integer
        Dim komp As String
        Dim i As Integer
        a = muser
        cp = 0
        komp = a
        ' A leading "\\" is stripped, so "\\PC\bob" becomes "PC\bob"; Mid from position 3 with
        ' length Len(a) simply runs to the end of the string.
        If InStr(a, "\\", CompareMethod.Binary) = 1 Then
            komp = Mid(a, 3, Len(a))
        Else
            komp = a
        End If

        Dim s As String = "WinNT://" + komp + ",user"
        Try
            Dim acdc As ActiveDs.IADsUser = CType(GetObject(s), ActiveDs.IADsUser)
            Try
                unameLabel.Text = acdc.Name + "(" + acdc.FullName + ")"
                ' The last "/" segment of the user's Parent path is used as the computer name
                ' whose groups are enumerated below.
                Dim spl() As String = acdc.Parent.Split("/"c)
                If spl.Length = 0 Then Exit Try
                uname = spl(spl.Length - 1)
                ListView1.Items.Clear()
                For Each grp As ActiveDs.IADsGroup In acdc.Groups
                    Dim litem As New ListViewItem(grp.Name)
                    litem.ImageIndex = 0
                    litem.Tag = grp.ADsPath
                    ListView1.Items.Add(litem)
                Next
            Catch ex As Exception
                ' On failure the error text becomes a Tag-less item in ListView1, so it also ends
                ' up in the snapshot.
                Dim litem As New ListViewItem(ex.Message)
                litem.ImageIndex = 0
                ListView1.Items.Add(litem)
            End Try
            Dim computr As Object = GetObject("WinNT://" + uname + ",computer")
            For Each cdc As ActiveDs.IADs In CType(computr, IEnumerable)
                ' Only objects of class group are offered, and any name already in ListView1
                ' (compared case-insensitively) is skipped, so no group appears in both lists.
                If cdc.Class.ToLower = "group" Then
                    If Not IsInMemberGroup(cdc.Name) Then
                        Dim litem As New ListViewItem(cdc.Name)
                        litem.ImageIndex = 0
                        litem.Tag = cdc.ADsPath
                        ListView2.Items.Add(litem)
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox("Exception: " + ex.Message)
        End Try
        ' With no items this is ReDim(-1), an empty array, so the loops in Button1 run zero times.
        ReDim originalGroups(ListView1.Items.Count - 1)
        ReDim originalTags(ListView1.Items.Count - 1)
        For i = 0 To ListView1.Items.Count - 1
            originalGroups(i) = ListView1.Items(i).Text
            originalTags(i) = CType(ListView1.Items(i).Tag, String)
        Next

    End Sub
    ''' <summary>
    ''' Returns True on the first ListView2 item whose text matches GRname, ignoring case.
    ''' </summary>
    Private Function IsInNotMemberGroup(ByVal GRname As String) As Boolean
        Dim i As Integer
        For i = 0 To ListView2.Items.Count - 1
            If ListView2.Items(i).Text.ToUpper = GRname.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns True on the first ListView1 item whose text matches GRname, ignoring case.
    ''' </summary>
    Private Function IsInMemberGroup(ByVal GRname As String) As Boolean
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).Text.ToUpper = GRname.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Names are compared exactly, including case. For example, if the snapshot is {Users, Admins}
    ''' and ListView1 now holds {Users, Guests}, addthis gets the Guests path and remthis gets the
    ''' Admins path.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i, j As Integer
        Dim IsFound As Boolean
        Dim IsNotFound As Boolean
        Dim addthis() As String
        Dim remthis() As String
        For i = 0 To ListView1.Items.Count - 1
            IsFound = False
            IsNotFound = False
            For j = 0 To originalGroups.Length - 1
                If ListView1.Items(i).Text = originalGroups(j) Then
                    IsFound = True
                End If
            Next
            If Not IsFound Then
                If addthis Is Nothing Then
                    ReDim addthis(0)
                Else
                    ' ReDim Preserve to the current Length grows the array by one: length 2
                    ' becomes upper bound 2, that is length 3, and the new last slot is filled
                    ' below.
                    ReDim Preserve addthis(addthis.Length)
                End If
                addthis(addthis.Length - 1) = CType(ListView1.Items(i).Tag, String)
            End If
        Next
        ' here we will create a list back groups to remove - 
        For j = 0 To originalGroups.Length - 1
            'assume group was removed from list
            IsNotFound = False
            For i = 0 To ListView1.Items.Count - 1
                If ListView1.Items(i).Text = originalGroups(j) Then
                    IsNotFound = True
                End If
            Next
            ' IsNotFound is True when the original group is still listed, so False means the user
            ' removed it.
            If Not IsNotFound Then
                If remthis Is Nothing Then
                    ReDim remthis(0)
                Else
                    ReDim Preserve remthis(remthis.Length)
                End If
                remthis(remthis.Length - 1) = originalTags(j)
            End If
        Next
        Dim uPath As String = muser
        If InStr(uPath, "\\", CompareMethod.Binary) = 1 Then uPath = Mid(uPath, 3, Len(uPath))
        If Not addthis Is Nothing Then
            For i = 0 To addthis.Length - 1
                ' Each call has its own Try, so one failure shows a message and the remaining
                ' changes still run. All additions are done before any removals.
                Try
                    Dim adr As ActiveDs.IADsGroup = CType(GetObject(addthis(i)), ActiveDs.IADsGroup)
                    adr.Add("WinNT://" + uPath)
                Catch ex As Exception
                    MsgBox("Error:" + ex.Message)
                End Try
            Next
        End If
        If Not remthis Is Nothing Then
            For i = 0 To remthis.Length - 1
                Try
                    Dim adr As ActiveDs.IADsGroup = CType(GetObject(remthis(i)), ActiveDs.IADsGroup)
                    adr.Remove("WinNT://" + uPath)
                Catch ex As Exception
                    MsgBox("Error:" + ex.Message)
                End Try
            Next
        End If
        ' Setting DialogResult closes the modal form with OK, even if some calls above failed.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Nothing has been written at this point, so cancelling leaves all memberships as they
        ' were.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub unameLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles unameLabel.Click

    End Sub
    ''' <summary>
    ''' Builds the same user path as showgroups, binds it as IADsGroup and calls Add with the
    ''' unstripped name. Any failure is shown in a message box.
    ''' </summary>
    Private Sub AddUserToGroup()
        Dim s As String
        Dim cp As Integer
        Dim a As String
        Dim komp As String
        a = muser
        cp = 0
        komp = a
        If InStr(a, "\\", CompareMethod.Binary) = 1 Then
            komp = Mid(a, 3, Len(a))
        Else
            komp = a
        End If

        s = "WinNT://" + komp + ",user"
        Try
            Dim acdc As ActiveDs.IADsGroup = CType(GetObject(s), ActiveDs.IADsGroup)
            acdc.Add("WinNT://" + a)
        Catch ex As Exception
            MsgBox("AddUserToGroup Error:" + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Binds the default directory root, finds the CN=Consulting and CN=New User entries, and
    ''' appends the user's distinguishedName to the group's member property. Nothing is saved until
    ''' CommitChanges.
    ''' </summary>
    Private Sub oldTest()
        Dim root As New DirectoryEntry()
        Dim group As DirectoryEntry = root.Children.Find("CN=Consulting")
        Dim entry As DirectoryEntry = group.Children.Find("CN=New User")
        group.Properties("member").Add(entry.Properties("distinguishedName").Value)
        group.CommitChanges()
    End Sub
    ''' <summary>
    ''' Copies each selected ListView2 item, keeping its Tag, into ListView1. Indices are walked
    ''' from last to first so that RemoveAt does not shift the ones still to visit: with 1 and 3
    ''' selected, removing 3 first leaves index 1 valid.
    ''' </summary>
    Private Sub AddSelectedGroups()
        Dim i As Integer
        Dim j As Integer
        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        For j = ListView2.SelectedIndices.Count - 1 To 0 Step -1
            i = ListView2.SelectedIndices(j)
            Dim litem As New ListViewItem(ListView2.Items(i).Text)
            litem.ImageIndex = 0
            litem.Tag = ListView2.Items(i).Tag
            ListView1.Items.Add(litem)
            ListView2.Items.RemoveAt(i)
        Next
    End Sub
    Private Sub bnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click
        AddSelectedGroups()
    End Sub
    ''' <summary>
    ''' Mirrors AddSelectedGroups in the other direction, again walking backwards so the removals
    ''' keep the remaining indices valid.
    ''' </summary>
    Private Sub RemoveSelectedGroups()
        Dim i As Integer
        Dim j As Integer
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        For j = ListView1.SelectedIndices.Count - 1 To 0 Step -1
            i = ListView1.SelectedIndices(j)
            Dim litem As New ListViewItem(ListView1.Items(i).Text)
            litem.ImageIndex = 0
            litem.Tag = ListView1.Items(i).Tag
            ListView2.Items.Add(litem)
            ListView1.Items.RemoveAt(i)
        Next

    End Sub
    Private Sub bnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnRemove.Click
        RemoveSelectedGroups()
    End Sub
    ''' <summary>
    ''' Double-clicking an available group moves the selection into the member list.
    ''' </summary>
    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        AddSelectedGroups()

    End Sub

    ''' <summary>
    ''' Double-clicking a member group moves the selection back to the available list.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        RemoveSelectedGroups()
    End Sub
End Class
