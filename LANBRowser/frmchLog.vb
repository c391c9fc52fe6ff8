''' <summary>
''' The change log viewer: the system log viewer showing GLobals.Changelog.
''' </summary>
Public Class frmchLog
    Inherits frLog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Protected Overrides Function LogFile() As String
        Return GLobals.Changelog
    End Function

End Class
