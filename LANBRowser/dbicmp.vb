Imports System.Net
Imports System.Runtime.InteropServices

Friend Class DBICMP
    Inherits EventArgs
    Event TraceRoute(ByVal s As String)
    Event BPingResp(ByVal ip As String, ByVal Hname As String, ByVal REsp As String, ByVal MyTaskNubmer As Integer)
    ''' <summary>
    ''' Aliased to the native IcmpSendEcho. Options and reply buffer go ByRef, so the native side
    ''' receives pointers to them. The Integer result is the number of replies, and a nonzero count
    ''' reads as True when assigned to a Boolean.
    ''' </summary>
    Private Declare Function IcmpSendEcho2 Lib "icmp.dll" Alias "IcmpSendEcho" (ByVal IcmpHandle As IntPtr, ByVal DestinationAddress As Integer, ByVal RequestData As String, ByVal RequestSize As Integer, ByRef RequestOptions As ICMP_OPTIONS, ByRef ReplyBuffer As ICMP_ECHO_REPLY, ByVal ReplySize As Integer, ByVal Timeout As Integer) As Integer
    Structure TR_reply           ' reply buffer
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2), VBFixedArray(2)> _
        Public Addr() As Byte        ' reply address
        Public status As Integer          ' return status/hop count
        Public rt As Integer        ' round trip time
        Public ds As Short           ' data size
        Public reserv As Short
        Public data As Integer           ' data
        Public ops As TR_Options

        Public Sub Initialize()
            ReDim Addr(3)
        End Sub

    End Structure
    Public Structure TR_Options           ' image of IP_OPTION_INFORMATION
        Public TTL As Byte           ' time to live
        Public Serv As Byte          ' type of service requested
        Public Flags As Byte         ' IP header flags
        Public Opsize As Integer          ' size of options data
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=128), VBFixedString(128)> _
        Public opdata As String      ' options data buffer
    End Structure

    Public Structure wsadata_type
        Public wVersion As Short
        Public wHighVersion As Short
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=257), VBFixedString(257)> _
        Public szDescription As String
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=129), VBFixedString(129)> _
        Public szSystemStatus As String
        Public iMaxSockets As Short
        Public iMaxUdpDg As Short
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=200), VBFixedString(200)> _
         Public lpVendorInfo As String
    End Structure
    Public Structure HOSTENTx
        Public tName As Integer
        Public tAliases As Integer
        Public tAddrType As Short
        Public tLength As Short
        Public tAddrList As Integer
    End Structure


    Public Declare Sub lstrcpyw Lib "kernel32" Alias "lstrcpyW" (ByRef RetVal As _
                  Byte, ByVal Ptr As Integer)
    Public Declare Function NetAPIBufferFree Lib "NetAPI32.dll" _
                 Alias "NetApiBufferFree" (ByVal Ptr As Integer) As Integer
    Public Declare Function WSAStartup Lib "wsock32.dll" (ByVal a As Short, ByRef lpWSAData As wsadata_type) As Integer ' opens winsocket
    Public Declare Function WSACleanup Lib "wsock32.dll" () As Integer
    Public Declare Function WSAGetLastError Lib "wsock32.dll" () As Integer
    Public Declare Sub RtlMoveMemory Lib "kernel32" (ByRef hpvDest As Integer, ByVal hpvSource As Integer, ByVal cbCopy As Integer) ' copies memory
    Public Declare Function gethostname Lib "wsock32.dll" (ByVal hn As String, ByVal hanlen As Integer) As Integer ' retrieve local hostname of PC

    Declare Function gethostbyname Lib "wsock32.dll" (ByVal hn As String) As Integer   ' retrieves IP address
    Declare Function gethostbyaddr Lib "wsock32.dll" (ByRef Addr As Integer, ByVal slen As Short, ByVal itype As Short) As Integer     ' sends IP address and receives device name
    Private Declare Function IcmpCreateFile Lib "icmp.dll" Alias "IcmpCreateFile" () As Integer
    Private Declare Function IcmpCloseHandle2 Lib "icmp.dll" Alias "IcmpCloseHandle" (ByVal handle As IntPtr) As Boolean
    Private Declare Function IcmpCreateFile2 Lib "icmp.dll" Alias "IcmpCreateFile" () As IntPtr
    Private Declare Function IcmpCloseHandle Lib "icmp.dll" Alias "IcmpCloseHandle" (ByVal handle As Integer) As Boolean
    Private Declare Function IcmpSendEcho Lib "icmp.dll" Alias "IcmpSendEcho" (ByVal icmphandle As Integer, ByVal destaddress As Integer, <MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)> ByVal reqdata As String, ByVal reqsize As Integer, ByVal reqopts As TR_Options, ByRef rbuffer As TR_reply, ByVal repsize As Integer, ByVal tout As Integer) As Boolean


    ''' <summary>
    ''' Laid out like IP_OPTION_INFORMATION: one byte each for TTL, type of service, flags and
    ''' options size, then a pointer to options data. Only Ttl is set before a send, so the other
    ''' fields stay zero.
    ''' </summary>
    Private Structure ICMP_OPTIONS
        Dim Ttl As Byte
        Dim Tos As Byte
        Dim Flags As Byte
        Dim OptionsSize As Byte
        Dim OptionsData As IntPtr
    End Structure
    ''' <summary>
    ''' Native echo reply header followed by a 250-character inline buffer, so the block handed to
    ''' the send has room for the echoed data. Its marshalled size is passed as the reply size.
    ''' Address holds the replying IPv4 address in network byte order.
    ''' </summary>
    Private Structure ICMP_ECHO_REPLY
        Dim Address As Integer
        Dim Status As Integer
        Dim RoundTripTime As Integer
        Dim DataSize As Short
        Dim Reserved As Short
        Dim DataPtr As IntPtr
        Dim Options As ICMP_OPTIONS
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=250)> _
        Dim Data As String
    End Structure
    ''' <summary>
    ''' Shared across all calls on the instance. Once set, it stops the running trace loop; each
    ''' trace clears it when it starts.
    ''' </summary>
    Private CancelIT As Boolean = False
    Private bret As Boolean
    Private sbuff, rc As String
    Private resphost As String
    Private addr2 As Integer
    Private tip As Integer
    ''' <summary>
    ''' Written by vbicmpsendecho2: True after a reply with status 0 or after a timeout, False after
    ''' a reply carrying an error status. TraceRT reads it.
    ''' </summary>
    Private done As Boolean
    Private handip As Integer
    Private rval() As Object
    ''' <summary>
    ''' Trace target stored by SetTraceRouteVar and read by TraceRT2, which takes no arguments of
    ''' its own.
    ''' </summary>
    Private mvarTraceRT As Object
    Private mvarResolveIP As String
    Private mvarPing As String
    Public tro As TR_Options

    Public Sub CancelTR()
        CancelIT = True
    End Sub
    ''' <summary>
    ''' Default property: resolves Addr first, so either a host name or a dotted address works, then
    ''' sends a single echo with the given TTL and timeout.
    ''' </summary>
    Default ReadOnly Property Scan(ByVal Addr As String, ByVal xttl As Short, ByVal tout As Short, ByVal Prt As Byte) As String


        Get
            ' resolve name, notes timing out on several hosts in server farm 
            Dim p As String = CResolveit(Addr)
            If Len(p) = 0 Then
                Return "Host Not Found."
            Else
                Return vbicmpsendecho2(p, xttl, tout, Prt)
            End If
        End Get
    End Property

    ''' <summary>
    ''' An empty resolution gives "Not Found". Any exception from the echo gives "ERROR", for
    ''' example a timeout whose value times 100 overflows a Short.
    ''' </summary>
    Function PingByName(ByVal RealName As String, ByVal xttl As Short, ByVal tout As Short) As String
        Try
            Dim ip As String = GetIPFromName(RealName)
            If ip.Length > 0 Then
                Dim resp As String = vbicmpsendecho2(ip, xttl, tout, 8)
                If resp.Length = 0 Then
                    Return "Not found"
                Else
                    Return resp
                End If
            Else
                Return "Not Found"
            End If
        Catch ex As Exception
            Return "ERROR"
        End Try
    End Function


    ''' <summary>
    ''' Event-reporting form of PingByName. MyTasknUmber is echoed back unchanged, so a listener can
    ''' match each BPingResp to the request that caused it.
    ''' </summary>
    Sub BPing2(ByVal RealName As String, ByVal xttl As Short, ByVal tout As Short, ByVal MyTasknUmber As Integer)
        Dim ip As String
        Try
            ip = GetIPFromName(RealName)
            If ip.Length > 0 Then
                Dim resp As String = vbicmpsendecho2(ip, xttl, tout, 8)
                If resp.Length = 0 Then
                    RaiseEvent BPingResp(ip, RealName, "not found", MyTasknUmber)
                Else
                    RaiseEvent BPingResp(ip, RealName, resp, MyTasknUmber)
                End If
            Else
                RaiseEvent BPingResp(ip, RealName, "not found", MyTasknUmber)
            End If
        Catch ex As Exception
            RaiseEvent BPingResp(ip, RealName, "ERROR " & ex.Message, MyTasknUmber)
        End Try
    End Sub
    ''' <summary>
    ''' Reverse lookup through Dns.Resolve. On any failure the input address is returned, so callers
    ''' always have text to show in the name position.
    ''' </summary>
    Public Function IPToName(ByVal Addr As String) As String
        Try
            Dim hostinfo As IPHostEntry = Dns.Resolve(Addr)
            Return hostinfo.HostName.ToString
        Catch ex As Exception
            Return Addr
        End Try
    End Function
    ''' <summary>
    ''' Uses Addr as given, with no forward resolution, so it must already be dotted. The reverse
    ''' name is looked up after the echo.
    ''' </summary>
    Sub BPing(ByVal Addr As String, ByVal xttl As Short, ByVal tout As Short, ByVal MyTasknUmber As Integer)
        Dim resp As String
        ' As in BPing2, a failed echo (no icmp.dll, a timeout too large for a Short) is the row's
        ' answer, not the end of the ping task's thread.
        Try
            resp = vbicmpsendecho2(Addr, xttl, tout, 8)
        Catch ex As Exception
            resp = "ERROR " & ex.Message
        End Try
        Dim name As String = IPToName(Addr)
        If resp.Length = 0 Then
            RaiseEvent BPingResp(Addr, name, "not found", MyTasknUmber)
        Else
            RaiseEvent BPingResp(Addr, name, resp, MyTasknUmber)
        End If
    End Sub
    ''' <summary>
    ''' Sends directly to Addr without resolving it. An empty reply string is reported as "Host Not
    ''' Found."
    ''' </summary>
    ReadOnly Property Ping(ByVal Addr As String, ByVal xttl As Short, ByVal tout As Short) As String
        Get
            Dim s As String = vbicmpsendecho2(Addr, xttl, tout, 8)
            If Len(s) = 0 Then
                Return "Host Not Found."
            Else
                Return s
            End If

        End Get

    End Property

    ''' <summary>
    ''' Wraps CResolveit in Try, so an empty string comes back on failure whether DNS failed or
    ''' something threw.
    ''' </summary>
    Function GetIPFromName(ByVal Devname As String) As String
        Try
            Return CResolveit(Devname)
        Catch ex As Exception
            Return ""
        End Try
    End Function
    'Get the IP for the Host
    ReadOnly Property IPFromHostName(ByVal DevName As String) As String
        Get
            Try
                Return CResolveit(DevName)
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property


    ReadOnly Property resolveip(ByVal DevName As String) As String
        Get
            Return CResolveit(DevName)
        End Get
    End Property
    ''' <summary>
    ''' Must be called before TraceRT2. TraceRT2 reports "No Host found" if no target, or an empty
    ''' one, is stored.
    ''' </summary>
    Sub SetTraceRouteVar(ByVal zvar As String)
        Me.mvarTraceRT = zvar
    End Sub


    ''' <summary>
    ''' Sends echoes with TTL 1, 2, … up to 30 and raises one TraceRoute event per hop. Each echo
    ''' waits 30 × 100 = 3000 ms for a reply.
    ''' </summary>
    Sub TraceRT2()
        Dim Zi As Short
        Const MAXWAIT As Integer = 30
        Const MAXRECVSTR As Short = 40
        Dim Rep As String
        Dim Dttl As Short = 0
        Dim Addr As String = CStr(Me.mvarTraceRT)
        If Addr Is Nothing OrElse Addr.Length = 0 Then
            RaiseEvent TraceRoute("No Host found")
        Else
            CancelIT = False
            For Zi = 1 To MAXWAIT
                ' Cancellation is checked only between hops, so an echo already in flight runs to
                ' its timeout first. CancelIT is set back to False when a trace starts, so CancelTR
                ' stops only the trace that is running.
                If CancelIT Then
                    RaiseEvent TraceRoute("Cancelled")
                    Exit For
                End If
                Rep = vbicmpsendecho2(Addr, Zi, MAXWAIT, 8)
                RaiseEvent TraceRoute(Rep)
                ' The trace ends once the reply comes from the target itself. The target must
                ' therefore be the dotted address, not a host name.
                If InStr(Rep, "from " & Addr & " ") > 0 Then ' Had Input and respond
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs the same hop loop as TraceRT2 but on DevName, and returns the last reply text. When
    ''' dttl &gt; 1 and the previous echo on this instance left done True, it returns "" at once
    ''' without sending. dttl has no other effect. After cancellation, Exit Property returns Nothing
    ''' once the "Cancelled" event is raised.
    ''' </summary>
    ReadOnly Property TraceRT(ByVal DevName As String, ByVal dttl As Short) As String
        Get
            Dim Zi As Short
            Const MAXWAIT As Integer = 30
            Const MAXRECVSTR As Short = 40
            Dim Rep As String
            Dim curTtl As Short
            Dim Addr As String

            If dttl > 1 And Me.done = True Then
                Return ""
            End If
            curTtl = 0
            Addr = DevName
            CancelIT = False
            For Zi = 1 To MAXWAIT
                If CancelIT Then
                    RaiseEvent TraceRoute("Cancelled")
                    Exit Property
                End If
                Rep = vbicmpsendecho2(Addr, Zi, MAXWAIT, 8)
                RaiseEvent TraceRoute(Rep)
                If InStr(Rep, "from " & Addr & " ") > 0 Then ' Had Input and respond
                    Exit For
                End If
            Next
            Return Rep
        End Get
    End Property
    ''' <summary>
    ''' Translates an ICMP echo status in the 11000 range into text, for example 11013 into "TTL
    ''' Expired in Transit". Any code not listed falls through and returns Nothing.
    ''' </summary>
    Function getrc(ByRef istatus As Integer) As String
        Select Case istatus
            Case 0 : Return "Successful"
            Case 11001 : Return "Buffer too small"
            Case 11002 : Return "Destination network not reachable"
            Case 11003 : Return "Host not reachable"
            Case 11004 : Return "error code 11004"
            Case 11005 : Return "Error bad port. Code = 11005"
            Case 11006 : Return "No resources available"
            Case 11007 : Return "Bad option"
            Case 11008 : Return "Hardware error"
            Case 11009 : Return "Packet too big"
            Case 11010 : Return "Request Timed out"
            Case 11011 : Return "Bad Request"
            Case 11012 : Return "Bad Route"
            Case 11013 : Return "TTL Expired in Transit"
            Case 11014 : Return "TTL Expired - Error"
            Case 11015 : Return "Bad Parameter"
            Case 11016 : Return "Source Quench"
            Case 11017 : Return "Option Too Big"
            Case 11018 : Return "Destination Invalid"
            Case 11019 : Return "Address Deleted"
            Case 11020 : Return "Spec MTU Change"
            Case 11021 : Return "MTU Change"
            Case 11022 : Return "Unload"
            Case 11050 : Return "TraceRT Failed."
        End Select
    End Function
    ''' <summary>
    ''' Opens an ICMP handle, sends one echo to the dotted address with the given TTL, formats the
    ''' outcome as text and sets Done. The handle is closed on every path once it has been opened.
    ''' </summary>
    Private Function vbicmpsendecho2(ByRef paddress As String, ByRef TTL As Short, ByRef ttout As Short, ByRef PortNo As Byte) As String

        Dim hFile As IntPtr
        Dim sSendData As String = New String("a"c, 50)
        Dim odata As ICMP_OPTIONS
        Dim result As String
        Done = False
        ' The timeout is in milliseconds, ttout × 100, so 30 becomes 3000. A ttout above 327
        ' overflows the Short and throws before any handle is opened.
        Dim tout As Short = CShort(ttout * 100)
        hFile = IcmpCreateFile2() 'Create an ICMP file handle 
        Dim ECHO As ICMP_ECHO_REPLY
        If hFile.Equals(IntPtr.Zero) Then ' Open handle
            Return "ICMP Error, unable to open handle!" 'If we fail to open an ICMP filehandle, exit 
        End If
        Try
        ' convert turns anything that isn't four dotted octets of at most 255 into 0. The echo is
        ' then sent to address 0.
        addr2 = convert(paddress)
        tip = addr2
        ' Processes pending window messages before the send, which blocks for up to the timeout.
        Application.DoEvents()
        sSendData = "xxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx"
        ' Sets the hop limit. A router where it runs out answers with a nonzero status such as
        ' 11013, and that is how each trace hop produces a reply from an intermediate address.
        odata.Ttl = TTL
        'Send the ECHO requst
        bret = IcmpSendEcho2(hFile, addr2, sSendData, sSendData.Length, odata, ECHO, Marshal.SizeOf(ECHO), tout)
        If bret = True Then 'Response recieved 
            Dim ipaddress As Long
            ' GetAddr widens the reply address without sign extension, so IPAddress reads the
            ' bytes in network order. Address 0x0100000A becomes 10.0.0.1.
            ipaddress = GetAddr(ECHO.Address)
            Dim addr As New System.Net.IPAddress(ipaddress)
            Dim ereson As String = addr.ToString

            ' Reached when a router, rather than the destination, answered, for example with TTL
            ' expired. Done stays False so TraceRT does not treat the exchange as finished.
            If ECHO.Status <> 0 Then ' error obtained but we got reply from network
                Done = False
                result = "Reply from " & ereson & " time:" & ECHO.RoundTripTime.ToString & "ms TTL:" & odata.Ttl.ToString
            Else
                Dim s As String = "Reply from " & ereson & " ttl:" & ECHO.Options.Ttl & " time: " & _
                ECHO.RoundTripTime.ToString & "ms" & " TTL:" & odata.Ttl.ToString
                result = s
                Done = True
            End If
        Else 'Request timed out 
            'Note that 'no reponse' does not necessarily mean 'down'! 
            result = "Request timed out."
            ' A timeout also sets Done to True, just as a successful reply does.
            Done = True
        End If
        Finally
        ' Runs even if convert or the send throws. A failed close overwrites whatever result was
        ' built.
        bret = IcmpCloseHandle2(hFile)
        If Not bret Then
            result = "Error closing ICMP handle."
        End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Always asks DNS, even for a dotted address, and returns the first address in the list, or ""
    ''' on any failure.
    ''' </summary>
    Function CResolveit2(ByVal hostipaddress As String) As String
        ' works for name or ip address
        Try
            Return System.Net.Dns.GetHostByName(hostipaddress).AddressList(0).ToString()
        Catch ex As Exception
            Return ""
        End Try
    End Function


    Private Shared Function IsItAnIP(ByVal z As String) As Boolean
        Dim s() As String
        Dim acum As String
        Dim hj As Integer
        Dim c As String
        Try
            s = z.Split("."c)
            If s.Length = 4 Then
                acum = String.Empty
                For hj = 0 To s.Length - 1
                    acum = acum & s(hj)
                Next
                For hj = 1 To acum.Length
                    c = Mid(acum, hj, 1)
                    If InStr("0123456789", c) = 0 Then
                        Return False
                    End If
                Next
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' After logging, control falls off the end of the function, which returns the default
            ' False.
            ZAddtolog("IsItIP: Error resolving " & z & " " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Nothing or "" gives "". A dotted address is returned unchanged without any lookup. Anything
    ''' else takes the first address DNS returns, or String.Empty when the lookup throws.
    ''' </summary>
    Public Shared Function CResolveit(ByVal s As String) As String
        If s Is Nothing Then Return ""
        If s.Length = 0 Then Return ""
        ' check here if is an ip
        If IsItAnIP(s) Then Return s
        Dim address As String
        Try
            address = System.Net.Dns.GetHostByName(s).AddressList(0).ToString()
            Return address
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Starts an asynchronous DNS resolve and blocks this thread on the state's event until
    ''' RespCallback signals it.
    ''' </summary>
    Public Shared Function CResolveito(ByVal s As String) As String
        Dim address As String
        Try
            ' Start an asynchronous request.
            Dim ar As System.IAsyncResult
            Dim state As New RequestState()
            ar = Dns.BeginResolve(s, AddressOf RespCallback, state)
            ' Waits on this thread until the callback has stored the host entry.
            state.finished.WaitOne()
            ' If the callback failed, host is still Nothing. This line then throws, and the Catch
            ' logs and returns address, which has not yet been assigned and so is Nothing.
            address = state.host.AddressList(0).ToString()
            Return address
        Catch ex As Exception
            ZAddtolog("error resolving " & address & " " & ex.Message)
            Return address
        End Try
    End Function
    ''' <summary>
    ''' Stores the resolved entry in the shared RequestState. The event is set outside the Try, so
    ''' the waiting thread is released even when EndResolve throws.
    ''' </summary>
    Private Shared Sub RespCallback(ByVal ar As IAsyncResult)
        Try
            ' Get the original state object. 
            Dim state As RequestState = CType(ar.AsyncState, RequestState)
            ' End the asynchronous request.
            state.host = Dns.EndResolve(ar)
        Catch ex As ArgumentNullException
            ZAddtolog("DNSCallback:" & ex.Message)
        Catch ex As Exception
            ZAddtolog("DNSCallback:" & ex.Message)
        End Try
        CType(ar.AsyncState, RequestState).finished.Set()
    End Sub

    ''' <summary>
    ''' Carries the resolve result from the callback back to CResolveito. The ManualResetEvent
    ''' starts unsignalled.
    ''' </summary>
    Private Class RequestState
        Public host As IPHostEntry
        Public finished As New System.Threading.ManualResetEvent(False)
        Public Sub New()
            host = Nothing
        End Sub
    End Class 'RequestState
    ''' <summary>
    ''' Starts Winsock with version 2, then asks gethostbyaddr for the host entry of the dotted
    ''' address s.
    ''' </summary>
    Private Function tgethostname(ByRef s As String) As Object
        Dim szhostname As String
        Dim lphostent As HOSTENTx
        Dim x As Integer
        Dim rc As Short
        Dim hp As Integer
        Dim wsadata As wsadata_type
        Dim p() As Byte
        Dim Ipaddr As Integer
        rc = WSAStartup(2, wsadata)
        If rc > 0 Then
            Return "Error: Error opening Winsock"
        End If
        ' tryg to resolve address:
        Ipaddr = Me.convert(s)
        ' 4 is the byte length of an IPv4 address and 2 is the AF_INET address family. The address
        ' argument is the Integer built by convert.
        x = gethostbyaddr(Ipaddr, 4, 2)
        If x = 0 Then
            Return "Error"
        End If
        If x = -1 Then
            Return "Error: Windows Sockets error" & szhostname
        End If
        Dim tempname As String = ""
        For rc = 1 To UBound(p)
            tempname = tempname & Chr(p(rc))
        Next
        tgethostname = tempname
        rc = WSACleanup()
    End Function
    Function convert(ByRef s As String) As Integer
        Dim a As Short
        Dim b As Short
        Dim x As Short
        Dim c As Integer
        Dim saddr2 As String
        Dim caddr2(3) As Byte
        saddr2 = s
        For b = 0 To 2
            x = InStr(1, saddr2, ".")
            If x > 0 AndAlso Val(Mid(saddr2, 1, x - 1)) <= 255 Then
                caddr2(b) = Val(Mid(saddr2, 1, x - 1))
                saddr2 = Mid(saddr2, x + 1, Len(saddr2))
            Else
                ' A string with fewer than three dots, or with an octet above 255 (no byte holds
                ' it), comes back as the string "00000000", which converts to the Integer 0.
                Return "00000000"
            End If
        Next b
        ' The fourth octet gets the same upper bound as the first three, after all three dots have
        ' been consumed.
        If Val(saddr2) > 255 Then Return "00000000"
        caddr2(3) = saddr2
        saddr2 = ""
        For a = 3 To 0 Step -1
            If Len(Hex(caddr2(a))) = 1 Then
                saddr2 = saddr2 & "0" & Trim(Hex(caddr2(a)))
            Else
                saddr2 = saddr2 & Trim(Hex(caddr2(a)))
            End If
        Next a
        c = Val("&H" & saddr2)
        Return c
    End Function
    ''' <summary>
    ''' Copies the four bytes of addr into the low half of a zeroed eight-byte buffer. A negative
    ''' Integer, where the last octet is 128 or more, therefore becomes a positive Long, which the
    ''' IPAddress constructor accepts.
    ''' </summary>
    Private Function GetAddr(ByVal addr As Integer) As Long
        Dim RetVal(7) As Byte
        Dim tmp() As Byte = BitConverter.GetBytes(addr)
        Buffer.BlockCopy(tmp, 0, RetVal, 0, tmp.Length)
        Return BitConverter.ToInt64(RetVal, 0)
    End Function
End Class
