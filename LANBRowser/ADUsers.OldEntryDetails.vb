' Reads one directory user entry into display strings and raises them as a single event, with a
' shared helper that turns ADSI large-integer file times into local date strings. GetUserDetails2O
' binds a DirectoryEntry from the given path and fills numbered slots of a string array, one
' guarded read per attribute. GetDatefromLarge is used for the logon, logoff and expiry slots. The
' group slot depends on an earlier step: the primary group ID read before it is the fallback when
' the entry's group listing cannot be built. A progress counter kept across calls throttles
' task-status updates and checks for termination.
Imports System.DirectoryServices

Partial Public Class ADUsers
    ''' <summary>
    ''' Turns an ADSI LargeInteger file time into a local date string, or an empty string when the
    ''' value is unset. LastDay is for accountExpires, which marks the start of the day after the
    ''' last usable day: one day is taken off to show that last day.
    ''' </summary>
    Public Shared Function GetDatefromLarge(ByVal ob As Object, Optional ByVal LastDay As Boolean = False) As String
        ' LowPart and HighPart are the two signed 32-bit halves of a 64-bit count of
        ' 100-nanosecond ticks since 1601 UTC, the input DateTime.FromFileTimeUtc expects.
        Dim o As ActiveDs.LargeInteger
        Dim low As Long
        Dim high As Long
        o = ob
        high = o.HighPart
        low = o.LowPart
        ' Both halves zero, or a low half with every bit set, count as unset and give an empty
        ' string. Callers rely on that empty result, for example to show "Never" for expiry.
        If (high = 0 And low = 0) Or (low = -1) Then Return ""
        Dim value As Long
        Dim theold As Date
        Dim thedate As Date
        Dim zone As TimeZone
        ' The mask makes the low half unsigned before it is added. A LowPart of -1 becomes
        ' 4294967295, so HighPart 1 with LowPart -1 gives 4294967296 + 4294967295 = 8589934591
        ' ticks. The 2 ^ 32 product is a Double, so the sum is converted back to Long.
        value = CType((o.HighPart * (2 ^ 32)) + (o.LowPart And &HFFFFFFFFL), Long)
        theold = System.DateTime.FromFileTimeUtc(value)
        ' With LastDay the date is taken one day back from the stored UTC instant; then it is moved
        ' to the local zone.
        If LastDay Then theold = DateAdd(DateInterval.Day, -1, theold)
        zone = System.TimeZone.CurrentTimeZone
        ' The conversion uses the machine's current zone at the moment of the call, not the zone
        ' in force at the stored time.
        thedate = zone.ToLocalTime(theold)
        ' Month, day and year are joined with slashes and no zero padding, and the time of day is
        ' dropped.
        Dim they As String = thedate.Month.ToString & "/" & thedate.Day.ToString & "/" & thedate.Year.ToString
        Return they
    End Function
    ''' <summary>
    ''' Reads one user entry at path s into a fixed array of display strings, each field in its own
    ''' Try so one missing attribute blanks only its own slot, and raises them as UserDetailWinNTbS.
    ''' </summary>
    Private Sub GetUserDetails2O(ByVal s As String, ByVal TheDevOrDomain As String, ByVal thenumber As Integer)
        Dim thereturn As String
        ' A Static local in an instance method lives as long as this ADUsers object. It keeps
        ' counting across every call and is never reset, so progress reports depend on how many
        ' entries this instance has processed in total.
        Static Count As Integer = 0
        ' Set only when the entry's group listing was built. When it stays False, the group slot
        ' is filled from the primary group ID instead.
        Dim iab As Boolean = False
        Dim PrimaryGroup As Integer
        thereturn = s
        Try
            Dim obj As New DirectoryEntry(thereturn)
            ' Slots are fixed positions in the array that the event call at the end reads. A slot
            ' that is never assigned stays Nothing rather than "".
            Dim objProps(45) As String
            Dim Initials As String
            ' Slot 1 always holds the caller's device or domain argument, even when every
            ' attribute read fails.
            objProps(1) = TheDevOrDomain
            Try
                objProps(0) = CStr(obj.Properties("name").Value)
            Catch ex As Exception
                objProps(0) = ""
            End Try
            Try
                objProps(2) = CStr(obj.Properties("description").Value)
            Catch ex As Exception
                objProps(2) = ""
            End Try
            Try
                objProps(3) = CStr(obj.Properties("department").Value)
            Catch ex As Exception
                objProps(3) = ""
            End Try
            Try
                Initials = CStr(obj.Properties("initials").Value)
            Catch ex As Exception
                Initials = ""
            End Try
            Try
                objProps(4) = CStr(obj.Properties("givenName").Value)
            Catch ex As Exception
                objProps(4) = ""
            End Try
            Try
                objProps(5) = CStr(obj.Properties("fullName").Value)
            Catch ex As Exception
                objProps(5) = ""
            End Try
            Try
                objProps(6) = CStr(obj.Properties("sn").Value)
                ' Slot 5 is overwritten in both branches, so the fullName read just above never
                ' survives. The result is given name, initials and surname joined by single
                ' spaces. An empty initials value leaves a double space.
                objProps(5) = objProps(4) & " " & Initials & " " & objProps(6)
            Catch ex As Exception
                objProps(6) = ""
                objProps(5) = objProps(4) & " " & Initials & " " & objProps(6)
            End Try
            Try
                objProps(7) = CStr(obj.Properties("middleName").Value)
            Catch ex As Exception
                objProps(7) = ""
            End Try
            Try
                Dim theuncvalueas As Object
                theuncvalueas = obj.Properties("userAccountControl").Value
                ' Val parses the leading number of the value's string form. Each If below tests
                ' one bit: any nonzero And result counts as True.
                Dim uncvalue As Long = Val(theuncvalueas)
                If uncvalue And ACCOUNTDISABLE Then
                    objProps(8) = "Yes"
                Else
                    objProps(8) = "No"
                End If
                If uncvalue And &H10 Then 'ADS_UF_ACCOUNTLOCKOUT 
                    objProps(9) = "Yes"
                Else
                    objProps(9) = "No"
                End If
                If uncvalue And PASSWD_NOTREQD Then
                    objProps(19) = "Yes"
                Else
                    objProps(19) = "No"
                End If
            Catch
            End Try
            Try
                Dim theobj As Object = obj.Properties("lastLogon").Value
                If Not theobj Is Nothing Then
                    ' With no lastLogon value this slot is left as Nothing, not "".
                    objProps(10) = GetDatefromLarge(theobj)
                End If
            Catch ex As Exception
                objProps(10) = ""
            End Try
            Try
                Dim theobj As Object = obj.Properties("lastLogoff").Value
                objProps(11) = GetDatefromLarge(theobj)
            Catch ex As Exception
                objProps(11) = ""
            End Try
            Try
                Dim valio As ActiveDs.LargeInteger
                Dim value As Long
                Dim theold As Date
                Dim thedate As Date
                Dim zone As TimeZone

                valio = CType(obj.Properties("badPasswordTime").Value, ActiveDs.LargeInteger)
                ' The halves are only summed to test for zero, which gives "Never". The real tick
                ' count is rebuilt with the unsigned low half in the Else branch.
                value = valio.LowPart + valio.HighPart
                If value = 0 Then
                    objProps(12) = "Never"
                Else
                    value = CType((valio.HighPart * (2 ^ 32)) + (valio.LowPart And &HFFFFFFFFL), Long)
                    theold = System.DateTime.FromFileTimeUtc(value)
                    zone = System.TimeZone.CurrentTimeZone
                    thedate = zone.ToLocalTime(theold)
                    ' Unlike the other date slots, this one adds an unpadded hour:minute:second
                    ' after a dash.
                    objProps(12) = thedate.Month.ToString & "/" & thedate.Day.ToString & "/" & thedate.Year.ToString & "-" & thedate.Hour.ToString & ":" & thedate.Minute.ToString & ":" & thedate.Second.ToString
                End If
            Catch ex As Exception
                objProps(12) = ""
            End Try
            objProps(13) = "N/A"
            Try
                objProps(14) = CStr(obj.Properties("badPwdCount").Value)
            Catch ex As Exception
                objProps(14) = ""
            End Try
            Try
                Dim theobj As Object = obj.Properties("accountExpires").Value
                ' LastDay makes the helper step back one day. An empty result, meaning unset,
                ' becomes "Never", while a failed read leaves "".
                objProps(15) = GetDatefromLarge(theobj, True)
                If objProps(15) = "" Then
                    objProps(15) = "Never"
                End If
            Catch ex As Exception
                objProps(15) = ""
            End Try
            Try
                Dim valio As ActiveDs.LargeInteger
                Dim value As Long
                Dim theold As Date
                Dim thedate As Date
                Dim zone As TimeZone
                valio = CType(obj.Properties("pwdLastSet").Value, ActiveDs.LargeInteger)
                ' MaxAge is subtracted from the raw tick count before conversion. The result is
                ' then taken one day back and converted to a local date.
                value = CType(valio.HighPart * (2 ^ 32) + (valio.LowPart And &HFFFFFFFFL) - MaxAge, Long)
                theold = System.DateTime.FromFileTimeUtc(value)
                zone = System.TimeZone.CurrentTimeZone
                theold = DateAdd(DateInterval.Day, -1, theold)
                thedate = zone.ToLocalTime(theold)
                objProps(16) = thedate.Month.ToString & "/" & thedate.Day.ToString & "/" & thedate.Year.ToString
            Catch ex As Exception
                objProps(16) = ""
            End Try
            Try
                Dim valio As ActiveDs.LargeInteger
                Dim value As Long
                Dim theold As Date
                Dim thedate As Date
                Dim zone As TimeZone
                valio = CType(obj.Properties("pwdLastSet").Value, ActiveDs.LargeInteger)
                Dim blaah As Long = MaxAge
                Dim bographer As Long = (valio.HighPart * (2 ^ 32)) + (valio.LowPart)
                ' Slot 17 is the pwdLastSet time itself, converted the same way as in
                ' GetDatefromLarge but without its unset check.
                value = CType((valio.HighPart * (2 ^ 32)) + (valio.LowPart And &HFFFFFFFFL), Long)
                theold = System.DateTime.FromFileTimeUtc(value)
                zone = System.TimeZone.CurrentTimeZone
                thedate = zone.ToLocalTime(theold)
                objProps(17) = thedate.Month.ToString & "/" & thedate.Day.ToString & "/" & thedate.Year.ToString
            Catch ex As Exception
                objProps(17) = ""
            End Try
            Try
                objProps(21) = CStr(obj.Properties("homeDirectory").Value)
            Catch ex As Exception
                objProps(21) = ""
            End Try
            Try
                objProps(23) = CStr(obj.Properties("loginScript").Value)
            Catch ex As Exception
                objProps(23) = ""
            End Try
            Try
                objProps(24) = CStr(obj.Properties("loginWorkstations").Value)
            Catch ex As Exception
                objProps(24) = ""
            End Try
            Try
                Dim thestring As String = CStr(obj.Properties("primaryGroupID").Value)
                ' PrimaryGroup stays 0 when the attribute is missing. It is only used later if the
                ' group listing cannot be built.
                PrimaryGroup = Val(thestring)
            Catch ex As Exception
                PrimaryGroup = 0
            End Try
            Try
                objProps(28) = CStr(obj.Properties("profile").Value)
            Catch ex As Exception
                objProps(28) = ""
            End Try
            Try
                objProps(29) = CStr(obj.Properties("maxStorage").Value)
                ' A stored "-1" is shown as "no limit". Any other value is passed through
                ' unchanged.
                If objProps(29) = "-1" Then objProps(29) = "no limit"
            Catch ex As Exception
                objProps(29) = ""
            End Try
            Try
                objProps(30) = obj.Path
            Catch ex As Exception
                ' If the entry cannot report its path, the path string it was opened with is used.
                objProps(30) = thereturn
            End Try
            Try
                objProps(31) = CStr(obj.Properties("manager").Value)
            Catch ex As Exception
                objProps(31) = ""
            End Try
            Try
                objProps(32) = CStr(obj.Properties("namePrefix").Value)
            Catch ex As Exception
                objProps(32) = ""
            End Try
            Try
                objProps(33) = CStr(obj.Properties("nameSuffix").Value)
            Catch ex As Exception
                objProps(33) = ""
            End Try
            Try
                objProps(34) = CStr(obj.Properties("physicalDeliveryOfficeName").Value)
            Catch ex As Exception
                objProps(34) = ""
            End Try
            Try
                ' The photo bytes are sent as Base64 text. When there is no photo, the cast fails
                ' and the slot is "".
                objProps(35) = Convert.ToBase64String(CType(obj.Properties("thumbnailPhoto").Value, Byte()))
            Catch ex As Exception
                objProps(35) = ""
            End Try
            Try
                objProps(36) = CStr(obj.Properties("postalAddress").Value)
            Catch ex As Exception
                objProps(36) = ""
            End Try
            Try
                objProps(37) = CStr(obj.Properties("postalCode").Value)
            Catch ex As Exception
                objProps(37) = ""
            End Try
            Try
                objProps(38) = CStr(obj.Properties("mobile").Value)
            Catch ex As Exception
                objProps(38) = ""
            End Try
            Try
                objProps(39) = CStr(obj.Properties("telephoneNumber").Value)
            Catch ex As Exception
                objProps(39) = ""
            End Try
            Try
                objProps(40) = CStr(obj.Properties("homePhone").Value)
            Catch ex As Exception
                objProps(40) = ""
            End Try
            Try
                objProps(41) = CStr(obj.Properties("telephonePager").Value)
            Catch ex As Exception
                objProps(41) = ""
            End Try
            Try
                objProps(42) = CStr(obj.Properties("title").Value)
            Catch ex As Exception
                objProps(42) = ""
            End Try
            Try
                objProps(43) = CStr(obj.Properties("wwwHomePage").Value)
            Catch ex As Exception
                objProps(43) = ""
            End Try
            Try
                ' Reading the first memberOf value only checks that the entry has one. The slot is
                ' then replaced by the NewGroupsS listing. If either step throws, iab is reset so
                ' the primary-group fallback runs.
                objProps(44) = CStr(obj.Properties("memberOf")(0))
                iab = True
                objProps(44) = NewGroupsS(objProps(0), TheDevOrDomain)
            Catch ex As Exception
                objProps(44) = ""
                iab = False
            End Try
            Try
                If Not iab Then
                    Dim groupnameassigned As String
                    'lets find out if its cached
                    groupnameassigned = CachedGroupnamefromRidS(PrimaryGroup)
                    If groupnameassigned.Length > 0 Then
                        objProps(44) = groupnameassigned
                    Else
                        objProps(44) = GetNameFromRidS(TheDevOrDomain, PrimaryGroup)
                        AddtoCacheS(objProps(44), PrimaryGroup)
                    End If
                End If
            Catch ex As Exception
                ' A failed lookup is only logged, and slot 44 keeps whatever value it had.
                GLobals.ZAddtolog("Error during user account enumeration. " & ex.Message)
            End Try
            Try
                ' Slots are passed in index order, and thenumber is last. Slots that were filled
                ' but are not listed here never reach listeners.
                RaiseEvent UserDetailWinNTbS(objProps(0), objProps(1), objProps(2), objProps(3), objProps(4), objProps(5), objProps(6), _
                    objProps(7), objProps(8), objProps(9), objProps(10), objProps(12), objProps(14), objProps(15), _
                    objProps(16), objProps(17), objProps(19), objProps(21), objProps(23), objProps(24), objProps(28), _
                    objProps(29), objProps(30), objProps(31), objProps(32), objProps(33), objProps(34), objProps(35), _
                    objProps(36), objProps(37), objProps(38), objProps(39), objProps(40), objProps(41), objProps(42), _
                    objProps(43), objProps(44), thenumber)
                Count = Count + 1
                ' The status update runs only when Count has every bit of TaskAndValue set. With a
                ' mask of 7, for example, it would run at counts 7, 15, 23 and so on, so
                ' termination is also noticed only on those calls.
                If (Count And GLobals.TaskAndValue) = GLobals.TaskAndValue Then
                    GLobals.AddTaskinfo(thenumber, "Processing:" & objProps(0) & "(" & Count.ToString & ")")
                    If GLobals.GetTaskStatus(thenumber) = GLobals.TaskStatuses.terminating Then
                        GLobals.ZAddtolog("Task " & GLobals.GetTaskTitle(thenumber) & " terminated")
                        ' Exit Try leaves only this block. The entry is released and the method
                        ' ends right after it in either case.
                        Exit Try
                    End If
                End If
            Catch ex As Exception
                GLobals.ZAddtolog("Error " & ex.Message)
            End Try
            obj.Dispose()
        Catch Ex As Exception
            ' The error row keeps the same 37-string shape as the normal event, so listeners get a
            ' row for every path. The domain goes in the first field, the message in the second,
            ' and the rest are empty.
            RaiseEvent UserDetailWinNTbS(TheDevOrDomain, "ERROR " & Ex.Message, _
                "", "", "", "", "", "", "", "", "", "", _
                "", "", "", "", "", "", "", "", "", "", _
                "", "", "", "", "", "", "", "", "", "", _
                "", "", "", "", "", thenumber)
            GLobals.ZAddtolog("Error EnumerateAccoutnsDetailed: " & Ex.Message)
        End Try
    End Sub
End Class
