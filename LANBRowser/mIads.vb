''' <summary>
''' Classifies a domain as "WORKGROUP", "NTLM", "Native" or "Mixed" by resolving its primary
''' controller, checking that controller's version, and reading the ntMixedDomain attribute over
''' LDAP. Errors do not throw: On Error Resume Next lets each step run, Err.Number is checked after
''' it, and BailOnFailure turns a failure into an "Error 0x..." string returned in place of a type.
''' </summary>
Module mIADS
    Function GetDomainType(ByVal sdomain As String) As String

        Dim ds As New CNetEnum
        Dim PDC As String
        Dim adDomain As Object, adRootDSE As Object
        Dim lValue As Integer, sDomainDN As String, sNTMixedDomain As String, sDomainName As String
        Dim sURL As String

        On Error Resume Next

        ' Shows the wait cursor only when the main MDI form is open, so calls made before it
        ' exists leave the cursor alone.
        If Windows.Forms.Application.OpenForms.Count > 0 Then
            If Windows.Forms.Application.OpenForms.Item("LANBrowserMDIParent") IsNot Nothing Then
                Windows.Forms.Cursor.Current = Cursors.WaitCursor
            End If
        End If

        Dim saveSDOMAIN As String = sdomain
        PDC = ds.GetPrimaryDC(sdomain)


        ' A missing controller, or one made only of spaces, means the name is treated as a
        ' workgroup.
        If Len(Trim(PDC)) = 0 Then
            GetDomainType = "WORKGROUP"
            Exit Function
        End If

        ' Continuing onward to the NT4 -- only code.

        If ds.zversion(PDC) = "4.0" Then
            GetDomainType = "NTLM"
            Exit Function
        End If

        ' Now, we know we're on an AD machine

        sURL = "LDAP://" & sdomain & "/"
        adRootDSE = GetObject(sURL & "rootDSE")

        If Err.Number Then
            GetDomainType = BailOnFailure(Err.Number, "on GetObject method")
            Exit Function
        End If

        sdomain = adRootDSE.Get("defaultNamingContext")
        If Err.Number Then
            GetDomainType = BailOnFailure(Err.Number, "on Get method")
            Exit Function
        End If

        adDomain = GetObject(sURL & sdomain)

        If Err.Number Then
            GetDomainType = BailOnFailure(Err.Number, "on GetObject method")
            Exit Function
        End If

        lValue = adDomain.Get("ntMixedDomain")

        If Err.Number Then
            GetDomainType = BailOnFailure(Err.Number, "on Get ntMixedDomain property")
            Exit Function
        End If

        sDomainName = adDomain.Get("name")

        If Err.Number Then
            GetDomainType = BailOnFailure(Err.Number, "on Get name property")
            Exit Function
        End If

        ' ntMixedDomain is 0 for native mode and 1 for mixed; any other value is reported through
        ' BailOnFailure.
        Select Case lValue
            Case 0
                sNTMixedDomain = "Native"
            Case 1
                sNTMixedDomain = "Mixed"
            Case Else
                GetDomainType = BailOnFailure(lValue, "Invalid ntMixedDomain value: " & CStr(lValue))
                Exit Function
        End Select

        GetDomainType = sNTMixedDomain
    End Function

    Private Function BailOnFailure(ByVal ErrNum As Object, ByVal ErrText As Object) As String


        ' Hex(255) gives "FF", so (255, "on Get method") yields "Error 0xFF on Get method".
        BailOnFailure = "Error 0x" & Hex(ErrNum) & " " & ErrText

    End Function
End Module
