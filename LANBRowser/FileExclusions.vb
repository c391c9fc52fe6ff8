Public Class FileExclusions

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The exclusion files of the file searches, in DefDir, as EnumerateFileS.GetExclusions,
    ''' fileContents and FileCompare read them: one folder per line, up to the first blank line.
    ''' </summary>
    Private ReadOnly ListNames() As String = {"NTFS permissions", "File properties", "File contents", "File compare"}
    Private ReadOnly ListFiles() As String = {"NTFSPERMS", "FILEPROPS", "FILECONTENTS", "FILECOMPARE"}
    Private Current As Integer = -1
    Private Changed As Boolean = False

    Private Sub FileExclusions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        ComboBox1.Items.Clear()
        For i = 0 To ListNames.Length - 1
            ComboBox1.Items.Add(ListNames(i))
        Next
        ' The list of the query window that opened the dialog comes first.
        Dim idx As Integer = 0
        If Not Me.Owner Is Nothing Then
            Select Case Me.Owner.Name.ToUpper
                Case "FILEQUERY1" : idx = 0
                Case "FILEQUERY2" : idx = 1
                Case "FILEQUERY3" : idx = 2
            End Select
        End If
        ComboBox1.SelectedIndex = idx
    End Sub

    Private Function ListFile(ByVal i As Integer) As String
        Return GLobals.DefDir & ListFiles(i)
    End Function

    Private Sub LoadList(ByVal i As Integer)
        ListBox1.Items.Clear()
        Dim fn As String = ListFile(i)
        If Not IO.File.Exists(fn) Then Exit Sub
        Try
            Dim sr As New IO.StreamReader(fn)
            Dim line As String = sr.ReadLine
            Do While line <> ""
                ListBox1.Items.Add(line)
                line = sr.ReadLine
            Loop
            sr.Close()
        Catch ex As Exception
            MsgBox("Error reading " & fn & ". " & ex.Message)
        End Try
    End Sub

    Private Function SaveList(ByVal i As Integer) As Boolean
        Dim fn As String = ListFile(i)
        Try
            Dim sw As New IO.StreamWriter(fn, False)
            Dim s As String
            For Each s In ListBox1.Items
                sw.WriteLine(s)
            Next
            sw.Close()
            Return True
        Catch ex As Exception
            MsgBox("Error saving " & fn & ". " & ex.Message)
            Return False
        End Try
    End Function

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.SelectedIndex = Current Then Exit Sub
        If Changed And Current >= 0 Then
            If MsgBox("Save the changes to the " & ListNames(Current) & " list?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then SaveList(Current)
        End If
        Current = ComboBox1.SelectedIndex
        Changed = False
        LoadList(Current)
        Button2.Enabled = False
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Button1.Enabled = TextBox1.Text.Trim.Length > 0
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Button2.Enabled = ListBox1.SelectedIndex >= 0
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim s As String = TextBox1.Text.Trim
        Dim x As String
        For Each x In ListBox1.Items
            If x.ToUpper = s.ToUpper Then Exit Sub
        Next
        ListBox1.Items.Add(s)
        TextBox1.Text = String.Empty
        Changed = True
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
        Changed = True
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Changed And Current >= 0 Then
            If Not SaveList(Current) Then Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
