''' <summary>
''' Texts of the main window that the language files carry no entry for.
''' </summary>
Module LngOI

    ''' <summary>
    ''' Caption before the remaining run time read from the measuring software's execute dialog.
    ''' </summary>
    Public min_remain As String = "Time remaining"

End Module
