' Handles two actions on the report form: saving the report's current query as a favorite, and
' sending a text message to the users in the selected list rows. AddFavorite gets a name from
' frmAddFavs and splits it into a folder below Favorites plus a leaf name. It then parses this
' report's key=value refresh file into a device list and a SearchParameters value and hands both
' to LBFavs.SaveFavorites. SendMessageToUser prompts for text, sends it through ClsNetSend to each
' selected host and user, and appends each result to an frmResponse window kept in the form's fr
' field.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing


Imports System.IO

Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form

    Private Sub AddFavorite(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim x() As String
        Dim td As String
        Try


            Dim favsdirectory As String
            favsdirectory = GLobals.DefDir & "Favorites\" & ReportType & "\"


            Dim F As New frmAddFavs()
            F.DefaultContainer = ReportType
            If F.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

            Dim faveName As String

            ' The chosen path is read from the shared LANBmain.SaveFaveName after the dialog
            ' closes with OK; a Nothing or empty value ends the save quietly.
            faveName = LANBmain.SaveFaveName
            If faveName Is Nothing Then Exit Sub
            If faveName.Length = 0 Then Exit Sub

            td = String.Empty
            x = Split(faveName, "\")
            Dim pos As Integer
            ' InStr is 1-based, so pos is the position of the backslash before FAVORITES; paths
            ' with no Favorites segment are rejected.
            pos = InStr(faveName.ToUpper, "\FAVORITES")
            If pos = 0 Then
                MsgBox("Error saving favorites.  Invalid path!")
                Exit Sub
            End If

            td = faveName
            ' Skips the 11 characters of "\Favorites\", e.g. "C:\App\Favorites\Net\Mine" gives pos
            ' 7, starts at 18 and leaves "Net\Mine".
            td = Mid$(td, pos + 11, td.Length)
            ' For "Net\Mine" the leaf "Mine" differs, so "\Mine" is cut off to leave "Net"; a name
            ' placed directly in Favorites gives td equal to the leaf, and the Favorites root is
            ' used instead.
            If td.ToUpper <> x(x.Length - 1).ToUpper Then
                td = Mid$(td, 1, td.Length - (x(x.Length - 1).Length + 1))
            Else
                td = GLobals.DefDir & "Favorites"
            End If
            ' From here faveName is only the leaf and td holds the folder it belongs in.
            faveName = x(x.Length - 1)


            Try
                Dim strFilename As String = GLobals.Refreshdir & "\refresh" & MyReportID.ToString


                Dim reader As StreamReader
                reader = New StreamReader(strFilename)
                Dim inputline As String
                inputline = reader.ReadLine()
                reader.Close()

                Dim savdata As String
                savdata = strFilename


                Dim rdr2 As StreamReader
                rdr2 = New StreamReader(savdata)
                Dim sline As String
                sline = rdr2.ReadLine()
                rdr2.Close()

                Dim itemcount As Integer
                itemcount = 0

                Dim myfilename As String
                myfilename = GLobals.Refreshdir & "\refresh" & MyReportID.ToString
                Dim optionCount As Integer
                Dim parmcount As Integer
                optionCount = 0
                parmcount = 0
                Dim rdr As StreamReader
                rdr = New StreamReader(myfilename)


                ' Stays Nothing when the file has no DEVICE lines, and is passed that way to
                ' SaveFavorites.
                Dim myarray() As String = Nothing
                Dim newcount As Integer
                newcount = 0
                Dim o1 As GLobals.SearchParameters
                Try
                inputline = rdr.ReadLine

                ' Each line must be keyword=value; a line without "=" is logged and the whole save
                ' is abandoned.
                Do Until inputline Is Nothing
                    Dim eqpos As Integer
                    eqpos = InStr(inputline, "=")
                    If eqpos = 0 Then

                        GLobals.ZAddtolog("RestartTask: " & myfilename & " is corrupt or invalid")
                        rdr.Close()
                        Exit Sub

                    End If
                    Dim keyword As String
                    keyword = Mid$(inputline, 1, eqpos - 1)
                    Dim value As String
                    ' The split is at the first "=", so a value may itself contain "=" characters.
                    value = Mid$(inputline, eqpos + 1, inputline.Length)

                    Select Case keyword.ToUpper
                        Case "DEVICE"
                            ReDim Preserve myarray(newcount)
                            myarray(newcount) = value
                            newcount = newcount + 1
                        Case "SECTION"
                        Case "QTYPE"
                            o1.QueryType = value
                        ' FIELD1 opens a new option entry; the OP, FIELD2 and ANDOR lines fill the
                        ' most recent one, so they must come after a FIELD1 line or the index -1
                        ' throws and the outer handler reports it.
                        Case "OPTION FIELD1"
                            ReDim Preserve o1.Options(optionCount)
                            o1.Options(optionCount).Field1 = value
                            optionCount = optionCount + 1
                        Case "OPTION OP"
                            o1.Options(optionCount - 1).op1 = value
                        Case "OPTION FIELD2"
                            o1.Options(optionCount - 1).field2 = value
                        Case "OPTION ANDOR"
                            ' Val reads the leading number only, so non-numeric text becomes 0.
                            o1.Options(optionCount - 1).andoroption = CInt(Val(value))
                        Case "PARMS"
                            ReDim Preserve o1.OtherParameters(parmcount)
                            o1.OtherParameters(parmcount) = value
                            parmcount = parmcount + 1

                        Case Else
                            ' An unknown keyword is reported, but parsing goes on with the next
                            ' line.
                            MsgBox("AddFavorites: Unknown Keyword " & keyword & " in line:" & inputline)
                    End Select
                    inputline = rdr.ReadLine()
                Loop
                Finally
                rdr.Close()
                End Try
                Dim cfaves As New LBFavs
                If Not cfaves.SaveFavorites(ReportType, myarray, o1, faveName, o1.OtherParameters, td) Then
                    MsgBox("Save Favorites Failed")
                End If

            Catch Ex As Exception
                MsgBox("Add to favorite error: " & Ex.Message)
            End Try

        Catch ex As Exception
            MsgBox("Add to favorite error: " & ex.Message)
        End Try
    End Sub

    Private Sub SendMessageToUser(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim nsend As New ClsNetSend

        Try
            Dim msg As String
            Dim errFlag As Boolean
            errFlag = False
            ' With no rows selected there is nobody to send to, so the prompt is not shown.
            If ListView1.SelectedItems.Count = 0 Then Exit Sub
            msg = InputBox("Enter the message to send.", "Send Message")
            ' Cancelling the prompt or entering no text sends nothing.
            If msg Is Nothing Then
                nsend = Nothing
                Exit Sub
            End If
            If msg.Length = 0 Then
                nsend = Nothing
                Exit Sub
            End If
            ' The result window is shown before sending so each outcome is appended as it happens.
            fr = New frmResponse()
            fr.Show()
            Dim i As Integer
            For Each i In ListView1.SelectedIndices

                Dim hostname As String
                Dim username As String
                hostname = ListView1.Items(i).Text
                username = ListView1.Items(i).SubItems(1).Text
                Dim pos As Integer
                pos = InStr(username, "\")
                ' Rows whose user text has no backslash are skipped with no line in the result
                ' window.
                If pos > 0 Then
                    username = Mid$(username, pos + 1, username.Length)
                    Dim rval As Integer
                    rval = nsend.SendMessage(hostname, username, msg)
                    ' A return of 0 means success; any other code is turned into text by
                    ' ErrorTextMod.ErrText.
                    If rval = 0 Then
                        fr.TextBox1.Text = fr.TextBox1.Text & "Message sent to " & hostname & "\" & username & vbCrLf
                    Else
                        fr.TextBox1.Text = fr.TextBox1.Text & "Error sending message to " & hostname & "\" & username & ". " & ErrorTextMod.ErrText(rval) & "." & vbCrLf
                    End If
                End If

            Next
            fr.Show()
            nsend = Nothing
        Catch ex As Exception
            MsgBox("Error sending messages." & ex.Message)
            nsend = Nothing
        End Try
        Try

        Catch ex As Exception

        End Try
    End Sub

End Class
