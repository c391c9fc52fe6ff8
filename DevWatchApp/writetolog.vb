''' <summary>
''' Declares an empty class with no members.
''' </summary>
Class writetolog
End Class
