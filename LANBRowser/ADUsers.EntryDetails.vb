' Reads one directory entry, collects its user attributes into a 46-slot string array, and reports
' them through the UserDetailWinNTbSD event along with the task number. Each attribute is read
' inside its own Try, so a missing or unconvertible property becomes an empty string or a marker
' such as "Never" and the rest of the read goes on. Large-integer time attributes are joined from
' their two halves into file times and shown in local time. Group text is the primary group name,
' from CachedGroupnamefromRidS or a lookup, followed by the common names parsed from memberOf.
' After the event, progress is reported and the task is checked for termination; a failure opening
' the entry raises the event once with error text instead.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.DirectoryServices
Partial Public Class ADUsers

    ''' <summary>
    ''' s is the directory path opened here, TheDevOrDomain fills slot 1 and is passed to the group
    ''' lookups, and thenumber identifies the task for the event, progress and status calls.
    ''' </summary>
    Private Sub GetUserDetails2(ByVal s As System.String, ByVal TheDevOrDomain As System.String, ByVal thenumber As Integer)
        Dim s1 As String = s
        ' x starts at 0 and is incremented once per call, so it is always 1 at the progress check.
        Dim x As Integer = 0
        Try
            Using z As New System.DirectoryServices.DirectoryEntry(s1)
            ' Bound 45 gives slots 0 to 45; the event passes only 37 of them, and slots that are
            ' never set are blanked before it is raised.
            Dim Temparr(45) As String
            ' Starts empty so that the append loop for group names runs zero times when no
            ' memberOf value was parsed.
            Dim groups() As String = New String() {}
            Dim add As Integer
            Dim g1 As String
            Dim myint As Integer
            Dim groupsid As Integer
            Dim groupstring2 As String
            Dim gname As String
            Dim groupsid2 As Integer
            Dim moregroups As Boolean

            Dim users As String
            Dim tempvalue As Object
            Dim flags As Long
            Dim tempint As Integer
            Dim tempstring As String
            Dim dummystring As String
            Dim var As String
            Dim tempvalue2 As String
            moregroups = False
            ' Loads the property cache; an unreachable or invalid path throws here and reaches the
            ' outer Catch, which raises the error event.
            z.RefreshCache()

            Temparr(1) = TheDevOrDomain
            Try
                ' With Option Strict Off the Object value is converted to String implicitly; a
                ' property with no value gives Nothing, which the final blank-out loop turns into
                ' an empty string.
                Temparr(0) = z.Properties("name").Value
            Catch e As Exception
                Temparr(0) = ""
            End Try

            Try
                Temparr(2) = z.Properties("description").Value
            Catch e As Exception
                Temparr(2) = ""
            End Try
            Try
                Temparr(3) = z.Properties("department").Value
            Catch e As Exception
                Temparr(3) = ""
            End Try
            Try
                ' Initials are kept only for building the full name below, not stored in a slot.
                users = z.Properties("initials").Value
            Catch e As Exception
                users = ""
            End Try
            Try
                Temparr(4) = z.Properties("givenName").Value
            Catch e As Exception
                Temparr(4) = ""
            End Try
            Try
                Temparr(5) = z.Properties("displayName").Value
            Catch e As Exception
                Temparr(5) = ""
            End Try
            Try
                Temparr(6) = z.Properties("sn").Value
                ' Replaces the displayName just read with given name, initials and surname; "Ann",
                ' "B" and "Lee" give "Ann B Lee", and a missing part leaves its spaces, as in "Ann
                ' Lee".
                Temparr(5) = Temparr(4) + " " + users + " " + Temparr(6)
            Catch e As Exception
                Temparr(6) = ""
                Temparr(5) = Temparr(4) + " " + users + " " + Temparr(6)
            End Try
            Try
                Temparr(7) = z.Properties("middleName").Value
            Catch e As Exception
                Temparr(7) = ""
            End Try
            'disabled
            Try
                tempvalue = z.Properties("userAccountControl").Value
                ' Val reads the flag value as a number; if the property cannot be read, slots 8, 9
                ' and 19 stay Nothing and end up empty.
                flags = Val(tempvalue)
                If (flags And ACCOUNTDISABLE) Then
                    Temparr(8) = "Yes"
                Else
                    Temparr(8) = "No"
                End If
                ' Bit &H10 of the same flags decides slot 9.
                If (flags And &H10) Then
                    Temparr(9) = "Yes"
                Else
                    Temparr(9) = "No"
                End If
                If (flags And PASSWD_NOTREQD) Then
                    Temparr(19) = "Yes"
                Else
                    Temparr(19) = "No"
                End If
            Catch e As Exception
            End Try
            Try ' lastLogon

                tempvalue = z.Properties("lastLogon").Value
                ' An absent lastLogon leaves slot 10 Nothing, so it is shown as empty rather than
                ' "Never".
                If Not (tempvalue Is Nothing) Then
                    Temparr(10) = GetDatefromLarge(tempvalue)
                End If
            Catch e As Exception
                Temparr(10) = ""
            End Try

            ' Slots 11 and 13 are filled but are not among the values the event passes.
            Temparr(11) = ""

            Try
                Dim l As ActiveDs.LargeInteger

                ' If badPasswordTime is absent, this assignment throws and slot 12 becomes empty.
                l = z.Properties("badPasswordTime").Value
                Dim test As Long
                test = l.LowPart + l.HighPart
                ' When the two halves sum to zero, the slot reads "Never" instead of a converted
                ' time.
                If test = 0 Then
                    Temparr(12) = "Never"
                Else
                    Dim tempage As Long
                    Dim timein As Date
                    Dim tz1 As System.TimeZone
                    Dim temptime As Date
                    ' Joins the two 32-bit halves into one file-time value. For example, HighPart
                    ' 1 and LowPart 5 give 4294967296 + 5 = 4294967301.
                    tempage = CLng(l.HighPart) * 4294967296L + (CLng(l.LowPart) And &HFFFFFFFFL)
                    timein = System.DateTime.FromFileTimeUtc(tempage)
                    tz1 = System.TimeZone.CurrentTimeZone
                    ' The UTC time is then converted to local time.
                    temptime = timein
                    timein = tz1.ToLocalTime(temptime)
                    ' Fields are not zero-padded, so a time of 9:05:02 appears as 9:5:2 after the
                    ' date.
                    Temparr(12) = timein.Month.ToString + "/" + timein.Day.ToString + "/" + timein.Year.ToString + "-" + timein.Hour.ToString + ":" + timein.Minute.ToString + ":" + timein.Second.ToString
                End If
            Catch e As Exception
                Temparr(12) = ""
            End Try
            Temparr(13) = "N/A"
            Try
                Temparr(14) = z.Properties("badPwdCount").Value
            Catch e As Exception
                Temparr(14) = ""
            End Try
            Try
                tempvalue = z.Properties("accountExpires").Value
                ' The second argument is passed as True; a Nothing result is shown as "Never".
                Temparr(15) = GetDatefromLarge(tempvalue, True)
                If Temparr(15) Is Nothing Then
                    Temparr(15) = "Never"
                End If
            Catch e As Exception
                Temparr(15) = ""
            End Try
            Try ' LAstPasswordChange
                Dim l As ActiveDs.LargeInteger
                Dim pwdlast2 As Long
                l = z.Properties("pwdLastSet").Value
                ' Same joining of the halves as for badPasswordTime; only the date part of the
                ' local time goes into slot 17.
                pwdlast2 = CLng(l.HighPart) * 4294967296L + (CLng(l.LowPart) And &HFFFFFFFFL)
                Dim timein As Date
                Dim tz1 As System.TimeZone
                Dim temptime As Date
                temptime = System.DateTime.FromFileTimeUtc(pwdlast2)
                tz1 = System.TimeZone.CurrentTimeZone
                timein = tz1.ToLocalTime(temptime)
                Temparr(17) = timein.Month.ToString + "/" + timein.Day.ToString + "/" + timein.Year.ToString
            Catch e As Exception
                Temparr(17) = ""
            End Try
            ' PASSWORD EXPIRY
            Try
                Dim l As ActiveDs.LargeInteger
                Dim maxage2 As Long
                Dim pwdlast As Long
                Dim pwdlast2 As Long
                l = z.Properties("pwdLastSet").Value
                maxage2 = MaxAge
                pwdlast = (l.HighPart * 4294967296.0# + l.LowPart)
                ' The expiry time is pwdLastSet minus MaxAge; for example, a combined value of
                ' 1000 and a MaxAge of -200 give 1200.
                pwdlast2 = (l.HighPart * 4294967296.0# + (CLng(l.LowPart) And &HFFFFFFFFL)) - MaxAge
                Dim timein As Date
                Dim tz1 As System.TimeZone
                Dim temptime As Date
                temptime = System.DateTime.FromFileTimeUtc(pwdlast2)
                tz1 = System.TimeZone.CurrentTimeZone
                ' The expiry is moved one day earlier before conversion to local time, and only
                ' its date is kept in slot 16.
                temptime = DateAdd(DateInterval.Day, -1, temptime)
                timein = tz1.ToLocalTime(temptime)
                Temparr(16) = timein.Month.ToString + "/" + timein.Day.ToString + "/" + timein.Year.ToString
            Catch e As Exception
                Temparr(16) = ""
            End Try
            Try
                Temparr(21) = z.Properties("homeDirectory").Value
            Catch e As Exception
                Temparr(21) = ""
            End Try
            Try
                Temparr(23) = z.Properties("scriptPath").Value
            Catch e As Exception
                Temparr(23) = ""
            End Try
            Try
                Temparr(24) = z.Properties("userWorkstations").Value
            Catch e As Exception
                Temparr(24) = ""
            End Try
            Try
                tempvalue2 = z.Properties("primaryGroupID").Value
                ' This value is read again in the group section, where it is used for the name
                ' lookup.
                groupsid = Val(tempvalue2)
            Catch e As Exception
                groupsid = 0
            End Try
            Try
                Temparr(28) = z.Properties("ProfilePath").Value
            Catch e As Exception
                Temparr(28) = ""
            End Try
            Try
                Temparr(29) = z.Properties("maxStorage").Value
                ' A missing maxStorage becomes "-1", so both an absent value and an explicit -1
                ' display as "no limit".
                If Temparr(29) Is Nothing Then
                    Temparr(29) = "-1"
                End If
                If Temparr(29) = "-1" Then
                    Temparr(29) = "no limit"
                End If
            Catch e As Exception
                Temparr(29) = ""
            End Try
            Try
                Temparr(30) = z.Path
            Catch e As Exception
                ' Falls back to the path the caller passed if reading Path fails.
                Temparr(30) = s1
            End Try
            Try
                Temparr(31) = z.Properties("manager").Value
            Catch e As Exception
                Temparr(31) = ""
            End Try
            Try
                Temparr(32) = z.Properties("namePrefix").Value
            Catch e As Exception
                Temparr(32) = ""
            End Try
            Try
                Temparr(33) = z.Properties("nameSuffix").Value
            Catch e As Exception
                Temparr(33) = ""
            End Try
            Try
                Temparr(34) = z.Properties("physicalDeliveryOfficeName").Value
            Catch e As Exception
                Temparr(34) = ""
            End Try
            Try
                Temparr(35) = z.Properties("thumbnailPhoto").Value
            Catch e As Exception
                Temparr(35) = ""
            End Try
            Try
                Temparr(36) = z.Properties("postalAddress").Value
            Catch e As Exception
                Temparr(36) = ""
            End Try
            Try
                Temparr(37) = z.Properties("postalCode").Value
            Catch e As Exception
                Temparr(37) = ""
            End Try
            Try
                Temparr(38) = z.Properties("mobile").Value
            Catch e As Exception
                Temparr(38) = ""
            End Try
            Try
                Temparr(39) = z.Properties("telephoneNumber").Value
            Catch e As Exception
                Temparr(39) = ""
            End Try
            Try
                Temparr(40) = z.Properties("homePhone").Value
            Catch e As Exception
                Temparr(40) = ""
            End Try
            Try
                Temparr(41) = z.Properties("pager").Value
            Catch e As Exception
                Temparr(41) = ""
            End Try
            Try
                Temparr(42) = z.Properties("title").Value
            Catch e As Exception
                Temparr(42) = ""
            End Try
            Try
                Temparr(43) = z.Properties("wwwHomePage").Value
            Catch e As Exception
                Temparr(43) = ""
            End Try
            Try
                ' Slot 44 is set to an empty string first, so it is never left Nothing when group
                ' handling fails partway.
                Temparr(44) = String.Empty
                Try
                    Dim getgrouplist As System.Object
                    getgrouplist = z.Properties("memberOf").Value
                    If getgrouplist IsNot Nothing Then

                        myint = 0
                        groupstring2 = CType(VarType(getgrouplist), VariantType).ToString
                        ' A single memberOf value arrives as a String. Several values arrive as a
                        ' collection of distinguished names; a single one is read as a list of one.
                        If VarType(getgrouplist) = VariantType.String Then getgrouplist = New Object() {getgrouplist}
                        For Each g1 In getgrouplist

                            ' Grows the array by one for each value while keeping the names
                            ' already parsed.
                            ReDim Preserve groups(myint)
                            dummystring = g1

                            ' Keeps the text between the first "=" and the next ",";
                            ' "CN=Sales,OU=Staff,DC=corp" gives "Sales", and a value without "="
                            ' is kept whole.
                            tempint = InStr(dummystring, "=")
                            If tempint > 0 Then
                                dummystring = Mid(dummystring, tempint + 1, dummystring.Length)
                                tempint = InStr(dummystring, ",")
                                If tempint > 0 Then
                                    dummystring = Mid(dummystring, 1, tempint - 1)
                                End If
                            End If
                            groups(myint) = dummystring
                            myint = myint + 1
                        Next
                        ' False lets the second block put the primary group in front of the parsed
                        ' names.
                        moregroups = False
                    Else
                        Temparr(44) = CStr(getgrouplist)
                        ' True marks that memberOf was absent; the second block is then skipped,
                        ' and slot 44 holds only the primary group name or the NewGroupsS result.
                        moregroups = True
                        tempvalue2 = z.Properties("primaryGroupID").Value
                        groupsid2 = Val(tempvalue2)
                        gname = CachedGroupnamefromRidS(groupsid2)
                        If gname Is Nothing Then
                            gname = String.Empty
                        End If
                        If gname.Length > 0 Then
                            Temparr(44) = gname
                        Else
                            ' When the cache has no name for the primary group ID, the account
                            ' name and domain are passed to NewGroupsS instead.
                            Temparr(44) = NewGroupsS(Temparr(0), TheDevOrDomain)
                        End If
                    End If

                Catch ex As Exception
                    Temparr(44) = ""
                    ' After a failure here the second block still runs and builds the primary name
                    ' plus any names parsed before the error.
                    moregroups = False
                End Try
                Try

                    If Not moregroups Then
                        tempvalue2 = z.Properties("primaryGroupID").Value
                        groupsid = Val(tempvalue2)
                        var = CachedGroupnamefromRidS(groupsid)
                        If var Is Nothing Then
                            var = String.Empty
                        End If

                        If var.Length > 0 Then
                            Temparr(44) = var
                        Else
                            Temparr(44) = GetNameFromRidS(TheDevOrDomain, groupsid)
                            ' Stores the looked-up name under the group ID, so later calls to
                            ' CachedGroupnamefromRidS for the same ID return it without a new
                            ' lookup.
                            AddtoCacheS(Temparr(44), groupsid)
                        End If
                        For add = 0 To groups.Length - 1
                            ' Names are joined with single spaces; primary "Users" with groups
                            ' Sales and Admins gives "Users Sales Admins".
                            Temparr(44) = Temparr(44) + " " + groups(add)
                        Next
                    End If
                Catch ex As Exception
                    tempstring = String.Empty
                    ' The error text replaces any group names already collected in slot 44.
                    Temparr(44) = "Error enumerating groups for " + Temparr(0) + ". Error " + ex.Message

                End Try


            Catch ex As Exception
                ' Reached only by exceptions that escape the two inner group blocks; the event is
                ' still raised afterwards.
                ZAddtolog("Error during user account enumeration. " + ex.Message)
            End Try
            Try

                ' Turns every Nothing slot into an empty string, so the event never receives
                ' Nothing for a string.
                For add = 0 To Temparr.Length - 1
                    If Temparr(add) Is Nothing Then
                        Temparr(add) = String.Empty
                    End If
                Next

                ' Passes 37 strings and the task number; the expiry date in slot 16 comes before
                ' the last password change in slot 17.
                RaiseEvent UserDetailWinNTbSD(Temparr(0), Temparr(1), Temparr(2), Temparr(3), Temparr(4), Temparr(5), Temparr(6), Temparr(7), Temparr(8), Temparr(9), Temparr(10), Temparr(12), Temparr(14), Temparr(15), Temparr(16), Temparr(17), Temparr(19), Temparr(21), Temparr(23), Temparr(24), Temparr(28), Temparr(29), Temparr(30), Temparr(31), Temparr(32), Temparr(33), Temparr(34), Temparr(35), Temparr(36), Temparr(37), Temparr(38), Temparr(39), Temparr(40), Temparr(41), Temparr(42), Temparr(43), Temparr(44), thenumber)
                x = x + 1
                ' Progress is reported only when x has every bit of TaskAndValue set.
                If (x And TaskAndValue) = TaskAndValue Then
                    AddTaskinfo(thenumber, "Processing:" + Temparr(0) + "(" + x.ToString + ")")
                    If GetTaskStatus(thenumber) = TaskStatuses.terminating Then
                        ZAddtolog("Task " + GetTaskTitle(thenumber) + " terminated")
                        ' Leaving here still disposes the entry through the Using block.
                        Exit Sub
                    End If
                End If
            Catch exc As Exception

                ZAddtolog("Error " + exc.Message)
            End Try
            End Using

        Catch exc As Exception

            ' The domain goes in the name position and the error text in the second position, with
            ' all remaining strings empty.
            RaiseEvent UserDetailWinNTbSD(TheDevOrDomain, "ERROR " + exc.Message, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", thenumber)
            ZAddtolog("Error EnumerateAccoutnsDetailed: " + exc.Message)
            Exit Sub

        End Try

    End Sub


End Class
