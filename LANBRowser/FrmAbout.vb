Public Class FrmAbout

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub FrmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label2.Text = "Version " & Application.ProductVersion
        If LicModule.LicStatus Then
            Label3.Text = "Licensed"
        Else
            ' The trial length is 30 days; TimeLeft counts the days used (see frmLicense).
            Label3.Text = "Evaluation copy, " & CStr(30 - LicModule.TimeLeft) & " days left"
        End If
        Label4.Text = Application.CompanyName
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
