''' <summary>
''' Holds display settings for a data grid and two graph Y axes, defaulting each axis range to 0
''' through 100 and the time-offset format to milliseconds.
''' </summary>
Public Class ViewConfig
    Property DataGridTimeOffset As Integer = 0
    Property DataGridTimeOffsetFormat As OffsetTimeFormat = OffsetTimeFormat.Milliseconds

    Property DataGridPCDTime As Integer = 0
    Property DataGridPC_Time As Integer = 1

    Property GraphY1Override As Integer = 0
    Property GraphY1Forced As Integer = 0
    Property GraphY1Min As Integer = 0
    Property GraphY1Max As Integer = 100

    Property GraphY2Override As Integer = 0
    Property GraphY2Forced As Integer = 0
    Property GraphY2Min As Integer = 0
    Property GraphY2Max As Integer = 100
End Class
