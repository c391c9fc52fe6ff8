Imports System.Net

Class PortScanTCP : Inherits EventArgs
	Public Event ShowData(ByVal IP As String, ByVal PortNum As Integer, ByVal isopen As String, ByVal id As Integer, ByVal dwx As DWGMod.DWEntries)

	Public HostName As String
	Public Portnumber As Integer
	Public DWID As Integer
	Public DWE As DWGMod.DWEntries

	Public Sub Test123()

	End Sub

	''' <summary>
	''' The public fields are copied first so the event reports the values this call started
	''' with.
	''' </summary>
	Public Sub DoPortScan()
		Dim myhost As String = HostName
		Dim myport As Integer = Portnumber
		Dim myid As Integer = DWID
		Dim mydw As DWGMod.DWEntries = DWE

		' Name lookup runs outside the Try block, so a lookup failure reaches the caller
		' instead of being reported as "closed".
		Dim addr As IPAddress = Dns.Resolve(myhost).AddressList(0)
		Dim endpoint As New IPEndPoint(addr, Portnumber)
		Dim TestSocket As New System.Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)


		Dim mytimeout As Integer = 200
		TestSocket.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.SendTimeout, mytimeout)
		TestSocket.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.ReceiveTimeout, mytimeout)


		Try

			TestSocket.Connect(endpoint)

			If TestSocket.Connected = False Then
				RaiseEvent ShowData(myhost, myport, "closed", myid, mydw)
			Else
				RaiseEvent ShowData(myhost, myport, "open", myid, mydw)
			End If

		Catch ex As Exception
			' Any connect failure is reported as "closed".
			RaiseEvent ShowData(myhost, myport, "closed", myid, mydw)
		End Try
	End Sub
End Class
