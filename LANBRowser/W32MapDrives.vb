''' <summary>
''' Declares mpr.dll entry points that show the Windows dialogs for connecting and disconnecting
''' network drives.
''' </summary>
Module W32MapDrives
    
    'APIs used for showing mapping dialogs:
    Public Declare Function WNetConnectionDialog Lib "mpr.dll" ( _
        ByVal hwnd As Integer, _
        ByVal dwType As Integer) As Integer

    ''' <summary>
    ''' Same parameters as the connect dialog: the owner window handle and the resource type,
    ''' returning a Win32 result code.
    ''' </summary>
    Public Declare Function WNetDisconnectDialog Lib "mpr.dll" ( _
       ByVal hwnd As Integer, _
       ByVal dwType As Integer) As Integer

End Module
