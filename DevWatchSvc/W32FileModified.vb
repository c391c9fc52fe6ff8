Imports System.Management
Friend Class W32FileModified
    Public ModDate As String
    Public DWID As Integer
    Public DWX As DWGMod.DWEntries
    Public Devname As String

    Public Event ShowModifiedInit(ByVal Devname As String, ByVal id As Integer, ByVal Modtime As String, ByVal dwx As DWGMod.DWEntries)
    Public Event ShowModified(ByVal Devname As String, ByVal id As Integer, ByVal Modtime As String, ByVal dwx As DWGMod.DWEntries)
    Public Filename As String
    <System.Diagnostics.DebuggerStepThrough()> _
    Sub CheckFileMod()
        Dim mfile As String
        Try
            If Devname.ToUpper = DWGlobals.ThisMachine.ToUpper Then
                mfile = Filename
                If InStr(mfile, ":") <> 2 Then
                    mfile = Mid(mfile, 1, 1) & ":" & Mid(mfile, 3, mfile.Length)
                End If
            Else
                mfile = "\\" & Devname & "\" & Filename
                If InStr(Filename, ":") = 2 Then
                    mfile = "\\" & Devname & "\" & Mid(Filename, 1, 1) & "$" & Mid(Filename, 3, Filename.Length)
                End If
            End If
            Dim rstr As String = System.IO.File.GetLastWriteTime(mfile)
            If ModDate Is Nothing Then
                RaiseEvent ShowModifiedInit(Devname, DWID, rstr, DWX)
            ElseIf ModDate.Length = 0 Then
                RaiseEvent ShowModifiedInit(Devname, DWID, rstr, DWX)
            Else
                RaiseEvent ShowModified(Devname, DWID, rstr, DWX)
            End If
            Exit Sub
        Catch ex As Exception
            RaiseEvent ShowModified(Devname, DWID, "ERROR:" & ex.Message, DWX)
        End Try
    End Sub

End Class
