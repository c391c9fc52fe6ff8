''' <summary>
''' Watches one file and, each time its size or last-write time changes, reports every line past the
''' first GLobals.LogRecords through ShowData, each split at tab characters into a string array.
''' Filename must be set before RuniT, which splits it at the last backslash into the watched
''' directory and the file-name filter and then attaches OnChanged; if that setup throws, a
''' one-element array holding an error text is raised instead. OnChanged rereads the file from its
''' start on every change, so with LogRecords = 2 the third and later lines are sent each time.
''' Stopit turns events off and disposes the watcher.
''' </summary>
Public Class MonDWEvents
    Public Event ShowData(ByVal s() As String)
    Public Filename As String
    Private watcher As IO.FileSystemWatcher


    Public Sub Stopit()
        If watcher IsNot Nothing Then
            watcher.EnableRaisingEvents = False
            watcher.Dispose()
        End If
        watcher = Nothing
    End Sub
    Public Sub RuniT()
        Dim mydata As String()
        Try
            Dim vinfo As String()
            vinfo = Filename.Split("\"c)
            Dim ThePath As String = Mid(Filename, 1, Filename.Length - vinfo(vinfo.Length - 1).Length - 1)

            watcher = New System.IO.FileSystemWatcher()
            watcher.Path = ThePath
            watcher.NotifyFilter = System.IO.NotifyFilters.Size Or System.IO.NotifyFilters.LastWrite
            watcher.Filter = vinfo(vinfo.Length - 1)
            AddHandler watcher.Changed, New System.IO.FileSystemEventHandler(AddressOf Me.OnChanged)
            watcher.EnableRaisingEvents = True
        Catch ex As Exception
            mydata = New String(0) {}
            mydata(0) = "Error opening file " & Filename & " aborting"
            RaiseEvent ShowData(mydata)
        End Try
    End Sub


    Private Sub OnChanged(ByVal source As Object, ByVal e As System.IO.FileSystemEventArgs)

        Dim myinfo As String


        Const Tab As Char = ControlChars.Tab

        Try
            Dim vinfo As String()

            Using myreader As IO.StreamReader = New IO.StreamReader(e.FullPath)
            Dim MaxLines As Integer = GLobals.LogRecords
            Dim reccount As Integer = 0
            Dim sline As String = myreader.ReadLine()
            While Not (sline Is Nothing) And reccount < MaxLines
                reccount += 1
                sline = myreader.ReadLine()
            End While
            If sline IsNot Nothing Then
            myinfo = sline
            vinfo = myinfo.Split(Tab)
            RaiseEvent ShowData(vinfo)
            sline = myreader.ReadLine()
            End If
            While Not sline Is Nothing
                myinfo = sline
                vinfo = myinfo.Split(Tab)
                RaiseEvent ShowData(vinfo)
                sline = myreader.ReadLine()
            End While
            End Using

        Catch ex As Exception
            Dim mydata As String() = New String(0) {}
            mydata(0) = "Error " & ex.Message
            RaiseEvent ShowData(mydata)
        End Try
    End Sub



End Class
