' Progress dialog for a running task: it sets CancelUp on load, exposes its two labels, and every
' 100 ms copies TimerString and TimerString2 into them. Cancel clears CancelUp and returns Cancel,
' while closing waits until GLobals.OkToClose is True.
Option Strict Off
Imports LANBRowser.GLobals
Public Class fCancel

    Dim intimer As Boolean = False
    Public Label1 As System.Windows.Forms.Label
    Public Label2 As System.Windows.Forms.Label
    Private OldTimerString As String = ""
    Private OldTimerString2 As String = ""
    Private Sub fCancel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CancelUp = True

        Label1 = lbInfoLink1
        Label2 = lbInfoLink2

        Timer1.Interval = 100
        Timer1.Enabled = True

    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If intimer = True Then
            Exit Sub
        End If
        ' Blank strings are ignored, so a label keeps its last text, and it is only rewritten when
        ' the string changes.
        If Len(Trim$(TimerString)) > 0 Then
            If TimerString <> OldTimerString Then
                lbInfoLink1.Text = TimerString
                OldTimerString = TimerString
            End If
        End If

        If Len(Trim$(TimerString2)) > 0 Then
            If TimerString2 <> OldTimerString2 Then
                lbInfoLink2.Text = TimerString2
                OldTimerString2 = TimerString2
            End If
        End If

        intimer = False
    End Sub

    Private Sub BnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BnCancel.Click
        CancelUp = False
        DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub fCancel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Text = "closing.."

        ' Messages are pumped while waiting so the task can keep running; if OkToClose never turns
        ' True, the close never finishes.
        Do While GLobals.OkToClose = False
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Minimizing or restoring this dialog does the same to the main form; maximizing is not
    ''' mirrored.
    ''' </summary>
    Private Sub fCancel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If (Me.WindowState = FormWindowState.Minimized) Then
            LANBmain.MainForm.WindowState = FormWindowState.Minimized
        ElseIf (Me.WindowState = FormWindowState.Normal) Then
            LANBmain.MainForm.WindowState = FormWindowState.Normal
        End If
    End Sub

End Class
