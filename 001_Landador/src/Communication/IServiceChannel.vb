' Defines a WCF duplex contract that requires a session. The client must open the session with
' Connect, which is the only two-way operation. Disconnect ends the session. Every other operation
' is one-way, so anything the service sends back reaches the client only through
' IServiceChannelCallback.
Imports System.ServiceModel
Imports Landador.McLog

Namespace Communication
<ServiceContract([Namespace]:="http://Landador.Communication", _
                    SessionMode:=SessionMode.Required, _
                    CallbackContract:=GetType(IServiceChannelCallback))>
Public Interface IServiceChannel

    <OperationContract(IsOneWay:=False, _
                                IsInitiating:=True)>
    Sub Connect()

    <OperationContract(IsOneWay:=True, _
                                IsTerminating:=True)>
    Sub Disconnect()

    ''' <summary>
    ''' Because IsInitiating is False, this cannot be the first call on a channel; Connect must have
    ''' opened the session first.
    ''' </summary>
    <OperationContract(IsOneWay:=True, _
                                IsInitiating:=False)>
    Sub GetSettings()

    <OperationContract(IsOneWay:=True, _
                                IsTerminating:=False)>
    Sub SetSettings(ByVal serviceSetting As ServiceSettings)

    <OperationContract(IsOneWay:=True, _
                                    IsTerminating:=False)>
    Sub StartApplication()
    <OperationContract(IsOneWay:=True, _
                                    IsTerminating:=False)>
    Sub StopApplication()
    <OperationContract(IsOneWay:=True, _
                                    IsTerminating:=False)>
    Sub RefreshApplication()
    <OperationContract(IsOneWay:=True, _
                                    IsTerminating:=False)>
    Sub SetAppSettings(ByVal impLog As ImpostazioniLog)
End Interface

''' <summary>
''' The client implements this interface, and the service invokes these one-way methods on the
''' session's callback channel.
''' </summary>
Public Interface IServiceChannelCallback

    <OperationContract(IsOneWay:=True)>
    Sub ShutdownRequest()
    <OperationContract(IsOneWay:=True)>
    Sub ApplicationStatusChange(ByVal isStarted As Boolean, _
                                ByVal impLog As ImpostazioniLog)
    <OperationContract(IsOneWay:=True)>
    Sub SendSettings(ByVal serviceSetting As ServiceSettings)
    <OperationContract(IsOneWay:=True)>
    Sub SendLog(ByVal str As String, ByVal tipo As TipoLog)

End Interface

End Namespace
