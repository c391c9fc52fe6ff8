' Tests of LANBRowser's worker classes whose work runs here: the local process start (WProcessLocal,
' through clsRunCmd as "Run a command" uses it). They work in a folder of their own under /tmp and
' leave DefDir alone (other test classes set it).
Imports LANBRowser

Public Class ClassesTests

    ' The task list stores its seed under the settings key and logs to the system log, which the start
    ' sets (LANBmain.GetLogValues): a fresh registry has neither.
    Public Sub New()
        GLobals.Systemlog = "/tmp/classestests_sys.log"
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(GLobals.AppRegParmPath).Close()
    End Sub

    Private Shared Function NewDir(ByVal name As String) As String
        Dim d As String = Path.Combine("/tmp", name & "_" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Directory.CreateDirectory(d)
        Return d
    End Function

    <Fact>
    Public Sub RunCommand_StartsTheProcessOnThisMachine()
        Dim d As String = NewDir("classes_run")
        Dim marker As String = Path.Combine(d, "started")
        Dim run As New clsRunCmd({Environment.MachineName}, "/usr/bin/touch", marker)
        Dim msgs As New System.Collections.Generic.List(Of String)
        Dim done As Boolean = False
        AddHandler run.showmsg, Sub(s As String) msgs.Add(s)
        AddHandler run.Done, Sub() done = True

        run.Runit()

        Assert.True(done)
        Assert.Single(msgs)
        Assert.Contains("started on " & Environment.MachineName, msgs(0))
        Dim waited As Integer = 0
        While Not File.Exists(marker) And waited < 50
            Threading.Thread.Sleep(100)
            waited += 1
        End While
        Assert.True(File.Exists(marker))
        Directory.Delete(d, True)
    End Sub

    <Fact>
    Public Sub Favourite_WithABlankLineIsLeftFreeToRewrite()
        Dim d As String = NewDir("classes_fav")
        Dim fav As String = Path.Combine(d, "servers")
        File.WriteAllText(fav, "Section=Ping" & vbCrLf & "DEVICE=pc1" & vbCrLf & vbCrLf & "QTYPE=Ping" & vbCrLf)
        Dim sp As GLobals.SearchParameters
        Dim devs() As String = Nothing
        Dim loaded As Boolean = True
        Dim msgs As System.Collections.Generic.List(Of String) = LicTests.Messages(Sub() loaded = New LBFavs().GetFavorites("Ping", "servers", sp, devs, d & "/"))
        Assert.False(loaded)
        Assert.Single(msgs)
        ' Writing it again (as Save to Favorites writes it) finds it free.
        File.WriteAllText(fav, "Section=Ping" & vbCrLf & "DEVICE=pc1" & vbCrLf & "QTYPE=Ping" & vbCrLf)
        Directory.Delete(d, True)
    End Sub

    <Fact>
    Public Sub UserDates_LowPartWithTopBitSet_GiveTheDayItHolds()
        ' Just after local midnight, with bit 31 of the file time set: a signed low part would put
        ' it 2^32 ticks (about 7 minutes) earlier, on the day before.
        Dim ft As Long = New DateTime(2020, 6, 15, 0, 2, 0, DateTimeKind.Local).ToFileTimeUtc() Or &H80000000L
        Dim li As New ActiveDs.LargeInteger
        li.HighPart = CInt(ft >> 32)
        li.LowPart = BitConverter.ToInt32(BitConverter.GetBytes(ft), 0)
        Assert.Equal("6/15/2020", ADUsers2.GetDatefromLarge(li))
    End Sub
    <Fact>
    Public Sub LogWatch_StartedOnAnEmptyLog_ShowsTheLinesAddedLater()
        Dim d As String = NewDir("classes_log")
        File.WriteAllText(Path.Combine(d, "lb.log"), "")
        Dim shown As New Concurrent.ConcurrentQueue(Of String)
        Dim m As New MonDWLogfile
        ' As the log windows give it: the path is split on "\" to follow the file.
        m.Filename = d & "\lb.log"
        AddHandler m.ShowData, Sub(s As String) shown.Enqueue(s)
        m.RuniT()
        File.AppendAllText(Path.Combine(d, "lb.log"), "added" & vbCrLf)
        Dim waited As Integer = 0
        While Array.IndexOf(shown.ToArray(), "added") < 0 And waited < 100
            Threading.Thread.Sleep(100)
            waited += 1
        End While
        m.Stopit()
        Assert.Equal({"added"}, shown.ToArray())
        Directory.Delete(d, True)
    End Sub

    <Fact>
    Public Sub UserDates_ALastLogonGivesItsOwnDay()
        ' A last logon at noon local time, as lastLogon holds it.
        Dim ft As Long = New DateTime(2020, 6, 15, 12, 0, 0, DateTimeKind.Local).ToFileTimeUtc()
        Dim li As New ActiveDs.LargeInteger
        li.HighPart = CInt(ft >> 32)
        li.LowPart = BitConverter.ToInt32(BitConverter.GetBytes(ft), 0)
        Assert.Equal("6/15/2020", ADUsers.GetDatefromLarge(li))
    End Sub

End Class
