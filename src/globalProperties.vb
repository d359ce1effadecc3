Friend Class globalProperties
    ''' <summary>
    ''' loglevel high limit for instance loging on html file
    ''' </summary>
    Public Property logSeverityFile As EventSeverity
    Public Sub New()
        logSeverityFile = EventSeverity.INFO
    End Sub
End Class
