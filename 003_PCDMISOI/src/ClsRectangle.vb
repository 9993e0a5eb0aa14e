''' <summary>
''' Class for size ,view and position of the picture(s)
''' </summary>
Public Class ClsRectangle
    ''' <summary>
    ''' Set/Get for size ,view and position of the picture(s)
    ''' </summary>
    Public Property Left As Integer

    ''' <summary>
    ''' Set/Get for size ,view and position of the picture(s)
    ''' </summary>
    Public Property Top As Integer

    ''' <summary>
    ''' Set/Get for size ,view and position of the picture(s)
    ''' </summary>
    Public Property Width As Integer

    ''' <summary>
    ''' Set/Get for size ,view and position of the picture(s)
    ''' </summary>
    Public Property Height As Integer
    ''' <summary>
    ''' Collect all Set/Get
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Fields are joined by "; " in declaration order, e.g. Left 10, Top 20, Width 300, Height
        ' 200 gives "10; 20; 300; 200".
        Return $"{Left}; {Top}; {Width}; {Height}"
    End Function
End Class
