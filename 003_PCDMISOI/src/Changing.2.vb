''' <summary>
''' Holds a pair of path strings, an old one and a new one.
''' </summary>
Class Changing
    Property OldPath As String
    Property NewPath As String

End Class
