Imports System.DirectoryServices

Public Class frmNewShare

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The device the share is created on.
    ''' </summary>
    Public DeviceName As String = String.Empty

    Private Function DevName() As String
        Dim d As String = DeviceName
        If d Is Nothing Then Return String.Empty
        If d.StartsWith("\\") Then d = Mid(d, 3)
        Return d
    End Function

    Private Sub frmNewShare_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "New Share on " & DevName()
    End Sub

    ''' <summary>
    ''' The folder is picked from the device's drive shares (frmNewShareBrow), which give
    ''' "\\device\C$\dir"; the share needs the device's own path, "C:\dir".
    ''' </summary>
    Private Sub bbrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bbrowse.Click
        GLobals.FileStartDev = DevName()
        GLobals.FileSelPath = String.Empty
        Dim f As New frmNewShareBrow
        If f.ShowDialog(Me) = DialogResult.OK Then
            If GLobals.FileSelPath.Length > 0 Then tbpath.Text = frmInstallService.ToLocalPath(GLobals.FileSelPath)
        End If
    End Sub

    Private Sub rballow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rballow.CheckedChanged
        nusers.Enabled = rballow.Checked
    End Sub

    ''' <summary>
    ''' Creates the share through the ADSI WinNT provider, whose LanmanServer children are the
    ''' shares (as W32Shares removes them).
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim sname As String = tbname.Text.Trim
        Dim spath As String = tbpath.Text.Trim
        If sname.Length = 0 Or spath.Length = 0 Then
            MsgBox("Please enter the share name and the folder to share")
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim server As New DirectoryEntry("WinNT://" & DevName() & "/LanmanServer")
            Dim share As DirectoryEntry = server.Children.Add(sname, "FileShare")
            share.Properties("Path").Value = spath
            If tbcomment.Text.Length > 0 Then share.Properties("Description").Value = tbcomment.Text
            If rballow.Checked Then
                share.Properties("MaxUserCount").Value = CInt(nusers.Value)
            Else
                share.Properties("MaxUserCount").Value = -1
            End If
            share.CommitChanges()
            ZAddtoChangelog("Share " & sname & " (" & spath & ") created on " & DevName())
            Me.Cursor = Cursors.Default
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ZAddtolog("Error creating share " & sname & " on " & DevName() & ". " & ex.Message)
            MsgBox("Error creating share " & sname & " on " & DevName() & ". " & ex.Message)
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
