Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports System.Net

Module LicModule

    Public LicStatus As Boolean
    Public TimeLeft As Integer
    Public LicKey As String

    ' Host (host[:port]) of the licence and update requests: the LicServer setting, else the address as written.
    Public Function LicServer() As String
        LicServer = GLobals.GetRegSettings("LicServer")
        If Len(LicServer) = 0 Then LicServer = "203.0.113.10"
    End Function

    Public Function GetLicStatus() As Boolean
        Dim Lt As Integer

        Lt = getLicType()
        If Lt = 187 Then
            LicStatus = True
            Return True
        Else
            LicStatus = False
            Return False
        End If

    End Function

    Public Function GetLicensecode() As String
        Dim lKey, lickey1 As String
        Dim regKey As RegistryKey
        Dim ex As Exception

        regKey = Registry.LocalMachine.OpenSubKey(GLobals.AppRegParmPath, True)
        Try
            lickey1 = regKey.GetValue("LICKEY")
            lickey1 = unscramblepw(lickey1)
            LicKey = lickey1
            lKey = lickey1
            Return lKey
        Catch ex
            lickey1 = ""
            MsgBox("Error Updating Registry")
            GoTo CloseOut
        End Try

CloseOut:
        regKey.Close()
        Return lKey
    End Function

    Private Function IsValid(ByVal licText As String) As Boolean

    End Function

    Public Function RemoveLicense()
        Dim regKey As RegistryKey
        Dim ex As Exception
        Dim retval As Object

Retry:

        regKey = Registry.LocalMachine.OpenSubKey(GLobals.AppRegParmPath, True)
        Try
            regKey.DeleteValue("LICKEY")

        Catch ex
            Call GLobals.ZAddtolog("Error Updating Registry")
            GoTo CloseOut

        End Try

CloseOut:
        regKey.Close()

    End Function

    Public Function setLicenseStatus(ByVal liccode As String)
        Dim regKey As RegistryKey
        Dim ex As Exception
        Dim LicKey As String
        Dim LicKeyx As String
        Dim retval As Object

        LicKey = liccode

Retry:

        regKey = Registry.LocalMachine.OpenSubKey(GLobals.AppRegParmPath, True)
        Try
            LicKey = scramblepw(LicKey)
            regKey.SetValue("LICKEY", LicKey)
            LicKeyx = unscramblepw(LicKey)
            LicKey = String.Empty
            GoTo CloseOut
        Catch ex
            LicKey = ""
            MsgBox("Error Updating Registry")
            GoTo CloseOut

        End Try

CloseOut:
        regKey.Close()

    End Function

    Function unscramblepw(ByVal s As String) As String
        Dim I As Integer
        Dim tba As String
        Dim ttx As String
        Dim tby As Byte
        Dim value As String
        Dim retpw1 As String
        Dim retx As Object
        Try
            retpw1 = String.Empty
            For I = 1 To s.Length
                tby = Asc(Mid(s, I, 1))
                tby = tby Xor 18
                retpw1 = retpw1 & Chr(tby)
            Next
            value = retpw1
            unscramblepw = value
        Catch ex As Exception
            MsgBox("Error reading password " & ex.Message)
            unscramblepw = ""
        End Try
    End Function

    Function scramblepw(ByVal s As String) As String
        Dim I As Integer
        Dim tba As String
        Dim ttx As String
        Dim tby As Byte
        Dim value As String
        Dim retpw1 As String
        Dim pw1 As String
        Dim retx As Object
        pw1 = s
        Try
            For I = 1 To pw1.Length
                tby = Asc(Mid(pw1, I, 1))
                tby = tby Xor 18
                retpw1 = retpw1 & Chr(tby)
            Next
            value = retpw1
            scramblepw = value
            pw1 = ""
        Catch ex As Exception
            MsgBox("An error was found with your license code.  Please email support. ")
            scramblepw = ""
        End Try

    End Function

    Public Function IsValidLic(ByVal lic As String) As Boolean
        Dim a1 As String
        Dim a2 As String
        Dim a3 As String
        Dim a4 As String

        a1 = Mid(lic, 1, 5)
        a2 = Mid(lic, 6, 5)
        a3 = Mid(lic, 11, 5)
        a4 = Mid(lic, 16, 5)

        If IsValid(a1, 1) = False Then Return False
        If IsValid(a2, 2) = False Then Return False
        If IsValid(a3, 3) = False Then Return False
        If IsValid(a4, 4) = False Then Return False
        Return True

    End Function

    Private Function IsValid(ByVal theval As String, ByVal TheIndex As Integer) As Boolean
        Dim I1 As String
        Dim I2 As String
        Dim I3 As String
        Dim I4 As String
        Dim r1 As Integer
        Dim r2 As Integer
        Dim r3 As Integer
        Dim r4 As Integer
        Dim r5 As Integer
        Dim lCode As String

        If theval.Length <> 5 Then
            Return False
        End If

        I2 = Mid(theval, 3, 1)
        I3 = Mid(theval, 4, 1)
        I1 = Mid(theval, 1, 1)

        Select Case TheIndex
            Case 1
                r1 = InStr("KPOMAZYX", I2.ToUpper)
                r2 = InStr("9A", I3.ToUpper)
                r3 = InStr("137", I1.ToUpper)
                If (r1 = 0 Or r2 = 0 Or r3 = 0) Then
                    Return False
                End If
                Return True
            Case 2
                r1 = InStr("48O9WQ", I2.ToUpper)
                If r1 = 0 Then
                    Return False
                End If
                r2 = InStr("WP", I3.ToUpper)
                If r2 = 0 Then
                    Return False
                End If
                r3 = InStr("76E", I1.ToUpper)
                If r3 = 0 Then
                    Return False
                End If
                Return True
            Case 3
                lCode = "9264"
                r1 = 0
                r1 = InStr(lCode, I2.ToUpper)
                If r1 = 0 Then
                    Return False
                End If

            Case 4
                r1 = InStr("PJ9863", I2.ToUpper)
                If r1 = 0 Then
                    Return False
                End If

                r2 = InStr("LVC", I1.ToUpper)
                If r2 = 0 Then
                    Return False
                End If

                Return True

        End Select

        Return True

    End Function

    Public Function Verifyupg(ByVal Lcode As String) As Boolean
        Dim url As String
        Dim reponseText As String
        Dim req As WebRequest
        Dim rsp As WebResponse

        Dim buf As String
        Dim encs As System.Text.Encoding
        Dim sr As System.IO.StreamReader
        Dim ostream As System.IO.Stream
        Dim cread As Integer
        Dim lines() As String
        Dim iVal As Integer
        Dim readBuff() As Char

        url = "http://" & LicServer() & "/cgi-bin/verifyug.pl?"
        Try
            If Lcode Is Nothing Then
                Return False
            End If

            If Lcode.Length = 0 Then
                Return False
            End If

            url = url & Lcode

            req = WebRequest.Create(url)
            rsp = req.GetResponse()
            ostream = rsp.GetResponseStream()
            encs = System.Text.Encoding.GetEncoding("utf-8")

            sr = New System.IO.StreamReader(ostream, encs)
            iVal = 0
            ReDim readBuff(256)
            cread = sr.Read(readBuff, 0, 256)
            Do While cread > 0
                ReDim Preserve lines(iVal)
                buf = New String(readBuff, 0, cread)
                If (InStr(buf.ToUpper, "<LC>") > 0) Then
                    Dim stloc As Integer
                    Dim endloc As Integer
                    Dim tempstring As String

                    stloc = InStr(buf.ToUpper, "<LC>")
                    endloc = InStr(buf.ToUpper, "</LC>")
                    If stloc > 0 And endloc > 0 Then
                        tempstring = Mid(buf, 1, endloc - 1)
                        tempstring = Mid(tempstring, stloc + 4, tempstring.Length)
                        lines(iVal) = tempstring
                        iVal = iVal + 1
                        If tempstring.ToUpper = "VALID" Then
                            sr.Close()
                            rsp.Close()
                            Return True
                        End If
                        sr.Close()
                        rsp.Close()
                        Return False
                    End If
                End If
                cread = sr.Read(readBuff, 0, 256)
            Loop

            sr.Close()
            rsp.Close()
            Return False

        Catch ex As Exception
            GLobals.ZAddtolog("Verifyupg: Error " & ex.Message)
            Return False
        End Try

    End Function

    Public Function Verify12(ByVal Lcode As String) As Boolean
        Dim url As String
        Dim reponseText As String
        Dim req As WebRequest
        Dim rsp As WebResponse

        Dim buf As String
        Dim encs As System.Text.Encoding
        Dim sr As System.IO.StreamReader
        Dim ostream As System.IO.Stream
        Dim cread As Integer
        Dim lines() As String
        Dim iVal As Integer
        Dim readBuff() As Char

        url = "http://" & LicServer() & "/cgi-bin/verify12.pl?"
        Try
            If Lcode Is Nothing Then
                Return False
            End If

            If Lcode.Length = 0 Then
                Return False
            End If

            url = url & Lcode

            req = WebRequest.Create(url)
            rsp = req.GetResponse()
            ostream = rsp.GetResponseStream()
            encs = System.Text.Encoding.GetEncoding("utf-8")

            sr = New System.IO.StreamReader(ostream, encs)
            iVal = 0
            ReDim readBuff(256)
            cread = sr.Read(readBuff, 0, 256)
            Do While cread > 0
                ReDim Preserve lines(iVal)
                buf = New String(readBuff, 0, cread)
                If (InStr(buf.ToUpper, "<LC>") > 0) Then
                    Dim stloc As Integer
                    Dim endloc As Integer
                    Dim tempstring As String

                    stloc = InStr(buf.ToUpper, "<LC>")
                    endloc = InStr(buf.ToUpper, "</LC>")
                    If stloc > 0 And endloc > 0 Then
                        tempstring = Mid(buf, 1, endloc - 1)
                        tempstring = Mid(tempstring, stloc + 4, tempstring.Length)
                        lines(iVal) = tempstring
                        iVal = iVal + 1
                        If tempstring.ToUpper = "VALID" Then
                            sr.Close()
                            rsp.Close()
                            Return True
                        End If
                        sr.Close()
                        rsp.Close()
                        Return False
                    End If
                End If
                cread = sr.Read(readBuff, 0, 256)
            Loop

            sr.Close()
            rsp.Close()
            Return False

        Catch ex As Exception
            GLobals.ZAddtolog("Verify12: Error " & ex.Message)

        End Try
    End Function

    Private Function ActivateoverTheWeb(ByVal lic As String) As Boolean
        Dim lines() As String
        Dim returntext As String = String.Empty
        Dim url As String
        Dim reponseText As String
        Dim req As WebRequest
        Dim rsp As WebResponse
        Dim c As String
        Dim buf As String
        Dim bytecount As Integer
        Dim encs As System.Text.Encoding
        Dim sr As System.IO.StreamReader
        Dim ostream As System.IO.Stream
        Dim cread As Integer
        Dim iVal As Integer
        Dim tl As String

        Dim readBuff() As Char

        Try

            tl = lic

            If tl Is Nothing Then
                MsgBox("Invalid Option")
                Return False
            End If

            If tl.Length = 0 Then
                MsgBox("Invalid Option")
                Return False
            End If

            tl = tl.Replace(" ", "")
            tl = tl.Replace("-", "")

            url = "http://" & LicServer() & "/cgi-bin/verify20.pl?"
            url = url & tl

            req = WebRequest.Create(url)
            rsp = req.GetResponse()
            ostream = rsp.GetResponseStream()
            encs = System.Text.Encoding.GetEncoding("utf-8")

            sr = New System.IO.StreamReader(ostream, encs)
            iVal = 0
            ReDim readBuff(256)
            cread = sr.Read(readBuff, 0, 256)
            Dim stloc As Integer
            Dim endloc As Integer
            Dim tempstring As String

            Do While cread > 0
                ReDim Preserve lines(iVal)
                buf = New String(readBuff, 0, cread)
                If (InStr(buf.ToUpper, "<LC>") > 0) Then
                    stloc = InStr(buf.ToUpper, "<LC>")
                    endloc = InStr(buf.ToUpper, "</LC>")
                    If stloc > 0 And endloc > 0 Then
                        tempstring = Mid(buf, 1, endloc - 1)
                        tempstring = Mid(tempstring, stloc + 4, tempstring.Length)
                        iVal = iVal + 1
                        returntext = tempstring
                        rsp.Close()
                        GoTo ActivateBreak
                    End If
                End If
                cread = sr.Read(readBuff, 0, 256)

            Loop
            sr.Close()
            rsp.Close()

            Dim Iterator As Integer
            For Iterator = 0 To lines.Length - 1

            Next Iterator

        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try

ActivateBreak:

        Try
            If (returntext.ToUpper = "VALID") Then       'verified
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            GoTo CloseOut
        End Try

CloseOut:

    End Function

    Private Function ActivateoverTheWeb2(ByVal lic As String) As Boolean
        Dim lines() As String
        Dim returntext As String = String.Empty
        Dim url As String
        Dim reponseText As String
        Dim req As WebRequest
        Dim rsp As WebResponse
        Dim c As String
        Dim buf As String
        Dim bytecount As Integer
        Dim encs As System.Text.Encoding
        Dim sr As System.IO.StreamReader
        Dim ostream As System.IO.Stream
        Dim cread As Integer
        Dim iVal As Integer
        Dim tl As String

        Dim readBuff() As Char

        Try

            tl = lic

            If tl Is Nothing Then
                MsgBox("Invalid Option")
                Return False
            End If

            If tl.Length = 0 Then
                MsgBox("Invalid Option")
                Return False
            End If

            tl = tl.Replace(" ", "")
            tl = tl.Replace("-", "")

            url = "http://" & LicServer() & "/cgi-bin/verifyug.pl?"
            url = url & tl

            req = WebRequest.Create(url)
            rsp = req.GetResponse()
            ostream = rsp.GetResponseStream()
            encs = System.Text.Encoding.GetEncoding("utf-8")

            sr = New System.IO.StreamReader(ostream, encs)
            iVal = 0
            ReDim readBuff(256)
            cread = sr.Read(readBuff, 0, 256)
            Dim stloc As Integer
            Dim endloc As Integer
            Dim tempstring As String

            Do While cread > 0
                ReDim Preserve lines(iVal)
                buf = New String(readBuff, 0, cread)
                If (InStr(buf.ToUpper, "<LC>") > 0) Then
                    stloc = InStr(buf.ToUpper, "<LC>")
                    endloc = InStr(buf.ToUpper, "</LC>")
                    If stloc > 0 And endloc > 0 Then
                        tempstring = Mid(buf, 1, endloc - 1)
                        tempstring = Mid(tempstring, stloc + 4, tempstring.Length)
                        iVal = iVal + 1
                        returntext = tempstring
                        rsp.Close()
                        GoTo ActivateBreak
                    End If
                End If
                cread = sr.Read(readBuff, 0, 256)

            Loop
            sr.Close()
            rsp.Close()

            Dim Iterator As Integer
            For Iterator = 0 To lines.Length - 1

            Next Iterator

        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try

ActivateBreak:

        Try
            If (returntext.ToUpper = "VALID") Then       'verified
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            GoTo CloseOut
        End Try

CloseOut:

    End Function

    Public Function LicValid(ByVal lic As String) As Boolean

        If IsValidLic(lic) = True Then
            setLicenseStatus(lic)
            Return True
        Else
            Return False
        End If

    End Function

    Public Function upActivAteLic(ByVal lic As String) As Boolean
        Dim rt As Boolean

        If lic.Length <> 20 Then
            Return False
        End If

        If IsValidLic(lic) = True Then
            If ActivateoverTheWeb2(lic) = True Then
                setLicenseStatus(lic)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

        Return rt

    End Function

    Public Function ActiveAteLic(ByVal lic As String) As Boolean
        Dim rt As Boolean

        If lic.Length <> 20 Then
            Return False
        End If

        If IsValidLic(lic) = True Then
            If ActivateoverTheWeb(lic) = True Then
                setLicenseStatus(lic)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

        Return rt

    End Function

    Public Function getLicType() As Integer
        Dim lIndex As Integer
        Dim rIndex As Integer
        Dim rpos As Long
        Dim licValue11 As String
        Dim licValue22 As String
        Dim licValue33 As String
        Dim licValue44 As String
        Dim licvalue As String
        Dim valuename1 As String
        Dim valuename2 As String
        Dim valuevalue As String
        Dim storedKey As String

        Dim regKey As RegistryKey
        Dim rt As Integer
        Dim ex As Exception

        regKey = Registry.LocalMachine.OpenSubKey(GLobals.AppRegParmPath, False)
        Try
            storedKey = regKey.GetValue("LICKEY")

            If storedKey Is Nothing Then
                getLicType = 0
                GoTo CloseOut

            End If
            If storedKey.Length = 0 Then
                getLicType = 0
                GoTo CloseOut
            End If

        Catch ex
            MsgBox("Error reading license code " & ex.Message)
            regKey.Close()
            Return 0
        End Try

        regKey.Close()
        If storedKey Is Nothing Then
            storedKey = ""
        End If
        If storedKey = Chr(0) Then
            storedKey = ""
        End If

        If Len(Trim(storedKey)) = 0 Then
            getLicType = 0
            GoTo CloseOut
        End If

        rpos = InStr(storedKey, Chr(0))

        Do While rpos > 0
            storedKey = Mid(storedKey, 1, rpos - 1)
            rpos = InStr(storedKey, Chr(0))
        Loop

        storedKey = unscramblepw(storedKey)

        If IsValidLic(storedKey) = False Then
            getLicType = 0
            GoTo CloseOut
        Else
            getLicType = 187
        End If

CloseOut:

    End Function

    Private Function CreateExpireKey() As Boolean
        Dim regKey As RegistryKey
        Dim regKey2 As RegistryKey
        Dim ky As String
        Dim ky2 As String
        Dim ex As Exception
        Try
            CreateExpFile()

            regKey2 = Registry.LocalMachine.OpenSubKey("Software\MelreNor\LANBrowser", True)
            regKey2.CreateSubKey("Service_U")
            regKey2.Close()

            regKey = Registry.LocalMachine.OpenSubKey("Software\MelreNor\LANBrowser\Service_U", True)
            regKey.SetValue("Width", "1A4C9D")
            regKey.Close()
            CreateExpireKey = True
            Exit Function
        Catch ex

        End Try
        CreateExpireKey = False

    End Function

    Private Function CheckExpireKey() As Boolean
        Dim regKey As RegistryKey
        Dim regKey2 As RegistryKey
        Dim subname1 As String
        Dim exitTx As String
        Dim mySubNames() As String
        Dim ex As Exception
        Dim Af As String

        regKey = Registry.LocalMachine.OpenSubKey("Software\MelreNor\LANBrowser", False)
        mySubNames = regKey.GetSubKeyNames()
        CheckExpireKey = False

        For Each subname1 In mySubNames
            If subname1.ToUpper = "SERVICE_U" Then
                regKey.Close()
                regKey2 = Registry.LocalMachine.OpenSubKey("Software\MelreNor\LANBrowser\Service_U", False)
                exitTx = regKey2.GetValue("Width")
                If Not exitTx Is Nothing Then
                    regKey2.Close()
                    CheckExpireKey = True
                    Exit Function
                Else
                    CheckExpireKey = True
                    Exit Function
                End If
            End If
        Next
        regKey.Close()
        Return False
    End Function

    Private Sub CreateNewDateKey(ByVal key1 As String, ByVal key2 As String)
        Dim regKeyCU As RegistryKey
        Dim regKeyLM As RegistryKey
        Dim regKeyCU2 As RegistryKey
        Dim regKeyLM2 As RegistryKey

        Dim insdate As String
        Dim insdate2 As String
        Dim x As Date
        Dim dayvalue As String
        Dim monthvalue As String
        Dim yearvalue As String
        Dim ex1 As Exception
        Dim ex2 As Exception
        Dim ex4 As Exception
        Dim ex5 As Exception

        Try
            regKeyCU = Registry.CurrentUser.OpenSubKey("Software", True)
            regKeyLM = Registry.LocalMachine.OpenSubKey("Software", True)

            regKeyCU.CreateSubKey("MelreNor")
            regKeyLM.CreateSubKey("MelreNor")


            If key1.Length = 0 And key2.Length = 0 Then
                If CheckExpireKey() = False Then
                    dayvalue = Date.Now.Day.ToString
                    monthvalue = Date.Now.Month.ToString
                    yearvalue = Date.Now.Year.ToString

                    If dayvalue.Length = 1 Then
                        dayvalue = "0" & dayvalue
                    End If
                    If monthvalue.Length = 1 Then
                        monthvalue = "0" & monthvalue
                    End If
                    If yearvalue.Length = 1 Then
                        yearvalue = "0" & yearvalue
                    End If
                    insdate = "KBFR" & dayvalue & monthvalue & yearvalue

                Else
                    insdate = "KBFR01012001"
                End If
            Else
                If key1.Length > 0 Then
                    insdate = "KBFR" & key1
                Else
                    insdate = "KBFR" & key2
                End If
            End If

            insdate2 = scramblepw(insdate)
            regKeyCU.Close()
            regKeyLM.Close()

            Try

                regKeyCU2 = Registry.CurrentUser.OpenSubKey("Software\MelreNor", True)
                regKeyLM2 = Registry.LocalMachine.OpenSubKey("Software\MelreNor", True)

                Try
                    regKeyCU2.DeleteValue("AppVerInfo")
                Catch ex1
                End Try

                Try
                    regKeyLM2.DeleteValue("AppVerInfo")
                Catch ex4
                End Try

                regKeyCU2.SetValue("ApplicationVerInfo", insdate2)
                regKeyLM2.SetValue("ApplicationVerInfo", insdate2)

                regKeyCU2.Close()
                regKeyLM2.Close()
            Catch ex2
                MsgBox("Registry Error trying to create a registry value:" & ex2.Message)
            End Try

        Catch ex5
            MsgBox("Error with Temporary Key:" & ex5.Message)
            Application.Exit()
        End Try

    End Sub

    Private Function CheckExpFile() As Boolean
        Dim fa As String
        Dim y As String
        y = Environment.SystemDirectory

        fa = y & "\fsb2cklf.dll"

        Try
            If (System.IO.File.Exists(fa) = True) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Call GLobals.ZAddtolog("Info:file summary nset " & ex.Message)
        End Try

    End Function

    Private Sub CreateExpFile()
        Dim fa As String
        Dim y As String
        y = Environment.SystemDirectory
        fa = y & "\fsb2cklf.dll"
        Try
            Dim sw As New System.IO.StreamWriter(fa)
            Dim str1 As String = "%#(%SLD12FDH"
            sw.WriteLine(str1)
            sw.Close()
        Catch ex As Exception
            Call GLobals.ZAddtolog("Info:file summary unset " & ex.Message)
        End Try

    End Sub

    Private Function GetLuValue() As String
        Dim regKey As RegistryKey
        Dim subname1 As String
        Dim appval As String
        Dim mySubNames() As String
        Dim ex As Exception
        Dim bit As Boolean

        Try
            regKey = Registry.CurrentUser.OpenSubKey("Software", True)
            mySubNames = regKey.GetSubKeyNames()

            bit = False

            For Each subname1 In mySubNames
                If subname1.ToUpper = "MELRENOR" Then
                    bit = True
                    Exit For
                End If
            Next
            If bit = False Then
                GLobals.ZAddtolog("HKEY_CURRENT_USER\Software\MelreNor was not found.")
                Return ""
            End If

            regKey.Close()

            regKey = Registry.CurrentUser.OpenSubKey("Software\MelreNor", False)
            appval = regKey.GetValue("ApplicationVerInfo")
            regKey.Close()

            If appval Is Nothing Then
                GLobals.ZAddtolog("HKEY_CURRENT_USER\Software\MelreNor\Value is null.")
                Return ""
            End If
            If appval.Length > 0 Then
                appval = unscramblepw(appval)
                appval = Mid(appval, 5, appval.Length)
                Return appval
            Else
                GLobals.ZAddtolog("HKEY_CURRENT_USER\Software\MelreNor\Value is empty.")
                Return ""
            End If

        Catch ex
            GLobals.ZAddtolog("HKEY_CURRENT_USER\Software\MelreNor\Value Error " & ex.Message)
            Return ""
        End Try

    End Function

    Private Function GetLMValue() As String
        Dim regKey As RegistryKey
        Dim subname1 As String
        Dim appval As String
        Dim mySubNames() As String
        Dim ex As Exception
        Dim bit As Boolean

        Try
            regKey = Registry.LocalMachine.OpenSubKey("Software", True)
            mySubNames = regKey.GetSubKeyNames()
            bit = False
            For Each subname1 In mySubNames
                If subname1.ToUpper = "MELRENOR" Then
                    bit = True
                    Exit For
                End If
            Next
            If bit = False Then
                GLobals.ZAddtolog("HKEY_LM\Software\MelreNor\ wasn't found.")
                Return ""
            End If

            regKey.Close()

            regKey = Registry.LocalMachine.OpenSubKey("Software\MelreNor", False)
            appval = regKey.GetValue("ApplicationVerInfo")
            regKey.Close()

            If appval Is Nothing Then
                GLobals.ZAddtolog("HKEY_LM\Software\MelreNor\Value is null.")
                Return ""
            End If
            If appval.Length > 0 Then
                appval = unscramblepw(appval)
                appval = Mid(appval, 5, appval.Length)
                Return appval
            Else
                GLobals.ZAddtolog("HKEY_LM\Software\MelreNor\Value is empty.")
                Return ""
            End If

        Catch ex
            GLobals.ZAddtolog("HKEY_LM\Software\MelreNor\Value read error " & ex.Message)
            Return ""
        End Try

    End Function

    Public Function SetupAndCheckExpiration() As Boolean
        Dim xpos As Long
        Dim xp As Long
        Dim xd As Long
        Dim minval As Long
        Dim splitarray() As String
        Dim dateval As Date
        Dim date1 As Date
        Dim date2 As Date
        Dim appval As String
        Dim ex1 As Exception

        Dim year1, day1, month1 As String
        Dim timeadd As String
        Dim dateformat As String
        Dim dateseparator As String
        Dim R1 As String
        Dim R2 As String
        Dim flag As Boolean
        Dim rpos As Long
        Dim rposval As String
        Dim dtFmtInfo As System.Globalization.DateTimeFormatInfo
        Dim dtfor1 As String
        Dim i As Integer

        Try

            If CheckExpireKey() = True Then
                MsgBox("This program has expired.  Thank you for trying LANBrowser.")
                Return False
            End If

            R1 = GetLuValue()
            R2 = GetLMValue()
            flag = (R1.Length > 0) And (R2.Length > 0)

            If flag = False Then
                CreateNewDateKey(R1, R2)
            End If
            R1 = GetLuValue()
            R2 = GetLMValue()
            If R1 Is Nothing Then
                R1 = ""
            End If
            If R2 Is Nothing Then
                R2 = ""
            End If
            If R1.Length = 0 Then
                GLobals.ZAddtolog("Registry1 length = 0")
            End If
            If R2.Length = 0 Then
                GLobals.ZAddtolog("Registry2 length = 0")
            End If
            flag = (R1.Length > 0) And (R2.Length > 0)

            If flag = False Then
                MsgBox("Unable to access Registry phase1... Aborting")
                Application.Exit()
            End If

            If R1.ToUpper <> R2.ToUpper Then
                MsgBox("Registry value has been changed.. Aborting")
                Return False
            End If

            Try
                day1 = Mid(R2, 1, 2)
                month1 = Mid(R2, 3, 2)
                year1 = Mid(R2, 5, R2.Length)
            Catch ex As Exception
                GLobals.ZAddtolog("Error in date string: R2=" & R2 & "-" & ex.Message)
            End Try

            dtFmtInfo = New System.Globalization.DateTimeFormatInfo
            dtfor1 = Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern
            dateseparator = Globalization.DateTimeFormatInfo.CurrentInfo.DateSeparator

            Dim rm As String
            splitarray = dtfor1.Split(dateseparator)
            For i = 0 To splitarray.Length - 1
                rm = Mid(splitarray(i).ToUpper, 1, 1)
                Select Case rm
                    Case "Y"
                        timeadd = timeadd & year1
                    Case "D"
                        timeadd = timeadd & day1
                    Case "M"
                        timeadd = timeadd & month1
                End Select
                If i < splitarray.Length - 1 Then
                    timeadd = timeadd & dateseparator
                End If
            Next

            dateval = Date.Parse(timeadd)

            date1 = dateval
            If date1.Month <> month1 And date1.Day <> day1 Then
                date1 = CDate(month1 & "/" & day1 & "/" & year1)
            End If
            date2 = Today
            appval = date1.Month.ToString
            TimeLeft = DateDiff(DateInterval.Day, date1, date2)
            If TimeLeft > 29 Then

                CreateExpireKey()
                MsgBox("This program has expired.  Thank you for trying LANBrowser.")
                Return False
            End If

        Catch ex1
            MsgBox("Unable to access Registry... Aborting.  Error " & ex1.Message)
            Return False
        End Try

        Return True

    End Function
End Module
