''' <summary>
''' Watches one file and raises ShowData for each line added since the last read, using LastPos, the
''' text of the last line seen, as the bookmark. RuniT splits Filename at the last backslash into
''' directory and filter, reads the whole file once so LastPos holds its final line, then attaches
''' OnChanged; a failure in that read is reported but the watcher still starts. On each change
''' OnChanged reopens the file, skips lines up to the first one equal to LastPos, raises the lines
''' after it and keeps the newest as LastPos. If LastPos is Nothing, every line is raised; an
''' earlier line with the same text as LastPos makes later lines be raised again.
''' </summary>
Public Class MonDWLogfile
    Public Event ShowData(ByVal s As String)
    Public Filename As String
    Dim LastPos As String
    Private watcher As IO.FileSystemWatcher


    Public Sub Stopit()
        If Not watcher Is Nothing Then
            watcher.EnableRaisingEvents = False
            watcher.Dispose()
        End If
        watcher = Nothing
    End Sub
    Public Sub RuniT()

        Try
            Dim vinfo As String()
            vinfo = Filename.Split("\"c)
            Dim ThePath As String = Mid(Filename, 1, Filename.Length - vinfo(vinfo.Length - 1).Length - 1)

            watcher = New System.IO.FileSystemWatcher()
            watcher.Path = ThePath
            watcher.NotifyFilter = System.IO.NotifyFilters.Size Or System.IO.NotifyFilters.LastWrite
            watcher.Filter = vinfo(vinfo.Length - 1)
            Try
                Dim sline As String
                Dim MyLastpos As String
                Dim myreader As New IO.StreamReader(Filename)

                sline = myreader.ReadLine()
                While Not (sline Is Nothing)
                    MyLastpos = sline
                    sline = myreader.ReadLine()
                End While
                myreader.Close()
                LastPos = MyLastpos ' now set it

            Catch ex As Exception
                RaiseEvent ShowData("Error " & ex.Message)
            End Try
            AddHandler watcher.Changed, New System.IO.FileSystemEventHandler(AddressOf Me.OnChanged)
            watcher.EnableRaisingEvents = True
        Catch ex As Exception
            RaiseEvent ShowData("Error Opening file " & Filename & " Aborting..")
        End Try
    End Sub


    Private Sub OnChanged(ByVal source As Object, ByVal e As System.IO.FileSystemEventArgs)


        Dim mysync As String = "Logfile"

        SyncLock mysync

            Try

                Dim myreader As IO.StreamReader = New IO.StreamReader(e.FullPath)
                Dim MaxLines As Integer = GLobals.LogRecords
                Dim reccount As Integer = 0
                Dim sline As String
                Dim MyLastpos As String
                Try
                    sline = myreader.ReadLine()
                    While (Not (sline Is Nothing) AndAlso Not LastPos Is Nothing AndAlso Not sline = LastPos)
                        sline = myreader.ReadLine()
                        System.Windows.Forms.Application.DoEvents()
                        reccount += sline.Length
                    End While
                Catch ex As Exception
                    ' EOF ?

                End Try
                If Not sline Is Nothing AndAlso Not LastPos Is Nothing AndAlso sline = LastPos Then
                    sline = myreader.ReadLine()
                End If
                While Not sline Is Nothing
                    MyLastpos = sline
                    RaiseEvent ShowData(sline)
                    sline = myreader.ReadLine()
                End While
                myreader.Close()
                If Not MyLastpos Is Nothing Then LastPos = MyLastpos
            Catch ex As Exception

                RaiseEvent ShowData("Error " & ex.Message)
            End Try
        End SyncLock
    End Sub



End Class
