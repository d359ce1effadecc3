''' <summary>
''' Holds one integer, set once by the constructor and then only readable through RawValue.
''' </summary>
Public Class ClassRecord
    Private ReadOnly _RawVal As Integer
    Public ReadOnly Property RawValue As Integer
        Get
            Return _RawVal
        End Get
    End Property
    Public Sub New(ByVal iRaw As Integer)
        _RawVal = iRaw
    End Sub

End Class
