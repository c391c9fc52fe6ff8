''' <summary>
''' Wraps a modal fCancel dialog. StartCancelDlg sets GLobals.OkToClose, builds a fresh form and
''' blocks in ShowDialog, while the other methods close the form, report whether it is visible, and
''' update its two labels while shown.
''' </summary>
Public Class CancelClass
    Public Event Done()

    Dim f As New fCancel
    Dim canThread As Threading.Thread
    Public Sub StartCancelDlg()
        GLobals.OkToClose = True
        f = New fCancel
        f.ShowDialog()


    End Sub
    Public Sub SendCloseToDLG()
        f.Close()

    End Sub
    Public Function CheckIfUp() As Boolean

        Return f.Visible

    End Function
    Public Sub AddTxtToThread1(ByVal s As String)
        Try

            If f.Visible Then f.Label1.Text = s
        Catch ex As Exception

        End Try

    End Sub
    Public Sub AddTxtToThread2(ByRef s As String)
        Try

            If f.Visible Then f.Label2.Text = s
        Catch ex As Exception

        End Try
    End Sub
End Class
