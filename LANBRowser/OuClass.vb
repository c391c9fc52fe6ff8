''' <summary>
''' Declares a single String function with no statements, so calls return Nothing.
''' </summary>
Public Class OuClass

    Public Function dosomestuff() As String

    End Function

End Class
