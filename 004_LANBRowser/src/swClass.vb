Friend Class swClass
    Event Stuff2()
    Event Stuff(ByVal s As String)
    Event Stuff3()
    Public Title As String
    Dim fr As New FrmServicesWaitDlg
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
        fr.Close()
    End Sub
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
