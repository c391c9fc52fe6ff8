Imports System
Imports System.IO
Imports Microsoft.Win32
''' <summary>
''' Lists IIS web and FTP sites over ADSI and changes their state; listing results go out through
''' SHowData, one event per site.
''' </summary>
Public Class W32IISInfo
    ''' <summary>
    ''' MyNumber is passed through unchanged so the handler can tie each row to the request that
    ''' produced it.
    ''' </summary>
    Public Event SHowData(ByVal Device As String, ByVal SiteName As String, ByVal SiteType As String, ByVal SitePath As String, ByVal status As String, ByVal Bindings As String, ByVal MyNumber As Integer)
    Private dummy As String = "working..."
    Private TheDev As String = "devhost.example"

    Private Function GetIISRootPath(ByVal ThePath As String) As String
        'IIS://<device>/W3SVC/1/Root
        Try
            Dim de As New System.DirectoryServices.DirectoryEntry(ThePath & "/root")
            Return de.Properties("path").Value
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' action is 0 start, 1 stop, 2 pause, 3 continue. The site is matched by its ServerComment
    ''' ignoring case, and only the first match is acted on.
    ''' </summary>
    Public Function FTPAction(ByVal TheDev As String, ByVal SiteName As String, ByVal action As Integer) As String
        ' Building the entry does not contact the server; bind errors surface when Children is
        ' enumerated inside the Try and come back as the error string.
        Dim d1 As New System.DirectoryServices.DirectoryEntry("IIS://" & TheDev & "/MSFTPSVC")
        Try

            Dim d2 As System.DirectoryServices.DirectoryEntry
            For Each d2 In d1.Children
                If d2.SchemaClassName.ToUpper = "IISFTPSERVER" Then
                    Dim myserverComment As String = d2.Properties("ServerComment").Value
                    If myserverComment.ToUpper = SiteName.ToUpper Then
                        ' Start, Stop, Pause and Continue are methods of the IIS ADSI object, not
                        ' of DirectoryEntry, so the site is bound again late through GetObject.
                        Dim d3 As Object = GetObject(d2.Path)
                        Select Case action
                            Case 0 ' start
                                d3.start()
                                ' DirectoryEntry caches its properties, so without this refresh
                                ' ServerState would be the value loaded before the action.
                                d2.RefreshCache()
                                Dim myState As Integer = d2.Properties("ServerState").Value
                                d3 = Nothing
                                ' The change log is written only after the action call returned
                                ' without an exception.
                                GLobals.ZAddtoChangelog("FTP Site " & SiteName & " on " & TheDev & " started.")
                                ' The return is the state text read after the action, which can be
                                ' a transitional state such as "Starting".
                                Return ServerState(myState)
                            Case 1 ' stop
                                d3.stop()
                                d2.RefreshCache()
                                Dim myState As Integer = d2.Properties("ServerState").Value
                                d3 = Nothing

                                GLobals.ZAddtoChangelog("FTP Site " & SiteName & " on " & TheDev & " stopped.")
                                Return ServerState(myState)
                            Case 2 ' pause
                                d3.Pause()
                                d2.RefreshCache()
                                Dim myState As Integer = d2.Properties("ServerState").Value
                                d3 = Nothing
                                GLobals.ZAddtoChangelog("FTP Site " & SiteName & " on " & TheDev & " paused.")
                                Return ServerState(myState)
                            Case 3 ' continue
                                d3.continue()
                                d2.RefreshCache()
                                Dim myState As Integer = d2.Properties("ServerState").Value
                                d3 = Nothing
                                GLobals.ZAddtoChangelog("FTP Site " & SiteName & " on " & TheDev & " resumed.")
                                Return ServerState(myState)
                        End Select

                    End If
                End If
            Next
            Return "FTP Site not found-" & SiteName & " on " & TheDev & "."

        Catch ex As Exception
            Return "Unable to perform action on FTP site on " & SiteName & " on " & TheDev & ".  " & ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Same contract as FTPAction, for W3SVC sites.
    ''' </summary>
    Public Function WebAction(ByVal TheDev As String, ByVal SiteName As String, ByVal action As Integer) As String
        Dim d1 As New System.DirectoryServices.DirectoryEntry("IIS://" & TheDev & "/W3SVC")
        Try

            Dim d2 As System.DirectoryServices.DirectoryEntry
            For Each d2 In d1.Children
                If d2.SchemaClassName.ToUpper = "IISWEBSERVER" Then
                    Dim myserverComment As String = d2.Properties("ServerComment").Value
                    If myserverComment.ToUpper = SiteName.ToUpper Then
                        Dim d3 As Object = GetObject(d2.Path)
                        Select Case action
                            Case 0 ' start
                                d3.start()
                                d2.RefreshCache()
                                Dim myState As Integer = d2.Properties("ServerState").Value
                                d3 = Nothing

                                GLobals.ZAddtoChangelog("Website " & SiteName & " on " & TheDev & " started.")
                                Return ServerState(myState)
                            Case 1 ' stop
                                d3.stop()
                                d2.RefreshCache()
                                Dim myState As Integer = d2.Properties("ServerState").Value
                                d3 = Nothing
                                GLobals.ZAddtoChangelog("Website " & SiteName & " on " & TheDev & " stopped.")
                                Return ServerState(myState)

                            Case 2 ' pause
                                d3.Pause()
                                d2.RefreshCache()
                                Dim myState As Integer = d2.Properties("ServerState").Value
                                d3 = Nothing
                                GLobals.ZAddtoChangelog("Website " & SiteName & " on " & TheDev & " paused.")
                                Return ServerState(myState)
                            Case 3 ' continue
                                d3.continue()
                                d2.RefreshCache()
                                Dim myState As Integer = d2.Properties("ServerState").Value
                                d3 = Nothing
                                GLobals.ZAddtoChangelog("Website " & SiteName & " on " & TheDev & " resumed.")
                                Return ServerState(myState)


                            Case 4
                        End Select

                    End If
                End If
            Next
            Return "Site " & SiteName & " not found on " & TheDev
        Catch ex As Exception
            Return "Error " & ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Maps the IIS ServerState codes 1 to 7 to text; any other value returns Nothing.
    ''' </summary>
    Private Function ServerState(ByVal inval As Integer) As String
        Select Case inval
            Case 1 : Return "Starting"
            Case 2 : Return "Started"
            Case 3 : Return "Stopping"
            Case 4 : Return "Stopped"
            Case 5 : Return "Pausing"
            Case 6 : Return "Paused"
            Case 7 : Return "Continuing"
        End Select
    End Function
    ''' <summary>
    ''' Raises one SHowData per web site, then per FTP site. Each service has its own Try, so a
    ''' failure on one still lets the other be listed.
    ''' </summary>
    Public Sub GetIISINFO(ByVal TheDev As String, ByVal MyNumber As Integer)


        ' All Websites
        Dim d1 As New System.DirectoryServices.DirectoryEntry("IIS://" & TheDev & "/W3SVC")
        Try
            Dim d2 As System.DirectoryServices.DirectoryEntry
            For Each d2 In d1.Children
                If d2.SchemaClassName.ToUpper = "IISWEBSERVER" Then
                    Dim myserverComment As String = d2.Properties("ServerComment").Value
                    Dim myState As Integer = d2.Properties("ServerState").Value
                    Dim mypath As String = GetIISRootPath(d2.Path)
                    Dim showstate As String = String.Empty

                    Dim myserverbindings As String
                    Try
                        myserverbindings = d2.Properties("ServerBindings").Value
                        ' Bindings read "IP:port:hostheader", so a site with no host header ends
                        ' in a colon, which is cut off; ":80:" becomes ":80". A missing value, or
                        ' one that will not convert to a single string, ends in "N/A".
                        If Mid(myserverbindings, myserverbindings.Length, 1) = ":" Then
                            myserverbindings = Mid(myserverbindings, 1, myserverbindings.Length - 1)
                        End If
                    Catch ex As Exception
                        myserverbindings = "N/A"
                    End Try



                    ' Same mapping as ServerState; a code outside 1 to 7 leaves showstate empty.
                    Select Case myState
                        Case 1 : showstate = "Starting"
                        Case 2 : showstate = "Started"
                        Case 3 : showstate = "Stopping"
                        Case 4 : showstate = "Stopped"
                        Case 5 : showstate = "Pausing"
                        Case 6 : showstate = "Paused"
                        Case 7 : showstate = "Continuing"
                    End Select

                    RaiseEvent SHowData(TheDev, myserverComment, "WWW", mypath, showstate, myserverbindings, MyNumber)



                End If


            Next
        Catch ex As Exception
            ' A path-not-found error raises no row; any other error becomes one row with the
            ' message in the site name column and the device in the path column.
            If InStr(ex.Message.ToUpper, "FIND THE PATH SPECIFIED") = 0 Then
                RaiseEvent SHowData(TheDev, "ERROR " & ex.Message, "WWW", TheDev, "N/A", "N/A", MyNumber)
            End If
        End Try
        ' all FTP sites
        Dim d1ftp As New System.DirectoryServices.DirectoryEntry("IIS://" & TheDev & "/MSFTPSVC")
        Try
            Dim d2 As System.DirectoryServices.DirectoryEntry
            For Each d2 In d1ftp.Children
                If d2.SchemaClassName.ToUpper = "IISFTPSERVER" Then
                    Dim myserverComment As String = d2.Properties("ServerComment").Value

                    Dim mypath As String = GetIISRootPath(d2.Path)
                    Dim myState As Integer = d2.Properties("ServerState").Value
                    Dim showstate As String = String.Empty

                    Dim myserverbindings As String
                    Try
                        myserverbindings = d2.Properties("ServerBindings").Value
                        If Mid(myserverbindings, myserverbindings.Length, 1) = ":" Then
                            myserverbindings = Mid(myserverbindings, 1, myserverbindings.Length - 1)
                        End If
                    Catch ex As Exception
                        myserverbindings = "N/A"


                    End Try

                    Select Case myState
                        Case 1 : showstate = "Starting"
                        Case 2 : showstate = "Started"
                        Case 3 : showstate = "Stopping"
                        Case 4 : showstate = "Stopped"
                        Case 5 : showstate = "Pausing"
                        Case 6 : showstate = "Paused"
                        Case 7 : showstate = "Continuing"
                    End Select
                    RaiseEvent SHowData(TheDev, myserverComment, "FTP", mypath, showstate, myserverbindings, MyNumber)

                End If
            Next
        Catch ex As Exception
            If InStr(ex.Message.ToUpper, "FIND THE PATH SPECIFIED") = 0 Then
                RaiseEvent SHowData(TheDev, "ERROR " & ex.Message, "FTP", TheDev, "N/A", "N/A", MyNumber)
            End If
        End Try
    End Sub
End Class
''' <summary>
''' Reads the Uninstall key of a remote machine's HKLM and reports programs through ShowData, one
''' event per entry.
''' </summary>
Public Class W32InstApps
    Public Event ShowData(ByVal Devname As String, ByVal Appinfo As String, ByVal mytasknumber As Integer)

    Public Sub SearchForApp(ByVal Devname As String, ByVal ApName As String, ByVal Mytasknumber As Integer)
        Dim keyName As String = "SOFTWARE\Microsoft\Windows\Currentversion\Uninstall"
        Try
            Dim remBaseKey As Microsoft.Win32.RegistryKey
            ' Needs the remote machine's registry to be reachable with the caller's rights; keys
            ' are opened read-only.
            remBaseKey = Microsoft.Win32.RegistryKey.OpenRemoteBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Devname)


            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = remBaseKey.OpenSubKey(keyName, False)
            Dim DispName As String = ""
            Dim subkeys As String() = regKey.GetSubKeyNames()
            Dim i As Integer
            Dim found As Boolean = False
            For i = 0 To subkeys.Length - 1
                Try
                    Dim ChildKeyName As String = keyName & "\" & subkeys(i)
                    Dim ChildKey As Microsoft.Win32.RegistryKey = remBaseKey.OpenSubKey(ChildKeyName, False)
                    ' GetValue gives Nothing when DisplayName is absent, which triggers the
                    ' QuietDisplayName fallback below.
                    DispName = ChildKey.GetValue("DisplayName")


                Catch ex As Exception

                End Try
                If DispName Is Nothing Then
                    Try
                        Dim ChildKeyName As String = keyName & "\" & subkeys(i)
                        Dim ChildKey As Microsoft.Win32.RegistryKey = remBaseKey.OpenSubKey(ChildKeyName, False)
                        DispName = ChildKey.GetValue("QuietDisplayName")

                    Catch ex As Exception
                        ' "N/A" only when the child key cannot be read in this fallback.
                        DispName = "N/A"
                    Finally

                    End Try
                End If

                ' Entries with neither name are skipped.
                If DispName IsNot Nothing Then

                    ' Case-insensitive substring match, one event per matching entry; an empty
                    ' ApName matches every named entry, because InStr returns 1 for an empty
                    ' search string.
                    If InStr(DispName.ToUpper, ApName.ToUpper) > 0 Then
                        found = True
                        RaiseEvent ShowData(Devname, DispName, Mytasknumber)
                    End If
                End If

            Next
            regKey.Close()
            remBaseKey.Close()
            ' Exactly one "No application" row, only when nothing matched.
            If found = False Then
                RaiseEvent ShowData(Devname, "No application was found matching " & ApName, Mytasknumber)
            End If

        Catch ex As Exception
            ' Any failure, including one during the walk of subkeys, is reported as a connection
            ' error.
            RaiseEvent ShowData(Devname, "ERROR Connectinng to device", Mytasknumber)

        End Try
    End Sub
    ''' <summary>
    ''' Same walk as SearchForApp with no filter; every entry that has a name raises one event.
    ''' </summary>
    Public Sub ShowInstalledApps(ByVal devname As String, ByVal mytasknumber As Integer)

        Dim keyName As String = "SOFTWARE\Microsoft\Windows\Currentversion\Uninstall"
        Try

            Dim remBaseKey As Microsoft.Win32.RegistryKey
            remBaseKey = Microsoft.Win32.RegistryKey.OpenRemoteBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, devname)


            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = remBaseKey.OpenSubKey(keyName, False)
            Dim DispName As String = ""
            Dim subkeys As String() = regKey.GetSubKeyNames()
            Dim i As Integer

            For i = 0 To subkeys.Length - 1
                Try
                    Dim ChildKeyName As String = keyName & "\" & subkeys(i)
                    Dim ChildKey As Microsoft.Win32.RegistryKey = remBaseKey.OpenSubKey(ChildKeyName, False)
                    DispName = ChildKey.GetValue("DisplayName")


                Catch ex As Exception

                End Try
                If DispName Is Nothing Then
                    Try
                        Dim ChildKeyName As String = keyName & "\" & subkeys(i)
                        Dim ChildKey As Microsoft.Win32.RegistryKey = remBaseKey.OpenSubKey(ChildKeyName, False)
                        DispName = ChildKey.GetValue("QuietDisplayName")

                    Catch ex As Exception
                        DispName = "N/A"
                    Finally

                    End Try
                End If

                If DispName IsNot Nothing Then

                    RaiseEvent ShowData(devname, DispName, mytasknumber)
                End If

            Next
            regKey.Close()
            remBaseKey.Close()
        Catch ex As Exception
            RaiseEvent ShowData(devname, "ERROR Connectinng to device", mytasknumber)

        End Try
    End Sub

End Class
