''' <summary>
''' Runs base construction first, then InitializeComponent, so its setup builds on an initialized
''' base.
''' </summary>
Public Class GlInUse

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

End Class
