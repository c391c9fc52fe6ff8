Imports System.Runtime.InteropServices
''' <summary>
''' Lists the files that are open on a server through NetFileEnum (level 3) and closes one through
''' NetFileClose. The enumeration follows the DevWatch W32OpenFiles; the event carries the task
''' number, as Form1's opf_ShowOpenFIles takes it.
''' </summary>
Public Class W32OpenFiles
    Private Declare Function NetAPIBufferFree Lib "netapi32.dll" Alias "NetApiBufferFree" (ByVal Ptr As IntPtr) As Integer
    Const ERROR_MORE_DATA = 234
    Const MAX_PREFERRED_LENGTH = -1

    Public Event ShowOpenFIles(ByVal device As String, ByVal FileID As String, ByVal Filename As String, ByVal UserID As String, ByVal Tasknum As Integer)
    Private OpenfileError As Integer
    <StructLayout(LayoutKind.Sequential)> Private Structure FILE_INFO_3
        Dim fileid As Integer
        Dim fileperm As Integer
        Dim numlocks As Integer
        Dim pathname As IntPtr
        Dim username As IntPtr
    End Structure
    Private Declare Unicode Function NetFileClose Lib "netapi32" Alias "NetFileClose" (ByVal servname As String, ByVal fileid As Integer) As Integer
    Private Declare Unicode Function NetFileEnum Lib "netapi32" Alias "NetFileEnum" (ByVal servname As String, ByVal basepath As String, ByVal username As String, ByVal dLevel As Integer, ByRef bufptr As IntPtr, ByVal prefmaxlen As Integer, ByRef eread As Integer, ByRef totalent As Integer, ByRef vresume As IntPtr) As Integer

    ''' <summary>
    ''' Returns 0 when the file was closed, else the error number.
    ''' </summary>
    Public Function CloseFile(ByVal Servername As String, ByVal fileid As Integer) As Integer
        Return NetFileClose(Servername, fileid)
    End Function

    ''' <summary>
    ''' Raises ShowOpenFIles for every open file under zPath (all when empty) opened by zUsername
    ''' (any user when empty). A server without open files gives one row of dashes. Returns the
    ''' number of files, or -1 on error (the error row carries the error number).
    ''' </summary>
    Public Function GetOpenFiles(ByVal ZServName As String, ByVal zPath As String, ByVal zUsername As String, ByVal TaskNum As Integer) As Integer
        Dim j, i As Integer
        Dim bufptr As IntPtr
        Dim eread, totalent As Integer
        Dim vresume As IntPtr = IntPtr.Zero
        Dim n As Integer = 0
        Dim FoI3 As FILE_INFO_3
        Dim fiName, UName As String
        Dim pathname As String = zPath
        Dim username As String = zUsername

        If Len(pathname) = 0 Then pathname = Nothing
        If Len(username) = 0 Then username = Nothing
        OpenfileError = 0
        Try
            Do
                bufptr = IntPtr.Zero
                j = NetFileEnum(ZServName, pathname, username, 3, bufptr, MAX_PREFERRED_LENGTH, eread, totalent, vresume)
                If j = 0 Or j = ERROR_MORE_DATA Then
                    Dim recsize As Integer = Marshal.SizeOf(GetType(FILE_INFO_3))
                    For i = 0 To eread - 1
                        FoI3 = CType(Marshal.PtrToStructure(New IntPtr(bufptr.ToInt64 + i * recsize), GetType(FILE_INFO_3)), FILE_INFO_3)
                        fiName = Marshal.PtrToStringUni(FoI3.pathname)
                        UName = Marshal.PtrToStringUni(FoI3.username)
                        RaiseEvent ShowOpenFIles(ZServName, CType(FoI3.fileid, String), fiName, UName, TaskNum)
                        n = n + 1
                    Next i
                Else
                    OpenfileError = j
                    RaiseEvent ShowOpenFIles(ZServName, "ERROR " & j.ToString, ErrText(j), "-", TaskNum)
                End If
                If bufptr <> IntPtr.Zero Then NetAPIBufferFree(bufptr)
            Loop While j = ERROR_MORE_DATA
        Catch ex As Exception
            OpenfileError = -1
            RaiseEvent ShowOpenFIles(ZServName, "ERROR", ex.Message, "-", TaskNum)
            Return -1
        End Try
        If OpenfileError <> 0 Then Return -1
        If n = 0 Then RaiseEvent ShowOpenFIles(ZServName, "-", "-", "-", TaskNum)
        Return n
    End Function
End Class
