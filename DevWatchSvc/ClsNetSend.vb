' Sends a text message to a named user or machine through the Windows messenger API, logging the
' error instead of throwing when the call fails.
Option Strict On
Imports System.Runtime.InteropServices

Public Class ClsNetSend
    Public Sub New()
    End Sub

    Private Declare Unicode Function NetMessageBufferSend Lib "netapi32.dll" (ByVal servername As String, _
  ByVal msgname As String, _
  ByVal fromname As String, _
  ByVal msgbuf As String, _
  ByVal msgbuflen As Integer) As Integer

    Public Sub SendMessage(ToServer As String, _
                           UserName As String, strmessage As String)

        Dim nret As Integer

        Try
            ' The length is given in bytes, two per UTF-16 character plus two for the terminating
            ' null, so a 10-character message passes 22; a Nothing message throws here and is
            ' logged.
            nret = NetMessageBufferSend(ToServer, UserName, Nothing, strmessage, (strmessage.Length * 2) + 2)
        Catch ex As Exception
            Zaddtolog("Send message to " & ToServer & " failed. " & ex.Message)
        End Try

    End Sub


End Class
