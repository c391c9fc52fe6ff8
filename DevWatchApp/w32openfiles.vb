Imports System.Runtime.InteropServices
Class W32OpenFiles

    Private Structure FILE_INFO_3
        Dim fileid As Integer
        Dim fileperm As Integer
        Dim numlocks As Integer
        Dim pathanme As Integer
        Dim username As Integer
    End Structure
    Const ERROR_MORE_DATA As Integer = 234
    Private OpenfileError As Integer
    Private Declare Function NetAPIBufferFree Lib "netapi32.dll" Alias _
       "NetApiBufferFree" (ByVal Ptr As Integer) As Integer

    Private Declare Unicode Function NetFileClose Lib "netapi32" Alias _
    "NetFileClose" (ByVal servname As String, ByVal fileid As Integer) As Integer
    Private Declare Auto Function NetFileEnum Lib "netapi32" (ByVal servname As String, ByVal basepath As String, ByVal username As String, ByVal dLevel As Integer, ByRef bufptr As Integer, ByRef prefmaxlen As Integer, ByRef eread As Integer, ByRef totalent As Integer, ByRef vresume As Integer) As Integer

    Public Function CloseFile(ByVal Servername As String, ByVal fileid As Integer) As Integer
        CloseFile = NetFileClose(Servername, fileid)

    End Function

    Public Event ShowOpenFIles(ByVal device As String, ByVal FileID As String, ByVal Filename As String, ByVal UserID As String, ByVal Tasknum As Integer, ByVal dw As DWGMod.DWEntries)
    Public Function GetOpenFiles(ByVal ZServName As String, ByVal zDevname As String, ByVal zUsername As String, ByVal TaskNum As Integer, ByVal dw As DWGMod.DWEntries) As Integer
        Try

            Dim Numread As Integer
            Dim ResumeHandle As Integer
            Dim Ptr As Integer
            Dim BufPtr As Integer
            Dim PrefMaxLen As Integer
            Dim TotalEntr As Integer
            Dim PtrPointer As IntPtr
            Dim Errr As Integer
            Dim SerName As String
            Dim Devname As String
            Dim NumOfEntries As Integer = 0
            Dim Username As String
            Dim HasFoundAny As Boolean

            SerName = ZServName
            Devname = zDevname
            Username = zUsername

            Dim I As Integer
            Dim FileInfos As FILE_INFO_3
            Dim ThisPathName As String
            Dim ThisFileID As Integer
            Dim ThisUName As String
            Do
                Errr = NetFileEnum(SerName, Devname, Username, 3, Ptr, PrefMaxLen, Numread, TotalEntr, ResumeHandle)

                If Errr = 0 Or Errr = ERROR_MORE_DATA Then

                    HasFoundAny = False
                    BufPtr = Ptr

                    For I = 0 To Numread - 1
                        PtrPointer = New IntPtr(Ptr)

                        FileInfos = CType(Marshal.PtrToStructure(PtrPointer, GetType(FILE_INFO_3)), FILE_INFO_3)
                        ThisUName = ""
                        PtrPointer = New IntPtr(FileInfos.pathanme)
                        ThisPathName = Marshal.PtrToStringAuto(PtrPointer)
                        ThisFileID = FileInfos.fileid
                        PtrPointer = New IntPtr(FileInfos.username)
                        ThisUName = Marshal.PtrToStringAuto(PtrPointer)

                        If InStr(ThisPathName.ToUpper, "\PIPE\") <> 1 Then
                            HasFoundAny = True
                            RaiseEvent ShowOpenFIles(ZServName, ThisFileID, ThisPathName, ThisUName, TaskNum, dw)

                        End If

                        Ptr = Ptr + Len(FileInfos)

                    Next
                    If HasFoundAny = False Then
                        RaiseEvent ShowOpenFIles("-", "-", "-", "-", TaskNum, dw)
                    End If

                Else
                    OpenfileError = Errr
                    Return -1
                End If
                If BufPtr Then
                    NetAPIBufferFree(BufPtr)
                End If

            Loop Until Errr <> ERROR_MORE_DATA

            GetOpenFiles = NumOfEntries
        Catch ex As Exception
            Zaddtolog("Error during open files " & ex.Message)
            Exit Try
        End Try
    End Function
    Public Function GetOpenFileError() As Integer
        Return (OpenfileError)
    End Function
End Class
