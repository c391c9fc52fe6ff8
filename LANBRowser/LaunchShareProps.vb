Public Class LaunchShareProps
    ''' <summary>
    ''' These fields hold the device and share for this instance only.
    ''' </summary>
    Private TheDevice As String
    Private TheShare As String
    Public Sub New(ByVal Devname As String, ByVal ShareName As String)
        TheDevice = Devname
        TheShare = ShareName
    End Sub

    Public Sub Startit()
        frmModShare.DeviceName = TheDevice
        frmModShare.TShareName = TheShare

        Dim share As New frmModShare

        share.ShowDialog()

    End Sub

End Class
