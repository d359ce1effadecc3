''' <summary>
''' Plain data holder: a position, length, count and string identifier.
''' </summary>
Public Class DBHeader
    Property Pos As Integer
    Property Length As Integer
    Property Count As Integer
    Property Identifier As String
End Class
