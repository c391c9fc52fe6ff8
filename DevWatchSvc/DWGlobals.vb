''' <summary>
''' Module holding one shared public string, ThisMachine, readable project-wide.
''' </summary>
Module DWGlobals
    Public ThisMachine As String

End Module
