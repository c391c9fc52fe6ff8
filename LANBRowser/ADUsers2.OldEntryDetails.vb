' Reads one user account through System.DirectoryServices into a fixed array of string slots and
' hands them to listeners through the UserDetailWinNTbS event, one event per call.
' GetUserDetails2O opens a DirectoryEntry for the given path and reads each attribute in its own
' Try block. It turns the ActiveDs LargeInteger time attributes into local date strings, mostly
' through GetDatefromLarge, and fills the group text either from NewGroupsS or from a cached
' lookup by group RID. It then reports progress to the task numbered thenumber. The shared MaxAge
' shifts the password-expiry date, and the DirectoryEntry is disposed on every exit through
' Finally.
Imports System.directoryServices
Imports Microsoft.VisualBasic.Strings
Partial Public Class ADUsers2
    ''' <summary>
    ''' Subtracted from the pwdLastSet file time for slot 16, so it has to be in the same
    ''' 100-nanosecond ticks as that file time.
    ''' </summary>
    Private Shared MaxAge As Long
    ''' <summary>
    ''' Reads one account at path s, fills the detail slots and raises them as UserDetailWinNTbS.
    ''' Each attribute failure is contained in its own block, so one unreadable attribute does not
    ''' stop the others.
    ''' </summary>
    Private Sub GetUserDetails2O(ByVal s As String, ByVal TheDevOrDomain As String, ByVal thenumber As Integer)
        ' Counts raised events for the progress check further down; it starts at zero on every
        ' call.
        Dim Count As Integer = 0
        Dim ok As Boolean = False
        Dim Ds1 As System.DirectoryServices.DirectoryEntry = Nothing
        Try
            Ds1 = New System.DirectoryServices.DirectoryEntry(s)
            ' Slots 0 to 45 are fixed positions. The event passes a subset of them in index order,
            ' so a new field needs a free index and a matching argument in both RaiseEvent calls.
            ' A slot that is never assigned reaches the event as Nothing.
            Dim ss(45) As String
            Dim groupid As Integer
            ' Set before any attribute read, so the domain or device name is present even if every
            ' read fails.
            ss(1) = TheDevOrDomain
            Try
                ss(0) = Ds1.Properties("name").Value
            Catch ex As Exception
                ss(0) = ""
            End Try
            Try
                ss(2) = Ds1.Properties("description").Value
            Catch ex As Exception
                ss(2) = ""
            End Try
            Try
                ss(3) = Ds1.Properties("department").Value
            Catch ex As Exception
                ss(3) = ""
            End Try
            Dim initials As String
            Try
                initials = Ds1.Properties("initials").Value
            Catch ex As Exception
                initials = ""
            End Try
            Try
                ss(4) = Ds1.Properties("givenName").Value
            Catch ex As Exception
                ss(4) = ""
            End Try
            Try
                ss(5) = Ds1.Properties("fullName").Value
            Catch ex As Exception
                ss(5) = ""
            End Try
            Try
                ss(6) = Ds1.Properties("sn").Value
                ' The full name is always rebuilt from givenName, initials and sn, which
                ' overwrites the fullName value read above. With givenName "Ann", no initials and
                ' sn "Lee", the result is "Ann  Lee" with two spaces.
                ss(5) = ss(4) & " " & initials & " " & ss(6)
            Catch ex As Exception
                ss(6) = ""
                ss(5) = ss(4) & " " & initials & " " & ss(6)
            End Try
            Try
                ss(7) = Ds1.Properties("middleName").Value
            Catch ex As Exception
                ss(7) = ""
            End Try
            Dim flags As Long
            Try
                Dim objProperty = Ds1.Properties("userAccountControl").Value
                ' A nonzero result of each And counts as True, so a slot reads Yes when any bit of
                ' that mask is set. If the read throws, the empty Catch leaves slots 8, 9 and 19
                ' as Nothing rather than empty.
                flags = Val(objProperty)
                'Flags is Value of property
                If (flags And ACCOUNTDISABLE) Then
                    ss(8) = "Yes"
                Else
                    ss(8) = "No"
                End If
                If (flags And LOCKOUT_FLAG) Then
                    ss(9) = "Yes"
                Else
                    ss(9) = "No"
                End If

                If (flags And PASSWD_NOTREQD) Then
                    ss(19) = "Yes"
                Else
                    ss(19) = "No"
                End If
            Catch ex As Exception

            End Try
            Try
                Dim Tx02 As Object = Ds1.Properties("lastLogon").Value
                ' Only an exception clears slot 10 to an empty string.
                If (Tx02 IsNot Nothing) Then
                    ' Slot 10 holds the last logon date. If lastLogon is Nothing, the slot stays
                    ' Nothing.
                    ss(10) = GetDatefromLarge(Tx02)
                End If
            Catch ex As Exception
                ss(10) = ""
            End Try
            Try
                Dim Tx03 As Object = Ds1.Properties("lastLogoff").Value
                ' Unlike slot 10, a missing value is passed on to GetDatefromLarge. The member
                ' access there fails, and this Catch leaves the slot empty.
                ss(11) = GetDatefromLarge(Tx03)
            Catch ex As Exception
                ss(11) = ""
            End Try
            Dim Tx01 As ActiveDs.LargeInteger
            Dim dte As Date
            Try
                Tx01 = DirectCast(Ds1.Properties("badPasswordTime").Value, ActiveDs.LargeInteger)
                ' The sum is zero when both halves are zero, which is shown as Never.
                Dim Large3 As Long = Tx01.LowPart + Tx01.HighPart
                If Large3 = 0 Then
                    ss(12) = "Never"
                Else
                    ' The same combining as GetDatefromLarge, but the time of day is kept.
                    Dim ft As Long = Tx01.HighPart * 2 ^ 32 + (CLng(Tx01.LowPart) And &HFFFFFFFFL)
                    ' The low half is masked to its unsigned 32-bit value before being added to
                    ' the shifted high half. HighPart 1 with LowPart -1 gives 4294967296 +
                    ' 4294967295 = 8589934591 ticks.
                    Dim temp As Date = Date.FromFileTimeUtc(ft)
                    Dim zone As TimeZone = TimeZone.CurrentTimeZone
                    dte = zone.ToLocalTime(temp)
                    ' Nothing is zero-padded. Five past nine with two seconds shows as 9:5:2 after
                    ' the month/day/year part.
                    ss(12) = dte.Month.ToString & "/" & dte.Day.ToString & "/" & dte.Year & "-" & dte.Hour.ToString & ":" & dte.Minute.ToString & ":" & dte.Second.ToString
                End If
            Catch ex As Exception
                ss(12) = ""
            End Try
            ' Slot 13 is a fixed text, not read from the account.
            ss(13) = "N/A"
            Try
                ' Property values are converted to String implicitly, so a numeric count arrives
                ' as its digits.
                ss(14) = Ds1.Properties("badPwdCount").Value
            Catch ex As Exception
                ss(14) = ""
            End Try
            Try
                Dim Tx04 As Object = Ds1.Properties("accountExpires").Value
                ss(15) = GetDatefromLarge(Tx04, True)
                ' An empty result from GetDatefromLarge (zero, or a low half of all ones) becomes
                ' Never. A failed read still leaves the slot empty.
                If String.IsNullOrEmpty(ss(15)) Then ss(15) = "Never"
            Catch ex As Exception
                ss(15) = ""
            End Try
            'password expires
            Dim Tx05 As ActiveDs.LargeInteger
            Dim dte2 As Date
            Try
                Tx05 = DirectCast(Ds1.Properties("pwdLastSet").Value, ActiveDs.LargeInteger)
                ' This reads the same pwdLastSet as slot 17 but subtracts MaxAge and a day, so
                ' slots 16 and 17 differ only by those offsets.
                Dim ft2 As Long = Tx05.HighPart * 2 ^ 32 + (CLng(Tx05.LowPart) And &HFFFFFFFFL) - MaxAge
                Dim temp As Date = Date.FromFileTimeUtc(ft2)
                Dim zone As TimeZone = TimeZone.CurrentTimeZone
                ' The day is taken off while still in UTC, before the shift to local time.
                temp = DateAdd(DateInterval.Day, -1, temp)
                dte2 = zone.ToLocalTime(temp)
                ss(16) = dte2.Month.ToString & "/" & dte2.Day.ToString & "/" & dte2.Year
            Catch ex As Exception
                ss(16) = ""
            End Try

            'password last set
            Dim dte3 As Date
            Dim Tx06 As ActiveDs.LargeInteger
            Try
                Tx06 = DirectCast(Ds1.Properties("pwdLastSet").Value, ActiveDs.LargeInteger)
                Dim dwVal = MaxAge
                Dim ft3 As Long = Tx06.HighPart * 2 ^ 32 + (CLng(Tx06.LowPart) And &HFFFFFFFFL)
                Dim temp As Date = Date.FromFileTimeUtc(ft3)
                Dim zone As TimeZone = TimeZone.CurrentTimeZone
                dte3 = zone.ToLocalTime(temp)
                ss(17) = dte3.Month.ToString & "/" & dte3.Day.ToString & "/" & dte3.Year
            Catch ex As Exception
                ss(17) = ""
            End Try
            Try
                ss(21) = Ds1.Properties("homeDirectory").Value
            Catch ex As Exception
                ss(21) = ""
            End Try
            Try
                ss(23) = Ds1.Properties("loginScript").Value
            Catch ex As Exception
                ss(23) = ""
            End Try
            Try
                ss(24) = Ds1.Properties("loginWorkstations").Value
            Catch ex As Exception
                ss(24) = ""
            End Try
            Dim temp2 As String
            Try
                temp2 = Ds1.Properties("primaryGroupID").Value
                ' A failed read gives group 0, which only matters when the memberOf route below
                ' fails.
                groupid = Val(temp2)
            Catch ex As Exception
                groupid = 0
            End Try
            Try
                ss(28) = Ds1.Properties("profile").Value
            Catch ex As Exception
                ss(28) = ""
            End Try
            Try
                ss(29) = Ds1.Properties("maxStorage").Value
                ' The stored value -1 is shown as no limit.
                If ss(29) = "-1" Then ss(29) = "no limit"
            Catch ex As Exception
                ss(29) = ""
            End Try
            Try
                ' If the entry cannot report its path, the path string passed in is kept.
                ss(30) = Ds1.Path
            Catch ex As Exception
                ss(30) = s
            End Try
            Try
                ss(31) = Ds1.Properties("manager").Value
            Catch ex As Exception
                ss(31) = ""
            End Try

            Try
                ss(32) = Ds1.Properties("namePrefix").Value
            Catch ex As Exception
                ss(32) = ""
            End Try

            Try
                ss(33) = Ds1.Properties("nameSuffix").Value
            Catch ex As Exception
                ss(33) = ""
            End Try

            Try
                ss(34) = Ds1.Properties("physicalDeliveryOfficeName").Value
            Catch ex As Exception
                ss(34) = ""
            End Try

            Try
                ss(35) = Ds1.Properties("thumbNailPhoto").Value
            Catch ex As Exception
                ss(35) = ""
            End Try

            Try
                ss(36) = Ds1.Properties("postalAddress").Value
            Catch ex As Exception
                ss(36) = ""
            End Try

            Try
                ss(37) = Ds1.Properties("postalCode").Value
            Catch ex As Exception
                ss(37) = ""
            End Try

            Try
                ss(38) = Ds1.Properties("mobile").Value
            Catch ex As Exception
                ss(38) = ""
            End Try
            Try
                ss(39) = Ds1.Properties("telephoneNumber").Value
            Catch ex As Exception
                ss(39) = ""
            End Try
            Try
                ss(40) = Ds1.Properties("homePhone").Value
            Catch ex As Exception
                ss(40) = ""
            End Try
            Try
                ss(41) = Ds1.Properties("telephonePager").Value
            Catch ex As Exception
                ss(41) = ""
            End Try
            Try
                ss(42) = Ds1.Properties("title").Value
            Catch ex As Exception
                ss(42) = ""
            End Try
            Try
                ss(43) = Ds1.Properties("wwwHomePage").Value
            Catch ex As Exception
                ss(43) = ""
            End Try
            Try
                ' ok becomes True only if both this read and NewGroupsS succeed. If either throws,
                ' ok is False and slot 44 falls back to the primary group lookup.
                Dim memberOfValue As Object = Ds1.Properties("memberOf").Value
                ok = True
                ss(44) = NewGroupsS(ss(0), TheDevOrDomain)
            Catch ex As Exception
                ss(44) = ""
                ok = False
            End Try
            Try
                If Not ok Then
                    ' The cache is keyed by the RID. An empty string counts as a miss, which
                    ' resolves the name and stores it so later accounts with the same primary
                    ' group skip that lookup.
                    Dim DataRes As String = CachedGroupnamefromRidS(groupid)
                    If DataRes.Length > 0 Then
                        ss(44) = DataRes
                    Else
                        ss(44) = GetNameFromRidS(TheDevOrDomain, groupid)
                        AddtoCacheS(ss(44), groupid)
                    End If

                End If
            Catch ex As Exception
                ' A failure here is only logged, so slot 44 keeps whatever value it had, often the
                ' empty string from the earlier Catch.
                ZAddtolog("Error during user account enumeration. " & ex.Message)
            End Try

            Try
                RaiseEvent UserDetailWinNTbS(ss(0), ss(1), ss(2), ss(3), ss(4), ss(5), ss(6), ss(7), ss(8), ss(9), ss(10), ss(12), ss(14),
                                             ss(15), ss(16), ss(17), ss(19), ss(21), ss(23), ss(24), ss(28), ss(29), ss(30), ss(31), ss(32),
                                             ss(33), ss(34), ss(35), ss(36), ss(37), ss(38), ss(39), ss(40), ss(41), ss(42), ss(43), ss(44),
                                             thenumber)
                Count = Count + 1
                ' Progress is reported only when Count has every bit of TaskAndValue set. The task
                ' status is checked at the same time.
                If (Count And TaskAndValue) = TaskAndValue Then
                    AddTaskinfo(thenumber, "Processing:" & ss(0) & "(" & Count.ToString & ")")
                    Dim currentstatus As TaskStatuses = GetTaskStatus(thenumber)
                    If currentstatus = TaskStatuses.terminating Then
                        ZAddtolog("Task " & GetTaskTitle(thenumber) & " terminated")
                        ' Returning inside the Try still runs the outer Finally, so the entry is
                        ' disposed.
                        Return
                    End If
                End If
            Catch ex As Exception
                ZAddtolog("Error " & ex.Message)
            End Try
        Catch ex As Exception
            ' Any exception that escapes the inner blocks still yields one event. The domain is in
            ' the first position, the error text in the second and all other fields are empty.
            RaiseEvent UserDetailWinNTbS(TheDevOrDomain, "ERROR " & ex.Message, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", thenumber)
            ZAddtolog("Error EnumerateAccoutnsDetailed: " & ex.Message)
        Finally
            ' The only place the DirectoryEntry is released. It runs on normal exit, on the early
            ' Return and after the outer Catch.
            If Ds1 IsNot Nothing Then Ds1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Converts an ActiveDs LargeInteger file time to a local month/day/year string. A value that
    ''' is not a LargeInteger throws an invalid cast, which every caller catches and turns into an
    ''' empty string. LastDay is for accountExpires, which marks the start of the day after the
    ''' last usable day: one day is taken off to show that last day.
    ''' </summary>
    Public Shared Function GetDatefromLarge(ByVal ob As Object, Optional ByVal LastDay As Boolean = False) As String
        Dim hlar As ActiveDs.LargeInteger = DirectCast(ob, ActiveDs.LargeInteger)
        Dim marJ As Long = hlar.HighPart
        Dim marJ2 As Long = hlar.LowPart
        ' Both halves zero, or a low half of -1 (all 32 bits set), returns an empty string. That
        ' also covers any value whose low half happens to be all ones.
        If (marJ = 0 And marJ2 = 0) Or (marJ2 = -1) Then
            Return ""
        Else
            ' Same combining as in GetUserDetails2O: the low half is masked to unsigned before
            ' being added to the high half times 2^32.
            Dim fti As Long = hlar.HighPart * 2L ^ 32 + (CLng(hlar.LowPart) And &HFFFFFFFFL)
            Dim tid As Date = Date.FromFileTimeUtc(fti)
            ' With LastDay the day is taken off before the local-time shift, and only the date
            ' part is returned.
            If LastDay Then tid = DateAdd(DateInterval.Day, -1, tid)
            Dim zone As TimeZone = TimeZone.CurrentTimeZone
            Dim tod = zone.ToLocalTime(tid)
            ' Returns the local date only, unpadded as month/day/year, with no time of day.
            Return tod.Month.ToString & "/" & tod.Day.ToString & "/" & tod.Year.ToString
        End If
    End Function
End Class
