' Holds the service's shared settings and helpers: loading and saving file paths, mail and
' impersonation settings from the registry, a log writer, Win32 error-text lookup, and the
' character scrambling used for stored passwords. GetRegistrySettings should run before anything
' that builds paths from DEFDir, since Zaddtolog and every default file name prefix it. The public
' structures and arrays are module-wide state that the rest of the program reads and writes, and
' ClearNewTime resets NewTimeStructure. Every registry routine opens the same HKLM key named by
' RegPath, and most failures are swallowed or logged rather than raised.
Imports System.Environment
Imports Microsoft.VisualBasic
Imports System.IO
Module DWGMod
    'Current - DW Ent D=0
    'Variables that are only used to load
    Public CurrentDefault As String 'current defaultloadfile
    Public CurrentActive As String 'file to write active entries
    Public NotifyEnable As Boolean
    ''' <summary>
    ''' GetRegistrySettings makes this end in a backslash, so file names can be appended to it
    ''' directly.
    ''' </summary>
    Public DEFDir As String 'Path dectory for settings files
    Public CurrentPath As String
    ''' <summary>
    ''' These defaults last only until GetRegistrySettings runs. It assigns the registry values even
    ''' when they are missing, which leaves Nothing here.
    ''' </summary>
    Public Default_ttl As String = "30"
    Public Default_tout As String = "30"
    Public DefSendFrom As String = "DEVWatch"
    Public Initialized As Boolean = False
    ''' <summary>
    ''' FormatMessage flag that asks the system message table for the text of an error code.
    ''' </summary>
    Private Const FORMAT_MESSAGE_FROM_SYSTEM As Short = &H1000
    Private Declare Ansi Function GetLastError Lib "Kernel32" () As Integer
    Private Declare Ansi Function FormatMessage Lib "Kernel32" Alias "FormatMessageA" (ByVal dwFlags As Integer, ByRef lpSource As Integer, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As String, ByVal nSize As Integer, ByRef Arguments As Integer) As Integer
    ''' <summary>
    ''' Resets the pending schedule edit: the times and the interval become empty, every day flag
    ''' becomes -1 and the change marker goes off.
    ''' </summary>
    Public Sub ClearNewTime()
        NewTimeStructure.starttime = ""
        NewTimeStructure.endtime = ""
        NewTimeStructure.Interval = ""
        NewTimeStructure.SUn = -1
        NewTimeStructure.Mon = -1
        NewTimeStructure.tue = -1
        NewTimeStructure.wed = -1
        NewTimeStructure.thu = -1
        NewTimeStructure.fri = -1
        NewTimeStructure.Sat = -1
        NewTimeStructure.haschanged = False
    End Sub
    ''' <summary>
    ''' Writes to the log only while Debugging is set.
    ''' </summary>
    Public Sub DebugInfo(ByVal z As String)
        If Debugging Then
            Zaddtolog(z)
        End If
    End Sub
    ''' <summary>
    ''' Opens the log, writes one timestamped line and closes it on each call, so no handle stays
    ''' open between calls. Any failure, such as a missing folder or a locked file, is swallowed and
    ''' the line is lost. Before DEFDir is set, Nothing joins as an empty string, so the log goes to
    ''' the current directory.
    ''' </summary>
    Public Sub Zaddtolog(ByVal s As String)
        Dim sw As StreamWriter
        Dim logpath As String
        Try
            logpath = DEFDir & "Devwatch20.log"
            If File.Exists(logpath) Then
                sw = File.AppendText(logpath)
            Else
                sw = File.CreateText(logpath)
            End If
            sw.WriteLine(Now.ToString() & " " & s)
            sw.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills a 255-space buffer through FormatMessage, which returns the number of characters
    ''' written. When no text is found the result is "Error code" plus Str of the code, and Str adds
    ''' a leading space, so code 5 gives "Error code  5". On Error Resume Next means any failure
    ''' returns whatever ErrText already holds.
    ''' </summary>
    Public Function ErrText(ByRef vlmessageid As Integer) As String
        On Error Resume Next
        If IsNothing(vlmessageid) Then
            vlmessageid = GetLastError()
        End If
        Dim lRet As Integer
        ErrText = Space(255)
        lRet = FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, 0, vlmessageid, 0, ErrText, 255, 0)
        If lRet > 0 Then
            ' System messages end in CR LF. Dropping the last character removes the LF, and the CR
            ' search below trims the rest, so only the first line of the message is kept.
            ErrText = Left(ErrText, lRet - 1)
        Else
            ErrText = "Error code " & Str(vlmessageid)
        End If
        lRet = InStr(ErrText, vbCr)
        If lRet > 0 Then
            ErrText = Mid(ErrText, 1, lRet - 1)
        End If
    End Function
    ''' <summary>
    ''' One monitored item: its target and check parameters, its schedule window and days, its alert
    ''' options, and counters and status that are updated while it runs.
    ''' </summary>
    Public Structure DWEntries
        Dim node As String
        Dim service As String
        Dim param1 As String
        Dim param2 As String
        Dim param3 As String
        Dim param4 As String
        Dim starttime As String
        Dim endtime As String
        Dim interval As String
        Dim intervalCtr As Integer
        Dim timeleft As Integer
        Dim DaysOfWeek As String 'Sunday, Monday,...   Fri/sat
        Dim mailuser As String
        Dim popup As Boolean
        Dim SendMsgTo As String
        Dim action As String
        Dim Isactive As Boolean
        Dim Description As String
        'Zed properties
        Dim TimesFailed As Integer
        Dim OutageTotal As Integer
        Dim UptimeTotal As Integer
        Dim CurrentlyAlerted As Boolean
        Dim LastRun As String
        Dim CurrentStatus As String
        Dim itemnumber As Integer
    End Structure
    Public EditEntry As DWEntries
    Public NewEntry As DWEntries
    Public DEVSeed As Integer = 0
    ''' <summary>
    ''' GetRegistrySettings sets these only when DWSecurity is nonzero. The password is kept here
    ''' already unscrambled.
    ''' </summary>
    Public UseImpersonation As Boolean = False
    Public SecurityContext As String = String.Empty
    Public SecurityContextDomain As String = String.Empty
    Public SecurityContextPassword As String = String.Empty
    ''' <summary>
    ''' Filled by GetMailRegSettings from the same registry key.
    ''' </summary>
    Public Structure MailSettings
        Dim _mMailServer As String
        Dim _mDomain As String
        Dim _mEmailAccount As String
        Dim _mEmailDisplayName As String
        Dim _msubject As String
        Dim _mReqAuth As Boolean
        Dim _mUserName As String
        Dim _mPassword As String
    End Structure
    Public MailStuff As MailSettings
    Public Structure NewTimeStuff
        Dim starttime As String
        Dim endtime As String
        Dim Interval As String
        Dim SUn As Integer
        Dim Mon As Integer
        Dim tue As Integer
        Dim wed As Integer
        Dim thu As Integer
        Dim fri As Integer
        Dim Sat As Integer
        Dim haschanged As Boolean
    End Structure
    Public NewTimeStructure As NewTimeStuff
    Public Entries() As DWEntries
    Public ColumnChange() As String  'index on current file  1 per entry header, 2 timefail, 3 Outagetotal,4  uptimetotal
    Public popupfile As String        'Associated popup text
    Public mylogfile As String
    Public alertfile As String
    Public eventfile As String
    Public RegPath As String = "Software\MelreNor\Devwatch\Settings"
    Public Debugging As Boolean = False
    Public Editing As Boolean = False

    ''' <summary>
    ''' Copies the mail values into MailStuff. If the key is missing or a read fails, the exception
    ''' is swallowed and the fields not yet read keep their earlier contents. mRequiredAuth counts
    ''' as true only when it parses to 1.
    ''' </summary>
    Public Function GetMailRegSettings() As Boolean
        Dim regkey As Microsoft.Win32.RegistryKey
        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(RegPath, False)
        Try
            MailStuff._mMailServer = regkey.GetValue("mMailServer")
            MailStuff._mDomain = regkey.GetValue("mDomain")
            MailStuff._mEmailAccount = regkey.GetValue("mEmailAccount")
            MailStuff._mEmailDisplayName = regkey.GetValue("mEmailDisplayName")
            MailStuff._msubject = regkey.GetValue("mSubject")
            Dim ts As String = regkey.GetValue("mRequiredAuth")
            If Val(ts) = 1 Then
                MailStuff._mReqAuth = True
            Else
                MailStuff._mReqAuth = False
            End If
            MailStuff._mUserName = regkey.GetValue("mUserName")
            ' Stored scrambled, as the app's options save it; a missing value reads as "".
            MailStuff._mPassword = unscramblepw(regkey.GetValue("mPassword", ""))
            regkey.Close()
        Catch exp As Exception

        End Try
    End Function
    ''' <summary>
    ''' Loads the main settings. It returns True only when it reaches the end; a failure outside the
    ''' inner Try blocks, such as a missing key or a missing DEFDir, logs a setup error and returns
    ''' False. Each optional file path falls back to a fixed name under DEFDir when it is missing or
    ''' its read fails.
    ''' </summary>
    Public Function GetRegistrySettings() As Boolean
        Dim regkey As Microsoft.Win32.RegistryKey
        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(RegPath, False)
        'Verify the path ends with the appropriate "\"
        Try
            DEFDir = regkey.GetValue("DEFDir")
            ' For example, "C:\DW" becomes "C:\DW\". A missing DEFDir throws on .Length here, so
            ' the function returns False.
            If Mid(DEFDir, DEFDir.Length, 1) <> "\" Then
                DEFDir = DEFDir & "\"
            End If
            CurrentDefault = regkey.GetValue("DefaultLoadFile")
            Default_ttl = regkey.GetValue("DefaultTTL")
            Default_tout = regkey.GetValue("DefaultTout")
            Try
                popupfile = regkey.GetValue("DefPopUp")
                If popupfile Is Nothing Then popupfile = DEFDir & "DWSPopup.txt"
            Catch ex As Exception
                popupfile = DEFDir & "DWSPopup.txt"
            End Try
            Try
                alertfile = regkey.GetValue("DefAlert")
                If alertfile Is Nothing Then alertfile = DEFDir & "DWSalert.txt"
            Catch ex As Exception
                alertfile = DEFDir & "DWSalert.txt"
            End Try

            Try
                eventfile = regkey.GetValue("DefEvents")
                If eventfile Is Nothing Then eventfile = DEFDir & "DWSEvents.txt"
            Catch ex As Exception
                eventfile = DEFDir & "DWSevents.txt"
            End Try

            Try
                mylogfile = regkey.GetValue("Deflogfile")
                If mylogfile Is Nothing Then
                    mylogfile = DEFDir & "Devwatch20.log"
                Else
                    If mylogfile.Length = 0 Then
                        mylogfile = DEFDir & "Devwatch20.log"
                    End If
                End If
            Catch ex As Exception
                mylogfile = DEFDir & "Devwatch20.log"
            End Try
            Try
                Dim s2 As Integer
                ' A missing value converts to 0, so notifications stay off. A non-numeric value
                ' throws, and the catch also leaves them off.
                s2 = regkey.GetValue("NotifyEnable")
                If Val(s2) = 1 Then
                    NotifyEnable = True
                Else
                    NotifyEnable = False
                End If
            Catch ex As Exception
                NotifyEnable = False
            End Try
            ' if our securitycontext is 0 security context is current user
            Try
                ' A missing DWSecurity value reads as 0, so impersonation is off and the
                ' SecurityContext fields keep their earlier values.
                Dim scontext As Integer = regkey.GetValue("DWSecurity")
                If scontext = 0 Then
                    'our RegKey was set to Zero mean we either run under the System Context or the Ad Credentials under which our service was installe

                    UseImpersonation = False
                Else
                    UseImpersonation = True
                    SecurityContext = regkey.GetValue("SecurityContext")
                    SecurityContextDomain = regkey.GetValue("SecurityContextDomain")
                    Dim ts As String = regkey.GetValue("SecurityContextPassword")
                    ' The password is stored scrambled. A missing value makes unscramblepw fail on
                    ' Nothing, log the error and return "".
                    SecurityContextPassword = unscramblepw(ts)
                End If
            Catch syc As Exception
                Zaddtolog("Error determining security context")
            End Try

            Try
                Dim df As String
                df = regkey.GetValue("DefSendFrm")
                ' A missing or empty value keeps the current sender name.
                If Not df Is Nothing AndAlso df.Length > 0 Then
                    DefSendFrom = df
                End If
            Catch ex As Exception
                DefSendFrom = "DEVWatch"
            End Try
            regkey.Close()
            Return True

        Catch exc As Exception
            Zaddtolog("Error: " & exc.Message & ".  DEVWatch has not been setup correctly. Please reinstalling this application.")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes back only the load file, TTL, timeout and the three file paths. Registry value names
    ''' are case-insensitive, so "Defaulttout" and "DefPopup" overwrite the values read as
    ''' "DefaultTout" and "DefPopUp". A failure, including a missing key, is only logged.
    ''' </summary>
    Public Sub SaveRegSettings()
        Dim regkey As Microsoft.Win32.RegistryKey
        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(RegPath, True)
        Try
            regkey.SetValue("DefaultLoadFile", CurrentDefault)
            regkey.SetValue("DefaultTTL", Default_ttl)
            regkey.SetValue("Defaulttout", Default_tout)
            regkey.SetValue("DefPopup", popupfile)
            regkey.SetValue("DefAlert", alertfile)
            regkey.SetValue("DefEvents", eventfile)
            regkey.Close()
        Catch exc As Exception
            Zaddtolog("SaveRegSettings: Error " & exc.Message)

        End Try

    End Sub
    ' returns the new seed number and increments the current seed number
    Public Function GetSeedNumber() As Integer
        ' Increments a counter kept in the registry. A missing value reads as 0, so the first call
        ' stores and returns 1. "DEVWseed" and "DEVWSeed" name the same value because registry
        ' names are case-insensitive. Any failure returns 1 without writing, so repeated failures
        ' keep returning the same number.
        Dim regkey As Microsoft.Win32.RegistryKey
        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(RegPath, True)

        Try
            Dim newseed As Integer = regkey.GetValue("DEVWseed")
            newseed = newseed + 1
            regkey.SetValue("DEVWSeed", newseed)
            regkey.Close()
            Return newseed

        Catch exc As Exception
            Return 1
        End Try
    End Function
    ''' <summary>
    ''' XORs each character code with 18. Applying the XOR twice restores the input, so this
    ''' reverses scramblepw. For example, "A" (65) becomes "S" (83) and turns back into "A".
    ''' </summary>
    Public Function unscramblepw(ByVal s As String) As String
        Dim x As Integer
        Dim sp As String
        Dim newPass As String
        Dim z As Byte
        sp = s
        Try
            newPass = String.Empty
            For x = 1 To sp.Length
                ' A character code outside 0 to 255 overflows the Byte and lands in the catch,
                ' which logs it and returns an empty string.
                z = Asc(Mid(sp, x, 1))
                z = z Xor 18
                newPass = newPass + Chr(z)
            Next x
            Return newPass
        Catch sper As Exception
            Zaddtolog("Error reading password " & sper.Message)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Same XOR-with-18 transform as unscramblepw, applied to a value before it is stored. On
    ''' failure it logs and returns an empty string.
    ''' </summary>
    Public Function scramblepw(ByVal s As String) As String
        Dim x As Integer
        Dim sp As String
        Dim newPass As String
        Dim z As Byte
        sp = s
        Try
            For x = 1 To sp.Length
                z = Asc(Mid(sp, x, 1)) Xor 18
                newPass = newPass + Chr(z)
            Next x
            Return newPass
        Catch sper As Exception
            Zaddtolog("An error was found with your license code.  Please email support. ")
            Return ""
        End Try
    End Function
End Module
