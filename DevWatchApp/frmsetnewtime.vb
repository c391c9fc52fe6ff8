''' <summary>
''' A modal dialog that collects a start time, an end time and an interval, each as hour, minute and
''' second text boxes, plus seven weekday checkboxes, and copies whatever was entered into the
''' shared NewTimeStructure. The caller reads the DialogResult to learn whether anything was
''' changed. The haschanged flag is set by any checkbox toggle, or at OK time when any text box
''' holds text, and it alone decides between OK and Cancel. Values are written only when they have
''' content, so blank entries leave the caller's existing values in place.
''' </summary>
Public Class frmsetnewtime

    ''' <summary>
    ''' Once True, this flag stays True for the life of the form, so checking and then unchecking a
    ''' box still counts as a change.
    ''' </summary>
    Private haschanged As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Setting DialogResult on a modal dialog closes it, and NewTimeStructure is left untouched.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'Close the form.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Each group's three boxes are joined with no separator, so hour "08", minute "30" and
        ' second "00" give "083000", while a lone minute of "5" gives just "5".
        Dim timestring As String
        Dim endstring As String
        Dim intstring As String

        'Set a boolean value to detect any changes in the form.
        timestring = sh.Text & sm.Text & ss.Text
        endstring = eh.Text & em.Text & es.Text
        intstring = ih.Text & im.Text & iss.Text

        If Me.haschanged = False Then
            ' Any text in the nine boxes counts as a change; for example, lengths of 6, 0 and 0
            ' sum to 6, which is greater than 0.
            If (timestring.Length + endstring.Length + intstring.Length) > 0 Then
                Me.haschanged = True
            End If
        End If

        If Me.haschanged = True Then
            ' We changed something in the form. Lets set some values, then send it back to 
            'the calling form.
            If timestring.Length > 0 Then
                ' Each time value is written only when its string is non-empty, so a blank group
                ' keeps whatever NewTimeStructure already held.
                NewTimeStructure.starttime = timestring
                NewTimeStructure.haschanged = True
            End If
            If endstring.Length > 0 Then
                NewTimeStructure.endtime = endstring
                NewTimeStructure.haschanged = True
            End If
            If intstring.Length > 0 Then
                NewTimeStructure.Interval = intstring
                NewTimeStructure.haschanged = True
            End If
            ' Checked boxes set their day to 1, and unchecked boxes leave that day unchanged, so
            ' this dialog cannot clear a day that was set before.
            If CheckBox1.Checked = True Then
                NewTimeStructure.SUn = 1
            End If
            If CheckBox2.Checked = True Then
                NewTimeStructure.Mon = 1
            End If
            If CheckBox3.Checked = True Then
                NewTimeStructure.tue = 1
            End If
            If CheckBox4.Checked = True Then
                NewTimeStructure.wed = 1
            End If
            If CheckBox5.Checked = True Then
                NewTimeStructure.thu = 1
            End If
            If CheckBox6.Checked = True Then
                NewTimeStructure.fri = 1
            End If
            If CheckBox7.Checked = True Then
                NewTimeStructure.Sat = 1
            End If
            ' This is also reached when only a checkbox was toggled, so the caller can get OK with
            ' haschanged True even though no new values were written.
            NewTimeStructure.haschanged = True
            'Return to form, with I have OK'ed the data in the form.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            ' We really didnothing. Just send it back to the calling form.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub


    Private Sub CheckLength()
    End Sub

    Private Sub eh_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles eh.LostFocus
        Call CheckLength()
    End Sub

    Private Sub em_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles em.LostFocus
        Call CheckLength()
    End Sub

    Private Sub es_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles es.LostFocus
        Call CheckLength()
    End Sub

    Private Sub sh_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles sh.LostFocus
        Call CheckLength()
    End Sub

    Private Sub sm_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles sm.LostFocus
        Call CheckLength()
    End Sub

    Private Sub ss_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ss.LostFocus
        Call CheckLength()
    End Sub

    Private Sub ih_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ih.LostFocus
        Call CheckLength()
    End Sub

    Private Sub im_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles im.LostFocus
        Call CheckLength()
    End Sub

    Private Sub iss_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles iss.LostFocus
        Call CheckLength()
    End Sub

    ''' <summary>
    ''' A toggle in either direction marks the form as changed, and nothing resets the flag
    ''' afterwards.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        haschanged = True
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        haschanged = True
    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        haschanged = True
    End Sub

    Private Sub CheckBox4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        haschanged = True
    End Sub

    Private Sub CheckBox5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged
        haschanged = True
    End Sub

    Private Sub CheckBox6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged
        haschanged = True
    End Sub

    Private Sub CheckBox7_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox7.CheckedChanged
        haschanged = True
    End Sub

    Private Sub eh_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles eh.KeyUp


    End Sub

    Private Sub bnhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnhelp.Click
        ' Opens the "dwsettime.htm" topic from the help file path held in DWMain.Helpfile, with
        ' this form as the parent.
        Help.ShowHelp(Me, DWMain.Helpfile, "dwsettime.htm")
    End Sub
End Class
