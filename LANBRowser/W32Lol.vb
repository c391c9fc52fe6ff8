Imports System.Runtime.InteropServices

Public Class W32Lol
    ' Set out enumeration values.

    Public Const NERR_SUCCESS = 0
    ''' <summary>
    ''' Passed as the preferred length so the API allocates a buffer large enough for all the
    ''' entries it can return.
    ''' </summary>
    Public Const MAX_PREFERRED_LENGTH = -1
    ''' <summary>
    ''' Returned by NetWkstaUserEnum when more entries remain; the enumeration loops call again
    ''' while they see it.
    ''' </summary>
    Public Const ERROR_MORE_DATA = 234
    ''' <summary>
    ''' Matches the level 102 buffer from NetWkstaGetInfo as seven 4-byte fields. The name fields
    ''' hold string addresses, and the code reads only the platform id and the logged-on user count.
    ''' </summary>
    Private Structure WKSTA_INFO_102
        Dim wki102_platform_id As Integer
        Dim wki102_computername As Integer
        Dim wki102_langroup As Integer
        Dim wki102_ver_major As Integer
        Dim wki102_ver_minor As Integer
        Dim wki102_lanroot As Integer
        Dim wki102_logged_on_users As Integer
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

    Private mvarGetUname As String
    Dim mvarGetULD As String


    Private Structure wsadata_type
        Dim wVersion As Integer
        Dim wHighVersion As Integer
        Dim szDescription As String
        Dim szSystemStatus As String
        Dim iMaxSockets As Integer
        Dim iMaxUdpDg As Integer
        Dim lpVendorInfo As String
    End Structure

    ''' <summary>
    ''' There are two NetWkstaUserEnum declarations that differ only in the buffer argument. VB
    ''' picks one by the type of the variable passed, so GetULo2 (IntPtr) uses this one and GetUL
    ''' and GetULO (Integer) use the private one below. NetApiBufferFree resolves the same way.
    ''' </summary>
    Declare Auto Function NetWkstaUserEnum Lib "netapi32" Alias "NetWkstaUserEnum" (ByVal servername As String, ByVal level As Integer, ByRef buffer As IntPtr, ByVal prefMaxLen As Integer, ByRef entriesRead As Integer, ByRef totalEntries As Integer, ByRef resumeHandle As Integer) As Int32
    Declare Auto Function NetApiBufferFree Lib "netapi32" Alias "NetApiBufferFree" (ByVal buffer As IntPtr) As Long
#Region "Declarations for NetWksta, Get User information"

    ''' <summary>
    ''' Writes the address of an API-allocated buffer into lpBuffer; the caller must release it with
    ''' NetApiBufferFree.
    ''' </summary>
    Private Declare Auto Function NetWkstaGetInfo Lib "netapi32.dll" (ByVal LPServer As String, ByVal level As Integer, ByRef lpBuffer As Integer) As Integer
    Private Declare Function NetWkstaUserGetInfo Lib "netapi32.dll" (ByVal Reserved As Integer, ByVal level As Integer, ByRef lpBuffer As Integer) As Integer
    Private Declare Auto Function NetWkstaUserEnum Lib "netapi32.dll" (ByVal sname As String, ByVal level As Integer, ByRef lpBuffer As Integer, ByVal prefmaxlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByRef resume_handle As Integer) As Integer

    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByVal hpvDest As Integer, ByVal hpvSource As Integer, ByVal cbCopy As Integer)
    Private Declare Sub lstrcpyw Lib "kernel32" Alias "lstrcpyW" (ByVal RetVal As Byte, ByVal Ptr As Integer)
    Private Declare Function NetApiBufferFree Lib "netapi32.dll" (ByVal Ptr As Integer) As Integer

    ' Type holding private user information.
    Public Structure WKSTA_USER_INFO_0
        <MarshalAs(UnmanagedType.LPTStr)> Dim wkui0_username As String
    End Structure
#End Region
    ''' <summary>
    ''' Matches a level 1 user entry: four 4-byte string addresses, 16 bytes per entry. That size is
    ''' the stride used to walk the returned array, and each address is read with PtrToStringAuto.
    ''' </summary>
    Public Structure WKSTA_USER_INFO_1
        ' User name for logon.
        Dim wkui1_username As Integer
        ' Logon domain.
        Dim wkui1_logon_domain As Integer
        ' Other domains.
        Dim wkui1_oth_domains As Integer
        ' Name of logon server.
        Dim wkui1_logon_server As Integer
    End Structure
    ''' <summary>
    ''' Same layout as WKSTA_USER_INFO_1; only GetULO reads entries through it.
    ''' </summary>
    Private Structure WKSTA_USER_INFO_1O
        ' User name for logon.
        Dim wkui1_username As Integer
        ' Logon domain.
        Dim wkui1_logon_domain As Integer
        ' Other domains.
        Dim wkui1_oth_domains As Integer
        ' Name of logon server.
        Dim wkui1_logon_server As Integer
    End Structure

    Public Event ShowData(ByVal Devname As String, ByVal Uname As String, ByVal ldomain As String)
    ''' <summary>
    ''' Same as ShowData plus the caller's task number, so a listener can match results to the
    ''' request that produced them.
    ''' </summary>
    Public Event ShowDataB(ByVal Devname As String, ByVal Uname As String, ByVal ldomain As String, ByVal tasknumber As Integer)
    Sub GetULo2(ByVal Mname As String, Optional tasknumber As Integer = -1)

        ' Declare Some Local Variables.
        Dim I As Integer, iStruct As Integer, structCount As Integer
        Dim lpBuf As System.IntPtr
        Dim TE As Integer
        Dim uinfo As W32Lol.WKSTA_USER_INFO_1
        Dim rc As Integer
        Dim resumehandle As Integer
        Dim tserv As String
        tserv = Mname
        ' Servers must be given as UNC names: "PC01" becomes "\\PC01", and a name already starting
        ' with "\\" is left unchanged.
        If InStr(tserv, "\\") <> 1 Then tserv = "\\" & Mname
        iStruct = Runtime.InteropServices.Marshal.SizeOf(GetType(W32Lol.WKSTA_USER_INFO_1))
        ' Call the DLL Entry Point.
        Dim foundone As Boolean = False
        ' resumehandle starts at 0 and each call updates it, so a repeated call continues after
        ' the last returned entry; the loop ends once rc is NERR_SUCCESS.
        Do
            rc = NetWkstaUserEnum(tserv, 1, lpBuf, MAX_PREFERRED_LENGTH, structCount, TE, resumehandle)
            ' Any other code raises a single error event and ends the routine.
            If (rc <> NERR_SUCCESS And rc <> ERROR_MORE_DATA) Then
                If tasknumber <> -1 Then
                    RaiseEvent ShowDataB(Mname, "Error (" & rc.ToString & ")-" & ErrorTextMod.ErrText(rc), "", tasknumber)
                Else
                    RaiseEvent ShowData(Mname, "Error (" & rc.ToString & ")-" & ErrorTextMod.ErrText(rc), "")
                End If

                Exit Sub
            End If

            Dim rcanon As String
            Dim uname As String

            ' If the call succeeds...
            If structCount > 0 Then
                Dim ulptr As System.IntPtr
                ' Example: with a 16-byte stride, entry 2 starts at the buffer address plus 32.
                For I = 0 To structCount - 1
                    ' Get the pointer to the next structure.
                    ulptr = New System.IntPtr(lpBuf.ToInt64 + (I * iStruct))
                    ' Get the structure at that location.
                    uinfo = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(ulptr, GetType(W32Lol.WKSTA_USER_INFO_1)), W32Lol.WKSTA_USER_INFO_1)
                    ' The structure fields are only addresses, so the null-terminated strings are
                    ' read from the API buffer here, before it is freed.
                    rcanon = Runtime.InteropServices.Marshal.PtrToStringAuto(New System.IntPtr(uinfo.wkui1_logon_domain))
                    uname = Runtime.InteropServices.Marshal.PtrToStringAuto(New System.IntPtr(uinfo.wkui1_username))
                    ' Example: "PC01$" has length 5 and its first "$" at 5, so it is skipped.
                    ' "A$B" is kept. An empty name gives 0 = 0 and is skipped as well.
                    If InStr(uname, "IUSR_") = 0 And InStr(uname, "IWAM_") = 0 _
                       And InStr(uname, "$") <> Len(uname) Then
                        uname = rcanon & "\" & uname
                        If tasknumber <> -1 Then
                            RaiseEvent ShowDataB(Mname, uname & "", "", tasknumber)
                            foundone = True
                        Else
                            RaiseEvent ShowData(Mname, uname, "")
                            foundone = True
                        End If

                    End If

                Next
                ' Checked after each batch, so "N/A" appears whenever no name has passed the
                ' filter yet.
                If foundone = False Then RaiseEvent ShowDataB(Mname, "N/A", "", tasknumber)

            Else
                ' Otherwise return failure.

            End If
            ' Each full buffer is released before the next call overwrites lpBuf; the call after
            ' the loop releases the last one.
            If rc = ERROR_MORE_DATA Then NetApiBufferFree(lpBuf)

        Loop While rc = ERROR_MORE_DATA
        NetApiBufferFree(lpBuf)

    End Sub
    Sub GetUL(ByVal Mname As String, Optional tasknumber As Integer = -1)

        ' Declare Some Local Variables.
        Dim I As Integer, j As Integer, X As Integer, iStruct As Integer, structCount As Integer
        Dim lpBuf As Integer
        Dim TE As Integer
        Dim uinfo As W32Lol.WKSTA_USER_INFO_1
        Dim rc As Integer
        Dim resumehandle As Integer
        Dim tserv As String
        tserv = Mname
        If InStr(tserv, "\\") <> 1 Then tserv = "\\" & Mname
        ' SizeOf on the structure value gives its marshalled size, 16 bytes, whether or not it has
        ' been filled.
        iStruct = Runtime.InteropServices.Marshal.SizeOf(uinfo)
        ' Call the DLL Entry Point.
        Dim foundone As Boolean = False
        Dim uname1() As String
        Do
            rc = NetWkstaUserEnum(tserv, 1, lpBuf, MAX_PREFERRED_LENGTH, structCount, TE, resumehandle)
            If (rc <> NERR_SUCCESS And rc <> ERROR_MORE_DATA) Then
                If tasknumber <> -1 Then
                    RaiseEvent ShowDataB(Mname, "Error (" & rc.ToString & ")-" & ErrorTextMod.ErrText(rc), "", tasknumber)
                Else
                    RaiseEvent ShowData(Mname, "Error (" & rc.ToString & ")-" & ErrorTextMod.ErrText(rc), "")
                End If

                Exit Sub
            End If

            Dim rcanon As String
            Dim uname As String

            ' If the call succeeds...
            If structCount > 0 Then
                Dim ulptr As System.IntPtr
                ' uplong moves from entry to entry while lpBuf keeps the buffer start for
                ' NetApiBufferFree.
                Dim uplong As Integer = lpBuf
                For I = 0 To structCount - 1
                    ' Get the pointer to the next structure.
                    ulptr = New System.IntPtr(uplong)
                    ' Get the structure at that location.
                    uinfo = Runtime.InteropServices.Marshal.PtrToStructure(ulptr, GetType(W32Lol.WKSTA_USER_INFO_1))
                    ulptr = New System.IntPtr(uinfo.wkui1_username)
                    uname = Runtime.InteropServices.Marshal.PtrToStringAuto(ulptr)
                    ulptr = New System.IntPtr(uinfo.wkui1_logon_domain)
                    rcanon = Runtime.InteropServices.Marshal.PtrToStringAuto(ulptr)
                    Dim exists As Boolean = False
                    If InStr(uname, "IUSR_") = 0 And InStr(uname, "IWAM_") = 0 _
                       And InStr(uname, "$") <> Len(uname) Then
                        uname = rcanon & "\" & uname
                        ' Names kept so far are compared ignoring case. For example, "CORP\Ann"
                        ' followed by "corp\ANN" raises only the first. The list lives only for
                        ' this call.
                        If uname1 Is Nothing Then
                            ReDim uname1(0)
                            uname1(0) = uname.ToUpper
                        Else
                            For j = 0 To uname1.Length - 1
                                If uname1(j).ToUpper = uname.ToUpper Then exists = True
                            Next
                            If exists = False Then
                                X = uname1.Length
                                ReDim Preserve uname1(X)
                                uname1(X) = uname
                            End If

                        End If

                        ' exists stays False for the first name and for any name not already in
                        ' the list, so only new names reach the events.
                        If exists = False Then

                            If tasknumber <> -1 Then
                                RaiseEvent ShowDataB(Mname, uname & "", "", tasknumber)
                                foundone = True
                            Else
                                RaiseEvent ShowData(Mname, uname, "")
                                foundone = True
                            End If
                        End If
                    End If
                    ' Advances by the same 16-byte entry size used for iStruct.
                    uplong = uplong + Runtime.InteropServices.Marshal.SizeOf(uinfo)

                Next
                If foundone = False Then RaiseEvent ShowDataB(Mname, "N/A", "", tasknumber)

            Else
                ' Otherwise return failure.

            End If
            If rc = ERROR_MORE_DATA Then NetApiBufferFree(lpBuf)
        Loop While rc = ERROR_MORE_DATA
        NetApiBufferFree(lpBuf)

    End Sub

    ''' <summary>
    ''' Reads workstation info at level 102 first and enumerates users only when the reported
    ''' logged-on count is above zero. It makes a single enumeration call with no resume loop, so
    ''' only entries from that first call are reported.
    ''' </summary>
    Sub GetULO(ByVal Mname As String, Optional tasknumber As Integer = -1)
        Dim TotalSuccess As Integer = 0

        Dim PResData As Integer
        Dim AllDomOK As Integer
        Dim VerMajor As Integer
        Dim EntriesRead As Integer

        Dim EntriesTotal As Integer
        Dim resumehandle As Integer
        Dim DomName As String
        Dim I As Integer
        Dim li As Integer
        Dim SVer As String
        Dim ulogged As Integer
        Dim Tserv As String
        Tserv = Mname
        Dim ruser As String
        Dim uinfo As W32Lol.WKSTA_USER_INFO_1O
        Dim uplong As Integer
        Dim rcanon As String
        Dim lpBuf As Integer
        Dim lstruct As W32Lol.WKSTA_INFO_102
        Try
            ' Unlike the other routines, this strips a leading "\\": "\\PC01" becomes "PC01".
            If Mid$(Tserv, 1, 2) = "\\" Then
                Tserv = Mid$(Tserv, 3, Len(Tserv))
            End If
        Catch ex As Exception

            Tserv = Mname
        End Try

        ' Pass to NetName.
        If Len(Tserv) = 0 Then Tserv = vbNullString

        Dim limo As WkstaInfo102
        ' PResData receives the buffer address; a positive return is treated as an error code
        ' below.
        AllDomOK = NetWkstaGetInfo(Tserv, 102, PResData)

        If AllDomOK > 0 Then
            If tasknumber <> -1 Then
                RaiseEvent ShowDataB(Mname, "Error (" & AllDomOK.ToString & ")-" & ErrorTextMod.ErrText(AllDomOK), "", tasknumber)
            Else
                RaiseEvent ShowData(Mname, "Error (" & AllDomOK.ToString & ")-" & ErrorTextMod.ErrText(AllDomOK), "")
            End If

            Exit Sub
        End If

        Try
            If AllDomOK = 0 Then
                Dim ulp As System.IntPtr = New System.IntPtr(PResData)
                ' PtrToStructure copies the values into lstruct, so the count can still be read
                ' after the buffer is freed on the next line.
                lstruct = Runtime.InteropServices.Marshal.PtrToStructure(ulp, GetType(W32Lol.WKSTA_INFO_102))
                VerMajor = lstruct.wki102_platform_id
                If PResData <> Nothing Then NetApiBufferFree(PResData)

            End If
            ' When the count is zero no event is raised at all.
            If lstruct.wki102_logged_on_users > 0 Then

                ' -1 is the same value as MAX_PREFERRED_LENGTH.
                AllDomOK = NetWkstaUserEnum(Tserv, 1, lpBuf, -1, EntriesRead, EntriesTotal, resumehandle)
                If AllDomOK <> 0 Then
                    If tasknumber <> -1 Then
                        RaiseEvent ShowDataB(Mname, "Error (" & AllDomOK.ToString & ")-" & ErrorTextMod.ErrText(AllDomOK), "", tasknumber)
                    Else
                        RaiseEvent ShowData(Mname, "Error (" & AllDomOK.ToString & ")-" & ErrorTextMod.ErrText(AllDomOK), "")
                    End If

                End If

                ' li keeps the buffer start for the final free, because lpBuf is advanced past
                ' each entry in the loop.
                li = lpBuf
                Dim vPtr As System.IntPtr

                I = 0
                ruser = ""
                Do While I < EntriesRead
                    vPtr = New System.IntPtr(lpBuf)
                    uinfo = Runtime.InteropServices.Marshal.PtrToStructure(vPtr, GetType(W32Lol.WKSTA_USER_INFO_1O))
                    vPtr = New System.IntPtr(uinfo.wkui1_username)
                    ruser = Runtime.InteropServices.Marshal.PtrToStringAuto(vPtr)
                    vPtr = New System.IntPtr(uinfo.wkui1_logon_domain)
                    rcanon = Runtime.InteropServices.Marshal.PtrToStringAuto(vPtr)

                    I = I + 1

                    ' Len on the structure gives its 16-byte size, moving lpBuf to the next entry.
                    lpBuf = lpBuf + Len(uinfo)
                    If InStr(ruser, "IUSR_") = 0 And InStr(ruser, "IWAM_") = 0 _
                         And InStr(ruser, "$") <> Len(ruser) Then
                        ruser = rcanon & "\" & ruser
                        TotalSuccess = TotalSuccess + 1 'store used to see if processed users
                        If tasknumber <> -1 Then
                            RaiseEvent ShowDataB(Mname, ruser & "", "", tasknumber)
                        Else
                            RaiseEvent ShowData(Mname, ruser, "")
                        End If

                    End If

                Loop
                ' "N/A" is reported only when entries existed but every name was filtered out.
                If TotalSuccess = 0 And EntriesTotal > 0 Then
                    If tasknumber <> -1 Then
                        RaiseEvent ShowDataB(Mname, "N/A", "", tasknumber)
                    Else
                        RaiseEvent ShowData(Mname, "N/A", "")
                    End If

                End If

                If li <> Nothing Then NetApiBufferFree(li)

            End If
        Catch ex As Exception
            ' Reports the last API return code along with the exception message in the third
            ' field.
            RaiseEvent ShowDataB(Mname, "Logged on local Error (" & AllDomOK.ToString & ")-" & ErrorTextMod.ErrText(AllDomOK), "-" & ex.Message, tasknumber)

        End Try


    End Sub
End Class
