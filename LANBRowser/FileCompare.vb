' Builds text listings of two network shares and compares them, reporting each difference through
' events. InitStuff walks the source share with InitSourceDevice and writes its listing through
' sr1. InitRemote then walks the destination share with CreateDestFile and writes its listing
' through sr2. Each listing has a tab-separated DIR line for every directory, holding its path
' relative to the server, and a FILE line for every file that matches the mask, holding its full
' UNC path, byte length and short date. CompareFiles reads both listings, checks directory lines
' first and file lines second, and raises FoundFile2 with a reason for each mismatch. That
' matching strips the starting directories set by InitStuff and InitRemote, so InitStuff must run
' before InitRemote, and both must run before CompareFiles.
Option Explicit On 

Imports System
Imports System.IO
Imports Microsoft.VisualBasic
Friend Class FileCompare
    Event Trace(ByVal stuff As String)
    Event FError(ByVal server As String, ByVal share As String, ByVal Errormessage As String, ByVal tasknum As Integer)
    Event AnError(ByVal Errornumber As Integer, ByVal errordescription As String)
    Event FoundFile(ByVal server As String, ByVal share As String, ByVal FileName As String, ByVal tasknum As Integer)
    ''' <summary>
    ''' Carries every comparison result: both servers, the source-side and destination-side paths,
    ''' the file name, a reason text, and two detail slots. The size check puts "src/dst" sizes in
    ''' fdate, and the date check puts "src-dst" dates in fsize; the unused slot holds "-".
    ''' </summary>
    Event FoundFile2(ByVal sserver As String, ByVal dserver As String, ByVal share As String, ByVal comppath As String, ByVal FileName As String, ByVal reason As String, ByVal fsize As String, ByVal fdate As String, ByVal tasknum As Integer)
    ''' <summary>
    ''' Raised by SearchDrive once for each subdirectory that is not excluded, with its path
    ''' relative to the server, so a handler can go on to the next level. FPropInfo is passed by
    ''' reference.
    ''' </summary>
    Event SearchSubDir(ByVal server As String, ByVal filename As String, ByRef FPropInfo As GLobals.FileCompStruct, ByVal tasknum As Integer)
    Event ErrorMsg(ByVal Errorstring As String, ByVal Tasknumber As Integer)
    Event Finfo(ByVal server As String, ByVal Filename As String, ByVal foundstring As String, ByVal tasknum As Integer)
    ''' <summary>
    ''' Set by SearchDrive when the task is terminating. CreateDestFile, InitSourceDevice and
    ''' SearchDrive test it on each entry, and once it is True they end their walks on this
    ''' instance.
    ''' </summary>
    Dim stopsearching As Boolean
    ''' <summary>
    ''' Filled by GetExclusions. Nothing means no list is loaded, and NotInExclusions then lets
    ''' every path through.
    ''' </summary>
    Dim Exclusions() As String
    ''' <summary>
    ''' Name of the source listing file, recorded by InitStuff. InitRemote tests whether this file
    ''' exists to decide whether sr2 appends or overwrites.
    ''' </summary>
    Dim SourceFileList As String
    ''' <summary>
    ''' UNC start "\\dev\path\" of the source. It is removed from FILE paths, which are full UNC
    ''' paths, so files are matched by the part below it.
    ''' </summary>
    Dim SourceStartingDirectory As String
    Dim DestStartingDirectory As String
    ''' <summary>
    ''' The same start without "\\dev\". It is removed from DIR paths, which are written relative to
    ''' the server.
    ''' </summary>
    Dim SourceStartingDirectoryNODEV As String
    Dim DestStartingDirectoryNODEV As String
    ''' <summary>
    ''' Task number taken by InitStuff and InitRemote. It goes out with every event and is used for
    ''' the status polls during the compare.
    ''' </summary>
    Dim MyNumber As Integer
    ''' <summary>
    ''' Writer for the source listing; InitStuff opens and closes it around the source walk.
    ''' </summary>
    Dim sr1 As StreamWriter
    ''' <summary>
    ''' Writer for the destination listing; InitRemote opens and closes it around the destination
    ''' walk.
    ''' </summary>
    Dim sr2 As StreamWriter
    ''' <summary>
    ''' Recursively lists one directory of the destination share into sr2, so it needs the writer
    ''' opened by InitRemote. Subdirectories are written and descended before this level's files.
    ''' Any exception raises FoundFile2 with the exception message as the reason and returns False.
    ''' The recursive calls' results are ignored, so a failing subdirectory reports itself and its
    ''' siblings are still listed. When stopsearching is set, Exit Function returns the default
    ''' False.
    ''' </summary>
    Public Function CreateDestFile(ByVal tmpfilename As String, ByVal server As String, ByVal share As String, ByVal mask As String, ByVal fpropinfo As GLobals.FileCompStruct) As Boolean
        Try
            Dim directory As String
            ' A server given as "\\SRV1" is used as it is, and "SRV1" gets the prefix. For share
            ' "data", both forms give "\\SRV1\data".
            If InStr(1, server, "\\") = 0 Then
                directory = "\\" & server & "\" & share
            Else
                directory = server & "\" & share
            End If
            Dim win32 As Integer
            win32 = 0
            Dim arrDirectories As String()
            ' retrieve all directories
            Dim arrFiles As String()
            ' retrieve all files
            Dim strFile As String
            ' represents each single file found
            Dim strDir As String
            ' represents each single directory found
            arrDirectories = ListedPaths(IO.Directory.GetDirectories(directory))
            Dim tmps As String()
            tmps = share.Split("\"c)
            ' When recall is False, a level whose share has fewer backslash-separated segments
            ' than reccount returns True before writing anything. For example, reccount 3 with
            ' share "data\a" (2 segments) lists nothing at that level. The directory read above
            ' has already run, so a missing directory still fails first.
            If (fpropinfo.recall = False) Then
                If fpropinfo.reccount > tmps.Length Then
                    Return True
                End If

            End If
            Dim fname As String
            For Each strDir In arrDirectories
                ' process all directories found
                Application.DoEvents()
                win32 = win32 + 1
                ' Tested for each directory, so a stop request ends the walk before the next entry
                ' is written.
                If stopsearching Then
                    Exit Function
                End If

                ' The offset skips the "\\" + server + "\" prefix of directory, leaving the path
                ' relative to the server. Example: server "SRV1" or "\\SRV1" and strDir
                ' "\\SRV1\data\a" give "data\a".
                If NotInExclusions(Mid(strDir, Len(directory) - Len(share) + 1, Len(strDir))) = True Then
                    ' Written as "DIR " plus a tab plus the relative path, for example "DIR " +
                    ' tab + "data\a". CompareFiles picks these lines by their leading "DIR", and
                    ' the directory checks split them on the tab into two fields.
                    fname = "DIR " & vbTab & Mid(strDir, Len(directory) - Len(share) + 1, strDir.Length)
                    sr2.WriteLine(fname)
                    ' Passing the relative path as the new share rebuilds directory as
                    ' "\\SRV1\data\a", so the same offset arithmetic holds at every depth.
                    CreateDestFile(tmpfilename, server, Mid(strDir, Len(directory) - Len(share) + 1, Len(strDir)), mask, fpropinfo) 'recursive call
                End If
            Next

            win32 = 0
            ' Only files are filtered by mask; every directory that is not excluded is descended
            ' whatever its name.
            arrFiles = ListedPaths(IO.Directory.GetFiles(directory, mask))
            For Each strFile In arrFiles
                ' process all files found
                win32 = win32 + 1
                If stopsearching Then
                    Exit Function
                End If

                Dim myfi As New FileInfo(strFile)
                ' FILE lines have four tab fields: the tag, the full UNC path, the length in
                ' bytes, and the last-write date from ToShortDateString, which is date-only and in
                ' the current culture.
                sr2.WriteLine("FILE " & vbTab & strFile & vbTab & myfi.Length & vbTab & myfi.LastWriteTime.ToShortDateString)
                Application.DoEvents()
            Next
            Return True
        Catch ex As Exception
            Dim pp As String
            pp = server & "\" & share
            ' The failing location "server\share" fills both path slots and the share fills the
            ' file-name slot, so the error shows in the same result list as the differences.
            RaiseEvent FoundFile2(server, server, pp, pp, share, ex.Message, "-", "-", MyNumber)
            ' raise an event if an exception occurs
            Return False
        End Try
    End Function
    ''' <summary>
    ''' For each source DIR line, scans every destination DIR line for the same path once each
    ''' side's start without device is removed, ignoring case. Work grows with the product of the
    ''' two list lengths. A source directory with no partner raises "REMOTE DIR NOT FOUND". If src
    ''' is Nothing, the check ends with a log entry. If dst is Nothing, it is taken as empty, so
    ''' every source directory is reported.
    ''' </summary>
    Private Sub InsourceDNotinDest(ByVal src() As String, ByVal dst() As String, ByVal srcserver As String, ByVal dstserver As String, ByVal mytaskid As Integer)
        Dim x As Integer
        Dim x2 As Integer
        Dim CheckFile As String
        Dim parsed1() As String
        Dim parsed2() As String
        Dim LastFound As String
        Dim y As Integer
        Try
            LastFound = ""
            If (src Is Nothing) = True Then
                ZAddtolog("One of the source directories is empty")
                Exit Sub
            End If
            If dst Is Nothing Then dst = New String() {}
            For x = 0 To src.Length - 1
                parsed2 = src(x).Split(ControlChars.Tab)
                ' A line whose tab split gives other than two fields ends the whole check with a
                ' log entry, unless its first field is exactly "DIR".
                If parsed2.Length <> 2 Then
                    If parsed2(0).ToUpper <> "DIR" Then
                        ZAddtolog("information in the file from the source device is invalid.  Unexpected data was found")
                        Exit Sub
                    End If
                End If
                LastFound = parsed2(1)
                CheckFile = parsed2(1)
                ' y counts entries. On every 21st entry the task status is polled and the progress
                ' text is updated, so a terminating task leaves this check within 21 entries.
                y = y + 1
                Application.DoEvents()
                If y > 20 Then
                    If GetTaskStatus(Me.MyNumber) = TaskStatuses.terminating Then
                        ZAddtolog("Task " & MyNumber.ToString & " terminating")
                        Exit Sub
                    End If
                    AddTaskinfo(MyNumber, "Processing " & CheckFile)
                    y = 0
                End If
                Dim fnd As Boolean
                fnd = False
                For x2 = 0 To dst.Length - 1
                    parsed1 = dst(x2).Split(ControlChars.Tab)
                    If parsed1.Length <> 2 Then
                        If parsed1(0).ToUpper <> "DIR" Then
                            ZAddtolog("information in the file for the  destination device is invalid.  Unexpected data was found")
                            Exit Sub
                        End If
                    End If
                    Dim file2srcroot As String
                    ' Replace removes the start wherever it occurs in the upper-cased path. With
                    ' source start "data\" and destination start "backup\", both "data\a" and
                    ' "backup\a" reduce to "A" and match.
                    file2srcroot = parsed1(1).ToUpper.Replace(Me.DestStartingDirectoryNODEV.ToUpper, "")
                    Dim file1srcroot As String
                    file1srcroot = parsed2(1).ToUpper.Replace(Me.SourceStartingDirectoryNODEV.ToUpper, "")
                    If file2srcroot.ToUpper = file1srcroot.ToUpper Then
                        fnd = True
                        Exit For
                    End If
                Next
                ' A missing directory is reported once, whatever it contains; its files are
                ' reported separately by the file checks.
                If fnd = False Then
                    ' file not found!
                    Dim parsed3() As String
                    parsed3 = LastFound.Split("\"c)
                    Dim filename2 As String
                    filename2 = String.Empty
                    filename2 = parsed3(parsed3.Length - 1)
                    ' The destination path shown is the destination start plus only the last
                    ' segment of the missing directory. For example, "data\x\a" with start
                    ' "backup\" is shown as "\\SRV2\backup\a".
                    RaiseEvent FoundFile2(srcserver, dstserver, "\\" & srcserver & "\" & LastFound, "\\" & dstserver & "\" & Me.DestStartingDirectoryNODEV & filename2, filename2, "REMOTE DIR NOT FOUND", "-", "-", Me.MyNumber)
                End If
            Next
        Catch ex As Exception
            ZAddtolog("Compare Directories.  Error during Directory1 compare." & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of InsourceDNotinDest. Each destination DIR line is looked for among the source DIR
    ''' lines, and one with no partner raises "SOURCE DIR NOT FOUND". Here a dst of Nothing ends the
    ''' check with a log entry, and an src of Nothing is taken as empty.
    ''' </summary>
    Private Sub IndestDNotInSrc(ByVal src() As String, ByVal dst() As String, ByVal srcserver As String, ByVal dstserver As String, ByVal mytaskid As Integer)
        Dim x As Integer
        Dim x2 As Integer
        Dim parsed1() As String
        Dim parsed2() As String
        Dim LastFound As String
        Dim y As Integer
        Dim HoldIt As String
        Try
            LastFound = ""
            If (dst Is Nothing) = True Then
                ZAddtolog("One of the source directories is empty")
                Exit Sub
            End If
            If src Is Nothing Then src = New String() {}
            For x = 0 To dst.Length - 1
                parsed2 = dst(x).Split(ControlChars.Tab)
                If parsed2.Length <> 2 Then
                    If parsed2(0).ToUpper <> "DIR" Then
                        ZAddtolog("information in the file from the source device is invalid.  Unexpected data was found")
                        Exit Sub
                    End If
                End If
                ' HoldIt and LastFound both keep the destination's relative path: one for the
                ' progress text and the reported destination path, the other for the last segment.
                HoldIt = parsed2(1)
                LastFound = parsed2(1)
                y = y + 1
                Application.DoEvents()
                If y > 20 Then
                    If GetTaskStatus(Me.MyNumber) = TaskStatuses.terminating Then
                        ZAddtolog("Task " & MyNumber.ToString & " terminating")
                        Exit Sub
                    End If
                    AddTaskinfo(MyNumber, "Processing " & HoldIt)
                    y = 0
                End If
                Dim fnd As Boolean
                fnd = False
                For x2 = 0 To src.Length - 1
                    parsed1 = src(x2).Split(ControlChars.Tab)
                    If parsed1.Length <> 2 Then
                        If parsed1(0).ToUpper <> "DIR" Then
                            ZAddtolog("information in the file for the  destination device is invalid.  Unexpected data was found")
                            Exit Sub
                        End If
                    End If
                    Dim file2srcroot As String
                    ' The destination line is reduced by the destination start and the source line
                    ' by the source start, the same pairing as in the source-side check.
                    file2srcroot = parsed2(1).ToUpper.Replace(Me.DestStartingDirectoryNODEV.ToUpper, "")
                    Dim file1srcroot As String
                    file1srcroot = parsed1(1).ToUpper.Replace(Me.SourceStartingDirectoryNODEV.ToUpper, "")
                    If file2srcroot.ToUpper = file1srcroot.ToUpper Then
                        fnd = True
                        Exit For
                    End If
                Next
                If fnd = False Then
                    ' file not found!
                    Dim parsed3() As String
                    parsed3 = LastFound.Split("\"c)
                    Dim filename2 As String
                    filename2 = String.Empty
                    filename2 = parsed3(parsed3.Length - 1)
                    ' The source path shown is the source start plus the last segment of the
                    ' destination directory; the destination path is "\\dstserver\" plus its full
                    ' relative path.
                    RaiseEvent FoundFile2(srcserver, dstserver, "\\" & srcserver & "\" & Me.SourceStartingDirectoryNODEV & filename2, "\\" & dstserver & "\" & HoldIt, filename2, "SOURCE DIR NOT FOUND", "-", "-", Me.MyNumber)
                End If
            Next
        Catch ex As Exception
            ZAddtolog("Compare Directories.  Error during Directory2 compare." & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' File version of the presence check. Each source FILE line is looked for among the
    ''' destination FILE lines, and one with no partner raises "REMOTE FILE NOT FOUND". Because FILE
    ''' lines hold full UNC paths, the device-including starts are removed here.
    ''' </summary>
    Private Sub InsourceFNotinDest(ByVal src() As String, ByVal dst() As String, ByVal srcserver As String, ByVal dstserver As String, ByVal mytaskid As Integer)
        Dim x As Integer
        Dim x2 As Integer
        Dim parsed1() As String
        Dim parsed2() As String
        Dim LastFound As String
        Dim y As Integer
        Try
            LastFound = ""
            If (src Is Nothing) = True Then
                ZAddtolog("One of the source directories is empty")
                Exit Sub
            End If
            If dst Is Nothing Then dst = New String() {}
            For x = 0 To src.Length - 1
                parsed1 = src(x).Split(ControlChars.Tab)
                ' Four fields are expected. A line with a different count ends the check with a
                ' log entry unless its first field is exactly "FILE".
                If parsed1.Length <> 4 Then
                    If parsed1(0).ToUpper <> "FILE" Then
                        ZAddtolog("information in the file from the source device is invalid.  Unexpected data was found")
                        Exit Sub
                    End If
                End If
                LastFound = parsed1(1)
                y = y + 1
                Application.DoEvents()
                If y > 20 Then
                    If GetTaskStatus(Me.MyNumber) = TaskStatuses.terminating Then
                        ZAddtolog("Task " & MyNumber.ToString & " terminating")
                        Exit Sub
                    End If
                    AddTaskinfo(MyNumber, "Processing " & LastFound)
                    y = 0
                End If
                Dim fnd As Boolean
                fnd = False
                For x2 = 0 To dst.Length - 1
                    parsed2 = dst(x2).Split(ControlChars.Tab)
                    If parsed2.Length <> 4 Then
                        If parsed2(0).ToUpper <> "FILE" Then
                            ZAddtolog("information in the file for the  destination device is invalid.  Unexpected data was found")
                            Exit Sub
                        End If
                    End If
                    Dim file2srcroot As String
                    ' Example: "\\SRV1\data\a\x.txt" minus "\\SRV1\data\" and
                    ' "\\SRV2\backup\a\x.txt" minus "\\SRV2\backup\" both give "A\X.TXT".
                    file2srcroot = parsed2(1).ToUpper.Replace(Me.DestStartingDirectory.ToUpper, "")
                    Dim file1srcroot As String
                    file1srcroot = parsed1(1).ToUpper.Replace(Me.SourceStartingDirectory.ToUpper, "")
                    Dim FullRemoteFilePath As String
                    FullRemoteFilePath = parsed2(1)
                    If file2srcroot.ToUpper = file1srcroot.ToUpper Then
                        fnd = True
                        Exit For
                    End If
                Next
                If fnd = False Then
                    ' file not found!
                    Dim parsed3() As String
                    parsed3 = LastFound.Split("\"c)
                    Dim filename2 As String
                    filename2 = String.Empty
                    filename2 = parsed3(parsed3.Length - 1)
                    Dim srcstart As String
                    Dim dststart As String
                    Dim path As String
                    srcstart = Me.DestStartingDirectory
                    dststart = Me.SourceStartingDirectory
                    ' Builds the expected destination path. srcstart holds the destination start
                    ' and dststart the source start. "\\SRV1\data\a\x.txt" after the 12-character
                    ' "\\SRV1\data\" leaves "a\x.txt", so the result is "\\SRV2\backup\a\x.txt".
                    path = srcstart & Mid(LastFound, dststart.Length + 1, LastFound.Length)
                    RaiseEvent FoundFile2(srcserver, dstserver, LastFound, path, filename2, "REMOTE FILE NOT FOUND", "-", "-", Me.MyNumber)
                End If
            Next
        Catch ex As Exception
            ZAddtolog("Compare files.  Error during file compare 1." & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of InsourceFNotinDest. Each destination FILE line with no source partner raises
    ''' "SOURCE FILE NOT FOUND" and shows the source path where it would be expected.
    ''' </summary>
    Private Sub IndestfNotInSrc(ByVal src() As String, ByVal dst() As String, ByVal srcserver As String, ByVal dstserver As String, ByVal mytaskid As Integer)
        Dim x As Integer
        Dim x2 As Integer
        Dim parsed1() As String
        Dim parsed2() As String
        Dim LastFound As String
        Dim y As Integer
        Dim HoldIt As String
        Try
            LastFound = ""
            If (dst Is Nothing) = True Then
                ZAddtolog("One of the source directories is empty")
                Exit Sub
            End If
            If src Is Nothing Then src = New String() {}
            For x = 0 To dst.Length - 1
                parsed2 = dst(x).Split(ControlChars.Tab)
                If parsed2.Length <> 4 Then
                    If parsed2(0).ToUpper <> "FILE" Then
                        ZAddtolog("information in the file from the source device is invalid.  Unexpected data was found")
                        Exit Sub
                    End If
                End If
                LastFound = parsed2(1)
                y = y + 1
                Application.DoEvents()
                If y > 20 Then
                    If GetTaskStatus(Me.MyNumber) = TaskStatuses.terminating Then
                        ZAddtolog("Task " & MyNumber.ToString & " terminating")
                        Exit Sub
                    End If
                    AddTaskinfo(MyNumber, "Processing " & LastFound)
                    y = 0
                End If
                Dim fnd As Boolean
                fnd = False
                For x2 = 0 To src.Length - 1
                    parsed1 = src(x2).Split(ControlChars.Tab)
                    If parsed1.Length <> 4 Then
                        If parsed1(0).ToUpper <> "FILE" Then
                            ZAddtolog("information in the file for the  destination device is invalid.  Unexpected data was found")
                            Exit Sub
                        End If
                    End If
                    Dim file2srcroot As String
                    file2srcroot = parsed2(1).ToUpper.Replace(Me.DestStartingDirectory.ToUpper, "")
                    Dim file1srcroot As String
                    file1srcroot = parsed1(1).ToUpper.Replace(Me.SourceStartingDirectory.ToUpper, "")
                    ' HoldIt keeps the source path last compared; the report uses the destination
                    ' path instead.
                    HoldIt = parsed1(1)
                    If file2srcroot.ToUpper = file1srcroot.ToUpper Then
                        fnd = True
                        Exit For
                    End If
                Next
                If fnd = False Then
                    ' file not found!
                    Dim parsed3() As String
                    parsed3 = LastFound.Split("\"c)
                    Dim filename2 As String
                    filename2 = String.Empty
                    filename2 = parsed3(parsed3.Length - 1)
                    Dim srcstart As String
                    Dim dststart As String
                    Dim path As String
                    srcstart = Me.DestStartingDirectory
                    dststart = Me.SourceStartingDirectory
                    ' The expected source path is the source start plus the destination path after
                    ' the destination start. For example, "\\SRV2\backup\a\x.txt" becomes
                    ' "\\SRV1\data\a\x.txt".
                    path = dststart & Mid(LastFound, srcstart.Length + 1, LastFound.Length)
                    RaiseEvent FoundFile2(srcserver, dstserver, path, LastFound, filename2, "SOURCE FILE NOT FOUND", "-", "-", Me.MyNumber)
                End If
            Next
        Catch ex As Exception
            ZAddtolog("Compare Directories.  Error during Directory2 compare." & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' For each source file, finds destination entries with the same relative path and compares
    ''' their byte counts, the third fields, by Val. A match with equal size does not end the inner
    ''' loop, so later entries with that path are still checked. The first match that differs raises
    ''' "FILE SIZE DIFFERENCE" and ends it, so each source file is reported at most once. Files with
    ''' no partner are left to the presence checks.
    ''' </summary>
    Private Sub FsizeDifferent(ByVal src() As String, ByVal dst() As String, ByVal srcserver As String, ByVal dstserver As String, ByVal mytaskid As Integer)
        Dim x As Integer
        Dim x2 As Integer
        Dim FullRemoteFilePath As String
        Dim LastFound As String
        Dim parsed1() As String
        Dim parsed2() As String
        Dim parsed3() As String
        Dim dstsize As String
        Dim filename2 As String
        Dim srcsize As String
        Dim srcbig As Long
        Dim srcsmall As Integer
        Dim dstbig As Long
        Dim dstsmall As Integer
        Dim y As Integer
        Try
            LastFound = ""
            If (src Is Nothing) = True Then
                ZAddtolog("One of the source directories is empty")
                Exit Sub
            End If
            For x = 0 To src.Length - 1
                parsed1 = src(x).Split(ControlChars.Tab)
                If parsed1.Length <> 4 Then
                    If parsed1(0).ToUpper <> "FILE" Then
                        ZAddtolog("information in the file from the source device is invalid.  Unexpected data was found")
                        Exit Sub
                    End If
                End If
                LastFound = parsed1(1)
                y = y + 1
                Application.DoEvents()
                If y > 20 Then
                    If GetTaskStatus(Me.MyNumber) = TaskStatuses.terminating Then
                        ZAddtolog("Task " & MyNumber.ToString & " terminating")
                        Exit Sub
                    End If
                    AddTaskinfo(MyNumber, "Processing " & LastFound)
                    y = 0
                End If
                Dim fnd As Boolean
                fnd = False
                For x2 = 0 To dst.Length - 1
                    parsed2 = dst(x2).Split(ControlChars.Tab)
                    If parsed2.Length <> 4 Then
                        If parsed2(0).ToUpper <> "FILE" Then
                            ZAddtolog("information in the file for the  destination device is invalid.  Unexpected data was found")
                            Exit Sub
                        End If
                    End If
                    Dim file2srcroot As String
                    file2srcroot = parsed2(1).ToUpper.Replace(Me.DestStartingDirectory.ToUpper, "")
                    Dim file1srcroot As String
                    file1srcroot = parsed1(1).ToUpper.Replace(Me.SourceStartingDirectory.ToUpper, "")
                    FullRemoteFilePath = parsed2(1)
                    If file2srcroot.ToUpper = file1srcroot.ToUpper Then
                        fnd = True
                        parsed3 = LastFound.Split("\"c)
                        srcsize = parsed1(2)
                        dstsize = parsed2(2)
                        ' Display sizes only. Over 1,000,000 bytes the count is divided by
                        ' 1,000,000 and shown as "MB", over 1024 it is divided by 1024 and shown
                        ' as "K", and otherwise it gets "b". Thus 3,400,000 gives "3MB", 5000
                        ' gives 4.88 rounded to "5K", and 512 gives "512b".
                        If Val(srcsize) > 1000000 Then
                            srcbig = CLng(Val(srcsize))
                            srcbig = CLng(srcbig / 1000000)
                            srcsize = srcbig.ToString & "MB"
                        ElseIf Val(srcsize) > 1024 Then
                            srcsmall = CInt(Val(srcsize))
                            srcsmall = CInt(srcsmall / 1024)
                            srcsize = srcsmall.ToString & "K"
                        Else
                            srcsize = srcsize & "b"
                        End If
                        If Val(dstsize) > 1000000 Then
                            dstbig = CLng(Val(dstsize))
                            dstbig = CLng(dstbig / 1000000)
                            dstsize = dstbig.ToString & "MB"
                        ElseIf Val(dstsize) > 1024 Then
                            dstsmall = CInt(Val(dstsize))
                            dstsmall = CInt(dstsmall / 1024)
                            dstsize = dstsmall.ToString & "K"
                        Else
                            dstsize = dstsize & "b"
                        End If
                        filename2 = String.Empty
                        ' The byte counts from the listings are compared; the formatted sizes
                        ' are only shown in the report.
                        If Val(parsed1(2)) <> Val(parsed2(2)) Then
                            filename2 = parsed3(parsed3.Length - 1)
                            RaiseEvent FoundFile2(srcserver, dstserver, LastFound, FullRemoteFilePath, filename2, "FILE SIZE DIFFERENCE", "-", srcsize & "/" & dstsize, Me.MyNumber)
                            Exit For
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ZAddtolog("Compare files.  Error during file compare 1." & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' For each source file, compares the fourth field, the short date string, of every destination
    ''' entry with the same relative path. The first that differs raises "FILE DATE DIFFERENCE" with
    ''' "src-dst" and ends the inner loop. Because the listing keeps only the date, files rewritten
    ''' on the same day at different times are not reported. This loop does not poll the task status
    ''' or call DoEvents.
    ''' </summary>
    Private Sub FDateDifferent(ByVal src() As String, ByVal dst() As String, ByVal srcserver As String, ByVal dstserver As String, ByVal mytaskid As Integer)
        Dim x As Integer
        Dim x2 As Integer
        Dim FullRemoteFilePath As String
        Dim LastFound As String
        Dim fnd As Boolean
        Dim parsed1() As String
        Dim file2srcroot As String
        Dim file1srcroot As String
        Dim parsed2() As String
        Dim parsed3() As String
        Dim dstdate As String
        Dim filename2 As String
        Dim srcdate As String
        Try
            LastFound = ""
            If (src Is Nothing) = True Then
                ZAddtolog("One of the source directories is empty")
                Exit Sub
            End If
            For x = 0 To src.Length - 1
                parsed1 = src(x).Split(ControlChars.Tab)
                If parsed1.Length <> 4 Then
                    If parsed1(0).ToUpper <> "FILE" Then
                        ZAddtolog("information in the file from the source device is invalid.  Unexpected data was found")
                        Exit Sub
                    End If
                End If
                LastFound = parsed1(1)
                fnd = False
                For x2 = 0 To dst.Length - 1
                    parsed2 = dst(x2).Split(ControlChars.Tab)
                    If parsed2.Length <> 4 Then
                        If parsed2(0).ToUpper <> "FILE" Then
                            ZAddtolog("information in the file for the  destination device is invalid.  Unexpected data was found")
                            Exit Sub
                        End If
                    End If
                    file2srcroot = parsed2(1).ToUpper.Replace(Me.DestStartingDirectory.ToUpper, "")
                    file1srcroot = parsed1(1).ToUpper.Replace(Me.SourceStartingDirectory.ToUpper, "")
                    FullRemoteFilePath = parsed2(1)
                    If file2srcroot.ToUpper = file1srcroot.ToUpper Then
                        fnd = True
                        parsed3 = LastFound.Split("\"c)
                        srcdate = parsed1(3)
                        dstdate = parsed2(3)
                        filename2 = String.Empty
                        ' The dates are compared as text, so they match only when both listings
                        ' formatted them identically.
                        If srcdate <> dstdate Then
                            filename2 = parsed3(parsed3.Length - 1)
                            RaiseEvent FoundFile2(srcserver, dstserver, LastFound, FullRemoteFilePath, filename2, "FILE DATE DIFFERENCE", srcdate & "-" & dstdate, "-", Me.MyNumber)
                            Exit For
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ZAddtolog("Compare files.  Error during file compare 1." & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Compares two listing files written by InitStuff and InitRemote. If either file is empty, one
    ''' "NO FILES FOUND" event is raised for that side and nothing is compared; the source is tested
    ''' first, so when both are empty only the source is reported. Otherwise pass 0 runs the
    ''' directory checks and pass 1 the file checks, adding the size and date checks when Fstruct
    ''' asks for them. Any read or compare exception raises ErrorMsg and ends both passes, so a
    ''' failure in pass 0 skips all file checks.
    ''' </summary>
    Public Sub CompareFiles(ByVal Src As String, ByVal Dst As String, ByVal srcserver As String, ByVal dstserver As String, ByVal Fstruct As GLobals.FileCompStruct)
        Dim srcinfo As FileInfo
        Dim dstinfo As FileInfo
        Dim pass As Integer
        Dim srccount As Integer = 0
        Dim dstcount As Integer = 0
        ' The lengths below are read outside any Try, so a missing listing file throws to the
        ' caller instead of raising ErrorMsg.
        srcinfo = New FileInfo(Src)
        dstinfo = New FileInfo(Dst)
        Dim srclist() As String
        Dim dstlist() As String
        Dim srcline As String
        Dim srcreader As StreamReader
        Dim lasterr As Integer
        Dim dstline As String
        Dim dstreader As StreamReader
        If srcinfo.Length = 0 Then
            RaiseEvent FoundFile2(srcserver, srcserver, SourceStartingDirectory, SourceStartingDirectory, SourceStartingDirectory, "NO FILES FOUND", "-", "-", MyNumber)
        ElseIf dstinfo.Length = 0 Then
            RaiseEvent FoundFile2(dstserver, dstserver, DestStartingDirectory, DestStartingDirectory, DestStartingDirectory, "NO FILES FOUND", "-", "-", MyNumber)
        Else
            For pass = 0 To 1
                ' The lists are rebuilt for each pass. A pass with no matching lines leaves its
                ' list as Nothing: a check with nothing of that side to walk ends with a log entry,
                ' and one that looks into that side takes it as empty.
                srclist = Nothing
                dstlist = Nothing
                srccount = 0
                dstcount = 0
                Try
                    srcreader = New StreamReader(Src)
                    srcline = srcreader.ReadLine
                    Do Until srcline Is Nothing
                        Select Case pass
                            Case 0
                                ' A line is kept only when it starts with "DIR" after
                                ' upper-casing; FILE lines fall to pass 1.
                                If InStr(srcline.ToUpper, "DIR") = 1 Then
                                    ' The array grows by one slot for each line kept, so srccount
                                    ' always equals its length.
                                    ReDim Preserve srclist(srccount)
                                    srclist(srccount) = srcline
                                    srccount = srccount + 1
                                End If
                            Case 1
                                If InStr(srcline.ToUpper, "FILE") = 1 Then
                                    ReDim Preserve srclist(srccount)
                                    srclist(srccount) = srcline
                                    srccount = srccount + 1
                                End If
                        End Select
                        srcline = srcreader.ReadLine
                    Loop
                    srcreader.Close()
                Catch ex As Exception
                    lasterr = System.Runtime.InteropServices.Marshal.GetLastWin32Error()
                    RaiseEvent ErrorMsg("CompareFiles: Error reading temporary file " & Src & " " & ex.Message, MyNumber)
                    Exit For
                End Try
                Try
                    dstreader = New StreamReader(Dst)
                    dstcount = 0
                    dstline = dstreader.ReadLine
                    Do Until dstline Is Nothing
                        Select Case pass
                            Case 0
                                If InStr(dstline.ToUpper, "DIR") = 1 Then
                                    ReDim Preserve dstlist(dstcount)
                                    dstlist(dstcount) = dstline
                                    dstcount = dstcount + 1
                                End If
                            Case 1
                                If InStr(dstline.ToUpper, "FILE") = 1 Then
                                    ReDim Preserve dstlist(dstcount)
                                    dstlist(dstcount) = dstline
                                    dstcount = dstcount + 1
                                End If
                        End Select
                        dstline = dstreader.ReadLine
                    Loop
                    dstreader.Close()
                Catch ex As Exception
                    RaiseEvent ErrorMsg("CompareFiles: Error reading temporary file " & Dst & " " & ex.Message, MyNumber)
                    Exit For
                End Try
                Try
                    ' Presence checks run before the optional size and date checks. All of them
                    ' receive the same two lists, which none of them change.
                    Select Case pass
                        Case 0
                            InsourceDNotinDest(srclist, dstlist, srcserver, dstserver, MyNumber)
                            IndestDNotInSrc(srclist, dstlist, srcserver, dstserver, MyNumber)
                        Case 1
                            InsourceFNotinDest(srclist, dstlist, srcserver, dstserver, MyNumber)
                            IndestfNotInSrc(srclist, dstlist, srcserver, dstserver, MyNumber)
                            If Fstruct.CompSize Then
                                FsizeDifferent(srclist, dstlist, srcserver, dstserver, MyNumber)
                            End If
                            If Fstruct.CompDate Then
                                FDateDifferent(srclist, dstlist, srcserver, dstserver, MyNumber)
                            End If
                    End Select
                Catch ex As Exception
                    RaiseEvent ErrorMsg("CompareFiles: Error during compare- " & ex.Message, MyNumber)
                    Exit For
                End Try
            Next
        End If
    End Sub
    ''' <summary>
    ''' The same recursive walk as CreateDestFile, but it writes the source listing through sr1 and
    ''' reports a failure as FError with "ERROR " plus the message. Like there, a failing
    ''' subdirectory returns False to a caller that ignores it, and the walk goes on with its
    ''' siblings.
    ''' </summary>
    Private Function InitSourceDevice(ByVal tmpfilename As String, ByVal server As String, ByVal share As String, ByVal mask As String, ByVal fpropinfo As GLobals.FileCompStruct) As Boolean
        Try
            Dim directory As String
            If InStr(1, server, "\\") = 0 Then
                directory = "\\" & server & "\" & share
            Else
                directory = server & "\" & share
            End If
            Dim win32 As Integer
            win32 = 0
            ' Each path is read through ListedPaths before it is written, keeping the backslash
            ' form the comparison strips by.
            Dim arrDirectories As String()
            Dim arrFiles As String()
            Dim strFile As String
            ' represents each single file found
            Dim strDir As String
            ' represents each single directory found

            ' retrieve all directories
            arrDirectories = ListedPaths(IO.Directory.GetDirectories(directory))
            If (fpropinfo.recall = False) Then

                Dim tmps() As String

                tmps = share.Split("\"c)
                If fpropinfo.reccount > tmps.Length Then
                    Return True
                End If

            End If

            Dim fname As String
            For Each strDir In arrDirectories
                ' process all directories found
                Application.DoEvents()
                win32 = win32 + 1
                If stopsearching Then
                    Exit Function
                End If

                ' Relative path as in CreateDestFile: "\\SRV1\data\a" under directory
                ' "\\SRV1\data" and share "data" gives "data\a". Excluded directories are neither
                ' written nor descended.
                If NotInExclusions(Mid(strDir, Len(directory) - Len(share) + 1, Len(strDir))) = True Then
                    fname = "DIR " & vbTab & Mid(strDir, Len(directory) - Len(share) + 1, strDir.Length)
                    sr1.WriteLine(fname)
                    InitSourceDevice(tmpfilename, server, Mid(strDir, Len(directory) - Len(share) + 1, Len(strDir)), mask, fpropinfo) 'recursive call
                End If
            Next

            win32 = 0
            arrFiles = ListedPaths(IO.Directory.GetFiles(directory, mask))
            For Each strFile In arrFiles
                ' process all files found
                win32 = win32 + 1
                If stopsearching Then
                    Exit Function
                End If

                Dim myfi As New FileInfo(strFile)
                ' Same four-field FILE line as the destination listing, so both sides split alike
                ' in the file checks.
                sr1.WriteLine("FILE " & vbTab & strFile & vbTab & myfi.Length & vbTab & myfi.LastWriteTime.ToShortDateString)
                Application.DoEvents()
            Next
            Return True
        Catch ex As Exception
            RaiseEvent FError(server, share, "ERROR " & ex.Message, MyNumber)
            ' raise an event if an exception occurs
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Lists the destination share dev\zpath into TmpFilename and returns CreateDestFile's result;
    ''' an exception here is logged and returns False. It reads SourceStartingDirectory, so
    ''' InitStuff has to run first; otherwise the Length call throws and the catch returns False.
    ''' </summary>
    Function InitRemote(ByVal TaskNumber As Integer, ByVal TmpFilename As String, ByRef fpropinfo As LANBRowser.GLobals.FileCompStruct, ByVal dev As String, ByVal zpath As String, ByVal zmask As String) As Boolean
        Try
            DestStartingDirectory = "\\" & dev & "\" & zpath
            DestStartingDirectoryNODEV = zpath
            Dim StartDevLastChar As String
            StartDevLastChar = Mid(SourceStartingDirectory, SourceStartingDirectory.Length, 1)
            ' Matches the destination's trailing backslash to the source's. InitStuff always ends
            ' SourceStartingDirectory with one, so after it the first branch turns zpath "backup"
            ' into "backup\". Without that, "backup\a" would reduce to "\A" against the source's
            ' "A", and no directory would match.
            Select Case StartDevLastChar
                Case "\"
                    If Not (Mid(DestStartingDirectory, DestStartingDirectory.Length, 1) = "\") Then
                        DestStartingDirectory = DestStartingDirectory & "\"
                        DestStartingDirectoryNODEV = DestStartingDirectoryNODEV & "\"
                    End If
                Case Else
                    If Mid(DestStartingDirectory, DestStartingDirectory.Length, 1) = "\" Then
                        DestStartingDirectory = Mid(DestStartingDirectory, 1, DestStartingDirectory.Length - 1)
                        DestStartingDirectoryNODEV = Mid(DestStartingDirectoryNODEV, 1, DestStartingDirectoryNODEV.Length - 1)
                    End If
            End Select
            Dim success As Boolean
            success = False
            MyNumber = TaskNumber
            ' Whether sr2 appends to TmpFilename is decided by whether the file named in
            ' SourceFileList exists.
            If Not IO.File.Exists(SourceFileList) Then
                sr2 = New StreamWriter(TmpFilename, False)
            Else
                sr2 = New StreamWriter(TmpFilename, True)
            End If
            If CreateDestFile(TmpFilename, dev, zpath, zmask, fpropinfo) Then
                success = True
            Else
                ' error
                success = False
            End If
            ' Closing flushes the listing so CompareFiles can read the whole of it.
            sr2.Close()
            Return success
        Catch ex As Exception
            ZAddtolog("Error during initialization for " & dev & "  for file compare.  " & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Loads the exclusions and opens sr1 on TmpFilename, appending if the file already exists. It
    ''' then sets the source starts from PrimarySearchDev and DevicePaths and walks the source
    ''' share. Returns InitSourceDevice's result; an exception is logged and returns False.
    ''' </summary>
    Function InitStuff(ByVal TaskNumber As Integer, ByVal TmpFilename As String, ByRef fpropinfo As LANBRowser.GLobals.FileCompStruct) As Boolean
        Try
            Dim success As Boolean
            success = False
            MyNumber = TaskNumber
            GetExclusions("FILECOMPARE")
            SourceFileList = TmpFilename
            If Not IO.File.Exists(SourceFileList) Then
                sr1 = New StreamWriter(TmpFilename, False)
            Else
                sr1 = New StreamWriter(TmpFilename, True)
            End If
            ' The device is always prefixed with "\\" here, unlike the walks, which accept a
            ' server given with or without it.
            SourceStartingDirectory = "\\" & fpropinfo.PrimarySearchDev & "\" & fpropinfo.DevicePaths
            SourceStartingDirectoryNODEV = fpropinfo.DevicePaths
            ' Forces a trailing backslash on both forms. For example, DevicePaths "data" gives
            ' "\\SRV1\data\" and "data\", the shapes the compare strips from listed paths.
            If Mid(SourceStartingDirectory, SourceStartingDirectory.Length, 1) <> "\" Then
                SourceStartingDirectory = SourceStartingDirectory & "\"
                SourceStartingDirectoryNODEV = SourceStartingDirectoryNODEV & "\"
            End If
            If InitSourceDevice(TmpFilename, fpropinfo.PrimarySearchDev, fpropinfo.DevicePaths, fpropinfo.DeviceMask, fpropinfo) Then
                success = True
            Else
                ' error
                success = False
            End If
            sr1.Close()
            Return success
        Catch ex As Exception
            ZAddtolog("Error during initialization for File compare.  " & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reads exclusion entries, one per line, from GLobals.DefDir followed by FILECOMPARE. Reading
    ''' stops at the first empty line or at end of file, because VB's string comparison treats
    ''' ReadLine's Nothing as equal to "". If the file cannot be opened, the exception is swallowed
    ''' before Exclusions is cleared, so a list from an earlier call stays in force.
    ''' </summary>
    Sub GetExclusions(ByVal ExType As String)
        Dim FName As String
        FName = GLobals.DefDir & "FILECOMPARE"
        Dim fl As IO.StreamReader
        Dim x As Integer
        Try
            fl = New IO.StreamReader(FName)
            Dim filedata As String
            Exclusions = Nothing
            filedata = fl.ReadLine
            Do Until filedata = ""
                ' The first line creates a one-slot array, and each later line grows it to x + 1
                ' slots, where x counts the lines already stored.
                If Exclusions Is Nothing Then
                    ReDim Exclusions(0)
                    Exclusions(0) = filedata
                Else
                    ReDim Preserve Exclusions(x)
                    Exclusions(x) = filedata
                End If
                x = x + 1
                filedata = fl.ReadLine
            Loop
            fl.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Examines a single directory of a share and does not recurse itself. Each subdirectory raises
    ''' Trace and, unless excluded, SearchSubDir with its path relative to the server. Then each
    ''' file matching DeviceMask raises Trace. Any exception raises FError.
    ''' </summary>
    Sub SearchDrive(ByVal server As String, ByVal share As String, ByRef FPropInfo As GLobals.FileCompStruct, ByVal TaskNumber As Integer)
        Try
            Dim win32 As Integer
            Dim directory As String
            Dim arrDirectories As String()
            Dim arrFiles As String()
            Dim strFile As String
            Dim strDir As String
            Dim strMask As String
            strMask = FPropInfo.DeviceMask
            If InStr(1, server, "\\") = 0 Then
                directory = "\\" & server & "\" & share
            Else
                directory = server & "\" & share
            End If
            win32 = 0
            ' Unlike the listing walks, these paths are not passed through ListedPaths.
            arrDirectories = IO.Directory.GetDirectories(directory)
            Dim curdir As String
            Dim tmps() As String
            Dim lentmps As Integer
            ' Depth limit. curdir takes share from the last character of DevicePaths on. For
            ' example, DevicePaths "data" and share "data\a\b" give "a\a\b", with upper bound 2,
            ' so reccount 2 returns here before any entry is examined.
            If FPropInfo.reccount > 0 Then
                If share.Length > FPropInfo.DevicePaths.Length Then
                    curdir = Mid(share, Len(FPropInfo.DevicePaths), share.Length)
                    tmps = curdir.Split("\"c)
                    lentmps = tmps.GetUpperBound(0)
                    If lentmps = FPropInfo.reccount Then
                        Exit Sub
                    End If
                End If
            End If
            For Each strDir In arrDirectories
                Application.DoEvents()
                win32 = win32 + 1
                ' (win32 And 30) = 30 holds when the bits for 2, 4, 8 and 16 are all set: counts
                ' 30, 31, 62, 63, 94 and so on. The status is therefore polled twice in every 64
                ' entries.
                If (win32 And 30) = 30 Then

                    ' The progress text is posted only inside this terminating branch.
                    If GetTaskStatus(TaskNumber) = TaskStatuses.terminating Then
                        If GetTaskStatus(TaskNumber) = TaskStatuses.terminating Then
                            ZAddtolog("Task " & GLobals.GetTaskTitle(TaskNumber) & " terminating")
                            stopsearching = True
                        End If

                        AddTaskinfo(TaskNumber, "Processing:" & share)
                    End If
                End If
                RaiseEvent Trace("Directory " & strDir)
                If FPropInfo.reccount > 0 Then
                    If share.Length > FPropInfo.DevicePaths.Length Then
                        curdir = Mid(share, Len(FPropInfo.DevicePaths), share.Length)
                        tmps = curdir.Split("\"c)
                        Dim tmpslen As Integer
                        tmpslen = tmps.GetUpperBound(0)
                        ' This check uses >=, where the one before the loop uses =. A level deeper
                        ' than reccount therefore returns at its first subdirectory and skips its
                        ' files as well. A level with no subdirectories still has its files
                        ' traced.
                        If tmpslen >= FPropInfo.reccount Then
                            Exit Sub
                        End If
                    End If
                End If
                If stopsearching Then
                    Exit Sub
                End If
                ' Same offset as the listing walks: with directory "\\SRV1\data" and share "data",
                ' "\\SRV1\data\a" gives "data\a".
                If NotInExclusions(Mid(strDir, Len(directory) - Len(share) + 1, Len(strDir))) = True Then
                    RaiseEvent SearchSubDir(server, Mid(strDir, Len(directory) - Len(share) + 1, Len(strDir)), FPropInfo, TaskNumber)
                End If
            Next
            win32 = 0
            arrFiles = IO.Directory.GetFiles(directory, FPropInfo.DeviceMask)
            For Each strFile In arrFiles
                win32 = win32 + 1
                ' Same polling pattern as the directory loop. Here no progress text is posted;
                ' only stopsearching is set.
                If ((win32 And 30) = 30) Then
                    If (GetTaskStatus(TaskNumber) = TaskStatuses.terminating) Then
                        If GetTaskStatus(TaskNumber) = TaskStatuses.terminating Then
                            ZAddtolog("Task " & GLobals.GetTaskTitle(TaskNumber) & " terminating")
                            stopsearching = True
                        End If
                    End If
                End If
                RaiseEvent Trace("Reading " & strFile)
                If stopsearching Then
                    Exit For
                End If
                Application.DoEvents()
            Next
        Catch ex As Exception
            RaiseEvent FError(server, share, "ERROR " & ex.Message, TaskNumber)
        End Try
    End Sub
    ''' <summary>
    ''' Searches a file line by line for the terms in SearchData, which are split at carriage
    ''' returns. Each line is tested against each term with InStr, either as written or both
    ''' upper-cased. Every matching term raises FoundFile with the whole line, so a line holding two
    ''' terms raises twice unless StopAtFirst closes the file and returns at the first hit. The
    ''' reader is opened before the Try, so a file that cannot be opened throws to the caller;
    ''' errors while reading raise Finfo with the message.
    ''' </summary>
    Private Sub GetContents(ByVal serv As String, ByVal filename As String, ByRef fpinfo As LANBRowser.GLobals.FileContentStruct, ByVal SearchData As String, ByVal TaskNum As String)
        Dim FileToOpen As String
        FileToOpen = filename
        Dim srchd() As String
        srchd = SearchData.Split((ControlChars.Cr))
        Dim fstream As IO.StreamReader
        fstream = New IO.StreamReader(FileToOpen)
        Dim stf As Boolean
        stf = False
        Try
            Dim filedata As String
            filedata = fstream.ReadLine
            Dim result As Integer
            Dim x As Integer
            ' Reading stops at end of file, when ReadLine returns Nothing.
            Do Until filedata Is Nothing
                For x = 0 To srchd.Length - 1
                    If fpinfo.CaseSensitive = True Then
                        result = InStr(filedata, srchd(x))
                    Else
                        result = InStr(filedata.ToUpper, srchd(x).ToUpper)
                    End If
                    If result > 0 Then
                        RaiseEvent FoundFile(serv, filename, filedata, TaskNum)
                        If fpinfo.StopAtFirst = True Then
                            fstream.Close()
                            Exit Sub
                        End If
                    End If
                Next
                filedata = fstream.ReadLine
            Loop
            fstream.Close()
        Catch ex As Exception
            fstream.Close()
            RaiseEvent Finfo(serv, filename, ex.Message, TaskNum)
        End Try
    End Sub
    ''' <summary>
    ''' The listings hold paths as Windows gives them (\\dev\path\name), which the comparison strips by
    ''' its starting directories. Mono joins a folder given with backslashes to its entries with "/",
    ''' so a "/" there is put back as the backslash.
    ''' </summary>
    Private Shared Function ListedPaths(ByVal paths() As String) As String()
        ' "\/" is replaced first so a joined pair collapses to one backslash. "\\SRV1\data\/a"
        ' becomes "\\SRV1\data\a", not "\\SRV1\data\\a". The array passed in is changed in place
        ' and returned.
        For i As Integer = 0 To paths.Length - 1
            paths(i) = paths(i).Replace("\/", "\").Replace("/", "\")
        Next
        Return paths
    End Function

    ''' <summary>
    ''' Returns False when any exclusion entry occurs inside the path, or its last segment,
    ''' ignoring case. With the entry "BACKUP\OLD", the paths "backup\old" and "backup\old\x" are
    ''' excluded, but "backup" and "x\ol" are not.
    ''' </summary>
    Private Function NotInExclusions(ByVal TheString As String)
        ' With no list loaded, every path passes.
        If Exclusions Is Nothing Then
            Return True
        Else
            Dim x As Integer
            For x = 0 To Exclusions.GetUpperBound(0)
                ' Substring test, not a segment test: the entry "OLD" also excludes "data\gold".
                If InStr(TheString.ToUpper, Exclusions(x).ToUpper) > 0 Then
                    Return False
                End If
            Next
            Dim testf() As String
            ' Chr(92) is the backslash, so this takes the last path segment.
            testf = (TheString.Split((Chr(92))))
            Dim newstr As Object
            newstr = testf(testf.GetUpperBound(0))
            For x = 0 To Exclusions.GetUpperBound(0)
                If InStr(newstr.ToUpper(), Exclusions(x).ToUpper) > 0 Then
                    Return False
                End If
            Next
            Return True
        End If

    End Function
End Class
