Public Class LaunchShareProps
    ''' <summary>
    ''' These fields are Shared, so constructing another instance replaces the device and share for
    ''' every instance.
    ''' </summary>
    Shared TheDevice As String
    Shared TheShare As String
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
