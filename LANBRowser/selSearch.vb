Imports System.DirectoryServices

Public Class selSearch

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Where to search: one or more ";"-separated domains (NetBIOS or DNS names, DNs such as
    ''' "DC=corp,DC=com", or LDAP:// paths) or a computer name, whose local accounts are listed.
    ''' </summary>
    Public SearchRoot As String = String.Empty
    ''' <summary>
    ''' The start of the account name to look for.
    ''' </summary>
    Public SearchFor As String = String.Empty
    ''' <summary>
    ''' Raised on OK for each selected row: the account name, the search root it was found under,
    ''' its class (user, group) and its description.
    ''' </summary>
    Public Event Showdata(ByVal name As String, ByVal loc As String, ByVal otype As String, ByVal rdata As String)

    ''' <summary>
    ''' The search runs once the window is up, so the user sees it working.
    ''' </summary>
    Private Sub selSearch_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Me.Cursor = Cursors.WaitCursor
        Label1.Text = "Searching for " & SearchFor & "*"
        Application.DoEvents()
        DoSearch()
        Label1.Text = ListView1.Items.Count.ToString & " accounts found for " & SearchFor & "*"
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DoSearch()
        Dim roots() As String
        Dim r As String
        If SearchRoot Is Nothing Then Exit Sub
        roots = SearchRoot.Split(";"c)
        For Each r In roots
            If r.Trim.Length > 0 Then
                Try
                    SearchLDAP(r.Trim)
                Catch ex As Exception
                    ' Not a directory: a computer's local accounts through the WinNT provider.
                    Try
                        SearchWinNT(r.Trim)
                    Catch ex2 As Exception
                        ZAddtolog("selSearch: unable to search " & r & ". " & ex.Message & " " & ex2.Message)
                    End Try
                End Try
            End If
        Next
    End Sub

    Private Sub SearchLDAP(ByVal root As String)
        Dim path As String = root
        If InStr(path.ToUpper, "LDAP://") <> 1 Then path = "LDAP://" & path
        Dim ds As New DirectorySearcher(New DirectoryEntry(path))
        ds.PageSize = 1000
        ds.Filter = "(&(|(objectCategory=user)(objectCategory=group))(|(name=" & ADUsers.EscapeLdapFilter(SearchFor) & "*)(samAccountName=" & ADUsers.EscapeLdapFilter(SearchFor) & "*)))"
        ds.PropertiesToLoad.Add("name")
        ds.PropertiesToLoad.Add("samAccountName")
        ds.PropertiesToLoad.Add("objectClass")
        ds.PropertiesToLoad.Add("description")
        Dim res As SearchResult
        Dim loc As String = root
        If InStr(loc.ToUpper, "LDAP://") = 1 Then loc = Mid(loc, 8)
        For Each res In ds.FindAll()
            Dim nm As String = PropText(res, "samAccountName")
            If nm.Length = 0 Then nm = PropText(res, "name")
            Dim otype As String = "user"
            Dim oc As Object
            For Each oc In res.Properties("objectClass")
                If CStr(oc).ToLower = "group" Then otype = "group"
            Next
            AddResult(nm, loc, otype, PropText(res, "description"))
        Next
    End Sub

    Private Function PropText(ByVal res As SearchResult, ByVal prop As String) As String
        If res.Properties.Contains(prop) Then
            If res.Properties(prop).Count > 0 Then Return CStr(res.Properties(prop)(0))
        End If
        Return String.Empty
    End Function

    Private Sub SearchWinNT(ByVal root As String)
        Dim comp As String = root
        If comp.StartsWith("\\") Then comp = Mid(comp, 3)
        Dim de As New DirectoryEntry("WinNT://" & comp & ",computer")
        Dim child As DirectoryEntry
        For Each child In de.Children
            Dim cls As String = child.SchemaClassName.ToLower
            If cls = "user" Or cls = "group" Then
                If child.Name.ToUpper.StartsWith(SearchFor.ToUpper) Then
                    Dim desc As String = String.Empty
                    Try
                        If child.Properties.Contains("Description") Then desc = CStr(child.Properties("Description").Value)
                    Catch ex As Exception
                    End Try
                    AddResult(child.Name, root, cls, desc)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds one account to the list; the row keeps the values that Showdata hands on.
    ''' </summary>
    Public Sub AddResult(ByVal name As String, ByVal loc As String, ByVal otype As String, ByVal rdata As String)
        Dim li As New ListViewItem(New String() {name, loc, otype, rdata})
        ListView1.Items.Add(li)
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Button1.Enabled = ListView1.SelectedItems.Count > 0
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        If ListView1.SelectedItems.Count > 0 Then Button1.PerformClick()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim li As ListViewItem
        For Each li In ListView1.SelectedItems
            RaiseEvent Showdata(li.Text, li.SubItems(1).Text, li.SubItems(2).Text, li.SubItems(3).Text)
        Next
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
