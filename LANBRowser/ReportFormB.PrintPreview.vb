' Starts a Windows service after its chain of dependencies, and turns the form's ListView into
' plain text for print preview. The ListView can be written to a temporary file in two ways: as
' fixed-width columns (ConvertToFilehx, ConvertToFileh2) or as one "Header:Value" line per cell
' (ConvertToFile). ConvertToFileh2 then re-splits its table into pages, using the printer page of
' the document currently in pdoc. The preview routines read the resulting file back into a string
' array and delete the file. They then wrap the lines in a new TextDocument stored in pdoc, apply
' the page settings that ppageSetup saved in zDoc, and show PrintPreviewDialog1, so page setup
' choices take effect on the next preview.
Imports System.IO
Imports System.DirectoryServices
Imports System.Management

Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts the service in three stages, taking each service GetDeps returns for sname in turn.
    ''' For each one it first starts the services GetDeps returns for that dependency, walking their
    ''' array from last element to first, then the dependency itself, and finally sname. Each start
    ''' waits up to 20 seconds for Running. It returns False as soon as one of them is not running,
    ''' and True when sname runs, including when it already was. Exceptions reaching the outer Catch
    ''' are swallowed, and the function then returns False, the Boolean default.
    ''' </summary>
    Private Function StartDependentservices(ByVal sname As ServiceProcess.ServiceController) As Boolean
        Try
            Dim dep() As ServiceProcess.ServiceController = GetDeps(sname)

            If Not dep Is Nothing Then
                For Each d As ServiceProcess.ServiceController In dep
                    Dim dep1() As ServiceProcess.ServiceController = Me.GetDeps(d)
                    If Not dep1 Is Nothing Then
                        For x As Integer = dep1.Length - 1 To 0 Step -1
                            Dim d1 As ServiceProcess.ServiceController = dep1(x)
                            Try
                                db.SetdlgText("Starting " & d1.DisplayName)
                                ' A service that is already running is not started again, but it
                                ' is still waited on and reported as Started.
                                If d1.Status <> ServiceProcess.ServiceControllerStatus.Running Then
                                    d1.Start()

                                    GLobals.ZAddtoChangelog("Service " & d1.MachineName & "\" & d1.DisplayName & " start issued.")
                                    ' Refresh re-reads the service state, so the cached Status
                                    ' reflects the start request.
                                    d1.Refresh()
                                End If
                                ' If Running is not reached in 20 seconds, WaitForStatus throws
                                ' System.ServiceProcess.TimeoutException. The Catch below shows
                                ' it, and the status check after the Try then decides from the
                                ' cached status.
                                d1.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, TimeSpan.FromSeconds(20))
                                ' Done is a form field that the final stage for sname also sets.
                                Done = (d1.Status = ServiceProcess.ServiceControllerStatus.Running)
                            Catch ex As Exception
                                MsgBox("StartDependentServices1 Error:" & ex.Message)
                            End Try

                            ' A second-level dependency that is not running ends the whole chain,
                            ' so its parent and sname are never attempted.
                            If d1.Status <> ServiceProcess.ServiceControllerStatus.Running Then
                                Return False
                            Else
                                Me.UpdateStatus(d1.MachineName, d1.DisplayName, "Started")
                            End If

                        Next
                    End If
                    db.SetdlgText("Starting " & d.DisplayName)
                    If d.Status <> ServiceProcess.ServiceControllerStatus.Running Then
                        d.Start()

                        GLobals.ZAddtoChangelog("Service " & d.MachineName & "\" & d.DisplayName & " start issued.")
                        ' This wait has no Try of its own, so a timeout goes to the empty outer
                        ' Catch, and the function returns False without any message.
                        d.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, TimeSpan.FromSeconds(20))

                        If d.Status <> ServiceProcess.ServiceControllerStatus.Running Then
                            Return False
                        Else
                            Me.UpdateStatus(d.MachineName, d.DisplayName, "Started")
                        End If
                    Else
                        ' A dependency that was already running is still recorded as Started, so
                        ' every dependency gets a status row.
                        Me.UpdateStatus(d.MachineName, d.DisplayName, "Started")
                    End If

                Next
            End If

            ' Final stage: the requested service itself, started only after every dependency above
            ' reached Running.
            Try
                db.SetdlgText("Starting " & sname.DisplayName)
                If sname.Status <> ServiceProcess.ServiceControllerStatus.Running Then
                    sname.Start()
                    GLobals.ZAddtoChangelog("Service " & sname.MachineName & "\" & sname.DisplayName & " start issued.")
                    sname.Refresh()
                    sname.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, TimeSpan.FromSeconds(20))
                    sname.Refresh()
                    Done = (sname.Status = ServiceProcess.ServiceControllerStatus.Running)
                    If Not Done Then
                        db.CancelIT()
                        MsgBox("Failed to start service " & sname.ServiceName)
                        Return False
                    Else
                        Me.UpdateStatus(sname.MachineName, sname.DisplayName, "Started")
                        Return True
                    End If

                Else
                    ' Already running: returns True at once, without waiting and without calling
                    ' UpdateStatus.
                    Return True
                End If

            Catch ex As Exception
                db.CancelIT()
                MsgBox("StartDependentServices2 Error:" & ex.Message)
                Return False
            End Try
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Shows a page setup dialog bound to pdoc and, on OK, keeps the chosen settings in zDoc. Every
    ''' preview path assigns zDoc to the new document it builds, so the choice lasts across
    ''' previews. Any error is ignored.
    ''' </summary>
    Private Sub ppageSetup()
        Try
            Dim pageSetupDialog1 As New PageSetupDialog
            With pageSetupDialog1
                .Document = pdoc
                .PageSettings = pdoc.DefaultPageSettings
            End With
            If pageSetupDialog1.ShowDialog() = DialogResult.OK Then
                zDoc = pageSetupDialog1.PageSettings
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes the ListView as a fixed-width text table to a temp file and returns its path. On
    ''' failure it shows a message and returns an empty string. Each column's width comes from its
    ''' header and its longest cell, and cells wider than that wrap onto extra lines of the same
    ''' row. No page splitting is done here.
    ''' </summary>
    Private Function ConvertToFilehx() As String
        Dim tmp As String = GLobals.GetTempFileName

        Try

            Dim spaces As Integer
            Dim s As String
            Dim i, j, k, m As Integer
            Dim l() As Integer
            Dim q() As Integer
            Dim t() As Integer
            Dim cols() As String

            ' l holds the header lengths, t the longest cell length seen in each column, and q the
            ' final column width.
            NumberOfCols = ListView1.Columns.Count
            Dim zFile As New System.IO.StreamWriter(tmp)
            ReDim l(NumberOfCols - 1)
            ReDim q(NumberOfCols - 1)
            ReDim t(NumberOfCols - 1)
            ReDim cols(NumberOfCols - 1)

            For k = 0 To NumberOfCols - 1
                cols(k) = ListView1.Columns(k).Text
                l(k) = ListView1.Columns(k).Text.Length
                q(k) = 30
                t(k) = 0
            Next

            For m = 0 To ListView1.Items.Count - 1
                For i = 0 To NumberOfCols - 1
                    If i = 0 Then
                        Try
                            s = ListView1.Items(m).Text
                            spaces = s.Length
                        Catch ex As Exception
                            spaces = 0
                        End Try
                    Else
                        Try
                            ' SubItems throws ArgumentOutOfRangeException when a row has fewer
                            ' subitems than the ListView has columns; such cells count as length
                            ' 0.
                            spaces = ListView1.Items(m).SubItems(i).Text.Length
                        Catch ex As Exception
                            spaces = 0
                        End Try
                    End If


                    If spaces > t(i) Then
                        t(i) = spaces
                    End If
                Next
            Next

            ' Width rules, traced with examples. Header "Name" (4) with longest cell 12 gives 13,
            ' and header "Description" (11) with longest cell 5 gives 12. A longest cell of 30 or
            ' more gives a fixed 40, as does an empty column with an empty header. The extra
            ' character leaves at least one space between columns.
            For i = 0 To NumberOfCols - 1
                If t(i) < l(i) Then
                    q(i) = l(i) + 1
                Else
                    If t(i) < 30 And t(i) > 0 Then
                        q(i) = t(i) + 1
                    Else
                        q(i) = 40
                    End If

                End If

            Next
            Dim [cType] As String = ReportType.ToUpper
            Dim s0 As String = String.Empty
            For k = 0 To NumberOfCols - 1
                ' PadRight never shortens, so a header longer than its width stays at full length.
                cols(k) = cols(k).PadRight(q(k))
                s0 += cols(k)
            Next
            ' The header is written once, as the first line of the file.
            zFile.WriteLine(s0)

            Dim subline(), subdata(), line As String
            Dim szl As Integer
            Dim strData As String
            Dim subd, sl As Integer

            ' Each row becomes one or more output lines. subline holds the text each column still
            ' has to print, and subdata holds the padded piece for the current line.
            For k = 0 To ListView1.Items.Count - 1
                ReDim subline(NumberOfCols - 1)
                ReDim subdata(NumberOfCols - 1)
                line = String.Empty
                For sl = 0 To NumberOfCols - 1
                    If sl = 0 Then
                        Try
                            strData = ListView1.Items(k).Text
                        Catch
                            strData = ""
                        End Try
                    Else
                        Try
                            ' Missing subitems are printed as empty cells, for the same reason as
                            ' in the width pass.
                            strData = ListView1.Items(k).SubItems(sl).Text
                        Catch
                            strData = ""
                        End Try
                    End If
                    subline(sl) = strData
                Next

2:              For subd = 0 To subline.Length - 1
                    s = subline(subd)
                    szl = s.Length

                    ' Wrapping: within the first q characters, the last space, comma, hyphen or
                    ' slash is the break point, and that character starts the remainder. Example
                    ' with width 10 and "alpha beta gamma": the first line gets "alpha", the
                    ' remainder " beta gamma" (11 characters) wraps again to " beta", and " gamma"
                    ' is left. With no break character, or one only at index 0, the cut is made at
                    ' exactly q characters.
                    If szl > q(subd) Then
                        Dim sm = s
                        sm = Mid(sm, 1, q(subd))
                        Dim bk As Integer = sm.LastIndexOf(" ")
                        Dim co As Integer = sm.LastIndexOf(",")
                        Dim bl As Integer = sm.LastIndexOf("-")
                        Dim slash As Integer = sm.LastIndexOf("/")
                        Dim sp As Integer = 0
                        If bk > sp Then sp = bk
                        If co > sp Then sp = co
                        If bl > sp Then sp = bl
                        If slash > sp Then sp = slash
                        If sp = 0 Then sp = q(subd)
                        ' Mid is 1-based, so starting at sp+1 takes the text from zero-based index
                        ' sp, and the piece kept below is the sp characters before it.
                        subline(subd) = Mid(s, sp + 1, s.Length)
                        s = Mid(s, 1, sp)
                        s = s.PadRight(q(subd))

                    Else
                        s = s.PadRight(q(subd))
                        ' A column that has finished adds only blank padding on continuation
                        ' lines, which keeps later columns aligned.
                        subline(subd) = String.Empty
                    End If
                    subdata(subd) = s
                Next

                Dim s1 As String = String.Empty
                For j = 0 To subdata.Length - 1
                    s1 += subdata(j)
                Next
                ' Every line written here is exactly the sum of the column widths, because each
                ' piece is at most q characters and then padded to q.
                zFile.WriteLine(s1)
                line = String.Empty
                For j = 0 To subline.Length - 1
                    line += subline(j)
                Next
                ' Jumps back to the label to write another line for the same row while any column
                ' still has text. Each pass shortens every non-empty remainder by at least one
                ' character, so the loop ends.
                If line.Length > 0 Then GoTo 2
            Next

            zFile.Close()
            Return tmp
        Catch ex As Exception
            ' Callers treat the empty return value as "nothing to preview".
            MsgBox("Error spooling print job.  Try saving the out put first")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Builds the same fixed-width table as ConvertToFilehx, then splits it into pages sized for
    ''' pdoc's printer page and returns the paged file's path, deleting the intermediate file. On
    ''' failure it shows a message and returns an empty string. Lines too wide for the page are cut
    ''' into up to three pieces. The second and third pieces of a page's rows are written as
    ''' separate blocks after that page, each opened by the matching piece of the header.
    ''' </summary>
    Private Function ConvertToFileh2() As String
        Dim tmp As String = GLobals.GetTempFileName
        Dim newPage As Integer

        Try

            Dim spaces As Integer
            Dim s As String
            Dim i, j, k, m As Integer
            Dim l() As Integer
            Dim q() As Integer
            Dim t() As Integer
            Dim cols() As String

            NumberOfCols = ListView1.Columns.Count
            Dim lSetToLines As Integer = pdoc.DefaultPageSettings.PaperSize.Width
            Dim zFile As New System.IO.StreamWriter(tmp)
            ReDim l(NumberOfCols - 1)
            ReDim q(NumberOfCols - 1)
            ReDim t(NumberOfCols - 1)
            ReDim cols(NumberOfCols - 1)

            For k = 0 To NumberOfCols - 1
                cols(k) = ListView1.Columns(k).Text
                l(k) = ListView1.Columns(k).Text.Length
                q(k) = 30
                t(k) = 0
            Next

            For m = 0 To ListView1.Items.Count - 1
                For i = 0 To NumberOfCols - 1

                    If i = 0 Then
                        ' Unlike the subitem read below, this read has no Try of its own.
                        spaces = ListView1.Items(m).Text.Length
                    Else
                        Try
                            spaces = ListView1.Items(m).SubItems(i).Text.Length
                        Catch ex As Exception
                            spaces = 0
                        End Try
                    End If


                    If spaces > t(i) Then
                        t(i) = spaces
                    End If
                Next
            Next

            For i = 0 To NumberOfCols - 1
                If t(i) < l(i) Then
                    q(i) = l(i) + 1
                Else
                    ' Without the t(i) > 0 test used in ConvertToFilehx, an empty column with an
                    ' empty header gets width 1 instead of 40.
                    If t(i) < 30 Then
                        q(i) = t(i) + 1
                    Else
                        q(i) = 40
                    End If

                End If

            Next

            Dim s0 As String = String.Empty
            For i = 0 To NumberOfCols - 1
                cols(i) = cols(i).PadRight(q(i))
                s0 += cols(i)
            Next
            zFile.WriteLine(s0)

            Dim subline(), subdata(), line As String
            Dim szl As Integer
            Dim strData As String
            Dim subd, sl As Integer

            ' Same row-wrapping pass as ConvertToFilehx, so every data line has the same length
            ' and the header line is at least that long.
            For i = 0 To ListView1.Items.Count - 1
                ReDim subline(NumberOfCols - 1)
                ReDim subdata(NumberOfCols - 1)
                line = String.Empty
                For sl = 0 To NumberOfCols - 1
                    If sl = 0 Then
                        strData = ListView1.Items(i).Text
                    Else
                        Try
                            strData = ListView1.Items(i).SubItems(sl).Text
                        Catch
                            strData = ""
                        End Try
                    End If
                    subline(sl) = strData
                Next

2:              For subd = 0 To subline.Length - 1
                    s = subline(subd)
                    szl = s.Length

                    If szl > q(subd) Then
                        Dim sm = s
                        sm = Mid(sm, 1, q(subd))
                        Dim bk As Integer = sm.LastIndexOf(" ")
                        Dim co As Integer = sm.LastIndexOf(",")
                        Dim bl As Integer = sm.LastIndexOf("-")
                        Dim slash As Integer = sm.LastIndexOf("/")
                        Dim sp As Integer = 0
                        If bk > sp Then sp = bk
                        If co > sp Then sp = co
                        If bl > sp Then sp = bl
                        If slash > sp Then sp = slash
                        If sp = 0 Then sp = q(subd)
                        subline(subd) = Mid(s, sp + 1, s.Length)
                        s = Mid(s, 1, sp)
                        s = s.PadRight(q(subd))

                    Else
                        s = s.PadRight(q(subd))
                        subline(subd) = String.Empty
                    End If
                    subdata(subd) = s
                Next

                Dim s1 As String = String.Empty
                For j = 0 To subdata.Length - 1
                    s1 += subdata(j)
                Next
                zFile.WriteLine(s1)
                line = String.Empty
                For j = 0 To subline.Length - 1
                    line += subline(j)
                Next
                If line.Length > 0 Then GoTo 2
            Next

            zFile.Close()

            newPage = 1
            Dim MaxPrintLines As Integer
            ' Only the orientation decides the page length: the last assignment in each branch
            ' sets 70 data lines for portrait and 50 for landscape, whatever the margins are.
            If Not pdoc.PrinterSettings.DefaultPageSettings.Landscape() Then
                MaxPrintLines = CInt((pdoc.PrinterSettings.DefaultPageSettings.Bounds.Height - (pdoc.PrinterSettings.DefaultPageSettings.Margins.Bottom + pdoc.PrinterSettings.DefaultPageSettings.Margins.Top)))
                MaxPrintLines -= 200
                MaxPrintLines = CInt((MaxPrintLines / 10))
                MaxPrintLines = 70
            Else
                MaxPrintLines = CInt((pdoc.PrinterSettings.DefaultPageSettings.Bounds.Height - (pdoc.PrinterSettings.DefaultPageSettings.Margins.Bottom + pdoc.PrinterSettings.DefaultPageSettings.Margins.Top)))
                MaxPrintLines -= 100
                MaxPrintLines = CInt((MaxPrintLines / 10))
                MaxPrintLines = 50
            End If

            ' Bounds is measured in hundredths of an inch, so this allows one character per tenth
            ' of an inch. A page 8.5 inches wide gives Bounds.Right 850, which allows 85
            ' characters.
            Dim MaxPrintChars As Integer = CInt(pdoc.PrinterSettings.DefaultPageSettings.Bounds.Right / 10)

            Dim pagecount As Integer = 1
            Dim pagedfile As String = GLobals.GetTempFileName()
            Dim rdr As New System.IO.StreamReader(tmp)
            Dim wtr As New System.IO.StreamWriter(pagedfile)

            Dim linec As Integer = 0
            ' Index 0 is never used. buffercount runs from 1 to MaxPrintLines because the page
            ' break resets it, so each array needs MaxPrintLines + 1 slots.
            Dim buffer(MaxPrintLines) As String
            Dim buffer2(MaxPrintLines) As String
            ' The first line is the header. It is kept in line0 and written again at the top of
            ' every page.
            Dim mline As String = rdr.ReadLine
            Dim line0 = mline
            Dim line1 As String = String.Empty
            Dim line2 As String = String.Empty
            Dim lineCount As Integer = 1
            Dim noOverFlow As Boolean = False
            Dim flush As Boolean = False
            Dim buffercount As Integer = 0

            ' Mid from position MaxPrintChars starts at zero-based index MaxPrintChars - 1, and
            ' the first piece keeps MaxPrintChars - 1 characters. With 85 characters and a
            ' 200-character header, line0 gets 84, line1 gets 84 and line2 the last 32. Anything
            ' beyond a third piece stays unsplit in line2.
            If line0.Length > MaxPrintChars Then
                line1 = Mid(line0, MaxPrintChars, line0.Length)
                line0 = Mid(line0, 1, MaxPrintChars - 1)

                If line1.Length > MaxPrintChars Then
                    line2 = Mid(line1, MaxPrintChars, line1.Length)
                    line1 = Mid(line1, 1, MaxPrintChars - 1)
                End If
            End If

            mline = rdr.ReadLine
            While Not mline Is Nothing
                ' linec counts the data rows on the current page, and buffercount indexes the
                ' overflow pieces of those same rows.
                linec += 1
                buffercount += 1
                ' lineCount holds how many pieces the latest long row produced. noOverFlow is True
                ' while the current page still has overflow to write.
                If mline.Length > MaxPrintChars Then
                    flush = True
                    lineCount = 2
                    buffer(buffercount) = Mid(mline, MaxPrintChars, mline.Length)
                    mline = Mid(mline, 1, MaxPrintChars - 1)
                    noOverFlow = True

                    If buffer(buffercount).Length > MaxPrintChars Then
                        lineCount = 3
                        buffer2(buffercount) = Mid(buffer(buffercount), MaxPrintChars, buffer(buffercount).Length)
                        buffer(buffercount) = Mid(buffer(buffercount), 1, MaxPrintChars - 1)
                    End If
                Else
                    ' A row that fits still takes a blank, page-width slot in both overflow
                    ' blocks, so overflow line n belongs to data row n of the page. Comparing a
                    ' string with Nothing is also true for an empty string.
                    If buffer(buffercount) = Nothing Then
                        buffer(buffercount) = String.Empty
                    End If
                    If buffer2(buffercount) = Nothing Then
                        buffer2(buffercount) = String.Empty
                    End If
                    buffer(buffercount) = buffer(buffercount).PadRight(MaxPrintChars)
                    buffer2(buffercount) = buffer2(buffercount).PadRight(MaxPrintChars)
                End If

                ' Starts each page with the header's first piece.
                If linec = 1 Then
                    wtr.WriteLine(line0)
                End If


                wtr.WriteLine(mline)

                ' Page full: the overflow blocks are written after the page, each opened by the
                ' header's matching piece when the header has one. Then all the counters restart
                ' for the next page.
                If linec = MaxPrintLines Then
                    If lineCount > 1 Then
                        If line1.Length > 0 Then wtr.WriteLine(line1)
                        For i = 1 To buffercount
                            wtr.WriteLine(buffer(i))
                            buffer(i) = String.Empty
                        Next

                        If lineCount > 2 Then
                            If line2.Length > 0 Then wtr.WriteLine(line2)
                            For i = 1 To buffercount
                                wtr.WriteLine(buffer2(i))
                                buffer2(i) = String.Empty
                            Next
                        End If
                    End If

                    lineCount = 1
                    buffercount = 0
                    noOverFlow = False
                    buffercount = 0
                    linec = 0
                End If


                mline = rdr.ReadLine
            End While

            ' Last, partial page: blank lines pad it to full page length before its overflow
            ' blocks. For example, 12 rows on a 70-line page get 59 blank lines, which keeps the
            ' blocks at the same offset as on full pages. When no overflow is pending, the partial
            ' page ends without padding.
            If noOverFlow Then
                flush = True

                For i = linec To MaxPrintLines
                    wtr.WriteLine("")
                Next

                If lineCount > 1 Then
                    If lineCount > 1 Then
                        If line1.Length > 0 Then wtr.WriteLine(line1)
                    End If
                    For i = 1 To buffercount
                        wtr.WriteLine(buffer(i))
                        buffer(i) = String.Empty
                    Next
                End If

                ' The third-piece block is padded the same way again before it.
                If lineCount > 2 Then
                    For i = linec To MaxPrintLines
                        wtr.WriteLine("")
                    Next
                    If lineCount > 2 Then
                        If line2.Length > 0 Then wtr.WriteLine(line2)
                    End If
                    For i = 1 To buffercount
                        wtr.WriteLine(buffer2(i))
                        buffer2(i) = String.Empty
                    Next
                End If
            End If

            wtr.Close()
            rdr.Close()
            ' Only the paged file survives, and a failed delete is ignored.
            Try
                File.Delete(tmp)
            Catch
            End Try
            Return pagedfile
        Catch ex As Exception
            MsgBox("Error spooling print job.  Try saving the out put first")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Previews the paged table layout: it reads ConvertToFileh2's output into an array, deletes
    ''' the file, and shows it with zDoc's page settings. An empty path means the conversion has
    ''' already reported an error.
    ''' </summary>
    Private Sub ppreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lstring() As String
        Dim tmpfilename As String = ConvertToFileh2()
        If tmpfilename.Length = 0 Then
            Exit Sub
        End If

        Dim rdr As New System.IO.StreamReader(tmpfilename)
        Dim s As String = rdr.ReadLine
        While Not s Is Nothing
            If lstring Is Nothing Then
                ReDim lstring(0)
            Else
                ' The array grows by one element per line and keeps its contents; for an empty
                ' file lstring stays Nothing.
                ReDim Preserve lstring(lstring.Length)
            End If
            lstring(lstring.Length - 1) = s
            s = rdr.ReadLine
        End While
        rdr.Close()
        Try
            File.Delete(tmpfilename)
        Catch
        End Try
        Try
            pdoc = New TextDocument(lstring)
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try
        ' The page settings from ppageSetup replace those of the new document.
        pdoc.DefaultPageSettings = zDoc
        PrintPreviewDialog1.Document = pdoc
        PrintPreviewDialog1.ShowDialog()

    End Sub

    ''' <summary>
    ''' Menu entry that opens page setup; its result is used by the next preview.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ppageSetup()
    End Sub

    ''' <summary>
    ''' Writes each ListView row as one "Header:Value" line per column, followed by blank lines that
    ''' separate rows, and returns the temp file path. The Finally only closes the writer.
    ''' Exceptions, such as a row with fewer subitems than columns, reach the caller.
    ''' </summary>
    Private Function ConvertToFile() As String
        Dim mystring As String
        Dim msg As String
        Dim tmp As String = GLobals.GetTempFileName
        Dim zFile As New System.IO.StreamWriter(tmp)
        Try

        For i As Integer = 0 To ListView1.Items.Count - 1
            For j As Integer = 0 To ListView1.Columns.Count - 1
                mystring = String.Empty
                If j = 0 Then
                    msg = ListView1.Columns(j).Text & ":" & ListView1.Items(i).Text
                    mystring = msg
                Else
                    msg = ListView1.Columns(j).Text & ":" & ListView1.Items(i).SubItems(j).Text
                    mystring += ControlChars.Tab & msg
                End If

                zFile.WriteLine(msg)
            Next
            ' WriteLine of CrLf writes CrLf plus a line terminator, so each call reads back as two
            ' empty lines and each row is followed by four.
            zFile.WriteLine(ControlChars.CrLf)
            zFile.WriteLine(ControlChars.CrLf)
        Next
        Finally
            zFile.Close()
        End Try
        Return tmp
    End Function

    ''' <summary>
    ''' Previews the ListView in the layout PrintVertically selects: ConvertToFile's one line per
    ''' cell, or ConvertToFileh2's paged table. Both paths read the temp file into an array, delete
    ''' the file, build a TextDocument with zDoc's settings and show PrintPreviewDialog1. Errors are
    ''' shown in message boxes.
    ''' </summary>
    Private Sub pprintpreview()
        Try

            Dim s As String

            If PrintVertically Then
                Dim tmp As String = ConvertToFile()
                Dim lstring() As String
                Dim rdr As New System.IO.StreamReader(tmp)
                s = rdr.ReadLine
                While Not s Is Nothing
                    If lstring Is Nothing Then
                        ReDim lstring(0)
                    Else
                        ReDim Preserve lstring(lstring.Length)
                    End If
                    lstring(lstring.Length - 1) = s
                    s = rdr.ReadLine
                End While
                rdr.Close()
                Try
                    File.Delete(tmp)
                Catch
                End Try
                Try
                    pdoc = New TextDocument(lstring)
                Catch ex As Exception
                    MsgBox("Error " & ex.Message)
                End Try
                pdoc.DefaultPageSettings = zDoc
                PrintPreviewDialog1.Document = pdoc
                PrintPreviewDialog1.ShowDialog()
            Else
                Dim lstring() As String
                ' Reading failures are swallowed by the Catch below, and the preview still runs
                ' with whatever lines were read.
                Try
                    Dim tmpfilename As String = ConvertToFileh2()
                    If tmpfilename.Length = 0 Then
                        Exit Sub
                    End If
                    Dim rdr As New System.IO.StreamReader(tmpfilename)
                    s = rdr.ReadLine
                    While Not s Is Nothing
                        If lstring Is Nothing Then
                            ReDim lstring(0)
                        Else
                            ReDim Preserve lstring(lstring.Length)
                        End If
                        lstring(lstring.Length - 1) = s
                        s = rdr.ReadLine
                        ' Limits the tabular preview. The check runs after each line is added, so
                        ' at most 10001 lines are kept and the rest of the file is dropped.
                        If lstring.Length > 10000 Then
                            Exit While
                        End If
                    End While
                    rdr.Close()
                    Try
                        File.Delete(tmpfilename)
                    Catch
                    End Try
                Catch ex1 As Exception

                End Try
                Try
                    pdoc = New TextDocument(lstring)
                    pdoc.DefaultPageSettings = zDoc
                    PrintPreviewDialog1.Document = pdoc
                    PrintPreviewDialog1.ShowDialog()
                Catch ex As Exception
                    MsgBox("Error " & ex.Message)
                End Try

            End If
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles MenuItem5: previews the paged table layout, with separate messages for failing to
    ''' create and failing to read the temp file.
    ''' </summary>
    Private Sub PrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Dim lstring() As String
        Dim tmpfilename As String
        ' ConvertToFileh2 reports its own failures and returns an empty string. The temp file name
        ' is fetched before its Try, though, so exceptions from that step reach this Catch.
        Try
            tmpfilename = ConvertToFileh2()
        Catch ex As Exception
            MsgBox("Unable to create temporary file. " + ex.Message)
            Return
        End Try

        If tmpfilename.Length = 0 Then
            Exit Sub
        End If
        Dim s As String

        Try
            Dim rdr As New System.IO.StreamReader(tmpfilename)
            s = rdr.ReadLine
            While Not s Is Nothing
                If lstring Is Nothing Then
                    ReDim lstring(0)
                Else
                    ReDim Preserve lstring(lstring.Length)
                End If
                lstring(lstring.Length - 1) = s
                s = rdr.ReadLine
            End While
            rdr.Close()
            Try
                File.Delete(tmpfilename)
            Catch
            End Try
        Catch ex As Exception
            ' Any failure while opening or reading the file cancels the preview; a failed delete
            ' alone does not.
            MsgBox("Unable to read print temporary file. " + ex.Message)
            Return
        End Try


        Try
            pdoc = New TextDocument(lstring)
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try
        ' Applied after construction, so the page setup choice overrides the new document's
        ' defaults.
        pdoc.DefaultPageSettings = zDoc
        PrintPreviewDialog1.Document = pdoc
        PrintPreviewDialog1.ShowDialog()
    End Sub
End Class
