' Reads the hotfix list from the local-machine registry of a named computer opened remotely,
' taking each subkey name under the hotfix key as one installed hotfix. DisplayHotfixes reports
' every entry with its Comments value through ShowData, while SearchforHotfixes reports matches
' for one name through ShowDataI. Both turn a failure into a single error row instead of throwing.
Imports Microsoft.Win32
Public Class W32Hotfix
    Public Event ShowData(ByVal Devname As String, ByVal Hotfix As String, ByVal HotfixComment As String, ByVal Tasknum As Integer)
    Public Event ShowDataI(ByVal Devname As String, ByVal Hotfix As String, ByVal HotfixStatus As String, ByVal Tasknum As Integer)
    Public Sub DisplayHotfixes(ByVal devname As String, ByVal tasknumber As Integer)
        ' Tried to use WMI but the test machine has no qfe's registry key...
        ' Looked for security fix but nothing was listed.
        Dim ourhomekey As Microsoft.Win32.RegistryKey, ourentry As String
        Dim the64bitkey As Microsoft.Win32.RegistryKey, thesubkeys() As String
        Dim rkey As Microsoft.Win32.RegistryKey, regstring As String, rval As Microsoft.Win32.RegistryKey, tmpstr2 As String
        Try
            regstring = "SOFTWARE\MICROSOFT\Windows NT\Currentversion\hotfix"
            rkey = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, devname)

            ourhomekey = rkey.OpenSubKey(regstring, False)

            the64bitkey = rkey.OpenSubKey(regstring, False)
            ' If the hotfix key is absent, OpenSubKey returns Nothing and GetSubKeyNames throws,
            ' which reaches the Catch and is reported as an ERROR row.
            thesubkeys = the64bitkey.GetSubKeyNames()

            For Each ourentry In thesubkeys
                rval = rkey.OpenSubKey(regstring & "\" & ourentry, False)
                ' Subkeys without a Comments value report N/A.
                tmpstr2 = CStr(rval.GetValue("Comments", "N/A"))
                rval.Close()
                RaiseEvent ShowData(devname, ourentry, tmpstr2, tasknumber)
            Next

        Catch ex As Exception
            ' The error text goes in the hotfix column with an empty comment; entries raised
            ' before the failure stay reported.
            RaiseEvent ShowData(devname, "ERROR " & ex.Message, "", tasknumber)
        Finally
            If rval IsNot Nothing Then rval.Close()
            If the64bitkey IsNot Nothing Then the64bitkey.Close()
            If ourhomekey IsNot Nothing Then ourhomekey.Close()
            If rkey IsNot Nothing Then rkey.Close()
        End Try
    End Sub

    Public Sub SearchforHotfixes(ByVal devname As String, ByVal HotfixName As String, ByVal tasknumber As Integer)
        ' Tried to use WMI but the test machine has no qfe's registry key...
        ' Looked for security fix but nothing was listed.
        Dim ourhomekey As Microsoft.Win32.RegistryKey, ourentry As String
        Dim the64bitkey As Microsoft.Win32.RegistryKey, thesubkeys() As String
        Dim rkey As Microsoft.Win32.RegistryKey, regstring As String
        Dim foundithm As Boolean
        Try
            regstring = "SOFTWARE\MICROSOFT\Windows NT\Currentversion\hotfix"
            rkey = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, devname)
            ourhomekey = rkey.OpenSubKey(regstring, False)

            the64bitkey = rkey.OpenSubKey(regstring, False)
            thesubkeys = the64bitkey.GetSubKeyNames()

            foundithm = False

            For Each ourentry In thesubkeys

                ' Matching is a case-insensitive substring test, so KB12 matches both KB123 and
                ' KB124, and each raises its own Installed row.
                If InStr(ourentry.ToUpper, HotfixName.ToUpper) > 0 Then
                    foundithm = True
                    RaiseEvent ShowDataI(devname, ourentry, "Installed", tasknumber)
                End If

            Next
            ' NOT Installed is raised once, with the searched name, only when no subkey matched.
            If Not foundithm Then
                RaiseEvent ShowDataI(devname, HotfixName, "NOT Installed", tasknumber)
            End If

        Catch ex As Exception
            ' Here the error message goes in the status column, unlike DisplayHotfixes, which puts
            ' it in the hotfix column.
            RaiseEvent ShowDataI(devname, "ERROR", ex.Message, tasknumber)
        Finally
            If the64bitkey IsNot Nothing Then the64bitkey.Close()
            If ourhomekey IsNot Nothing Then ourhomekey.Close()
            If rkey IsNot Nothing Then rkey.Close()
        End Try
    End Sub
End Class
