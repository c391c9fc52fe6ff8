Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal
''' <summary>
''' Reads the NTFS access list and the owner of a file or folder on a server (\\server\path). The
''' text has the form W32Shares.GetShareSecurity gives share permissions:
''' "Accessrights [RXW]  granted to DOMAIN\name " once per entry, with BUILTIN names bare.
''' </summary>
Public Class W32NTFSPerms

    ''' <summary>
    ''' FilePath is the path on the server, e.g. "d$\data\a.txt". Returns "" when the list can't be
    ''' read.
    ''' </summary>
    Public Function GetACLINFOF(ByVal Server As String, ByVal FilePath As String) As String
        Dim Zwho As String = ""
        Try
            Dim sec As FileSystemSecurity = GetSecurity(UncPath(Server & "\" & FilePath), AccessControlSections.Access)
            Dim rule As FileSystemAccessRule
            For Each rule In sec.GetAccessRules(True, True, GetType(NTAccount))
                Dim AccessName As String = ""
                Dim rights As FileSystemRights = rule.FileSystemRights
                ' Full Rights needs every bit of FullControl; otherwise R, X and W in that order.
                If (rights And FileSystemRights.FullControl) = FileSystemRights.FullControl Then
                    AccessName = "Full Rights"
                Else
                    If (rights And FileSystemRights.ReadData) = FileSystemRights.ReadData Then AccessName = AccessName + "R"
                    If (rights And FileSystemRights.ExecuteFile) = FileSystemRights.ExecuteFile Then AccessName = AccessName + "X"
                    If (rights And FileSystemRights.WriteData) = FileSystemRights.WriteData Then AccessName = AccessName + "W"
                End If
                Dim AceType As String
                If rule.AccessControlType = AccessControlType.Allow Then
                    AceType = " granted to"
                Else
                    AceType = " denied to"
                End If
                Zwho = Zwho + "Accessrights [" + AccessName + "] " + AceType + " " + AccountName(rule.IdentityReference.Value) + " "
            Next
        Catch ex As Exception
            Return ""
        End Try
        Return Zwho
    End Function

    ''' <summary>
    ''' FilePath is "server\path" (a leading "\\" may be given). Returns "" when the owner can't be
    ''' read.
    ''' </summary>
    Public Function GetFileOwner(ByVal FilePath As String) As String
        Try
            Dim sec As FileSystemSecurity = GetSecurity(UncPath(FilePath), AccessControlSections.Owner)
            Return AccountName(sec.GetOwner(GetType(NTAccount)).Value)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function UncPath(ByVal p As String) As String
        If InStr(p, "\\") = 1 Then Return p
        Return "\\" & p
    End Function

    Private Function GetSecurity(ByVal p As String, ByVal sections As AccessControlSections) As FileSystemSecurity
        If Directory.Exists(p) Then Return Directory.GetAccessControl(p, sections)
        Return File.GetAccessControl(p, sections)
    End Function

    Private Function AccountName(ByVal n As String) As String
        If n.ToUpper.StartsWith("BUILTIN\") Then Return Mid(n, 9)
        Return n
    End Function
End Class
