Public Class frmSaveSet

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The settings the report window's Save reads: SaveDelimChar (the delimiter itself),
    ''' SaveCols and SaveTitle ("1" or "0"), under AppRegParmPath.
    ''' </summary>
    Private Sub frmSaveSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBox1.Items.Clear()
        ComboBox1.Items.AddRange(New Object() {"Comma", "Tab", "Semicolon", "Space"})
        Dim d As String = ","
        Dim cols As String = "1"
        Dim title As String = "0"
        Try
            d = GetRegSettings("SaveDelimChar")
            If d Is Nothing Then d = ","
        Catch ex As Exception
            d = ","
        End Try
        Try
            cols = GetRegSettings("SaveCols")
        Catch ex As Exception
            cols = "1"
        End Try
        Try
            title = GetRegSettings("SaveTitle")
        Catch ex As Exception
            title = "0"
        End Try
        Select Case d
            Case "," : ComboBox1.SelectedIndex = 0
            Case vbTab : ComboBox1.SelectedIndex = 1
            Case ";" : ComboBox1.SelectedIndex = 2
            Case " " : ComboBox1.SelectedIndex = 3
            Case Else : ComboBox1.Text = d
        End Select
        CheckBox1.Checked = cols = "1"
        CheckBox2.Checked = title = "1"
    End Sub

    Private Function DelimFromText(ByVal s As String) As String
        Select Case s
            Case "Comma" : Return ","
            Case "Tab" : Return vbTab
            Case "Semicolon" : Return ";"
            Case "Space" : Return " "
            Case Else : Return s
        End Select
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim d As String = DelimFromText(ComboBox1.Text)
        If d.Length = 0 Then
            MsgBox("Please enter a delimiter")
            Exit Sub
        End If
        Try
            Dim zo As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(AppRegParmPath)
            zo.SetValue("SaveDelimChar", d)
            If CheckBox1.Checked Then zo.SetValue("SaveCols", "1") Else zo.SetValue("SaveCols", "0")
            If CheckBox2.Checked Then zo.SetValue("SaveTitle", "1") Else zo.SetValue("SaveTitle", "0")
            zo.Close()
        Catch ex As Exception
            MsgBox("Unable to save the options. " & ex.Message)
            Exit Sub
        End Try
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
