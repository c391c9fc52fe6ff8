' Searches the registry of a named machine for text in subkey names, value names or value data,
' starting from one key and optionally walking all of its descendants. SearchReg keeps a growing
' array of full key paths as a breadth-first queue. Each pass opens one key through a fresh remote
' connection, appends its subkeys to the queue, tests its names and values, then moves to the next
' queued path. Progress goes out through WHereAmI, and each hit or failure goes out through
' ShowRegData. Both events are tagged with the caller's task number so listeners can tell their
' own results apart.
Imports Microsoft.Win32

Public Class W32SearchReg


    ''' <summary>
    ''' Raised with "Searching &lt;path&gt;" before each key is opened and with "Done" once the walk
    ''' ends.
    ''' </summary>
    Public Event WHereAmI(ByVal S As String)
    ''' <summary>
    ''' Regvalue is "-" for a key-name hit and the formatted value text for a value hit; on a
    ''' failure regpath carries "ERROR:" plus the message and Regvalue is "ERROR".
    ''' </summary>
    Public Event ShowRegData(ByVal Devname As String, ByVal regpath As String, ByVal Regvalue As String, ByVal Tasknum As Integer)


    Public Function SearchReg(ByVal devname As String, ByVal Startingpath As String, _
                              ByVal Mytasknumber As Integer, ByVal Searchfor As String, ByVal searchchildren As Boolean, _
                              ByVal CaseSensitive As Boolean, ByVal SearchKeys As Boolean, _
                              ByVal SearchKeyNames As Boolean, ByVal searchvals As Boolean) As Boolean

        'Open the Registries
        Dim allchildren() As String
        ' Index of the next queued path to visit; children are appended to the end of the queue,
        ' so keys are visited level by level.
        Dim nextchild As Integer = 0

        'Handle all children of the starting key
        Dim Currentpath As String = Startingpath
        Do
            Dim rootkey As RegistryKey = Nothing
            Dim RegKey As RegistryKey = Nothing
            Try
                'Notify that we are working
                RaiseEvent WHereAmI("Searching " & Currentpath)
                'Figure out what top-level hive we're searching
                Dim Allhives() As String = Currentpath.Split("\")
                Dim Currentpathnoroot As String = String.Empty
                Dim i As Integer
                If Allhives.Length = 1 Then
                    Currentpathnoroot = ""
                Else
                    For i = 1 To Allhives.Length - 1
                        Currentpathnoroot &= Allhives(i)
                        If i < Allhives.Length - 1 Then
                            Currentpathnoroot &= "\"
                        End If
                    Next
                End If
                ' Any other first segment leaves rootkey Nothing, so the OpenSubKey call throws
                ' and the outer Catch reports it as an ERROR row for this path.
                Select Case Allhives(0)
                    Case "HKEY_LOCAL_MACHINE"
                        rootkey = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, devname)
                    Case "HKEY_USERS"
                        rootkey = RegistryKey.OpenRemoteBaseKey(RegistryHive.Users, devname)
                    Case "HKEY_CURRENT_USER"
                        rootkey = RegistryKey.OpenRemoteBaseKey(RegistryHive.CurrentUser, devname)
                    Case "HKEY_CURRENT_CONFIG"
                        rootkey = RegistryKey.OpenRemoteBaseKey(RegistryHive.CurrentConfig, devname)
                    Case "HKEY_CLASSES_ROOT"
                        rootkey = RegistryKey.OpenRemoteBaseKey(RegistryHive.ClassesRoot, devname)
                End Select
                ' Opened read-only; a subkey that does not exist comes back as Nothing, and the
                ' first member access below then throws into the outer Catch.
                RegKey = rootkey.OpenSubKey( _
                    Currentpathnoroot, False)
                Dim count As Integer = 0
                ' Subkey names are read either to match them or to queue them for the descent.
                If SearchKeys Or searchchildren Then
                    'Search Keys
                    Dim allsubs() As String = RegKey.GetSubKeyNames
                    For count = 0 To allsubs.Length - 1
                        'Figure out full name
                        Dim fullname As String = Currentpath & "\" & allsubs(count)
                        If searchchildren Then
                            Dim cur As Integer
                            If Not allchildren Is Nothing Then
                                cur = allchildren.Length
                            Else
                                cur = 0
                            End If
                            ' The queue grows one slot per child with ReDim Preserve and is only
                            ' filled when searchchildren is set, so without it the walk stops
                            ' after the starting key.
                            ReDim Preserve allchildren(cur)
                            allchildren(cur) = fullname
                        End If
                        If SearchKeys Then
                            Dim instrresult As Integer
                            If CaseSensitive Then
                                instrresult = InStr(allsubs(count), Searchfor)
                            Else
                                ' Case-insensitive matching upper-cases both sides; InStr returns
                                ' a 1-based position, or 0 when the text is absent.
                                instrresult = InStr(allsubs(count).ToUpper, Searchfor.ToUpper)
                            End If
                            If instrresult > 0 Then
                                ' Key-name hits carry "-" in place of value text.
                                RaiseEvent ShowRegData(devname, fullname, "-", Mytasknumber)
                            End If
                        End If
                    Next
                End If
                If SearchKeyNames Or searchvals Then
                    'Search keynames
                    Dim allvalues() As String = RegKey.GetValueNames
                    For count = 0 To allvalues.Length - 1
                        Dim fullname As String = Currentpath & "\" & allvalues(count)
                        Dim value As Object
                        Dim allvaluetext As String = ""
                        ' A read failure here leaves allvaluetext empty, so that value can still
                        ' match by its name but not by its data.
                        Try
                            ' A value missing at read time yields the "" default.
                            value = RegKey.GetValue(allvalues(count), "")
                            If VarType(value) <> vbString Then
                                ' REG_BINARY data becomes space-separated unpadded hex, so bytes
                                ' 10 and 255 give "A FF". Multi-string data is joined with spaces
                                ' and DWORD data (Integer) uses ToString. Other types, such as a
                                ' 64-bit Long, leave the text empty, so only the value name can
                                ' match.
                                If VarType(value) = (vbArray + vbByte) Then
                                    Dim cbytebyte As Integer
                                    For Each cbytebyte In CType(value, Array)
                                        allvaluetext &= Hex(cbytebyte) & " "
                                    Next cbytebyte
                                    allvaluetext = Trim(allvaluetext)
                                ElseIf VarType(value) = (vbArray + vbString) Then
                                    Dim cstringstring As String
                                    For Each cstringstring In CType(value, Array)
                                        allvaluetext &= cstringstring & " "
                                    Next cstringstring
                                    allvaluetext = Trim(allvaluetext)
                                ElseIf VarType(value) = vbInteger Then
                                    allvaluetext = value.ToString
                                ElseIf VarType(value) <> vbString Then
                                    'Unsupported Type
                                Else
                                    allvaluetext = value.ToString
                                End If
                            Else
                                allvaluetext = CType(value, String)
                            End If
                        Catch ex As Exception
                            'Unreadable
                        End Try

                        Dim success As Boolean
                        If CaseSensitive Then
                            ' A value is reported if its name matches and SearchKeyNames is set,
                            ' or if its formatted text matches and searchvals is set; both tests
                            ' follow the same case rule.
                            success = (InStr(allvalues(count), Searchfor) > 0 And SearchKeyNames) Or (InStr(allvaluetext, Searchfor) > 0 And searchvals)
                        Else
                            success = (InStr(allvalues(count).ToUpper, Searchfor.ToUpper) > 0 And SearchKeyNames) Or (InStr(allvaluetext.ToUpper, Searchfor.ToUpper) > 0 And searchvals)
                        End If
                        If success Then
                            RaiseEvent ShowRegData(devname, fullname, allvaluetext, Mytasknumber)
                        End If
                    Next
                End If
            Catch ex As Exception
                RaiseEvent ShowRegData(devname, "ERROR:" & ex.Message, "ERROR", Mytasknumber)
            Finally
                ' Both handles are closed on every pass, including after an error, before the next
                ' queued path gets its own connection.
                If Not RegKey Is Nothing Then RegKey.Close()
                If Not rootkey Is Nothing Then rootkey.Close()
            End Try

            ' No queue at all means no subkey was ever collected, so there is nothing further to
            ' walk.
            If allchildren Is Nothing Then Exit Do
            ' The queue keeps growing while it is consumed. The walk ends once nextchild passes its
            ' last entry.
            If searchchildren And nextchild < allchildren.Length Then
                Currentpath = allchildren(nextchild)
            Else
                Exit Do
            End If
            nextchild += 1
        Loop While nextchild <= allchildren.Length
        RaiseEvent WHereAmI("Done")
    End Function
End Class
