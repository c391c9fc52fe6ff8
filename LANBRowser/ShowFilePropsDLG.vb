''' <summary>
''' Opens the Windows shell Properties sheet for the path in FilePath. ShowProperties fills a
''' SHELLEXECUTEINFO record with the "properties" verb and that path, then passes it to the ANSI
''' entry point of ShellExecuteEx. A failed call is reported in a message box built from the last
''' Win32 error code. FilePath has to be set before ShowProperties is called.
''' </summary>
Public Class ShowFilePropsDLG
    Public Event ShowData(ByVal S As String)
    Public FilePath As String
    Private Declare Function ShellExecuteEx Lib "shell32.dll" Alias "ShellExecuteExA" (ByRef LPinfo As SHELLEXECUTEINFO) As Boolean
    Const SEE_MASK_CLASSKEY As Integer = &H3
    Const SEE_MASK_CLASSNAME As Integer = &H1
    Const SEE_MASK_CONNECTNETDRV As Integer = &H80
    Const SEE_MASK_DOENVSUBST As Integer = &H200
    Const SEE_MASK_FLAG_DDEWAIT As Integer = &H100
    Const SEE_MASK_FLAG_NO_UI As Integer = &H400
    Const SEE_MASK_HOTKEY As Integer = &H20
    Const SEE_MASK_ICON As Integer = &H10
    Const SEE_MASK_IDLIST As Integer = &H4
    ''' <summary>
    ''' This value is used as fMask below; it asks ShellExecuteEx to resolve the verb through the
    ''' item's shell context menu, which is where the "properties" verb is found.
    ''' </summary>
    Const SEE_MASK_INVOKEIDLIST As Integer = &HC
    Const SEE_MASK_NOCLOSEPROCESS As Integer = &H40
    Private Structure SHELLEXECUTEINFO
        Dim cbSize As Integer
        Public fMask As Integer
        Dim hwnd As Integer
        Dim lpVerb As String
        Public lpFile As String
        Dim lpParameters As Integer
        Dim lpDirectory As Integer
        Dim nShow As Integer
        Dim hInstApp As Integer
        Dim lpIDList As Integer
        Dim lpClass As Integer
        Dim hkeyClass As Integer
        Dim dwHotKey As Integer
        Dim hIcon As Integer
        Dim hProcess As Integer
    End Structure

    Sub ShowProperties()
        Dim FN As String
        FN = FilePath
        Dim SEI As SHELLEXECUTEINFO
        Dim Verb As String
        Verb = "properties"
        With SEI
            ' The API reads cbSize to check the record's size before it uses any other field.
            .cbSize = Len(SEI)
            .dwHotKey = 0
            .fMask = SEE_MASK_INVOKEIDLIST
            .hIcon = 0
            .hInstApp = 0
            .hProcess = 0
            .lpClass = 0
            .lpDirectory = 0
            .lpIDList = 0
            .lpParameters = 0
            .lpVerb = Verb
            .nShow = 0
            .lpFile = FN
        End With
        Dim Retv As Boolean
        Retv = ShellExecuteEx(SEI)
        If Not Retv Then
            MsgBox("Error opening properties.  Reason:" + ErrText(Err.LastDllError))
        End If
    End Sub
End Class
