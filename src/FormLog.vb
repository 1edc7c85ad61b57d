''' <summary>
''' Declares a class with no members, so it adds no behaviour here.
''' </summary>
Public Class FormLog

End Class
