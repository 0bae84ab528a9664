Namespace OPCUA.Server
    ''' <summary>
    ''' Server-specific extension of the application configuration (element "LandadorServerConfiguration"); the
    ''' default instance is used when the configuration file has none.
    ''' </summary>
    Public Class LandadorServerConfiguration
        Public Sub New()
        End Sub
    End Class
End Namespace
