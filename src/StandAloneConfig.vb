''' <summary>
''' Connection settings with defaults: Mode starts as Socket and SBusAddr as 0.
''' </summary>
Public Class StandAloneConfig

    Public Property IPAddr As String = "192.168.1.20"
    Public Property SBusAddr As Integer = 0
    Public Property SBusAutoStation As Boolean = False
    Public Property Mode As OnlineModes = OnlineModes.Socket

End Class
