' LANBRowser's start (its main) in a process of its own, for StartTests: main ends with End or
' Application.Exit. StartHost <window> <what> <name=value> ...: the settings go into LANBRowser's
' registry key; the first window of type <window> that shows is printed (what: msgbox, its text;
' status, the main window's status bar panel 1 and the Create Users file; lastrun, the recorded update
' check run) and closed; "main returned" is printed if main ends by returning.
Module StartHost
    Const Settings As String = "Software\Melrenor\LANBrowser\Settings"

    Sub Main(ByVal args() As String)
        Dim k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(Settings)
        For i As Integer = 2 To args.Length - 1
            k.SetValue(args(i).Split("="c)(0), args(i).Split({"="c}, 2)(1))
        Next
        k.Close()
        Dim lb As Assembly = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LANBRowser.exe"))
        AddHandler Application.Idle, Sub(s, e)
                                         For Each f As Form In Application.OpenForms
                                             If f.Visible AndAlso f.GetType().Name = args(0) Then
                                                 Select Case args(1)
                                                     Case "msgbox" : Console.WriteLine(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                                                     Case "status" : Console.WriteLine(CType(f.Controls.Find("StatusBar1", True)(0), StatusBar).Panels(1).Text & " " & lb.GetType("LANBRowser.GLobals").GetField("CreateUserFile").GetValue(Nothing))
                                                     Case "lastrun" : Console.WriteLine(Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Settings).GetValue("LastUpdateRun"))
                                                 End Select
                                                 f.Close()
                                                 Exit For
                                             End If
                                         Next
                                     End Sub
        lb.EntryPoint.Invoke(Nothing, {New String() {}})
        Console.WriteLine("main returned")
    End Sub
End Module
