' Shows tab-separated text in ListView1, prints what ListView1 holds through one of two page
' handlers, and saves it as delimited text. pprint fills a TextDocument and hands it to a
' PrintDialog; printing then raises pdoc_PrintPage or hdoc_PrintPage once per page. Each call
' draws the header band and reads lines onward from the document's offset, which carries across
' pages and goes back to 0 after the last page. Saveit reads the delimiter and the title and
' header flags from GetRegSettings, with fallbacks, before it writes ListView1's rows.
Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form

    Private Sub LoadFile(ByVal Filename As String)
        Dim x, Numcolumns As Integer
        Dim tstr, line() As String
        Dim ch As ColumnHeader
        Dim lvi As ListViewItem
        ListView1.Columns.Clear()
        ListView1.Items.Clear()
        Dim sr As New System.IO.StreamReader(Filename)
        tstr = sr.ReadLine()

        Me.Text = Filename
        ' Only the first line sets the number of columns, which get the generic names "COl 0",
        ' "COl 1" and so on; for example "a<tab>b<tab>c" gives three columns.
        line = tstr.Split(vbTab)
        For x = 0 To line.Length - 1
            ch = New ColumnHeader
            ch.Text = "COl " & x.ToString
            ListView1.Columns.Add(ch)
        Next
        ' The first line is split again here, so it becomes the first item as well as setting the
        ' column count.
        Do Until tstr Is Nothing
            line = tstr.Split(vbTab)
            lvi = New ListViewItem(line)
            ListView1.Items.Add(lvi)
            tstr = sr.ReadLine
        Loop
        sr.Close()
    End Sub

    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdoc.PrintPage
        Dim doc As TextDocument = CType(sender, TextDocument)
        ' linesize is used only to guess the title's width, at 8 units for each character.
        Dim linesize As Single = 8
        Dim printFont As New System.Drawing.Font("Courier New", 8)
        Dim sf As New StringFormat(StringFormatFlags.LineLimit)
        Dim leftMargin As Single = e.MarginBounds.Left
        Dim topMargin As Single = e.MarginBounds.Top + 5
        Dim lineheight As Single = printFont.GetHeight(e.Graphics)


        ' Pagenumber goes up once for each page drawn and is not reset in this handler.
        doc.Pagenumber += 1
        Dim Landscape As Integer = 0

        If doc.DefaultPageSettings.Landscape Then Landscape = 1
        Dim myPen As New Pen(Color.OrangeRed, 4)

        e.Graphics.FillRectangle(Brushes.OrangeRed, 0, 0, e.PageBounds.Right, e.MarginBounds.Top + 4)
        ' The date is placed from the right edge by its length times the line height, so a
        ' 20-character date with a 12-unit line height starts 240 units left of the page edge.
        e.Graphics.DrawString("Date:" & DateTime.Now.ToString, printFont, Brushes.Black, e.PageBounds.Right - (DateTime.Now.ToString.Length * lineheight), 4)
        e.Graphics.DrawString("Page:" & doc.Pagenumber.ToString, printFont, Brushes.Black, 5, 5)
        Dim strtitle As String = "LANBrowser Report for " & Text
        ' The title is centred by estimation: with the right edge at 850 and a 40-character title,
        ' x is 425 - 40/2*8 = 265.
        e.Graphics.DrawString(strtitle, printFont, Brushes.Black, ((e.PageBounds.Right / 2) - (strtitle.Length / 2 * linesize)), 20)

        ' At least one line is drawn per page before the test. The loop stops when the next line
        ' would pass the bottom margin or every line has been used.
        Do
            e.Graphics.DrawString(doc.text(doc.offset), printFont, Brushes.Black, leftMargin, topMargin)
            doc.offset += 1
            topMargin += lineheight
        Loop Until topMargin + lineheight > e.MarginBounds.Bottom Or doc.offset > doc.text.GetUpperBound(0)


        If doc.offset <= doc.text.GetUpperBound(0) Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            doc.offset = 0 'reset for another print job
        End If
    End Sub
    Private Sub pprint()
        ' PrintVertically chooses the single-column fixed-width report (pdoc) over the
        ' multi-column one (hdoc).
        ' Both PrintPage handlers read their lines from a TextDocument: the "Column:Value" lines of
        ' ConvertToFile for pdoc, the headers and then each row's cells, NumberOfCols to a row, for hdoc.
        ' The page setup's choice (zDoc) goes with them, as with the preview.
        If PrintVertically Then
            ' If ConvertToFile throws, a message is shown and nothing is printed.
            Dim tmpfilename As String
            Try
                tmpfilename = ConvertToFile()
            Catch ex As Exception
                MsgBox("Unable to create temporary file. " + ex.Message)
                Return
            End Try
            pdoc = New TextDocument(System.IO.File.ReadAllLines(tmpfilename))
            ' The lines are already held in memory, so the temporary file can be deleted before
            ' printing.
            System.IO.File.Delete(tmpfilename)
            If Not zDoc Is Nothing Then pdoc.DefaultPageSettings = zDoc
            Dim myprint As New PrintDialog
            myprint.Document = pdoc
            ' Printing starts only when the user confirms the dialog.
            If myprint.ShowDialog = DialogResult.OK Then
                pdoc.Print()
            End If
        Else
            ' NumberOfCols is stored here because hdoc_PrintPage divides the page width by it and
            ' reads that many cells for each row.
            NumberOfCols = ListView1.Columns.Count
            Dim cells As New List(Of String)
            For x As Integer = 0 To NumberOfCols - 1
                cells.Add(ListView1.Columns(x).Text)
            Next
            For Each row As ListViewItem In ListView1.Items
                For x As Integer = 0 To NumberOfCols - 1
                    ' Each row gives exactly NumberOfCols cells: with three columns, an item with
                    ' two subitems gets an empty third cell, and extra subitems are dropped. This
                    ' keeps every row starting on a multiple of NumberOfCols.
                    If x < row.SubItems.Count Then cells.Add(row.SubItems(x).Text) Else cells.Add(String.Empty)
                Next
            Next
            hdoc = New TextDocument(cells.ToArray)
            If Not zDoc Is Nothing Then hdoc.DefaultPageSettings = zDoc
            Dim myprint As New PrintDialog
            myprint.Document = hdoc
            If myprint.ShowDialog = DialogResult.OK Then
                hdoc.Print()
            End If
        End If
    End Sub
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        pprint()
    End Sub

    Private Sub hdoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles hdoc.PrintPage
        ' The font size comes from FontSize2, so the line height follows that setting.
        Dim linesize As Single = FontSize2
        Dim doc As TextDocument = CType(sender, TextDocument)

        Dim printFont As New System.Drawing.Font("Microsoft Sans Serif", linesize)
        Dim sf As New StringFormat(StringFormatFlags.LineLimit)
        Dim leftMargin As Single = e.MarginBounds.Left
        Dim topMargin As Single = e.MarginBounds.Top
        Dim lineheight As Single
        lineheight = printFont.GetHeight(e.Graphics)
        doc.Pagenumber += 1
        Dim Landscape As Integer = 0
        Dim colnum, colcount As Integer, colWidth As Integer
        If doc.DefaultPageSettings.Landscape Then Landscape = 1
        Dim myPen As New Pen(Color.OrangeRed, 4)

        e.Graphics.FillRectangle(Brushes.OrangeRed, 0, 0, e.PageBounds.Right, e.MarginBounds.Top + 4)
        e.Graphics.DrawString("Date:" & DateTime.Now.ToString, printFont, Brushes.Black, e.PageBounds.Right - (DateTime.Now.ToString.Length * lineheight), 4)
        e.Graphics.DrawString("Page:" & doc.Pagenumber.ToString, printFont, Brushes.Black, 5, 5)

        ' The whole page width is split evenly: a right edge of 850 with 4 columns gives 212.5,
        ' stored as the integer 212, so the offsets are 0, 212, 424, 636.
        colWidth = e.PageBounds.Right / NumberOfCols

        Dim coloffset(NumberOfCols - 1) As Integer
        For colcount = 0 To coloffset.Length - 1
            If colcount = 0 Then
                coloffset(colcount) = 0
            Else
                coloffset(colcount) = colWidth * colcount
            End If
        Next
        Dim strtitle As String = "LANBrowser Report for " & Text
        e.Graphics.DrawString(strtitle, printFont, Brushes.Black, (e.PageBounds.Right / 2) - (strtitle.Length / 2 * linesize), 20)

        ' One pass draws a full row of NumberOfCols cells and then moves down a line. The header
        ' cells are simply the first row, so they print only on the first page.
        Do
            For colnum = 0 To NumberOfCols - 1

                ' Cells are placed at the column offsets measured from the page's left edge, not
                ' from leftMargin.
                e.Graphics.DrawString(doc.text(doc.offset), printFont, Brushes.Black, coloffset(colnum), topMargin)
                doc.offset += 1
            Next
            topMargin += lineheight
        Loop Until topMargin + lineheight > e.MarginBounds.Bottom Or doc.offset > doc.text.GetUpperBound(0)


        If doc.offset <= doc.text.GetUpperBound(0) Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            doc.offset = 0 'reset for another print job
        End If
    End Sub
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        show_fullDetail()
    End Sub
    Private Sub Saveit()
        Dim DelimChar As String
        Dim SaveCols As Boolean
        Dim SaveTitle As Boolean
        Try
            DelimChar = GetRegSettings("SaveDelimChar")
            ' The delimiter falls back to a comma when the setting is missing or reading it
            ' throws.
            If DelimChar Is Nothing Then DelimChar = ","
        Catch ex As Exception
            DelimChar = ","
        End Try
        Try
            Dim cols As String = GetRegSettings("SaveCols")
            ' Only the value "1" turns the header line on. The header is on by default only when
            ' reading the setting throws.
            If cols = "1" Then SaveCols = True Else SaveCols = False
        Catch ex As Exception
            SaveCols = True
        End Try
        Try
            Dim cols As String = GetRegSettings("SaveTitle")
            If cols = "1" Then SaveTitle = True Else SaveTitle = False
        Catch ex As Exception
            SaveTitle = False
        End Try
        Try
            Dim x, r As Integer
            Dim ColSaveDialog As New SaveFileDialog
            Dim tstr As String
            ColSaveDialog.Filter = "Text File(*.txt)|*.txt|All Files(*.*)|*.*"
            ColSaveDialog.InitialDirectory = DefDir
            ' If the dialog is cancelled, nothing is written.
            If ColSaveDialog.ShowDialog(Me) = DialogResult.OK Then
                Dim filename As String = ColSaveDialog.FileName
                Dim sw As New System.IO.StreamWriter(filename)
                If SaveTitle Then
                    sw.WriteLine(Text)
                End If
                If SaveCols Then
                    tstr = String.Empty
                    For x = 0 To ListView1.Columns.Count - 1
                        tstr = tstr & ListView1.Columns(x).Text
                        ' The delimiter goes between fields and never after the last one, so
                        ' columns A, B, C with ";" give "A;B;C".
                        If x < ListView1.Columns.Count - 1 Then tstr = tstr & DelimChar
                    Next
                    sw.WriteLine(tstr)
                End If

                For r = 0 To ListView1.Items.Count - 1
                    tstr = String.Empty
                    For x = 0 To ListView1.Columns.Count - 1
                        If x = 0 Then
                            ' Column 0 is the item's own Text. The other columns come from
                            ' SubItems at the same index, empty past a short row's last one.
                            tstr = ListView1.Items(r).Text
                        Else
                            ' A missing subitem or one with no text is written as an empty field.
                            ' Each row therefore keeps Columns.Count - 1 delimiters.
                            If x < ListView1.Items(r).SubItems.Count AndAlso ListView1.Items(r).SubItems(x).Text IsNot Nothing Then
                                tstr = tstr & ListView1.Items(r).SubItems(x).Text
                            Else
                                tstr = tstr & ""
                            End If
                        End If
                        If x < ListView1.Columns.Count - 1 Then tstr = tstr & DelimChar
                    Next
                    sw.WriteLine(tstr)
                Next
                sw.Close()
            End If
        Catch ex As Exception
            ' Any failure from the dialog onward is reported in a message box.
            MsgBox("Error saving file " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The save menu item writes the list through Saveit, with the settings it reads each time.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Saveit()
    End Sub
End Class
