Imports System.Net
Friend Class W32HTTP

    Public Event ShowHttpGet(ByVal Server As String, ByVal URL As String, ByVal TaskNum As Integer, ByVal dw As DWGMod.DWEntries)
    Public hServer As String
    Public hUrl As String
    Public hIDNum As Integer
    Public dWe As DWGMod.DWEntries

    Sub httpGetPageT()
        Dim turl As String = "http://" & hServer & hUrl
        Try
            Dim req As HttpWebRequest = CType(HttpWebRequest.Create(turl), _
                                                      HttpWebRequest)
            req.AllowAutoRedirect = False
            Dim res As HttpWebResponse = CType(req.GetResponse(), _
                                               HttpWebResponse)
            If res.StatusCode = HttpStatusCode.OK Then
                RaiseEvent ShowHttpGet(hServer, "Ok", hIDNum, dWe)
            Else
                RaiseEvent ShowHttpGet(hServer, "Failed", hIDNum, dWe)
            End If
            res.Close()
        Catch ex As Exception
            RaiseEvent ShowHttpGet(hServer, "Failed", hIDNum, dWe)
        End Try
    End Sub
    Sub httpGetPage(ByVal Server As String, ByVal Site As String, ByVal idNum As Integer, ByVal dw As DWGMod.DWEntries)
        Dim Url As String
        Url = "http://" & Server & Site
        Try
            Dim req As HttpWebRequest = CType(HttpWebRequest.Create(Url), _
                                                     HttpWebRequest)
            req.AllowAutoRedirect = False
            Dim res As HttpWebResponse = CType(req.GetResponse(), _
                                               HttpWebResponse)
            If res.StatusCode = HttpStatusCode.OK Then
                RaiseEvent ShowHttpGet(Server, "Ok", idNum, dw)
            Else
                RaiseEvent ShowHttpGet(Server, "Failed", idNum, dw)
            End If
            res.Close()
        Catch ex As Exception
            RaiseEvent ShowHttpGet(Server, "Failed", idNum, dw)
        End Try

    End Sub

End Class
