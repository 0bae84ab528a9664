' WCF duplex contract between a client and the hosted application. A session is required: Connect
' opens it and is the only request-reply call, and Disconnect closes it. Every other call is
' one-way, so settings, start state and log lines can come back only through the callback
' interface.
Imports System.ServiceModel
Imports Landador.McLog

Namespace Communication

    <ServiceContract([Namespace]:="http://Landador.Communication", SessionMode:=SessionMode.Required, CallbackContract:=GetType(IServiceChannelCallback))> _
    Public Interface IServiceChannel

        <OperationContract(IsOneWay:=False, IsInitiating:=True)> _
        Sub Connect()

        <OperationContract(IsOneWay:=True, IsTerminating:=True)> _
        Sub Disconnect()


        ''' <summary>
        ''' Marked non-initiating, so it is refused until Connect has opened the session. Being
        ''' one-way, any answer has to come through the callback.
        ''' </summary>
        <OperationContract(IsOneWay:=True, IsInitiating:=False)> _
        Sub GetSettings()


        <OperationContract(IsOneWay:=True, IsTerminating:=False)> _
        Sub SetSettings(ByVal serviceSetting As ServiceSettings)


        <OperationContract(IsOneWay:=True, IsTerminating:=False)> _
        Sub StartApplication()


        <OperationContract(IsOneWay:=True, IsTerminating:=False)> _
        Sub StopApplication()


        <OperationContract(IsOneWay:=True, IsTerminating:=False)> _
        Sub RefreshApplication()


        <OperationContract(IsOneWay:=True, IsTerminating:=False)> _
        Sub SetAppSettings(ByVal impLog As Landador.McLog.ImpostazioniLog)

    End Interface

    Public Interface IServiceChannelCallback

        <OperationContract(IsOneWay:=True)> _
        Sub ShutdownRequest()


        <OperationContract(IsOneWay:=True)> _
        Sub ApplicationStatusChange(ByVal isStarted As Boolean, ByVal impLog As ImpostazioniLog)


        <OperationContract(IsOneWay:=True)> _
        Sub SendSettings(ByVal serviceSetting As ServiceSettings)


        <OperationContract(IsOneWay:=True)> _
        Sub SendLog(ByVal str As String, ByVal tipo As McLog.TipoLog)

    End Interface

End Namespace
