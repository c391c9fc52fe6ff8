Public Class FrmServicesWaitDlg

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Seconds after which the wait ends as timed out (DialogResult.Abort, which swClass reports
    ''' as "Timed out").
    ''' </summary>
    Private Const WaitTimeout As Integer = 120
    Private Elapsed As Integer = 0

    Private Delegate Sub SetTextDelegate(ByVal s As String)

    ''' <summary>
    ''' Set by swClass.SetdlgText, often from the thread that does the work while ShowDialog waits.
    ''' </summary>
    Public Property DialogText() As String
        Get
            Return Label1.Text
        End Get
        Set(ByVal value As String)
            If Label1.InvokeRequired Then
                Label1.Invoke(New SetTextDelegate(AddressOf SetText), New Object() {value})
            Else
                SetText(value)
            End If
        End Set
    End Property

    Private Sub SetText(ByVal s As String)
        Label1.Text = s
    End Sub

    Private Sub FrmServicesWaitDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Elapsed = 0
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = WaitTimeout
        ProgressBar1.Value = 0
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Elapsed += 1
        If Elapsed >= WaitTimeout Then
            Timer1.Stop()
            Me.DialogResult = DialogResult.Abort
        Else
            ProgressBar1.Value = Elapsed
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Timer1.Stop()
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub FrmServicesWaitDlg_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Timer1.Stop()
    End Sub

End Class
