Imports System.IO
''' <summary>
''' Runs a copy job as frmNewCopy saves it: one line per file or folder,
''' "FILE=source TAB device TAB remote file name TAB replace TAB create directory TAB execute TAB".
''' A source ending in "\" is a folder, created on the device when "create directory" is Yes; a
''' file is copied to \\device\X$\path (the path itself on this machine), over an existing file
''' only when "replace" is Yes, and started there afterwards when "execute" is Yes. Progress goes
''' out as Statusmsg, the task state as threadStatus.
''' </summary>
Public Class W32FileCopy

    Public Event threadStatus(ByVal s As Integer, ByVal taskid As Integer)
    Public Event Statusmsg(ByVal s As String, ByVal taskid As Integer)

    ''' <summary>
    ''' Returns the number of lines that failed.
    ''' </summary>
    Public Function CopyFiles(ByVal JobFile As String, ByVal taskid As Integer) As Integer
        Dim errors As Integer = 0
        Dim line As String
        Dim reader As StreamReader

        RaiseEvent threadStatus(GLobals.TaskStatuses.running, taskid)
        Try
            reader = New StreamReader(JobFile)
        Catch ex As Exception
            RaiseEvent Statusmsg("Unable to read copy job " & JobFile & ". " & ex.Message, taskid)
            RaiseEvent threadStatus(GLobals.TaskStatuses.finished, taskid)
            Return 1
        End Try

        line = reader.ReadLine
        While line IsNot Nothing
            If GLobals.GetTaskStatus(taskid) = GLobals.TaskStatuses.terminating Then
                reader.Close()
                RaiseEvent Statusmsg("Copy job stopped.", taskid)
                RaiseEvent threadStatus(GLobals.TaskStatuses.terminated, taskid)
                Return errors
            End If
            If InStr(line.ToUpper, "FILE=") = 1 Then
                Dim f() As String = Mid(line, 6).Split(ControlChars.Tab)
                If f.Length >= 5 Then
                    If Not CopyOne(f, taskid) Then errors = errors + 1
                End If
            End If
            line = reader.ReadLine
        End While
        reader.Close()
        RaiseEvent Statusmsg("Copy job finished. " & errors.ToString & " error(s).", taskid)
        RaiseEvent threadStatus(GLobals.TaskStatuses.finished, taskid)
        Return errors
    End Function

    Private Function CopyOne(ByVal f() As String, ByVal taskid As Integer) As Boolean
        Dim source As String = f(0)
        Dim dev As String = f(1)
        Dim dest As String = DevicePath(dev, f(2))
        Dim replace As Boolean = (f(3).ToUpper = "YES")
        Dim createdir As Boolean = (f(4).ToUpper = "YES")
        Dim execute As Boolean = (f.Length > 5 AndAlso f(5).ToUpper = "YES")
        Try
            If Mid(source, source.Length, 1) = "\" Then
                If createdir Then
                    Directory.CreateDirectory(dest)
                    RaiseEvent Statusmsg("Directory " & dest & " created on " & dev, taskid)
                End If
                Return True
            End If
            If File.Exists(dest) And Not replace Then
                RaiseEvent Statusmsg(dest & " exists on " & dev & ", not replaced.", taskid)
                Return True
            End If
            File.Copy(source, dest, True)
            RaiseEvent Statusmsg("Copied " & source & " to " & dest, taskid)
            If execute Then
                Dim wp As New WProcessLocal
                RaiseEvent Statusmsg(wp.StartProcess(dev, f(2), ""), taskid)
            End If
            Return True
        Catch ex As Exception
            RaiseEvent Statusmsg("Error copying " & source & " to " & dest & ". " & ex.Message, taskid)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' "C:\dir\a.txt" on device PC1 is "\\PC1\C$\dir\a.txt"; a UNC name or a path on this
    ''' machine stays as given.
    ''' </summary>
    Private Function DevicePath(ByVal dev As String, ByVal p As String) As String
        If InStr(p, "\\") = 1 Then Return p
        If WProcessLocal.IsThisMachine(dev) Then Return p
        If Mid(p, 2, 1) = ":" Then Return "\\" & dev & "\" & Mid(p, 1, 1) & "$" & Mid(p, 3)
        Return "\\" & dev & "\" & p
    End Function
End Class
