''' <summary>
''' The response window of a command run on devices: its caller keeps Button1 disabled while the
''' command runs and enables it when the run is done.
''' </summary>
Public Class FrmRunCmdResp
    Inherits frmResponse

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
