Namespace OPCUA.Server
    ''' <summary>
    ''' Settings of the OPC UA server as the user edits them (kept in the program's settings file by XML
    ''' serialization). A new instance holds working defaults: an opc.tcp endpoint on 30011, security None and
    ''' SignAndEncrypt, anonymous access.
    ''' </summary>
    Public Class ServerConfig
        Public Property HttpsEnable As Boolean = False
        Public Property HttpsPort As UShort = 30010
        Public Property TcpEnable As Boolean = True
        Public Property TcpPort As UShort = 30011
        Public Property DiagnosticsEnabled As Boolean = False
        Public Property MaxSessionCount As Integer = 100
        Public Property MinSessionTimeout As Integer = 10000
        Public Property MaxSessionTimeout As Integer = 3600000
        Public Property MaxBrowseContinuationPoints As Integer = 10
        Public Property MaxQueryContinuationPoints As Integer = 10
        Public Property MaxHistoryContinuationPoints As Integer = 100
        Public Property MaxRequestAge As Integer = 600000
        Public Property MinPublishingInterval As Integer = 100
        Public Property MaxPublishingInterval As Integer = 3600000
        Public Property PublishingResolution As Integer = 50
        Public Property MaxSubscriptionLifetime As Integer = 3600000
        Public Property MaxMessageQueueSize As Integer = 100
        Public Property MaxNotificationQueueSize As Integer = 100
        Public Property MaxNotificationsPerPublish As Integer = 1000
        Public Property MinMetadataSamplingInterval As Integer = 1000
        Public Property MaxRegistrationInterval As Integer = 30000
        Public Property MaxSubscriptionCount As Integer = 100
        Public Property AuthenticationAnonymousEnabled As Boolean = True
        Public Property AuthenticationUserNameEnabled As Boolean = False
        Public Property AuthenticationCertificateEnabled As Boolean = False
        Public Property DisableWriteWithAnonymous As Boolean = False
        Public Property EnableAccessToAllWindowsUsers As Boolean = False
        Public Property SecurityModeNoneEnabled As Boolean = True
        Public Property SecurityModeSignEnabled As Boolean = False
        Public Property SecurityModeSignAndEncryptEnabled As Boolean = True
        Public Property AutoAcceptUntrustedCertificates As Boolean = False
        ''' <summary>Server users (internal ones with a password, Windows accounts by caption).</summary>
        Public Property Users As New List(Of User)
        ''' <summary>Trace bits: 1 errors, 2 information, 4 stack trace, 8 service, 16 service detail, 32 operation,
        ''' 64 operation detail, 128 start/stop, 256 external system, 512 security.</summary>
        Public Property TraceMasks As Integer = 1
        Public Property DeleteTraceOnLoad As Boolean = True
    End Class
End Namespace
