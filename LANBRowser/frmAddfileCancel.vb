Public Class frmAddfileCancel

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Runs on its own thread while frmSelfiles adds directories: CancelRunning tells the adder
    ''' the dialog is up, Cancel sets CancelAddFiles, and the dialog closes itself once the adder
    ''' sets CloseCancelAddFiles.
    ''' </summary>
    Private Sub frmAddfileCancel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Timer1.Start()
        GLobals.CancelRunning = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        GLobals.CancelAddFiles = True
        Label1.Text = "Cancelling..."
        Button1.Enabled = False
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If GLobals.CloseCancelAddFiles Then
            Timer1.Stop()
            GLobals.CancelRunning = False
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

End Class
