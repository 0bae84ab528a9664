Imports System.Threading.Tasks
Imports Landador.Risorse
Imports Landador.OPCUA.Utility
Imports Opc.Ua

Namespace OPCUA.Configuration
    ''' <summary>
    ''' The application's side of the OPC UA configuration: fixes a loaded configuration and keeps the application
    ''' instance certificate (ApplicationCertificate of the security configuration) in its store.
    ''' </summary>
    Public NotInheritable Class ApplicationInstance

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Makes a loaded configuration usable on this computer: base addresses written with "localhost" get the
        ''' host name, so the endpoints show an address that clients on other computers can reach.
        ''' </summary>
        Public Shared Sub FixupAppConfig(configuration As ApplicationConfiguration)
            Dim sc = configuration.ServerConfiguration
            If sc Is Nothing OrElse sc.BaseAddresses Is Nothing Then Return
            Dim host = Opc.Ua.Utils.GetHostName()
            For i = 0 To sc.BaseAddresses.Count - 1
                Dim u As Uri = Nothing
                If Uri.TryCreate(sc.BaseAddresses(i), UriKind.Absolute, u) AndAlso String.Equals(u.Host, "localhost", StringComparison.OrdinalIgnoreCase) Then
                    sc.BaseAddresses(i) = New UriBuilder(u) With {.Host = host}.Uri.ToString().TrimEnd("/"c)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Makes sure the application certificate exists, is valid now and has at least minimumKeySize bits;
        ''' otherwise a new one (lifeTimeInMonths long) replaces it. The task is already completed; it is faulted
        ''' when the configuration names no certificate or the store cannot be written.
        ''' </summary>
        Public Shared Function CheckApplicationInstanceCertificate(configuration As ApplicationConfiguration, silent As Boolean, minimumKeySize As UShort, lifeTimeInMonths As UShort) As Task
            Try
                Dim id = getIdentifier(configuration)
                ClientUtils.Logger.Trace(McLog.TipoLog.Informazioni, TestiOpcUa.CheckingAppInstCertificate, id.SubjectName)
                Dim certificate = id.Find()
                Dim now = DateTime.UtcNow
                If certificate Is Nothing OrElse certificate.KeySize < minimumKeySize OrElse certificate.NotBefore > now OrElse certificate.NotAfter <= now Then
                    create(id, Math.Max(minimumKeySize, CertificateFactory.DefaultKeySize), If(lifeTimeInMonths = 0US, CertificateFactory.DefaultLifeTime, lifeTimeInMonths))
                End If
                Return Task.FromResult(True)
            Catch ex As Exception
                Return Task.FromException(ex)
            End Try
        End Function

        ''' <summary>Removes the application certificate from its store (nothing happens when there is none).</summary>
        Public Shared Sub DeleteApplicationInstanceCertificate(configuration As ApplicationConfiguration)
            Dim id = getIdentifier(configuration)
            ClientUtils.Logger.Trace(McLog.TipoLog.Informazioni, TestiOpcUa.DeletingAppInstCertificate, id.SubjectName)
            id.Delete()
        End Sub

        ''' <summary>Puts a new application certificate into its store, replacing the old one.</summary>
        Public Shared Sub CreateApplicationInstanceCertificate(configuration As ApplicationConfiguration, keySize As UShort, lifeTimeInMonths As UShort)
            create(getIdentifier(configuration), keySize, lifeTimeInMonths)
        End Sub

        Private Shared Sub create(id As CertificateIdentifier, keySize As UShort, lifeTimeInMonths As UShort)
            ClientUtils.Logger.Trace(McLog.TipoLog.Informazioni, TestiOpcUa.CreatingAppInstCertificate, id.SubjectName)
            id.Create(keySize, lifeTimeInMonths)
            ClientUtils.Logger.Trace(McLog.TipoLog.Informazioni, TestiOpcUa.CertificateCreated, id.SubjectName)
        End Sub

        Private Shared Function getIdentifier(configuration As ApplicationConfiguration) As CertificateIdentifier
            Dim id = configuration.SecurityConfiguration?.ApplicationCertificate
            If id Is Nothing OrElse String.IsNullOrEmpty(id.SubjectName) OrElse String.IsNullOrEmpty(id.StorePath) Then
                Throw New ServiceResultException(StatusCodes.BadConfigurationError, TestiOpcUa.ConfigurationNotSpecifyCertificate)
            End If
            Return id
        End Function
    End Class
End Namespace
