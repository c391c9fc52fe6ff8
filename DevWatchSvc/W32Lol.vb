Imports System.Runtime.InteropServices
Friend Class W32Lol
    Public Event SHowError(ByVal Devname As String, ByVal tagid As Integer, ByVal DW As DWGMod.DWEntries, ByVal DWError As String)
    Public Event SHowUser(ByVal Devname As String, ByVal tagid As Integer, ByVal DW As DWGMod.DWEntries, ByVal User As String)
    Public DEv As String, dwx As DWGMod.DWEntries
    Public DwTagid As Integer

    Private Declare Auto Function NetWkstaGetInfo Lib "netapi32.dll" (ByVal LPServer As String, ByVal level As Integer, ByRef lpBuffer As Integer) As Integer
    Private Declare Function NetWkstaUserGetInfo Lib "netapi32.dll" (ByVal Reserved As Integer, ByVal level As Integer, ByRef lpBuffer As Integer) As Integer
    Private Declare Auto Function NetWkstaUserEnum Lib "netapi32.dll" (ByVal sname As String, ByVal level As Integer, ByRef lpBuffer As Integer, ByRef prefmaxlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByVal resume_handle As Integer) As Integer
    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByVal hpvDest As Integer, ByVal hpvSource As Integer, ByVal cbCopy As Integer)
    Private Declare Sub lstrcpyw Lib "kernel32" Alias "lstrcpyW" (ByVal RetVal As Byte, ByVal Ptr As Integer)
    Private Declare Function NetAPIBufferFree Lib "netapi32.dll" Alias "NetApiBufferFree" (ByVal Ptr As Integer) As Integer


    <StructLayout(LayoutKind.Sequential)> Private Structure WkstaInfo102
        Dim platformid As Integer
        <VBFixedString(1024), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1024)> Public computername As String
        <VBFixedString(1024), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1024)> Public langroup As String
        Dim VerMajor As Integer
        Dim VerMinor As Integer
        <VBFixedString(1024), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1024)> Public LanRoot As String
        Dim LoggedOnUsers As Integer
    End Structure
    <StructLayout(LayoutKind.Sequential)> Private Structure WKSTA_INFO_102
        Dim wki102_platform_id As Integer
        Dim wki102_computername As Integer
        Dim wki102_langroup As Integer
        Dim wki102_ver_major As Integer
        Dim wki102_ver_minor As Integer
        Dim wki102_lanroot As Integer
        Dim wki102_logged_on_users As Integer
    End Structure
    <StructLayout(LayoutKind.Sequential)> Private Structure WKSTA_USER_INFO_1
        Dim wkui1_username As Integer
        Dim wkui1_logon_domain As Integer
        Dim wkui1_oth_domains As Integer
        Dim wkui1_logon_server As Integer
    End Structure
    <StructLayout(LayoutKind.Sequential)> Private Structure wsadata_type
        Dim wVersion As Integer
        Dim wHighVersion As Integer
        <VBFixedString(256), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)> Public szDescription As String
        <VBFixedString(128), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Public szSystemStatus As String
        Dim iMaxSockets As Integer
        Dim iMaxUdpDg As Integer
        <VBFixedString(256), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)> Public lpVendorInfo As String
    End Structure

    Private mvarGetUname As String
    Private mvarGetULD As String

    Sub GetUl2()
        Dim i As Integer = 0
        Dim DWEnt As DWGMod.DWEntries, Udom As String
        Dim iter As Integer, totalEntries As Integer
        Dim priorityUhold As String
        Dim pMemberLevel As Integer, pInfoLevel As Integer
        Dim wki102 As WkstaInfo102
        Dim plbInfoLevel As Integer, plbTotalEntries As Integer
        Dim plbResumeHandle As Integer, plbMaxLen As Integer
        Dim Mname As String = DEv
        DWEnt = dwx
        Dim Oname As String = DEv
        Try
            If Mid(Mname, 1, 2) = "\\" Then
                Mname = Mid(Mname, 3, Len(Mname))
            End If
        Catch ex As Exception
            Mname = Oname
        End Try
        If Len(Mname) = 2 Then Mname = Nothing

        Dim pBuffer As Integer, pwiBuffer As Integer, ret As Integer
        Dim wki As WKSTA_INFO_102
        ret = NetWkstaGetInfo(Mname, 102, pwiBuffer)
        If ret > 0 Then
            RaiseEvent SHowError(Oname, DwTagid, DWEnt, DWGMod.ErrText(ret))
            Exit Sub
        ElseIf ret = 0 Then
            Dim nwksptr As New IntPtr(pwiBuffer)
            wki = CType(Marshal.PtrToStructure(nwksptr, GetType(WKSTA_INFO_102)), WKSTA_INFO_102)
            pInfoLevel = wki.wki102_platform_id
            If pwiBuffer <> 0 Then
                NetAPIBufferFree(pwiBuffer)
                pwiBuffer = 0
            End If
        End If
        If wki.wki102_logged_on_users > 0 Then
            plbMaxLen = -1
            ret = NetWkstaUserEnum(Mname, 1, pBuffer, _
                plbMaxLen, pMemberLevel, totalEntries, _
                plbResumeHandle)
            If ret > 0 Then
                ' If subroutine fails, display the error message
                RaiseEvent SHowError(Oname, DwTagid, DWEnt, DWGMod.ErrText(ret))
                Exit Sub
            End If
        End If

        iter = 0
        Dim tmpBuffer As Integer, wui As WKSTA_USER_INFO_1
        Dim wuiPTR As IntPtr
        tmpBuffer = pBuffer
        Dim wAdmin As String = ""
        Dim wAdminUview As String
        Do While iter < totalEntries

            ' Get the account name
            wuiPTR = New IntPtr(pBuffer)
            wui = CType(Marshal.PtrToStructure(wuiPTR, GetType(WKSTA_USER_INFO_1)), WKSTA_USER_INFO_1)
            wuiPTR = New IntPtr(wui.wkui1_username)
            wAdmin = Marshal.PtrToStringAuto(wuiPTR)
            wuiPTR = New IntPtr(wui.wkui1_logon_domain)
            Udom = Marshal.PtrToStringAuto(wuiPTR)
            iter = iter + 1

            ' Move to the next item.
            pBuffer = pBuffer + Len(wui)
            If InStr(wAdmin, "IUSR_") = 0 And InStr(wAdmin, "IWAM_") = 0 And InStr(wAdmin, "$") <> Len(wAdmin) Then
                wAdmin = Udom & "\" & wAdmin
                i += 1
                RaiseEvent SHowUser(Oname, DwTagid, DWEnt, wAdmin)
            End If
        Loop
        If i = 0 And totalEntries > 0 Then
            RaiseEvent SHowUser(Oname, DwTagid, DWEnt, "N/A")
        End If

        If tmpBuffer <> 0 Then NetAPIBufferFree(tmpBuffer)
        If pwiBuffer <> 0 Then NetAPIBufferFree(pwiBuffer)
    End Sub

    Sub GetUL(ByVal Mname As String, ByVal dwtagid As Integer, ByVal dWE As DWGMod.DWEntries)
        Dim i As Integer = 0
        Dim Udom As String
        Dim iter As Integer, totalEntries As Integer
        Dim priorityUhold As String
        Dim pMemberLevel As Integer, pInfoLevel As Integer
        Dim wki102 As WkstaInfo102
        Dim plbInfoLevel As Integer, plbTotalEntries As Integer
        Dim plbResumeHandle As Integer, plbMaxLen As Integer
        Dim Oname As String = Mname
        Try
            If Mid(Oname, 1, 2) = "\\" Then
                Oname = Mid(Oname, 3, Len(Oname))
            End If
        Catch ex As Exception
            Oname = Mname
        End Try
        If Len(Oname) = 2 Then Oname = Nothing

        Dim pBuffer As Integer, pwiBuffer As Integer, ret As Integer
        Dim wki As WKSTA_INFO_102
        ret = NetWkstaGetInfo(Oname, 102, pwiBuffer)
        If ret > 0 Then
            RaiseEvent SHowError(Mname, dwtagid, dWE, DWGMod.ErrText(ret))
            Exit Sub
        ElseIf ret = 0 Then
            Dim nwksptr As New IntPtr(pwiBuffer)
            wki = CType(Marshal.PtrToStructure(nwksptr, GetType(WKSTA_INFO_102)), WKSTA_INFO_102)
            pInfoLevel = wki.wki102_platform_id
            If pwiBuffer <> 0 Then
                NetAPIBufferFree(pwiBuffer)
                pwiBuffer = 0
            End If
        End If
        If wki.wki102_logged_on_users > 0 Then
            plbMaxLen = -1
            ret = NetWkstaUserEnum(Oname, 1, pBuffer, _
                plbMaxLen, pMemberLevel, totalEntries, _
                plbResumeHandle)
            If ret > 0 Then
                ' If subroutine fails, display the error message
                RaiseEvent SHowError(Mname, dwtagid, dWE, DWGMod.ErrText(ret))
                Exit Sub
            End If
        End If

        iter = 0
        Dim tmpBuffer As Integer, wui As WKSTA_USER_INFO_1
        Dim wuiPTR As IntPtr
        tmpBuffer = pBuffer
        Dim wAdmin As String = ""
        Dim wAdminUview As String
        Do While iter < totalEntries

            ' Get the account name
            wuiPTR = New IntPtr(pBuffer)
            wui = CType(Marshal.PtrToStructure(wuiPTR, GetType(WKSTA_USER_INFO_1)), WKSTA_USER_INFO_1)
            wuiPTR = New IntPtr(wui.wkui1_username)
            wAdmin = Marshal.PtrToStringAuto(wuiPTR)
            wuiPTR = New IntPtr(wui.wkui1_logon_domain)
            Udom = Marshal.PtrToStringAuto(wuiPTR)
            iter = iter + 1

            ' Move to the next item.
            pBuffer = pBuffer + Len(wui)
            If InStr(wAdmin, "IUSR_") = 0 And InStr(wAdmin, "IWAM_") = 0 And InStr(wAdmin, "$") <> Len(wAdmin) Then
                wAdmin = Udom & "\" & wAdmin
                i += 1
                RaiseEvent SHowUser(Mname, dwtagid, dWE, wAdmin)
            End If
        Loop
        If i = 0 And totalEntries > 0 Then
            RaiseEvent SHowUser(Mname, dwtagid, dWE, "N/A")
        End If

        If tmpBuffer <> 0 Then NetAPIBufferFree(tmpBuffer)
        If pwiBuffer <> 0 Then NetAPIBufferFree(pwiBuffer)

    End Sub
End Class
