Public Class frmSelDevicesForCopy

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Event AddDev(ByVal devname As String)

End Class
