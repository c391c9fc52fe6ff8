' Stand-in for LANBrowser's licence and update server (LicModule, frmchkUpdates), for this machine only.
' It listens on 127.0.0.1 at the port given on its command line (LicenceServer.exe <port>) and answers
' the paths the program requests. It always refuses: every licence check gets <LC>INVALID</LC>, which the
' program's parsing never takes for VALID, and the download look-up gets no <LC> element, so no update.
' Point the program at it with the registry value LicServer = "127.0.0.1:<port>" under
' HKLM\Software\Melrenor\LANBrowser\Settings. Each request is written to standard output.
Module LicenceServer

    Sub Main(ByVal args() As String)
        Dim port As Integer
        If args.Length <> 1 OrElse Not Integer.TryParse(args(0), port) Then
            Console.Error.WriteLine("usage: LicenceServer <port>")
            Environment.Exit(2)
        End If

        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("Listening on http://127.0.0.1:" & port & "/")
        Console.Out.Flush()

        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim path As String = ctx.Request.Url.AbsolutePath.ToLower
            Dim body As String
            Select Case path
                Case "/cgi-bin/verify20.pl", "/cgi-bin/verifyug.pl", "/cgi-bin/verify12.pl"
                    ' Licence activation and the two upgrade checks: the code is refused.
                    body = "<html><body><LC>INVALID</LC></body></html>"
                Case "/cgi-bin/dweloc.pl", "/cgi-bin/dwelocu.pl"
                    ' Download of the full setup: no location is given.
                    body = "<html><body>No download is available for this code.</body></html>"
                Case Else
                    ctx.Response.StatusCode = 404
                    body = "<html><body>Not found</body></html>"
            End Select
            Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.Url.PathAndQuery & " " & ctx.Response.StatusCode)
            Console.Out.Flush()

            Dim buf() As Byte = System.Text.Encoding.UTF8.GetBytes(body)
            ctx.Response.ContentType = "text/html; charset=utf-8"
            ctx.Response.ContentLength64 = buf.Length
            ctx.Response.OutputStream.Write(buf, 0, buf.Length)
            ctx.Response.Close()
        Loop
    End Sub

End Module
