' Walks a folder one level per call for adding files. SearchDrive raises SearchSubDir for each
' subfolder, leaving descent to the listener, then raises Addfile for each file. Both loops stop
' as soon as GLobals.CancelAddFiles is set.
Option Strict Off
Option Explicit On

Imports System.IO

Public Class fileaddsubdirs


    Event Addfile(ByVal s As String)
    Event AddDir(ByVal d As String)
    Event GetSubDir(ByVal Path As String)
    Event SearchSubDir(ByVal filename As String)
    Event FError(ByVal Errormessage As String)
    Event FoundFile(ByVal FileName As String)

    Public StartingPath As String

    Dim Exclusions() As String

    Public Sub GetSubDirs(ByVal ThePath As String)

        Dim TheDir As String = ThePath
        Dim SubDirs() As String = Directory.GetDirectories(TheDir)
        Dim subdir As String

        For Each subdir In SubDirs
            RaiseEvent GetSubDir(subdir)

        Next

    End Sub

    Public Sub SearchDrive(ByVal Thepath As String)
        Dim FILELIST() As String
        Dim TheDir As String
        Dim FossilRecord As Integer
        Dim subdir As String
        Try
            TheDir = Thepath

            FossilRecord = 0


            Dim subdirs() As String = Directory.GetDirectories(TheDir)

            For Each subdir In subdirs
                Application.DoEvents()
                'instead of listing each sub directory of sub directory just raise the same event for it

                If GLobals.CancelAddFiles = True Then
                    Exit Sub
                End If

                ' All subfolders are raised before this level's files, so a listener that recurses
                ' from this event adds deeper files first.
                RaiseEvent SearchSubDir(subdir)
            Next

            FILELIST = Directory.GetFiles(TheDir, "*.*")


            For Each filtersstring As String In FILELIST
                If GLobals.CancelAddFiles = True Then
                    Exit Sub
                End If
                RaiseEvent Addfile(filtersstring)
                Application.DoEvents()

            Next
        Catch ex As Exception
            ' An exception, such as an unreadable folder, ends this level and reports only the
            ' exception text, without the path.
            RaiseEvent FError("ERROR " & ex.Message)
        End Try

    End Sub

End Class
