''' <summary>
''' Help > About: the program's name, its version (taken from the assembly) and the machine it runs on.
''' </summary>
Public Class dwAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        lbVersion.Text = "Version " & My.Application.Info.Version.ToString
        lbMachine.Text = "Running on " & DWMain.ThisMachine
    End Sub

    Private Sub bnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
