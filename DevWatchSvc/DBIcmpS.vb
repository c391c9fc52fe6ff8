' Wraps the Windows ICMP and Winsock APIs to resolve device names, ping them, trace the route to
' them and look up names for addresses. Every echo goes through vbicmpsendecho2, which uses
' convert to turn dotted IPv4 text into a network-order integer, sends one 64-byte echo and
' returns a one-line status text. Pingit and Pingit2 read their inputs from the shared fields
' pHip, pttl, ptout and Taskid, so these must be set before each call. They report through the
' shared PingResp and PingResp2 events, while TraceRT reports each hop through the instance
' TraceRoute event. Shared fields such as done and addr2 are written by every echo.
Option Strict On
Imports System.Runtime.InteropServices
Imports System.Net
Imports System.Windows.Forms

Friend Class DBIcmpS
    Inherits EventArgs

    ''' <summary>
    ''' Carries the resolved host from RespCallback back to the thread waiting on the lookup; host
    ''' stays Nothing if the lookup fails.
    ''' </summary>
    Private Class RequestState
        Public host As IPHostEntry
        Sub New()
            host = Nothing
        End Sub
    End Class


    ''' <summary>
    ''' vbicmpsendecho2 sends through this declaration, which takes an IntPtr handle and the
    ''' ICMP_OPTIONS and ICMP_ECHO_REPLY layouts; it reports a zero return as a timeout.
    ''' </summary>
    Private Declare Function IcmpSendEcho2 _
                           Lib "icmp.dll" Alias _
                           "IcmpSendEcho" (ByVal IcmpHandle As IntPtr, _
                                           ByVal DestinationAddress As Integer, _
                                           ByVal RequestData As String, _
                                           ByVal RequestSize As Integer, _
                                           ByRef RequestOptions As ICMP_OPTIONS, _
                                           ByRef ReplyBuffer As ICMP_ECHO_REPLY, _
                                           ByVal ReplySize As Integer, _
                                           ByVal Timeout As Integer) As Integer

    ''' <summary>
    ''' Raised once per hop with that hop's status line, or once with Cancelled.
    ''' </summary>
    Public Event TraceRoute As TraceRouteEventHandler

    ''' <summary>
    ''' Shared, so a handler attached once receives results from every instance; MyNumber carries
    ''' Taskid and dw carries DWE so that handlers can match each result to its request.
    ''' </summary>
    Public Shared Event PingResp As PingRespEventHandler

    Public Shared Event PingResp2 As PingResp2EventHandler
    ''' <summary>
    ''' Set by CancelTR and checked before each hop in TraceRT; nothing in this class clears it, so
    ''' it stays set for the life of the instance.
    ''' </summary>
    Private CancelIT As Boolean = False
    Private Shared bret As Boolean
    Private Shared sbuff As String
    Private Shared rc As String
    Private Shared resphost As String
    Private Shared addr2 As Integer
    Private Shared tip As Integer
    ''' <summary>
    ''' Written by every vbicmpsendecho2 call: True after a reply from the destination or a failed
    ''' send, False after a reply with a non-zero status such as a router's. TraceRT reads it to
    ''' refuse a call with dttl above 1 once the last echo has ended.
    ''' </summary>
    Private Shared done As Boolean
    Private Shared handip As Integer
    ''' <summary>
    ''' Inputs for Pingit and Pingit2, copied into locals when they start. ptout is in tenths of a
    ''' second, because vbicmpsendecho2 multiplies it by 100: 10 means 1000 ms, and the product has
    ''' to fit in a Short.
    ''' </summary>
    Public Shared pttl As Integer
    Public Shared ptout As Integer
    Public Shared pHip As String 'the Device name or IP address
    Public Shared Taskid As Integer
    ''' <summary>
    ''' Passed unchanged to PingResp and PingResp2 handlers.
    ''' </summary>
    Public Shared DWE As DWGMod.DWEntries

    Private rval() As Object
    Private mvarTraceRT As Object
    Private mvarResolveIP As String
    Private mvarPing As String


    Public Declare Sub lstrcpyw Lib "kernel32" Alias "lstrcpyW" (ByRef RetVal As Byte, ByVal Ptr As Integer)
    Public Declare Function NetAPIBufferFree Lib "NetAPI32.dll" Alias "NetApiBufferFree" (ByVal Ptr As Integer) As Integer

    ''' <summary>
    ''' Mirrors the WSADATA block filled by WSAStartup; the 257 and 129 sizes are the description
    ''' and status buffer lengths plus a terminating null.
    ''' </summary>
    Structure wsadata_type
        Dim wVersion As Short
        Dim wHighVersion As Short
        <VBFixedString(257), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=257)> Dim szDescription As String
        <VBFixedString(129), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=129)> Dim szSystemStatus As String
        Dim iMaxSockets As Short
        Dim iMaxUdpDg As Short
        <VBFixedString(200), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=200)> Dim lpVendorInfo As String
    End Structure

    ' Imported function definitions
    Public Declare Function WSAStartup Lib "wsock32.dll" (ByVal a As Short, ByRef lpWSAData As wsadata_type) As Integer
    Public Declare Function WSACleanup Lib "wsock32.dll" () As Integer
    Public Declare Function WSAGetLastError Lib "wsock32.dll" () As Integer
    Public Declare Sub RtlMoveMemory Lib "kernel32" (ByRef hpvDest As Integer, ByVal hpvSource As Integer, ByVal cbCopy As Integer)
    Public Declare Function gethostname Lib "wsock32.dll" (ByVal hn As String, ByVal hanlen As Integer) As Integer
    Public Declare Function gethostbyname Lib "wsock32.dll" (ByVal hn As String) As Integer
    Public Declare Function gethostbyaddr Lib "wsock32.dll" (ByRef Addr As Integer, ByVal slen As Short, ByVal itype As Short) As Integer


    Private Declare Function IcmpCreateFile Lib "icmp.dll" () As Integer

    Private Declare Function IcmpCloseHandle2 Lib "icmp.dll" _
        Alias "IcmpCloseHandle" (ByVal handle As IntPtr) As Boolean
    Private Declare Function IcmpCreateFile2 Lib "icmp.dll" Alias "IcmpCreateFile" _
        () As IntPtr

    Private Declare Function IcmpCloseHandle Lib "icmp.dll" ( _
        ByVal handle As Integer) As Boolean

    Private Declare Function IcmpSendEcho Lib "icmp.dll" ( _
        ByVal icmphandle As Integer, _
        ByVal destaddress As Integer, _
        <MarshalAs(UnmanagedType.AnsiBStr)> _
        ByRef reqdata As String, _
        ByVal reqsize As Integer, _
        ByVal reqopts As TR_Options, _
        ByRef rbuffer As TR_reply, _
        ByVal repsize As Integer, _
        ByVal tout As Integer) As Boolean


    ''' <summary>
    ''' Option block for the Integer-handle IcmpSendEcho declaration; the echo path in
    ''' vbicmpsendecho2 uses ICMP_OPTIONS instead.
    ''' </summary>
    Public Structure TR_Options

        Dim TTL As Byte
        Dim Serv As Byte
        Dim Flags As Byte

        Dim Opsize As Integer
        <VBFixedString(128), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=128)> _
        Dim opdata As String
    End Structure

    Public Structure TR_reply

        ' We have to initialize the size of the array for this structure
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2), VBFixedArray(2)> _
        Dim Addr() As Byte

        Dim status As Integer
        Dim rt As Integer

        Dim ds As Short
        Dim reserv As Short

        Dim data As Integer
        Dim ops As TR_Options

        Public Sub Initialize()
            ReDim Addr(3)
        End Sub
    End Structure


    ''' <summary>
    ''' Only Ttl is set before sending; the other fields stay zero, so the echo carries no IP
    ''' options.
    ''' </summary>
    Private Structure ICMP_OPTIONS
        Dim Ttl As Byte
        Dim Tos As Byte
        Dim Flags As Byte
        Dim OptionsSize As Byte
        Dim OptionsData As IntPtr
    End Structure
    'represents the result from the ping (ICMP_ECHO_REPLY), as the struct has no constructors,we need to pass it into
    Private Structure ICMP_ECHO_REPLY
        Dim Address As Integer
        Dim Status As Integer
        Dim RoundTripTime As Integer 'in milliseconds
        Dim DataSize As Short
        Dim Reserved As Short
        Dim DataPtr As IntPtr
        Dim Options As ICMP_OPTIONS

        ''' <summary>
        ''' Gives the reply buffer room after the fixed reply fields for the echoed 64-byte payload,
        ''' because Marshal.SizeOf of this structure is passed as the reply size.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=250)> _
        Public Data As String

    End Structure

    ''' <summary>
    ''' Laid out like the hostent record that gethostbyaddr returns, with each pointer held in a
    ''' 32-bit Integer; tgethostname reads only tName.
    ''' </summary>
    Public Structure HOSTENTx
        Dim tName As Integer
        Dim tAliases As Integer
        Dim tAddrType As Short
        Dim tLength As Short
        Dim tAddrList As Integer
    End Structure

    Public ReadOnly Property GetLocalHost() As String
        Get
            Return ZGetHostname()
        End Get
    End Property


    Public Delegate Sub PingRespEventHandler(ByVal s As String, ByVal MyNumber As Integer, ByVal dw As DWGMod.DWEntries)
    Public Delegate Sub PingResp2EventHandler(ByVal s As String, ByVal MyNumber As Integer, ByVal dw As DWGMod.DWEntries)

    Public Delegate Sub TraceRouteEventHandler(ByVal s As String)

    Public tro As TR_Options

    ''' <summary>
    ''' Returns a fixed text only for index 1223; any other index gives Nothing.
    ''' </summary>
    Default Public ReadOnly Property GetShareZf(ByVal index As Short) As String
        Get

            If index = 1223 Then
                GetShareZf = "LORDEVIO"
            End If

        End Get

    End Property
    ''' <summary>
    ''' Reverse-resolves dotted IPv4 text to a host name through tgethostname; failures come back as
    ''' text starting with Error.
    ''' </summary>
    Public ReadOnly Property Lookup(ByVal Addr As String) As Object
        Get
            Lookup = (tgethostname(Addr))
        End Get
    End Property

    Public Sub CancelTR()

        CancelIT = True
    End Sub

    ''' <summary>
    ''' Resolves Addr first, so names and dotted addresses both work; an unresolvable name returns
    ''' Host Not Found. without opening an ICMP handle.
    ''' </summary>
    Public ReadOnly Property Scan(ByVal Addr As String, _
    ByVal xttl As Short, ByVal tout As Short, ByVal Prt As Byte) As String
        Get
            Dim hostip As String
            hostip = CResolveit(Addr)

            If Len(hostip) = 0 Then
                Scan = "Host Not Found."
            Else
                Scan = vbicmpsendecho2(hostip, xttl, tout, Prt)
            End If
        End Get

    End Property

    ''' <summary>
    ''' Accepts text made of exactly four dot-separated parts that contain only digits. Octet ranges
    ''' are not checked here, and empty parts pass, so "1..2.3" is accepted; convert later turns an
    ''' octet above 255 into address 0. If anything throws, the error is logged and the default
    ''' False is returned.
    ''' </summary>
    Private Shared Function IsItAnIP(ByVal z As String) As Boolean
        Try
            Dim strarray() As String
            strarray = z.Split(CChar("."))

            If strarray.Length = 4 Then
                Dim zline As String
                zline = String.Empty

                'just add all the numbers together, then see
                For i As Integer = 0 To strarray.Length - 1
                    zline &= strarray(i)
                Next

                'now test if there are any non-numbers in zline
                For i As Integer = 1 To zline.Length
                    Dim mychar As String
                    mychar = Mid(zline, i, 1)

                    If (InStr("0123456789", mychar) = 0) Then
                        Return False
                    End If
                Next i
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Zaddtolog("IsItIP: Error resolving " & z & " " & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Nothing and empty input give empty text. Dotted numeric text is returned as it is, without a
    ''' lookup, and any other text is resolved through DNS using the first address returned. A
    ''' failed lookup also gives empty text, which callers treat as unresolved.
    ''' </summary>
    Public Shared Function CResolveit(ByVal s As String) As String
        Dim hostipaddress As String
        If s Is Nothing Then
            Return ""
        ElseIf s.Length = 0 Then

            Return ""
        ElseIf IsItAnIP(s) Then  'its already an ip address
            Return s
        Else
            Try
                hostipaddress = Dns.GetHostByName(s).AddressList(0).ToString
                Return hostipaddress
            Catch ex As Exception
                Return String.Empty
            End Try
        End If
    End Function
    ''' <summary>
    ''' Follows the same steps as Pingit, except that echo results go to PingResp2; a name that
    ''' cannot be resolved is still reported through PingResp.
    ''' </summary>
    Public Sub Pingit2()
        Dim xttl As Integer
        Dim xtout As Integer
        Dim ip As String
        ' The inputs are shared fields, so they are copied first, before another caller can
        ' overwrite them.
        xttl = pttl
        xtout = ptout
        ip = pHip
        Dim MyNumber As Integer
        MyNumber = Taskid

        Dim hostname As String
        hostname = ip
        Dim ipaddy As String
        ipaddy = CResolveit(hostname)
        If ipaddy.Length = 0 Then
            Dim xcnt As Integer
            xcnt = 0
            If ipaddy.Length = 0 Then
                'give it one more chance
                Do While xcnt < 2
                    ipaddy = CResolveit(hostname)
                    Zaddtolog("Resolving..")

                    xcnt += 1
                    If ipaddy.Length > 0 Then Exit Do
                Loop
                If ipaddy.Length = 0 Then
                    Zaddtolog("Unable to resolve host " & hostname)
                    RaiseEvent PingResp("Unable to resolve host " & hostname, MyNumber, DWE)
                    Exit Sub
                End If
            End If
        End If

        Dim mystatus As String

        Dim shortxtout As Short
        Dim shortxttl As Short

        shortxttl = CType(xttl, Short)
        shortxtout = CType(xtout, Short)

        Dim b As Byte
        b = 8
        mystatus = vbicmpsendecho2(ipaddy, shortxttl, shortxtout, b)
        xtout = shortxtout
        xttl = shortxttl
        Dim s As String
        s = mystatus
        If Len(s) = 0 Then
            RaiseEvent PingResp2("Host Not Found.", MyNumber, DWE)
        Else
            RaiseEvent PingResp2(s, MyNumber, DWE)
        End If
    End Sub
    ''' <summary>
    ''' Pings pHip with pttl and ptout and raises PingResp with the status line, tagged with Taskid
    ''' and DWE.
    ''' </summary>
    Public Sub Pingit()
        Dim xttl As Integer
        Dim xtout As Integer
        Dim ip As String
        xttl = pttl
        xtout = ptout
        ip = pHip
        Dim MyNumber As Integer
        MyNumber = Taskid

        Dim hostname As String
        hostname = ip
        Dim ipaddy As String
        ipaddy = CResolveit(hostname)
        If ipaddy.Length = 0 Then
            Dim xcnt As Integer
            xcnt = 0
            If ipaddy.Length = 0 Then
                'give it one more chance
                Do While xcnt < 2
                    ipaddy = CResolveit(hostname)
                    Zaddtolog("Resolving..")

                    xcnt += 1
                    If ipaddy.Length > 0 Then Exit Do
                Loop
                If ipaddy.Length = 0 Then
                    Zaddtolog("Unable to resolve host " & hostname)
                    RaiseEvent PingResp("Unable to resolve host " & hostname, MyNumber, DWE)
                    Exit Sub
                End If
            End If
        End If

        Dim mystatus As String

        Dim shortxtout As Short
        Dim shortxttl As Short

        ' Converted to Short because the ByRef parameters of vbicmpsendecho2 need variables of
        ' that type.
        shortxttl = CType(xttl, Short)
        shortxtout = CType(xtout, Short)

        Dim b As Byte
        b = 8
        mystatus = vbicmpsendecho2(ipaddy, shortxttl, shortxtout, b)
        xtout = shortxtout
        xttl = shortxttl
        Dim s As String
        s = mystatus
        ' Len counts Nothing as 0, so a missing status is also reported as Host Not Found.
        If Len(s) = 0 Then
            RaiseEvent PingResp("Host Not Found.", MyNumber, DWE)
        Else
            RaiseEvent PingResp(s, MyNumber, DWE)
        End If

    End Sub

    ''' <summary>
    ''' Passes Addr to vbicmpsendecho2 without resolving it, so it must already be dotted IPv4 text;
    ''' convert turns other text into address 0 or throws.
    ''' </summary>
    Public ReadOnly Property Ping(ByVal Addr As String, _
    ByVal xttl As Short, ByVal tout As Short) As String
        Get
            Dim reply As String
            Dim d As Byte
            d = 8
            reply = vbicmpsendecho2(Addr, xttl, tout, d)

            If Len(reply) = 0 Then
                Ping = "Host Not Found."
            Else
                Ping = reply
            End If
        End Get

    End Property

    Public ReadOnly Property resolveip(ByVal DevName As String) As String
        Get
            resolveip = CResolveit(DevName)
        End Get

    End Property

    ''' <summary>
    ''' Sends echoes with TTL 1 to 30, raising TraceRoute for each hop. It stops once a reply
    ''' comes from the target address, so DevName must be dotted IPv4 text.
    ''' </summary>
    Public ReadOnly Property TraceRT(ByVal DevName As String, ByVal dttl As Short) As String
        Get
            Dim ipaddy As String
            Dim st As String
            Dim ttltmp As Short

            ' done is shared and left over from the previous echo, so a call with dttl above 1
            ' returns empty text once that echo reached the destination or timed out.
            If dttl > 1 And done = True Then TraceRT = "" : Exit Property

            ttltmp = 0

            ipaddy = DevName

            Dim x As Short
            x = 40

            Dim i As Short

            i = 30
            st = " "
            For i = 1 To 30 Step 1

                ' On cancel the property returns Nothing, not a status line.
                If CancelIT = True Then
                    RaiseEvent TraceRoute("Cancelled")
                    Exit Property
                End If
                Dim d As Byte
                d = 8
                ' Timeout 8 means 800 ms per hop, because vbicmpsendecho2 multiplies by 100; the
                ' loop counter i is the TTL of the hop.
                st = vbicmpsendecho2(ipaddy, i, 8, d)

                RaiseEvent TraceRoute(st)
                If InStr(st, "from " & ipaddy & " ") > 0 Then
                    Exit For
                End If

            Next

            ' Returns the last status line: the destination's reply, or the result for hop 30 if
            ' the destination never answered.
            TraceRT = st

        End Get
    End Property

    ''' <summary>
    ''' Turns a status value from an echo reply into text; a value that is not listed returns
    ''' Nothing.
    ''' </summary>
    Public Function getrc(ByRef istatus As Integer) As String
        'figure out why it worked or didn't
        Select Case istatus

            Case 0 : getrc = "Successful"
            Case 11001 : getrc = "Buffer too small"
            Case 11002 : getrc = "Destination network not reachable"
            Case 11003 : getrc = "Host not reachable"
            Case 11004 : getrc = "error code 11004"
            Case 11005 : getrc = "Error bad port. Code = 11005"
            Case 11006 : getrc = "No resources available"
            Case 11007 : getrc = "Bad option"
            Case 11008 : getrc = "Hardware error"
            Case 11009 : getrc = "Packet too big"
            Case 11010 : getrc = "Request Timed out"
            Case 11011 : getrc = "Bad Request"
            Case 11012 : getrc = "Bad Route"
            Case 11013 : getrc = "TTL Expired in Transit"
            Case 11014 : getrc = "TTL Expired - Error"
            Case 11015 : getrc = "Bad Parameter"
            Case 11016 : getrc = "Source Quench"
            Case 11017 : getrc = "Option Too Big"
            Case 11018 : getrc = "Destination Invalid"
            Case 11019 : getrc = "Address Deleted"
            Case 11020 : getrc = "Spec MTU Change"
            Case 11021 : getrc = "MTU Change"
            Case 11022 : getrc = "Unload"
            Case 11050 : getrc = "TraceRT Failed."

        End Select

    End Function


    ''' <summary>
    ''' Sends one echo and describes the result in one line. Each call opens and closes its own
    ''' handle, and the Finally block closes it even if the send throws; if the close fails, an
    ''' error text replaces the result.
    ''' </summary>
    Private Shared Function vbicmpsendecho2(ByRef paddress As String, ByRef TTL As Short, ByRef ttout As Short, ByRef PortNo As Byte) As String
        Dim sendback As ICMP_ECHO_REPLY
        Dim ipout As ICMP_OPTIONS
        Dim handle As IntPtr
        Dim ip As String
        Dim sbuff As String
        sbuff = New String("a"c, 50)

        done = False
        Dim wait As Short
        ' ttout is in tenths of a second, so 8 gives 800 ms; above 327 the product no longer fits
        ' in a Short.
        wait = CType(ttout * 100, Short)
        handle = IcmpCreateFile2()

        If handle.Equals(IntPtr.Zero) Then
            ip = "ICMP Error, unable to open handle!"
        Else
            Try

            ' convert returns the address in network byte order, the form the ICMP call expects;
            ' tip keeps a shared copy.
            addr2 = convert(paddress)
            tip = addr2

            Application.DoEvents()
            ' The payload is 64 'x' characters, sent as 64 ANSI bytes and echoed back into the
            ' space after the reply fields.
            sbuff = "xxxxxxxx" & "xxxxxxxx" & "xxxxxxxx" & "xxxxxxxx" & "xxxxxxxx" & "xxxxxxxx" & "xxxxxxxx" & "xxxxxxxx"

            ipout.Ttl = CType(TTL, Byte)
            Err.Clear()
            bret = IcmpSendEcho2(handle, addr2, sbuff, sbuff.Length, ipout, sendback, Marshal.SizeOf(sendback), wait) <> 0

            If bret = True Then

                Dim ia As Long
                Dim rc As String

                ' GetAddr widens the reply address without sign extension, so IPAddress gets the
                ' same four octets.
                ia = GetAddr(sendback.Address)
                Dim nip As New IPAddress(ia)
                rc = nip.ToString
                ' A reply with a non-zero status comes from another node, for example a router
                ' reporting that the TTL expired, so done stays False and a trace goes on; the TTL
                ' shown is one more than the one sent.
                If sendback.Status <> 0 Then
                    done = False
                    ipout.Ttl = CType(ipout.Ttl + CType(1, Byte), Byte)
                    ip = "Reply from " & rc & _
                      " time:" & sendback.RoundTripTime.ToString & " TTL:" & ipout.Ttl.ToString

                Else
                    ' Status 0 is a reply from the destination; both its own TTL and the TTL sent
                    ' are shown, and done marks the trace as finished.
                    ip = "Reply from " & rc & _
                        " ttl:" & sendback.Options.Ttl & " time: " & sendback.RoundTripTime.ToString & " TTL:" & _
                        ipout.Ttl.ToString
                    done = True

                End If
            Else
                ' Any zero return from the send is reported as a timeout, whatever its cause.
                ip = "Request timed out."
                done = True

            End If

            Finally
            bret = IcmpCloseHandle2(handle)
            If bret = False Then
                ip = "Error closing ICMP handle."
            End If
            End Try

        End If
        vbicmpsendecho2 = ip


    End Function

    ''' <summary>
    ''' Always queries DNS, even for dotted text, and returns the first address, or empty text on
    ''' any failure.
    ''' </summary>
    Public Function CResolveit2(ByVal hostipaddress As String) As String
        Dim temp As String
        Try
            temp = Dns.GetHostByName(hostipaddress).AddressList(0).ToString
            Return temp

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Starts an asynchronous lookup and spins on IsCompleted until it ends, then reads the host
    ''' that RespCallback stored. If host is still Nothing, reading AddressList throws and the
    ''' function returns empty text.
    ''' </summary>
    Public Shared Function CResolveitO(ByVal s As String) As String
        Try
            Dim AR As IAsyncResult
            Dim myrequest As New RequestState
            AR = Dns.BeginResolve(s, AddressOf RespCallback, myrequest)

            Do Until AR.IsCompleted
            Loop
            Dim mystring As String
            mystring = myrequest.host.AddressList(0).ToString
            Return mystring

        Catch ex As Exception
            Return ""
        End Try

    End Function

    Private Shared Function GetAddr(ByVal addr As Integer) As Long
        Dim abyte() As Byte = New Byte(7) {}
        Dim bytear() As Byte = BitConverter.GetBytes(addr)
        Dim len As Integer = bytear.Length
        Buffer.BlockCopy(bytear, 0, abyte, 0, len)
        GetAddr = BitConverter.ToInt64(abyte, 0)
    End Function

    ''' <summary>
    ''' Completes a lookup started with BeginResolve and stores the entry in the RequestState;
    ''' errors are only written to the console, which leaves host as Nothing.
    ''' </summary>
    Private Shared Sub RespCallback(ByVal ar As IAsyncResult)
        Try
            Dim myrequest As RequestState = CType(ar.AsyncState, RequestState)
            myrequest.host = Dns.EndResolve(ar)

        Catch e As ArgumentNullException
            Console.WriteLine("ArgumentNullException caught!!!")
            Console.WriteLine("Source : " & e.Source)
            Console.WriteLine("Message : " & e.Message)
        Catch e As Exception
            Console.WriteLine("Exception caught!!!")
            Console.WriteLine("Source : " & e.Source)
            Console.WriteLine("Message : " & e.Message)
        End Try

    End Sub

    Private Function Cresolveip(ByRef s As String) As Object

        Try
            Dim AR As IAsyncResult
            Dim myrequest As New RequestState
            AR = Dns.BeginResolve(s, AddressOf RespCallback, myrequest)

            Do Until AR.IsCompleted

            Loop

        Catch ex As Exception


        Finally


        End Try

    End Function

    ''' <summary>
    ''' Gets the local machine's host name from Winsock gethostname. WSAStartup is called with
    ''' version 2, and each path after a successful start calls WSACleanup. The 255-space buffer
    ''' receives a null-terminated name, which is cut at the first null and trimmed.
    ''' </summary>
    Private Function ZGetHostname() As String
        Dim hostname As String
        Dim lError As Integer
        Dim xWSAStartup As Short
        Dim wsadata As DBIcmpS.wsadata_type
        Dim nullpos As Integer

        xWSAStartup = CType(WSAStartup(2, wsadata), Short)
        If xWSAStartup > 0 Then
            Return "Error: Error opening Winsock"
        End If
        hostname = Space(255)
        lError = gethostname(hostname, 255)
        If lError <> 0 Then
            xWSAStartup = CType(WSACleanup(), Short)
            Return ""
        End If

        nullpos = InStr(hostname, Chr(0))
        If nullpos > 0 Then hostname = Left(hostname, nullpos - 1)
        ZGetHostname = Trim(hostname)
        xWSAStartup = CType(WSACleanup(), Short)

    End Function

    ''' <summary>
    ''' Reverse lookup: convert turns dotted text into a network-order address, and gethostbyaddr is
    ''' called with length 4 and family 2 (IPv4). A result of 0 returns Error; otherwise the result
    ''' points to a hostent record whose name is read.
    ''' </summary>
    Private Function tgethostname(ByRef s As String) As Object
        Dim hostname As String
        Dim lError As Integer
        Dim bvar() As Byte
        Dim x1 As Short
        Dim x2 As Integer
        Dim wsadata As wsadata_type
        Dim zret As Short
        Dim x_wsaerrno As String

        zret = CType(WSAStartup(2, wsadata), Short)
        If zret > 0 Then
            Return "Error: Error opening Winsock"
        End If
        x2 = convert(s)
        lError = gethostbyaddr(x2, 4, 2)
        If lError = 0 Then
            zret = CType(WSACleanup(), Short)
            Return ("Error")
        ElseIf lError = -1 Then
            zret = CType(WSACleanup(), Short)
            Return ("Error: Windows Sockets error" & x_wsaerrno)
        End If
        ' Copies the hostent record out of the memory Winsock returned; tName then points to a
        ' null-terminated ANSI name.
        Dim hent As HOSTENTx = CType(Marshal.PtrToStructure(New IntPtr(lError), GetType(HOSTENTx)), HOSTENTx)
        ' bvar(0) is a placeholder, as the loop below starts at index 1.
        bvar = System.Text.Encoding.Default.GetBytes(" " & Marshal.PtrToStringAnsi(New IntPtr(hent.tName)))
        hostname = ""
        ' Rebuilds the name one byte at a time with Chr, skipping the placeholder at index 0.
        For x1 = 1 To CType(UBound(bvar), Short)
            hostname = hostname & Chr(bvar(x1))
        Next
        tgethostname = hostname
        zret = CType(WSACleanup(), Short)
    End Function

    Private Shared Function convert(ByRef s As String) As Integer

        Dim x1 As Short
        Dim xpos As Short
        Dim s2 As String
        Dim i2 As Integer
        Dim ip(3) As Byte
        s2 = s

        For x1 = 0 To 2
            xpos = CType(InStr(1, s2, ".", CompareMethod.Binary), Short)
            ' Val reads only leading digits and gives 0 for text without any, so non-numeric text
            ' in the first three parts becomes octet 0.
            If xpos > 0 AndAlso Val(Mid$(s2, 1, xpos - 1)) <= 255 Then
                ip(x1) = CType(Val(Mid$(s2, 1, xpos - 1)), Byte)
                s2 = Mid$(s2, xpos + 1, Len(s2))
            Else
                ' Fewer than three dots, or an octet above 255 (no Byte holds it), gives 0.
                Return CType("00000000", Integer)
            End If

        Next x1
        If Val(s2) > 255 Then Return CType("00000000", Integer)
        ' The last octet uses CType, so non-numeric text throws InvalidCastException.
        ip(3) = CType(s2, Byte)
        s2 = ""
        x1 = 3
        For xpos = 0 To 3
            ' Hex drops leading zeros, so a single hex digit is padded to two characters to keep
            ' each octet in its own byte of the result.
            If Len(Hex(ip(x1))) = 1 Then
                s2 = s2 & "0" & Trim(Hex(ip(x1)))
            Else
                s2 = s2 & Trim(Hex(ip(x1)))
            End If
            x1 = CType(x1 - 1, Short)
        Next xpos
        i2 = CType(Val("&H" & s2), Integer)
        Return i2


    End Function
End Class
