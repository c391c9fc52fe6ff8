Imports System.Runtime.InteropServices
Friend Class W32OpenFiles
    Private Declare Function NetAPIBufferFree Lib "netapi32.dll" Alias "NetApiBufferFree" (ByVal Ptr As Integer) As Integer
    Const ERROR_MORE_DATA = 234

    Public Event ShowOpenFIles(ByVal device As String, ByVal FileID As String, ByVal Filename As String, ByVal UserID As String, ByVal Tasknum As Integer, ByVal dw As DWGMod.DWEntries)
    Private OpenfileError As Integer
    <StructLayout(LayoutKind.Sequential)> Private Structure FILE_INFO_3
        Dim fileid As Integer
        Dim fileperm As Integer
        Dim numlocks As Integer
        Dim pathanme As Integer
        Dim username As Integer
    End Structure
    Private Declare Unicode Function NetFileClose Lib "netapi32" Alias "NetFileClose" (ByVal servname As String, ByVal fileid As Integer) As Integer
    Private Declare Auto Function NetFileEnum Lib "netapi32" Alias "NetFileEnum" (ByVal servname As String, ByVal basepath As String, ByVal username As String, ByVal dLevel As Integer, ByRef bufptr As Integer, ByRef prefmaxlen As Integer, ByRef eread As Integer, ByRef totalent As Integer, ByRef vresume As Integer) As Integer
    Function CloseFile(ByVal Servername As String, ByVal fileid As Integer) As Integer
        Dim l As Integer
        l = NetFileClose(Servername, fileid)
        CloseFile = l
        Exit Function

    End Function

    Function GetOpenFiles(ByVal ZServName As String, ByVal zDevname As String, ByVal zUsername As String, ByVal TaskNum As Integer, ByVal dw As DWGMod.DWEntries) As Integer
        'given a Server and a path or directory in the Servers fs 
        'will provide a list of all currently open files and the Logged In users 


        Dim TrimStr As String
        Dim fileid As Integer
        Dim username As String
        Dim ret As Integer, i As Integer
        Dim j As Integer, Server1 As String, NumFiles As Integer
        Dim ServerBuffer(512) As Byte
        Dim bufptr, eread, totalent, vresume, n As Integer
        Dim GoodBufPtr As Integer, fiName As String, UName As String
        Dim FoI3 As FILE_INFO_3

        Server1 = ZServName
        Dim pathname As String
        pathname = zDevname
        n = 0
        Dim dLevel As Integer, prefmaxlen As Integer
        username = zUsername
        GoodBufPtr = 0
        Do
            j = NetFileEnum(Server1, pathname, username, 3, bufptr, prefmaxlen, eread, totalent, vresume)
            If j = 0 Or j = ERROR_MORE_DATA Then
                Dim wuiPTR As IntPtr
                GoodBufPtr = bufptr
                For i = 0 To eread - 1
                    wuiPTR = New IntPtr(bufptr)
                    FoI3 = CType(Marshal.PtrToStructure(wuiPTR, GetType(FILE_INFO_3)), FILE_INFO_3)
                    UName = ""
                    wuiPTR = New IntPtr(FoI3.pathanme)
                    fiName = Marshal.PtrToStringAuto(wuiPTR)
                    fileid = FoI3.fileid
                    wuiPTR = New IntPtr(FoI3.username)
                    UName = Marshal.PtrToStringAuto(wuiPTR)
                    RaiseEvent ShowOpenFIles(ZServName, CType(fileid, String), fiName, UName, TaskNum, dw)
                    bufptr = bufptr + Len(FoI3)
                Next i
                If eread = 0 Then
                    RaiseEvent ShowOpenFIles("-", "-", "-", "-", TaskNum, dw)
                End If
            Else
                OpenfileError = j
                GetOpenFiles = -1
            End If
            If GoodBufPtr <> 0 Then NetAPIBufferFree(GoodBufPtr)
            GoodBufPtr = 0
        Loop While j = ERROR_MORE_DATA
        GetOpenFiles = n
        Exit Function
    End Function
    Public Function GetOpenFileError() As Integer
        'if GetOpenFIles returns a negative number this should give you the error #
        GetOpenFileError = OpenfileError
    End Function
End Class
