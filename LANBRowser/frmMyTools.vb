' Lists the user's external tools, kept one per line in MyTools.ini under DefDir, and lets the
' user add, edit and remove them. On load the form stores itself in ToolForm and reads the file
' into ListView1, whose columns are name, command and scope. Add and Edit set ToolEditIndex, -1
' for a new entry or else the selected row, before showing frmToolEdit. After an OK result or a
' removal, the whole file is rewritten from the rows then in the list.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Management

Public Class frmMyTools

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Each line holds tab-separated KEY=value fields. The keys NAME, CMD and SCOPE match
    ''' regardless of case, other keys are ignored, and a repeated key keeps its last value. A
    ''' missing file leaves the list empty.
    ''' </summary>
    Private Sub Loadit()
        Dim Errmsg As String
        Dim rj As Integer = 0
        Dim F As String = DefDir & "MyTools.ini"
        Dim ts As System.IO.StreamReader = Nothing
        Try
            If Not System.IO.File.Exists(F) Then
                Exit Sub
            End If
            ts = New System.IO.StreamReader(F)
            Dim z As String = ts.ReadLine()
            Dim it As Integer
            While Not z Is Nothing
                Dim c() As String = z.Split(ControlChars.Tab)

                Dim scope As String = ""
                Dim lpprog As String = ""
                Dim name As String = ""

                For it = 0 To c.Length - 1
                    ' kk is the 1-based position of the first '=', or 0 if there is none. For
                    ' "CMD=run.exe a=b", kk is 4, the key is "CMD" and the value is "run.exe a=b",
                    ' so later '=' signs are kept; a field without '=' gives an empty key and is
                    ' skipped.
                    Dim kk As Integer = InStr(c(it).ToUpper, "=")
                    Dim ttt As String = Mid(c(it), 1, Math.Max(kk - 1, 0))
                    Select Case ttt.ToUpper

                        Case "NAME"
                            name = Mid(c(it), kk + 1, c(it).Length)
                        Case "CMD"
                            lpprog = Mid(c(it), kk + 1, c(it).Length)
                        Case "SCOPE"
                            scope = Mid(c(it), kk + 1, c(it).Length)
                    End Select
                Next
                Dim t As String
                t = scope
                ' An entry without a scope is shown, and later saved, as ALL.
                If t.Length = 0 Then
                    t = "ALL"
                End If

                Dim foo() As String = New String() {name, lpprog, t}
                Dim lv As ListViewItem = New ListViewItem(foo)
                ' Lines that are blank or hold only whitespace add no row.
                If z.Trim.Length > 0 Then ListView1.Items.Add(lv)
                z = ts.ReadLine()
            End While
            ts.Close()

        Catch ex As Exception
            ' Rows read before the failure stay in the list.
            If ts IsNot Nothing Then ts.Close()
            MsgBox("An error occurred reading MyTools.ini.  " & ex.Message)
            ZAddtolog("An error occurred reading MyTools.ini.  " & ex.Message)
        End Try

    End Sub

    Private Sub frmMyTools_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolForm = Me
        Loadit()
    End Sub

    ''' <summary>
    ''' Overwrites MyTools.ini with one line per row, in the field order Loadit reads, so a save
    ''' followed by a load gives back the same rows. Only what is in ListView1 at that moment is
    ''' written.
    ''' </summary>
    Private Sub UpdateFileFromList()
        Dim F As String = DefDir & "MyTools.ini"
        Dim TX As String
        Dim rj As Integer
        Try
            Dim ts As New System.IO.StreamWriter(F)

            For rj = 0 To ListView1.Items.Count - 1
                TX = "NAME=" & ListView1.Items(rj).Text & vbTab & _
                    "CMD=" & ListView1.Items(rj).SubItems(1).Text
                TX = TX & vbTab & "SCOPE=" & ListView1.Items(rj).SubItems(2).Text

                ts.WriteLine(TX)
                TX = ""
            Next

            ts.Close()
        Catch ex As Exception
            MsgBox("Error saving " & F & ".  " & ex.Message)
        End Try

    End Sub

    Private Sub bnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click
        ' -1 marks an add, unlike Edit, which passes the index of the selected row.
        ToolEditIndex = -1
        Dim fr As New frmToolEdit

        If fr.ShowDialog() = Windows.Forms.DialogResult.OK Then
            UpdateFileFromList()
        End If

    End Sub

    Private Sub bnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnEdit.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        ToolEditIndex = ListView1.SelectedItems(0).Index

        Dim fr As New frmToolEdit

        If fr.ShowDialog() = Windows.Forms.DialogResult.OK Then
            UpdateFileFromList()
        End If

    End Sub

    Private Sub bnCLose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCLose.Click
        ' Nothing is saved here, because each change was written when it was made.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' These stay enabled even after the selection empties, so the click handlers check the
        ' selection count themselves.
        bnEdit.Enabled = True
        bnRemove.Enabled = True
    End Sub

    Private Sub bnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnRemove.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        Dim inx As Integer = 0
        Dim ind() As Integer
        ' The indices are copied first because removing items changes SelectedIndices, which could
        ' not be enumerated at the same time.
        For Each ndx As Integer In ListView1.SelectedIndices
            If ind Is Nothing Then
                ReDim ind(0)
                ind(0) = ndx
                inx = 1
                Continue For
            End If
            ReDim Preserve ind(inx)
            ind(inx) = ndx
            inx = inx + 1
        Next
        ' Removing from the last collected index down keeps lower indices valid: with rows 1 and 3
        ' selected, row 3 goes first, whereas removing row 1 first would shift the old row 3 to
        ' position 2.
        For inx = (ind.Length - 1) To 0 Step -1
            ListView1.Items.RemoveAt(ind(inx))
        Next

        UpdateFileFromList()

    End Sub
End Class
