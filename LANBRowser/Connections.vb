' Lists and deletes the network sessions that a Windows server holds, calling the NetAPI32 session
' functions through Declare statements. Process enumerates sessions at information level 502 and
' copies each fixed-size record, along with the strings it points to, into the private CConted
' array. It then returns the count, and GetConnections is a property wrapper around it. The
' indexed Get properties read that array, so they only make sense after a successful Process call
' and for indexes below the returned count. The default property DELConnection removes sessions,
' and GetConnectError holds the last enumeration status.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class Connections
	Private Const NO_ERROR As Short = 0
	Private Const ERROR_MORE_DATA As Short = 234
	Private Const RESOURCE_ENUM_ALL As Integer = -1
	Private Const ERROR_SUCCESS As Short = 0
	''' <summary>
	''' Mirrors the level-502 session record that NetSessionEnum returns; the name fields hold
	''' pointers to strings inside the API buffer rather than the text, which is why they are
	''' Integers and are read with PtrToStringAuto.
	''' </summary>
	Private Structure sessioninfo_502
		Dim sesi502_cname As Integer
		Dim sesi502_username As Integer
		Dim sesi502_num_opens As Integer
		Dim sesi502_time As Integer
		Dim sesi502_idle_time As Integer
		Dim sesi502_user_flags As Integer
		Dim sesi502_cltype_name As Integer
		Dim sesi502_transport As Integer
	End Structure
	Private Structure dSESSION_INFO_1
		Dim Cname As Integer
		Dim username As Integer
		Dim numopens As Integer
		Dim sesstime As Integer
		Dim idltime As Integer
		Dim FLAGS As Integer
	End Structure
	Dim Mname As String
	''' <summary>
	''' Status of the last NetSessionEnum call made by Process: the failing code, or the final
	''' NO_ERROR after a full enumeration.
	''' </summary>
	Dim ConnectError As Integer
	''' <summary>
	''' Session records from the last Process call, indexed from 0 to the returned count minus 1;
	''' reset to Nothing on construction and at the start of each Process.
	''' </summary>
	Dim CConted() As connectinfo
	Private Declare Auto Function NetAPIBufferFree Lib "NetAPI32.dll" Alias "NetApiBufferFree" (ByVal Ptr As Integer) As Integer
	Private Declare Auto Function NetConnectionEnum Lib "netapi32" (ByVal servrr As String, ByVal qualifier As String, ByVal blevel As Integer, ByRef lpBuffer As Integer, ByRef PrefMaxLen As Integer, ByRef EntriesRead As Integer, ByRef totentries As Integer, ByRef vresume As Integer) As Integer
	Private Declare Auto Function NetSessionDel Lib "netapi32" (ByVal servrr As String, ByVal client As String, ByVal username As String) As Integer
	Private Declare Auto Function NetSessionEnum Lib "NetAPI32.dll" (ByVal servrr As String, ByVal client As String, ByVal user As String, ByVal blevel As Integer, ByRef lpBuffer As Integer, ByRef PrefMaxLen As Integer, ByRef entread As Integer, ByRef totlread As Integer, ByRef vresume As Integer) As Integer
	Private Declare Auto Function GlobalLock Lib "kernel32" (ByVal hMem As Integer) As Integer
	Private Declare Auto Function GlobalUnlock Lib "kernel32" (ByVal hMem As Integer) As Integer
	Private Declare Auto Function GlobalAlloc Lib "kernel32" (ByVal wflags As Integer, ByVal dwBytes As Integer) As Integer
	Private Declare Auto Function GlobalFree Lib "kernel32" (ByVal hMem As Integer) As Integer
	''' <summary>
	''' Deletes matching sessions on the server by calling NetSessionDel and returns its status
	''' code, where NO_ERROR means success. Because this is the default property, indexing the
	''' object with four arguments performs a deletion.
	''' </summary>
	Default Public ReadOnly Property DELConnection(ByVal server As String, ByVal Machine As String, ByVal user As String, ByVal DelUser As Boolean) As Integer
		Get
			Dim error_Renamed As Integer
			Dim Result As Integer
			Dim datencount As Integer
			Dim Svrstr As String
			Dim Zstr As String
			Dim Qlstr As String
			Result = 0
			' - Server name must be provided and in UNC form.
			Svrstr = server
			' - But Mach name must be provided in UNC form.
			Zstr = Machine & vbNullChar
			' Adds the UNC marker only when it is missing, so "PC1" becomes "\\PC1" followed by
			' the terminating null character.
			If VB.Mid(Zstr, 1, 2) <> "\\" Then
				Zstr = "\\" & Zstr
			End If
			Qlstr = user
			' A blank user or the literal NONE is replaced with an empty string before the call.
			If Len(Trim(Qlstr)) = 0 Or Qlstr = "NONE" Then
				Qlstr = ""
			End If
			' - Get the Session information.
			datencount = 0
			Result = 0
			error_Renamed = NetSessionDel(Svrstr, Zstr, Qlstr)

			DELConnection = error_Renamed
		End Get
	End Property
	''' <summary>
	''' These indexed getters read CConted directly, so calling one before any Process call, or with
	''' an index at or beyond the last count, raises an error.
	''' </summary>
	ReadOnly Property GetNumOpens(ByVal index As Short) As Integer
		Get
			GetNumOpens = CConted(index).numopens
		End Get
	End Property
	ReadOnly Property getStime(ByVal index As Short) As String
		Get
			getStime = CConted(index).stime
		End Get
	End Property
	ReadOnly Property GetItime(ByVal index As Short) As String
		Get
			GetItime = CConted(index).itime
		End Get
	End Property
	ReadOnly Property Getuflags(ByVal index As Short) As Integer
		Get
			Getuflags = CConted(index).uflags
		End Get
	End Property
	''' <summary>
	''' Managed copy of one session: Dname holds the client machine and name holds the user, while
	''' stime and itime store the session and idle times converted to text.
	''' </summary>
	Private Structure connectinfo
		Dim name As String
		Dim Dname As String
		Dim numopens As Integer
		Dim stime As String
		Dim itime As String
		Dim uflags As Integer
	End Structure
	ReadOnly Property GetConnectionMachine(ByVal index As Short) As String
		Get
			GetConnectionMachine = CConted(index).Dname
		End Get
	End Property
	ReadOnly Property GetConnectError() As Integer
		Get
			GetConnectError = ConnectError
		End Get
	End Property
	ReadOnly Property GetConnectionName(ByVal index As Short) As String
		Get
			GetConnectionName = CConted(index).name
		End Get
	End Property
	ReadOnly Property GetConnections(ByVal zmach As String) As Short
		Get
			GetConnections = Process(zmach)
		End Get
	End Property
	''' <summary>
	''' Enumerates sessions on Machine page by page. Each NetSessionEnum call fills a buffer that
	''' the API allocates, and the records in it are appended to CConted. The loop repeats while the
	''' API reports ERROR_MORE_DATA, passing qlbufr back as the resume handle. Returns the number of
	''' records, or -1 with ConnectError set when a call fails with any other code.
	''' </summary>
	Public Function Process(ByRef Machine As String) As Short
		Dim bufnaem(512) As Byte
		Dim CC As Integer

		Dim nfosize As Integer
		Dim limit As Boolean

		Dim Hndl As Integer
		' With On Error Resume Next, a failing statement is skipped instead of throwing, so a
		' marshalling failure does not stop the loop.
		On Error Resume Next

		Dim qbuf As String
		Dim bits As String
		Dim sintr As sessioninfo_502
		Dim zstr As String
		Dim mstr As String
		Dim qlstr As String
		Dim hstmach As String
		Dim pbufr As Integer
		Dim Dat As Integer
		Dim qlbufr As Integer
		Dim result As Integer
		Dim e As Integer
		Dim conts As Integer
		Dim ConError As Integer
		Dim entread As Integer
		Dim totlread As Integer
		' Clears any earlier results so that indexes never refer to stale sessions.
		CConted = Nothing

		limit = False
		' - Server name must be provided and in UNC form.
		zstr = Machine & vbNullChar
		' - But Mach name must be provided in UNC form.
		If Machine.ToUpper = MyMachineName.ToUpper Then
			hstmach = vbNullChar
		Else
			hstmach = "\\" & Machine & vbNullChar
		End If
		hstmach = vbNullChar
		' - Get the Session information.
		Dim datencount As Integer
		Dim Level As Short
		Dim zuser As String
		Dim zdata As Integer
		datencount = 0
		qlstr = vbNullChar
		qlbufr = 0
		While Not limit
			Level = 502
			' Requests up to 2048 bytes per call; entread receives the number of records in this
			' page, and qlbufr carries the resume position between calls.
			result = NetSessionEnum(zstr, hstmach, qlstr, Level, pbufr, 2048, entread, totlread, qlbufr)
			' - Is OK so far - lets parse the data.  If NERR_BufTooSmall then more data.
			' - Lets see if there is any more.
			If result <> NO_ERROR And result <> ERROR_MORE_DATA Then
				Process = -1
				ConnectError = result
				Exit Function
			End If
			If result = NO_ERROR Or result = ERROR_MORE_DATA Then
				' - While we have data.
				conts = pbufr
				' The entread records lie back to back from the start of the buffer.
				For Dat = 0 To entread - 1
					'Copy the data into this form.
					Dim o As New System.IntPtr(conts)
					sintr = System.Runtime.InteropServices.Marshal.PtrToStructure(o, GetType(sessioninfo_502))
					o = New System.IntPtr(sintr.sesi502_cname)
					mstr = System.Runtime.InteropServices.Marshal.PtrToStringAuto(o)
					o = New System.IntPtr(sintr.sesi502_username)
					zuser = System.Runtime.InteropServices.Marshal.PtrToStringAuto(o)
					' Grows the array by one slot per record while keeping earlier ones, so
					' datencount always equals the number of filled slots.
					ReDim Preserve CConted(datencount)
					CConted(datencount).numopens = sintr.sesi502_num_opens
					CConted(datencount).Dname = mstr
					CConted(datencount).name = zuser
					CConted(datencount).stime = sintr.sesi502_time
					CConted(datencount).itime = sintr.sesi502_idle_time
					CConted(datencount).uflags = sintr.sesi502_user_flags
					datencount = datencount + 1
					' Moves to the next record by the structure size of eight Integer fields.
					conts = conts + Len(sintr)
				Next Dat
			End If
			If result = ERROR_MORE_DATA Then
				limit = False
				If pbufr > 0 Then
					' Each page's buffer is released before the next call, because the following
					' NetSessionEnum call returns a new buffer in pbufr.
					NetAPIBufferFree(pbufr)
				End If
				pbufr = 0
			End If
			If result = NO_ERROR Then
				limit = True
			End If
		End While
		' - Release the User Info Buffer (pbufr).
		If pbufr > 0 Then
			' - Finally free up the memory allocation.
			NetAPIBufferFree(pbufr)
		End If
		' On a normal exit, result is NO_ERROR, and that becomes the stored status.
		Process = datencount
		ConnectError = result
	End Function
	Private Sub Class_Initialize_Renamed()
		CConted = Nothing
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	Private Sub Class_Terminate_Renamed()
		CConted = Nothing
	End Sub
	Protected Overrides Sub Finalize()
		Class_Terminate_Renamed()
		MyBase.Finalize()
	End Sub
End Class
