' Walks folders on a share one level per call, handing each subfolder back through the
' SearchSubDir event so the listener can descend, and reporting matching files through FoundFile.
' GetExclusions loads a per-query list of path fragments that NotInExclusions uses to skip
' subfolders, and that list is shared by every later walk on the instance. A depth limit from the
' caller's NTFSPermStruct and a periodic task-status check can each end a walk early. Errors
' inside SearchDrive go out through FError instead of being thrown.
Imports System.IO


Friend Class EnumerateFileS

    Event GetSubDir(ByVal Path As String)
    Event FError(ByVal server As String, ByVal share As String, ByVal Errormessage As String, ByVal tasknum As Integer)
    Event AnError(ByVal Errornumber As Integer, ByVal errordescription As String)
    Event SearchSubDir(ByVal server As String, ByVal filename As String, ByRef ntfsinfo As GLobals.NTFSPermStruct, ByVal tasknum As Integer)
    Event FoundFile(ByVal server As String, ByVal share As String, ByVal FileName As String, ByVal tasknum As Integer)
    Public StartingPath As String
    ''' <summary>
    ''' Set once a terminating task is seen; nothing in this class clears it, so GetSubDirs and
    ''' SearchDrive return early on every later call to this instance.
    ''' </summary>
    Dim stopsearching As Boolean = False
    ''' <summary>
    ''' Stays Nothing until GetExclusions reads at least one line; Nothing means no path is
    ''' excluded.
    ''' </summary>
    Dim Exclusions() As String

    ''' <summary>
    ''' Lists only the immediate subfolders and raises GetSubDir for each; any deeper walk is left
    ''' to the handler. The folder is read before the stop flag is checked, so a missing path still
    ''' throws here even after searching has stopped.
    ''' </summary>
    Public Sub GetSubDirs(ByVal ThePath As String)

        Dim TheDir As String = ThePath
        Dim SubDirs() As String = Directory.GetDirectories(TheDir)
        Dim subdir As String


        If stopsearching Then
            Return
        End If

        For Each subdir In SubDirs
            RaiseEvent GetSubDir(subdir)
        Next

    End Sub

    ''' <summary>
    ''' Maps a query type to its exclusion file under GLobals.DefDir and reads one entry per line,
    ''' growing the array one slot per line. An unrecognized type leaves the filename unset, so the
    ''' open fails and only the log line results. Exclusions is cleared only after a successful
    ''' open, so a failed open keeps the previous list.
    ''' </summary>
    Public Sub GetExclusions(ByVal ExType As String)
        Dim TheFilename As String
        Dim TheStream As StreamReader
        Dim TheString As String
        Dim xx As Integer
        Select Case ExType.ToUpper
            Case "FILEQUERY1"
                TheFilename = GLobals.DefDir & "NTFSPERMS"
            Case "FILEQUERY2"
                TheFilename = GLobals.DefDir & "FILEPROPS"
            Case "FILEQUERY3"
                TheFilename = GLobals.DefDir & "FILECONTENTS"
        End Select

        Try
            TheStream = New StreamReader(TheFilename)
            Exclusions = Nothing
            TheString = TheStream.ReadLine
            ' ReadLine gives Nothing at end of file, which VB compares equal to an empty string,
            ' so either end of file or the first blank line ends the list.
            Do While TheString <> ""
                If Exclusions Is Nothing Then
                    ReDim Exclusions(0)
                    Exclusions(0) = TheString
                Else
                    ReDim Preserve Exclusions(xx)
                    Exclusions(xx) = TheString
                End If
                xx = xx + 1
                TheString = TheStream.ReadLine
            Loop
            TheStream.Close()
        Catch ex As Exception
            ZAddtolog("File " & TheFilename & " is empty or corrupt")
        End Try
    End Sub


    ''' <summary>
    ''' Handles one folder level. It builds the UNC path and applies the depth limit. It raises
    ''' SearchSubDir for each subfolder that is not excluded. Only when filesec is set does it raise
    ''' FoundFile for each file matching DeviceMask.
    ''' </summary>
    Public Sub SearchDrive(ByVal server As String, ByVal share As String, ByRef ntfsinfo As GLobals.NTFSPermStruct, ByVal TaskNumber As Integer)
        Dim FILELIST() As String
        Dim initfilterstring As String
        Dim FilterString As String
        Dim TheDir As String
        Dim FossilRecord As Integer
        Dim subdir As String
        Dim TheItem As String
        Dim d() As String
        Dim e As Integer
        Try


            initfilterstring = ntfsinfo.DeviceMask

            ' A server without \\ gets it prepended, e.g. "PC1" and "docs" give "\\PC1\docs"; a
            ' server that already contains \\ is used as is.
            If InStr(1, server, "\\") = 0 Then
                TheDir = "\\" & server & "\" & share
            Else
                TheDir = server & "\" & share
            End If
            FossilRecord = 0


            Dim subdirs() As String = Directory.GetDirectories(TheDir)

            'you can loop recursively all sub directories!
            'check to see if depth limit ntfsinfo.reccount has been reached
            'if I get passed the depth limit "reccount" then exit
            If ntfsinfo.reccount > 0 Then
                ' Depth is the number of backslash-separated pieces after the base DevicePaths.
                ' With DevicePaths "docs" and share "docs\a\b", Mid from position 4 gives "s\a\b",
                ' three pieces, upper bound 2; a reccount of 2 then ends this level before
                ' anything is reported. A reccount of 0 means no limit.
                If share.Length > ntfsinfo.DevicePaths.Length Then

                    TheItem = Mid(share, Len(ntfsinfo.DevicePaths), Len(share))
                    d = TheItem.Split(New Char() {"\"c})
                    e = d.GetUpperBound(0)
                    If e = ntfsinfo.reccount Then
                        Exit Sub
                    End If
                End If
            End If

            For Each subdir In subdirs
                Application.DoEvents()

                'instead of listing each sub directory of sub directory just make it
                'raise the same event for all sub directories;nothing else to be done there

                FossilRecord = FossilRecord + 1
                ' The mask keeps bits 1 to 4, so the status check and progress update run when the
                ' count is 30, 31, 62, 63 and so on, twice in every 32 items.
                If (FossilRecord And 30) = 30 Then
                    If GetTaskStatus(TaskNumber) = TaskStatuses.terminating Then
                        ZAddtolog("Task " & GetTaskTitle(TaskNumber) & " terminating")
                        stopsearching = True
                    End If
                    AddTaskinfo(TaskNumber, "Processing:" & share)
                End If
                'do check here too
                If ntfsinfo.reccount > 0 Then
                    If share.Length > ntfsinfo.DevicePaths.Length Then

                        TheItem = Mid(share, Len(ntfsinfo.DevicePaths), Len(share))
                        d = TheItem.Split(New Char() {"\"c})
                        e = d.GetUpperBound(0)
                        If e >= ntfsinfo.reccount Then
                            Exit Sub
                        End If
                    End If
                End If
                'ok end task here too
                If stopsearching Then
                    Exit Sub
                End If
                ' Skips the "\\" + server + "\" prefix of TheDir, e.g. "\\PC1\docs\a"
                ' becomes "docs\a", which becomes the share for the next level.
                If NotInExclusions(Mid(subdir, Len(TheDir) - Len(share) + 1, Len(subdir))) = True Then

                    RaiseEvent SearchSubDir(server, Mid(subdir, Len(TheDir) - Len(share) + 1, Len(subdir)), ntfsinfo, TaskNumber)
                End If
            Next
            FossilRecord = 0
            ' With filesec off, only folders are walked and no files are listed.
            If Not ntfsinfo.filesec Then
                Exit Sub
            End If
            FILELIST = Directory.GetFiles(TheDir, initfilterstring)

            AddTaskinfo(TaskNumber, "Processing:" & TheDir)
            For Each FilterString In FILELIST
                FossilRecord = FossilRecord + 1
                If (FossilRecord And 30) = 30 Then
                    If GetTaskStatus(TaskNumber) = TaskStatuses.terminating Then
                        ZAddtolog("Task " & GetTaskTitle(TaskNumber) & " terminating")
                        stopsearching = True
                    End If
                End If
                ' Each file is reported before the stop flag is checked, so the file on which
                ' termination is noticed is still reported.
                RaiseEvent FoundFile(server, share, FilterString, TaskNumber)

                If stopsearching Then
                    Exit Sub
                End If
                Application.DoEvents()
            Next
        Catch ex As Exception
            RaiseEvent FError(server, share, "ERROR " & ex.Message, TaskNumber)
        End Try

    End Sub

    ''' <summary>
    ''' A path is excluded when an exclusion entry appears, ignoring case, anywhere inside it, so
    ''' "docs\old" matches an entry "docs\old" or "old", but not "docs\old\archive".
    ''' </summary>
    Private Function NotInExclusions(ByVal TheString As String) As Object
        Dim i As Integer
        Dim a() As String
        Dim filename

        ' With no list loaded, every path passes.
        If Exclusions Is Nothing Then
            Return True
        End If

        For i = 0 To Exclusions.GetUpperBound(0)
            If InStr(TheString.ToUpper, Exclusions(i).ToUpper) > 0 Then
                Return False
            End If
        Next

        a = TheString.Split(New Char() {"\"c})
        ' The last segment is also tested, e.g. "docs\old" is excluded by an entry "old".
        filename = a(a.GetUpperBound(0))
        For i = 0 To Exclusions.GetUpperBound(0)
            If InStr(filename.ToUpper, Exclusions(i).ToUpper) > 0 Then
                Return False
            End If
        Next
        Return True
    End Function

End Class
