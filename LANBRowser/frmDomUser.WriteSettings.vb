' Pushes edits made on this user form back to a directory user object, and to the Terminal
' Services and dial-in settings of the same account. WriteSettings compares each control with a
' matching saved field (the sv..., ts... and similar fields kept by the class). It writes only the
' values that differ, clears an attribute when its box is empty, and commits after each change.
' Account option checkboxes become single-bit read-modify-writes of userAccountControl, and only
' groups added to or removed from the list view are touched. The saved fields must hold the values
' loaded for the same user before this runs; the method ends by logging the change and calling
' SaveCurrentSettings.
Imports System.DirectoryServices
Imports System.ComponentModel

Imports System.Management
Partial Public Class frmDomUser
    Inherits System.Windows.Forms.Form

#Region " Write Settings "
    ''' <summary>
    ''' Runs top to bottom as one pass, with no return value and no early exit of its own. Only some
    ''' blocks are wrapped in Try: given name, must-change-password, groups, primary group, profile,
    ''' login script, calling-station ID and home folder. An exception from any other CommitChanges,
    ''' Invoke or DateTime.Parse leaves the method at that point. Writes already committed stay in
    ''' the directory, later ones are skipped, and the changelog entry, SaveCurrentSettings and
    ''' MouseNormal at the end do not run.
    ''' </summary>
    Private Sub WriteSettings()
        ' Paired with MouseNormal as the last statement of the method.
        MouseWait()
        ' Set below only when the group list in ListView1 differs from SavedGroups; it gates both
        ' the add pass and the remove pass.
        Dim Mustaddtogroup As Boolean
        ' This one entry, bound to the user named by DomUserMod.DomUserToModify, carries every
        ' attribute write up to the group section and again from the profile path onward. Each
        ' CommitChanges sends what was set in its property cache since the last commit.
        Dim coMputerPath As New DirectoryEntry("LDAP://" & DomUserMod.DomUserToModify)
        '*************************** Start Domain User Property Change Code ***************************

        If tbFirstname.Text <> svFirstName Then
            Try
                ' An empty box clears all values of the attribute instead of assigning an empty
                ' string, so removing the text from a field deletes the attribute on the user.
                If tbFirstname.Text.Length = 0 Then
                    coMputerPath.Properties("givenname").Clear()
                Else
                    coMputerPath.Properties("givenname").Value = tbFirstname.Text
                End If
                ' Committing per field means each change lands on its own; if a later field fails,
                ' the earlier ones are already saved and are not rolled back.
                coMputerPath.CommitChanges()
            Catch excp As Exception
                ' The message names the field, and catching here lets the method go on to the next
                ' field.
                MsgBox("Set Given Name Failed " & excp.Message)
            End Try
        End If
        ' Same compare, clear-or-set and commit pattern, here for the initials attribute.
        If svMiddleInitial <> tbInitials.Text Then
            If tbInitials.Text.Length = 0 Then
                coMputerPath.Properties("initials").Clear()
            Else
                coMputerPath.Properties("initials").Value = tbInitials.Text
            End If
            coMputerPath.CommitChanges()
        End If
        ' "sn" is the directory's surname attribute; it follows the same empty-clears rule.
        If svLastName <> tblastname.Text Then
            If tblastname.Text.Length = 0 Then
                coMputerPath.Properties("sn").Clear()
            Else
                coMputerPath.Properties("sn").Value = tblastname.Text
            End If
            coMputerPath.CommitChanges()
        End If
        If svDescription <> tbdescription.Text Then
            If tbdescription.Text.Length = 0 Then
                coMputerPath.Properties("description").Clear()
            Else
                coMputerPath.Properties("description").Value = tbdescription.Text
            End If
            coMputerPath.CommitChanges()
        End If
        If svDisplayName <> tbdisplayname.Text Then
            If tbdisplayname.Text.Length = 0 Then
                coMputerPath.Properties("displayName").Clear()
            Else
                coMputerPath.Properties("displayName").Value = tbdisplayname.Text
            End If
            coMputerPath.CommitChanges()
        End If
        ' The office box maps to physicalDeliveryOfficeName, with the same empty-clears rule.
        If svoffice <> tboffice.Text Then
            If tboffice.Text.Length = 0 Then
                coMputerPath.Properties("physicalDeliveryOfficeName").Clear()
            Else
                coMputerPath.Properties("physicalDeliveryOfficeName").Value = tboffice.Text
            End If
            coMputerPath.CommitChanges()
        End If
        If svtelephone <> tbtelephone.Text Then
            If tbtelephone.Text.Length = 0 Then
                coMputerPath.Properties("telePhoneNumber").Clear()
            Else
                coMputerPath.Properties("telePhoneNumber").Value = tbtelephone.Text
            End If
            coMputerPath.CommitChanges()
        End If
        If svemail <> tbemail.Text Then
            If tbemail.Text.Length = 0 Then
                coMputerPath.Properties("mail").Clear()
            Else
                coMputerPath.Properties("mail").Value = tbemail.Text
            End If
            coMputerPath.CommitChanges()
        End If
        If svwebpage <> tbwebpage.Text Then
            If tbwebpage.Text.Length = 0 Then
                coMputerPath.Properties("WWWHomePage").Clear()
            Else
                coMputerPath.Properties("WWWHomePage").Value = tbwebpage.Text
            End If
            coMputerPath.CommitChanges()
        End If
        If svhomenumber <> tbhomenumber.Text Then
            If tbhomenumber.Text.Length = 0 Then
                coMputerPath.Properties("HomePhone").Clear()
            Else
                coMputerPath.Properties("HomePhone").Value = tbhomenumber.Text
            End If
            coMputerPath.CommitChanges()
        End If
        ' Multi-value fields are compared as two fields rather than against a control.
        ' svhomenumberother is compared case-insensitively with svsvhomenumberother, so a change
        ' of letter case alone is not written. The value is a comma-separated list, split on
        ' commas with no trimming.
        If svsvhomenumberother.ToUpper <> svhomenumberother.ToUpper Then
            ' Trace: "111,222" splits to {"111","222"} and is stored as two values, while "111"
            ' yields a one-element array and is stored as a single string. "111, 222" keeps the
            ' leading space in " 222".
            Dim homeother = svhomenumberother.Split(",")
            If homeother.length > 1 Then
                coMputerPath.Properties("OtherHomePhone").Value = homeother
            Else
                ' An empty string still splits into one empty element, so it reaches this branch
                ' and clears the attribute rather than writing an empty value.
                If svhomenumberother.Length = 0 Then
                    coMputerPath.Properties("OtherHomePhone").Clear()
                Else
                    coMputerPath.Properties("OtherHomePhone").Value = svhomenumberother
                End If
            End If
            coMputerPath.CommitChanges()
        End If

        If svpager <> tbPager.Text Then
            If tbPager.Text.Length = 0 Then
                coMputerPath.Properties("pager").Clear()
            Else
                coMputerPath.Properties("pager").Value = tbPager.Text
            End If
            coMputerPath.CommitChanges()
        End If
        ' Same split-and-store rule for the other pager numbers held in svpagerother.
        If svsvpagerother.ToUpper <> svpagerother.ToUpper Then
            Dim pagerother = svpagerother.Split(",")
            If pagerother.length > 1 Then
                coMputerPath.Properties("OtherPager").Value = pagerother
            Else
                If svpagerother.Length = 0 Then
                    coMputerPath.Properties("OtherPager").Clear()
                Else
                    coMputerPath.Properties("OtherPager").Value = svpagerother
                End If
            End If
            coMputerPath.CommitChanges()
        End If
        If svmobile <> tbMobile.Text Then
            If tbMobile.Text.Length = 0 Then
                coMputerPath.Properties("mobile").Clear()
            Else
                coMputerPath.Properties("mobile").Value = tbMobile.Text
            End If
            coMputerPath.CommitChanges()
        End If
        ' Same split-and-store rule for the other mobile numbers held in svmobileother.
        If svsvmobileother.ToUpper <> svmobileother.ToUpper Then
            Dim mobileother = svmobileother.Split(",")
            If mobileother.length > 1 Then
                coMputerPath.Properties("OtherMobile").Value = mobileother
            Else
                If svmobileother.Length = 0 Then
                    coMputerPath.Properties("OtherMobile").Clear()
                Else
                    coMputerPath.Properties("OtherMobile").Value = svmobileother
                End If
            End If
            coMputerPath.CommitChanges()
        End If
        If svfax <> tbFax.Text Then
            If tbFax.Text.Length = 0 Then
                coMputerPath.Properties("facsimileTelephoneNumber").Clear()
            Else
                coMputerPath.Properties("facsimileTelephoneNumber").Value = tbFax.Text
            End If
            coMputerPath.CommitChanges()
        End If
        ' Same split-and-store rule for the other fax numbers held in svfaxother.
        If svsvfaxother.ToUpper <> svfaxother.ToUpper Then
            Dim faxother = svfaxother.Split(",")
            If faxother.length > 1 Then
                coMputerPath.Properties("OtherfacsimileTelephoneNumber").Value = faxother
            Else
                If svfaxother.Length = 0 Then
                    coMputerPath.Properties("OtherfacsimileTelephoneNumber").Clear()
                Else
                    coMputerPath.Properties("OtherfacsimileTelephoneNumber").Value = svfaxother
                End If
            End If
            coMputerPath.CommitChanges()
        End If
        ' Same split rule for the other IP phone numbers. The single ipphone value below is a
        ' separate attribute with its own compare.
        If svsvipphoneother.ToUpper <> svipphoneother.ToUpper Then
            Dim ipother = svipphoneother.Split(",")
            If ipother.length > 1 Then
                coMputerPath.Properties("Otheripphone").Value = ipother
            Else
                If svipphoneother.Length = 0 Then
                    coMputerPath.Properties("Otheripphone").Clear()
                Else
                    coMputerPath.Properties("Otheripphone").Value = svipphoneother
                End If
            End If
            coMputerPath.CommitChanges()
        End If
        If svipphone <> tbIPPhone.Text Then
            If tbIPPhone.Text.Length = 0 Then
                coMputerPath.Properties("ipphone").Clear()
            Else
                coMputerPath.Properties("ipphone").Value = tbIPPhone.Text
            End If
            coMputerPath.CommitChanges()
        End If
        ' The "info" attribute holds the notes box text.
        If svnotes <> tbNotes.Text Then
            If tbNotes.Text.Length = 0 Then
                coMputerPath.Properties("info").Clear()
            Else
                coMputerPath.Properties("info").Value = tbNotes.Text
            End If
            coMputerPath.CommitChanges()
        End If
        ' There is no empty check here: whatever the country dropdown shows, including an empty
        ' string, is assigned directly to "co".
        If svcountry <> ddbcountry.Text Then
            coMputerPath.Properties("co").Value = ddbcountry.Text
            coMputerPath.CommitChanges()
        End If
        If svzipcode <> tbZipcode.Text Then
            If tbZipcode.Text.Length = 0 Then
                coMputerPath.Properties("postalCode").Clear()
            Else
                coMputerPath.Properties("postalCode").Value = tbZipcode.Text
            End If
            coMputerPath.CommitChanges()
        End If
        If svstate <> tbstate.Text Then
            If tbstate.Text.Length = 0 Then
                coMputerPath.Properties("st").Clear()
            Else
                coMputerPath.Properties("st").Value = tbstate.Text
            End If
            coMputerPath.CommitChanges()
        End If
        ' "l" is the locality (city) attribute and "st" above is the state; both follow the
        ' empty-clears rule.
        If svcity <> tbcity.Text Then
            If tbcity.Text.Length = 0 Then
                coMputerPath.Properties("l").Clear()
            Else
                coMputerPath.Properties("l").Value = tbcity.Text
            End If
            coMputerPath.CommitChanges()
        End If
        If svpobox <> tbpobox.Text Then
            If tbpobox.Text.Length = 0 Then
                coMputerPath.Properties("postOfficeBox").Clear()

            Else
                coMputerPath.Properties("postOfficeBox").Value = tbpobox.Text
            End If
            coMputerPath.CommitChanges()
        End If
        If svstreet <> tbStreet.Text Then
            If tbStreet.Text.Length = 0 Then
                coMputerPath.Properties("streetAddress").Clear()
            Else
                coMputerPath.Properties("streetAddress").Value = tbStreet.Text
            End If
            coMputerPath.CommitChanges()
        End If
        ' The pre-Windows 2000 logon name in tbUlnprew2k is assigned with no empty check, so
        ' clearing the box assigns an empty value to sAMAccountName.
        If svSamAccountName <> tbUlnprew2k.Text Then
            coMputerPath.Properties("sAMAccountName").Value = tbUlnprew2k.Text
            coMputerPath.CommitChanges()
        End If

        ' The principal name is rebuilt as the login box text followed directly by cmbuln.Text,
        ' with nothing inserted between them, so the combo text must carry the separator. For
        ' example, "jdoe" plus a combo text of "@" and a suffix gives "jdoe@" followed by that
        ' suffix.
        If svLoginName <> tbuserloginname.Text Then
            Try
                ' Reading the current userPrincipalName through the ADSI Get method only acts as a
                ' gate. When it holds an "@" the new name is written; when Get throws, as it does
                ' for an attribute with no value, the Catch below writes the name anyway.
                Dim logininfo As String = coMputerPath.Invoke("Get", New Object() {"userPrincipalName"})
                Dim itpos As Integer = InStr(logininfo, "@")
                ' InStr is 1-based and returns 0 when "@" is absent, so an existing name without
                ' "@" leaves the attribute unchanged.
                If itpos > 0 Then
                    Dim strname As String = tbuserloginname.Text + cmbuln.Text
                    coMputerPath.Properties("userPrincipalName").Value = strname
                    coMputerPath.CommitChanges()
                End If
            Catch ex As Exception
                ' The same value as in the Try branch is written when the read fails, for example
                ' for a user that has no principal name yet.
                Dim strname As String = tbuserloginname.Text + cmbuln.Text
                coMputerPath.Properties("userPrincipalName").Value = strname
                coMputerPath.CommitChanges()
            End Try
        End If
        ' LoginComputers is a class field, not a control. It is compared case-insensitively and
        ' written as one string, and an empty value clears the attribute.
        If svLoginComputers.ToUpper <> LoginComputers.ToUpper Then
            If LoginComputers.Length = 0 Then
                coMputerPath.Properties("userWorkStations").Clear()
            Else
                coMputerPath.Properties("userWorkStations").Value = LoginComputers
            End If
            coMputerPath.CommitChanges()
        End If
        ' Any change in the locked-out checkbox, in either direction, writes 0 to lockoutTime,
        ' which is the value that releases a lockout; nothing here sets a lockout.
        If svAcctLocked <> cbaccountlockedout.Checked Then
            coMputerPath.Properties("lockoutTime").Value = 0
            coMputerPath.CommitChanges()
        End If
        ' Checklist items are addressed by position. Index 1 goes through
        ' SetUserCannotChangePassword rather than an attribute write, and indices 2 to 9 map to
        ' the userAccountControl flags named in the blocks below. Reordering the list items
        ' changes which setting each box controls.
        If svUserCantChangePassword <> clbAccountOptions.GetItemChecked(1) Then
            SetUserCannotChangePassword(TheUserName, clbAccountOptions.GetItemChecked(1))
        End If
        ' Index 0, with the direction taken from the saved value. If it was True, the box is now
        ' cleared and pwdLastSet gets -1, which the directory stores as the current time. If it
        ' was False, the box is now checked and 0 is written, which requires a password change at
        ' next logon.
        If svUserMustChangePassword <> clbAccountOptions.GetItemChecked(0) Then
            Try
                If svUserMustChangePassword = True Then
                    coMputerPath.Properties("pwdLastSet").Value = -1
                Else
                    Dim holderstr As Object = 0
                    coMputerPath.Properties("pwdLastSet").Value = holderstr
                End If
                coMputerPath.CommitChanges()
            Catch excp As Exception
                MsgBox("Set Must Change Password Failed " & excp.Message)
            End Try
        End If
        If svPasswordNeverExpires <> clbAccountOptions.GetItemChecked(2) Then
            ' Each flag block reads userAccountControl fresh, so flags committed by the previous
            ' block are kept rather than overwritten with a stale value. Trace with a read value
            ' of &H200 and a flag of &H10000: Or gives &H10200, and And Not on &H10200 gives back
            ' &H200. On &H200, And Not leaves the value unchanged.
            Dim usrAccountCon As Integer = coMputerPath.Invoke("Get", New Object() {"userAccountControl"})
            If clbAccountOptions.GetItemChecked(2) Then
                usrAccountCon = usrAccountCon Or ADS_UF_DONT_EXPIRE_PASSWD
            Else
                ' And Not clears the flag whether or not it is set in the value just read.
                usrAccountCon = usrAccountCon And Not ADS_UF_DONT_EXPIRE_PASSWD
            End If
            ' Put goes into this same entry's ADSI property cache, so the CommitChanges right
            ' after it sends the new flags.
            coMputerPath.Invoke("Put", New Object() {"userAccountControl", usrAccountCon})
            coMputerPath.CommitChanges()
        End If
        ' Item 3, same read-modify-write with ADS_UF_ENCRYPTED_TEXT_PASSWORD_ALLOWED.
        If svStorePasswordUE <> clbAccountOptions.GetItemChecked(3) Then
            Dim usrAccountCon As Integer = coMputerPath.Invoke("Get", New Object() {"userAccountControl"})
            If clbAccountOptions.GetItemChecked(3) Then
                usrAccountCon = usrAccountCon Or ADS_UF_ENCRYPTED_TEXT_PASSWORD_ALLOWED
            Else
                usrAccountCon = usrAccountCon And Not ADS_UF_ENCRYPTED_TEXT_PASSWORD_ALLOWED
            End If
            coMputerPath.Invoke("Put", New Object() {"userAccountControl", usrAccountCon})
            coMputerPath.CommitChanges()
        End If
        ' Item 4 toggles ADS_UF_ACCOUNTDISABLE: checked sets the bit and unchecked clears it.
        If svUserAccountDisabled <> clbAccountOptions.GetItemChecked(4) Then
            Dim usrAccountCon As Integer = coMputerPath.Invoke("Get", New Object() {"userAccountControl"})
            If clbAccountOptions.GetItemChecked(4) Then
                usrAccountCon = usrAccountCon Or ADS_UF_ACCOUNTDISABLE
            Else
                usrAccountCon = usrAccountCon And Not ADS_UF_ACCOUNTDISABLE
            End If
            coMputerPath.Invoke("Put", New Object() {"userAccountControl", usrAccountCon})
            coMputerPath.CommitChanges()
        End If
        ' Item 5, same pattern with SMARTCARD_REQUIRED.
        If svSmartCardreq <> clbAccountOptions.GetItemChecked(5) Then
            Dim usrAccountCon As Integer = coMputerPath.Invoke("Get", New Object() {"userAccountControl"})
            If clbAccountOptions.GetItemChecked(5) Then
                usrAccountCon = usrAccountCon Or SMARTCARD_REQUIRED
            Else
                usrAccountCon = usrAccountCon And Not SMARTCARD_REQUIRED
            End If
            coMputerPath.Invoke("Put", New Object() {"userAccountControl", usrAccountCon})
            coMputerPath.CommitChanges()
        End If
        ' Item 6, same pattern with TRUSTED_FOR_DELEGATION.
        If svAccounttrd <> clbAccountOptions.GetItemChecked(6) Then
            Dim usrAccountCon As Integer = coMputerPath.Invoke("Get", New Object() {"userAccountControl"})
            If clbAccountOptions.GetItemChecked(6) Then
                usrAccountCon = usrAccountCon Or TRUSTED_FOR_DELEGATION
            Else
                usrAccountCon = usrAccountCon And Not TRUSTED_FOR_DELEGATION
            End If
            coMputerPath.Invoke("Put", New Object() {"userAccountControl", usrAccountCon})
            coMputerPath.CommitChanges()
        End If
        ' Item 7, same pattern with NOT_DELEGATED.
        If svAccountsens <> clbAccountOptions.GetItemChecked(7) Then
            Dim usrAccountCon As Integer = coMputerPath.Invoke("Get", New Object() {"userAccountControl"})
            If clbAccountOptions.GetItemChecked(7) Then
                usrAccountCon = usrAccountCon Or NOT_DELEGATED
            Else
                usrAccountCon = usrAccountCon And Not NOT_DELEGATED
            End If
            coMputerPath.Invoke("Put", New Object() {"userAccountControl", usrAccountCon})
            coMputerPath.CommitChanges()
        End If
        ' Item 8, same pattern with USE_DES_KEY_ONLY.
        If svUseDESencrypt <> clbAccountOptions.GetItemChecked(8) Then
            Dim usrAccountCon As Integer = coMputerPath.Invoke("Get", New Object() {"userAccountControl"})
            If clbAccountOptions.GetItemChecked(8) Then
                usrAccountCon = usrAccountCon Or USE_DES_KEY_ONLY
            Else
                usrAccountCon = usrAccountCon And Not USE_DES_KEY_ONLY
            End If
            coMputerPath.Invoke("Put", New Object() {"userAccountControl", usrAccountCon})
            coMputerPath.CommitChanges()
        End If
        ' Item 9, DONT_REQ_PREAUTH. This is the last flag block, so the value it commits carries
        ' every flag change made above.
        If svKerbPreNOTRQ <> clbAccountOptions.GetItemChecked(9) Then
            Dim usrAccountCon As Integer = coMputerPath.Invoke("Get", New Object() {"userAccountControl"})
            If clbAccountOptions.GetItemChecked(9) Then
                usrAccountCon = usrAccountCon Or DONT_REQ_PREAUTH
            Else
                usrAccountCon = usrAccountCon And Not DONT_REQ_PREAUTH
            End If
            coMputerPath.Invoke("Put", New Object() {"userAccountControl", usrAccountCon})
            coMputerPath.CommitChanges()
        End If
        ' Expiry is written only when svExpireChanged was raised elsewhere. The flag is lowered
        ' first, so the next call skips this block unless it is raised again. If neither radio
        ' button is checked, nothing is written.
        If svExpireChanged = True Then
            svExpireChanged = False
            If rbNeverExpires.Checked = True Then
                ' 0 is one of the values the directory treats as never expiring.
                coMputerPath.Properties("accountExpires").Value = 0
                coMputerPath.CommitChanges()
            ElseIf rbExpireson.Checked = True Then
                Dim fecha1 As String
                Dim myFilteTime1, myFilteTime2 As Long
                Dim cdatedate As Date
                fecha1 = tbexpireson.Text
                ' DateTime.Parse uses the current culture's date format and throws on text it
                ' cannot read; this block has no Try.
                cdatedate = DateTime.Parse(fecha1)
                ' The parsed date is moved forward two days before conversion, so a date D in the
                ' box becomes midnight of D plus two days.
                cdatedate = DateAdd(DateInterval.Day, 2.0#, cdatedate)
                ' ToFileTimeUtc gives 100-nanosecond ticks since 1601, the same scale that
                ' accountExpires uses.
                myFilteTime1 = cdatedate.ToFileTimeUtc
                myFilteTime2 = myFilteTime1
                ' The 64-bit expiry is handed over as an ActiveDs.LargeInteger, with separate
                ' 32-bit HighPart and LowPart.
                Dim iADsLargeInteger As ActiveDs.LargeInteger = New ActiveDs.LargeIntegerClass
                ' Shifting right by 32 bits leaves the upper half; for file times of present-day
                ' dates this fits in an Int32, so CInt does not overflow.
                iADsLargeInteger.HighPart = CInt(myFilteTime1 >> 32)
                ' Shifting left and then arithmetically right by 32 keeps the low 32 bits,
                ' sign-extended, so the result always fits an Int32. Trace: low bits &H80000000
                ' become &H8000000000000000 after the left shift and -2147483648 after the right
                ' shift. Convert.ToInt32 accepts that value, where the unsigned 2147483648 would
                ' overflow.
                myFilteTime2 <<= 32
                myFilteTime2 >>= 32
                iADsLargeInteger.LowPart = Convert.ToInt32(myFilteTime2)
                coMputerPath.Properties("accountExpires").Value = iADsLargeInteger
                coMputerPath.CommitChanges()
            End If
        End If
        '*************************** End Domain User Property Change Code ***************************

        Mustaddtogroup = False
        ' Group handling is wrapped so that a failure while reading the list or comparing shows
        ' one message and leaves Mustaddtogroup as it was at that moment.
        Try
            Try
                ' CurrentGroups is reset to an empty array first. If reading the list view fails,
                ' it holds only the tags read so far, and the inner Catch swallows the error.
                CurrentGroups = New String() {}
                Dim ListItemCounter As Integer
                Dim totalitemcount As Integer = ListView1.Items.Count
                For ListItemCounter = 0 To totalitemcount - 1
                    ReDim Preserve CurrentGroups(ListItemCounter)
                    CurrentGroups(ListItemCounter) = CStr(ListView1.Items.Item(ListItemCounter).Tag)
                Next
            Catch exp As Exception
            End Try
            ' Different counts mean a change. With equal counts, every current group is looked up
            ' case-insensitively among the saved ones. Trace: saved {A, B} and current {b, a}
            ' match, while saved {A, B} and current {A, C} differ because C is not found.
            If SavedGroups.Length <> CurrentGroups.Length Then
                Mustaddtogroup = True
            Else
                Dim copycounter As Integer
                For copycounter = 0 To CurrentGroups.Length - 1
                    Dim foundit As Boolean = False
                    Dim origcounter As Integer
                    For origcounter = 0 To SavedGroups.Length - 1
                        If CurrentGroups(copycounter).ToUpper = SavedGroups(origcounter).ToUpper Then
                            foundit = True
                        End If
                    Next
                    If foundit = False Then
                        Mustaddtogroup = True
                        Exit For
                    End If
                Next
            End If
        Catch exp As Exception
            MsgBox("Error processing Groups.  Comparison failed")
        End Try
        ' The add pass and the remove pass each have their own Try. A failed add still lets
        ' removals run, and whatever a failed pass already committed stays in place.
        If Mustaddtogroup = True Then
            Try
                Dim addcounter As Integer
                Dim neededgrouping As Integer = 0
                Dim requiredgroups() As String
                ' Collects the current groups that are absent from SavedGroups. requiredgroups
                ' stays Nothing when there are none, which the Is Nothing check below relies on.
                For addcounter = 0 To CurrentGroups.Length - 1
                    Dim foundit As Boolean = False
                    Dim omrcounter As Integer
                    For omrcounter = 0 To SavedGroups.Length - 1
                        If CurrentGroups(addcounter).ToUpper = SavedGroups(omrcounter).ToUpper Then
                            foundit = True
                        End If
                    Next
                    If foundit = False Then
                        ReDim Preserve requiredgroups(neededgrouping)
                        requiredgroups(neededgrouping) = CurrentGroups(addcounter)
                        neededgrouping = neededgrouping + 1
                    End If
                Next
                If Not requiredgroups Is Nothing Then
                    Dim trmcounter As Integer
                    For trmcounter = 0 To requiredgroups.Length - 1
                        Dim ldapGroup As New System.DirectoryServices.DirectoryEntry("LDAP://" & requiredgroups(trmcounter))
                        ldapGroup.Properties("member").Add(TheUserName)
                        ldapGroup.CommitChanges()
                    Next
                End If
            Catch exp As Exception
                MsgBox(" Error adding Group Membership " & exp.Message)
            End Try
            Try
                Dim removecounter As Integer
                Dim requiredremove() As String
                Dim removedgrouping As Integer = 0
                ' Mirror of the add pass: saved groups with no case-insensitive match in
                ' CurrentGroups are collected, and the user is removed from each one.
                For removecounter = 0 To SavedGroups.Length - 1
                    Dim foundit As Boolean = False
                    Dim redcounter As Integer
                    For redcounter = 0 To CurrentGroups.Length - 1
                        If SavedGroups(removecounter).ToUpper = CurrentGroups(redcounter).ToUpper Then
                            foundit = True
                        End If
                    Next
                    If foundit = False Then
                        ReDim Preserve requiredremove(removedgrouping)
                        requiredremove(removedgrouping) = SavedGroups(removecounter)
                        removedgrouping = removedgrouping + 1
                    End If
                Next
                If Not requiredremove Is Nothing Then
                    Dim trmcounter As Integer
                    For trmcounter = 0 To requiredremove.Length - 1
                        Dim ldapGroup As New System.DirectoryServices.DirectoryEntry("LDAP://" & requiredremove(trmcounter))
                        ' Remove takes out the member value equal to TheUserName, then the group
                        ' entry is committed on its own.
                        ldapGroup.Properties("member").Remove(TheUserName)
                        ldapGroup.CommitChanges()
                    Next
                End If
            Catch exp As Exception
                MsgBox(" Error removing Group Membership " & exp.Message)
            End Try
            ' SavedGroups takes the current list only after both passes, even partly failed ones,
            ' so the next call diffs against it. Both names then refer to the same array until
            ' CurrentGroups is replaced at the start of the next call.
            SavedGroups = CurrentGroups
        End If
        ' The primary group is written through a separate entry bound to TheUserName. saveGroupRid
        ' is updated only after a successful commit, so a failed write is tried again on the next
        ' call.
        If currentGroupRid <> saveGroupRid Then
            Try
                Dim userentry As New System.DirectoryServices.DirectoryEntry("LDAP://" & TheUserName)
                userentry.Properties("primaryGroupID").Value = currentGroupRid
                userentry.CommitChanges()
                saveGroupRid = currentGroupRid
            Catch excp As Exception
                MsgBox("Error setting primary Group." & excp.Message)
            End Try
        End If
        ' The profile path follows the empty-clears rule but has its own Try and message.
        If tbprofilepath.Text <> svProfile Then
            Try
                If tbprofilepath.Text.Length = 0 Then
                    coMputerPath.Properties("profilePath").Clear()
                Else
                    coMputerPath.Properties("profilePath").Value = tbprofilepath.Text
                End If
                coMputerPath.CommitChanges()
            Catch excp As Exception
                MsgBox("Error setting profile path")
            End Try
        End If
        ' scriptPath is assigned directly, without an empty check.
        If tbloginscript.Text <> svLgnScript Then
            Try
                coMputerPath.Properties("scriptPath").Value = tbloginscript.Text
                coMputerPath.CommitChanges()
            Catch excp As Exception
                MsgBox("Error setting LoginScript")
            End Try
        End If
        'set verify id to user account
        Try
            Dim verifyID As String
            ' verifyID is the state the form now shows: the tbvc text when rbvc is selected,
            ' otherwise empty. It is compared with svCheckVerifyID.
            If rbvc.Checked = True Then
                verifyID = tbvc.Text
            Else
                verifyID = String.Empty
            End If
            If verifyID <> svCheckVerifyID Then
                If rbvc.Checked = True Then
                    ' With rbvc selected, both the active and the saved calling-station attributes
                    ' receive the tbvc text.
                    coMputerPath.Properties("msNPCallingStationID").Value = tbvc.Text
                    coMputerPath.Properties("msNPSavedCallingStationID").Value = tbvc.Text
                    coMputerPath.CommitChanges()
                Else
                    ' With rbvc not selected, the active attribute is set to Nothing while the
                    ' saved attribute still receives the tbvc text.
                    coMputerPath.Properties("msNPCallingStationID").Value = Nothing
                    coMputerPath.Properties("msNPSavedCallingStationID").Value = tbvc.Text
                    coMputerPath.CommitChanges()
                End If
            End If
        Catch ex As Exception
            ' Errors in this block go only to the log through ZAddtolog; no message is shown.
            ZAddtolog("Error Setting MsNPCallingStationID")
        End Try
        Try
            'modify local Path
            If cblocalpath.Checked = True Then
                ' The local home folder path is written only while cblocalpath is checked and its
                ' text differs from svHomePath.
                If svHomePath <> tblocalpath.Text Then
                    coMputerPath.Properties("homeDirectory").Value = tblocalpath.Text
                    coMputerPath.CommitChanges()
                End If
            End If

        Catch exp As Exception
            MsgBox("Error setting LocalPath:" & exp.Message)
        End Try
        ' The drive letter and network path of the home folder are handled only when rbconnect is
        ' selected.
        If rbconnect.Checked = True Then
            Try
                If svHomeDrive.ToUpper <> cbhdd.Text Then
                    Dim myholderstr As String
                    myholderstr = cbhdd.Text
                    coMputerPath.Properties("homeDrive").Value = myholderstr
                    coMputerPath.CommitChanges()
                End If
                ' When the network path changed, homeDirectory and homeDrive are set and committed
                ' together. Otherwise the local-path condition is checked again, and that branch
                ' writes the same value the block above may already have committed.
                If svHomePath <> cbconnect.Text Then
                    coMputerPath.Properties("homeDirectory").Value = cbconnect.Text
                    coMputerPath.Properties("homeDrive").Value = cbhdd.Text
                    coMputerPath.CommitChanges()
                Else
                    If cblocalpath.Checked = True Then
                        If svHomePath <> tblocalpath.Text Then
                            coMputerPath.Properties("homeDirectory").Value = tblocalpath.Text
                            coMputerPath.CommitChanges()
                        End If
                    End If
                End If
            Catch exp As Exception
                MsgBox("Unable to set Home Directory")
            End Try
        End If
        ' Terminal Services settings go through WTSD's shared setters, addressed by the name
        ' tsa.GetDomDCName returns for flatname and by ShortUserName. Each call's result is
        ' assigned to rslt and is not examined afterward.
        If ShowTermServTabs = True Then
            Dim tsa As New WTSD
            Dim tsdata(1) As String
            tsdata(0) = tsa.GetDomDCName(flatname)
            tsdata(1) = ShortUserName
            Dim rslt As Integer
            Dim tempi As Integer

            ' These string settings are compared case-insensitively, so a change of letter case
            ' alone is not written.
            If tsInitialProgram.ToUpper <> tbInitprogram.Text.ToUpper Then
                rslt = WTSD.SetTSProfileString(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigInitialProgram, tbInitprogram.Text)
            End If
            If tsUserWorkingDir.ToUpper <> tbStartIn.Text.ToUpper Then
                rslt = WTSD.SetTSProfileString(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigWorkingDirectory, tbStartIn.Text)
            End If
            ' The inherit setting is the inverse of the checkbox: cbsp checked sends 0, and
            ' cleared sends 1.
            If tsInheritInitialProgram <> cbsp.Checked Then
                If cbsp.Checked = True Then
                    tempi = 0
                Else
                    tempi = 1
                End If
                rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfiginherititinitialProgram, tempi)
            End If
            ' cbtsallow maps directly: checked sends 1, and cleared sends 0.
            If tsAllowLoginTermServer <> cbtsallow.Checked Then
                Dim tempb As Integer
                If cbtsallow.Checked = True Then
                    tempb = 1
                Else
                    tempb = 0
                End If
                rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigAllowLogonTermalServer, tempb)
            End If
            ' The dropdown text goes through GetDateToInt, and its result is compared as text with
            ' the saved value. It is then turned into an Integer with Val, which reads leading
            ' digits and gives 0 when there are none.
            If tsTimeoutsettingsDisconnections.ToUpper <> GetDateToInt(ddbeds.Text.ToUpper) Then
                Dim tempdiscon As Integer
                tempdiscon = CInt(Val(GetDateToInt(ddbeds.Text.ToUpper)))
                rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigTimeoutSettingsDisconnections, tempdiscon)
            End If
            ' Same conversion and compare for the connection limit, and for the idle limit below.
            If tsTimeoutSettingsConnections.ToUpper <> GetDateToInt(ddbasl.Text.ToUpper) Then
                Dim tempconnect As Integer
                tempconnect = CInt(Val(GetDateToInt(ddbasl.Text.ToUpper)))
                rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigTimeOUtSettingsConnections, tempconnect)
            End If
            If tsTimeoutsettingsIdle.ToUpper <> GetDateToInt(ddbisl.Text.ToUpper) Then
                Dim tempi3 As Integer
                tempi3 = CInt(Val(GetDateToInt(ddbisl.Text.ToUpper)))
                rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigTimeoutSettingsidle, tempi3)
            End If
            If tsProfilepath.ToUpper <> tbtsprof.Text.ToUpper Then
                rslt = WTSD.SetTSProfileString(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserCOnfigTerminalServerProfilePath, tbtsprof.Text)
            End If
            ' With rbtslp selected, the local path tbtslp is used and tsRemoteHomeDir is lowered.
            ' Otherwise the connected path tbtscp is written together with the drive from
            ' ddbtsdrive.
            If rbtslp.Checked = True Then
                If tsRemoteHomeDir = True Then
                    tsRemoteHomeDir = False
                End If
                If tbtslp.Text.ToUpper <> tsHomedir.ToUpper Then
                    rslt = WTSD.SetTSProfileString(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDir, tbtslp.Text)
                End If
            Else
                If tbtscp.Text.ToUpper <> tsHomedir.ToUpper Then
                    If tsRemoteHomeDir = False Then
                        tsRemoteHomeDir = False
                    End If
                    rslt = WTSD.SetTSProfileString(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDir, tbtscp.Text)
                    rslt = WTSD.SetTSProfileString(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDirDrive, ddbtsdrive.Text)
                End If
            End If
            ' The drive is written again whenever it differs from the saved drive, whichever path
            ' option was chosen above.
            If tsHomedirDR.ToUpper <> ddbtsdrive.Text.ToUpper Then
                rslt = WTSD.SetTSProfileString(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDirDrive, ddbtsdrive.Text)
            End If
            Dim setBroken As Boolean
            setBroken = False
            ' sdfs checked sends 0 and cleared sends 1, and only when the saved broken-connection
            ' value differs.
            If sdfs.Checked = True Then
                If tsBrokenTimeoutConnections <> 0 Then
                    setBroken = True
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigBrokenTimeoutSettings, 0)
                End If
            Else
                If tsBrokenTimeoutConnections <> 1 Then
                    setBroken = True
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigBrokenTimeoutSettings, 1)
                End If
            End If
            Dim setReconnect As Boolean = False
            ' rbfac selected sends 0 and any other choice sends 1, again only when the saved value
            ' differs.
            If rbfac.Checked = True Then
                If tsReconnectSettings <> 0 Then
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigReconnnectSettings, 0)
                    setReconnect = True
                End If
            Else
                If tsReconnectSettings <> 1 Then
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigReconnnectSettings, 1)
                End If
            End If
            ' And binds tighter than Or in VB, so this reads (saved 0 and now checked) or (saved 1
            ' and now cleared). A write happens only when the state flips, and a saved value other
            ' than 0 or 1 never triggers one.
            If tsconnectClientDrives = 0 And cbConnectCD.Checked = True Or tsconnectClientDrives = 1 And cbConnectCD.Checked = False Then
                If cbConnectCD.Checked = True Then
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientDrives, 1)
                Else
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientDrives, 0)
                End If
            End If
            ' Same flip test for client printers.
            If tsconnectClientPrinters = 0 And cbclientprinters.Checked = True Or tsconnectClientPrinters = 1 And cbclientprinters.Checked = False Then
                If cbclientprinters.Checked = True Then
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientPrinters, 1)
                Else
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientPrinters, 0)
                End If
            End If
            ' Same flip test for the default client printer.
            If tsDefaultClientPrinter = 0 And cbdefaultclientprinter.Checked = True Or tsDefaultClientPrinter = 1 And cbdefaultclientprinter.Checked = False Then
                If cbdefaultclientprinter.Checked = True Then
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientDefaultPrinters, 1)
                Else
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientDefaultPrinters, 0)
                End If
            End If
            '/////////////////////////////////////////////////////////////////////////////////
            'begin set dial in permissions
            'determine what is going on
            Dim madechange As Boolean
            madechange = False
            Dim tempprev As Integer
            Dim tempdia As Integer
            Dim tempphone As String
            tempprev = 0
            tempdia = 0
            tempphone = tbac.Text
            ' For dial-in, tempdia becomes 1 when rbca is selected. The dial-in privilege bit is
            ' added only when tempdia is 0 and rbdia is selected.
            If rbca.Checked = True Then
                tempdia = 1
            End If
            If tempdia = 0 Then
                If rbdia.Checked = True Then
                    tempprev = tempprev Or RASPRIV_DialinPrivilege
                End If
            End If
            ' The callback choice adds one of three bits. With rbdia and rbnc selected and rbca
            ' not, tempprev is RASPRIV_DialinPrivilege Or RASPRIV_NoCallback, and tempdia is 0.
            If rbnc.Checked = True Then
                tempprev = tempprev Or RASPRIV_NoCallback
            End If
            If rbac.Checked = True Then
                tempprev = tempprev Or RASPRIV_AdminSetCallback
            End If
            If rbsc.Checked = True Then
                tempprev = tempprev Or RASPRIV_CallerSetCallback
            End If

            ' A change in the privilege bits, in the second value or in the callback number
            ' (compared case-insensitively) marks the dial-in settings for writing, and all three
            ' are sent together.
            If tempprev <> DialOutAccess1 Or tempdia <> dialoutaccess2 Or tempphone.ToUpper <> DialoutNumber.ToUpper Then
                madechange = True
            End If
            If madechange = True Then
                Dim tmpras As DomUserMod.RAS_USER_1
                ' CByte throws an OverflowException if the combined bits exceed 255.
                tmpras.bfPrivilege = CByte(tempprev)
                tmpras.bfPrivilege2 = CByte(tempdia)
                tmpras.szphonenumber = tempphone
                Dim result As Integer
                ' LoUserMod.loSetDialInPerms takes the same server and user name pair as the
                ' Terminal Services calls; its result is not examined.
                result = LoUserMod.loSetDialInPerms(tsdata(0), tsdata(1), tmpras)
            End If
            'end set dial in permissions
            '/////////////////////////////////////////////////////////////////////////////////////////////
            Dim setcurrentvalue As Integer
            ' Shadowing is encoded from three controls. With cbenrc on and rbvus selected, the
            ' value is 4 without cbrequp and 3 with it. With cbenrc on and rbis selected, it is 2
            ' without cbrequp and 1 with it. With cbenrc off it is 0, and if cbenrc is on but
            ' neither radio is selected, the variable keeps its initial 0.
            If cbenrc.Checked = True And cbrequp.Checked = False And rbvus.Checked = True Then
                setcurrentvalue = 4
            ElseIf cbenrc.Checked = True And cbrequp.Checked = True And rbvus.Checked = True Then
                setcurrentvalue = 3
            ElseIf cbenrc.Checked = True And cbrequp.Checked = False And rbis.Checked = True Then
                setcurrentvalue = 2
            ElseIf cbenrc.Checked = True And cbrequp.Checked = True And rbis.Checked = True Then
                setcurrentvalue = 1
            ElseIf cbenrc.Checked = False Then
                setcurrentvalue = 0
            End If
            ' The chain below repeats the same mapping to choose the value to send, falling
            ' through to 0 for any combination not listed.
            If svtsClientShadowSettings <> setcurrentvalue Then
                Dim tempset As Integer
                If cbenrc.Checked = True And cbrequp.Checked = True And rbvus.Checked = True Then
                    tempset = 3
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigShadowingSettings, tempset)
                ElseIf cbenrc.Checked = True And cbrequp.Checked = False And rbvus.Checked = True Then
                    tempset = 4
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigShadowingSettings, tempset)
                ElseIf cbenrc.Checked = True And cbrequp.Checked = False And rbis.Checked = True Then
                    tempset = 2
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigShadowingSettings, tempset)
                ElseIf cbenrc.Checked = True And cbrequp.Checked = True And rbis.Checked = True Then
                    tempset = 1
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigShadowingSettings, tempset)
                Else
                    tempset = 0
                    rslt = WTSD.SetTSProfileInt(tsdata(0), tsdata(1), WTSD.WTS_CONFIG_CLASS.WTSUserConfigShadowingSettings, tempset)
                End If
            End If
        End If
        ' The change is recorded only after every step above has run.
        ZAddtoChangelog("User " & DomUserMod.DomUserToModify & " modified.")
        ' Called only after all writes have run; an exception escaping an unguarded block above
        ' skips this call.
        SaveCurrentSettings()
        MouseNormal()
    End Sub
#End Region
End Class
