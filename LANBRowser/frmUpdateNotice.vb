''' <summary>
''' Shows the readme text for a recent update and then removes it. On load, every LBUpdate*.txt in
''' the tmp folder under DefDir is appended to TextBox1, each one wrapped in begin and end banners.
''' On closing, the same files are deleted, so the notice is not shown again for them. Load errors
''' are written to the log with ZAddtolog, while delete errors are ignored.
''' </summary>
Public Class frmUpdateNotice

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub frmUpdateNotice_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' DefDir is joined directly to "tmp", so it must already end with a path separator.
            Dim Tdir As String = DefDir & "tmp"
            Dim names() As String
            Dim nm As String
            names = IO.Directory.GetFiles(Tdir, "LBUpdate*.txt")
            ' Any failure ends the loop silently, so a locked file is left in place and the form
            ' still closes.
            For Each nm In names
                IO.File.Delete(nm)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmUpdateNotice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Tdir As String = DefDir & "tmp"
        Dim names() As String
        Dim nm As String
        Try
            names = IO.Directory.GetFiles(Tdir, "LBUpdate*.txt")
            ' The box is cleared once, before the loop, so that each file's text is added after
            ' the one before it.
            TextBox1.Text = ""
            For Each nm In names
                LoadFile(nm)
            Next
        Catch ex As Exception
            ZAddtolog("Error loading readme file for the recent update.  The error was " & ex.Message & ".  Browse to the [LANBrowser\tmp\] folder to view the readme files.")
        End Try
    End Sub


    ''' <summary>
    ''' Adds one file to TextBox1. For example, a file holding the lines "A" and "B" produces the
    ''' UPDATE banner, then a CRLF before each of A and B, then the END banner.
    ''' </summary>
    Private Sub LoadFile(ByVal fname As String)
        Try
            Dim line As String
            Using dstream As New IO.StreamReader(fname)
            line = dstream.ReadLine
            TextBox1.Text &= "*********** UPDATE *************" & vbCrLf
            ' ReadLine returns Nothing only at the end of the stream, so blank lines inside the
            ' file are kept.
            While Not line Is Nothing
                TextBox1.Text &= vbCrLf & line
                line = dstream.ReadLine
            End While
            dstream.Close()
            End Using
            TextBox1.Text &= vbCrLf & "******** END OF UPDATE *********" & vbCrLf
        Catch ex As Exception
            ZAddtolog("Error loading readme file " & fname & ".   The error was " & ex.Message & ".  Browse to the [LANBrowser\tmp\] folder to view the readme files.")
        End Try

    End Sub
End Class
