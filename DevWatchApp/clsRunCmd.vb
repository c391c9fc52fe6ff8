''' <summary>
''' Runs an entry's action on another device (RunAction with "\\device\command") through LANBrowser's
''' WProcessLocal.StartProcess, which creates the command line there through WMI (Win32_Process.Create).
''' The outcome goes to the log.
''' </summary>
Class clsRunCmd
    Dim dev, cmd, args As String

    Public Sub New(ByVal device As String, ByVal cmdx As String, ByVal argx As String)
        dev = device
        cmd = cmdx
        args = argx
    End Sub

    Public Sub Runit()
        Zaddtolog(New LANBRowser.WProcessLocal().StartProcess(dev, cmd, args))
    End Sub
End Class
