''' <summary>
''' Carries one device name; Startit sets frmProcess's shared DEVToView to it and shows a new
''' frmProcess modally.
''' </summary>
Public Class LaunchProcesses
    Dim TheDevice As String
    Public Sub New(ByVal Devname As String)
        TheDevice = Devname
    End Sub

    Public Sub Startit()
        frmProcess.DEVToView = TheDevice
        Dim procs As New frmProcess()

        procs.ShowDialog()
    End Sub


End Class
