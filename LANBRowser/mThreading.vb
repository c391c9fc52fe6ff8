' Shows a shared cancel dialog modally on its own thread, so the caller's thread stays free.
' Callers can pass text to it through TimerString and TimerString2, check whether the thread is
' running, or abort it.
Imports System.Threading
Module mThreading
    ' Use as a modal dialog (shows only descriptions)
    Dim canThread As Thread
    Dim f As New fCancel
    Public Sub StartCancelDlg()

        OkToClose = True
        canThread = New Thread(AddressOf Thread1)
        canThread.Start()

    End Sub
    Public Sub SendCloseToDLG()
        Try
            canThread.Abort()
        Catch ex As Exception
            ' if no thread is started
        End Try
    End Sub

    ''' <summary>
    ''' canThread is Nothing until StartCancelDlg runs, so calling this or either AddTxt method
    ''' earlier throws.
    ''' </summary>
    Public Function CheckIfUp() As Integer
        If canThread.ThreadState = System.Threading.ThreadState.Running Then
            Return 1
        Else
            Return 0
        End If
    End Function

    Public Sub AddTxtToThread1(ByVal s As String)


        If canThread.ThreadState = System.Threading.ThreadState.Running Then
            TimerString = s
        Else
            ZAddtolog("AdT1:Thread state is " & canThread.ThreadState.ToString)
            TimerString = s
        End If

    End Sub
    Public Sub AddTxtToThread2(ByRef s As String)

        If canThread.ThreadState = System.Threading.ThreadState.Running Then
            TimerString2 = s
        Else
            ZAddtolog("AdT2:Thread state is " & canThread.ThreadState.ToString)
            TimerString2 = s
        End If


    End Sub





    Public Sub Thread1()
        f.ShowDialog()

    End Sub


End Module
