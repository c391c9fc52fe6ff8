''' <summary>
''' Lets the user edit a manually entered device record held in ManDEVInfo. On load it fills the
''' type list and copies the record's fields into the text boxes. OK copies them back and picks an
''' icon index, while Cancel leaves the record untouched. Both buttons close the dialog by setting
''' DialogResult, so the caller tells save from cancel by the ShowDialog result.
''' </summary>
Public Class frmManEdit

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmManEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("Workstation")
        ComboBox1.Items.Add("Server")
        ComboBox1.Items.Add("DC")
        ComboBox1.Items.Add("PDC")
        ComboBox1.Items.Add("BDC")
        ComboBox1.Items.Add("NON Windows")

        tbdevname.Text = ManDEVInfo.dname
        ComboBox1.Text = ManDEVInfo.dtype
        tbdom.Text = ManDEVInfo.ddomain
        tbver.Text = ManDEVInfo.dversion
        tbip.Text = ManDEVInfo.dipa
        tbpath.Text = ManDEVInfo.dpath
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ManDEVInfo.dname = tbdevname.Text
        ManDEVInfo.dtype = ComboBox1.Text
        ManDEVInfo.ddomain = tbdom.Text
        ManDEVInfo.dversion = tbver.Text
        ManDEVInfo.dipa = tbip.Text
        ManDEVInfo.dpath = tbpath.Text
        ' The icon comes from the type text, which can also be typed freely: "BDC" gives 1,
        ' "Server" gives 2, and any unmatched text falls to 5, the same as NON Windows.
        Select Case ManDEVInfo.dtype
            Case "PrimaryDC", "PDC", "DC"
                ManDEVInfo.IconIndex = 0
            Case "BackupDC", "BDC"
                ManDEVInfo.IconIndex = 1
            Case "Server"
                ManDEVInfo.IconIndex = 2
            Case "Workstation"
                ManDEVInfo.IconIndex = 3
            Case "WINDOWS9X"
                ManDEVInfo.IconIndex = 4
            Case "NON WINDOWS", "NON Windows"
                ManDEVInfo.IconIndex = 5
            Case Else
                ManDEVInfo.IconIndex = 5
        End Select
        DialogResult = DialogResult.OK
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

    End Sub
End Class
