''' <summary>
''' Edits two exclusion lists: domain names in ListBox1 and device names in ListBox2. Each list is
''' stored as a text file under DefDir, with one entry per line. On load, both files are read into
''' their list boxes. The add buttons prompt for a name and reject duplicates regardless of case,
''' the remove buttons delete the selected entries, and each edit sets that list's dirty flag.
''' Button5 rewrites only the files whose flag is set and then returns OK, while Button6 returns
''' Cancel without writing.
''' </summary>
Public Class frmExclude
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Dirty flags for ListBox1 and ListBox2; Button5 writes a file only when its flag is set, so
    ''' an untouched list's file is left as it was.
    ''' </summary>
    Dim changesmade1 As Boolean = False
    Dim changesmade2 As Boolean = False

    ''' <summary>
    ''' Adds each line of the file as one item, blank lines included; a missing file leaves the list
    ''' box unchanged, and a read error is swallowed, keeping the lines already added.
    ''' </summary>
    Private Sub LoadFile(ByVal name As String, ByRef lb As ListBox)
        If System.IO.File.Exists(name) = False Then Return
        Dim s As System.IO.StreamReader
        Try
            s = New System.IO.StreamReader(name)
            Dim line As String
            line = s.ReadLine
            While Not line Is Nothing
                lb.Items.Add(line)
                line = s.ReadLine
            End While
            s.Close()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub frmExclude_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim d1 As String = DefDir & "dexclude.cfg"
        Dim d2 As String = DefDir & "mexclude.cfg"
        LoadFile(d1, ListBox1)
        LoadFile(d2, ListBox2)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim s1 As String
        Try
            ' InputBox returns an empty string both when the user cancels and when nothing is
            ' typed, so the Length check treats both as no input.
            s1 = InputBox("Enter domain name to exclude", "Enter Domain")
            If s1.Length > 0 Then
                Dim found As Boolean = False
                Dim i As Integer
                Dim st As String
                ' Compares upper-cased text, so "Lan" and "LAN" count as the same entry; a
                ' duplicate shows a message and leaves the dirty flag unchanged.
                For i = 0 To ListBox1.Items.Count - 1
                    st = ListBox1.Items(i)
                    If st.ToUpper = s1.ToUpper Then
                        found = True
                        Exit For
                    End If
                Next
                If found = True Then
                    MsgBox(s1 & " is already in the list")
                    Exit Sub
                End If

                ListBox1.Items.Add(s1)
                changesmade1 = True
            End If
        Catch ex As Exception
        End Try


    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            If ListBox1.SelectedItems.Count() = 0 Then Return
            Dim indice() As Integer
            ' The selected indices are copied first because removing items changes the
            ' SelectedIndices collection being enumerated.
            ReDim indice(ListBox1.SelectedIndices.Count - 1)
            Dim k As Integer = 0
            Dim i As Integer
            For Each i In ListBox1.SelectedIndices
                indice(k) = i
                k += 1
            Next
            ' Removes from the highest index down so earlier removals don't shift positions still
            ' to be removed; with items 1 and 3 selected, removing 1 first would move item 3 to
            ' index 2.
            For i = indice.Length - 1 To 0 Step -1
                ListBox1.Items.RemoveAt(indice(i))
            Next
            changesmade1 = True
        Catch ex As Exception
            MsgBox("Error removing enter " & ex.Message)
        End Try
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim s1 As String
        Try
            s1 = InputBox("Enter device name to exclude", "Enter device")
            ' Same add logic as Button1_Click, applied to the device list and changesmade2.
            If s1.Length > 0 Then
                Dim found As Boolean = False
                Dim i As Integer
                Dim st As String
                For i = 0 To ListBox2.Items.Count - 1
                    st = ListBox2.Items(i)
                    If st.ToUpper = s1.ToUpper Then
                        found = True
                        Exit For
                    End If
                Next
                If found = True Then
                    MsgBox(s1 & " is already in the list")
                    Exit Sub
                End If
                ListBox2.Items.Add(s1)
                changesmade2 = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Mirrors Button2_Click for the device list, but without its error handler.
        If ListBox2.SelectedItems.Count() = 0 Then Return
        Dim indice() As Integer
        ReDim indice(ListBox2.SelectedIndices.Count - 1)
        Dim k As Integer = 0
        Dim i As Integer
        For Each i In ListBox2.SelectedIndices
            indice(k) = i
            k += 1
        Next
        For i = indice.Length - 1 To 0 Step -1
            ListBox2.Items.RemoveAt(indice(i))
        Next
        changesmade2 = True
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Overwrites the file with one line per item, so an emptied list leaves an empty file;
    ''' failures are shown in a message box rather than thrown.
    ''' </summary>
    Private Sub SaveFile(ByVal name As String, ByRef lb As ListBox)
        Try
            Dim s As System.IO.StreamWriter
            s = New System.IO.StreamWriter(name)
            Dim i As String
            For Each i In lb.Items
                s.WriteLine(i)
            Next
            s.Close()
        Catch ex As Exception
            MsgBox("Error saving file " & name & ". " & ex.Message)
        End Try
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        If changesmade1 = True Then
            Dim d1 As String = DefDir & "dexclude.cfg"
            SaveFile(d1, ListBox1)
        End If
        If changesmade2 = True Then
            Dim d2 As String = DefDir & "mexclude.cfg"
            SaveFile(d2, ListBox2)
        End If
        ' Setting DialogResult closes the dialog after the saves; a failed save still ends with
        ' OK, since SaveFile only shows a message.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub bnhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnhelp.Click
        ' Opens the Excluding.htm topic from the help file named by Helpfile.
        Help.ShowHelp(Me, Helpfile, "Excluding.htm")
    End Sub
End Class
