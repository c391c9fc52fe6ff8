' Lets the service run code under another Windows account. A user name, domain and password are
' logged on interactively, the token is duplicated at impersonation level 2, and
' WindowsIdentity.Impersonate switches the thread, with the resulting context kept in the module
' field impersonationContext. ImpersonateUser and impersonateValidUser are two variants of that
' sequence; the latter first reverts any current impersonation and uses the ANSI LogonUserA.
' undoImpersonation must follow a successful call to return to the service's own identity. Both
' variants close their token handles before returning.
Imports System.Runtime.InteropServices
Imports System.Security.Principal

Module modImpers

    ' ----------------------------------------- API declarations

    Private Declare Auto Function LogonUser Lib "advapi32.dll" Alias "LogonUser" ( _
     ByVal lpszUsername As [String], _
       ByVal lpszDomain As [String], _
       ByVal lpszPassword As [String], _
       ByVal dwLogonType As Int32, _
       ByVal dwLogonProvider As Int32, _
       ByRef phToken As IntPtr) As Integer

    Declare Function LogonUserA Lib "advapi32.dll" ( _
         ByVal lpszUsername As [String], _
           ByVal lpszDomain As [String], _
           ByVal lpszPassword As [String], _
           ByVal dwLogonType As Integer, _
           ByVal dwLogonProvider As Integer, _
           ByRef phToken As IntPtr) As Integer

    Declare Auto Function DuplicateToken Lib "advapi32.dll" ( _
        ByVal ExistingTokenHandle As IntPtr, _
        ByVal ImpersonationLevel As Integer, _
        ByRef DuplicateTokenHandle As IntPtr) As Integer


    Declare Auto Function RevertToSelf Lib "advapi32.dll" () As Long

    Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal handle As IntPtr) As Long

    Private LOGON32_PROVIDER_DEFAULT As Integer = 0
    Private LOGON32_LOGON_INTERACTIVE As Integer = 2
    Private LOGON32_LOGON_BATCH As Integer = 4

    ''' <summary>
    ''' Logs on interactively, duplicates the token at level 2 and starts impersonating. Returns
    ''' True only when a context was obtained, and keeps that context in impersonationContext.
    ''' Errors are rethrown wrapped with the full exception text.
    ''' </summary>
    Function ImpersonateUser(ByVal userName As String, ByVal domain As String, ByVal password As String) As Boolean
        Dim returnValue As Integer
        Dim tokenHandle As IntPtr = 0
        Dim dupeTokenHandle As IntPtr = 0

        Try
            Err.Clear()

            ' The Auto declaration selects the Unicode LogonUser; a zero return means the logon
            ' failed, and the function returns False without throwing.
            returnValue = LogonUser(userName, domain, password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, tokenHandle)

            If 0 <> returnValue Then
                ' Level 2 is SecurityImpersonation, which lets WindowsIdentity impersonate the
                ' user on this thread.
                returnValue = DuplicateToken(tokenHandle, 2, dupeTokenHandle)

                If 0 <> returnValue Then
                    Dim newId As New System.Security.Principal.WindowsIdentity(dupeTokenHandle)
                    impersonationContext = newId.Impersonate()

                    If impersonationContext Is Nothing Then
                        Return (False)
                    Else
                        Return (True)
                    End If

                Else
                    Return (False)
                End If
            Else
                Dim ret As Integer = Marshal.GetLastWin32Error()
                ret = 2
                Return (False)
            End If
        Catch ex As Exception
            Throw New Exception("Error Occured in ImpersonateUser() : " & ex.ToString())
        Finally
            ' Runs on every exit, including the Return statements and the rethrow, so neither
            ' token handle outlives the call.
            If Not dupeTokenHandle.Equals(IntPtr.Zero) Then
                CloseHandle(dupeTokenHandle)
            End If
            If Not tokenHandle.Equals(IntPtr.Zero) Then
                CloseHandle(tokenHandle)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Calls impersonateValidUser and, when it succeeds, undoes the impersonation straight away.
    ''' </summary>
    Public Sub Page_Load(ByVal s As Object, ByVal e As EventArgs)
        ' testing
        If impersonateValidUser("username", "domain", "password") = True Then
            ' Undo
            undoImpersonation()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Each successful call of either function replaces the context stored here, which
    ''' undoImpersonation later undoes.
    ''' </summary>
    Private impersonationContext As WindowsImpersonationContext

    Public Function impersonateValidUser(ByVal userName As String, ByVal domain As String, ByVal password As String) As Boolean
        Dim userToken As IntPtr = IntPtr.Zero
        Dim dupeToken As IntPtr = IntPtr.Zero

        impersonateValidUser = False
        ' RevertToSelf drops any impersonation already active on the thread, so the logon runs as
        ' the service account; if it returns zero, nothing else is attempted and the result stays
        ' False.
        If RevertToSelf() Then
            If LogonUserA(userName, domain, password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, userToken) <> 0 Then
                If DuplicateToken(userToken, 2, dupeToken) <> 0 Then
                    Dim impersonatedUser As New WindowsIdentity(dupeToken)
                    impersonationContext = impersonatedUser.Impersonate()
                    If Not impersonationContext Is Nothing Then
                        impersonateValidUser = True
                    End If
                End If
            End If
        End If
        ' Token handles are closed on every normal return path, whether the impersonation
        ' succeeded or not.
        If Not dupeToken.Equals(IntPtr.Zero) Then
            CloseHandle(dupeToken)
        End If
        If Not userToken.Equals(IntPtr.Zero) Then
            CloseHandle(userToken)
        End If
    End Function

    ''' <summary>
    ''' Only valid after ImpersonateUser or impersonateValidUser returned True. Before that,
    ''' impersonationContext is Nothing.
    ''' </summary>
    Public Sub undoImpersonation()
        impersonationContext.Undo()
    End Sub

End Module
