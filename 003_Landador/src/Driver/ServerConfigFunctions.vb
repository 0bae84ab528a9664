' Builds the OPC UA server configuration from a ServerConfig and manages the operating-system side
' of exposing it: the HTTPS URL reservation and firewall port access. GetServerConfiguration
' copies the numeric limits across, takes its endpoints from GetBaseAddresses, and turns the
' enabled security and authentication flags into policy lists. The reservation routines share one
' module field that caches the currently reserved URL. The field starts as the marker "NO_CHECK",
' so GetReservation queries the system only on first use. UpdateReservation, DeleteReservation and
' SetFirewallAccessPorts change system state only when the process runs as administrator;
' otherwise they do nothing or return the current ports.
Imports System.Security.Cryptography.X509Certificates

Imports System.Security.Principal

Imports Landador.McLog
Imports Landador.HttpApi
Imports Landador.OPCUA.Server
Imports Landador.OPCUA.Utility
Imports Landador.Utils
Imports Landador.Risorse
Imports Landador.Extensions

Namespace Driver
Friend Module ServerConfigFunctions

    ''' <summary>
    ''' Cache of the reserved HTTPS URL: "NO_CHECK" means the system has not been read yet, and an
    ''' empty string means no reservation was found or it was deleted.
    ''' </summary>
    Dim mCurrentHttpReservation As String = "NO_CHECK"

    ''' <summary>
    ''' Numeric limits map one-to-one from ServerConfig. A security or user-token policy is appended
    ''' only when its flag is set, so with every flag false no policy is added.
    ''' </summary>
    Public Function GetServerConfiguration(sc As ServerConfig) As Opc.Ua.ServerConfiguration
        Dim cfg As New Opc.Ua.ServerConfiguration()
        cfg.BaseAddresses = GetBaseAddresses(sc)

        cfg.DiagnosticsEnabled = sc.DiagnosticsEnabled

        cfg.MaxSessionCount = sc.MaxSessionCount
        cfg.MinSessionTimeout = sc.MinSessionTimeout
        cfg.MaxSessionTimeout = sc.MaxSessionTimeout
        cfg.MaxBrowseContinuationPoints = sc.MaxBrowseContinuationPoints
        cfg.MaxQueryContinuationPoints = sc.MaxQueryContinuationPoints
        cfg.MaxHistoryContinuationPoints = sc.MaxHistoryContinuationPoints
        cfg.MaxRequestAge = sc.MaxRequestAge 'Elimina warning "Expired Timestamp"
        cfg.MinPublishingInterval = sc.MinPublishingInterval
        cfg.MaxPublishingInterval = sc.MaxPublishingInterval
        cfg.PublishingResolution = sc.PublishingResolution
        cfg.MaxSubscriptionLifetime = sc.MaxSubscriptionLifetime
        cfg.MaxMessageQueueSize = sc.MaxMessageQueueSize
        cfg.MaxNotificationQueueSize = sc.MaxNotificationQueueSize
        cfg.MaxNotificationsPerPublish = sc.MaxNotificationsPerPublish
        cfg.MinMetadataSamplingInterval = sc.MinMetadataSamplingInterval
        cfg.MaxRegistrationInterval = sc.MaxRegistrationInterval
        cfg.MaxSubscriptionCount = sc.MaxSubscriptionCount

        ' Each group is built from a start, an increment and a count of rates in milliseconds. For
        ' example, (100, 100, 4) offers 100, 200, 300 and 400, and (5, 5, 20) offers 5 through 100
        ' in steps of 5.
        cfg.AvailableSamplingRates = New Opc.Ua.SamplingRateGroupCollection()

        With cfg.AvailableSamplingRates
            'per ogni doppio: monitored item aggiunti/sec, 
            .Add(New Opc.Ua.SamplingRateGroup(5, 5, 20)) '20 tag fortissimo
            .Add(New Opc.Ua.SamplingRateGroup(100, 100, 4)) '20 tag forte
            .Add(New Opc.Ua.SamplingRateGroup(500, 250, 2))  '20 tag debole
            .Add(New Opc.Ua.SamplingRateGroup(1000, 500, 20))  '30 tag fortissimo
        End With

        ' Sign and SignAndEncrypt each register the same three policy URIs. With both enabled and
        ' None also on, the server exposes seven security policies.
        With cfg.SecurityPolicies
            If sc.SecurityModeNoneEnabled Then
                'modeNone
                .Add(New Opc.Ua.ServerSecurityPolicy() With {
                    .SecurityMode = Opc.Ua.MessageSecurityMode.None,
                    .SecurityPolicyUri = Opc.Ua.SecurityPolicies.None
                })
            End If

            If sc.SecurityModeSignEnabled Then
                'modeSign
                .Add(New Opc.Ua.ServerSecurityPolicy() With {
                    .SecurityMode = Opc.Ua.MessageSecurityMode.Sign,
                    .SecurityPolicyUri = Opc.Ua.SecurityPolicies.Basic256Sha256
                })
                .Add(New Opc.Ua.ServerSecurityPolicy() With {
                    .SecurityMode = Opc.Ua.MessageSecurityMode.Sign,
                    .SecurityPolicyUri = Opc.Ua.SecurityPolicies.Aes128_Sha256_RsaOaep
                })
                .Add(New Opc.Ua.ServerSecurityPolicy() With {
                    .SecurityMode = Opc.Ua.MessageSecurityMode.Sign,
                    .SecurityPolicyUri = Opc.Ua.SecurityPolicies.Aes256_Sha256_RsaPss
                })
            End If

            If sc.SecurityModeSignAndEncryptEnabled Then
                'modeSignAndEncrypt
                .Add(New Opc.Ua.ServerSecurityPolicy() With {
                    .SecurityMode = Opc.Ua.MessageSecurityMode.SignAndEncrypt,
                    .SecurityPolicyUri = Opc.Ua.SecurityPolicies.Basic256Sha256
                })
                .Add(New Opc.Ua.ServerSecurityPolicy() With {
                    .SecurityMode = Opc.Ua.MessageSecurityMode.SignAndEncrypt,
                    .SecurityPolicyUri = Opc.Ua.SecurityPolicies.Aes128_Sha256_RsaOaep
                })
                .Add(New Opc.Ua.ServerSecurityPolicy() With {
                    .SecurityMode = Opc.Ua.MessageSecurityMode.SignAndEncrypt,
                    .SecurityPolicyUri = Opc.Ua.SecurityPolicies.Aes256_Sha256_RsaPss
                })
            End If
        End With

        With cfg.UserTokenPolicies


            ' POL is reused across branches, but each branch creates a fresh instance before
            ' adding it, so every entry is a distinct object.
            Dim POL As Opc.Ua.UserTokenPolicy
            If sc.AuthenticationAnonymousEnabled Then
                'anonymous
                POL = New Opc.Ua.UserTokenPolicy() With {
                    .TokenType = Opc.Ua.UserTokenType.Anonymous
                }
                .Add(POL)
            End If
            If sc.AuthenticationUserNameEnabled Then
                'UserName
                POL = New Opc.Ua.UserTokenPolicy() With {
                    .TokenType = Opc.Ua.UserTokenType.UserName
                }
                .Add(POL)
            End If
            If sc.AuthenticationCertificateEnabled Then
                'Certificate
                POL = New Opc.Ua.UserTokenPolicy() With {
                    .TokenType = Opc.Ua.UserTokenType.Certificate
                }
                .Add(POL)
            End If
        End With

        Return cfg
    End Function

    Public Function GetBaseAddresses(sc As ServerConfig) As Opc.Ua.StringCollection
        Dim baseAddresses As Opc.Ua.StringCollection = New Opc.Ua.StringCollection()

        Dim address As String
        ' define the supported base addresses.
        If sc.TcpEnable Then
            address = "opc.tcp://localhost:" & sc.TcpPort.ToString() & "/Landador/ModbusSlave"
            baseAddresses.Add(address)
        End If

        If sc.HttpsEnable Then
            address = "https://localhost:" & sc.HttpsPort.ToString() & "/Landador/ModbusSlave"
            baseAddresses.Add(address)
        End If

        Return baseAddresses
    End Function

#Region "http reservation"

    ''' <summary>
    ''' Returns the first system URL reservation whose URL contains the fragment. Matching is by
    ''' substring, not equality, so any port or host prefix is accepted. Returns Nothing when none
    ''' matches.
    ''' </summary>
    Private Function findReservation(endTest As String) As UrlReservation
        For Each ur In UrlReservation.GetAll()
            If ur.Url.Contains(endTest) Then Return ur
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Recreates the HTTPS reservation from scratch. It first removes any reservation for the path,
    ''' so a changed port leaves no stale URL behind. It then reserves the new URL for the Users and
    ''' Administrators groups; a failure on one group is logged and does not prevent trying the
    ''' other.
    ''' </summary>
    Public Sub UpdateReservation(log As Log, sc As ServerConfig)
        If Not UserUtils.IsAdministrator Then Exit Sub

        'nb server non attivo quindi qui posso farlo senza problemi!
        DeleteReservation()

        Dim httpsUrl As String = "/Landador/ModbusSlave/"

        If sc.HttpsEnable Then
            httpsUrl = "https://+:" & sc.HttpsPort.ToString() & httpsUrl
            Dim urlHttpsReservation = New UrlReservation(httpsUrl)
            Try
                urlHttpsReservation.AddUser("Users")
            Catch ex As Exception
                log.WriteError(TestiOpcUa.ServerConfigurationError.FormatWith("Users"), True)
            End Try
            Try
                urlHttpsReservation.AddUser("Administrators")
            Catch ex As Exception
                log.WriteError(TestiOpcUa.ServerConfigurationError.FormatWith("Administrators"), True)
            End Try
            ' Create runs only if at least one group was added. If both groups failed, the cache
            ' keeps whatever DeleteReservation left in it.
            If urlHttpsReservation.Users.Count > 0 Then
                urlHttpsReservation.Create()
                mCurrentHttpReservation = httpsUrl
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the first call queries the system. Later calls return the cache, which
    ''' UpdateReservation and DeleteReservation keep in step.
    ''' </summary>
    Public Function GetReservation() As String
        If mCurrentHttpReservation = "NO_CHECK" Then
            mCurrentHttpReservation = String.Empty
            Dim ur = findReservation("/Landador/ModbusSlave/")
            If ur IsNot Nothing Then mCurrentHttpReservation = ur.Url
        End If
        Return mCurrentHttpReservation
    End Function

    ''' <summary>
    ''' For a non-administrator this does nothing. The cache is cleared only when a matching
    ''' reservation was actually found and deleted.
    ''' </summary>
    Public Sub DeleteReservation()
        If Not UserUtils.IsAdministrator Then Exit Sub

        Dim ur = findReservation("/Landador/ModbusSlave/")
        If ur IsNot Nothing Then
            ur.Delete()
            mCurrentHttpReservation = String.Empty
        End If
    End Sub
#End Region

#Region "FirewallTcp"

    ''' <summary>
    ''' Reads the ports currently opened in the firewall for this application's path.
    ''' </summary>
    Public Function GetFirewallAccessPorts() As List(Of Integer)
        Return OPCUA.Utility.ConfigUtils.GetFirewallAccess(Landador.Configurazione.App.Path)
    End Function

    ''' <summary>
    ''' A non-administrator gets the existing ports back unchanged. Otherwise all current rules are
    ''' removed first, and then the HTTPS port and then the TCP port are opened. For example, both
    ''' transports on 443 and 4840 return [443, 4840]. With both disabled, the result is empty and
    ''' no rule is added.
    ''' </summary>
    Public Function SetFirewallAccessPorts(sc As ServerConfig) As List(Of Integer)
        If Not UserUtils.IsAdministrator Then
            Return GetFirewallAccessPorts()
        End If

        ConfigUtils.RemoveFirewallAccess(GetFirewallAccessPorts())

        Dim ports = New List(Of Integer)()

        With sc
            If .HttpsEnable Then
                ports.Add(.HttpsPort)
            End If
            If .TcpEnable Then
                ports.Add(.TcpPort)
            End If
        End With

        If ports.Count > 0 Then
            ConfigUtils.SetFirewallAccess(Configurazione.App.Path, ports)
        End If
        Return ports
    End Function

    ''' <summary>
    ''' Unlike SetFirewallAccessPorts, this performs no administrator check before removing the
    ''' rules.
    ''' </summary>
    Public Sub RemoveFirewallAccessPorts()
        ConfigUtils.RemoveFirewallAccess(GetFirewallAccessPorts())
    End Sub

#End Region

End Module
End Namespace
