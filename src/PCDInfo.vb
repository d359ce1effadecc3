''' <summary>
''' Holds identity text fields for a controller, each defaulting to empty text.
''' </summary>
Public Class PCDInfo
    Public Property SystemName As String = ""
    Public Property MAC As String = ""
    Public Property SerialNumber As String = ""
    Public Property Hardware As String = ""
    Public Property Firmware As String = ""
End Class
