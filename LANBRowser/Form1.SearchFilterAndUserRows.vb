' Filters rows of user and shutdown results against each task's search conditions, writes the rows
' that pass to that task's tab-separated log file, and connects the enterprise menu items to query
' dialogs and worker threads. Each handler for the DUsers, ADU and Sdown components packs its
' arguments into a string array in a fixed column order. It then asks GetTaskSearchParms for the
' task's conditions, runs SearchOk, opens the file named by GetTaskLogFile and appends one line.
' SearchOk reads columns by numeric index, so the same condition number means a different
' attribute in each array layout. Most menu actions set GLobals.DetailedQuery, show a modal
' dialog, and only on OK report the task through ShowTaskList and start the work.
Imports System.Management
Imports Microsoft.Win32
Imports System.IO
Imports System.ServiceProcess
Imports System.DirectoryServices
Imports ADODB


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Decides whether one row passes a task's conditions. Each condition gives a column number
    ''' (Field1, read with Val), an operator text (op1) and a comparison value (field2). Text
    ''' comparisons ignore case because ToUpper is applied to both sides. Returns True when there
    ''' are no conditions, and also when an exception escapes the per-condition checks, so a bad
    ''' condition keeps rows rather than dropping them.
    ''' </summary>
    Private Shared Function SearchOk(ByVal SearchOp As GLobals.SearchParameters, ByVal SearchArray() As String) As Boolean
        Dim buf As String
        Dim t As Integer
        ' Nothing or an empty Options array means no filtering, so every row is accepted.
        If SearchOp.Options Is Nothing Then Return True
        If SearchOp.Options.Length = 0 Then Return True
        Dim count = SearchOp.Options.Length
        ' One flag per condition, each starting True. An unrecognised operator, or an inner Try
        ' that throws, leaves its flag True, which counts as a match.
        Dim opbits(SearchOp.Options.Length - 1) As Boolean
        For n As Integer = 0 To opbits.Length - 1
            opbits(n) = True
        Next
        Try


            For i As Integer = 0 To count - 1

                'usernamecol,devnamecol,desccol,deptcol,firstnamecol,fullnamecol,lastnamecol,othername
                'disabledcol,isacctlockedcol,lastlogincol,lastfailedlogincol,badlogincountcol
                'ExpriationCol,PassExpCol,PassLastResetCol,passreqcol, homedir,profile,maxstoragecol,
                'adspath,manager,nameprefix,namesuffix, officelocations, Picturecol,
                'PostalAddrCol,PostalCodesCol,telephonemobilecol,telephonenumbercol,telephonehomecol,TelephonePagerCol
                Dim colfield = CInt(Val(SearchOp.Options(i).Field1))
                ' Val turns a non-numeric Field1 into 0, which selects the first column. An index
                ' past the end of SearchArray throws to the outer Catch. The operator is compared
                ' upper-cased, so "Contains" and "CONTAINS" select the same case.
                Select Case SearchOp.Options(i).op1.ToUpper
                    Case "EQUALS"
                        ' If the column value or field2 is Nothing, ToUpper throws here with no
                        ' inner Try, and the whole loop ends in the outer Catch.
                        If SearchArray(colfield).ToUpper = SearchOp.Options(i).field2.ToUpper Then opbits(i) = True Else opbits(i) = False
                    Case "NOT EQUAL TO"
                        If SearchArray(colfield).ToUpper <> SearchOp.Options(i).field2.ToUpper Then opbits(i) = True Else opbits(i) = False
                    Case "CONTAINS"
                        ' InStr is 1-based and returns 0 when the text is not found, so a result
                        ' above 0 means it occurs anywhere, e.g. "MIN" in "ADMINISTRATOR" gives 3.
                        ' An empty field2 makes InStr return 1, so CONTAINS then matches every
                        ' value and DOES NOT CONTAIN matches none.
                        If InStr(SearchArray(colfield).ToUpper, SearchOp.Options(i).field2.ToUpper) > 0 Then opbits(i) = True Else opbits(i) = False
                    Case "DOES NOT CONTAIN"
                        If InStr(SearchArray(colfield).ToUpper, SearchOp.Options(i).field2.ToUpper) = 0 Then opbits(i) = True Else opbits(i) = False
                    Case "IS GREATER THAN"
                        Try
                            ' Val reads only the leading number and gives 0 when there is none.
                            ' For example, "120 days" against "90" compares 120 > 90 (True), and a
                            ' blank column compares as 0.
                            If Val(SearchArray(colfield).ToUpper) > Val(SearchOp.Options(i).field2.ToUpper) Then opbits(i) = True Else opbits(i) = False
                        Catch ex As Exception
                        End Try
                    Case "IS LESS THAN"
                        Try
                            If Val(SearchArray(colfield).ToUpper) < Val(SearchOp.Options(i).field2.ToUpper) Then opbits(i) = True Else opbits(i) = False
                        Catch ex As Exception
                        End Try
                    Case "BEGINS WITH"
                        Try
                            ' The first occurrence must start at position 1; "ADM" begins "ADMIN"
                            ' (InStr = 1) but not "XADMIN" (InStr = 2).
                            If InStr(SearchArray(colfield).ToUpper, SearchOp.Options(i).field2.ToUpper) = 1 Then opbits(i) = True Else opbits(i) = False
                        Catch ex As Exception
                        End Try
                    Case "ENDS WITH"
                        Try
                            Dim len1 = SearchArray(colfield).Length
                            Dim len2 = SearchOp.Options(i).field2.Length
                            Dim pos = InStrRev(SearchArray(colfield).ToUpper, SearchOp.Options(i).field2.ToUpper)
                            ' The last occurrence must start exactly len2 - 1 characters before
                            ' the end. Example: value "ABCDEF" (len1 6) and field2 "DEF" (len2 3):
                            ' InStrRev gives 4, and 6 - (3 - 1) = 4, so the flag is True. For
                            ' field2 "CDE", InStrRev gives 3, which is not 4, so the flag is
                            ' False.
                            If pos > 0 And pos = len1 - (len2 - 1) Then opbits(i) = True Else opbits(i) = False
                        Catch ex As Exception
                        End Try
                    Case "IS BLANK"
                        Try
                            ' An empty string counts as blank. For Nothing, .Length throws inside
                            ' this Try and the flag keeps its initial True, so a Nothing value is
                            ' also treated as blank.
                            If (SearchArray(colfield) Is Nothing Or SearchArray(colfield).Length = 0) Then opbits(i) = True Else opbits(i) = False
                        Catch ex As Exception
                        End Try
                    Case "IS NOT BLANK"
                        ' Nothing is replaced by an empty string in the caller's own array, which
                        ' is the same array the caller later writes to the log. After that the
                        ' length test is safe.
                        If SearchArray(colfield) Is Nothing Then SearchArray(colfield) = ""
                        If SearchArray(colfield).Length > 0 Then opbits(i) = True Else opbits(i) = False
                End Select
            Next
        Catch ex As Exception
            ' Reached when any check outside an inner Try throws. The row's values are joined with
            ' spaces for the log entry, and True is returned, so the row is still written.
            t = 0
            While (t <= SearchArray.Length - 1)
                buf &= " " & SearchArray(t)
                t = t + 1
            End While
            ZAddtolog("SearchError:" & ex.Message & " Data=" & buf)
            Return True
        End Try

        ' Flags are folded left to right from the first condition, and each later condition's
        ' andoroption (read with Val) decides what its flag does. Example: flags True, False, True
        ' with options 1 and 2 for conditions 1 and 2. Condition 1 has option 1 and flag False, so
        ' the result becomes False. Condition 2 has option 2 and flag True, so the result becomes
        ' True again.
        Dim result = opbits(0)
        For i As Integer = 1 To count - 1
            Select Case Val(SearchOp.Options(i).andoroption)
                Case 2 ' "AND"
                    If opbits(i) = True Then result = True ' follow truth table
                Case 1 ' "OR"
                    If opbits(i) = False Then result = False
                ' A value of 0, or any value not listed, leaves the result unchanged, so that
                ' condition's flag has no effect on the outcome.
                Case 0 ' "NOT"
            End Select
        Next
        Return result
    End Function

    ''' <summary>
    ''' Handles a basic user record for task thenumber. Name, comment, full name and domain form a
    ''' four-column row (indices 0 to 3 for search conditions), which is filtered and then appended
    ''' as one tab-separated line to the task's log.
    ''' </summary>
    Private Sub NBU_UserInfoz(ByVal Username As String, ByVal Usercomment As String, _
    ByVal fullname As String, ByVal Domain As String, ByVal isdisabled As Boolean, ByVal thenumber As Integer)

        Dim arr(3) As String

        arr(0) = Username
        arr(1) = Usercomment
        arr(2) = fullname
        arr(3) = Domain

        Dim LVI As New ListViewItem(arr)
        If isdisabled = True Then LVI.ImageIndex = 0 Else LVI.ImageIndex = 1
        Dim MySearchParms As GLobals.SearchParameters
        ' The row is filtered only when GetTaskSearchParms returns True; otherwise it is logged
        ' unconditionally.
        If GetTaskSearchParms(thenumber, MySearchParms) = True Then
            If SearchOk(MySearchParms, arr) = False Then Exit Sub
        End If

        Dim mylogfilename = GetTaskLogFile(thenumber)
        Dim sDataFS As FileStream
        Try
            ' Append opens the log and positions at its end. If that throws, the code tries to
            ' create the file instead, so each accepted row adds one line to the task's file.
            sDataFS = New FileStream(mylogfilename, FileMode.Append)
        Catch ex As Exception
            sDataFS = New FileStream(mylogfilename, FileMode.Create)
        End Try
        Dim LogDataSW As New StreamWriter(sDataFS)

        Dim msg As String
        Dim count As Integer

        ' Columns are joined with tabs in array order, e.g. "user1<TAB>comment<TAB>Full
        ' Name<TAB>DOMAIN". An empty or Nothing value still produces its tab, so column positions
        ' stay aligned.
        msg = arr(0)
        For count = 1 To arr.Length - 1
            msg &= vbTab & arr(count)
        Next
        LogDataSW.WriteLine(msg)
        ' Closing the StreamWriter flushes the line and also closes the FileStream under it,
        ' releasing the file for the next row.
        LogDataSW.Close()
    End Sub


    ''' <summary>
    ''' Handles the shorter 13-field user record. In this layout, search condition numbers map as 0
    ''' user name, 4 disabled, 5 locked, 6 last login and 12 groups, which differs from the longer
    ''' layouts below.
    ''' </summary>
    Private Sub dusers_UserDetailWinNTbL(ByVal Username As String, ByVal devname As String, ByVal description As String, ByVal fullname As String, ByVal disabled As String, ByVal IsAcctLocked As String, _
    ByVal LastLogin As String, ByVal homedir As String, ByVal LoginScript As String, ByVal profile As String, _
        ByVal maxstorage As String, ByVal adspath As String, ByVal groups As String, ByVal TheNumber As Integer) Handles DUsers.UserDetailWinNTbL
        ' create file name
        Dim MySearchParms As GLobals.SearchParameters
        Dim mynumber As Integer = TheNumber
        ' New String(12) declares indices 0 to 12, matching the 13 values listed; their order
        ' fixes the column numbers that conditions use.
        Dim arr As String() = New String(12) {Username, devname, description, fullname, disabled, IsAcctLocked, LastLogin, homedir, LoginScript, profile, maxstorage, adspath, groups}
        If (GetTaskSearchParms(mynumber, MySearchParms) = True) Then
            If SearchOk(MySearchParms, arr) = False Then Exit Sub
        End If
        Dim mylogfilename = GetTaskLogFile(mynumber)
        Dim sDataFS As FileStream
        Try
            sDataFS = New FileStream(mylogfilename, FileMode.Append)
        Catch ex As Exception
            sDataFS = New FileStream(mylogfilename, FileMode.Create)
        End Try
        Dim LogDataSW As New StreamWriter(sDataFS)
        Dim msg = arr(0)
        For count As Integer = 1 To arr.Length - 1
            msg &= vbTab & arr(count)
        Next
        LogDataSW.WriteLine(msg)
        LogDataSW.Close()

    End Sub

    ''' <summary>
    ''' Handles the full 45-field user record. Condition numbers 0 to 10 (user name through last
    ''' login) agree with the column list in SearchOk. From index 11 on they differ, because this
    ''' layout adds last logoff, bad login address and other fields.
    ''' </summary>
    Private Sub dusers_UserDetailWinNT(ByVal Username As String, ByVal devname As String, ByVal description As String, _
    ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, _
    ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, _
    ByVal LastLogin As String, ByVal LastLogoff As String, ByVal lastfailedlogin As String, ByVal badloginaddress As String, _
    ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, ByVal passminlength As String, ByVal PassRequired As String, _
    ByVal requniquepass As String, ByVal homedir As String, ByVal loginhours As String, ByVal LoginScript As String, ByVal workstations As String, ByVal maxlogins As String, _
    ByVal graceloginallowed As String, ByVal graceloginsleft As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, _
    ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, _
    ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, _
    ByVal groups As String, ByVal mynumber As Integer) Handles DUsers.UserDetailWinNTb
        Dim MySearchParms As GLobals.SearchParameters
        ' New String(44) declares 45 elements, indices 0 to 44, in exactly the order of the
        ' parameters; groups is last at 44.
        Dim arr As String() = New String(44) {Username, devname, description, Dept, firstname, fullname, lastname, othername, disabled, IsAcctLocked, LastLogin, LastLogoff, lastfailedlogin, badloginaddress, badlogincount, _
        expirationdate, PassExpireDate, PassLastReset, passminlength, PassRequired, requniquepass, homedir, loginhours, LoginScript, workstations, maxlogins, graceloginallowed, graceloginsleft, _
                                               profile, maxstorage, adspath, manager, nameprefix, namesuffix, _
                                                officelocations, picture, postaladdress, postalcodes, telephonemobile, telephonenumber, telephonehome, _
                                                telephonePager, Title, uHomedir, groups}
        If GetTaskSearchParms(mynumber, MySearchParms) = True Then
            If SearchOk(MySearchParms, arr) = False Then Exit Sub
        End If
        Dim mylogfilename = GetTaskLogFile(mynumber)


        Dim sDataFS As FileStream
        Try
            sDataFS = New FileStream(mylogfilename, FileMode.Append)
        Catch ex As Exception
            sDataFS = New FileStream(mylogfilename, FileMode.Create)
        End Try
        Dim LogDataSW As New StreamWriter(sDataFS)
        Dim count As Integer
        Dim msg As String
        msg = arr(0)
        ' The bound 44 is the last index of arr, so it must change together with the array
        ' initializer above.
        For count = 1 To 44
            msg &= vbTab & arr(count)
        Next
        LogDataSW.WriteLine(msg)
        LogDataSW.Close()

    End Sub

    ''' <summary>
    ''' Handles the 37-field record. Condition numbers follow the column list in SearchOk up to
    ''' index 17 (home directory), e.g. 11 last failed login and 12 bad login count; from 18 on,
    ''' login script and workstations shift the rest.
    ''' </summary>
    Private Sub dusers_UserDetailWinNTbS(ByVal Username As String, ByVal devname As String, _
                                 ByVal description As String, ByVal Dept As String, _
                                 ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, _
                                 ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, _
                                 ByVal LastLogin As String, _
                                 ByVal lastfailedlogin As String, _
                                 ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, _
                                 ByVal PassLastReset As String, _
                                 ByVal PassRequired As String, _
                                 ByVal homedir As String, ByVal LoginScript As String, ByVal workstations As String, _
                                 ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, _
                                 ByVal nameprefix As String, ByVal namesuffix As String, _
                                 ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, _
                                 ByVal telephonemobile As String, _
                                 ByVal telephonenumber As String, ByVal telephonehome As String, _
                                 ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, _
                                 ByVal groups As String, ByVal myNumber As Integer) Handles DUsers.UserDetailWinNTbS
        Dim MySearchParms As GLobals.SearchParameters
        ' New String(36) gives 37 elements, indices 0 to 36, with groups last.
        Dim arr As String() = New String(36) {Username, devname, description, Dept, firstname, fullname, lastname, othername, disabled, IsAcctLocked, LastLogin, lastfailedlogin, _
        badlogincount, expirationdate, PassExpireDate, _
        PassLastReset, PassRequired, _
        homedir, LoginScript, workstations, profile, maxstorage, adspath, manager, _
                                                nameprefix, namesuffix, officelocations, picture, postaladdress, postalcodes, telephonemobile, _
                                                telephonenumber, telephonehome, telephonePager, Title, uHomedir, groups}
        If GetTaskSearchParms(myNumber, MySearchParms) = True Then
            If SearchOk(MySearchParms, arr) = False Then Exit Sub
        End If
        Dim mylogfilename = GetTaskLogFile(myNumber)
        Dim sDataFS As FileStream
        Try
            sDataFS = New FileStream(mylogfilename, FileMode.Append)
        Catch ex As Exception
            sDataFS = New FileStream(mylogfilename, FileMode.Create)
        End Try
        Dim LogDataSW As New StreamWriter(sDataFS)
        Dim count As Integer
        Dim msg As String

        msg = arr(0)
        For count = 1 To arr.Length - 1
            msg &= vbTab & arr(count)
        Next
        LogDataSW.WriteLine(msg)
        LogDataSW.Close()

    End Sub

    ''' <summary>
    ''' Uses the same 37-column layout and logging as dusers_UserDetailWinNTbS but is raised by
    ''' ADU.UserDetailWinNTbSD, so a condition's column number means the same field for both
    ''' sources.
    ''' </summary>
    Private Sub adu_UserDetailWinNTbS(ByVal Username As String, ByVal devname As String, _
                                 ByVal description As String, ByVal Dept As String, _
                                 ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, _
                                 ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, _
                                 ByVal LastLogin As String, _
                                 ByVal lastfailedlogin As String, _
                                 ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, _
                                 ByVal PassLastReset As String, _
                                 ByVal PassRequired As String, _
                                 ByVal homedir As String, ByVal LoginScript As String, ByVal workstations As String, _
                                 ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, _
                                 ByVal nameprefix As String, ByVal namesuffix As String, _
                                 ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, _
                                 ByVal telephonemobile As String, _
                                 ByVal telephonenumber As String, ByVal telephonehome As String, _
                                 ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, _
                                 ByVal groups As String, ByVal myNumber As Integer) Handles ADU.UserDetailWinNTbSD
        Dim MySearchParms As GLobals.SearchParameters
        Dim arr As String() = New String(36) {Username, devname, description, Dept, firstname, fullname, lastname, othername, disabled, IsAcctLocked, LastLogin, lastfailedlogin, _
        badlogincount, expirationdate, PassExpireDate, _
        PassLastReset, PassRequired, _
        homedir, LoginScript, workstations, profile, maxstorage, adspath, manager, _
                                                nameprefix, namesuffix, officelocations, picture, postaladdress, postalcodes, telephonemobile, _
                                                telephonenumber, telephonehome, telephonePager, Title, uHomedir, groups}
        If GetTaskSearchParms(myNumber, MySearchParms) = True Then
            If SearchOk(MySearchParms, arr) = False Then Exit Sub
        End If
        Dim mylogfilename = GetTaskLogFile(myNumber)

        Dim sDataFS As FileStream
        Try
            sDataFS = New FileStream(mylogfilename, FileMode.Append)
        Catch ex As Exception
            sDataFS = New FileStream(mylogfilename, FileMode.Create)
        End Try
        Dim LogDataSW As New StreamWriter(sDataFS)
        Dim count As Integer
        Dim msg As String

        msg = arr(0)
        For count = 1 To arr.Length - 1
            msg &= vbTab & arr(count)
        Next
        LogDataSW.WriteLine(msg)
        LogDataSW.Close()

    End Sub


    ''' <summary>
    ''' Uses the same 45-column layout and log format as dusers_UserDetailWinNT, raised by
    ''' ADU.UserDetailWinNTb. Because it is Shared, it uses no instance members of the form.
    ''' </summary>
    Private Shared Sub adu_UserDetailWinNT(ByVal Username As String, ByVal devname As String, ByVal description As String, _
    ByVal Dept As String, ByVal firstname As String, ByVal fullname As String, ByVal lastname As String, _
    ByVal othername As String, ByVal disabled As String, ByVal IsAcctLocked As String, _
    ByVal LastLogin As String, ByVal LastLogoff As String, ByVal lastfailedlogin As String, ByVal badloginaddress As String, _
    ByVal badlogincount As String, ByVal expirationdate As String, ByVal PassExpireDate As String, ByVal PassLastReset As String, _
    ByVal passminlength As String, ByVal PassRequired As String, _
    ByVal requniquepass As String, ByVal homedir As String, ByVal loginhours As String, ByVal LoginScript As String, ByVal workstations As String, ByVal maxlogins As String, _
    ByVal graceloginallowed As String, ByVal graceloginsleft As String, ByVal profile As String, ByVal maxstorage As String, ByVal adspath As String, ByVal manager As String, _
    ByVal nameprefix As String, ByVal namesuffix As String, ByVal officelocations As String, ByVal picture As String, ByVal postaladdress As String, ByVal postalcodes As String, _
    ByVal telephonemobile As String, ByVal telephonenumber As String, ByVal telephonehome As String, ByVal telephonePager As String, ByVal Title As String, ByVal uHomedir As String, _
    ByVal groups As String, ByVal mynumber As Integer) Handles ADU.UserDetailWinNTb
        Dim MySearchParms As GLobals.SearchParameters

        Dim arr As String() = New String(44) {Username, devname, description, Dept, firstname, fullname, lastname, othername, disabled, IsAcctLocked, LastLogin, LastLogoff, lastfailedlogin, badloginaddress, badlogincount, _
        expirationdate, PassExpireDate, PassLastReset, passminlength, PassRequired, requniquepass, homedir, loginhours, LoginScript, workstations, maxlogins, graceloginallowed, graceloginsleft, _
                                               profile, maxstorage, adspath, manager, nameprefix, namesuffix, _
                                                officelocations, picture, postaladdress, postalcodes, telephonemobile, telephonenumber, telephonehome, _
                                                telephonePager, Title, uHomedir, groups}
        If GetTaskSearchParms(mynumber, MySearchParms) = True Then
            If SearchOk(MySearchParms, arr) = False Then Exit Sub
        End If
        Dim mylogfilename = GetTaskLogFile(mynumber)

        Dim sDataFS As FileStream
        Try
            sDataFS = New FileStream(mylogfilename, FileMode.Append)
        Catch ex As Exception
            sDataFS = New FileStream(mylogfilename, FileMode.Create)
        End Try
        Dim LogDataSW As New StreamWriter(sDataFS)
        Dim count As Integer
        Dim msg As String

        msg = arr(0)
        ' Hard-coded to the last index, 44, of the 45-element array, like the matching loop in
        ' dusers_UserDetailWinNT.
        For count = 1 To 44
            msg &= vbTab & arr(count)
        Next
        LogDataSW.WriteLine(msg)
        LogDataSW.Close()

    End Sub



    ''' <summary>
    ''' The task name is stored in the global before the dialog opens, and ShowTaskList reads the
    ''' global back afterwards. Only an OK result starts work. StartTimerIfNeeded runs before
    ''' ServicesThread1 is started on a new thread, so this method returns without waiting for the
    ''' query.
    ''' </summary>
    Private Sub Ent_Services()
        GLobals.DetailedQuery = "Services"
        Dim frm2 As New frmDetailedQuery
        Dim dlgres = frm2.ShowDialog(Me)
        If dlgres = DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)
            StartTimerIfNeeded()
            Dim mythread As New System.Threading.Thread(AddressOf ServicesThread1)
            mythread.Start()
        End If
    End Sub

    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Services_Ent.Click
        Ent_Services()
    End Sub




    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Eventlogs_enterprise.Click
        doeventlogE()
    End Sub


    Private Sub DUsers_UserDetailsb(ByVal zName As String, ByVal Username As String, ByVal Fullname As String, ByVal Desc As String, ByVal adsPath As String,
                                    ByVal Enabled As String, ByVal IsAcctLocked As String, ByVal LastLogin As String, ByVal LastLogoff As String,
                                    ByVal PassLastReset As String, ByVal PassRequired As String, ByVal BadLoginCount As Integer, ByVal Expires As String,
                                    ByVal LoginScript As String, ByVal Homedir As String, ByVal MaxStorage As String, ByVal hoomepage As String, ByVal ugroups As String, ByVal TheNumber As Integer)
    End Sub

    Private Sub Groups_Enterprise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim frm2 As New frmDetailedQuery
        GLobals.DetailedQuery = "Groups"
        frm2.ShowDialog(Me)
    End Sub


    ''' <summary>
    ''' Starts ShowSubmitting on a second thread, sleeps 3 milliseconds, then Join blocks the caller
    ''' until that thread's method has returned.
    ''' </summary>
    Private Sub SubmitFormThread()
        Dim Thread1 As New System.Threading.Thread(AddressOf ShowSubmitting)
        Thread1.Start()
        System.Threading.Thread.Sleep(3)
        Thread1.Join()
        Thread1.Abort()
    End Sub

    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over this method instead of into it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub ShowSubmitting()
        submit_form.Show()
    End Sub

    ''' <summary>
    ''' After OK, Connections_ENT runs on the calling thread, not a new one. submit_form is hidden
    ''' whatever the dialog returned.
    ''' </summary>
    Private Sub Connect_Ent()
        GLobals.DetailedQuery = "Connections"
        Dim frm2 As New frmDetailedQuery
        Dim tryer = frm2.ShowDialog(Me)

        If tryer = DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)
            Connections_ENT()
        End If
        submit_form.Visible = False
    End Sub

    Private Sub Connections_Enterprise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Connections_Enterprise.Click
        Connect_Ent()
    End Sub


    Private Sub DiskInfo_Enterprise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiskInfo_Enterprise.Click
        DoDiskInfoE()
    End Sub


    ''' <summary>
    ''' Follows the same dialog-then-run order as Connect_Ent, calling Shareinfo_Ent directly after
    ''' OK.
    ''' </summary>
    Private Sub Ent_Shares()
        GLobals.DetailedQuery = "Shares"
        Dim frm2 As New frmDetailedQuery
        Dim tryer = frm2.ShowDialog(Me)
        If tryer = DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)
            Shareinfo_Ent()
        End If
    End Sub

    Private Sub Shares_enterprise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Shares_enterprise.Click
        Ent_Shares()
    End Sub

    Private Sub Hardware_Enterprise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub Netinfo_Enterprise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Netinfo_Enterprise.Click
        donetworkinfo()
    End Sub


    Private Sub Openfiles_enterprise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Openfiles_enterprise.Click
        DoOpenfiles()
    End Sub

    Private Sub InstalledApps_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ScheduledJobs_Ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Processes_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Processes_ent.Click
        doprocessesEnt()
    End Sub


    ''' <summary>
    ''' Writes "&lt;task&gt; submitted" into the third status bar panel (index 2). The task list
    ''' window is shown only when GLobals.ShowTaskListDLG is set.
    ''' </summary>
    Private Sub ShowTaskList(ByVal taskname As String)
        StatusBar1.Panels(2).Text = taskname + " submitted"
        If GLobals.ShowTaskListDLG Then
            tasklist.Show()
        End If
    End Sub

    ''' <summary>
    ''' The thread object is created first but does not run until Start, so UseAuthentication is
    ''' already False and StartTimerIfNeeded has run when RemoteTimeThread1 begins.
    ''' </summary>
    Private Sub RemoteTime_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoteTime_ent.Click
        GLobals.DetailedQuery = "RemoteTime"
        Dim frm2 As New frmDetailedQuery

        Dim tryer = frm2.ShowDialog(Me)
        If tryer = DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)

            Dim mythread As New System.Threading.Thread(AddressOf RemoteTimeThread1)
            UseAuthentication = False
            StartTimerIfNeeded()
            mythread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Uses frmDetailedQuery2 rather than frmDetailedQuery. The rest follows the same order: set
    ''' the global, open the dialog, and on OK clear UseAuthentication, call StartTimerIfNeeded and
    ''' start the worker thread.
    ''' </summary>
    Private Sub searchfor_hotfix_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles searchfor_hotfix_ent.Click
        GLobals.DetailedQuery = "Search For Hotfix"
        Dim frm3 As New frmDetailedQuery2

        Dim tryer = frm3.ShowDialog(Me)
        If tryer = DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)
            Dim mythread As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf SearchforHotFixThread1))
            UseAuthentication = False
            StartTimerIfNeeded()
            mythread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Same sequence as the hotfix search, with the standard frmDetailedQuery dialog and
    ''' DispHotFixThread1 as the worker.
    ''' </summary>
    Private Sub Display_hotfix_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Display_hotfix_ent.Click
        GLobals.DetailedQuery = "Display Hotfix"
        Dim frm2 As New frmDetailedQuery

        Dim tryer = frm2.ShowDialog(Me)
        If tryer = DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)

            Dim mythread As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf DispHotFixThread1))
            UseAuthentication = False
            StartTimerIfNeeded()
            mythread.Start()
        End If
    End Sub
    ''' <summary>
    ''' Shutdown/Restart uses its own dialog, frmShutdownRestart. On OK, ShutdownThread1 starts on a
    ''' new thread after UseAuthentication is cleared and the timer check runs.
    ''' </summary>
    Private Sub DoShutDown()
        GLobals.DetailedQuery = "Shutdown/Restart"
        Dim frm As New frmShutdownRestart

        Dim tryer = frm.ShowDialog(Me)
        If tryer = DialogResult.OK Then
            ShowTaskList(GLobals.DetailedQuery)

            Dim mythread As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf ShutdownThread1))
            UseAuthentication = False
            StartTimerIfNeeded()
            mythread.Start()
        End If
    End Sub


    Private Sub Shutdown_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Shutdown_ent.Click
        DoShutDown()
    End Sub


    ''' <summary>
    ''' Receives one shutdown result per device from Sdown. The row has two columns for search
    ''' conditions, 0 device name and 1 status, and is logged unfiltered when the task has no search
    ''' parameters.
    ''' </summary>
    Private Sub sdown_showdata(ByVal devname As String, ByVal shutdownstatus As String, ByVal tasknumber As Integer) Handles Sdown.ShowData
        ' create file name
        Dim mysearchparms As GLobals.SearchParameters
        Dim arr As String() = New String(1) {devname, shutdownstatus}

        If GetTaskSearchParms(tasknumber, mysearchparms) = True Then
            If SearchOk(mysearchparms, arr) = False Then Exit Sub
        End If

        Dim mylogfilename = GetTaskLogFile(tasknumber)
        Dim sDataFS As FileStream
        Try
            sDataFS = New FileStream(mylogfilename, FileMode.Append)
        Catch ex As Exception
            sDataFS = New FileStream(mylogfilename, FileMode.Create)
        End Try
        Dim LogDataSW As New StreamWriter(sDataFS)

        Dim count As Integer
        Dim msg = arr(0)

        For count = 1 To arr.Length - 1
            msg &= vbTab & arr(count)
        Next
        LogDataSW.WriteLine(msg)
        LogDataSW.Close()
    End Sub

End Class
