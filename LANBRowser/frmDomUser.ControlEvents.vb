' Backs a Windows Forms dialog for editing a directory user account: its event handlers move
' values between controls, module-level fields and the child dialogs, and its helpers talk to the
' directory over LDAP, ADSI and ADO. SaveCurrentSettings copies the controls into the sv* and ts*
' fields. Button1 and Button3 call WriteSettings; Button1 then closes with OK, and Button3 reloads
' the user through EnumUser. ListView1 holds the user's groups, with each item's Tag set to the
' group's distinguished name. The group handlers keep CurrentGroups and currentGroupRid in line
' with that list. Time strings shown in the terminal-services drop-downs are converted to and from
' millisecond counts by GetIntToDate and GetDateToInt.
Imports System.Management
Imports System.DirectoryServices
Imports System.Text
Imports System.Security.Principal
Imports System.Runtime.InteropServices


Partial Public Class frmDomUser
    Inherits System.Windows.Forms.Form

    Public Sub SetUserCannotChangePassword(ByVal strUsername As String, ByVal fUserCannotChangePassword As Boolean)

        Dim fAddDeny As Boolean = False
        Dim fAddAllow As Boolean = False
        ' create a user object and get its DACL
        Dim user As New DirectoryEntry("LDAP://" & strUsername)
        ' get ntSecurityDescriptor property 
        Dim sd As ActiveDs.SecurityDescriptor = _
            user.Invoke("Get", New Object() {"ntSecurityDescriptor"})
        ' discretionary ACL
        Dim acl As ActiveDs.AccessControlList = _
            CType(CType(sd, ActiveDs.IADsSecurityDescriptor).DiscretionaryAcl, ActiveDs.AccessControlList)

        ' for each ACE in the DACL
        Dim ace As ActiveDs.AccessControlEntry

        ' The ACE objects are changed in place through the ActiveDs wrappers. Those changes reach
        ' the directory only because sd is assigned back to ntSecurityDescriptor and CommitChanges
        ' is called after the loop.
        For Each ace In CType(acl, ActiveDs.IADsAccessControlList)
            ' if object type is not NULL
            If Not ace.ObjectType Is Nothing Then
                ' Check for Change Password rights
                If UCase(ace.ObjectType) = UCase(PASSWORD_GUID) Then
                    ' The same flag decides the ACE type for both trustees, so Everyone and SELF
                    ' always end up with the same deny or allow state.
                    If ace.Trustee = "Everyone" Then
                        If fUserCannotChangePassword Then
                            ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
                        Else
                            ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
                        End If ' fUserCannotChangePassword
                    End If ' Trustee == Everyone
                    If ace.Trustee = "NT AUTHORITY\SELF" Then
                        If fUserCannotChangePassword Then
                            ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
                        Else
                            ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
                        End If ' fUserCannotChangePassword
                    End If ' Trustee == SELF
                End If ' ACE.ObjectType == PASSWORD_GUID
            End If ' not ace.ObjectType Is Nothing
        Next 'each ace
        ' add new SD to the user
        user.Properties("ntSecurityDescriptor").Value = sd
        ' and commit
        user.CommitChanges()

    End Sub

    ''' <summary>
    ''' Takes a snapshot of every editable control into module-level fields. The copy-user path and
    ''' later comparisons work from these fields instead of the controls.
    ''' </summary>
    Private Sub SaveCurrentSettings()

        '***************************************************************
        '* Saving the current settings so we can use them when we
        '* Make a copy of this user
        '**************************************************************
        Dim iCount As Integer
        svFirstName = tbFirstname.Text()
        svMiddleInitial = tbInitials.Text()
        svLastName = tblastname.Text()
        svDescription = tbdescription.Text()
        svDisplayName = tbdisplayname.Text()
        svoffice = tboffice.Text()
        svtelephone = tbtelephone.Text()
        svemail = tbemail.Text()
        svwebpage = tbwebpage.Text()
        svhomenumber = tbhomenumber.Text()
        svpager = tbPager.Text()
        svmobile = tbMobile.Text()
        svfax = tbFax.Text()
        svipphone = tbIPPhone.Text()
        svnotes = tbNotes.Text()
        svcountry = ddbcountry.Text()
        svzipcode = tbZipcode.Text()
        svstate = tbstate.Text()
        svcity = tbcity.Text()
        svpobox = tbpobox.Text()
        svstreet = tbStreet.Text()
        ' svSamAccountName is also the fallback that tbUlnprew2k_LostFocus puts back when that box
        ' is left empty.
        svSamAccountName = tbUlnprew2k.Text()
        svLoginName = tbuserloginname.Text()
        svLoginSuffix = cmbuln.Text()
        svLoginComputers = LoginComputers
        svsvhomenumberother = svhomenumberother
        svsvpagerother = svpagerother
        svsvmobileother = svmobileother
        svsvfaxother = svfaxother
        svsvipphoneother = svipphoneother

        svAcctLocked = cbaccountlockedout.Checked
        ' The ten account options are read by fixed position in clbAccountOptions, indices 0 to 9.
        ' Reordering or inserting items in that list would shift every one of these fields.
        svUserMustChangePassword = clbAccountOptions.GetItemChecked(0)
        svUserCantChangePassword = clbAccountOptions.GetItemChecked(1)
        svPasswordNeverExpires = clbAccountOptions.GetItemChecked(2)
        svStorePasswordUE = clbAccountOptions.GetItemChecked(3)
        svUserAccountDisabled = clbAccountOptions.GetItemChecked(4)
        svSmartCardreq = clbAccountOptions.GetItemChecked(5)
        svAccounttrd = clbAccountOptions.GetItemChecked(6)
        svAccountsens = clbAccountOptions.GetItemChecked(7)
        svUseDESencrypt = clbAccountOptions.GetItemChecked(8)
        svKerbPreNOTRQ = clbAccountOptions.GetItemChecked(9)

        ' svexpireson is captured only when an expiry date is chosen; with "never expires" it
        ' keeps whatever value it held before.
        If rbNeverExpires.Checked Then
            svexpireopt = True
        Else
            svexpireopt = False
            svexpireson = tbexpireson.Text
        End If

        ' With an empty ListView1 the count minus one is -1, and ReDim to -1 gives zero-length
        ' arrays rather than Nothing. Both arrays start out holding the same group paths.
        ReDim SavedGroups(ListView1.Items.Count - 1)
        ReDim CurrentGroups(ListView1.Items.Count - 1)

        For iCount = 0 To ListView1.Items.Count - 1
            SavedGroups(iCount) = CType(ListView1.Items.Item(iCount).Tag, String)
            CurrentGroups(iCount) = CType(ListView1.Items.Item(iCount).Tag, String)
        Next

        svProfile = tbprofilepath.Text
        svLgnScript = tbloginscript.Text
        svrbconnect = rbconnect.Checked
        svlocalpath = cblocalpath.Checked


        ' These are reset before the radio buttons are checked, because the dial-in flags below
        ' are built up with Or and would otherwise keep bits from an earlier call.
        tsInitialProgram = ""
        DialOutAccess1 = 0
        dialoutaccess2 = 0

        If rbca.Checked Then dialoutaccess2 = 1
        ' rbdia supplies the base privilege, and each callback radio adds its RASPRIV flag with
        ' Or. When rbdia is unchecked, DialOutAccess1 holds only the callback bit.
        If rbdia.Checked Then DialOutAccess1 = RASPRIV_DialinPrivilege
        If rbsc.Checked Then DialOutAccess1 = DialOutAccess1 Or RASPRIV_CallerSetCallback
        If rbac.Checked Then DialOutAccess1 = DialOutAccess1 Or RASPRIV_AdminSetCallback
        If rbnc.Checked Then DialOutAccess1 = DialOutAccess1 Or RASPRIV_NoCallback

        DialoutNumber = tbac.Text
        svHomeDrive = cbhdd.Text()


        ' With rbconnect the drive letter from cbhdd is kept and the path comes from cbconnect.
        ' Otherwise the drive is cleared and the local path from tblocalpath is used.
        If rbconnect.Checked Then
            svHomePath = cbconnect.Text
        Else
            svHomeDrive = ""
            svHomePath = tblocalpath.Text()
        End If

        svVerifyCallerid = tbvc.Text()

        ' svCheckVerifyID is Nothing unless rbvc is checked, while svVerifyCallerid always holds
        ' tbvc's text.
        If rbvc.Checked Then
            svCheckVerifyID = tbvc.Text
        Else
            svCheckVerifyID = Nothing
        End If

        tsInheritInitialProgram = cbsp.Checked
        tsInitialProgram = tbInitprogram.Text()
        tsUserWorkingDir = tbStartIn.Text()
        tsInheritInitialProgram = cbsp.Checked
        tsAllowLoginTermServer = cbtsallow.Checked

        ' GetDateToInt turns the drop-down text into milliseconds held as a string. For example "1
        ' hours" becomes "3600000" and "Never" becomes "0".
        tsTimeoutsettingsDisconnections = GetDateToInt(ddbeds.Text)
        tsTimeoutSettingsConnections = GetDateToInt(ddbasl.Text)
        tsTimeoutsettingsIdle = GetDateToInt(ddbisl.Text)

        tsProfilepath = tbtsprof.Text
        tsHomedirDR = ddbtsdrive.Text
        If cbConnectCD.Checked = True Then
            tsconnectClientDrives = 1
        Else
            tsconnectClientDrives = 0
        End If

        ' The terminal-services home drive is kept only with rbtscn; a local path (rbtslp side)
        ' clears it.
        If rbtscn.Checked Then
            tsHomedir = tbtscp.Text
            tsHomedirDR = ddbtsdrive.Text()
        Else
            tsHomedir = tbtslp.Text
            tsHomedirDR = ""
        End If

        If sdfs.Checked Then
            tsBrokenTimeoutConnections = 0
        Else
            tsBrokenTimeoutConnections = 1
        End If

        If rbfac.Checked Then
            tsReconnectSettings = 0
        Else
            tsReconnectSettings = 1
        End If

        If cbConnectCD.Checked = True Then
            tsconnectClientDrives = 1
        Else
            tsconnectClientDrives = 0
        End If

        If cbclientprinters.Checked = True Then
            tsconnectClientPrinters = 1
        Else
            tsconnectClientPrinters = 0
        End If
        If rbtslp.Checked Then
            tsRemoteHomeDir = False
        Else
            tsRemoteHomeDir = True
        End If
        ' The callback mode is 2 for rbac, 1 for rbsc and 0 otherwise. Only mode 2 stores tbac's
        ' number in tsCallbackNumber.
        If rbac.Checked Then
            tsCallBackSettings = 2
            tsCallbackNumber = tbac.Text
        ElseIf rbsc.Checked Then
            tsCallBackSettings = 1
        Else
            tsCallBackSettings = 0
        End If

        If cbdefaultclientprinter.Checked = True Then
            tsDefaultClientPrinter = 1
        Else
            tsDefaultClientPrinter = 0
        End If


        ' ******************************
        Dim si As Integer


        ' si is 0 when cbenrc is unchecked. When it is checked, cbrequp and the rbvus/rbis pair
        ' pick 4, 3, 2 or 1; for example cbenrc on, cbrequp off and rbis on gives 2. If cbenrc is
        ' checked but neither radio is, no branch matches and si keeps its default of 0.
        If cbenrc.Checked = True And cbrequp.Checked = False And rbvus.Checked = True Then
            si = 4
        ElseIf cbenrc.Checked = True And cbrequp.Checked = True And rbvus.Checked = True Then
            si = 3
        ElseIf cbenrc.Checked = True And cbrequp.Checked = False And rbis.Checked = True Then
            si = 2
        ElseIf cbenrc.Checked = True And cbrequp.Checked = True And rbis.Checked = True Then
            si = 1
        ElseIf cbenrc.Checked = False Then
            si = 0
        End If

        svtsClientShadowSettings = si
    End Sub


    ''' <summary>
    ''' Splits a millisecond count into days, hours and minutes by repeated integer division. For
    ''' example 90060000 gives 1 day (86400000), leaving 3660000, which gives 1 hour (3600000),
    ''' leaving 60000, which gives 1 minute; the text is "1 day 1 hours 1 minute". Leftover seconds
    ''' are dropped, and a value under 60000 produces no text, so "Never" is returned.
    ''' </summary>
    Private Function GetIntToDate(ByVal dval As String) As String

        '************************************************************
        '* No documentation so i had no clue how to interpret
        '* the time in the user environment class
        '*
        '* Documentation hinted that the time is sotred in milliseconds
        '*************************************************************
        Dim v As Long
        Dim s As String
        Dim mins As Long
        Dim days As Long
        Dim hours As Long

        v = Val(dval)
        ' dval is a String compared and divided as a number, which depends on VB's implicit
        ' string-to-number conversion.
        If dval >= 86400000 Then
            days = dval \ 86400000
            dval = dval - (days * 86400000)
        End If

        If dval >= 3600000 Then
            hours = dval \ 3600000
            dval = dval - (hours * 3600000)
        End If

        If dval >= 60000 Then
            mins = dval \ 60000
            dval = dval - (mins * 60000)
        End If

        ' Each part is appended only when it is above zero, so s stays Nothing when all three are
        ' zero. That is what the Nothing test below relies on.
        If days > 0 Then s = days.ToString & " day "
        If hours > 0 Then s = s & hours.ToString & " hours "
        If mins > 0 Then s = s & mins.ToString & " minute"

        If s Is Nothing Then
            Return "Never"
        Else
            Return s.Trim
        End If


    End Function


    ''' <summary>
    ''' Reverses GetIntToDate. It reads the space-separated text as number/unit pairs and returns
    ''' the total in milliseconds as a string. For example "1 day 2 hours" gives 86400000 + 7200000
    ''' = "93600000". Units other than day, hour or minute (singular or plural) are skipped, and
    ''' "Never" anywhere gives "0".
    ''' </summary>
    Private Function GetDateToInt(ByVal dval As String) As String
        Dim strval As String = dval.Trim
        Dim x As Integer
        Dim vald As String
        Dim secs As Long
        Dim days As Long
        Dim hours As Long
        Dim mins As Long
        strval.Trim()

        ' A single space is the only separator, so two spaces in a row produce an empty token.
        ' That shifts the number/unit pairing for the rest of the text.
        Dim c() As String = strval.Split(CType(" ", Char))

        If c Is Nothing Then
            Return "0"
        End If

        'If dval is Never the return value of strval.trim is an
        'array whose length is 1 and the element is NEVER
        If c.Length = 1 And c(0).ToUpper = "NEVER" Then
            Return "0"
        End If

        ' The loop steps two tokens at a time, pairing c(x) as the number with c(x+1) as the unit.
        ' With an odd token count, the last token is never read.
        For x = 0 To c.Length - 2 Step 2
            vald = c(x + 1).ToUpper


            If vald = "DAY" OrElse vald = "DAYS" Then
                ' Val reads the leading numeric part of the token and yields 0 for text that does
                ' not start with a number. A repeated unit replaces the earlier amount rather than
                ' adding to it.
                days = Val(c(x)) * 86400000
            ElseIf vald = "HOUR" OrElse vald = "HOURS" Then
                hours = Val(c(x)) * 3600000
            ElseIf vald = "NEVER" Then
                Return "0"
            ElseIf vald = "MINUTE" OrElse vald = "MINUTES" Then
                mins = Val(c(x)) * 60000
            End If
        Next

        Dim w As Long

        w = days + hours + mins

        Return w.ToString()

    End Function

    ''' <summary>
    ''' Lowercase output with no separators, for example bytes 10 and 255 give "0aff".
    ''' </summary>
    Private Function ConvertToOctetString(ByVal values() As Byte) As String
        'Formats a numeric array of bytes into a hexadecimal string. Each value is
        'appended to the back of the string using the 2-digit hexadecimal format
        'specifier. By default, no backslash characters are added between the values.
        Return Me.ConvertToOctetString(values, False, False)
    End Function

    Public Function ConvertToOctetString(ByVal values() As Byte, ByVal isAddBackslash As Boolean) As String
        Return Me.ConvertToOctetString(values, isAddBackslash, False)
    End Function

    ''' <summary>
    ''' An empty array gives an empty string. A Nothing array throws when .Length is read.
    ''' </summary>
    Public Function ConvertToOctetString(ByVal values() As Byte, ByVal isAddBackslash As Boolean, ByVal isUpperCase As Boolean) As String
        'Formats a numeric array of bytes into a hexadecimal string. Each value is
        'appended to the back of the string using the 2-digit hexadecimal format
        'specifier.

        'Exceptions:
        ' N/A

        'Parameters:
        '=============================================================
        ' Name           | Type      | Purpose
        '=============================================================
        ' values         | Byte()    | The array of values to convert
        '=============================================================
        ' isAddBackslash | [in] Boolean | True indicates each hexlet 
        '                |              | following the first should be 
        '                |              | preceeded by a backslash
        '=============================================================
        ' isUpperCase    | [in] Boolean | True indicates the A-F characters 
        '                |              | should be formatted as capital 
        '                |              | letters.
        '=============================================================

        'Return Value: Returns a String containing the hexadecimal 
        '              representation of the values parameter.

        Dim hexletFormatSpecifier As String
        Dim prefix As String
        Dim index As Integer = 0
        Dim result As StringBuilder

        ' The prefix is added before every byte, including the first. With backslashes, bytes 10
        ' and 255 give "\0a\ff".
        If isAddBackslash Then
            prefix = "\"
        Else
            prefix = String.Empty
        End If

        If isUpperCase Then
            hexletFormatSpecifier = "X2"
        Else
            hexletFormatSpecifier = "x2"
        End If

        ' The capacity is only a starting size; StringBuilder grows past it when backslashes are
        ' added.
        result = New StringBuilder(values.Length * 2)

        For index = 0 To values.Length - 1
            result.Append(prefix)
            result.Append(values(index).ToString(hexletFormatSpecifier))
        Next

        Return result.ToString()
    End Function

    ''' <summary>
    ''' Hands s to WTSD.GetDomFlatName and returns its result unchanged.
    ''' </summary>
    Private Function GetFLatName(ByVal s As String) As String
        Dim w As New WTSD()
        Dim x As String
        x = w.GetDomFlatName(s)
        Return x
    End Function

    ''' <summary>
    ''' Reloads the user's values from the directory through EnumUser. The cursor calls bracket that
    ''' work, and MouseNormal is skipped if EnumUser throws.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        MouseWait()
        EnumUser(DomUserToModify)
        MouseNormal()

    End Sub

    ''' <summary>
    ''' Turns a distinguished name into a dotted domain name taken from its DC parts. For example
    ''' "CN=x,DC=corp,DC=example,DC=com" is cut after the first "DC=" to "corp,DC=example,DC=com",
    ''' then becomes "CORP,EXAMPLE,COM" and finally "CORP.EXAMPLE.COM". The result is always upper
    ''' case.
    ''' </summary>
    Private Function FixDomName(ByVal s As String) As String
        '****************************************************
        '* Make sure the name is a LDAP name
        '****************************************************
        Dim FName As String
        Dim istring As Integer

        Try
            istring = InStr(s.ToUpper(), "DC=")
            If istring > 0 Then
                ' InStr is 1-based, so istring + 3 is the first character after "DC=". Mid returns
                ' only what is available when the requested length runs past the end.
                FName = Mid(s, istring + 3, s.Length)
                FName = FName.ToUpper.Replace("DC=", "")
                FName = FName.Replace(",", ".")
                Return FName
            Else
                ' Thrown only to reach the Catch below. That path shows the message, cancels the
                ' dialog and ends the function with no Return, so it yields Nothing.
                Throw New Exception("usrFormatError: User name is in an incorrect format." & s)
            End If
        Catch ex As Exception
            MsgBox("usrFormatError: User name is in an incorrect format." & s)
            Me.DialogResult = DialogResult.Cancel

        End Try

    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Seeds OtherPhoneStuff with the saved list before showing frmOtherPhone. The result is read
    ''' back from DomUserMod.OtherPhoneStuff only on OK, so Cancel leaves svhomenumberother as it
    ''' was. The pager, mobile, fax and IP phone buttons follow the same pattern.
    ''' </summary>
    Private Sub bnhomephone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnhomephone.Click
        OtherPhoneStuff = svhomenumberother
        Dim x As New frmOtherPhone
        If x.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then svhomenumberother = DomUserMod.OtherPhoneStuff
    End Sub

    ''' <summary>
    ''' Apply: writes the current settings and then reloads them from the directory so the form
    ''' shows what was stored.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        WriteSettings()
        EnumUser(DomUserToModify)
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

    End Sub

    Private Sub bnpager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnpager.Click
        OtherPhoneStuff = svpagerother
        Dim x As New frmOtherPhone
        If x.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then svpagerother = DomUserMod.OtherPhoneStuff
    End Sub

    Private Sub bnmobile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnmobile.Click
        OtherPhoneStuff = svmobileother
        Dim x As New frmOtherPhone
        If x.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then svmobileother = DomUserMod.OtherPhoneStuff
    End Sub

    Private Sub bnfax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnfax.Click
        OtherPhoneStuff = svfaxother
        Dim x As New frmOtherPhone
        If x.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then svfaxother = DomUserMod.OtherPhoneStuff
    End Sub

    Private Sub bnipphone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnipphone.Click
        OtherPhoneStuff = svipphoneother
        Dim x As New frmOtherPhone
        If x.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then svipphoneother = DomUserMod.OtherPhoneStuff
    End Sub

    Private Sub tbUlnprew2k_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUlnprew2k.TextChanged

    End Sub

    ''' <summary>
    ''' An empty pre-Windows 2000 logon name is refused, and the value captured by
    ''' SaveCurrentSettings is put back. Before that snapshot exists, svSamAccountName holds
    ''' whatever it was initialised to.
    ''' </summary>
    Private Sub tbUlnprew2k_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbUlnprew2k.LostFocus
        If tbUlnprew2k.Text.Length = 0 Then
            MsgBox("You must specify a NT4 type User Account Name")
            tbUlnprew2k.Text = svSamAccountName
        End If

    End Sub

    ''' <summary>
    ''' Passes the current workstation list to frmDomLogonTo through DomUserMod.LogonToWorkStations
    ''' and takes it back only on OK.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        DomUserMod.LogonToWorkStations = LoginComputers
        Dim x As New frmDomLogonTo
        If x.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then LoginComputers = DomUserMod.LogonToWorkStations
    End Sub

    ''' <summary>
    ''' Does nothing without a selection. Otherwise it looks up the selected group's RID by its
    ''' distinguished name (the item Tag) and records it in currentGroupRid and the label. Nothing
    ''' is written to the directory in this handler.
    ''' </summary>
    Private Sub SetprimGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetprimGroup.Click
        '******************************************************
        '* Setting the primary group
        '*
        '* Ok so we get the adspath to the group and we get the
        '* rid using an LDAP query on the domain
        '* If they add a group later the primary group field wont be updated
        '*
        '*************************************************
        Dim s As String
        Dim r As Integer
        Dim sSamAccountName As String
        If Me.ListView1.SelectedItems.Count = 0 Then Exit Sub

        s = CStr(Me.ListView1.SelectedItems(0).Tag)
        sSamAccountName = Me.ListView1.SelectedItems(0).Text
        ' GetRid returns 0 when no group in TheDomName has that distinguished name, and 0 is then
        ' stored as the RID.
        r = GetRid(sSamAccountName, s, TheDomName)
        currentGroupRid = r
        Me.lblprimaryGroup.Text = sSamAccountName

    End Sub

    Private Function GetRid(ByVal samAccountName As String, ByVal adsPath As String, ByVal DomName As String) As Integer

        Dim txt As String
        Dim rid As Integer = 0

        Dim Connection As ADODB.Connection = New ADODB.ConnectionClass
        Dim Command As ADODB.Command = New ADODB.CommandClass

        Dim Record As ADODB.Recordset
        Dim Record1 As ADODB.Recordset
        Dim RootDSE As ActiveDs.IADs

        Connection = CreateObject("ADODB.Connection")
        Command = CreateObject("ADODB.Command")

        Connection.Provider = "ADsDSOObject"
        Connection.Open("Active Directory Provider")
        Command.ActiveConnection = Connection

        Dim cmdText As String
        '***********************************************
        '* peculiarity of the LDAP syntax the brackets
        '* are required around the search criteria
        '* http://www.microsoft.com/technet/windows2000serv/
        '* maintain/activedirectory/05ldap.mspx
        '***********************************************
        cmdText = cmdText & "(sAMAaccountName=" & samAccountName & ")"
        ' The ADSI query string has four parts separated by semicolons: the base in angle
        ' brackets, the LDAP filter in parentheses, the attribute list and the scope.
        txt = "<" & "LDAP://" & DomName & ">;" & "(objectclass=Group)" _
            & ";" & "distinguishedname,ADsPath,primaryGroupToken" & ";" & "subtree"
        Command.CommandText = txt
        Record = Command.Execute()
        Dim a As Object
        Dim x As Object

        Do While Not Record.EOF
            a = Record.Fields.Item("PrimaryGroupToken")
            x = Record.Fields.Item("distinguishedname")
            ' The match is a plain equality test against the full distinguished name, so adsPath
            ' must be spelled exactly as the directory returns it.
            If x.value = adsPath Then
                rid = a.value
                Exit Do
            End If
            Record.MoveNext()
        Loop
        Record.Close()
        Connection.Close()
        Record = Nothing
        Record1 = Nothing
        Command = Nothing
        Connection = Nothing
        RootDSE = Nothing
        Return rid

    End Function

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Reads the selected group's grouptype and enables SetprimGroup only when Grouptype's text
    ''' contains "SECURITY" and not "DOMLOCAL". This limits the primary-group choice to security
    ''' groups that are not domain-local.
    ''' </summary>
    Private Sub ListView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.Click
        If Me.ListView1.SelectedItems.Count = 0 Then Exit Sub

        Dim s As String
        Dim w As DirectoryEntry
        Dim r As Integer
        Dim retval As String
        s = Me.ListView1.SelectedItems(0).Tag

        w = New DirectoryEntry("LDAP://" & s)
        r = w.Properties("grouptype").Value
        ' The entry is disposed as soon as the one property has been read, since only r is needed
        ' afterwards.
        w.Dispose()
        retval = Grouptype(r)
        If InStr(retval.ToUpper, "SECURITY") > 0 And InStr(retval.ToUpper, "DOMLOCAL") = 0 Then
            Me.SetprimGroup.Enabled = True
        Else
            Me.SetprimGroup.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Passes the user name to the DmUserGroups dialog through DomUserGroups. On OK that same field
    ''' holds the chosen group paths, separated by ";". Each path not already in ListView1 becomes a
    ''' new item with its Tag set to the path.
    ''' </summary>
    Private Sub bngrAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bngrAdd.Click

        '*******************************************************
        ' Add User to Group
        '**************************************************
        Dim iCount, iCountA As Integer
        Dim blGroupPresent As Boolean
        Dim groupname As DirectoryEntry
        DomUserGroups = TheUserName
        With New DmUserGroups()

            ' CurrentGroups is cleared before the dialog opens. After Cancel, or OK with nothing
            ' chosen, it stays Nothing; after OK it holds only the groups picked in the dialog,
            ' not the whole list.
            CurrentGroups = Nothing

            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If DomUserGroups.Length > 0 Then

                    If InStr(DomUserGroups, ";") > 0 Then
                        CurrentGroups = DomUserGroups.Split(CType(";", Char))
                    Else
                        ReDim CurrentGroups(0)
                        CurrentGroups(0) = DomUserGroups
                    End If

                    For iCount = 0 To CurrentGroups.Length - 1
                        blGroupPresent = False
                        For iCountA = 0 To ListView1.Items.Count - 1

                            ' Tags are compared case-insensitively, so a group already listed
                            ' under different casing is not added again.
                            If CurrentGroups(iCount).ToUpper() = CType(ListView1.Items.Item(iCountA).Tag, String).ToUpper Then
                                blGroupPresent = True
                            End If
                        Next iCountA

                        If blGroupPresent = False Then

                            Dim y As String
                            Dim x As Integer

                            y = CurrentGroups(iCount)
                            ' The display name is taken from the first component of the path by
                            ' dropping its three-character prefix. For example "CN=Sales,OU=x" has
                            ' its first comma at 9, so Mid(y,1,8) gives "CN=Sales" and Mid from 4
                            ' gives "Sales". A path without a comma is shown whole.
                            x = InStr(y.ToUpper, ",")
                            If x > 0 Then
                                y = Mid(y, 1, x - 1)
                                y = Mid(y, 4, y.Length)
                            End If
                            groupname = New DirectoryEntry("LDAP://" & CurrentGroups(iCount))
                            Dim z As String
                            Dim strList(1) As String
                            Dim itm As ListViewItem
                            z = groupname.Properties("description").Value

                            strList(0) = y
                            strList(1) = z
                            itm = New ListViewItem(strList)
                            ' Image index 1 and a Tag holding the full path match the layout that
                            ' SaveCurrentSettings and the remove handler read back.
                            itm.ImageIndex = 1
                            itm.Tag = CurrentGroups(iCount)
                            ListView1.Items.Add(itm)
                        End If
                    Next iCount
                    ' Cleared so the next dialog call does not start from this run's result.
                    DomUserGroups = String.Empty
                End If

            End If

        End With

    End Sub

    Private Sub tpMemberof_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpMemberof.Click

    End Sub

    ''' <summary>
    ''' Removes the selected groups except the one whose text matches the primary-group label;
    ''' selecting that one only shows a warning. CurrentGroups is then rebuilt from the items that
    ''' remain.
    ''' </summary>
    Private Sub bngrRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bngrRemove.Click
        Dim iSel As Integer
        Dim intTemp() As Integer
        Dim blIndexFound As Boolean = False
        Dim iCounter As Integer = 0
        Dim varSelTag As String
        Dim varCheck As String = lblprimaryGroup.Text.ToUpper
        ' Indices are only collected here, and the removal happens in a second pass. Removing
        ' items during this loop would change the selection collection that For Each is walking.
        For Each iSel In Me.ListView1.SelectedIndices()
            varSelTag = Me.ListView1.Items(iSel).Text

            If varSelTag.ToUpper = varCheck.ToUpper Then
                MsgBox("You cant remove the primary group without first assigning a new primary Group")
            Else
                ReDim Preserve intTemp(iCounter)
                intTemp(iCounter) = iSel
                iCounter += 1
                blIndexFound = True
            End If
        Next
        If intTemp Is Nothing Then
            iCounter = -1
        Else
            iCounter = intTemp.Length - 1
        End If

        ' Removal runs from the last collected index down to the first, so removing one item does
        ' not shift the positions of items yet to be removed. For example with indices 1 and 3,
        ' item 3 goes first and item 1 is still at 1.
        Do While iCounter >= 0
            Me.ListView1.Items.RemoveAt(intTemp(iCounter))
            iCounter -= 1
        Loop

        '*********************************
        '* Added this becuase if the user deletes the group
        '* then the compare wouldnt work
        '*******************************
        CurrentGroups = Nothing
        ' Rebuilt from the ListView so later comparisons see the list as it now stands. An empty
        ' list gives a zero-length array.
        ReDim CurrentGroups(ListView1.Items.Count - 1)
        For iSel = 0 To Me.ListView1.Items.Count - 1
            CurrentGroups(iSel) = CType(ListView1.Items.Item(iSel).Tag, String)
        Next


    End Sub


    ''' <summary>
    ''' Sets the enabled state without reading Checked. The sibling rbtscn handler sets the opposite
    ''' state.
    ''' </summary>
    Private Sub rbtslp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtslp.CheckedChanged
        tbtslp.Enabled = True
        tbtscp.Enabled = False
        ddbtsdrive.Enabled = False
    End Sub

    Private Sub rbtscn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtscn.CheckedChanged
        tbtslp.Enabled = False
        tbtscp.Enabled = True
        ddbtsdrive.Enabled = True
    End Sub

    ''' <summary>
    ''' A checked cbsp disables the initial program and start-in boxes. SaveCurrentSettings still
    ''' reads their text either way.
    ''' </summary>
    Private Sub cbsp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbsp.CheckedChanged
        If cbsp.Checked = True Then
            tbInitprogram.Enabled = False
            tbStartIn.Enabled = False
        Else
            tbInitprogram.Enabled = True
            tbStartIn.Enabled = True
        End If
    End Sub


    Private Sub tbtslp_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtslp.TextChanged

    End Sub

    ''' <summary>
    ''' Text containing "\\" is rejected here. The If itself calls Focus(), and the warning and
    ''' second focus call run only when that call returns False.
    ''' </summary>
    Private Sub tbtslp_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbtslp.LostFocus
        If InStr(tbtslp.Text, "\\") > 0 Then
            If tbtslp.Focus = False Then
                tbtslp.Focus()
                MsgBox(tbtslp.Text & " is not an absolute path")
                tbtslp.Focus()
            End If
        End If

    End Sub

    Private Sub tpDialin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpDialin.Click

    End Sub

    Private Sub rbvc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbvc.CheckedChanged
        If rbvc.Checked = True Then
            tbvc.Enabled = True
        Else
            tbvc.Enabled = False
        End If
    End Sub

    Private Sub tbTermserv2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbTermserv2.Click

    End Sub

    Private Sub tbvc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbvc.TextChanged

    End Sub

    ''' <summary>
    ''' An empty caller-ID value is refused. Focus moves to the dial-in tab while the message is
    ''' shown and is then returned to tbvc.
    ''' </summary>
    Private Sub tbvc_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbvc.LostFocus

        If tbvc.Text.Length = 0 Then
            tpDialin.Focus()
            MsgBox("Please enter a value")
            tbvc.Focus()
        End If

    End Sub

    ''' <summary>
    ''' rbsc and rbnc only disable the number box. rbac alone enables it, matching
    ''' SaveCurrentSettings, which stores tbac as the callback number only for rbac.
    ''' </summary>
    Private Sub rbsc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbsc.CheckedChanged
        If rbsc.Checked = True Then
            tbac.Enabled = False
        End If
    End Sub

    Private Sub rbnc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnc.CheckedChanged
        If rbnc.Checked = True Then
            tbac.Enabled = False
        End If
    End Sub

    Private Sub rbac_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbac.CheckedChanged
        If rbac.Checked = True Then
            tbac.Enabled = True
        Else
            tbac.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' OK: settings are written before DialogResult is set, which closes a form shown modally.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.WriteSettings()
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Any change to the expiry choice sets svExpireChanged. Choosing a date with an empty box
    ''' fills it with today's date as MM/DD/YYYY, so month 3 and day 7 become "03/07" followed by
    ''' the four-digit year.
    ''' </summary>
    Private Sub rbExpireson_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbExpireson.CheckedChanged

        svExpireChanged = True

        If rbExpireson.Checked Then
            If tbexpireson.Text.Length = 0 Then
                Dim mon As String = CType(Date.Today.Month, String)
                Dim day As String = CType(Date.Today.Day, String)
                Dim year As String = CType(Date.Today.Year, String)
                Dim s1 As String

                If mon.Length < 2 Then mon = "0" & mon
                If day.Length < 2 Then day = "0" & day
                s1 = mon & "/" & day & "/" & year
                tbexpireson.Text = s1
            End If

        End If
    End Sub

    Private Sub rbNeverExpires_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNeverExpires.CheckedChanged
        svExpireChanged = True
    End Sub

    Private Sub tbexpireson_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbexpireson.TextChanged
        svExpireChanged = True
    End Sub

    ''' <summary>
    ''' currentindex holds the tab that was active before this change, so the check runs when the
    ''' user leaves the Account tab with an expiry date chosen but none entered. It must be updated
    ''' last so the next change sees the previous tab.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        If TabControl1.TabPages.Item(currentindex).Text().ToUpper = "ACCOUNT" Then
            If rbExpireson.Checked = True Then
                If tbexpireson.Text.Length = 0 Then
                    MsgBox("Please specify an expiration date")
                    Me.tbAccount.Show()
                    Me.tbexpireson.Focus()
                End If
            End If
        End If
        currentindex = TabControl1.SelectedIndex
    End Sub

    Private Sub TBEnv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBEnv.Click

    End Sub
End Class
