Imports Landador.OPCUA.Server
Imports Opc.Ua

''' <summary>The server configuration as 003 builds it (ServerOPC.LoadConfiguration, GetServerConfiguration), made by hand.</summary>
Friend Module TestServer

    ''' <summary>
    ''' Builds the server configuration from the ServerConfig flags alone. Each enabled transport
    ''' adds one localhost base address carrying its port, so with TCP and HTTPS both off the
    ''' address list stays empty.
    ''' </summary>
    Public Function Config(sc As ServerConfig) As ApplicationConfiguration
        Dim cfg As New ServerConfiguration()
        If sc.TcpEnable Then cfg.BaseAddresses.Add("opc.tcp://localhost:" & sc.TcpPort & "/Landador/ModbusSlave")
        If sc.HttpsEnable Then cfg.BaseAddresses.Add("https://localhost:" & sc.HttpsPort & "/Landador/ModbusSlave")
        ' Only an enabled flag adds policies: None adds one policy, and sign-and-encrypt adds
        ' three, one per listed URI, all with the same mode.
        If sc.SecurityModeNoneEnabled Then cfg.SecurityPolicies.Add(New ServerSecurityPolicy With {.SecurityMode = MessageSecurityMode.None, .SecurityPolicyUri = SecurityPolicies.None})
        If sc.SecurityModeSignAndEncryptEnabled Then
            For Each uri In {SecurityPolicies.Basic256Sha256, SecurityPolicies.Aes128_Sha256_RsaOaep, SecurityPolicies.Aes256_Sha256_RsaPss}
                cfg.SecurityPolicies.Add(New ServerSecurityPolicy With {.SecurityMode = MessageSecurityMode.SignAndEncrypt, .SecurityPolicyUri = uri})
            Next
        End If
        ' Anonymous is the only user token configured here; with its flag off, no token policy is
        ' added.
        If sc.AuthenticationAnonymousEnabled Then cfg.UserTokenPolicies.Add(New UserTokenPolicy With {.TokenType = UserTokenType.Anonymous})
        ' The ApplicationUri embeds the host name from Opc.Ua.Utils.GetHostName, so it differs
        ' from machine to machine.
        Dim app As New ApplicationConfiguration With {.ApplicationType = ApplicationType.Server, .ApplicationName = "Landador OPC Server UA Modbus Slave",
            .ApplicationUri = "urn:" & Opc.Ua.Utils.GetHostName() & ":LandadorOPCServerUAModbusSlave", .ServerConfiguration = cfg}
        ' Called last, once ServerConfiguration is attached, so FixupAppConfig receives the
        ' complete configuration.
        Global.Landador.OPCUA.Configuration.ApplicationInstance.FixupAppConfig(app)
        Return app
    End Function

    Public Function NewServer() As LandadorServer
        Return New LandadorServer("Landador", "OPC Server UA Modbus Slave", "http://www.vendor.example", "."c)
    End Function

    ''' <summary>
    ''' Wait blocks until StartAsync finishes, so the server is started, or its failure is thrown,
    ''' before the caller gets it.
    ''' </summary>
    Public Function Start(cfg As ApplicationConfiguration) As LandadorServer
        Dim server = NewServer()
        server.StartAsync(cfg).Wait()
        Return server
    End Function

End Module
