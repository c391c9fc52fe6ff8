Option Strict Off
Option Explicit On
Module ErrorTextMod
    Private Declare Function GetLastError Lib "Kernel32" () As Integer
    Private Declare Function FormatMessage Lib "Kernel32" Alias "FormatMessageA" (ByVal dwFlags As Integer, ByRef lpSource As Integer, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As String, ByVal nSize As Integer, ByRef Arguments As Integer) As Integer
    Private Const FORMAT_MESSAGE_FROM_SYSTEM As Short = &H1000S

    ''' <summary>
    ''' Returns the first line of the system message text for a Win32 error code, or "Error code"
    ''' plus the number when none exists.
    ''' </summary>
    Public Function ErrText(ByRef vlmessageid As Integer) As String

        On Error Resume Next

        Dim vlSize As Integer
        Dim vlRetval As Integer
        Dim vlBuffer As String

        If vlmessageid = 0 Then
            vlmessageid = GetLastError()
        End If

        ' reserve string space for return value
        vlBuffer = Space(255)

        vlRetval = FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, 0, vlmessageid, 0, vlBuffer, 255, 0)

        ' if a message was returned then reduce length of string
        If vlRetval > 0 Then
            ' Drops the last character of the message; the cut at the first carriage return below
            ' removes the remaining line ending.
            vlBuffer = Left(vlBuffer, vlRetval - 1)
        Else
            ' No message could be returned
            vlBuffer = "Error code " & Str(vlmessageid)
        End If

        ' cut the message off at its first carriage return
        vlSize = InStr(vlBuffer, vbCr)
        If vlSize > 0 Then
            vlBuffer = Mid(vlBuffer, 1, vlSize - 1)
        End If

        ErrText = vlBuffer

    End Function
End Module
