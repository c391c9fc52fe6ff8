Friend Class swClass
    Event Stuff2()
    Event Stuff(ByVal s As String)
    Event Stuff3()
    Public Title As String
    Dim WithEvents fr As New FrmServicesWaitDlg
    Public CanCancel As Boolean = False
    Public Sub SetdlgText(ByVal s As String)
        fr.DialogText = s
    End Sub
    ''' <summary>
    ''' Sets the flag before raising Stuff2 so handlers see it; closing fr then makes ShowDialog in
    ''' StartWait return.
    ''' </summary>
    Public Sub CancelIT()
        CanCancel = True
        RaiseEvent Stuff2()
        ' Before StartWait has made the dialog's window, Close would dispose the form under
        ' ShowDialog; fr_Load closes it then instead.
        If fr.IsHandleCreated Then fr.Close()
    End Sub

    Private Sub fr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles fr.Load
        If CanCancel Then fr.Close()
    End Sub

    ''' <summary>
    ''' Shows the dialog on its own STA thread while work runs on the caller's thread, and closes it
    ''' when work returns unless work has called CancelIT. Returns once the dialog's thread has
    ''' raised its last event, so no handler sees it after the caller's next run has begun.
    ''' </summary>
    Public Function RunWithDialog(ByVal work As Func(Of Boolean)) As Boolean
        Dim waitthread As New System.Threading.Thread(AddressOf StartWait)
        waitthread.SetApartmentState(System.Threading.ApartmentState.STA)
        waitthread.Start()
        Try
            Return work()
        Finally
            If Not CanCancel Then CancelIT()
            waitthread.Join()
        End Try
    End Function
    <DebuggerStepThrough()> _
    Public Sub StartWait()
        ' Blocks until fr closes; results other than Cancel or Abort raise no events.
        Dim rv As DialogResult = fr.ShowDialog()
        If rv = DialogResult.Cancel Then
            RaiseEvent Stuff("Cancelled")
            RaiseEvent Stuff3()
        ElseIf rv = DialogResult.Abort Then
            RaiseEvent Stuff("Timed out")
            RaiseEvent Stuff2()
        End If
    End Sub


End Class
