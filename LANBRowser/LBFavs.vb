' Saves a favourite query as a text file of KEY=value lines and loads it back. SaveFavorites
' writes Section, one DEVICE line per non-empty device, QTYPE, four OPTION lines per search option
' and one PARMS line per extra parameter; GetFavorites parses them into the caller's
' SearchParameters and device array and caches the devices in favDevices. The GetFav* accessors
' copy from this instance's cached fields, so they reflect only its most recent load.
Option Strict Off
Option Explicit On
Imports System.io

Friend Class LBFavs

    ''' <summary>
    ''' Returns True only after the file is fully written; a failed directory creation or write
    ''' error returns False, and declining the overwrite prompt falls out of the Try to the default
    ''' False.
    ''' </summary>
    Public Function SaveFavorites(ByVal Section As String, ByVal DEVICES() As String, ByVal SParms As GLobals.SearchParameters, _
                                    ByVal Title As String, ByVal OtherParms() As String, ByVal PathToSave As String) As Boolean
        ' This routine records the favorite in a file that is then read and used to process query
        Dim FavPath As String
        ' Empty PathToSave files it under its Section folder; a PathToSave equal to DefDir &
        ' 'Favorites' (case-insensitive) means the Favorites root; anything else is a subfolder
        ' under Favorites, so with DefDir 'C:\LB\', 'Disks' gives 'C:\LB\Favorites\Disks\'.
        If PathToSave.Length = 0 Then
            FavPath = GLobals.DefDir & "Favorites\" & Section & "\"
        Else
            If (GLobals.DefDir & "Favorites").ToUpper = PathToSave.ToUpper Then
                FavPath = GLobals.DefDir & "Favorites\"
            Else
                FavPath = GLobals.DefDir & "Favorites\" & PathToSave & "\"
            End If
        End If


        Try
            'Check if the directory exists, if not, make it otherwise, save it using title here
            If Not Directory.Exists(FavPath) Then
                Try
                    Directory.CreateDirectory(FavPath)
                Catch ex As Exception
                    MsgBox("Unable to create Favorites Directory " & FavPath)
                    Return False
                End Try
            End If

            Dim FavFile As String = FavPath & Title
            If File.Exists(FavFile) Then
                If MsgBox("File Exists Overwrite?", MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then
                    Exit Try
                End If
            End If
            'Ok, we can write the file
            Dim SW As StreamWriter = New StreamWriter(FavFile)

            SW.WriteLine("Section=" & Section)       'Section

            ' Empty device entries are skipped, and a Nothing entry throws on Length and is
            ' skipped by the inner Catch.
            For d As Integer = 0 To DEVICES.Length - 1
                Try
                    If DEVICES(d).Length > 0 Then
                        SW.WriteLine("DEVICE=" & DEVICES(d))
                    End If
                Catch ex As Exception
                End Try
            Next
            ' QTYPE is written from Section, not SParms.QueryType, so on load sp.QueryType comes
            ' back as the section name.
            SW.WriteLine("QTYPE=" & Section)

            Dim cnt As Integer
            Try
                If SParms.Options.Length > 0 Then
                    ' The four OPTION lines must stay in this order: GetFavorites opens a new
                    ' option on FIELD1 and moves on only after ANDOR. A Nothing field2 is written
                    ' as empty, and a Nothing Options array writes no options.
                    For cnt = 0 To SParms.Options.Length - 1
                        Dim s As String
                        Try
                            s = SParms.Options(cnt).field2.Replace("'", "")
                        Catch ex As Exception
                            s = ""
                        End Try
                        SW.WriteLine("OPTION FIELD1=" & SParms.Options(cnt).Field1)
                        SW.WriteLine("OPTION OP=" & SParms.Options(cnt).op1)
                        SW.WriteLine("OPTION FIELD2=" & s)
                        SW.WriteLine("OPTION ANDOR=" & SParms.Options(cnt).andoroption.ToString)
                    Next
                End If
            Catch ex As Exception

            End Try

            Try
                If OtherParms IsNot Nothing Then
                    If OtherParms.Length > 0 Then
                        For n As Integer = 0 To OtherParms.Length - 1
                            SW.WriteLine("PARMS=" & OtherParms(n))
                        Next n
                    End If
                End If
            Catch ex As Exception
                GLobals.ZAddtolog("SaveFavorites: Error saving Additional Parameters " & ex.Message)
            End Try


            'We are ready to save
            SW.Close()
            GLobals.FavChangeName = "FILE " & FavFile
            GLobals.FavChange = True
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function


    Dim FavOtherParms() As String
    ''' <summary>
    ''' Copies the cached FavOtherParms into OtherParms, resizing it to match; with nothing cached
    ''' the caller's array is left as it was.
    ''' </summary>
    Public Function GetFavOtherParms(ByRef OtherParms() As String) As Boolean
        If Not FavOtherParms Is Nothing Then
            ReDim Preserve OtherParms(FavOtherParms.Length - 1)
            For i As Integer = 0 To FavOtherParms.Length - 1
                OtherParms(i) = FavOtherParms(i)
            Next
        End If
    End Function


    Dim FavSection As String
    Dim FavQtype As String
    Dim favSearchParameters As GLobals.SearchParameters
    Dim favDevices() As String

    ''' <summary>
    ''' Copies the cached search parameters into Sparms, stripping single quotes from each op1 and
    ''' field2; any exception becomes False.
    ''' </summary>
    Public Function GetFavSearchParms(ByRef Sparms As GLobals.SearchParameters) As Boolean
        Try
            Sparms.QueryType = favSearchParameters.QueryType
            If favSearchParameters.Options IsNot Nothing Then
                ReDim Sparms.Options(favSearchParameters.Options.Length - 1)
                Dim s As String
                For k As Integer = 0 To favSearchParameters.Options.Length - 1
                    s = favSearchParameters.Options(k).field2.Replace("'", "")
                    Sparms.Options(k).andoroption = favSearchParameters.Options(k).andoroption
                    Sparms.Options(k).Field1 = favSearchParameters.Options(k).Field1
                    Sparms.Options(k).op1 = favSearchParameters.Options(k).op1.Replace("'", "")
                    Sparms.Options(k).field2 = s
                    Sparms.Options(k).andoroption = favSearchParameters.Options(k).andoroption
                Next k
            End If
            If favSearchParameters.OtherParameters IsNot Nothing Then
                ReDim Preserve Sparms.OtherParameters(favSearchParameters.OtherParameters.Length - 1)
                For j As Integer = 0 To FavOtherParms.Length - 1
                    Sparms.OtherParameters(j) = favSearchParameters.OtherParameters(j)
                Next j
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' A Nothing favDevices (no load yet, or no DEVICE lines) throws on Length and is reported as
    ''' 0.
    ''' </summary>
    Public Function GetFavDeviceCount() As Integer
        Dim cnt As Integer
        Try
            cnt = favDevices.Length
            Return cnt
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' favDevices must be non-Nothing here, which GetFavDeviceCount &gt; 0 confirms.
    ''' </summary>
    Public Function GetFavDevices(ByRef DEVS() As String) As Boolean

        ReDim DEVS(favDevices.Length - 1)
        For i As Integer = 0 To favDevices.Length - 1
            DEVS(i) = favDevices(i)
        Next

    End Function
    Public Function GetFavorites(ByVal Section As String, ByVal Title As String, _
                                 ByRef sp As GLobals.SearchParameters, ByRef devs() As String, _
                                 ByVal PathToLoad As String) As Boolean
        ' This routine finds the requested file and loads it into sp
        Dim FavPath As String
        Dim sw As StreamReader = Nothing

        ' Unlike SaveFavorites, a non-empty PathToLoad is used verbatim as the folder with Title
        ' appended directly, so it must end with a path separator.
        If PathToLoad.Length = 0 Then
            FavPath = GLobals.DefDir & "Favorites\" & Section & "\"
        Else
            FavPath = PathToLoad
        End If

        Try
            'Check if the file exists, then read it
            Dim devcount As Integer = 0
            Dim fav As String = FavPath & Title

            If Not File.Exists(fav) Then
                MsgBox("Unable to Find " & FavPath)
                Return False
            End If

            Dim optionCount As Integer = 0
            Dim OtherParmsCount As Integer = 0

            sw = New StreamReader(fav)

            favDevices = Nothing
            Dim rw As String = sw.ReadLine
            Do Until rw Is Nothing
                ' Each line splits at its first '=': for 'OPTION OP==' c is 10, t is 'OPTION OP'
                ' and u is '='. A line without '=' aborts the load with False, leaving sp and devs
                ' partly filled.
                Dim c As Integer = InStr(rw, "=")
                If c = 0 Then
                    MsgBox("File " & FavPath & " is corrupt or invalid")
                    Return False
                End If
                Dim t As String = Mid(rw, 1, c - 1)
                Dim u As String = Mid(rw, c + 1, rw.Length)

                Select Case t.ToUpper
                    Case "DEVICE"
                        ReDim Preserve devs(devcount)
                        devs(devcount) = u
                        devcount = devcount + 1
                    Case "SECTION"
                        FavSection = u
                    Case "QTYPE"
                        sp.QueryType = u
                    ' FIELD1 grows sp.Options to optionCount+1 and ANDOR advances optionCount, so
                    ' OP or FIELD2 before any FIELD1 indexes past the array and the load returns
                    ' False.
                    Case "OPTION FIELD1"
                        ReDim Preserve sp.Options(optionCount)
                        sp.Options(optionCount).Field1 = u.Replace("'", "")
                    Case "OPTION OP"
                        sp.Options(optionCount).op1 = u
                    Case "OPTION FIELD2"
                        sp.Options(optionCount).field2 = u.Replace("'", "")
                    Case "OPTION ANDOR"
                        sp.Options(optionCount).andoroption = CInt(Val(u))
                        optionCount = optionCount + 1
                    Case "PARMS"
                        ReDim Preserve sp.OtherParameters(OtherParmsCount)
                        sp.OtherParameters(OtherParmsCount) = u
                        OtherParmsCount = OtherParmsCount + 1
                    Case Else
                        MsgBox("Unknown Keyword " & t & " in line:" & rw)
                End Select
                rw = sw.ReadLine
            Loop

            sw.Close()
            ' The clone keeps favDevices separate from the caller's devs; with no DEVICE lines it
            ' stays Nothing, as set before the loop.
            If devcount > 0 Then favDevices = CType(devs.Clone(), String())
            Return True
        Catch ex As Exception
            Return False
        Finally
            If sw IsNot Nothing Then sw.Close()
        End Try


    End Function

End Class
