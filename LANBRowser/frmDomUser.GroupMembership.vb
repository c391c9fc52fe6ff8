' Lists the domain groups a user belongs to in ListView1, resolves their group types, and formats
' byte arrays as hex strings. NewGroups2 fills the list from the user's memberOf attribute and
' then adds the primary group, which memberOf does not include, by matching primaryGroupID against
' each group's primaryGroupToken. Each list item's Tag holds a group distinguished name, and
' GetGroupTypes depends on that to bind to each group, so it must run after NewGroups2. NewGroups2
' also sets lblprimaryGroup, currentGroupRid and saveGroupRid for the rest of the form.
Imports System.Text
Imports System.DirectoryServices
Imports ADODB

Partial Public Class frmDomUser
    Inherits System.Windows.Forms.Form

    Private Function ReturnPrimaryGroupToken(ByVal s As String) As Integer
        ' look for group membership Rid
        Dim user As New DirectoryEntry("LDAP://" & s)
        ' primaryGroupToken is a constructed attribute, so it must be named in RefreshCache before
        ' it can be read from Properties.
        user.RefreshCache(New String() {"PrimaryGroupToken"})
        Dim ab As Integer
        ab = user.Properties("PrimaryGroupToken").Value
        Return ab
    End Function

    Private Function ConvertedSid(ByVal Values() As Byte) As String
        ' Passes false for both flags to ConvertToOctetString, so this one-argument form does not
        ' run the three-argument ConvertedSid below.
        Return ConvertToOctetString(Values, False, False)
    End Function

    Private Function ConvertedSid(ByVal Values() As Byte, _
                                  ByVal ABS As Boolean) As String
        Return ConvertToOctetString(Values, ABS, False)
    End Function

    ''' <summary>
    ''' Writes each byte as two hex digits, with a backslash before each pair when ABS is true. For
    ''' example, bytes {1, 171} give "01ab", or "\01\AB" with ABS and isUpper both true.
    ''' </summary>
    Private Function ConvertedSid(ByVal Values() As Byte, _
                                  ByVal ABS As Boolean, _
                                  ByVal isUpper As Boolean) As String
        Dim result As StringBuilder
        Dim formatString As String

        Dim i As Integer
        Dim prefix As String

        If ABS Then
            prefix = "\"
        Else
            prefix = String.Empty
        End If

        If isUpper Then
            formatString = "X2"
        Else
            formatString = "x2"
        End If

        result = New StringBuilder(Values.Length * 2)

        For i = 0 To Values.Length - 1
            result.Append(prefix)
            result.Append(Values(i).ToString(formatString))
        Next
        Return result.ToString
    End Function

    Private Sub NewGroups2(ByVal s As String, ByVal adspath As String)
        Dim startd, lenn As Integer
        Dim cn, gn As String
        Dim cn2 As String
        Dim display As String
        Dim i As Integer
        Dim cn2len As Integer
        Dim domName As Object
        Dim cn3, cn4 As Object
        Dim Conn1 As New ADODB.Connection
        Dim cm1 As New ADODB.Command
        Dim rs1, rs2 As ADODB.Recordset
        Dim strQry As String
        Dim adsObj As ActiveDs.IADs

        ListView1.Items.Clear()
        cn = s
        If cn IsNot Nothing Then
            ' Escapes the characters \, *, (, ) and ; as \5c, \2a, \28, \29 and \3b so that a name
            ' containing them cannot change the (cn=...) filter or the query sections.
            cn = cn.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(";", "\3b")
        End If
        gn = adspath
        ' Builds a dotted domain name from the first DC= onward. For example,
        ' "CN=Bob,OU=Users,DC=corp,DC=example,DC=com" becomes "CORP,DC=EXAMPLE,DC=COM" after Mid
        ' and ToUpper, then "CORP.EXAMPLE.COM". Without DC=, domName stays Nothing.
        startd = InStr(gn.ToUpper, "DC=")
        If startd > 0 Then
            gn = Mid(gn, startd + 3, gn.Length)
            gn = gn.ToUpper.Replace(",DC=", ".")
            domName = gn
        End If


        Try
        Conn1.Provider = "ADsDSOObject"
        Conn1.Open("ADs Provider")
        ' The ADSI OLE DB dialect is "<base>;filter;attributes;scope", which searches the whole
        ' domain subtree for the escaped common name.
        strQry = "<LDAP://" & domName & ">;(cn=" & cn & ");name,ADsPath,memberOf,primaryGroupID;subtree"

        cm1.ActiveConnection = Conn1
        cm1.CommandText = strQry
        rs1 = cm1.Execute

        If Not rs1.EOF Then
            rs1.MoveFirst()
            cn4 = rs1.Fields("name")
            Dim lvItems(1) As String
            Dim lvtln As ListViewItem
            Try
                ' If memberOf is empty, iterating the value throws, and the catch marks the user
                ' as having no groups while the primary-group search still runs.
                cn3 = rs1.Fields("memberOf").Value
                For Each val As Object In cn3
                    ' Splits a DN at its first comma. "CN=Admins,OU=Groups,DC=x" gives the name
                    ' "Admins" (Mid from the 4th character drops "CN=") and the container
                    ' "OU=Groups,DC=x" for the second column.
                    i = InStr(val, ",")
                    If i > 0 Then
                        cn2 = Mid(val, 1, i - 1)
                        display = Mid(val, i + 1, Len(val))
                        'split out CN
                        cn2 = Mid(cn2, 4, cn2.Length)
                    Else
                        cn2 = val
                    End If
                    lvItems(0) = cn2
                    lvItems(1) = display
                    lvtln = New ListViewItem(lvItems)
                    lvtln.ImageIndex = 1
                    ' The full DN is kept in Tag so GetGroupTypes can bind to the group later.
                    lvtln.Tag = val
                    ListView1.Items.Add(lvtln)
                Next
            Catch ex As Exception
                cn4 = "No Groups Found"

            End Try


            ' Fetches every group's primaryGroupToken, because the user record only holds the
            ' primary group's RID in primaryGroupID.
            strQry = "<LDAP://" & domName & ">;(objectclass=Group);distinguishedname,ADsPath,primaryGroupToken;subtree"


            cm1.CommandText = strQry
            rs2 = cm1.Execute

            rs2.MoveFirst()

            Dim x1, x2 As Integer
            ' find the primary group for the user
            While Not rs2.EOF

                cn3 = rs2.Fields("primaryGroupToken")
                cn4 = rs1.Fields("primaryGroupID")

                ' A row whose token cannot be read or compared throws, and the catch moves on to
                ' the next row.
                Try
                    x1 = cn3.value
                    x2 = cn4.value
                    If x1 = x2 Then

                        cn3 = rs2.Fields("distinguishedname")
                        display = String.Empty
                        i = InStr(cn3.value, ",")
                        If i > 0 Then
                            display = Mid(cn3.value, i + 1, Len(cn3.value))
                            cn2 = Mid(cn3.value, 1, i - 1)
                            cn2 = Mid(cn2, 4, cn2.Length)
                            Dim lvItems2(1) As String
                            lvItems2(0) = cn2
                            lvItems2(1) = display
                            Dim lvPrimaryGroup As ListViewItem
                            lvPrimaryGroup = New ListViewItem(lvItems2)
                            lvPrimaryGroup.ImageIndex = 1
                            lvPrimaryGroup.Tag = cn3.value
                            ListView1.Items.Add(lvPrimaryGroup)
                        Else

                            cn2 = cn3.value

                            Dim lvItems1(1) As String
                            lvItems1(0) = cn2
                            lvItems1(1) = display
                            Dim lvPrimaryGroup As ListViewItem
                            lvPrimaryGroup = New ListViewItem(lvItems1)
                            lvPrimaryGroup.ImageIndex = 1
                            lvPrimaryGroup.Tag = cn3.value
                            ListView1.Items.Add(lvPrimaryGroup)
                        End If

                        lblprimaryGroup.Text = cn2

                        ' The first match ends the scan, and its RID is stored twice as
                        ' currentGroupRid and saveGroupRid.
                        currentGroupRid = GetRid(cn2, cn3.value, TheDomName)
                        saveGroupRid = currentGroupRid
                        Exit While
                    Else
                        rs2.MoveNext()
                    End If
                Catch ex As Exception
                    rs2.MoveNext()
                End Try


            End While
        End If

        Finally
            ' The Finally block closes whichever recordsets and connection actually opened, even
            ' if a query failed partway.
            If rs2 IsNot Nothing AndAlso rs2.State = ObjectStateEnum.adStateOpen Then rs2.Close()
            If rs1 IsNot Nothing AndAlso rs1.State = ObjectStateEnum.adStateOpen Then rs1.Close()
            If Conn1.State = ObjectStateEnum.adStateOpen Then Conn1.Close()
        End Try

        rs1 = Nothing
        rs2 = Nothing
        cm1 = Nothing
        Conn1 = Nothing
        adsObj = Nothing

    End Sub

    Private Sub GetGroupTypes()
        Dim de As DirectoryEntry
        Dim gtypestring As String

        Dim gt As Integer
        Dim strflt As String
        Dim i As Integer

        ' Each item's Tag is treated as a DN. The group type goes into the third column, replacing
        ' an existing value so the method can be re-run.
        For i = 0 To ListView1.Items.Count - 1
            strflt = "LDAP://" & CStr(ListView1.Items(i).Tag)
            de = New DirectoryEntry(strflt)
            Try
                gt = de.Properties("grouptype").Value
            Finally
                de.Dispose()
            End Try
            gtypestring = Grouptype(gt)
            If ListView1.Items(i).SubItems.Count > 2 Then
                ListView1.Items(i).SubItems(2).Text = gtypestring
            Else
                ListView1.Items(i).SubItems.Add(gtypestring)
            End If
        Next

    End Sub

    Private Function Grouptype(ByVal Gtype As Integer) As String
        Dim GT As String
        GT = String.Empty
        ' Bit 0x80000000 is the sign bit of an Integer and marks a security group. Without it the
        ' group is a distribution group.
        If (Gtype And &H80000000) Then
            GT = GT & " Security "
        Else
            GT = GT & " Distribution "

        End If
        ' These are the Active Directory groupType scope flags. For example, -2147483646
        ' (0x80000002) yields " Security  Global ".
        If (Gtype And 1) Then GT = GT & " system "
        If (Gtype And 2) Then GT = GT & " Global "
        If (Gtype And 4) Then GT = GT & " DomLocal "
        If (Gtype And 8) Then GT = GT & " Universal "

        Grouptype = GT
    End Function

    Private Sub MouseWait()
        ' Cursor.Current sets the wait cursor only until the form's message loop resets it.
        ' MouseNormal restores the default cursor.
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Private Sub MouseNormal()
        Cursor.Current = Cursors.Default
    End Sub

End Class
