' Enumerates and deletes SMB sessions on a remote Windows server through the NetApi32 session
' functions, keeping a snapshot of the last enumeration for indexed lookups. Process, which
' GetConnections forwards to, calls NetSessionEnum at level 502 page by page. For each returned
' record it copies the client machine, user, open count, times and flags into the private CConted
' array and raises ShowConnections, raises NoConnections when the server reports none, and frees
' each API buffer. The Get* accessors read CConted by index, so they only make sense after Process
' has run. The default DELConnection property ends one session with NetSessionDel and returns its
' status code.
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Class Connections
    'Speicher Allocation
    Private Declare Auto Function GlobalLock Lib "kernel32" (ByVal hMem As Integer) As Integer
    Private Declare Auto Function GlobalUnlock Lib "kernel32" (ByVal hMem As Integer) As Integer
    Private Declare Auto Function GlobalAlloc Lib "kernel32" (ByVal wflags As Integer, _
             ByVal dwBytes As Integer) As Integer
    Private Declare Auto Function GlobalFree Lib "kernel32" (ByVal hMem As Integer) As Integer
    Const NO_ERROR As Short = 0
    Const ERROR_MORE_DATA As Short = 234
    Const RESOURCE_ENUM_ALL As Integer = -1
    Const ERROR_SUCCESS As Short = 0
    Private Declare Auto Function NetAPIBufferFree Lib "NetAPI32.dll" Alias "NetApiBufferFree" (ByVal Ptr As Integer) As Integer
    Private Declare Auto Function NetConnectionEnum Lib "netapi32" (ByVal servrr As String, _
                    ByVal qualifier As String, ByVal blevel As Integer, _
           ByRef lpBuffer As Integer, ByRef PrefMaxLen As Integer, _
          ByRef EntriesRead As Integer, ByRef totentries As Integer, ByRef vresume As Integer) As Integer
    Private Declare Auto Function NetSessionDel Lib "netapi32" (ByVal servrr As String, _
                    ByVal client As String, ByVal username As String) As Integer
    Private Declare Auto Function NetSessionEnum Lib "NetAPI32.dll" (ByVal servrr As String, _
                    ByVal client As String, ByVal user As String, ByVal blevel As Integer, _
           ByRef lpBuffer As Integer, ByRef PrefMaxLen As Integer, _
          ByRef entread As Integer, ByRef totlread As Integer, ByRef vresume As Integer) As Integer
    ''' <summary>
    ''' Raised once per session found, with CDevice the client machine and CUser the user; dw and ID
    ''' pass through unchanged from the Process call.
    ''' </summary>
    Public Event ShowConnections(ByVal Server As String, ByVal CDevice As String, ByVal CUser As String, ByVal dw As DWGMod.DWEntries, ByVal ID As Integer)
    ''' <summary>
    ''' Raised when a successful call reports zero sessions in total; CDevice then receives the
    ''' Chr(0) that Process uses as its user filter.
    ''' </summary>
    Public Event NoConnections(ByVal Server As String, ByVal CDevice As String, ByVal dw As DWGMod.DWEntries, ByVal ID As Integer)
    ''' <summary>
    ''' One stored session: name holds the user, Dname the client machine, and stime and itime the
    ''' session and idle seconds converted to text.
    ''' </summary>
    Private Structure connectinfo
        Public name As String
        Public Dname As String
        Public numopens As Integer
        Public stime As String
        Public itime As String
        Public uflags As Integer
    End Structure
    Private Structure dSESSION_INFO_1
        Dim Cname As Integer
        Dim username As Integer
        Dim numopens As Integer
        Dim sesstime As Integer
        Dim idltime As Integer
        Dim FLAGS As Integer
    End Structure
    ''' <summary>
    ''' Matches the level-502 record layout: eight 4-byte fields whose name members are addresses of
    ''' strings inside the API buffer, so one record is 32 bytes long.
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
    Private Mname As String
    Private ConnectError As Integer
    ''' <summary>
    ''' Set to Nothing at the start of each Process call and filled only there, so it stays Nothing
    ''' when no session was found.
    ''' </summary>
    Private CConted() As connectinfo

    ''' <summary>
    ''' Ends a client's session on a server through NetSessionDel and returns the API status, 0
    ''' meaning success. The server string is passed as given, while the client name gets a leading
    ''' \\ when missing and a trailing Chr(0), so "PC01" is sent as "\\PC01" plus Chr(0).
    ''' </summary>
    Default Public ReadOnly Property DELConnection(ByVal server As String, ByVal Machine As String, ByVal user As String, ByVal DelUser As Boolean) As Integer
        Get

            Dim iError As Integer
            Dim lResume As Integer
            Dim iTotal As Integer
            Dim strDevice As String
            Dim strMachine As String
            Dim strUser As String


            DELConnection = 0

            strDevice = server
            strMachine = Machine & Chr(0)
            If Mid(strMachine, 1, 2) <> "\\" Then strMachine = "\\" & strMachine
            'Wenn kein User übergeben wird, muß auch NULL weitergeleitet werden
            strUser = user

            ' Blank input and the literal "NONE" are treated alike: both become an empty string
            ' before the call.
            If Len(Trim(strUser)) = 0 Or strUser = "NONE" Then strUser = ""

            'Connection abmelden
            lResume = Nothing
            iTotal = 0

            iError = NetSessionDel(strDevice, strMachine, strUser)
            Return iError

        End Get
    End Property
    Public ReadOnly Property GetShareZf(ByVal index As Short) As String
        Get
            If index = 1223 Then
                GetShareZf = "DB1962"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Each indexed accessor reads the snapshot of the last Process call; index must lie between 0
    ''' and that call's returned count minus one.
    ''' </summary>
    Public ReadOnly Property GetNumOpens(ByVal index As Short) As Integer
        Get
            GetNumOpens = CConted(index).numopens
        End Get
    End Property
    Public ReadOnly Property getStime(ByVal index As Short) As String
        Get
            getStime = CConted(index).stime
        End Get
    End Property
    Public ReadOnly Property GetItime(ByVal index As Short) As String
        Get
            GetItime = CConted(index).itime
        End Get
    End Property
    Public ReadOnly Property Getuflags(ByVal index As Short) As Integer
        Get
            Getuflags = CConted(index).uflags
        End Get
    End Property
    Public ReadOnly Property GetConnectionMachine(ByVal index As Short) As String
        Get
            GetConnectionMachine = CConted(index).Dname
        End Get
    End Property
    Public ReadOnly Property GetConnectError() As Integer
        Get
            GetConnectError = ConnectError
        End Get
    End Property
    Public ReadOnly Property GetConnectionName(ByVal index As Short) As String
        Get
            GetConnectionName = CConted(index).name
        End Get
    End Property
    Public ReadOnly Property GetConnections(ByVal zmach As String, ByVal dw As DWGMod.DWEntries, ByVal id As Integer) As Short
        Get
            Return Process(zmach, dw, id)
        End Get
    End Property
    ''' <summary>
    ''' Machine is a bare host name, and \\ is prefixed here. Returns the number of sessions stored
    ''' in CConted, or -1 with the API code in ConnectError on failure; otherwise ConnectError ends
    ''' up as the last return code.
    ''' </summary>
    Public Function Process(ByRef Machine As String, ByVal dw As DWGMod.DWEntries, ByVal Id As Integer) As Short
        Dim array(512) As Byte

        Dim duziel As Integer
        Dim result As Integer
        Dim Az, xz As Integer
        Dim Error_Renamed As Boolean
        Dim zgPtr As Integer
        Dim zgSesInfo2 As sessioninfo_502
        Dim pZiel As System.IntPtr
        Dim lResume As Integer
        Dim context As Integer
        Dim ret_code As Integer
        Dim ReadCount As Integer
        Dim totCount As Integer

        ' With this, any runtime error inside the loop, for example while marshaling a record,
        ' continues at the next statement instead of leaving the function.
        On Error Resume Next

        'Bufferanpassung
        ReDim CConted(0)
        CConted = Nothing
        Error_Renamed = False

        'Connect Parameter
        Dim strMachine As String
        Dim strServer As String
        Dim tptr As String
        Dim tptr2 As String
        Dim rc As Short
        Dim strName As String
        Dim strUser As String
        Dim strDevice As String
        Dim numopen As String
        Dim numconnect As Integer

        'Parameter für Netconnection
        strMachine = Machine & Chr(0)
        strServer = "\\" & Machine & Chr(0)
        strDevice = Chr(0)
        numconnect = 0
        tptr2 = Chr(0)

        tptr = Chr(0)
        lResume = 0
        strName = Chr(0)
        'Ausgabe 
        rc = 0
        While Error_Renamed = False
            ' PrefMaxLen &H800 asks for pages of about 2 KB, so a busy server is read in several
            ' passes. lResume carries the position between passes, ReadCount counts the entries in
            ' this page and totCount the total reported.
            ret_code = NetSessionEnum(strServer, strDevice, strName, 502, zgPtr, &H800, ReadCount, totCount, lResume)
            If ret_code <> NO_ERROR And ret_code <> ERROR_MORE_DATA Then
                Process = -1
                'Fehler Code zurückgeben
                ConnectError = ret_code
                Exit Function
            End If
            'strName, strSharezf, strUser = unausgelesen
            If totCount = 0 And ret_code = NO_ERROR Then
                'END
                RaiseEvent NoConnections(Machine, strName, dw, Id)
                Error_Renamed = True
                Exit While
            End If

            If ((ret_code = NO_ERROR) Or (ret_code = ERROR_MORE_DATA)) Then

                ' duziel walks the buffer: with 3 entries starting at address A, the records are
                ' read at A, A+32 and A+64, and each record's name addresses are then marshaled to
                ' strings.
                duziel = zgPtr
                For Az = 0 To ReadCount - 1

                    pZiel = New System.IntPtr(duziel)

                    zgSesInfo2 = CType(Marshal.PtrToStructure(pZiel, GetType(sessioninfo_502)), sessioninfo_502)

                    pZiel = New System.IntPtr(zgSesInfo2.sesi502_cname)

                    strMachine = Marshal.PtrToStringAuto(pZiel)

                    pZiel = New System.IntPtr(zgSesInfo2.sesi502_username)

                    strUser = Marshal.PtrToStringAuto(pZiel)


                    ' Grows the array by one slot per record, so numconnect always equals the
                    ' number of filled slots and keeps counting across pages.
                    ReDim Preserve CConted(numconnect)
                    CConted(numconnect).numopens = zgSesInfo2.sesi502_num_opens
                    CConted(numconnect).Dname = strMachine
                    CConted(numconnect).name = strUser
                    CConted(numconnect).stime = zgSesInfo2.sesi502_time
                    CConted(numconnect).itime = zgSesInfo2.sesi502_idle_time
                    CConted(numconnect).uflags = zgSesInfo2.sesi502_user_flags
                    'Ausgabewert Alles OK

                    RaiseEvent ShowConnections(Machine, strMachine, strUser, dw, Id)
                    numconnect = numconnect + 1
                    duziel = duziel + Len(zgSesInfo2)
                Next
            End If
            ' Frees this pass's buffer and zeroes zgPtr, since NetSessionEnum allocates a new
            ' buffer on each call.
            If zgPtr > 0 Then
                result = NetAPIBufferFree(zgPtr)
                zgPtr = 0
            End If
            'Repeat is only at buffer overflow
            If ret_code = ERROR_MORE_DATA Then Error_Renamed = False

            ' ERROR_MORE_DATA keeps the loop going for the next page and NO_ERROR ends it; any
            ' other code has already left the function.
            If (ret_code = NO_ERROR) Then Error_Renamed = True
        End While

        ' Frees the buffer of the no-sessions exit, which leaves the loop before the freeing step
        ' inside it.
        If zgPtr > 0 Then
            result = NetAPIBufferFree(zgPtr)
        End If
        Process = numconnect
        ConnectError = ret_code

    End Function
    Private Sub Class_Initialize_Renamed()
        'Kontrolle
        CConted = Nothing
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        'Kontrolle
        CConted = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
