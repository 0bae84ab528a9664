Imports Landador.Configurazione
Imports Landador.OPCUA.Server
Imports Opc.Ua

''' <summary>
''' OPC UA settings that hold the transport quotas and the server ports. Each is created with
''' defaults the first time it is read while unset.
''' </summary>
<System.Reflection.Obfuscation(Exclude:=True)> _
Public Class SettingsUA
  Inherits UserSettingsBase

  Private mTransportQuotas As TransportQuotas
  Public Property TransportQuotas() As TransportQuotas
    Get
      ' Assigning Nothing does not persist an empty value: the next read rebuilds these defaults.
      If (mTransportQuotas Is Nothing) Then
        mTransportQuotas = New TransportQuotas
        With mTransportQuotas
          .OperationTimeout = 600000                    '10 min
          .MaxStringLength = 1048576
          .MaxByteStringLength = 1048576
          .MaxArrayLength = 65535
          .MaxMessageSize = 4194304
          .MaxBufferSize = 65535
          .ChannelLifetime = 300000
          .SecurityTokenLifetime = 3600000
        End With
      End If
      Return mTransportQuotas
    End Get
    Set(ByVal value As TransportQuotas)
      mTransportQuotas = value
    End Set
  End Property


  Private mServerConfig As ServerConfig
  Public Property ServerConfig As ServerConfig
    Get
      ' Ports 30010 (HTTPS) and 30011 (TCP) are used only when no ServerConfig has been assigned.
      ' LandadorService uses this ServerConfig for the URL reservation and the firewall ports.
      If (mServerConfig Is Nothing) Then
        mServerConfig = New ServerConfig
        mServerConfig.HttpsPort = 30010
        mServerConfig.TcpPort = 30011
      End If
      Return mServerConfig
    End Get
    Set(value As ServerConfig)
      mServerConfig = value
    End Set
  End Property


  Public Shadows Shared Function Restore(ByVal file As String) As SettingsUA
    Return UserSettingsBase.Restore(Of SettingsUA)(file)
  End Function

  Public Shadows Shared Function Restore() As SettingsUA
    Return UserSettingsBase.Restore(Of SettingsUA)()
  End Function

  ''' <summary>
  ''' Both fallbacks use the parameterless constructor, so unlike ServiceSettings.RestoreOrEmpty the
  ''' empty instance is not given the file path.
  ''' </summary>
  Public Overloads Shared Function RestoreOrEmpty(ByVal file As String) As SettingsUA
    If (System.IO.File.Exists(file)) Then
      Try
        Return UserSettingsBase.Restore(Of SettingsUA)(file)
      Catch ex As Exception
        'Ripristino configurazione Vuota
        Return New SettingsUA()
      End Try
    Else
      Return New SettingsUA()
    End If
  End Function

  Public Sub New()
    MyBase.New
  End Sub

  Public Sub New(ByVal file As String)
    MyBase.New(file)
  End Sub

End Class
