Imports System.IO
''' <summary>
''' Reads the version properties of the files of one share folder. Walks like FileContents and
''' EnumerateFileS: subfolders are not walked here; each is raised through SearchSubDir for the
''' handler to search (until the depth limit reccount, 0 = all levels), and every file that fits
''' DeviceMask is raised through Finfo with its version resource, size and dates.
''' </summary>
Friend Class FilePropsEnum

    Public Event Finfo(ByVal server As String, ByVal Filename As String, ByVal name As String, ByVal productname As String, ByVal productversion As String, ByVal companyname As String, ByVal fileversion As String, ByVal Filedescription As String, ByVal originalfilename As String, ByVal legalCopyRight As String, ByVal internalname As String, ByVal isdebug As String, ByVal fsize As String, ByVal created As String, ByVal modified As String, ByVal tasknum As Integer)
    Public Event SearchSubDir(ByVal server As String, ByVal filename As String, ByRef FPropInfo As GLobals.FilePropertyStruct, ByVal tasknum As Integer)

    Dim stopsearching As Boolean
    Dim Exclusions() As String

    ''' <summary>
    ''' Loads the exclusion list (one folder per line, up to the first empty line) of the query
    ''' type: FILEQUERY1 = DefDir\NTFSPERMS, FILEQUERY2 = DefDir\FILEPROPS, FILEQUERY3 =
    ''' DefDir\FILECONTENTS. A missing file leaves no exclusions.
    ''' </summary>
    Public Sub GetExclusions(ByVal ExType As String)
        Dim FName As String
        Select Case ExType.ToUpper
            Case "FILEQUERY1"
                FName = DefDir & "NTFSPERMS"
            Case "FILEQUERY3", "FILECONTENTS"
                FName = DefDir & "FILECONTENTS"
            Case Else
                FName = DefDir & "FILEPROPS"
        End Select
        Exclusions = Nothing
        Try
            Dim lines As New ArrayList
            Dim reader As New StreamReader(FName)
            Dim tmpstring As String = reader.ReadLine
            While tmpstring <> ""
                lines.Add(tmpstring)
                tmpstring = reader.ReadLine
            End While
            reader.Close()
            If lines.Count > 0 Then Exclusions = CType(lines.ToArray(GetType(String)), String())
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SearchDrive(ByVal server As String, ByVal share As String, ByRef FPropInfo As GLobals.FilePropertyStruct, ByVal TaskNumber As Integer)
        Dim startdir As String
        Dim propitem As String
        Dim reccount As Integer = 0

        ' A server given as "srv" with share "c$\data" yields "\\srv\c$\data".
        If InStr(1, server, "\\") = 0 Then
            startdir = "\\" & server & "\" & share
        Else
            startdir = server & "\" & share
        End If

        Try
            ' Folders below the depth limit are not searched further.
            Dim belowlimit As Boolean = False
            If FPropInfo.reccount > 0 And share.Length > FPropInfo.DevicePaths.Length Then
                Dim x() As String = Mid(share, Len(FPropInfo.DevicePaths), Len(share)).Split("\"c, "/"c)
                belowlimit = (x.GetUpperBound(0) >= FPropInfo.reccount)
            End If

            If Not belowlimit Then
                For Each propitem In Directory.GetDirectories(startdir)
                    reccount = reccount + 1
                    If (reccount And 30) = 30 Then
                        If GLobals.GetTaskStatus(TaskNumber) = GLobals.TaskStatuses.terminating Then stopsearching = True
                        GLobals.AddTaskinfo(TaskNumber, "Processing:" & share)
                    End If
                    If stopsearching Then Exit Sub
                    ' Strips the leading "\\", the server and the next "\" so handlers get
                    ' "share\sub".
                    Dim rel As String = Mid(propitem, Len(startdir) - Len(share) + 1, Len(propitem))
                    If NotInExclusions(rel) Then
                        RaiseEvent SearchSubDir(server, rel, FPropInfo, TaskNumber)
                    End If
                Next
            End If

            reccount = 0
            For Each propitem In Directory.GetFiles(startdir, FPropInfo.DeviceMask)
                reccount = reccount + 1
                If (reccount And 10) = 10 Then
                    If GLobals.GetTaskStatus(TaskNumber) = GLobals.TaskStatuses.terminating Then stopsearching = True
                End If
                If stopsearching Then Exit Sub
                GetFileProps(server, propitem, TaskNumber)
            Next
        Catch ex As Exception
            RaiseEvent Finfo(server, startdir, "", "ERROR " & ex.Message, "", "", "", "", "", "", "", "", "", "", "", TaskNumber)
        End Try
    End Sub

    Private Sub GetFileProps(ByVal server As String, ByVal filename As String, ByVal TaskNumber As Integer)
        Try
            Dim fi As New FileInfo(filename)
            Dim vi As FileVersionInfo = FileVersionInfo.GetVersionInfo(filename)
            RaiseEvent Finfo(server, filename, fi.Name, vi.ProductName, vi.ProductVersion, vi.CompanyName, vi.FileVersion, vi.FileDescription, _
                vi.OriginalFilename, vi.LegalCopyright, vi.InternalName, vi.IsDebug.ToString, fi.Length.ToString, fi.CreationTime.ToString, fi.LastWriteTime.ToString, TaskNumber)
        Catch ex As Exception
            RaiseEvent Finfo(server, filename, "", "ERROR " & ex.Message, "", "", "", "", "", "", "", "", "", "", "", TaskNumber)
        End Try
    End Sub

    ''' <summary>
    ''' False when an exclusion line occurs (ignoring case) inside the relative path, or its last
    ''' folder name.
    ''' </summary>
    Private Function NotInExclusions(ByVal TheString As String) As Boolean
        If Exclusions Is Nothing Then Return True
        Dim x() As String = TheString.Split("\"c, "/"c)
        Dim lastname As String = x(x.GetUpperBound(0)).ToUpper
        Dim ex As String
        For Each ex In Exclusions
            If InStr(TheString.ToUpper, ex.ToUpper) > 0 Then Return False
            If InStr(lastname, ex.ToUpper) > 0 Then Return False
        Next
        Return True
    End Function
End Class
