' Loads one Windows user account into a settings dialog and returns OK or Cancel to the caller. On
' load, the account name in GLobals.LoUserToModify is passed to EnumUser. EnumUser binds to the
' account through the ADSI WinNT provider, then fills the general, home folder, profile and group
' controls. It then reads the dial-in permissions and, only when DomUserMod.ShowTermServTabs is
' set, the terminal services settings. SaveCurrentSettings runs once every read has succeeded, and
' the OK button calls WriteCurrentSettings before closing.
Imports System.Threading
Imports System.IO
Imports System.Security.AccessControl
Imports ADODB

Partial Public Class frmLoUser
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only sets the dialog result; nothing is written back to the account.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' cancel button
        Me.DialogResult = DialogResult.Cancel

    End Sub



    ''' <summary>
    ''' WriteCurrentSettings runs before DialogResult is set. If it throws, the result stays unset
    ''' and the dialog does not close as OK.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        WriteCurrentSettings()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' When the flag is set, every tab is kept. Otherwise the four terminal services tabs are
    ''' removed. In both cases the selection resets to index 0, so a removed tab is never left
    ''' selected.
    ''' </summary>
    Private Sub DoTermServs()
        If DomUserMod.ShowTermServTabs = True Then

        Else
            ' remove tabs
            TabControl1.TabPages.Remove(tbtermserv1)
            TabControl1.TabPages.Remove(tbTermserv2)
            TabControl1.TabPages.Remove(TBEnv)
            TabControl1.TabPages.Remove(TBSess)
        End If
        TabControl1.SelectedIndex = 0

    End Sub

    Private Sub frmLoUser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s As String = GLobals.LoUserToModify
        ' The wait cursor covers the ADSI bind and the RAS and WTS calls, which can block while a
        ' remote machine answers.
        Me.Cursor = Cursors.WaitCursor
        ' An exception escaping EnumUser is swallowed, so the cursor is still restored and the
        ' form still opens, possibly only partly filled.
        Try
            EnumUser(GLobals.LoUserToModify)
        Catch ex As Exception

        End Try
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub EnumUser(ByVal TheDevorDomain As String)
        Dim u As ActiveDs.IADsUser
        Dim sAdsPath As String
        Dim i As Integer
        Dim nDisabled As Integer
        Dim nLocked As Integer
        Dim nLastLogin As String
        Dim nLastLogoff As String
        Dim nLastFailedLogin As String

        i = 0
        Dim s As String

        ' InStr is 1-based, so a result of 1 means the string begins with "\\". Mid from position
        ' 3 then keeps everything after those two characters.
        If InStr(TheDevorDomain, "\\") = 1 Then
            s = Mid(TheDevorDomain, 3, Len(TheDevorDomain))
        Else
            s = TheDevorDomain
        End If

        sAdsPath = "WinNT://" & s & ",user"
        Try
            ' If the bind fails, control jumps to the outer Catch, which shows a message box; no
            ' control is filled.
            u = GetObject(sAdsPath) ' get the user dso
            lbAccount.Text = u.Name ' name
            Me.Text = u.Name
            ' Each optional attribute has its own Try, so a property missing on this account
            ' blanks only its own field and the remaining reads still run.
            Try
                tbdescription.Text = u.Description
            Catch ex As Exception
                tbdescription.Text = emptystring
            End Try

            Try
                tbfullname.Text = u.FullName
            Catch ex As Exception
                tbfullname.Text = emptystring
            End Try

            If MustUserChangePassword() Then
                cbUserMustchangepwd.Checked = True
            Else
                cbUserMustchangepwd.Checked = False
            End If


            ' account disabled
            If u.AccountDisabled = True Then
                cbdisabled.Checked = True
            Else
                cbdisabled.Checked = False
            End If


            ' account locked
            If u.IsAccountLocked = True Then
                cblocked.Checked = True
            Else
                cblocked.Checked = False
            End If

            Try
                lbLastLogin.Text = "Last Login was " & u.LastLogin
            Catch ex As Exception
                lbLastLogin.Text = emptystring
            End Try
            Try
                lblastlogoff.Text = "Last Logoff was " & u.LastLogoff
            Catch ex As Exception
                lblastlogoff.Text = emptystring
            End Try

            Try
                lbLastfailedlogin.Text = "Last Failed Login was " & u.LastFailedLogin.ToString
            Catch ex As Exception
                lbLastfailedlogin.Text = emptystring
            End Try
            ' USER CANT CHANGE PASSWORD
            Try
                ' If this check or the one below throws, the checkbox keeps its designer default
                ' rather than being cleared.
                If GetUserCantChangePassword() = False Then
                    cbUserCantChangePassword.Checked = False
                Else
                    cbUserCantChangePassword.Checked = True
                End If
            Catch ex As Exception

            End Try
            ' password Never Expires
            Try
                If GetPWNoExpire() Then
                    cbpwnoexpire.Checked = True
                Else
                    cbpwnoexpire.Checked = False
                End If
            Catch ex As Exception

            End Try

            ' login script
            Try
                tbloginscript.Text = u.LoginScript
            Catch ex As Exception
                tbloginscript.Text = emptystring
            End Try

            ' home folder
            Try

                ' get homedirdrive
                cbhdd.Text = u.Get("HomeDirDrive")
                ' get local path
                If Len(cbhdd.Text) = 0 Then
                    ' An empty HomeDirDrive means a local home path. Any drive letter means a
                    ' mapped share: for example, "H:" puts HomeDirectory into cbconnect and
                    ' selects rbconnect.
                    tblocalpath.Text = u.HomeDirectory
                    cblocalpath.Checked = True
                Else
                    cbconnect.Text = u.HomeDirectory
                    rbconnect.Checked = True
                End If
            Catch ex As Exception
                ' On failure only the drive is cleared; the path fields and radio buttons keep
                ' whatever they held.
                cbhdd.Text = ""
            End Try


            ' profile settings:
            Try
                tbprofilepath.Text = u.Profile
            Catch ex As Exception
                tbprofilepath.Text = emptystring
            End Try
            Try
                tbloginscript.Text = u.LoginScript
            Catch ex As Exception
                tbloginscript.Text = emptystring
            End Try


            Try
                ' first, groups
                ListView1.Items.Clear()
                ' Each group becomes an item whose Tag holds the group's ADsPath, so later code
                ' can bind to the group without rebuilding the path.
                For Each Group As ActiveDs.IADsGroup In u.Groups
                    Dim itm As New ListViewItem(Group.Name) ' create list item
                    itm.ImageIndex = 0
                    itm.Tag = Group.ADsPath
                    ListView1.Items.Add(itm)
                Next

            Catch ex As Exception
                ' Groups already added before the failure stay in the list, and the error text is
                ' appended as one more item.
                ListView1.Items.Add("Error " & ex.Message)
            End Try

            ' The user string is split on "/" so that v(0) is the machine and v(1) the user name.
            ' If there is no "/", v(1) is out of range and the outer Catch handles it.
            Dim v() As Object = GLobals.LoUserToModify.Split("/"c)
            Dim lout As RAS_USER_1 = loGetDialInPerms2("\\" & v(0), v(1))
            ' The raw privilege words and phone number are kept in form fields, beyond the radio
            ' buttons chosen below.
            DialOutAccess1 = lout.bfPrivilege
            dialoutaccess2 = lout.bfPrivilege2
            DialoutNumber = lout.szphonenumber
            ' Dialouut
            If (lout.bfPrivilege2 And 1) <> 0 Then
                rbca.Checked = True
            ElseIf (lout.bfPrivilege And RASPRIV_DialinPrivilege) <> 0 Then
                rbdia.Checked = True
            Else ' deny dial inn users remote access permission
                rbdid.Checked = True
            End If
            ' callback
            If (lout.bfPrivilege And RASPRIV_CallerSetCallback) <> 0 Then
                rbsc.Checked = True

                tbac.Text = lout.szphonenumber
            ElseIf (lout.bfPrivilege And RASPRIV_AdminSetCallback) <> 0 Then
                rbac.Checked = True
                tbac.Text = lout.szphonenumber
            ElseIf (lout.bfPrivilege And RASPRIV_NoCallback) <> 0 Then
                rbnc.Checked = True
            Else
                ZAddtolog("BfPrivilege = " & lout.bfPrivilege.ToString)
            End If
            If DomUserMod.ShowTermServTabs = True Then
                ' enumerate terminal services stuff
                Dim k() As Object = GLobals.LoUserToModify.Split("/"c)

                Dim wtsObj As New WTS
                Dim slp As String
                Dim stspath2 As String
                Dim rhd As Integer
                Dim drvbrk As Integer, rs As Integer
                Dim shd As String, sdrv As String
                Dim sdrive As String, sinherit As Integer, s4 As Integer, s5 As Integer


                ' k(0) is the server and k(1) the user. Each WTS read below queries one
                ' configuration class for that pair.
                Dim initprog As String = WTS.GetTSProfileString(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigInitialProgram)
                Dim sdir As String = WTS.GetTSProfileString(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigWorkingDirectory)
                sinherit = WTS.GetTSProfileWord(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfiginherititinitialProgram)
                tbInitprogram.Text = initprog
                tbStartIn.Text = sdir
                ' An inherit value of exactly 1 leaves cbsp unchecked; any other value checks it.
                If sinherit = 1 Then
                    cbsp.Checked = False
                Else
                    cbsp.Checked = True
                End If
                sinherit = WTS.GetTSProfileWord(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigAllowLogonTermalServer)
                ' Zero unchecks cbtsallow; any nonzero value checks it.
                If sinherit = 0 Then
                    cbtsallow.Checked = False
                Else
                    cbtsallow.Checked = True
                End If
                ' Timeout settings
                ' Disconnect
                Dim dc As Integer, al As Integer, idle As Integer
                dc = WTS.GetTSProfileWord(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigTimeoutSettingsDisconnections)
                ' active connections
                al = WTS.GetTSProfileWord(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigTimeOUtSettingsConnections)
                ' Idle Connection
                idle = WTS.GetTSProfileWord(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigTimeoutSettingsidle)
                ' The numeric timeouts are passed as strings to GetIntToDate to produce the text
                ' for the drop-downs.
                ddbeds.Text = GetIntToDate(dc.ToString)
                ddbasl.Text = GetIntToDate(al.ToString)
                ddbisl.Text = GetIntToDate(idle.ToString)


                ' Next, Environment
                stspath2 = WTS.GetTSProfileString(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserCOnfigTerminalServerProfilePath)
                tbtsprof.Text = stspath2
                shd = WTS.GetTSProfileString(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDir)
                sdrv = WTS.GetTSProfileString(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerHomeDirDrive)
                ddbtsdrive.Text = sdrv
                ' Remote path
                rhd = WTS.GetTSProfileWord(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigTerminalServerRemoteHomeDir)
                ' or local path
                If (InStr(shd, "\\") = 0) Then
                    rbtslp.Checked = True
                    tbtslp.Text = shd
                    tbtscp.Enabled = False
                    tsRemoteHomeDir = False
                Else
                    rbtscn.Checked = True
                    tbtscp.Text = shd
                    If sdrv.Length = 0 Then

                        sdrv = "Z:"
                        ddbtsdrive.Text = sdrv
                    End If
                    tbtslp.Enabled = False
                    tsRemoteHomeDir = True
                End If

                ' Sessions
                ' broken connection
                drvbrk = WTS.GetTSProfileWord(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigBrokenTimeoutSettings)
                ' A broken-connection value of 0 selects sdfs; anything else selects ses.
                If drvbrk = 0 Then
                    sdfs.Checked = True
                Else
                    ses.Checked = True
                End If
                ' Reconnect sessions
                rs = WTS.GetTSProfileWord(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigReconnnectSettings)
                ' A reconnect value of 0 selects rbfac; anything else selects foc.
                If rs = 0 Then
                    rbfac.Checked = True
                Else
                    foc.Checked = True
                End If
                ' Environment
                rhd = WTS.GetTSProfileWord(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientDrives)
                ' Only a value of exactly 1 checks each client device box below; 0 and any other
                ' value leave it unchecked.
                If rhd = 1 Then
                    cbConnectCD.Checked = True
                Else
                    cbConnectCD.Checked = False
                End If
                rhd = WTS.GetTSProfileWord(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientPrinters)
                If rhd = 1 Then
                    cbclientprinters.Checked = True
                Else
                    cbclientprinters.Checked = False
                End If

                rhd = WTS.GetTSProfileWord(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigDeviceClientDefaultPrinters)
                If rhd = 1 Then
                    cbdefaultclientprinter.Checked = True
                Else
                    cbdefaultclientprinter.Checked = False
                End If
                ' remote control
                Select Case WTS.GetTSProfileWord(k(0), k(1), WTS.WTS_CONFIG_CLASS.WTSUserConfigShadowingSettings)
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
            ' This is reached only when no unguarded read above threw, so a failure part-way
            ' through skips it.
            SaveCurrentSettings()
        Catch ex As Exception
            ' Controls filled before the failure keep their values; only this generic message is
            ' shown, without the exception text.
            MsgBox("Unable to get properties of " & GLobals.LoUserToModify)
        End Try

    End Sub
End Class
