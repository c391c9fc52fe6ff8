''' <summary>
''' Declares an empty internal class with no members or behaviour.
''' </summary>
Friend Class writetolog

End Class
