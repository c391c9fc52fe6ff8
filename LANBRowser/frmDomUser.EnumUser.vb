' Loads one directory user into this properties form, starting from the distinguished name in
' DomUserMod.DomUserToModify. EnumUser first splits that name into the form-level fields
' TheDomName, TheUserName, ShortUserName and flatname. It then binds a DirectoryEntry to the
' passed path and copies attributes into text boxes, the clbAccountOptions checklist and radio
' buttons. Most reads sit in their own Try, so a missing attribute blanks or skips only its own
' control. It then reads dial-in permissions through LoUserMod.loGetDialInPerms2 and, when
' DomUserMod.ShowTermServTabs is set, the terminal-services profile values. It ends with
' SaveCurrentSettings once every control is filled.
Imports System.DirectoryServices
Imports LANBRowser.GLobals
Imports LANBRowser.WTSD


Partial Public Class frmDomUser
    Inherits Form

    Private Sub EnumUser(ByVal TheDevorDomain As String)

        ' Filled by the RAS lookup near the end of the method. Its privilege bits drive the
        ' dial-in and callback radio buttons.
        Dim RasInfo As DomUserMod.RAS_USER_1

        Dim TheDomName2 As String

        TheDomName2 = TheDevorDomain

        ' InStr is 1-based, so it returns 1 only when the string starts with the two backslashes.
        ' Mid from position 3 then drops them, and a length past the end is clipped: "\\DC1"
        ' becomes "DC1".
        If InStr(TheDevorDomain, "\\") = 1 Then
            TheDomName2 = Mid(TheDevorDomain, 3, Len(TheDevorDomain))

        Else
            TheDomName2 = TheDevorDomain

        End If

        'determine if we have been passed a user by searching for a "DC="
        Dim CnPos As Integer
        Dim CommaPos As Integer
        Dim path As String
        path = "LDAP://" & TheDomName2
        Try

            ' The test is case-insensitive because of ToUpper. Any string containing "DC=" is
            ' accepted as a distinguished name; anything else shows a message and returns before
            ' any directory access.
            CnPos = InStr(DomUserMod.DomUserToModify.ToUpper, "DC=")
            If CnPos > 0 Then
                ' These form-level fields are read later by the UPN fallback, NewGroups2, the RAS
                ' lookup and the terminal-services lookup. They must be set before the second Try
                ' runs.
                TheDomName = FixDomName(DomUserMod.DomUserToModify)
                TheUserName = DomUserMod.DomUserToModify

                ' Takes the first component and drops its first three characters. For "CN=Jane
                ' Doe,OU=Staff,DC=corp,DC=local" the first Mid gives "CN=Jane Doe" and the second
                ' gives "Jane Doe". With no comma, ShortUserName keeps whatever value it already
                ' held.
                CommaPos = InStr(TheUserName, ",")
                If CommaPos > 0 Then
                    ShortUserName = Mid(TheUserName, 1, CommaPos - 1)
                    ShortUserName = Mid(ShortUserName, 4)
                End If

                flatname = GetFLatName(TheDomName)

            Else
                'the user name wasn't passed in
                MsgBox("msgUsrGBadFormat:Unable to access user " & DomUserMod.DomUserToModify)
                ' Returning here leaves every control exactly as it was before the call.
                Exit Sub

            End If
        Catch ex As System.Exception
            ' Also reached when DomUserToModify is Nothing, because calling ToUpper on Nothing
            ' throws.
            MsgBox("msgUsrBadFormat: Unable to access user " & DomUserMod.DomUserToModify)
            Exit Sub
        End Try

        ' Declared outside the Try so the Finally block can dispose it on every exit from that
        ' Try.
        Dim DirectEntry As DirectoryEntry
        Dim svinitials As String
        Dim homenumberother As Object
        Dim pagerother As Object
        Dim mobileother As Object
        Dim faxother As Object
        Dim ipphoneother As Object
        Dim homedrive As String
        Dim homedir As String
        Dim vcinteger As Object
        Dim vcstring As Object
        Dim ulnpos As Integer
        Dim myWtsd As WTSD
        Try
            ' Constructing a DirectoryEntry does not contact the server. The bind happens on the
            ' first Invoke, so a bad path first fails on the "Name" read.
            DirectEntry = New DirectoryEntry(path)


            ' This read has no Try of its own. If it fails, the outer Catch shows a single message
            ' and none of the other fields are loaded.
            lbAccount.Text = DirectEntry.Invoke("Get", New Object() {"Name"})


            'Get the root domain name, used as a user principal name suffix
            Try
                Dim domainTree As DirectoryEntry
                Dim str As String
                ' Derives the UPN suffix from the forest root. "DC=corp,DC=local" is uppercased,
                ' each "DC=" becomes ".", giving ".CORP,.LOCAL". Removing the commas gives
                ' ".CORP.LOCAL", and Mid from 2 plus the "@" gives "@CORP.LOCAL". On failure
                ' DomainRootDSE keeps its previous value.
                domainTree = New DirectoryEntry("LDAP://rootDSE")
                str = domainTree.Properties("RootDomainNamingContext").Value
                domainTree.Dispose()
                str = str.ToUpper.Replace("DC=", ".")
                str = str.Replace(",", "")
                DomainRootDSE = "@" & Mid(str, 2, str.Length)

            Catch ex As Exception

            End Try

            Try
                ' Get throws when an attribute has no value. Each Catch below blanks its control,
                ' so text from a previously loaded user does not linger.
                tbFirstname.Text = DirectEntry.Invoke("Get", New Object() {"givenName"})
            Catch ex As Exception
                tbFirstname.Text = String.Empty
            End Try

            Try
                svinitials = DirectEntry.Invoke("Get", New Object() {"initials"})
                tbInitials.Text = svinitials
            Catch ex As Exception
                tbInitials.Text = ""
            End Try

            Try
                tblastname.Text = DirectEntry.Invoke("Get", New Object() {"sn"})
            Catch ex As Exception
                tblastname.Text = String.Empty
            End Try

            Try
                tbdescription.Text = DirectEntry.Invoke("Get", New Object() {"description"})
            Catch ex As Exception
                tbdescription.Text = ""
            End Try

            Try
                tbdisplayname.Text = DirectEntry.Invoke("Get", New Object() {"displayName"})
            Catch ex As Exception
                tbdisplayname.Text = ""
            End Try

            Try
                tboffice.Text = DirectEntry.Invoke("Get", New Object() {"physicalDeliveryOfficeName"})
            Catch ex As Exception
                tboffice.Text = ""
            End Try

            Try
                tbtelephone.Text = DirectEntry.Invoke("Get", New Object() {"telePhoneNumber"})
            Catch ex As Exception
                tbtelephone.Text = ""
            End Try

            Try
                tbemail.Text = DirectEntry.Invoke("Get", New Object() {"mail"})
            Catch ex As Exception
                tbemail.Text = ""
            End Try
            Try
                tbwebpage.Text = DirectEntry.Invoke("Get", New Object() {"wWWHomePage"})
            Catch ex As Exception
                tbwebpage.Text = String.Empty
            End Try

            Try
                tbhomenumber.Text = DirectEntry.Invoke("Get", New Object() {"homePhone"})
            Catch ex As Exception
                tbhomenumber.Text = String.Empty
            End Try

            Try
                ' For a multi-valued attribute, Get returns a String when there is one value and
                ' an array when there are several. That is why VarType is checked before looping.
                homenumberother = DirectEntry.Invoke("Get", New Object() {"OtherHomephone"})
                svhomenumberother = String.Empty
                If Not homenumberother Is Nothing Then
                    If Not VarType(homenumberother) = VariantType.String Then
                        ' The values are joined with a trailing comma, which Mid then trims. For
                        ' example {"555-1","555-2"} becomes "555-1,555-2," and then "555-1,555-2".
                        For Each str2 As String In homenumberother
                            svhomenumberother += str2 & ","
                        Next
                        svhomenumberother = Mid(svhomenumberother, 1, svhomenumberother.Length - 1)
                    Else
                        svhomenumberother = CType(homenumberother, String)
                    End If
                End If
                ' The sv and svsv fields both receive the same joined string. On any failure, both
                ' are set to empty.
                svsvhomenumberother = svhomenumberother
            Catch ex As Exception
                svhomenumberother = String.Empty
                svsvhomenumberother = svhomenumberother
            End Try


            Try
                tbPager.Text = DirectEntry.Invoke("Get", New Object() {"pager"})
            Catch ex As Exception
                tbPager.Text = String.Empty
            End Try
            Try
                ' Same single-value-or-array flattening as OtherHomephone, stored in svpagerother
                ' and svsvpagerother.
                pagerother = DirectEntry.Invoke("Get", New Object() {"OtherPager"})
                svpagerother = String.Empty
                If Not pagerother Is Nothing Then
                    If Not VarType(pagerother) = VariantType.String Then
                        For Each str2 As String In pagerother
                            svpagerother += str2 & ","
                        Next
                        svpagerother = Mid(svpagerother, 1, svpagerother.Length - 1)
                    Else
                        svpagerother = CType(pagerother, String)
                    End If
                End If
                svsvpagerother = svpagerother
            Catch ex As Exception
                svpagerother = String.Empty
                svsvpagerother = svpagerother
            End Try
            Try
                tbMobile.Text = DirectEntry.Invoke("get", New Object() {"mobile"})
            Catch ex As Exception
                tbMobile.Text = String.Empty
            End Try
            Try
                ' Same flattening, stored in svmobileother and svsvmobileother.
                mobileother = DirectEntry.Invoke("get", New Object() {"Othermobile"})
                svmobileother = String.Empty
                If Not mobileother Is Nothing Then
                    If Not VarType(mobileother) = VariantType.String Then
                        For Each str2 As String In mobileother
                            svmobileother += str2 & ","
                        Next
                        svmobileother = Mid(svmobileother, 1, svmobileother.Length - 1)
                    Else
                        svmobileother = CType(mobileother, String)
                    End If
                End If
                svsvmobileother = svmobileother
            Catch ex As Exception
                svmobileother = String.Empty
                svsvmobileother = svmobileother
            End Try


            Try
                tbFax.Text = DirectEntry.Invoke("get", New Object() {"facsimileTelephoneNumber"})
            Catch ex As Exception
                tbFax.Text = String.Empty
            End Try


            Try
                ' Same flattening, stored in svfaxother and svsvfaxother.
                faxother = DirectEntry.Invoke("get", New Object() {"OtherfacsimileTelephoneNumber"})
                svfaxother = String.Empty
                If Not faxother Is Nothing Then
                    If Not VarType(faxother) = VariantType.String Then
                        For Each str2 As String In faxother
                            svfaxother += str2 & ","
                        Next
                        svfaxother = Mid(svfaxother, 1, svfaxother.Length - 1)
                    Else
                        svfaxother = CType(faxother, String)
                    End If
                End If
                svsvfaxother = svfaxother
            Catch ex As Exception
                svfaxother = String.Empty
                svsvfaxother = svfaxother
            End Try


            Try
                tbIPPhone.Text = DirectEntry.Invoke("Get", New Object() {"ipphone"})
            Catch ex As Exception
                tbIPPhone.Text = String.Empty
            End Try

            Try
                ' Same flattening, stored in svipphoneother and svsvipphoneother.
                ipphoneother = DirectEntry.Invoke("Get", New Object() {"Otheripphone"})
                svipphoneother = String.Empty
                If Not ipphoneother Is Nothing Then
                    If Not VarType(ipphoneother) = VariantType.String Then
                        For Each str2 As String In ipphoneother
                            svipphoneother += str2 & ","
                        Next
                        svipphoneother = Mid(svipphoneother, 1, svipphoneother.Length - 1)
                    Else
                        svipphoneother = CType(ipphoneother, String)
                    End If
                End If
                svsvipphoneother = svipphoneother
            Catch ex As Exception
                svipphoneother = String.Empty
                svsvipphoneother = svipphoneother
            End Try

            Try
                tbNotes.Text = DirectEntry.Invoke("Get", New Object() {"info"})
            Catch ex As Exception
                tbNotes.Text = String.Empty
            End Try

            Try
                ddbcountry.Text = DirectEntry.Invoke("Get", New Object() {"co"})
                ' The dropdown is disabled only when a country value was read. When the attribute
                ' is missing, its Enabled state is left unchanged.
                ddbcountry.Enabled = False
            Catch ex As Exception
                ddbcountry.Text = String.Empty
            End Try


            Try
                tbZipcode.Text = DirectEntry.Invoke("Get", New Object() {"postalCode"})
            Catch ex As Exception
                tbZipcode.Text = String.Empty
            End Try



            Try
                tbstate.Text = DirectEntry.Invoke("Get", New Object() {"st"})
            Catch ex As Exception
                tbstate.Text = String.Empty
            End Try


            Try
                tbcity.Text = DirectEntry.Invoke("Get", New Object() {"l"})
            Catch ex As Exception
                tbcity.Text = String.Empty
            End Try

            Try
                tbpobox.Text = DirectEntry.Invoke("Get", New Object() {"postOfficeBox"})
            Catch ex As Exception
                tbpobox.Text = String.Empty
            End Try

            Try
                tbStreet.Text = DirectEntry.Invoke("Get", New Object() {"streetAddress"})
            Catch ex As Exception
                tbStreet.Text = String.Empty
            End Try


            'Determine what the User Principal Name is
            Try
                'clear out the cmb box
                cmbuln.Items.Clear()


                'Get the userprincipalname from the Directory Entry
                Dim fullname As String
                fullname = DirectEntry.Invoke("Get", New Object() {"userPrincipalName"})
                ulnpos = InStr(fullname, "@")
                'need to check that the user actually HAS a userprincipal name value set
                If fullname.Length > 0 Then
                    If ulnpos > 0 Then
                        tbuserloginname.Text = Mid(fullname, 1, ulnpos - 1)
                        cmbuln.Items.Add(Mid(fullname, ulnpos))
                        cmbuln.Text = Mid(fullname, ulnpos)
                        If Not DomainRootDSE.ToUpper = cmbuln.Text.ToUpper Then
                            cmbuln.Items.Add(DomainRootDSE)
                        End If
                    End If

                End If

            Catch ex As Exception
                ' An unset userPrincipalName makes Get throw. In that case the suffix list offers
                ' "@" plus TheDomName, and the root suffix if it differs.
                cmbuln.Items.Add("@" & TheDomName)
                cmbuln.Text = "@" & TheDomName
                If Not DomainRootDSE.ToUpper = cmbuln.Text.ToUpper Then
                    cmbuln.Items.Add(DomainRootDSE)
                End If
            End Try


            'Populate the old user Logon Name Box

            Try
                tbUlnprew2k.Text = DirectEntry.Invoke("Get", New Object() {"sAMAccountName"})
                ' Kept for the name choice before the RAS lookup. When the read fails, the box
                ' shows "N/A" but svSamAccountName keeps its earlier value.
                svSamAccountName = tbUlnprew2k.Text
            Catch ex As Exception
                tbUlnprew2k.Text = "N/A"
            End Try

            'show the pre-Windows 2000 domain name
            Try
                Ulogonnameprew2k.Text = flatname
            Catch ex As Exception
                Ulogonnameprew2k.Text = "N/A"
            End Try


            'the user must change the password at next logon if it was never set
            Try
                Dim domentry3 As DirectoryEntry
                Dim pwdlastset As ActiveDs.LargeInteger
                domentry3 = New DirectoryEntry("LDAP://" & TheDomName)
                domentry3.Dispose()

                ' The 64-bit value is rebuilt from its two 32-bit halves. Only an exact zero
                ' checks item 0.
                pwdlastset = DirectEntry.Invoke("Get", New Object() {"pwdLastSet"})
                If (pwdlastset.HighPart * (2 ^ 32) + pwdlastset.LowPart) = 0 Then
                    clbAccountOptions.SetItemChecked(0, True)

                Else
                    clbAccountOptions.SetItemChecked(0, False)
                End If

            Catch ex As Exception

            End Try

            Try

                ' UserFlags is a form field. If this read fails it keeps its prior value, and the
                ' flag tests below still use it.
                UserFlags = DirectEntry.Invoke("Get", New Object() {"userAccountControl"})

            Catch ex As Exception

            End Try
            'Determine if they are allowed to change their own password
            Try
                Dim sd1 As ActiveDs.SecurityDescriptor

                sd1 = DirectEntry.Invoke("Get", New Object() {"ntSecurityDescriptor"})
                Dim dacl As ActiveDs.IADsAccessControlList
                Dim ace As ActiveDs.IADsAccessControlEntry
                Dim aceobjtype2 As String
                Dim aceobjtype As String
                Dim PO2000 As Boolean
                Dim PO3 As Boolean
                PO2000 = False
                PO3 = False

                ' Walks the discretionary ACL looking for object ACEs whose object type matches
                ' PASSWORD_GUID. It records whether a deny ACE exists for each of the two
                ' trustees.
                dacl = CType(sd1.DiscretionaryAcl, ActiveDs.IADsAccessControlList)

                For Each ace In dacl
                    aceobjtype = ace.ObjectType
                    ' ObjectType is Nothing on ACEs without an object type. Checking for that
                    ' first avoids calling ToUpper on Nothing.
                    If Not aceobjtype Is Nothing Then
                        aceobjtype2 = ace.ObjectType.ToUpper
                        If aceobjtype2 = PASSWORD_GUID Then
                            ' Trustee names are compared as exact strings.
                            If ace.Trustee = "Everyone" And ace.AceType = ADS_ACETYPE_ACCESS_DENIED_OBJECT Then
                                PO2000 = True
                            End If
                            If ace.Trustee = "NT AUTHORITY\SELF" And ace.AceType = ADS_ACETYPE_ACCESS_DENIED_OBJECT Then
                                PO3 = True

                            End If


                        End If

                    End If
                Next


                If PO3 And PO2000 Then
                    'if the deny permission exists for Everyone and Self the user cannot change the password

                    clbAccountOptions.SetItemChecked(1, True)

                Else
                    ' A deny ACE for only one of the two trustees leaves item 1 cleared.
                    clbAccountOptions.SetItemChecked(1, False)
                End If


            Catch ex As Exception

            End Try

            'Determine if the password expires and set the account option accordingly

            Try
                ' Each test masks one bit of UserFlags, and any nonzero result checks the item.
                ' Items 2 through 9 follow the order of these tests, so the order of the checklist
                ' entries must match.
                If (UserFlags And ADS_UF_DONT_EXPIRE_PASSWD) <> 0 Then
                    clbAccountOptions.SetItemChecked(2, True)
                Else
                    clbAccountOptions.SetItemChecked(2, False)
                End If

            Catch ex As Exception

            End Try

            'read the remaining account options from the user account control flags

            If (UserFlags And ADS_UF_ENCRYPTED_TEXT_PASSWORD_ALLOWED) <> 0 Then
                ' These tests have no Try of their own. They rely on the outer Try, so an
                ' exception here skips everything after it, including SaveCurrentSettings.
                clbAccountOptions.SetItemChecked(3, True)
            Else
                clbAccountOptions.SetItemChecked(3, False)
            End If


            If (UserFlags And ADS_UF_ACCOUNTDISABLE) <> 0 Then
                clbAccountOptions.SetItemChecked(4, True)
            Else
                clbAccountOptions.SetItemChecked(4, False)
            End If

            If (UserFlags And SMARTCARD_REQUIRED) <> 0 Then
                clbAccountOptions.SetItemChecked(5, True)
            Else
                clbAccountOptions.SetItemChecked(5, False)
            End If

            If (UserFlags And TRUSTED_FOR_DELEGATION) <> 0 Then
                clbAccountOptions.SetItemChecked(6, True)
            Else
                clbAccountOptions.SetItemChecked(6, False)
            End If

            If (UserFlags And NOT_DELEGATED) <> 0 Then
                clbAccountOptions.SetItemChecked(7, True)
            Else
                clbAccountOptions.SetItemChecked(7, False)
            End If

            If (UserFlags And USE_DES_KEY_ONLY) <> 0 Then
                clbAccountOptions.SetItemChecked(8, True)
            Else
                clbAccountOptions.SetItemChecked(8, False)
            End If


            If (UserFlags And DONT_REQ_PREAUTH) <> 0 Then
                clbAccountOptions.SetItemChecked(9, True)
            Else
                clbAccountOptions.SetItemChecked(9, False)
            End If


            'Read the lockout status for the user

            Dim tt As ActiveDs.LargeInteger
            Try
                Dim largeint As Long


                tt = DirectEntry.Invoke("Get", New Object() {"lockoutTime"})

                ' Masking with &HFFFFFFFFL treats the signed low half as unsigned. High 0 and Low
                ' -1 give 4294967295, not -1. Any positive result means the account is locked out.
                largeint = tt.HighPart * (2 ^ 32) + (tt.LowPart And &HFFFFFFFFL)


                If largeint > 0 Then
                    ' The lockout box is enabled only while the account is locked. Otherwise it is
                    ' cleared and disabled.
                    cbaccountlockedout.Checked = True
                    cbaccountlockedout.Enabled = True
                Else
                    cbaccountlockedout.Checked = False
                    cbaccountlockedout.Enabled = False
                End If
            Catch ex As Exception

            End Try

            'Read the account expiration for the user

            Dim largeInt3 As ActiveDs.LargeInteger
            Dim highpart2 As Long
            Dim lowpart2 As Long
            Dim Ltint3 As Long
            Try
                'When does account Expire
                largeInt3 = DirectEntry.Properties("accountExpires").Value
                highpart2 = largeInt3.HighPart
                lowpart2 = largeInt3.LowPart

                ' A zero value, or a low half of all ones as in the largest 64-bit value, is shown
                ' as never expiring. Any other value selects a specific expiry date.
                If (highpart2 = 0 And lowpart2 = 0) Or lowpart2 = -1 Then
                    rbNeverExpires.Checked = True
                Else
                    rbExpireson.Checked = True

                    Ltint3 = largeInt3.HighPart * (2 ^ 32) + (largeInt3.LowPart And &HFFFFFFFFL)

                    Dim timedt As Date
                    Dim timedt3 As Date
                    Dim arr() As String
                    ' The raw value is converted from file time as UTC. One day is subtracted
                    ' before conversion to local time, so the date shown is the day before the
                    ' stored instant.
                    timedt = DateTime.FromFileTimeUtc(Ltint3)
                    Dim datestr As String

                    timedt = DateAdd(DateInterval.Day, -1, timedt)

                    timedt3 = TimeZone.CurrentTimeZone.ToLocalTime(timedt)

                    ' Builds month/day/year and then left-pads each single-digit part with "0".
                    ' Month 3 and day 7 become "03" and "07", while the four-digit year is
                    ' unchanged.
                    datestr = timedt3.Month.ToString & "/" & timedt3.Day.ToString & "/" & timedt3.Year.ToString

                    arr = datestr.Split("/")
                    Dim q As Integer
                    For q = 0 To arr.Length - 1
                        If arr(q).Length < 2 Then
                            arr(q) = "0" & arr(q)
                        End If
                    Next

                    datestr = arr(0) & "/" & arr(1) & "/" & arr(2)

                    Dim timestyle As Integer


                    timestyle = InStr(datestr, " ")
                    If timestyle > 0 Then
                        tbexpireson.Text = Mid(datestr, 1, timestyle - 1)
                    Else
                        tbexpireson.Text = datestr
                    End If
                End If
            Catch ex As Exception

            End Try

            'find out what the logon hours are

            Dim logonHrs(21) As Byte

            Try
                logonHrs = DirectEntry.Properties("logonHours").Value


            Catch ex As Exception

            End Try


            Try
                LoginComputers = DirectEntry.Properties("userWorkstations").Value()
                ' An unset userWorkstations returns Nothing, which is normalized to an empty
                ' string so later string use does not meet Nothing.
                If LoginComputers Is Nothing Then
                    LoginComputers = String.Empty

                End If
            Catch ex As Exception
                LoginComputers = String.Empty
            End Try


            Try
                Dim dtlastlogin As DateTime

                Dim lastlogonint As ActiveDs.LargeInteger = DirectEntry.Properties("lastLogon").Value
                ' CLng keeps the multiplication in Long, and the mask makes the low half unsigned.
                ' FromFileTime converts the result to local time before it is shown as text.
                dtlastlogin = DateTime.FromFileTime(CLng(lastlogonint.HighPart) * 4294967296L + (lastlogonint.LowPart And &HFFFFFFFFL))
                lbLastLogin.Text = dtlastlogin
            Catch ex As Exception
                lbLastLogin.Text = emptystring

            End Try

            Try

                ' Any failure, including an unset attribute, leaves the label set to emptystring.
                lblastlogoff.Text = "Last Logoff was " & DirectEntry.Invoke("Get", New Object() {"LastLogoff"})

            Catch ex As Exception
                lblastlogoff.Text = emptystring
            End Try

            Try
                lbLastfailedlogin.Text = "Last Failed Login was " & DirectEntry.Invoke("Get", New Object() {"badPasswordTime"})
            Catch ex As Exception
                lbLastfailedlogin.Text = emptystring
            End Try

            'Get the login script
            Try
                tbloginscript.Text = DirectEntry.Invoke("Get", New Object() {"scriptPath"})
            Catch ex As Exception
                tbloginscript.Text = emptystring
            End Try


            'Find out what the home drive is (home drive)
            Try

                ' When homeDrive is unset, Value is Nothing and the drive text is empty, so
                ' homeDirectory goes to the local-path field. With a drive letter, it goes to the
                ' connect field. If the HomeDirectory read throws, only the drive box is cleared.
                homedrive = DirectEntry.Properties("homeDrive").Value
                cbhdd.Text = homedrive

                homedir = DirectEntry.Invoke("Get", New Object() {"HomeDirectory"})
                If Len(cbhdd.Text) = 0 Then
                    tblocalpath.Text = homedir
                    cblocalpath.Checked = True
                Else
                    cbconnect.Text = homedir
                    rbconnect.Checked = True
                End If

            Catch ex As Exception
                cbhdd.Text = ""

            End Try
            'read the profile path


            Try
                tbprofilepath.Text = DirectEntry.Invoke("Get", New Object() {"ProfilePath"})
            Catch ex As Exception
                tbprofilepath.Text = emptystring
            End Try

            'get the login script again

            Try
                tbloginscript.Text = DirectEntry.Invoke("Get", New Object() {"scriptpath"})
            Catch ex As Exception
                tbloginscript.Text = emptystring
            End Try

            Try
                ' Receives the short name and the full distinguished name parsed at the start. Any
                ' failure here is ignored and loading continues.
                NewGroups2(ShortUserName, TheUserName)
            Catch ex As Exception

            End Try


            'read the verify caller-id setting


            Try

                ' A value in msNPCallingStationID turns verify caller-ID on and shows that value.
                ' Otherwise the option is off and the saved value is shown if it is non-empty. A
                ' Nothing saved value throws on Length, which clears rbvc and disables tbvc.
                vcinteger = DirectEntry.Properties("msNPCallingStationID").Value
                vcstring = DirectEntry.Properties("msNPSavedCallingStationID").Value
                If vcinteger Is Nothing Then
                    rbvc.Checked = False
                    Dim tempvcstring As String
                    tempvcstring = CType(vcstring, String)
                    If tempvcstring.Length > 0 Then
                        tbvc.Text = vcstring
                    End If
                Else
                    rbvc.Checked = True
                    tbvc.Text = vcinteger

                End If
            Catch ex As Exception
                rbvc.Checked = False
                tbvc.Enabled = False

            End Try
            Dim ulnprew2kstring As String

            ' svSamAccountName must not be Nothing here, or ToUpper throws into the outer Catch.
            ' Unless it equals the full distinguished name ignoring case, it becomes the account
            ' name for the RAS and terminal-services lookups.
            If svSamAccountName.ToUpper <> TheUserName.ToUpper Then
                ulnprew2kstring = svSamAccountName

            Else
                ulnprew2kstring = ShortUserName
            End If


            ' The privilege words and the callback number are copied into form fields as well as
            ' used for the radio buttons below.
            RasInfo = LoUserMod.loGetDialInPerms2(TheDomName, ulnprew2kstring)
            DialOutAccess1 = RasInfo.bfPrivilege
            dialoutaccess2 = RasInfo.bfPrivilege2
            DialoutNumber = RasInfo.szphonenumber


            'Set the radio buttons for remote permission
            'Always want to either an always callback number checked

            If (RasInfo.bfPrivilege2 And 1) <> 0 Then
                ' The low bit of bfPrivilege2 selects rbca regardless of bfPrivilege. Only when
                ' that bit is clear does the dial-in bit choose between rbdia and rbdid.
                rbca.Checked = True
            Else
                If (RasInfo.bfPrivilege And RASPRIV_DialinPrivilege) <> 0 Then
                    rbdia.Checked = True
                Else
                    rbdid.Checked = True
                End If
            End If

            ' The callback bits are tested in a fixed order: caller-set, then admin-set, then
            ' none. The number box is editable only for admin-set callback. If no bit matches, the
            ' raw value is logged and the callback radios are left unchanged.
            If (RasInfo.bfPrivilege And RASPRIV_CallerSetCallback) <> 0 Then
                rbsc.Checked = True
                tbac.Enabled = False
                tbac.Text = RasInfo.szphonenumber
            ElseIf (RasInfo.bfPrivilege And RASPRIV_AdminSetCallback) <> 0 Then
                rbac.Checked = True
                tbac.Enabled = True
                tbac.Text = RasInfo.szphonenumber
            ElseIf (RasInfo.bfPrivilege And RASPRIV_NoCallback) <> 0 Then
                rbnc.Checked = True
                tbac.Enabled = False
            Else
                ZAddtolog("Error BfPrivilege = " & RasInfo.bfPrivilege.ToString)
            End If

            'don't do the term server stuff if we can't see the ts tabs
            If DomUserMod.ShowTermServTabs Then

                myWtsd = New WTSD()
                Dim domcname As String

                ' The name returned for flatname is passed as the server to every
                ' terminal-services profile query below.
                domcname = myWtsd.GetDomDCName(flatname)

                'Get the RDP stuff

                Dim rdpinitstring As String
                Dim rdpstartinstring As String
                Dim rdpprog As Integer


                ' Only these first three queries are guarded. On failure the message is shown and
                ' the locals stay Nothing or 0, so both boxes come out blank and cbsp gets
                ' checked.
                Try
                    rdpinitstring = GetTSProfileString(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigInitialProgram)
                    rdpstartinstring = GetTSProfileString(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigWorkingDirectory)
                    rdpprog = GetTSProfileWord(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfiginherititinitialProgram)
                Catch ex As Exception
                    MsgBox("GetTSProfileStringError:Unable to get TSProfileString")
                End Try

                tbInitprogram.Text = rdpinitstring
                tbStartIn.Text = rdpstartinstring

                ' A value of 1 clears cbsp. Any other value, including 0 after a failed read,
                ' checks it.
                If rdpprog = 1 Then
                    cbsp.Checked = False
                Else
                    cbsp.Checked = True
                End If

                'Determine if logon to the terminal server is allowed
                rdpprog = GetTSProfileWord(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigAllowLogonTermalServer)

                If rdpprog = 0 Then
                    cbtsallow.Checked = False
                Else
                    cbtsallow.Checked = True
                End If

                Dim timeoutsettingsds As Integer
                Dim timeoutsettingscs As Integer
                Dim timeoutsettingsis As Integer


                timeoutsettingsds = GetTSProfileWord(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigTimeoutSettingsDisconnections)
                timeoutsettingscs = GetTSProfileWord(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigTimeOUtSettingsConnections)
                timeoutsettingsis = GetTSProfileWord(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigTimeoutSettingsidle)

                ' Each timeout word is passed to GetIntToDate as its decimal string form.
                ddbeds.Text = GetIntToDate(timeoutsettingsds.ToString)
                ddbasl.Text = GetIntToDate(timeoutsettingscs.ToString)
                ddbisl.Text = GetIntToDate(timeoutsettingsis.ToString)

                Dim ts As String
                Dim tshd As String
                Dim hmedstdrv As String
                Dim hmedstint As Integer

                ts = GetTSProfileString(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserCOnfigTerminalServerProfilePath)
                tbtsprof.Text = ts

                tshd = GetTSProfileString(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDir)
                hmedstdrv = GetTSProfileString(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDirDrive)

                ddbtsdrive.Text = hmedstdrv

                hmedstint = GetTSProfileWord(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerRemoteHomeDir)

                ' Any "\\" in the home directory selects the connect option, and a Nothing value
                ' counts as having none. For connect, a missing drive defaults to "Z:".
                ' tsRemoteHomeDir records which branch was taken.
                If InStr(tshd, "\\") = 0 Then
                    rbtslp.Checked = True
                    tbtslp.Text = tshd
                    tbtscp.Enabled = False
                    tsRemoteHomeDir = False
                Else
                    rbtscn.Checked = True
                    tbtscp.Text = tshd
                    If hmedstdrv.Length = 0 Then
                        hmedstdrv = "Z:"
                        ddbtsdrive.Text = hmedstdrv
                    End If
                    tbtslp.Enabled = False
                    tsRemoteHomeDir = True
                End If


                Dim bts As Integer

                bts = GetTSProfileWord(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigBrokenTimeoutSettings)

                ' Zero selects sdfs and any other value selects ses. The reconnect setting below
                ' maps 0 to rbfac the same way.
                If bts = 0 Then
                    sdfs.Checked = True
                Else
                    ses.Checked = True

                End If

                'read the reconnect setting

                Dim rts As Integer

                rts = GetTSProfileWord(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigReconnnectSettings)

                If rts = 0 Then
                    rbfac.Checked = True
                Else
                    foc.Checked = True
                End If

                Dim ccds As Integer

                ccds = GetTSProfileWord(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientDrives)


                ' Only an exact 1 checks the box. The printer and default-printer words below
                ' follow the same rule.
                If ccds = 1 Then
                    cbConnectCD.Checked = True
                Else
                    cbConnectCD.Checked = False
                End If

                'Client Printers

                Dim ccp As Integer

                ccp = GetTSProfileWord(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientPrinters)

                If ccp = 1 Then
                    cbclientprinters.Checked = True
                Else
                    cbclientprinters.Checked = False
                End If


                'Get Client Default Printer Property

                Dim dcp As Integer
                dcp = GetTSProfileWord(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientDefaultPrinters)

                If dcp = 1 Then
                    cbdefaultclientprinter.Checked = True
                Else
                    cbdefaultclientprinter.Checked = False
                End If

                Dim tscssrss As Integer

                tscssrss = GetTSProfileWord(domcname, ulnprew2kstring, WTSD.WTS_CONFIG_CLASS.WTSUserConfigShadowingSettings)
                'read settings

                tsClientShadowSettings = tscssrss

                ' The raw word is also kept in tsClientShadowSettings. Values outside 0 to 4
                ' change no control. Case 0 clears only cbenrc and leaves cbrequp and both radio
                ' buttons as they were.
                Select Case tscssrss

                    Case 0

                        cbenrc.Checked = False

                    Case 1
                        cbenrc.Checked = True
                        cbrequp.Checked = True
                        rbis.Checked = True
                    Case 2
                        cbenrc.Checked = True


                        cbrequp.Checked = False
                        rbis.Checked = True
                    Case 3


                        cbenrc.Checked = True
                        cbrequp.Checked = True
                        rbvus.Checked = True

                    Case 4

                        cbenrc.Checked = True

                        cbrequp.Checked = False

                        rbvus.Checked = True

                End Select


            End If

            ' Runs only when nothing above reached the outer Catch. It runs whether or not the
            ' terminal-services tabs are shown.
            SaveCurrentSettings()


        Catch ex As Exception

            ' Controls filled before the failure keep their new values. Those after it keep
            ' whatever they held before this call.
            MsgBox("Unable to get properties of " & DomUserMod.DomUserToModify)

        Finally
            ' DirectEntry is Nothing when the constructor threw, hence the check before Dispose.
            If DirectEntry IsNot Nothing Then DirectEntry.Dispose()
        End Try

    End Sub

End Class
