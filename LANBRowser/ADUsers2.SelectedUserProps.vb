' Reads one directory user object and reports a caller-chosen list of its attributes as a single
' tab-separated row through the UserPropsData event. GetUserProps binds to the entry, optionally
' raises a header row first, then walks the requested property names in order and fills a parallel
' value array. Account flags are decoded from userAccountControl, large-integer times are
' converted to local dates, and memberOf is reduced to bare group names with the primary group
' first. Failures for one attribute become an empty or placeholder cell, while failures binding or
' loading the entry raise an ERROR row instead.
Option Strict Off
Option Explicit On 
Imports System.DirectoryServices
Partial Public Class ADUsers2

    ''' <summary>
    ''' Values are pulled from the entry's property collection as Object and assigned straight into
    ''' String cells, which relies on Option Strict Off for the implicit conversions. s is the
    ''' ADsPath to bind, TheDevOrDomain fills the "Located in" column and is passed to the group
    ''' lookups, TheProps lists the wanted columns, thenumber is passed unchanged to every event
    ''' raised, and isfirst asks for a header row before the data.
    ''' </summary>
    Private Function GetUserProps(ByVal s As String, ByVal TheDevOrDomain As String, ByRef TheProps() As String, ByVal thenumber As Integer, ByVal isfirst As Boolean) As String

        Dim adsPath As String = s

        Dim returnstring As String
        Dim DomainString As String


        ' One cell per requested column, so index i here always matches TheProps(i). With an empty
        ' TheProps this is a zero-length array, the header has only its two fixed columns, and the
        ' data row ends with a tab after the domain.
        Dim propvalues(TheProps.Length - 1) As String
        Dim name As String
        Dim upns As String

        ' Stays 0 if userAccountControl cannot be read, so every flag column below then reports
        ' "No".
        Dim uac As Long = 0

        Try

            Using de As New DirectoryEntry(adsPath)

            ' Loads the attributes from the directory up front; if binding or loading fails,
            ' control goes to the outermost Catch and an ERROR row is raised instead of data.
            de.RefreshCache()
            name = de.Properties("name").Value

            DomainString = TheDevOrDomain

            ' The header must be raised before the data row so the caller can lay out columns; it
            ' is flagged with True as the last event argument, data rows with False.
            If isfirst Then

                Dim headers As String = "Name" & vbTab & "Located in"

                For i As Integer = 0 To TheProps.Length - 1

                    ' For TheProps {"Title","Mobile"} the header becomes Name, Located in, Title,
                    ' Mobile separated by tabs.
                    headers = headers & vbTab & TheProps(i)

                Next

                RaiseEvent UserPropsData("Name", "Located In", headers, thenumber, True)

            End If

            'Get Account Information

            Try

                Dim olduac As Object = de.Properties("userAccountControl").Value
                ' Val turns the attribute into a number; the bit tests further down mask this
                ' value with ACCOUNTDISABLE, LOCKOUT_FLAG and PASSWD_NOTREQD.
                uac = Val(olduac)

                ' Format: bit 1 is disabled (2), bit 4 is locked (16), bit 6 - password not required, bit 7 - can't change password, 9 password not expired


            Catch ex As Exception

            End Try

            For i As Integer = 0 To TheProps.Length - 1

                ' Upper-casing makes matching case-insensitive, so "lastLogon" and "LASTLOGON"
                ' select the same case.
                Dim propuc = TheProps(i).ToUpper

                Select Case propuc

                    ' Name and location are always written as the first two row columns, so these
                    ' cells stay Nothing and are turned into empty strings after the Select.
                    Case "NAME"

                    Case "LOCATED IN"

                    Case "DESCRIPTION"
                        Try
                            propvalues(i) = de.Properties("description").Value

                        Catch ex As Exception
                            propvalues(i) = String.Empty
                        End Try

                    Case "DEPARTMENT"

                        Dim stmp As String
                        Try
                            stmp = de.Properties("department").Value

                        Catch ex As Exception
                            stmp = ""
                        End Try
                        propvalues(i) = stmp

                    Case "INITIALS"

                        Try
                            propvalues(i) = de.Properties("initials").Value

                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "GIVENNAME"

                        Try
                            propvalues(i) = de.Properties("givenName").Value

                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "DISPLAYNAME"

                        Try
                            propvalues(i) = de.Properties("displayName").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "SN"

                        Try

                            ' initials is read here but only sn ends up in the cell.
                            Dim initials As String
                            Dim sn As String

                            Try
                                initials = de.Properties("initials").Value
                            Catch ex As Exception
                                initials = String.Empty
                            End Try

                            Try
                                sn = de.Properties("sn").Value
                            Catch ex As Exception
                                sn = String.Empty
                            End Try

                            propvalues(i) = sn
                        Catch ex As Exception
                            propvalues(i) = String.Empty
                        End Try




                    Case "MIDDLENAME"
                        Try
                            propvalues(i) = de.Properties("middleName").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "ACCOUNTDISABLE"
                        ' Each flag column is "Yes" when its bit is set in uac and "No" otherwise,
                        ' including when uac could not be read.
                        If (uac And ACCOUNTDISABLE) <> 0 Then
                            propvalues(i) = "Yes"
                        Else
                            propvalues(i) = "No"
                        End If

                    Case "LOCKEDOUT"
                        If (uac And LOCKOUT_FLAG) <> 0 Then
                            propvalues(i) = "Yes"
                        Else
                            propvalues(i) = "No"
                        End If

                    Case "PASSWORDNOTREQUIRED"
                        If (uac And PASSWD_NOTREQD) <> 0 Then
                            propvalues(i) = "Yes"
                        Else
                            propvalues(i) = "No"
                        End If

                    Case "LASTLOGON"
                        Try
                            Dim lastlo = de.Properties("lastLogon").Value
                            ' A missing lastLogon leaves the cell Nothing, which becomes an empty
                            ' string after the Select.
                            If lastlo IsNot Nothing Then

                                propvalues(i) = GetDatefromLarge(lastlo)

                            End If

                        Catch ex As Exception
                            propvalues(i) = ""

                        End Try

                    Case "BADPASSWORDTIME"

                        Try

                            Dim lval As Long

                            ' If the attribute is absent the cast yields Nothing and reading
                            ' LowPart throws, so the cell falls back to an empty string.
                            Dim lastlo As ActiveDs.LargeInteger = CType(de.Properties("badPasswordTime").Value, ActiveDs.LargeInteger)

                            lval = lastlo.LowPart + lastlo.HighPart

                            ' A sum of zero, as when both halves are zero, is shown as "Never"
                            ' rather than converted to a date.
                            If lval = 0 Then
                                propvalues(i) = "Never"
                            Else

                                Dim tmp As Long
                                Dim tmp1 As Date


                                ' LowPart is a signed 32-bit value, so masking with a Long turns
                                ' it unsigned before adding; for HighPart 1 and LowPart -1 the
                                ' result is 4294967296 + 4294967295 = 8589934591 ticks of 100 ns
                                ' since 1601 UTC.
                                tmp = (lastlo.HighPart * (2 ^ 32)) + (lastlo.LowPart And &HFFFFFFFFL)
                                tmp1 = Date.FromFileTimeUtc(tmp)

                                Dim tz1 As TimeZone = TimeZone.CurrentTimeZone


                                Dim tmp2 As Date = tz1.ToLocalTime(tmp1)

                                ' Parts are not zero-padded and are joined as
                                ' month/day/year-hour:minute:second, so single-digit fields appear
                                ' as one digit.
                                propvalues(i) = tmp2.Month.ToString & "/" & tmp2.Day.ToString & "/" & tmp2.Year.ToString & "-" & tmp2.Hour.ToString & ":" & tmp2.Minute.ToString & ":" & tmp2.Second.ToString


                            End If

                        Catch ex As Exception
                            propvalues(i) = ""

                        End Try

                    Case "BADPASSWORDCOUNT", "BADPWDCOUNT"
                        Try
                            propvalues(i) = de.Properties("badPwdCount").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "ACCOUNTEXPIRES"
                        Try
                            Dim ae = de.Properties("accountExpires").Value
                            ' A Nothing result from GetDatefromLarge is shown as "Never".
                            propvalues(i) = GetDatefromLarge(ae, True)
                            If propvalues(i) Is Nothing Then propvalues(i) = "Never"
                        Catch ex As Exception
                            propvalues(i) = ""

                        End Try


                    Case "PASSWORDEXPIRATIONDATE"

                        Dim tmp As Long
                        Dim tmp1 As Date
                        Dim lastlo As ActiveDs.LargeInteger
                        Try
                            lastlo = de.Properties("pwdLastSet").Value

                            ' MaxAge is subtracted straight from the tick count, so it has to be
                            ' in the same 100-nanosecond units as pwdLastSet.
                            tmp = (lastlo.HighPart * (2 ^ 32)) + (lastlo.LowPart And &HFFFFFFFFL) - MaxAge
                            tmp1 = Date.FromFileTimeUtc(tmp)

                            Dim tz1 As TimeZone = TimeZone.CurrentTimeZone


                            ' The result is moved back one more day before local conversion, and
                            ' only the date part is shown.
                            tmp1 = DateAdd(DateInterval.Day, -1, tmp1)

                            Dim tmp2 As Date = tz1.ToLocalTime(tmp1)

                            propvalues(i) = tmp2.Month.ToString & "/" & tmp2.Day.ToString & "/" & tmp2.Year.ToString


                        Catch ex As Exception
                            propvalues(i) = ""

                        End Try

                    Case "PASSWORDLASTCHANGED"
                        Dim tmp As Long
                        Dim tmp1 As Date
                        Dim lastlo As ActiveDs.LargeInteger
                        Try
                            lastlo = de.Properties("pwdLastSet").Value
                            Dim pwdlastset3 As Long = MaxAge

                            Dim pwdlastset As Long = (lastlo.HighPart * (2 ^ 32)) + lastlo.LowPart

                            ' Same signed-to-unsigned combination as in the bad password time
                            ' case; the cell shows the local date of the last password set,
                            ' without a time.
                            tmp = (lastlo.HighPart * (2 ^ 32)) + (lastlo.LowPart And &HFFFFFFFFL)
                            tmp1 = Date.FromFileTimeUtc(tmp)

                            Dim tz1 As TimeZone = TimeZone.CurrentTimeZone


                            Dim tmp2 As Date = tz1.ToLocalTime(tmp1)

                            propvalues(i) = tmp2.Month.ToString & "/" & tmp2.Day.ToString & "/" & tmp2.Year.ToString


                        Catch ex As Exception
                            propvalues(i) = ""

                        End Try

                    Case "HOMEDIRECTORY"
                        Try
                            propvalues(i) = de.Properties("homeDirectory").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "SCRIPTPATH"
                        Try
                            propvalues(i) = de.Properties("scriptPath").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try


                    Case "USERWORKSTATIONS"
                        Try
                            propvalues(i) = de.Properties("userWorkstations").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "PRIMARYGROUPID"
                        Try
                            ' Unlike the other attributes, a read failure here shows "N/A" instead
                            ' of an empty cell.
                            Dim gn2 As String = de.Properties("primaryGroupID").Value
                            propvalues(i) = gn2
                        Catch ex As Exception
                            propvalues(i) = "N/A"

                        End Try

                    Case "PROFILEPATH"
                        Try
                            propvalues(i) = de.Properties("ProfilePath").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "MAXSTORAGE"

                        Try
                            propvalues(i) = de.Properties("maxStorage").Value
                            ' Both a missing value and -1 end up as "no limit".
                            If propvalues(i) Is Nothing Then propvalues(i) = "-1"
                            If propvalues(i) = "-1" Then propvalues(i) = "no limit"
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "MANAGER"
                        Try
                            propvalues(i) = de.Properties("manager").Value
                        Catch ex As Exception
                            propvalues(i) = ""

                        End Try

                    Case "PERSONALTITLE"
                        Try
                            propvalues(i) = de.Properties("personalTitle").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "GENERATIONQUALIFIER"
                        Try
                            propvalues(i) = de.Properties("generationQualifier").Value
                        Catch ex As Exception
                            propvalues(i) = ""

                        End Try

                    Case "PHYSICALDELIVERYOFFICENAME"
                        Try
                            propvalues(i) = de.Properties("physicalDeliveryOfficeName").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try


                    ' Both column names read the same thumbnailPhoto attribute.
                    Case "THUMBNAILPHOTO", "PICTURE"
                        Try
                            propvalues(i) = de.Properties("thumbnailPhoto").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "POSTALADDRESS"
                        Try
                            propvalues(i) = de.Properties("postalAddress").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "POSTALCODE"
                        Try
                            propvalues(i) = de.Properties("postalCode").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "MOBILE"
                        Try
                            propvalues(i) = de.Properties("mobile").Value

                        Catch ex As Exception
                            propvalues(i) = ""

                        End Try

                    Case "TELEPHONENUMBER"
                        Try
                            propvalues(i) = de.Properties("telephoneNumber").Value


                        Catch ex As Exception
                            propvalues(i) = ""

                        End Try

                    Case "HOMEPHONE"
                        Try
                            propvalues(i) = de.Properties("homePhone").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    ' Both column names read the same pager attribute.
                    Case "PAGER", "TELEPHONEPAGER"
                        Try
                            propvalues(i) = de.Properties("pager").Value
                        Catch ex As Exception
                            propvalues(i) = ""

                        End Try

                    Case "TITLE"
                        Try
                            propvalues(i) = de.Properties("title").Value
                        Catch ex As Exception
                            propvalues(i) = ""
                        End Try

                    Case "WWWHOMEPAGE"
                        Try
                            propvalues(i) = de.Properties("wwwHomePage").Value
                        Catch ex As Exception
                            propvalues(i) = ""

                        End Try


                    Case "MEMBEROF"

                        Dim nohits As Boolean
                        Dim outstr() As String

                        Try
                            Dim obj As Object = de.Properties("memberOf").Value()
                            ' A single membership comes back as a plain String and several as an
                            ' array; wrapping the single value lets one loop handle both.
                            If TypeOf obj Is String Then obj = New String() {CStr(obj)}
                            If obj IsNot Nothing Then


                                Dim h1 As Integer = 0

                                For Each o As String In CType(obj, System.Collections.IEnumerable)
                                    ReDim Preserve outstr(h1)
                                    Dim tmpstr As String = o
                                    ' For a value like CN=Sales,OU=Groups the text after the first
                                    ' "=" is kept up to the next comma, giving "Sales"; a value
                                    ' with no "=" is kept whole.
                                    Dim ii As Integer = InStr(tmpstr, "=")
                                    If ii > 0 Then

                                        tmpstr = Mid(tmpstr, ii + 1, tmpstr.Length)

                                        ii = InStr(tmpstr, ",")
                                        If ii > 0 Then tmpstr = Mid(tmpstr, 1, ii - 1)
                                    End If
                                    outstr(h1) = tmpstr

                                    h1 = h1 + 1
                                Next

                                nohits = False


                            Else

                                ' When memberOf is absent, nohits is set so the primary-group step
                                ' below is skipped and the cell takes the result of NewGroupsS for
                                ' this user name and domain.
                                propvalues(i) = CStr(obj)
                                nohits = True

                                propvalues(i) = NewGroupsS(name, TheDevOrDomain)

                            End If

                        Catch ex As Exception
                            propvalues(i) = ""
                            nohits = False
                        End Try

                        Try

                            ' Runs when memberOf was present, and also when reading it threw,
                            ' since the Catch above also sets nohits to False.
                            If nohits = False Then


                                Dim s1 As String = de.Properties("primaryGroupID").Value

                                ' primaryGroupID is a relative ID, so Val turns it into the
                                ' integer key used for the cache and the name lookup.
                                Dim iii As Integer = Val(s1)

                                Dim s3 As String


                                s3 = CachedGroupnamefromRidS(iii)

                                ' A non-empty cached name is used directly; otherwise the name is
                                ' looked up with GetNameFromRidS and added to the cache for later
                                ' users.
                                If s3.Length > 0 Then

                                    propvalues(i) = s3

                                Else

                                    propvalues(i) = GetNameFromRidS(TheDevOrDomain, iii)

                                    AddtoCacheS(propvalues(i), iii)

                                End If


                                ' Group names follow the primary group, each after one space, so
                                ' groups A and B with primary group P give "P A B".
                                For ii As Integer = 0 To outstr.Length - 1
                                    propvalues(i) = propvalues(i) & " " & outstr(ii)
                                Next
                            End If


                        Catch ex As Exception
                            ' A failure here raises one extra event for this user with the message
                            ' and then moves on to the next property, so the caller can get this
                            ' event and the data row later.
                            Dim tempstring As String

                            tempstring = String.Empty

                            For j As Integer = 0 To propvalues.Length - 1

                                RaiseEvent UserPropsData(name, DomainString, "User properties failed " & ex.Message, thenumber, False)
                                Exit For

                            Next

                        End Try


                    Case Else
                        ' Unrecognised column names still take a cell, which keeps the values
                        ' aligned with the header.
                        propvalues(i) = "Unknown"

                End Select

                ' Guarantees no Nothing cell reaches the join below, whichever case ran.
                If propvalues(i) Is Nothing Then propvalues(i) = ""

            Next

            Try
                Dim preout As String = String.Empty
                For i As Integer = 0 To propvalues.Length - 1
                    If propvalues(i) Is Nothing Then propvalues(i) = String.Empty
                    preout = preout & propvalues(i)
                    ' A tab goes between cells but not after the last, so cells {"Sales","No"}
                    ' give "Sales", tab, "No".
                    If i < propvalues.Length - 1 Then

                        preout = preout & vbTab

                    End If


                Next

                ' The full row is name, tab, domain, tab, then the joined cells, and the name and
                ' domain are also passed as separate event arguments.
                RaiseEvent UserPropsData(name, DomainString, name & vbTab & DomainString & vbTab & preout, thenumber, False)

            Catch ex As Exception

                Dim preout As String = String.Empty

                ' If building or raising the row fails, an ERROR row with the user name, domain
                ' and message is raised in its place.
                RaiseEvent UserPropsData("ERROR", "ERROR", name & vbTab & DomainString & vbTab & ex.Message, thenumber, False)

            End Try
            End Using

        Catch ex As Exception

            Dim preout As String = String.Empty

            ' Reached when the entry cannot be bound or loaded; name may still be Nothing here, in
            ' which case concatenation treats it as an empty string.
            RaiseEvent UserPropsData("ERROR", "ERROR", name & vbTab & DomainString & vbTab & "User Properties Failed:" & ex.Message, thenumber, False)
        End Try

        Return returnstring

    End Function
End Class
