''' <summary>
''' Holds a pair of paths, one old and one new.
''' </summary>
Friend Class Changing
    Property OldPath As String
    Property NewPath As String
End Class
