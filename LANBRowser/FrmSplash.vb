Public Class FrmSplash

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub FrmSplash_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label2.Text = "Version " & Application.ProductVersion
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' LANBmain.main shows the splash and waits until SPInitialized is True, then closes it: the
    ''' start-up work (result file paths, saved domains and workgroups) is done first.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        GLobals.InitializeApplication()
        LANBmain.GetDomainsFromFiles()
        LANBmain.SPInitialized = True
    End Sub

End Class
