' Searches the files of a network share for text, one folder at a time, and reports results
' through events. InitStuff loads a list of excluded folder names. A caller then runs SearchDrive
' on one folder. SearchDrive hands each subfolder that is not excluded back out through
' SearchSubDir as a relative path, and reads the folder's own matching files line by line in
' GetContents. Hits go out through FoundFile, unreadable files through Finfo and folder-level
' failures through FError. The stopsearching field is set when the task is marked terminating, and
' it also cuts short later SearchDrive calls on this instance.
Imports System.IO
Friend Class FileContents

    Event FoundFile(ByVal server As String, ByVal share As String, ByVal FileName As String, ByVal tasknum As Integer)
    Event Finfo(ByVal server As String, ByVal Filename As String, ByVal foundstring As String, ByVal tasknum As Integer)


    Event AnError(ByVal Errornumber As Integer, ByVal errordescription As String)
    Event Trace(ByVal stuff As String)
    Event FError(ByVal server As String, ByVal share As String, ByVal Errormessage As String, ByVal tasknum As Integer)
    Event SearchSubDir(ByVal server As String, ByVal filename As String, ByRef FPropInfo As GLobals.FileContentStruct, ByVal tasknum As Integer)

    Dim stopsearching As Boolean
    Dim CaseSensitive As Boolean
    Dim ReadToEnd As Boolean
    ''' <summary>
    ''' Lines of the exclusion file in file order, indexed from 0, and read by NotInExclusions.
    ''' </summary>
    Dim Exclusions() As String

    Public Sub InitStuff()

        Call GetExclusions("FILECONTENTS")

    End Sub

    ''' <summary>
    ''' Maps the query type to a file under DefDir; FILEQUERY3 and FILECONTENTS share one file.
    ''' Reading stops at the first empty line or at end of file, because a Nothing from ReadLine
    ''' compares equal to an empty string in VB. If the file cannot be opened, the exception is
    ''' swallowed before Exclusions is reset, so any list loaded earlier stays in force. An
    ''' unrecognised type leaves FName as Nothing and takes the same path.
    ''' </summary>
    Sub GetExclusions(ByVal ExType As String)

        Dim FName As String

        '/////////////////////////// get exclusions
        Select Case ExType.ToUpper

            Case "FILEQUERY1"

                FName = DefDir & "NTFSPERMS"
            Case "FILEQUERY2"

                FName = DefDir & "FILEPROPS"
            Case "FILEQUERY3", "FILECONTENTS"

                FName = DefDir & "FILECONTENTS"
        End Select

        Try
            Dim reader As New System.IO.StreamReader(FName)
            Dim z As Integer
            Dim tmpstring As String
            Exclusions = Nothing

            tmpstring = reader.ReadLine
            While tmpstring <> ""

                If Exclusions Is Nothing Then
                    ReDim Exclusions(0)
                    Exclusions(0) = tmpstring
                Else
                    ' z is the number of lines stored so far, so each ReDim Preserve grows the
                    ' array by one; the third line gives ReDim Preserve Exclusions(2).
                    ReDim Preserve Exclusions(z)
                    Exclusions(z) = tmpstring
                End If

                z = z + 1
                tmpstring = reader.ReadLine
            End While


            reader.Close()
        Catch ex As Exception

        End Try
        '///////////////////////
    End Sub

    ''' <summary>
    ''' Scans one folder, given as server plus share, where share may already carry a subfolder
    ''' path. Subfolders are raised through SearchSubDir before any file here is read, so a handler
    ''' that recurses covers the tree below before this folder's files. FPropInfo.reccount acts as a
    ''' depth limit when it is above zero.
    ''' </summary>
    Public Sub SearchDrive(ByVal server As String, ByVal share As String, ByRef FPropInfo As GLobals.FileContentStruct, _
    ByVal TaskNumber As Integer)

        Dim mask As String
        '/////////////////////////////////////////////////////////////////////


        Dim propitem As String
        Dim startdir As String
        Dim reccount As Integer
        Dim potentialstart As String
        Dim retstring As String
        Dim sdirs() As String
        Dim sfiles() As String

        Try

            mask = FPropInfo.DeviceMask

            CaseSensitive = FPropInfo.CaseSensitive

            ' A server that already contains "\\" is used as is, so "srv" and "\\srv" both give
            ' "\\srv\data" for share "data".
            If InStr(1, server, "\\") = 0 Then
                startdir = "\\" & server & "\" & share
            Else
                startdir = server & "\" & share
            End If

            reccount = 0
            ''//////////////////////////////////////////////////////
            sdirs = System.IO.Directory.GetDirectories(startdir)
            '//////////////////////////

            If FPropInfo.reccount > 0 Then

                ' Depth is the number of separators in share from the last character of
                ' DevicePaths onward, since Mid is 1-based and starts at Len(DevicePaths). With
                ' DevicePaths "data" and share "data\a\b", Mid gives "a\a\b" and the upper bound
                ' is 2, so a limit of 2 ends the call before any subfolder or file is touched.
                If share.Length > FPropInfo.DevicePaths.Length Then
                    potentialstart = Mid(share, Len(FPropInfo.DevicePaths), Len(share))
                    Dim x() As String = potentialstart.Split("\"c, "/"c)
                    Dim i As Integer = x.GetUpperBound(0)


                    If i = FPropInfo.reccount Then Exit Sub
                End If
            End If

            '------loop through sub directories
            For Each propitem In sdirs
                '////////////////////////////////////
                Application.DoEvents()

                reccount = reccount + 1

                ' This is a bitwise And, not a modulo. Status is polled only when bits 2, 4, 8 and
                ' 16 are all set, so at 30, 31, 62, 63 and so on: two of every 32 folders.
                If (reccount And 30) = 30 Then
                    If GLobals.GetTaskStatus(TaskNumber) = GLobals.TaskStatuses.terminating Then
                        GLobals.ZAddtolog("Task " & GLobals.GetTaskTitle(TaskNumber) & " terminating")
                        stopsearching = True
                        GLobals.AddTaskinfo(TaskNumber, "Processing:" & share)
                    End If
                End If

                If FPropInfo.reccount > 0 Then
                    If share.Length > FPropInfo.DevicePaths.Length Then
                        potentialstart = Mid(share, Len(FPropInfo.DevicePaths), Len(share))
                        Dim x() As String = potentialstart.Split("\"c, "/"c)
                        Dim i As Integer = x.GetUpperBound(0)

                        ' Same depth test but with >=, so a folder at or beyond the limit also
                        ' stops. It is reached only when the folder has at least one subfolder,
                        ' and it ends the call before the file loop.
                        If i >= FPropInfo.reccount Then
                            Exit Sub
                        End If
                    End If
                End If

                If stopsearching = True Then
                    Exit Sub
                Else

                    ' Strips the leading "\\", the server and the next "\" so handlers get
                    ' "share\sub". Server "srv" or "\\srv" and "\\srv\data\sub" give "data\sub".
                    If NotInExclusions(Mid(propitem, Len(startdir) - Len(share) + 1, Len(propitem))) = True Then

                        RaiseEvent SearchSubDir(server, Mid(propitem, Len(startdir) - Len(share) + 1, Len(propitem)), FPropInfo, TaskNumber)
                    End If
                End If
            Next

            reccount = 0
            ''/////////////////////////////////////////////////////////
            sfiles = System.IO.Directory.GetFiles(startdir, FPropInfo.DeviceMask)
            ''/////////////////////////////////////////////////////////


            For Each propitem In sfiles

                reccount = reccount + 1
                ' Bits 2 and 8 must both be set, so status is polled at counts 10, 11, 14, 15, 26,
                ' 27 and so on. After stopsearching is set, the current file is still read before
                ' the loop exits.
                If (reccount And 10) = 10 Then

                    If GLobals.GetTaskStatus(TaskNumber) = GLobals.TaskStatuses.terminating Then
                        GLobals.ZAddtolog("Task " & GLobals.GetTaskTitle(TaskNumber) & " terminating")
                        stopsearching = True

                    End If
                End If


                GLobals.AddTaskinfo(TaskNumber, "Reading " & propitem)
                RaiseEvent Trace("Reading " & propitem)

                Call GetContents(server, propitem, FPropInfo, FPropInfo.Searchstrings, TaskNumber)
                If stopsearching = True Then Exit Sub
                Application.DoEvents()

            Next
        Catch ex As Exception
            ' Any failure, such as an unreachable share or a denied listing, ends this folder's
            ' scan. Files not yet read are skipped, and subfolders already raised stay raised.
            RaiseEvent FError(server, share, "ERROR " & ex.Message, TaskNumber)
        End Try
    End Sub

    ''' <summary>
    ''' Tests every search term against each line and raises FoundFile once per matching term, so
    ''' one line can raise several events. FoundFile's second argument receives the file path and
    ''' its third receives the matching line. With StopAtFirst, the file is closed after its first
    ''' hit.
    ''' </summary>
    Private Sub GetContents(ByVal serv As String, ByVal filename As String, ByRef fpinfo As GLobals.FileContentStruct, ByVal SearchData As String, ByVal TaskNum As String)

        Dim fname As String = filename
        Dim searchbuff As String = SearchData

        Dim reader As System.IO.StreamReader
        Dim i As Integer
        Dim tmpstring As String
        Dim lnooked As Boolean
        Dim buff As String
        Dim thepos As Integer
        Dim doclen As Integer
        ' Search terms are the pieces of SearchData between carriage returns. An empty term
        ' matches every non-empty line, since InStr returns 1 for an empty search string.
        Dim ddd() As String = searchbuff.Split(vbCr(0))

        ' The reader is opened inside the Try. A file that cannot be opened is reported through
        ' Finfo and the search moves on to the next file.
        reader = Nothing
        lnooked = False

        Try
            reader = New System.IO.StreamReader(fname)
            tmpstring = reader.ReadLine
            While tmpstring IsNot Nothing
                For i = 0 To ddd.Length - 1
                    If fpinfo.CaseSensitive = True Then
                        thepos = InStr(tmpstring, ddd(i))
                    Else
                        ' Both sides are upper-cased on every comparison, so "Pass" finds
                        ' "PASSWORD".
                        thepos = InStr(tmpstring.ToUpper, ddd(i).ToUpper)

                    End If
                    If thepos > 0 Then
                        RaiseEvent FoundFile(serv, filename, tmpstring, CInt(TaskNum))
                        If fpinfo.StopAtFirst = True Then
                            reader.Close()
                            Exit Sub
                        End If
                    End If
                Next
                tmpstring = reader.ReadLine
            End While


            reader.Close()
        Catch ex As Exception
            If reader IsNot Nothing Then reader.Close()
            RaiseEvent Finfo(serv, filename, ex.Message, CInt(TaskNum))
        End Try
        '/////////////////////////////////////////////////////////////////


    End Sub

    ''' <summary>
    ''' Returns False when any exclusion line occurs case-insensitively inside the whole relative
    ''' path, or just its last folder name. Exclusion "data\temp" therefore excludes "data\temp"
    ''' but not "data", and "temp" excludes any folder named "temp". With no exclusions loaded,
    ''' everything passes.
    ''' </summary>
    Private Function NotInExclusions(ByVal TheString As String) As Object

        Dim i As Integer
        Dim x() As String
        Dim val As Object

        If Exclusions Is Nothing Then Return True

        For i = 0 To Exclusions.GetUpperBound(0)

            If InStr(TheString.ToUpper, Exclusions(i).ToUpper) > 0 Then Return False
        Next

        x = TheString.Split("\"c, "/"c)
        val = x(x.GetUpperBound(0))

        For i = 0 To Exclusions.GetUpperBound(0)

            If InStr(val.ToUpper, Exclusions(i).ToUpper) > 0 Then
                Return False
            End If

        Next

        Return True
    End Function

End Class
