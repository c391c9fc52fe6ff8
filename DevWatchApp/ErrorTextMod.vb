Module ErrorTextMod

    Private Declare Function GetLastError Lib "Kernel32" () As Integer

    Private Declare Function FormatMessage Lib "Kernel32" Alias "FormatMessageA" (ByVal dwFlags As Integer, ByRef lpSource As Integer,
        ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As String, ByVal nSize As Integer,
        ByRef Arguments As Integer) As Integer
    Private Const FORMAT_MESSAGE_FROM_SYSTEM As Short = &H1000S

    Public Function ErrText(ByRef vlmessageid As Integer) As String
        Dim response As Integer
        Dim tmpstr As String
        Try
            If vlmessageid = 0 Then
                vlmessageid = GetLastError()
            End If


            tmpstr = Space(255)

            response = FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, 0,
                vlmessageid, 0, tmpstr, 255, 0)

            If response > 0 Then
                tmpstr = Left(tmpstr, response - 1)
            Else
                tmpstr = "Error code " & Str(vlmessageid)
            End If

            response = InStr(tmpstr, vbCr)

            If response > 0 Then
                tmpstr = Mid(tmpstr, 1, response - 1)
            End If
            Return tmpstr
        Catch ex As Exception
            Return "Error " & vlmessageid.ToString
        End Try
    End Function
End Module
