' Writes a local account's edited settings from this form back to the account, then records the
' form's values as the new baseline. WriteCurrentSettings binds the user through the ADSI WinNT
' provider and compares each control against a field saved by SaveCurrentSettings. It writes only
' what differs: account properties through Put or property setters plus SetInfo, dial-in
' permissions through LoUserMod.loSetDialInPerms, and Terminal Services values through WTS.
' GetDateToInt turns timeout text such as "1 day 2 hours" into milliseconds, and GetIntToDate
' turns milliseconds back into text. The remaining handlers remove the user from groups selected
' in ListView1.
Imports System.DirectoryServices
Imports System.Management

Partial Public Class frmLoUser
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each section checks its control against its baseline field and commits its own change with
    ''' SetInfo. A failure in one section shows a message box, and the sections after it still run.
    ''' </summary>
    Private Sub WriteCurrentSettings()
        Dim dn, dadm As Integer
        Dim userobj As ActiveDs.IADsUser
        ' Appending ",user" binds only an object of the user class. A failure to bind isn't caught
        ' here, so it leaves the method before anything is written.
        userobj = CType(GetObject("WinNT://" + GLobals.LoUserToModify + ",user"), ActiveDs.IADs)
        ' LoUserToModify is used as "computer/user". For "PC1/bob", sParts becomes "\\PC1" and
        ' "bob" after the next line. sParts(1) is read by the dial-in and Terminal Services calls,
        ' so those calls need the value to contain a slash.
        dim sParts() As String = GLobals.LoUserToModify.Split("/")
        ' The computer name gets a UNC-style "\\" prefix because it is passed as the server
        ' argument to loSetDialInPerms and the WTS calls.
        sParts(0) = "\\" & sParts(0)
        
        If Not tbfullname.Text = svFullname Then
            Try
                userobj.Put("FullName", tbfullname.Text)
                userobj.SetInfo()
            Catch e As Exception
                MsgBox("Error setting Fullname")
            End Try
        End If

        If Not tbdescription.Text = svDescription Then
            Try
                userobj.Put("Description", tbdescription.Text)
                userobj.SetInfo()
            Catch e As Exception
                MsgBox("Error setting description")
            End Try
        End If

        ' The extra Enabled test means a disabled checkbox is never written, even when its state
        ' differs from the baseline.
        If Not cbUserMustchangepwd.Checked = UMCP And cbUserMustchangepwd.Enabled = True Then
            Try
                dadm = userobj.Get("userFlags")
                If cbUserMustchangepwd.Checked = True Then
                    ' The must-change state is written through the PasswordExpired property as 1
                    ' or 0, not as a userFlags bit.
                    userobj.Put("PasswordExpired", 1)
                    userobj.SetInfo()
                Else
                    userobj.Put("PasswordExpired", 0)
                    userobj.SetInfo()
                End If
            Catch e As Exception
                MsgBox("Error setting Expired Password")
            End Try
        End If

        ' userFlags is read again just before it is changed, so flag bits committed by earlier
        ' sections' SetInfo calls are kept in the value written back.
        If Not cbUserCantChangePassword.Checked = UCCP And cbUserCantChangePassword.Enabled = True Then
            Try
                dadm = userobj.Get("userFlags")
                If cbUserCantChangePassword.Checked = True Then
                    ' Or sets the bit and leaves the other bits alone. For example, with userFlags
                    ' 513 and a bit value of 64, the result is 577. If the bit is already set, the
                    ' value stays the same.
                    dadm = dadm Or ADS_UF_PASSWD_CANT_CHANGE
                Else
                    ' And Not clears the bit whether or not it is set in the value just read.
                    dadm = dadm And Not ADS_UF_PASSWD_CANT_CHANGE
                End If
                userobj.Put("userFlags", dadm)
                userobj.SetInfo()
            Catch e As Exception
                MsgBox("Error setting Cant change password")
            End Try
        End If

        If Not cbpwnoexpire.Checked = UPNE And cbpwnoexpire.Enabled = True Then

            Try
                ' This is the same read-modify-write as above, except that dn keeps the value read
                ' and dadm holds the value to write.
                dn = userobj.Get("userFlags")
                If cbpwnoexpire.Checked = True Then
                    dadm = dn Or ADS_UF_DONT_EXPIRE_PASSWD
                Else
                    dadm = dn And Not ADS_UF_DONT_EXPIRE_PASSWD
                End If
                userobj.Put("userFlags", dadm)
                userobj.SetInfo()
            Catch e As Exception
                MsgBox("Error setting PW No Expire")
            End Try
        End If

        ' Unlike the password checkboxes, these two checkboxes are compared without checking
        ' whether they are enabled.
        If Not cbdisabled.Checked = UADIS Then
            Try
                If cbdisabled.Checked = True Then
                    userobj.AccountDisabled = True
                Else
                    userobj.AccountDisabled = False
                End If
                userobj.SetInfo()
            Catch e As Exception
                MsgBox("Error diabling user")
            End Try
        End If

        If Not cblocked.Checked = UALOCKEDOUT Then
            Try
                If cblocked.Checked = True Then
                    userobj.IsAccountLocked = True
                Else
                    userobj.IsAccountLocked = False
                End If
                userobj.SetInfo()
            Catch e As Exception
                MsgBox("Error Locking Account")
            End Try
        End If

        If Not tbprofilepath.Text = svProfile Then
            Try
                userobj.Profile = tbprofilepath.Text
                userobj.SetInfo()
            Catch e As Exception
                MsgBox("Error setting profile path")
            End Try
        End If

        If Not tbloginscript.Text = svLgnScript Then
            Try
                userobj.LoginScript = tbloginscript.Text
                userobj.SetInfo()
            Catch e As Exception
                MsgBox("Error setting LoginScript")
            End Try
        End If


        ' An error here shows a message, and the steps after it, the changelog entry and the
        ' new baseline still run.
        If cblocalpath.Checked = True Then
            If Not svHomePath = tblocalpath.Text Then
                Try
                    userobj.HomeDirectory = tblocalpath.Text
                    userobj.SetInfo()
                Catch e As Exception
                    MsgBox("Unable to set Home Directory")
                End Try

            End If
        End If

        ' One Try covers both the drive write and the path write, so a failure writing the drive
        ' skips the path. Only the saved drive is upper-cased before the comparison, so a
        ' lower-case entry in cbhdd always counts as a change.
        If rbconnect.Checked = True Then
            Try
                If Not svHomeDrive.ToUpper = cbhdd.Text Then
                    userobj.Put("HomeDirDrive", cbhdd.Text)
                    userobj.SetInfo()
                End If

                ' A changed connect path writes HomeDirectory and HomeDirDrive together in one
                ' SetInfo.
                If Not svHomePath = cbconnect.Text Then
                    userobj.HomeDirectory = cbconnect.Text
                    userobj.Put("HomeDirDrive", cbhdd.Text)
                    userobj.SetInfo()
                Else
                    ' This repeats the test made in the local-path block above. With both options
                    ' selected, the local path can be written a second time here.
                    If cblocalpath.Checked = True Then
                        If Not svHomePath = tblocalpath.Text Then
                            userobj.HomeDirectory = tblocalpath.Text
                            userobj.SetInfo()
                        End If
                    End If
                End If
            Catch e As Exception
                MsgBox("Unable to set Home Directory")
            End Try
        End If

        ' The dial-in settings are gathered into a privilege mask, a second flag and a callback
        ' number. All three are compared with the baseline that SaveCurrentSettings built from the
        ' same radio buttons.
        Dim booDialOutModified As Boolean
        Dim intdialoutperm As Integer
        Dim intdialoutpermbit2 As Integer
        Dim strdialoutnumber As String

        booDialOutModified = False
        intdialoutperm = 0
        intdialoutpermbit2 = 0
        strdialoutnumber = tbac.Text

        ' When rbca is checked, the second flag is 1, and the dial-in privilege bit below is not
        ' added to the mask.
        If rbca.Checked = True Then
            intdialoutpermbit2 = 1
        End If

        If intdialoutpermbit2 = 0 Then
            If rbdia.Checked = True Then intdialoutperm = intdialoutperm Or RASPRIV_DialinPrivilege
        End If

        ' The callback choices are ORed into the mask. For example, rbdia and rbac together give
        ' RASPRIV_DialinPrivilege Or RASPRIV_AdminSetCallback.
        If rbnc.Checked = True Then intdialoutperm = intdialoutperm Or RASPRIV_NoCallback
        If rbac.Checked = True Then intdialoutperm = intdialoutperm Or RASPRIV_AdminSetCallback
        If rbsc.Checked = True Then intdialoutperm = intdialoutperm Or RASPRIV_CallerSetCallback

        ' A difference in any of the three values writes all of them. The number is compared
        ' without regard to case.
        If Not intdialoutperm = DialOutAccess1 Then booDialOutModified = True
        If Not intdialoutpermbit2 = dialoutaccess2 Then booDialOutModified = True
        If Not strdialoutnumber.ToUpper = DialoutNumber.ToUpper Then booDialOutModified = True

        If booDialOutModified = True Then
            Dim buffer2 As DomUserMod.RAS_USER_1
            buffer2.bfPrivilege = intdialoutperm
            buffer2.bfPrivilege2 = intdialoutpermbit2
            buffer2.szphonenumber = strdialoutnumber

            Dim ret6 As Integer
            ' Using the earlier example, this call receives "\\PC1" and "bob".
            ret6 = LoUserMod.loSetDialInPerms(sParts(0), sParts(1), buffer2)

        End If
        Dim ret4 As Integer
        ' This block runs only while the Terminal Services tabs are shown. Text values are
        ' compared with the baseline without regard to case, and each differing value is written
        ' by its own SetTSProfile call.
        If DomUserMod.ShowTermServTabs = True Then


            Dim wtsp As WTS = New WTS()

            'set initial program
            If Not tsInitialProgram.ToUpper = tbInitprogram.Text.ToUpper Then
                ret4 = WTS.SetTSProfileString(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigInitialProgram, tbInitprogram.Text)
            End If

            'set starting directory
            If Not tsUserWorkingDir.ToUpper = tbStartIn.Text.ToUpper Then
                ret4 = WTS.SetTSProfileString(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigWorkingDirectory, tbStartIn.Text)
            End If

            'set inherit program
            Dim tmpsptsentry As Integer
            ' Checkbox states are written as 1 for checked and 0 for unchecked, because
            ' SetTSProfileInt takes an integer.
            If Not tsInheritInitialProgram = cbsp.Checked Then
                If cbsp.Checked = True Then
                    tmpsptsentry = 1
                Else : tmpsptsentry = 0
                End If

                ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfiginherititinitialProgram, tmpsptsentry)
            End If
            'set terminal service permissions
            Dim tmpTSPerm As Integer
            If Not tsAllowLoginTermServer = cbtsallow.Checked Then
                If cbtsallow.Checked = True Then
                    tmpTSPerm = 1
                Else : tmpTSPerm = 0
                End If

                ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigAllowLogonTermalServer, tmpTSPerm)
            End If

            'set tmeout settings/disconnections
            Dim tmptms As Integer
            ' The baseline already holds milliseconds as text, so the dropdown text is converted
            ' the same way before comparing. For example, "1 hours 30 minutes" gives "5400000",
            ' and Val makes it a number for the write.
            If Not tsTimeoutsettingsDisconnections.ToUpper = GetDateToInt(ddbeds.text.ToUpper) Then
                tmptms = Val(GetDateToInt(ddbeds.Text.ToUpper))
                ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigTimeoutSettingsDisconnections, tmptms)
            End If

            'set time out settings/connections
            Dim tmptmsc As Integer
            If Not tsTimeoutSettingsConnections.ToUpper = GetDateToInt(ddbasl.text.ToUpper) Then
                tmptmsc = Val(GetDateToInt(ddbasl.Text.ToUpper))
                ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigTimeOUtSettingsConnections, tmptmsc)
            End If

            'set timeout settings/idle
            Dim tmptmsi As Integer
            If Not tsTimeoutsettingsIdle.ToUpper = GetDateToInt(ddbisl.Text.ToUpper) Then
                tmptmsi = Val(GetDateToInt(ddbisl.Text.ToUpper))
                ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigTimeoutSettingsidle, tmptmsi)
            End If

            'set terminal service profile
            If Not tsProfilepath.ToUpper = tbtsprof.Text.ToUpper Then
                ret4 = WTS.SetTSProfileString(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserCOnfigTerminalServerProfilePath, tbtsprof.Text)
            End If

            'set home directory local path
            If rbtslp.Checked = True Then
                If tsRemoteHomeDir = True Then tsRemoteHomeDir = False
                If Not tbtslp.Text.ToUpper = tsHomedir.ToUpper Then
                    ret4 = WTS.SetTSProfileString(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDir, tbtslp.Text)
                End If
            Else

                If Not tbtscp.Text.ToUpper = tsHomedir.ToUpper Then
                    If tsRemoteHomeDir = False Then tsRemoteHomeDir = False
                    ret4 = WTS.SetTSProfileString(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDir, tbtscp.Text)
                    ret4 = WTS.SetTSProfileString(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDirDrive, ddbtsdrive.Text)
                End If
            End If

            ' The drive is also written on its own whenever it differs from the saved drive. The
            ' saved drive is "" when the local path was chosen.
            If Not tsHomedirDR.ToUpper = ddbtsdrive.Text.ToUpper Then
                ret4 = WTS.SetTSProfileString(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDirDrive, ddbtsdrive.Text)
            End If

            Dim booTimeoutModified As Boolean
            booTimeoutModified = False
            ' A checked sdfs is written as 0 and an unchecked one as 1. The value is written only
            ' when it differs from the saved value.
            If sdfs.Checked = True Then
                If Not tsBrokenTimeoutConnections = 0 Then
                    booTimeoutModified = True
                    ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigBrokenTimeoutSettings, 0)
                End If
            Else
                If Not tsBrokenTimeoutConnections = 1 Then
                    booTimeoutModified = True
                    ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigBrokenTimeoutSettings, 1)
                End If
            End If

            Dim booReconnectModified As Boolean
            booReconnectModified = False

            ' A checked rbfac is written as 0 and any other choice as 1.
            If rbfac.Checked = True Then
                If Not tsReconnectSettings = 0 Then
                    ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigReconnnectSettings, 0)
                    booReconnectModified = True
                End If
            Else
                If Not tsReconnectSettings = 1 Then ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigReconnnectSettings, 1)
            End If

            ' A write happens only when the baseline is 0 and the box is checked, or the baseline
            ' is 1 and the box is unchecked. Any other baseline value never triggers a write. The
            ' two printer blocks below follow the same pattern.
            If (tsconnectClientDrives = 0 And cbConnectCD.Checked = True) Or _
               (tsconnectClientDrives = 1 And cbConnectCD.Checked = False) Then
                If cbConnectCD.Checked = True Then
                    ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientDrives, 1)
                Else : ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientDrives, 0)
                End If
            End If

            If (tsconnectClientPrinters = 0 And cbclientprinters.Checked = True) Or _
               (tsconnectClientPrinters = 1 And cbclientprinters.Checked = False) Then
                If cbclientprinters.Checked = True Then
                    ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientPrinters, 1)
                Else : ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientPrinters, 0)
                End If
            End If
            If (tsDefaultClientPrinter = 0 And cbdefaultclientprinter.Checked = True) Or _
               (tsDefaultClientPrinter = 1 And cbdefaultclientprinter.Checked = False) Then
                If cbdefaultclientprinter.Checked = True Then
                    ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientDefaultPrinters, 1)
                Else : ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientDefaultPrinters, 0)
                End If
            End If

            ' Remote control is always written, with no baseline comparison. Enabled with view and
            ' notify gives 3, view without notify gives 4, interact without notify gives 2, and
            ' interact with notify gives 1. Every other combination gives 0, including enabled
            ' with neither radio button checked.
            Dim intTSRemoteControlSetting As Integer
            'Remote Control stuffs here:
            'lets check remote control settings
            If cbenrc.Checked = True And cbrequp.Checked = True And rbvus.Checked = True Then
                intTSRemoteControlSetting = 3
                ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigShadowingSettings, intTSRemoteControlSetting)
            ElseIf cbenrc.Checked = True And cbrequp.Checked = False And rbvus.Checked = True Then
                intTSRemoteControlSetting = 4
                ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigShadowingSettings, intTSRemoteControlSetting)
            ElseIf cbenrc.Checked = True And cbrequp.Checked = False And rbis.Checked = True Then
                intTSRemoteControlSetting = 2
                ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigShadowingSettings, intTSRemoteControlSetting)
            ElseIf cbenrc.Checked = True And cbrequp.Checked = True And rbis.Checked = True Then
                intTSRemoteControlSetting = 1
                ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigShadowingSettings, intTSRemoteControlSetting)
            Else
                intTSRemoteControlSetting = 0
                ret4 = WTS.SetTSProfileInt(sParts(0), sParts(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigShadowingSettings, intTSRemoteControlSetting)
            End If

        End If
        ' The changelog entry and the baseline refresh run even if some writes failed, so a failed
        ' value is not retried unless it is edited again.
        GLobals.ZAddtoChangelog("User " & GLobals.LoUserToModify & " modified.")
        ' Refreshing the baseline means an immediate second save finds nothing changed.
        SaveCurrentSettings()
    End Sub
    ''' <summary>
    ''' Turns a millisecond count into text for display. For example, "90000000" gives 1 day with
    ''' 3600000 left, so the result is "1 day 1 hours". Any remainder under a minute is dropped, so
    ''' 90000 gives "1 minute". A value under 60000, including 0, gives "Never". dval must be
    ''' numeric text, because it is converted implicitly in the comparisons and arithmetic.
    ''' </summary>
    Private Function GetIntToDate(ByVal dval As String) As String
        Dim tmpsecs, tmpdays, tmphrs, tmpmins As Long
        Dim tmpstr As String
        tmpsecs = Val(dval)
        If dval >= 86400000 Then
            tmpdays = Fix(dval / 86400000)
            dval = dval - (tmpdays * 86400000)
        End If
        If dval >= 3600000 Then
            tmphrs = Fix(dval / 3600000)
            dval = dval - (tmphrs * 3600000)
        End If
        If dval >= 60000 Then
            tmpmins = Fix(dval / 60000)
            dval = dval - (tmpmins * 60000)

        End If
        ' Units are always written as "day", "hours" and "minute", whatever the count.
        ' GetDateToInt accepts each of these forms, so whole-minute values convert back unchanged.
        If tmpdays > 0 Then tmpstr = tmpdays.ToString & " day "
        If tmphrs > 0 Then tmpstr = tmpstr & tmphrs.ToString & " hours "
        If tmpmins > 0 Then tmpstr = tmpstr & tmpmins.ToString & " minute"
        If tmpstr Is Nothing Then
            GetIntToDate = "Never"
        Else : GetIntToDate = tmpstr.Trim
        End If
    End Function
    ''' <summary>
    ''' Turns text such as "2 days 3 minutes" into milliseconds as a string: 172800000 + 180000
    ''' gives "172980000". Unknown unit words are ignored. An empty string splits into one empty
    ''' token, the loop doesn't run, and the result is "0".
    ''' </summary>
    Private Function GetDateToInt(ByVal dval As String) As String
        Dim strDVal As String = dval.Trim
        strDVal.Trim()
        Dim workArray() As String = strDVal.Split(Chr(32))
        Dim tmpdays, tmphours, tmpmins As Long
        If workArray Is Nothing Then
            GetDateToInt = "0"
            Exit Function
        End If

        ' "Never" on its own means no timeout, which is stored as "0". This is the reverse of
        ' GetIntToDate.
        If workArray.Length = 1 And workArray(0).ToUpper = "NEVER" Then
            GetDateToInt = "0"
            Exit Function
        End If

        Dim tmpcount As Integer

        ' Tokens are read in pairs. A double space adds an empty token that shifts the pairing,
        ' and a bare number at the end is ignored. A repeated unit replaces the earlier value
        ' instead of adding to it.
        For tmpcount = 0 To workArray.Length - 2 Step 2
            Select Case workArray(tmpcount + 1).ToUpper
                Case "DAY", "DAYS"
                    ' Val reads the leading number, so "1.5 days" gives 129600000. Text that isn't
                    ' a number counts as 0.
                    tmpdays = (Val(workArray(tmpcount)) * 86400000)
                Case "HOUR", "HOURS"
                    tmphours = (Val(workArray(tmpcount)) * 3600000)
                Case "NEVER" : GetDateToInt = "0" : Exit Function
                Case "MINUTE", "MINUTES"
                    tmpmins = (Val(workArray(tmpcount)) * 60000)
            End Select
        Next tmpcount
        Dim totalms As Long = tmpdays + tmphours + tmpmins
        GetDateToInt = totalms.ToString
    End Function

    ''' <summary>
    ''' Copies the current state of the controls into the fields that WriteCurrentSettings compares
    ''' against. Each value is stored in the form that method computes, such as masks, 0 or 1 flags
    ''' and millisecond strings, so unchanged controls compare equal.
    ''' </summary>
    Private Sub SaveCurrentSettings()

        svFullname = tbfullname.Text
        svDescription = tbdescription.Text
        UMCP = cbUserMustchangepwd.Checked
        UCCP = cbUserCantChangePassword.Checked
        UPNE = cbpwnoexpire.Checked
        UADIS = cbdisabled.Checked
        UALOCKEDOUT = cblocked.Checked
        svProfile = tbprofilepath.Text
        svLgnScript = tbloginscript.Text
        svrbconnect = rbconnect.Checked
        svlocalpath = cblocalpath.Checked

        'save term serv settings here
        tsInitialProgram = ""

        'save rasui(dialout) settings
        DialOutAccess1 = 0
        dialoutaccess2 = 0
        If rbca.Checked = True Then dialoutaccess2 = 1
        If rbdia.Checked = True Then DialOutAccess1 = RASPRIV_DialinPrivilege
        If rbsc.Checked = True Then DialOutAccess1 = DialOutAccess1 Or RASPRIV_CallerSetCallback
        If rbac.Checked = True Then DialOutAccess1 = DialOutAccess1 Or RASPRIV_AdminSetCallback
        If rbnc.Checked = True Then DialOutAccess1 = DialOutAccess1 Or RASPRIV_NoCallback
        DialoutNumber = tbac.Text

        'save home directory setttings
        svHomeDrive = cbhdd.Text
        ' When the connect option isn't chosen, the saved drive is cleared and the saved path
        ' comes from the local-path box.
        If rbconnect.Checked = True Then
            svHomePath = cbconnect.Text
        Else
            svHomeDrive = ""
            svHomePath = tblocalpath.Text
        End If

        If DomUserMod.ShowTermServTabs = True Then
            tsInheritInitialProgram = cbsp.Checked

            tsInitialProgram = tbInitprogram.Text
            tsUserWorkingDir = tbStartIn.Text
            tsInheritInitialProgram = cbsp.Checked
            tsAllowLoginTermServer = cbtsallow.Checked
            If cbConnectCD.Checked = True Then
                tsconnectClientDrives = 1
            Else : tsconnectClientDrives = 0
            End If

            ' Timeouts are stored as millisecond strings, matching the GetDateToInt comparison
            ' made in WriteCurrentSettings.
            tsTimeoutsettingsDisconnections = GetDateToInt(ddbeds.Text)
            tsTimeoutSettingsConnections = GetDateToInt(ddbasl.Text)
            tsTimeoutsettingsIdle = GetDateToInt(ddbisl.Text)
            tsProfilepath = tbtsprof.Text
            tsHomedirDR = ddbtsdrive.Text

            ' The Terminal Services home directory keeps a drive only for the connect option. For
            ' a local path, the saved drive is "".
            If rbtscn.Checked = True Then
                tsHomedir = tbtscp.Text
                tsHomedirDR = ddbtsdrive.Text
            Else
                tsHomedir = tbtslp.Text
                tsHomedirDR = ""
            End If


            If sdfs.Checked = True Then
                tsBrokenTimeoutConnections = 0
            Else
                tsBrokenTimeoutConnections = 1
            End If

            If rbfac.Checked = True Then
                tsReconnectSettings = 0
            Else
                tsReconnectSettings = 1
            End If

            If cbConnectCD.Checked = True Then
                tsconnectClientDrives = 1
            Else : tsconnectClientDrives = 0
            End If

            If cbclientprinters.Checked = True Then
                tsconnectClientPrinters = 1
            Else
                tsconnectClientPrinters = 0
            End If

            If rbtslp.Checked = True Then
                tsRemoteHomeDir = False
            Else : tsRemoteHomeDir = True
            End If

            ' The callback setting is saved as 2 for admin-set, 1 for caller-set and 0 otherwise.
            ' The callback number is kept only for admin-set.
            If rbac.Checked = True Then
                tsCallBackSettings = 2
                tsCallbackNumber = tbac.Text
            ElseIf rbsc.Checked = True Then
                tsCallBackSettings = 1
            Else : tsCallBackSettings = 0
            End If
            If cbdefaultclientprinter.Checked = True Then
                tsDefaultClientPrinter = 1
            Else : tsDefaultClientPrinter = 0
            End If
            Dim tmpWTSRemoteControl As Integer
            'Remote Control settings save:
            If cbenrc.Checked = True And cbrequp.Checked = False And rbvus.Checked = True Then
                tmpWTSRemoteControl = 4
            ElseIf cbenrc.Checked = True And cbrequp.Checked = True And rbvus.Checked = True Then
                tmpWTSRemoteControl = 3
            ElseIf cbenrc.Checked = True And cbrequp.Checked = False And rbis.Checked = True Then
                tmpWTSRemoteControl = 2
            ElseIf cbenrc.Checked = True And cbrequp.Checked = True And rbis.Checked = True Then
                tmpWTSRemoteControl = 1
            ElseIf cbenrc.Checked = False Then
                tmpWTSRemoteControl = 0
            End If
        End If


    End Sub

    ''' <summary>
    ''' The remove button follows whether the list has any items, not whether any are selected.
    ''' bngrRemove_Click checks the selection itself.
    ''' </summary>
    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        If ListView1.Items.Count > 0 Then
            bngrRemove.Enabled = True
        Else
            bngrRemove.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Each selected item's Tag is bound as a group, and the user is removed from it. The indices
    ''' of successful removals are recorded in tmpaction. A failure shows the error and leaves that
    ''' item in the list.
    ''' </summary>
    Private Sub bngrRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bngrRemove.Click
        If Not ListView1.SelectedItems.Count = 0 Then
            Dim tmpfound As Integer
            tmpfound = 0
            Dim tmpaction(ListView1.SelectedItems.Count - 1) As Integer
            Dim tmplistindex As Integer
            ' Items aren't removed inside this loop, because removing them while enumerating
            ' SelectedIndices would change the collection.
            For Each tmplistindex In ListView1.SelectedIndices
                Try
                    Dim TmpGroup As ActiveDs.IADsGroup
                    TmpGroup = GetObject(ListView1.Items(tmplistindex).Tag)
                    TmpGroup.Remove("WinNT://" & GLobals.LoUserToModify)
                    tmpaction(tmpfound) = tmplistindex
                    tmpfound = tmpfound + 1
                Catch er As Exception
                    MsgBox("Error " & er.Message)
                End Try
            Next tmplistindex
            ' Removal runs from the last recorded index back to the first. With indices recorded
            ' in ascending order, removing a later item doesn't shift the positions of earlier
            ' ones.
            tmpfound = tmpfound - 1
            Do Until tmpfound < 0
                ListView1.Items.RemoveAt(tmpaction(tmpfound))
                tmpfound = tmpfound - 1
            Loop

        End If
    End Sub

End Class
