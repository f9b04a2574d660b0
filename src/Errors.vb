''' <summary>
''' Empty class with no members, holding no state or behavior.
''' </summary>
Public Class Errors
End Class
