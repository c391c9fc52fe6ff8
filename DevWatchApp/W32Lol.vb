Imports System.Runtime.InteropServices

Class W32Lol
    Private Declare Auto Function NetWkstaGetInfo Lib "netapi32.dll" Alias "NetWkstaGetInfo" (ByVal LPServer As String, ByVal level As Integer, ByRef lpBuffer As Integer) As Integer
    Private Declare Function NetWkstaUserGetInfo Lib "netapi32.dll" (ByVal Reserved As Integer, ByVal level As Integer, ByRef lpBuffer As Integer) As Integer

    Private Declare Auto Function NetWkstaUserEnum Lib "netapi32.dll" (ByVal sname As String, ByVal level As Integer, ByRef lpBuffer As Integer, ByRef prefmaxlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByVal resume_handle As Integer) As Integer

    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByVal hpvDest As Integer, ByVal hpvSource As Integer, ByVal cbCopy As Integer)
    Private Declare Sub lstrcpyw Lib "kernel32" Alias "lstrcpyW" (ByVal RetVal As Byte, ByVal Ptr As Integer)
    Private Declare Function NetAPIBufferFree Lib "netapi32.dll" Alias _
    "NetApiBufferFree" (ByVal Ptr As Integer) As Integer

    Private Structure WKSTA_INFO_102
        Dim wki102_platform_id As Integer
        Dim wki102_computername As Integer
        Dim wki102_langroup As Integer
        Dim wki102_ver_major As Integer
        Dim wki102_ver_minor As Integer
        Dim wki102_lanroot As Integer
        Dim wki102_logged_on_users As Integer
    End Structure
    Private Structure wsadata_type
        Dim wVersion As Integer
        Dim wHighVersion As Integer
        Dim szDescription As String
        Dim szSystemStatus As String
        Dim iMaxSockets As Integer
        Dim iMaxUdpDg As Integer
        Dim lpVendorInfo As String
    End Structure
    Private Structure WKSTA_USER_INFO_1
        Dim wkui1_username As Integer
        Dim wkui1_logon_domain As Integer
        Dim wkui1_oth_domains As Integer
        Dim wkui1_logon_server As Integer
    End Structure
    Private Structure WkstaInfo102
        Dim platformid As Integer
        Dim computername As String
        Dim langroup As String
        Dim VerMajor As Integer
        Dim VerMinor As Integer
        Dim LanRoot As String
        Dim LoggedOnUsers As Integer
    End Structure
    Private mvarGetUname, mvarGetULD As String
    Public Event SHowError(ByVal Devname As String, ByVal tagid As Integer, ByVal DW As DWGMod.DWEntries, ByVal DWError As String)
    Public Event SHowUser(ByVal Devname As String, ByVal tagid As Integer, ByVal DW As DWGMod.DWEntries, ByVal User As String)
    Public DEv As String
    Public dwx As DWGMod.DWEntries
    Public DwTagid As Integer
    Public Sub GetUl2()
        Dim lZeroEntries As Integer = 0

        Dim CltCount As Integer
        Dim alloweduser As Integer
        Dim NewPointer As Integer
        Dim ResumeHandle As Integer = 0
        Dim NumRead As Integer
        Dim Ptr As Integer
        Dim PtrPointer As IntPtr
        Dim Errr As Integer
        Dim ServerName As String = DEv
        Dim Dw As DWGMod.DWEntries = dwx
        Dim mydev As String = DEv
        Dim OSPlatformId As Integer
        Dim wki102ptr As Integer
        Dim OSInfo As W32Lol.WKSTA_INFO_102
        Dim OsMajorVersion, OsMinorVersion As Integer
        Dim OsProps As W32Lol.WkstaInfo102
        Dim wkuserptr As W32Lol.WKSTA_USER_INFO_1
        Dim PtrDistance As Integer
        Dim userinfo As String
        Dim tt As String
        Try

            If Mid(ServerName, 1, 2) = "\\" Then
                ServerName = Mid(ServerName, 3, Len(ServerName))

            End If

        Catch
            ServerName = mydev
            Exit Try
        End Try
        Try

            If (Len(ServerName) = 2) Then
                ServerName = vbNullString
            End If
            Errr = W32Lol.NetWkstaGetInfo(ServerName, 102, wki102ptr)

            If Errr > 0 Then
                RaiseEvent SHowError(mydev, DwTagid, Dw, ErrorTextMod.ErrText(Errr))

                Exit Sub
            End If
            If (Errr = 0) Then

                PtrPointer = New IntPtr(wki102ptr)
                OSInfo = CType(Marshal.PtrToStructure(PtrPointer, GetType(W32Lol.WKSTA_INFO_102)), W32Lol.WKSTA_INFO_102)
                OSPlatformId = OSInfo.wki102_platform_id

                If wki102ptr Then
                    NetAPIBufferFree(wki102ptr)
                    wki102ptr = 0
                End If
            End If

            If (OSInfo.wki102_logged_on_users > 0) Then
                lZeroEntries = -1

                Errr = W32Lol.NetWkstaUserEnum(ServerName, 1, Ptr, lZeroEntries, NumRead, CltCount, ResumeHandle)

                If (Errr > 0) Then
                    RaiseEvent SHowError(mydev, DwTagid, Dw, ErrorTextMod.ErrText(Errr))
                    Exit Sub
                End If
            End If

            Dim newptr As Integer = Ptr

            Dim fff As Integer = 0
            tt = ""
            While (fff < CltCount)
                PtrPointer = New IntPtr(Ptr)
                wkuserptr = CType(Marshal.PtrToStructure(PtrPointer, GetType(W32Lol.WKSTA_USER_INFO_1)), W32Lol.WKSTA_USER_INFO_1)
                PtrPointer = New IntPtr(wkuserptr.wkui1_username)
                tt = Marshal.PtrToStringAuto(PtrPointer)
                PtrPointer = New IntPtr(wkuserptr.wkui1_logon_domain)
                userinfo = Marshal.PtrToStringAuto(PtrPointer)
                fff = fff + 1
                Ptr = Ptr + Len(wkuserptr)
                If InStr(tt, "IUSR_", CompareMethod.Binary) = 0 And InStr(tt, "IWAM_", CompareMethod.Binary) = 0 And Not InStr(tt, "$", CompareMethod.Binary) = Len(tt) Then
                    'OK PASS
                    tt = userinfo & "\" & tt
                    alloweduser = alloweduser + 1
                    RaiseEvent SHowUser(mydev, DwTagid, Dw, tt)

                End If
            End While

            If alloweduser = 0 And CltCount > 0 Then

                RaiseEvent SHowUser(mydev, DwTagid, Dw, "N/A")
            End If
            If newptr Then
                NetAPIBufferFree(newptr)
            End If

            If wki102ptr Then
                NetAPIBufferFree(wki102ptr)
            End If

            alloweduser = 0

        Catch ex As Exception
            RaiseEvent SHowError(mydev, DwTagid, Dw, "ERROR " & ex.Message)
            DWGMod.Zaddtolog("An error occurred during LOGGED ON LOCALLY on " & mydev)
        End Try
    End Sub
    Public Sub GetUL(ByVal Mname As String, ByVal dwtagid As Integer, ByVal dWE As DWGMod.DWEntries)
        Dim lZeroEntries As Integer = 0

        Dim CltCount As Integer
        Dim alloweduser As Integer
        Dim NewPointer As Integer
        Dim ResumeHandle As Integer = 0
        Dim NumRead As Integer
        Dim Ptr As Integer
        Dim PtrPointer As IntPtr
        Dim Errr As Integer
        Dim ServerName As String = Mname
        Dim mydev As String = Mname
        Dim OSPlatformId As Integer
        Dim wki102ptr As Integer
        Dim OSInfo As W32Lol.WKSTA_INFO_102
        Dim OsMajorVersion, OsMinorVersion As Integer
        Dim OsProps As W32Lol.WkstaInfo102
        Dim wkuserptr As W32Lol.WKSTA_USER_INFO_1
        Dim PtrDistance As Integer
        Dim userinfo As String
        Dim tt As String
        Try

            If Mid(ServerName, 1, 2) = "\\" Then
                ServerName = Mid(ServerName, 3, Len(ServerName))
            End If
        Catch
            ServerName = Mname
            Exit Try
        End Try
        Try

            If (Len(ServerName) = 2) Then
                ServerName = vbNullString
            End If
            Errr = W32Lol.NetWkstaGetInfo(ServerName, 102, wki102ptr)

            If Errr > 0 Then
                RaiseEvent SHowError(Mname, dwtagid, dWE, ErrorTextMod.ErrText(Errr))

                Exit Sub
            End If
            If (Errr = 0) Then

                PtrPointer = New IntPtr(wki102ptr)
                OSInfo = CType(Marshal.PtrToStructure(PtrPointer, GetType(W32Lol.WKSTA_INFO_102)), W32Lol.WKSTA_INFO_102)
                OSPlatformId = OSInfo.wki102_platform_id

                If wki102ptr Then
                    NetAPIBufferFree(wki102ptr)
                    wki102ptr = 0
                End If
            End If

            If (OSInfo.wki102_logged_on_users > 0) Then
                lZeroEntries = -1

                Errr = W32Lol.NetWkstaUserEnum(ServerName, 1, Ptr, lZeroEntries, NumRead, CltCount, ResumeHandle)

                If (Errr > 0) Then
                    RaiseEvent SHowError(Mname, dwtagid, dWE, ErrorTextMod.ErrText(Errr))
                    Exit Sub
                End If
            End If

            Dim newptr As Integer = Ptr

            Dim fff As Integer = 0
            tt = ""
            While (fff < CltCount)
                PtrPointer = New IntPtr(Ptr)
                wkuserptr = CType(Marshal.PtrToStructure(PtrPointer, GetType(W32Lol.WKSTA_USER_INFO_1)), W32Lol.WKSTA_USER_INFO_1)
                PtrPointer = New IntPtr(wkuserptr.wkui1_username)
                tt = Marshal.PtrToStringAuto(PtrPointer)
                PtrPointer = New IntPtr(wkuserptr.wkui1_logon_domain)
                userinfo = Marshal.PtrToStringAuto(PtrPointer)
                fff = fff + 1
                Ptr = Ptr + Len(wkuserptr)
                If InStr(tt, "IUSR_", CompareMethod.Binary) = 0 And InStr(tt, "IWAM_", CompareMethod.Binary) = 0 And Not InStr(tt, "$", CompareMethod.Binary) = Len(tt) Then
                    'OK PASS
                    tt = userinfo & "\" & tt
                    alloweduser = alloweduser + 1
                    RaiseEvent SHowUser(Mname, dwtagid, dWE, tt)
                End If
            End While

            If alloweduser = 0 And CltCount > 0 Then

                RaiseEvent SHowUser(Mname, dwtagid, dWE, "N/A")
            End If
            If newptr Then
                NetAPIBufferFree(newptr)
            End If

            If wki102ptr Then
                NetAPIBufferFree(wki102ptr)
            End If

            alloweduser = 0

        Catch ex As Exception
            RaiseEvent SHowError(Mname, dwtagid, dWE, "ERROR " & ex.Message)
            DWGMod.Zaddtolog("An error occurred during LOGGED ON LOCALLY on " & Mname)
        End Try
    End Sub
End Class
