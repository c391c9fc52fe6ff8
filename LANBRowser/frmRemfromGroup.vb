' Removes the accounts picked on this form from each group listed in a tab-separated input file,
' using ADSI WinNT binding. On load, FrmINit reads that file into lvgroups and its domain into
' cbdomains, and GetTrusts appends the trusted domains. A one-shot timer then runs Doit2, whose
' worker threads DoUsers and DoGroups fill the pick list through the Invoke-based helpers. Picked
' rows become "domain\name" entries in sgroups, and the check button rewrites each entry through
' VerifyDomainUser and the search dialogs, whose events fill SearchResponse and flcresponse. OK
' removes every sgroups entry from every lvgroups row and reports each outcome in a frmResponse
' window.
Imports System.DirectoryServices
Imports System.Runtime.InteropServices

Public Class frmRemfromGroup
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Set when a selSearch dialog is cancelled. SearchForUser clears it once before its loop, so
	''' after one cancel every later unresolved entry in the same run also opens frmSelCorrect.
	''' </summary>
	Private SearchCancelled As Boolean = False
	''' <summary>
	''' Written by flc_ModEntry while frmSelCorrect is open. SearchForUser copies it into the entry,
	''' and an empty value makes the rebuild drop that entry.
	''' </summary>
	Dim flcresponse As String = String.Empty
	''' <summary>
	''' Cleared before each selSearch dialog, then filled by x1_showdata with one "loc\name" per
	''' event, joined by ";". It is returned as the resolved text, so one typed entry can expand
	''' into several.
	''' </summary>
	Private SearchResponse As String = String.Empty
	Dim GroupToAddTo As String
	''' <summary>
	''' Re-entry guard for Timer1_Tick. Doit2 pumps messages, so ticks can arrive while it is still
	''' running.
	''' </summary>
	Dim intimer As Boolean = False
	Dim FileIsOk As Boolean
	''' <summary>
	''' Set by the caller before the form loads. FrmINit reads it and then deletes it.
	''' </summary>
	Public GroupToAddtoINputfile As String
	''' <summary>
	''' Comes from the file's DOMAIN line and becomes cbdomains item 0. FixLDAPPath also uses it as
	''' the prefix of every second column, including on the worker threads.
	''' </summary>
	Dim Domname As String
    Dim GrScope As Integer
	''' <summary>
	''' Set False and then True by DoUsers itself, even after an error. Doit2 keeps pumping messages
	''' until this flag and GroupsDone are both True.
	''' </summary>
	Dim UsersDone As Boolean
	Dim GroupsDone As Boolean
	Private StopLooking As Boolean = False
	Dim InSearch As Boolean = False
	''' <summary>
	''' Returns a native array of DS_DOMAIN_TRUSTS records, which GetTrusts walks by structure size
	''' and then frees with NetApiBufferFree.
	''' </summary>
	Private Declare Auto Function DsEnumerateDomainTrusts Lib "Netapi32" (ByVal Servername As String, _
	   ByVal Flags As Integer, _
	   ByRef Domains As IntPtr, _
	   ByRef domainCount As Integer) As Integer
	Private Declare Function NetApiBufferFree Lib "netapi32" (ByVal Buffer As IntPtr) As Integer
	Public Declare Auto Function DsGetDcName Lib "netapi32" (ByVal ComputerName As String, _
	   ByVal DomainName As String, _
	   ByRef DomainGuid As Guid, _
	   ByVal SiteName As String, _
	   ByVal Flags As Integer, _
	   ByRef DomainControllerInfo As IntPtr) As Integer

	Dim Group_Scope As Integer = Globals.DMGroupScope

	Private WithEvents x1 As selSearch
	''' <summary>
	''' Created anew for each unresolved entry in SearchForUser. Its ModEntry event sets flcresponse
	''' while the dialog is modal.
	''' </summary>
	Private WithEvents flc As frmSelCorrect
	Private Delegate Sub AddItemDelegate(ByVal lv As ListView, ByVal lvi As ListViewItem)
	Private Delegate Sub SetSortingDelegate(ByVal lv As ListView, ByVal order As SortOrder)
	Private Delegate Function DomainTextDelegate() As String
	Const ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP = 4
	Const ADS_GROUP_TYPE_GLOBAL_GROUP = 2
	Const ADS_GROUP_TYPE_UNIVERSAL_GROUP = 8
	Const SAM_TRUST_ACCOUNT = &H30000002
	Const ADS_GROUP_TYPE_SECURITY_ENABLED = &H80000000
	Const DS_DIRECTORY_SERVICE_REQUIRED As Integer = &H10
	Const DS_DOMAIN_IN_FOREST As Integer = &H1
	Const DS_DOMAIN_DIRECT_OUTBOUND As Integer = &H2
	Const DS_DOMAIN_TREE_ROOT As Integer = &H4
	Const DS_DOMAIN_PRIMARY As Integer = &H8
	Const DS_DOMAIN_NATIVE_MODE As Integer = &H10
	Const DS_DOMAIN_DIRECT_INBOUND As Integer = &H20
	Const DS_IS_FLAT_NAME As Integer = &H10000
	Const DS_IS_DNS_NAME As Integer = &H20000
	Const DS_RETURN_DNS_NAME As Integer = &H40000000
	''' <summary>
	''' Int32.MinValue has only the top bit set, the same bit pattern as &amp;H80000000.
	''' </summary>
	Const DS_RETURN_FLAT_NAME As Integer = Int32.MinValue

	''' <summary>
	''' Maps groupType bits to the scope codes 0, 1 and 2. Bit 4 is tested first, so a value with
	''' several scope bits counts as domain local, and a value with none falls through to the
	''' Integer default of 0. Example: &amp;H80000002 And 4 is 0 and And 2 is 2, so the result is 1.
	''' </summary>
	Private Function Gscope(ByVal i As Integer) As Integer
		'Domain local =4 = 0
		'Global  = 2 = 1
		'Universal = 8 = 2
		If (i And 4) Then
			Gscope = 0
		ElseIf (i And 2) Then
			Gscope = 1
		ElseIf (i And 8) Then
			Gscope = 2
		End If
	End Function
	''' <summary>
	''' PtrToStructure reads the fields in this order from the native buffer. Reordering or adding
	''' fields would misread every field after the change.
	''' </summary>
	<System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
		  Public Structure DOMAIN_CONTROLLER_INFO

		Dim DomainControllerName As String
		Dim DomainControllerAddress As String
		Dim DomainControllerAddressType As Integer
		Dim DomainGuid As Guid
		Dim DomainName As String
		Dim DomainForestName As String
		Dim Flags As Integer
		Dim DcSiteName As String
		Dim ClientSiteName As String
	End Structure
	Private Sub FrmINit()
		Dim F1 As IO.StreamReader = Nothing
		Try
			Dim aline As String
			F1 = New IO.StreamReader(GroupToAddtoINputfile)
			Dim fields() As String
			Dim entry(1) As String
			Dim lvi As ListViewItem
			FileIsOk = False
			aline = F1.ReadLine
			While Not aline Is Nothing
				' A DOMAIN line without a second field, or an ENTRY line with fewer than three,
				' throws here. The outer Catch then stops reading, leaves FileIsOk False and keeps
				' the rows already added.
				fields = aline.Split(vbTab)
				Select Case fields(0).ToUpper
					Case "DOMAIN"
						Domname = fields(1)
					Case "ENTRY"
						entry(0) = fields(1)
						entry(1) = fields(2)
						lvi = New ListViewItem(entry)
						lvi.ImageIndex = 0
						lvgroups.Items.Add(lvi)
				End Select
				aline = F1.ReadLine
			End While
			F1.Close()
			' The file is deleted only after it has been read completely, and a failed delete is
			' ignored.
			Try
				IO.File.Delete(GroupToAddtoINputfile)
			Catch ex As Exception

			End Try
			FileIsOk = True
		Catch ex As Exception
			FileIsOk = False
			If F1 IsNot Nothing Then F1.Close()
		End Try
		' Domname is still Nothing when there was no DOMAIN line or the read failed. Adding an
		' empty string keeps Items(0) valid for the next line.
		If Domname Is Nothing Then Domname = String.Empty
		cbdomains.Items.Clear()
		cbdomains.Items.Add(Domname)
		cbdomains.Text = CStr(cbdomains.Items.Item(0))

		' Trusted domains are appended after the home domain, so item 0 is always the file's
		' domain.
		GetTrusts(Domname)
	End Sub

	Private Sub flc_ModEntry(ByVal Name As String, ByVal Remove As Boolean) Handles flc.ModEntry
		If Remove Then
			flcresponse = String.Empty
		Else
			flcresponse = Name
		End If
	End Sub


	''' <summary>
	''' Passes no computer or site name and requires a directory-service DC. On success it returns
	''' the DC name, and on failure it returns "", which GetTrusts then passes on as the server
	''' name.
	''' </summary>
	Public Function GetDCName(ByVal Domain As String) As String
		Dim result As Integer
		Dim buf As IntPtr
		Dim dcinfo As DOMAIN_CONTROLLER_INFO
		Dim S As String
		Dim s1 As System.Guid
		Dim s2 As String
		S = Nothing
		s2 = Nothing

		result = DsGetDcName(S, Domain, s1, s2, DS_DIRECTORY_SERVICE_REQUIRED, buf)
		If result = 0 Then
			' PtrToStructure copies the strings into managed memory, so the native buffer can be
			' freed before the name is returned.
			dcinfo = Marshal.PtrToStructure(buf, GetType(DOMAIN_CONTROLLER_INFO))
			NetApiBufferFree(buf)
			Return dcinfo.DomainControllerName
		Else
			Return ""
		End If
	End Function


	''' <summary>
	''' GetTrusts steps through the native array by Marshal.SizeOf of this structure. The field
	''' order and types therefore fix both the stride and each record's offsets.
	''' </summary>
	Private Structure DS_DOMAIN_TRUSTS
		<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> _
Dim lpszNetBIOSDomainName As String
		<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> _
		Dim lpszDNSDomainName As String
		Dim luFlags As Integer
		Dim luParentIndex As Integer
		Dim luTrustType As Integer
		Dim luTrustAttributes As Integer
		Dim pSID As IntPtr
		Dim gGUID As Guid
	End Structure

	''' <summary>
	''' Asks the home domain's DC for the directly trusting and directly trusted domains, then adds
	''' each DNS name to cbdomains in the order returned.
	''' </summary>
	Private Sub GetTrusts(ByVal S As String)
		Dim dcount As Integer
		Dim PDC As String
		Dim trustinfo As DS_DOMAIN_TRUSTS
		Dim domobj As IntPtr
		PDC = GetDCName(S)

		'Enumerate all trusts 
		Dim Result As Integer = DsEnumerateDomainTrusts(PDC, DS_DOMAIN_DIRECT_INBOUND Or DS_DOMAIN_DIRECT_OUTBOUND, domobj, dcount)

		Const ERROR_SUCCESS As Integer = 0
		If Result = ERROR_SUCCESS Then
			' successful call - read each returned record.
			Dim HomeMade As System.IntPtr = domobj
			For recs As Integer = 0 To dcount - 1
				trustinfo = CType(Marshal.PtrToStructure(HomeMade, GetType(DS_DOMAIN_TRUSTS)), DS_DOMAIN_TRUSTS)
				cbdomains.Items.Add(trustinfo.lpszDNSDomainName)
				' Move the memory manually to the next record. 
				Dim NewMem As System.IntPtr = New IntPtr(HomeMade.ToInt64 + _
					System.Runtime.InteropServices.Marshal.SizeOf(trustinfo))
				HomeMade = NewMem
			Next
			NetApiBufferFree(domobj)
		Else
			' On failure cbdomains keeps only the home domain, and the error code is logged.
			ZAddtolog("DsEnumerateDomainTrusts failed: " & Result.ToString)
		End If

	End Sub

	''' <summary>
	''' DoUsers and DoGroups run on worker threads, so they reach the form's controls through
	''' AddItem, SetSorting and DomainText, which do the work on the form's thread. Invoke waits
	''' for it, so the lists are complete when a worker sets its done flag.
	''' </summary>
	Private Sub AddItem(ByVal lv As ListView, ByVal lvi As ListViewItem)
		If Me.InvokeRequired Then
			Me.Invoke(New AddItemDelegate(AddressOf AddItem), New Object() {lv, lvi})
		Else
			lv.Items.Add(lvi)
		End If
	End Sub

	Private Sub SetSorting(ByVal lv As ListView, ByVal order As SortOrder)
		If Me.InvokeRequired Then
			Me.Invoke(New SetSortingDelegate(AddressOf SetSorting), New Object() {lv, order})
		Else
			lv.Sorting = order
		End If
	End Sub

	Private Function DomainText() As String
		If Me.InvokeRequired Then
			Return CStr(Me.Invoke(New DomainTextDelegate(AddressOf DomainText)))
		Else
			Return cbdomains.Text
		End If
	End Function

	''' <summary>
	''' Lists every person-category user under the selected domain into lvUsersAndGroups, with the
	''' name, the FixLDAPPath location, the DN as Tag and image 2. An exception adds one "Error" row
	''' and ends the scan, and the rows found so far stay. DebuggerStepThrough keeps the debugger
	''' from stepping into this method.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub DoUsers()
		Try
			Dim intUpperBound As Integer
			Dim X As Integer
			Dim name1 As String
			Dim flags() As Integer
			Dim flags1 As Integer
			Dim entries() As String
			Dim F1 As String
			Dim ouf As String
			Dim MailEnable As Boolean
			Dim C1 As Integer
			UsersDone = False
			' In the SortOrder enum, 1 is Ascending and 0 is None.
			SetSorting(ListView2, 1)
			Dim objADAM As System.DirectoryServices.DirectoryEntry = New System.DirectoryServices.DirectoryEntry("LDAP://" + DomainText())
			Dim objSearcher As System.DirectoryServices.DirectorySearcher = New System.DirectoryServices.DirectorySearcher(objADAM)
			Dim sr As SearchResult
			objSearcher.SearchRoot.Path = "LDAP://" & DomainText()
			objSearcher.Filter = "(&(objectClass=User)(objectCategory=Person))"
			' SizeLimit without a PageSize caps this search at 1000 results. DoGroups sets
			' PageSize instead, so its results come back in pages.
			objSearcher.SizeLimit = 1000
			Dim value As Object
			Dim Prop As ResultPropertyCollection
			Dim value1 As Object
			Dim propname As String
			Dim tries As Integer

			For Each sr In objSearcher.FindAll

				Prop = sr.Properties
				Dim spath As String = String.Empty
				Dim spath1 As String = String.Empty
				Dim spath2 As String = String.Empty
				Dim name As String = String.Empty
				Dim sname As String = String.Empty
				Dim sname1 As String = String.Empty
				Dim sname2 As String = String.Empty

				' For Each keeps the last value of each attribute, which for these single-valued
				' attributes is the only value.
				value = Prop("distinguishedName")
				For Each s As String In value
					sname = s
				Next
				value = Prop("name")
				For Each s As String In value
					spath = s
				Next

				value = Prop("adspath")
				For Each s As String In value
					sname1 = FixLDAPPath(s)
				Next
				If Not MailEnable Then
					Dim entries1(1) As String
					Dim lvi As ListViewItem

					entries1(0) = spath
					entries1(1) = sname1
					lvi = New ListViewItem(entries1)
					lvi.Tag = sname
					lvi.ImageIndex = 2
					AddItem(lvUsersAndGroups, lvi)

				End If


			Next
		Catch ex As Exception
			AddItem(lvUsersAndGroups, New ListViewItem("Error " & ex.Message))
		End Try
		SetSorting(lvUsersAndGroups, 0)
		UsersDone = True
	End Sub


	''' <summary>
	''' Same scan as DoUsers but for groups, and it writes into ListView3 with image 1. It clears
	''' InSearch, which Doit2 and Doit3 set.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub DoGroups()
		Try
			Dim intUpperBound As Integer
			Dim X As Integer
			Dim name1 As String
			Dim flags() As Integer
			Dim flags1 As Integer
			Dim entries() As String
			Dim F1 As String
			Dim C1 As Integer
			Dim I As Integer
			GroupsDone = False
			Dim objADAM As System.DirectoryServices.DirectoryEntry = New System.DirectoryServices.DirectoryEntry("LDAP://" + DomainText())
			Dim objSearcher As System.DirectoryServices.DirectorySearcher = New System.DirectoryServices.DirectorySearcher(objADAM)
			Dim sr As SearchResult
			objSearcher.SearchRoot.Path = "LDAP://" & DomainText()
			objSearcher.Filter = "(objectCategory=group)"
			objSearcher.PageSize = 1000
			Dim value As Object
			Dim Prop As ResultPropertyCollection
			Dim value1 As Object
			Dim propname As String
			Dim tries As Integer
			For Each sr In objSearcher.FindAll

				Prop = sr.Properties
				Dim SCn As String = String.Empty
				Dim spath As String = String.Empty
				Dim spath1 As String = String.Empty
				Dim spath2 As String = String.Empty
				Dim name As String = String.Empty
				Dim sname As String = String.Empty
				Dim sname1 As String = String.Empty
				Dim sname2 As String = String.Empty
				value = Prop("distinguishedName")
				For Each s As String In value
					sname = s
				Next
				value = Prop("name")
				For Each s As String In value
					spath = s
				Next
				value = Prop("adspath")
				value1 = Prop("grouptype")


				name = String.Empty
				For Each s As Integer In value1
					I = s
				Next
				' &HFFFFFFFF is the Integer -1, so I And -1 equals I, and a group is added
				' whenever its groupType is nonzero. Example: &H80000004 passes.
				If I And &HFFFFFFFF Then
					For Each s As String In value
						sname1 = FixLDAPPath(s)
					Next
					Dim entries1(1) As String
					Dim lvi As ListViewItem

					entries1(0) = spath
					entries1(1) = sname1
					lvi = New ListViewItem(entries1)
					lvi.Tag = sname
					lvi.ImageIndex = 1
					AddItem(ListView3, lvi)

				End If
			Next

		Catch ex As Exception
			AddItem(ListView3, New ListViewItem("Error " & ex.Message))
		End Try
		InSearch = False
		GroupsDone = True
	End Sub
	''' <summary>
	''' Appends "domain\name" for each selected row to the existing sgroups text, with ";" between
	''' entries. Example: with domain CORP, ann and Sales selected, and sgroups "CORP\bob", the
	''' result is "CORP\bob;CORP\ann;CORP\Sales". Already-picked names are not filtered, so a name
	''' picked twice appears twice.
	''' </summary>
	Private Sub AddtoPickedList()
		Dim s As String = String.Empty
		Dim sel As Integer
		Dim temp As String
		Dim temp1 As String = sgroups.Text
		temp = ""
		For Each sel In lvUsersAndGroups.SelectedIndices()
			If temp.Length = 0 Then
				temp = temp & cbdomains.Text & "\" & lvUsersAndGroups.Items.Item(sel).Text
			Else
				temp = temp & ";" & cbdomains.Text & "\" & lvUsersAndGroups.Items.Item(sel).Text
			End If
		Next
		temp = temp.Replace(";;", ";")
		If temp1.Length > 0 Then
			sgroups.Text = temp1 & ";" & temp
		Else
			sgroups.Text = temp
		End If
		If sgroups.Text.Length > 0 Then bncheck.Enabled = True
	End Sub
	''' <summary>
	''' Runs both directory scans at once and then appends the groups from ListView3 after the users
	''' in lvUsersAndGroups.
	''' </summary>
	Private Sub Doit2()

		InSearch = True
		lvUsersAndGroups.Items.Clear()
		ListView2.Items.Clear()
		lvUsersAndGroups.Sorting = 0
		ListView2.Sorting = 1
		Dim X As Integer
		Dim t1 As New Threading.Thread(AddressOf DoUsers)
		Dim t2 As New Threading.Thread(AddressOf DoGroups)
		t1.Start()
		t2.Start()
		' DoEvents lets the UI thread run the workers' Invoke calls. Both flags are set only after
		' each worker's last AddItem has returned.
		Do
			Application.DoEvents()
		Loop Until UsersDone = True And GroupsDone = True

		lvUsersAndGroups.Sorting = 0
        ' An "Error" row from DoGroups has no second column, so SubItems(1) throws, and the Catch
        ' skips that row rather than copying it.
        For X = 0 To ListView3.Items.Count - 1
            Try
                Dim entries(1) As String
                Dim lvi As ListViewItem
                entries(0) = ListView3.Items.Item(X).Text
                entries(1) = ListView3.Items.Item(X).SubItems(1).Text
                lvi = New ListViewItem(entries)
                lvi.Tag = ListView3.Items.Item(X).Tag
                lvi.ImageIndex = ListView3.Items.Item(X).ImageIndex
                lvUsersAndGroups.Items.Add(lvi)

            Catch ex As Exception

            End Try
        Next
	End Sub
	''' <summary>
	''' Runs DoUsers alone. When DMGroupsBranch is 0, it also repeats the user search on the UI
	''' thread into ListView2, copies that list across with Copy2To1 and clears ListView2.
	''' </summary>
	Private Sub Doit3()

		InSearch = True
		lvUsersAndGroups.Items.Clear()
		ListView2.Items.Clear()
		lvUsersAndGroups.Sorting = 0
		ListView2.Sorting = 1
		Dim X As Integer
		Dim t1 As New Threading.Thread(AddressOf DoUsers)

		t1.Start()
		' DoUsers fills the lists through this thread, so it is waited for with DoEvents, as in
		' Doit2, rather than with Join.
		Do
			Application.DoEvents()
		Loop While t1.IsAlive

		' A value of 0 selects the branch that CheckGroupTypes labels Windows NT.
		If DMGroupsBranch = 0 Then
			Try
				ListView2.Sorting = 1
				Dim objADAM As System.DirectoryServices.DirectoryEntry = New System.DirectoryServices.DirectoryEntry("LDAP://" + cbdomains.Text)
				Dim objSearcher As System.DirectoryServices.DirectorySearcher = New System.DirectoryServices.DirectorySearcher(objADAM)
				Dim sr As SearchResult
				objSearcher.SearchRoot.Path = "LDAP://" & cbdomains.Text
				objSearcher.Filter = "(&(objectClass=User)(objectCategory=Person))"
				objSearcher.PageSize = 1000
				Dim value As Object
				Dim Prop As ResultPropertyCollection
				Dim value1 As Object
				Dim propname As String
				Dim tries As Integer

				For Each sr In objSearcher.FindAll

					Prop = sr.Properties
					Dim spath As String = String.Empty
					Dim spath1 As String = String.Empty
					Dim spath2 As String = String.Empty
					Dim name As String = String.Empty
					Dim sname As String = String.Empty
					Dim sname1 As String = String.Empty
					Dim sname2 As String = String.Empty

					value = Prop("distinguishedName")
					For Each s As String In value
						sname = s
					Next
					value = Prop("name")
					For Each s As String In value
						spath = s
					Next

					value = Prop("adspath")
					For Each s As String In value
						sname1 = FixLDAPPath(s)
					Next
					If Not False Then
						Dim entries1(1) As String
						Dim lvi As ListViewItem
						entries1(0) = spath
						entries1(1) = sname1
						lvi = New ListViewItem(entries1)
						lvi.Tag = sname
						lvi.ImageIndex = 2
						ListView2.Items.Add(lvi)
					End If
				Next
			Catch ex As Exception
				lvUsersAndGroups.Items.Add("Error " & ex.Message)
			End Try
			lvUsersAndGroups.Sorting = 0
			Copy2To1()
			ListView2.Items.Clear()
		End If
	End Sub


	Private Function FixLDAPPath(ByVal s As String) As String
		Dim I As Integer
		Dim s1 As String
		Dim s2 As String
		s2 = s
		'First let's get rid of LDAP:// 
		s2 = Mid(s2, 8, s2.Length)
		' The split is on every comma, so each RDN becomes one field, and field 0 is never used.
		Dim fields() As String = s2.Split(",")
		s1 = Domname & "\"
		Dim s3 As String = String.Empty
		For I = 1 To fields.Length - 1
			If InStr(fields(I).ToUpper, "DC=") = 0 Then
				If s3.Length > 0 Then s3 = s3 & "\"
				s3 = s3 & Mid(fields(I), 4, fields(I).Length)
			End If
		Next
		Return s1 & s3


	End Function
	''' <summary>
	''' Copies ListView2 rows, including Tag and image, to the end of lvUsersAndGroups. A row
	''' without a second column is skipped by the Catch.
	''' </summary>
	Private Sub Copy2To1()
		Dim X As Integer
		For X = 0 To ListView2.Items.Count - 1
			Try
				Dim entries(1) As String
				Dim lvi As ListViewItem
				entries(0) = ListView2.Items.Item(X).Text
				entries(1) = ListView2.Items.Item(X).SubItems(1).Text
				lvi = New ListViewItem(entries)
				lvi.Tag = ListView2.Items.Item(X).Tag
				lvi.ImageIndex = ListView2.Items.Item(X).ImageIndex
				lvUsersAndGroups.Items.Add(lvi)
			Catch ex As Exception

			End Try
		Next
	End Sub

	''' <summary>
	''' FrmINit runs synchronously under the wait cursor, trust enumeration included. The 500 ms
	''' timer lets the form appear before Doit2 starts the directory scans.
	''' </summary>
	Private Sub frmAddToGroup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		bncheck.Enabled = False
		bnadd.Enabled = False

		Me.Cursor = Cursors.WaitCursor
		FrmINit()
		Me.Cursor = Cursors.Default
		bnadd.Enabled = True
		Timer1.Interval = 500
		Timer1.Enabled = True
	End Sub
	''' <summary>
	''' Group1 is a Gscope code and TargetGroup holds groupType bits, tested late-bound with And. A
	''' branch outside 0 and 1, or a Group1 outside 0 to 2, leaves the default False. Example: in
	''' branch 1, Group1 0 with target &amp;H80000004 at "CN=Admins,CN=Builtin,DC=corp" returns
	''' False because the path contains "CN=BUILTIN,DC=".
	''' </summary>
	Private Function CheckGroupTypes(ByVal Group1 As Integer, ByVal TargetGroup As Object, ByVal adspath As String) As Boolean
		'the scope of TargetGroup must ENCOMPASS group TypeOf
		Select Case DMGroupsBranch
			Case 0	'Windows NT
				Select Case Group1
					Case 0 'Domain Local
						If (TargetGroup And 2) Or (TargetGroup And 8) Or (TargetGroup And 4) Then
							CheckGroupTypes = True
						Else
							CheckGroupTypes = False
						End If
					Case 1	'Global
						If TargetGroup And 2 Then
							CheckGroupTypes = True
						Else
							CheckGroupTypes = False
						End If
					Case 2	'UNiversal
						If (TargetGroup And 2) Or (TargetGroup And 8) Then
							CheckGroupTypes = True
						Else
							CheckGroupTypes = False
						End If
				End Select
			Case 1	'a 2000 ADS domain
				'For Domain Local We need to check 'BUILTIN Domain
				Select Case Group1
					Case 0 'Domain Local
						If (TargetGroup And 4) And (InStr(adspath.ToUpper, "CN=BUILTIN,DC=") = 0) Then
							CheckGroupTypes = True
						Else
							CheckGroupTypes = False
						End If
					Case 1	'Global
						If (TargetGroup And 2) Or (TargetGroup And 4) Or (TargetGroup And 8) Then
							CheckGroupTypes = True
						Else
							CheckGroupTypes = False
						End If
					Case 2	'UNiversal
						If (TargetGroup And 4) Or (TargetGroup And 8) Then
							CheckGroupTypes = True
						Else
							CheckGroupTypes = False
						End If
				End Select
		End Select
	End Function

	''' <summary>
	''' intimer is never reset and the timer is disabled after Doit2 returns, so the scan runs once
	''' for each form instance.
	''' </summary>
	Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
		If intimer Then
			Exit Sub
		End If
		intimer = True
		Doit2()
		Timer1.Enabled = False
	End Sub

    Private Sub bnadd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnadd.Click
        AddtoPickedList()
    End Sub

	Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bncheck.Click
		SearchForUser()
	End Sub
    ''' <summary>
    ''' Checks only the cbdomains items that begin with "\\" and returns the first match. Any
    ''' exception from VerifyLocalUser1 reaches the caller.
    ''' </summary>
    Private Function VerifyLocalUser(ByVal UsrName As String) As String
        'This functions needs to enumerate all devices in the list of trusts (servers) and for each one of them look for Usrname
        'If we find it, this function needs to return \\<Servername>\<Usrname> 
        'It will return at the first match
        Dim x As Integer
        Dim dom As String
        Dim temp As String
        For x = 0 To cbdomains.Items.Count - 1
            dom = CStr(cbdomains.Items.Item(x))
            If InStr(dom, "\\") = 1 Then    'It is a device
                temp = VerifyLocalUser1(dom, UsrName)
                If temp.Length > 0 Then Return temp
            End If
        Next
        Return String.Empty

    End Function
	''' <summary>
	''' Resolves each ";" entry of sgroups and writes the results back. A resolved entry is
	''' replaced, possibly by several ";"-joined names. An unresolved entry is kept as typed unless
	''' the corrector dialog returns OK. The rebuild drops empty entries and the trailing ";".
	''' </summary>
	Private Sub SearchForUser()
		Dim X As Integer
		Dim SearchPath As String
		Dim zpath() As String
		Dim zpath2 As String
		Dim Isuser As Boolean
        If sgroups.Text.Length = 0 Then Exit Sub

		zpath = sgroups.Text.Split(";")
		SearchCancelled = False
		For X = 0 To zpath.Length - 1
			zpath2 = zpath(X)
			Try
				SearchPath = zpath2
				Isuser = False
				'Isuser = True means "this search path points to an User
				zpath2 = VerifyDomainUser(SearchPath)
				If zpath2.Length = 0 Then
					If SearchCancelled Then
						flc = New frmSelCorrect
						flc.EntryName = SearchPath
						If flc.ShowDialog(Me) = DialogResult.OK Then
							zpath(X) = flcresponse
						End If
						flc.Dispose()
					End If
				Else
					zpath(X) = zpath2
				End If
			Catch ex As Exception
				MsgBox("Error during SearchForUser:" & ex.Message)
			End Try
		Next
		Try
			Dim temp As String = String.Empty
			For X = 0 To zpath.Length - 1
				If zpath(X).Length > 0 Then temp = temp & zpath(X) & ";"
			Next

			If temp.Length > 0 Then temp = Mid(temp, 1, temp.Length - 1)
			sgroups.Text = temp
		Catch ex As Exception
			MsgBox("An unexpected error occurred")
		End Try
	End Sub
	''' <summary>
	''' Any binding failure returns "". A match returns the uppercased pair, so "corp" and "ann"
	''' give "CORP\ANN".
	''' </summary>
	Private Function VerifyUser(ByVal dom As String, ByVal Usr As String) As String
		Try
			Dim U As Object = GetObject("WinNT://" & dom & "/" & Usr)
			If Not U Is Nothing Then
				U = Nothing
				Return UCase(dom & "\" & Usr)
			Else
				Return String.Empty
			End If
		Catch ex As Exception
			Return String.Empty
		End Try

	End Function

	Private Function VerifyDomainUser(ByVal Username As String) As String
		Dim I As Integer
		Dim datafields() As String
		Dim thestring As String
		Dim s3 As String
		Dim curdom As String
		Try
			' Only a backslash at position 3 or later, or a leading "\\", takes the direct check.
			' Example: "CORP\ann" has it at 5, so VerifyUser("CORP", "ann") is called, and
			' "\\PC1\ann" calls VerifyUser("PC1", "ann").
			If InStr(Username, "\") > 2 Or InStr(Username, "\\") = 1 Then
				' An exception here, such as "\\PC1" with no second part making datafields(1) out
				' of range, is swallowed, and the name goes on to the domain search below.
				s3 = Username
				If InStr(s3, "\\") = 1 Then s3 = s3.Replace("\\", "")
				datafields = s3.Split("\")
				Return VerifyUser(datafields(0), datafields(1))
			End If
		Catch ex As Exception

		End Try
		'Start with the domain list
		If cbdomains.Items.Count > 1 Then
			For I = 0 To cbdomains.Items.Count - 1
				If InStr(CStr(cbdomains.Items.Item(I)), "\\") = 0 Then	'The idea is to exclude \<Dev_name> 
					thestring = thestring & cbdomains.Items.Item(I)
					If I < cbdomains.Items.Count - 1 Then thestring = thestring & ";"
				End If
			Next

			x1 = New selSearch
			SearchResponse = String.Empty
			x1.SearchRoot = thestring
			x1.SearchFor = Username
			' SearchResponse fills through x1_showdata while the dialog is modal. Cancel also sets
			' SearchCancelled for SearchForUser.
			If x1.ShowDialog(Me) = DialogResult.Cancel Then SearchCancelled = True
			x1.Dispose()
			Return SearchResponse
		Else
			For I = 0 To cbdomains.Items.Count - 1
				curdom = CStr(cbdomains.Items.Item(I))
				If InStr(curdom, "\\") = 0 Then	'The idea is to exclude \<Dev_name> 
					thestring = verifyDomainUser1(curdom, Username)
					If thestring.Length > 0 Then Return thestring
				End If
			Next
			Return String.Empty
		End If
	End Function

    ''' <summary>
    ''' Strips a leading "\\", enumerates the computer's WinNT children and matches users or groups
    ''' by name, ignoring case. The result uses the directory's casing, so "\\PC1" and "ANN" give
    ''' "\\PC1\Ann".
    ''' </summary>
    Private Function VerifyLocalUser1(ByVal thepath As String, ByVal m As String) As String
        Dim thecomputer As String
        Dim server As String
        Dim arch As String
        Dim path As String
        Dim y As Object
        Dim cdname As String
        Dim X As ActiveDs.IADs
		thecomputer = thepath
		If InStr(thecomputer, "\\") = 1 Then
			thecomputer = Mid(thecomputer, 3, thecomputer.Length)
		End If
		For Each X In GetObject("WinNT://" & thecomputer & ",computer")

			cdname = X.Class.ToUpper
			If cdname = "USER" Then
				If X.Name.ToUpper = m.ToUpper Then
					Return "\\" & thecomputer & "\" & X.Name
				End If
			ElseIf cdname = "GROUP" Then
				If m.ToUpper = X.Name.ToUpper Then
					Return "\\" & thecomputer & "\" & X.Name
				End If
			End If
		Next
		Return String.Empty
    End Function
	''' <summary>
	''' Counts the users and groups whose name starts with the mask. More than one match opens
	''' selSearch, exactly one user or one group returns "thepath\name", and none returns "".
	''' </summary>
	Private Function verifyDomainUser1(ByVal thepath As String, ByVal SearchMask As String) As String
		Dim result1 As SearchResultCollection = Nothing
		Dim result2 As SearchResultCollection = Nothing
		Try
            Dim m As String = thepath

            Dim xindex As Integer = 0
            Dim uindex As Integer = 0
            Dim zindex As Integer = 0

            ' The backslash is escaped first; otherwise the backslashes added by \28 and \29 would
            ' be escaped again. Example: "a(b" becomes "a\28b". The * is not escaped, so it still
            ' acts as a wildcard.
            Dim safeMask As String = Replace(Replace(Replace(SearchMask, "\", "\5c"), "(", "\28"), ")", "\29")

            If InStr(m.ToUpper, "LDAP://") = 0 Then m = "LDAP://" + m
            Dim mysearcher As DirectorySearcher = New DirectorySearcher(m)
            mysearcher.PageSize = 1000
            mysearcher.Filter = "(&(objectCategory=user)(name=" & safeMask & "*))"
            mysearcher.SearchRoot.Path = m
            result1 = mysearcher.FindAll
            uindex = result1.Count
            zindex += uindex

            Dim mysearcher1 As DirectorySearcher = New DirectorySearcher(m)
            mysearcher1.PageSize = 1000
            mysearcher1.Filter = "(&(objectCategory=group)(name=" & safeMask & "*))"
            mysearcher1.SearchRoot.Path = m
            result2 = mysearcher1.FindAll
            xindex = result2.Count
            zindex += result2.Count

            ' Example: mask "ann" matching the users ann and anna gives zindex 2, so the user
            ' chooses in the dialog.
            If zindex > 1 Then
                x1 = New selSearch
                SearchResponse = String.Empty
                x1.SearchRoot = thepath
                x1.SearchFor = SearchMask
                If x1.ShowDialog(Me) = DialogResult.Cancel Then SearchCancelled = True
                x1.Dispose()
                Return SearchResponse
            End If
            If uindex = 1 Then
                For Each result As SearchResult In result1
                    Dim de As DirectoryEntry = New DirectoryEntry(result.Path)
                    Dim MyDesc(4) As String
                    MyDesc(0) = de.Name
                    ' de.Name is the RDN, such as "CN=Ann Lee", so the first three characters are
                    ' cut to leave the bare name.
                    If InStr(MyDesc(0).ToUpper(), "CN=") = 1 Then
                        MyDesc(0) = Mid(MyDesc(0), 4, MyDesc(0).Length)
                    End If
                    MyDesc(1) = thepath
                    MyDesc(2) = de.Properties("description").Value
                    de.Dispose()
                    Return thepath & "\" & MyDesc(0)
                Next

            Else
                If Not (result2 Is Nothing) Then
                    For Each result As SearchResult In result2
                        Dim de As DirectoryEntry = New DirectoryEntry(result.Path)
                        Dim MyDesc(4) As String
                        MyDesc(0) = de.Name

                        If InStr(MyDesc(0).ToUpper(), "CN=") = 1 Then
                            MyDesc(0) = Mid(MyDesc(0), 4, MyDesc(0).Length)
                        End If

                        MyDesc(1) = thepath
                        MyDesc(2) = de.Properties("description").Value
                        de.Dispose()
                        Return thepath & "\" & MyDesc(0)

                    Next

                End If
            End If
            Return String.Empty
        Catch ex As Exception
			MsgBox("Error during VerifyDomainUser:" & ex.Message)
			Return String.Empty
		Finally
			' Finally runs on the early Returns as well, so both result collections are disposed
			' on every path.
			If result1 IsNot Nothing Then result1.Dispose()
			If result2 IsNot Nothing Then result2.Dispose()
		End Try
	End Function
	''' <summary>
	''' Each event appends one "loc\name". Two picks give, for example, "CORP\ann;CORP\Sales".
	''' </summary>
	Private Sub x1_showdata(ByVal name As String, ByVal loc As String, ByVal otype As String, ByVal rdata As String) Handles x1.Showdata
		If SearchResponse.Length > 0 Then
			SearchResponse = SearchResponse & ";" & loc & "\" & name
		Else
			SearchResponse = loc & "\" & name
		End If
	End Sub

	Private Sub bnrem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

	End Sub

	Private Sub lvUsersAndGroups_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvUsersAndGroups.SelectedIndexChanged

	End Sub

	''' <summary>
	''' Keeps the check button in step with sgroups, so it is enabled only while there is text to
	''' resolve.
	''' </summary>
	Private Sub sgroups_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sgroups.TextChanged
		If sgroups.Text.Length > 0 Then
			bncheck.Enabled = True
		Else
			bncheck.Enabled = False
		End If
	End Sub

	Private Sub sgroups_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles sgroups.GotFocus

	End Sub


	''' <summary>
	''' SelectedIndices runs in ascending order and is stored back to front, so rows are removed
	''' from the highest index down. Example: selecting 1, 3 and 4 gives {4,3,1}. Removing 1 first
	''' would shift 3 and 4 down by one.
	''' </summary>
	Private Sub bnrem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnrem2.Click
		Dim Sel As Integer
		Dim X As Integer
		If lvgroups.SelectedItems.Count = 0 Then Exit Sub
		Dim SelList(lvgroups.SelectedItems.Count - 1) As Integer
		X = SelList.Length - 1
		For Each Sel In lvgroups.SelectedIndices
			SelList(X) = Sel
			X = X - 1
		Next
		For Sel = 0 To SelList.Length - 1
			lvgroups.Items.RemoveAt(SelList(Sel))
		Next

	End Sub


	''' <summary>
	''' On a modal form, setting DialogResult closes it and returns Cancel to the caller.
	''' </summary>
	Private Sub bncancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bncancel.Click
		If Me.Modal Then
			Me.DialogResult = DialogResult.Cancel
		Else
			Me.Close()
		End If
	End Sub
	Private Sub PerformGroupUserAdd()



	End Sub

	''' <summary>
	''' Tries every picked entry against every group row, so failures are reported one pair at a
	''' time, and the form closes whether or not any removal succeeded. An empty sgroups still
	''' splits into one empty entry.
	''' </summary>
	Private Sub bnok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnok.Click

		If lvgroups.Items.Count > 0 Then
			Try

				Dim s1() As String = sgroups.Text.Split(";")
                Dim X As Integer
                Dim X2 As Integer
				Dim fr As New frmResponse
				fr.Show()
                For X = 0 To lvgroups.Items.Count - 1
                    For X2 = 0 To s1.Length - 1

                        Try
                            Dim a1 As ActiveDs.IADsGroup
                            ' Column 0 is the domain and column 1 the group, from the file's ENTRY
                            ' line.
                            a1 = GetObject("WinNT://" & lvgroups.Items.Item(X).Text & "/" & lvgroups.Items.Item(X).SubItems(1).Text, Nothing)
                            s1(X2) = s1(X2).Replace("\", "/")
                            a1.Remove("WinNT://" & s1(X2))
                            ' SetInfo writes the change to the directory. The success line is
                            ' added only after it returns without an exception.
                            a1.SetInfo()
                            Application.DoEvents()

                            fr.TextBox1.Text = fr.TextBox1.Text & "User " & s1(X2) & "  successfully removed from " & lvgroups.Items.Item(X).Text & "\" & lvgroups.Items.Item(X).SubItems.Item(1).Text & vbCrLf
                            ZAddtoChangelog("User " & s1(X2) & "  successfully removed from " & lvgroups.Items.Item(X).Text & "\" & lvgroups.Items.Item(X).SubItems.Item(1).Text)
                        Catch ex As Exception
                            fr.TextBox1.Text = fr.TextBox1.Text & "Failed to remove user " & s1(X2) & "  to " & lvgroups.Items.Item(X).Text & "\" & lvgroups.Items.Item(X).SubItems.Item(1).Text & " ." & vbCrLf & "    " & ex.Message & vbCrLf
                        End Try
                    Next
                Next
            Catch ex As Exception
                MsgBox("Error removing  from group " & ex.Message)
            End Try
		End If
		If Me.Modal Then
			Me.DialogResult = DialogResult.OK
		Else
			Me.Close()
		End If
	End Sub

	Private Sub lvUsersAndGroups_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvUsersAndGroups.DoubleClick
		AddtoPickedList()
	End Sub

End Class
