' Plain stand-in for the OPC UA SDK: application configuration kept in an XML file, security settings,
' endpoints and the application certificate (a record in the directory store: no keys, no X.509).
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading.Tasks
Imports System.Xml
Imports System.Xml.Serialization

Namespace Opc.Ua

    Public Enum ApplicationType
        Server = 0
        Client = 1
        ClientAndServer = 2
        DiscoveryServer = 3
    End Enum

    ''' <summary>Marker for the telemetry context the SDK passes around (no member is needed here).</summary>
    Public Interface ITelemetryContext
    End Interface

    Public Class ApplicationConfiguration
        Public Property ApplicationName As String
        Public Property ApplicationUri As String
        Public Property ProductUri As String
        Public Property ApplicationType As ApplicationType
        Public Property SecurityConfiguration As SecurityConfiguration
        Public Property TransportQuotas As TransportQuotas
        Public Property ServerConfiguration As ServerConfiguration
        Public Property TraceConfiguration As TraceConfiguration
        ''' <summary>Elements of the file that are not settings of this class (read by ParseExtension).</summary>
        <XmlAnyElement>
        Public Property Extensions As XmlElement()
        <XmlIgnore>
        Public ReadOnly Property CertificateValidator As New CertificateValidator()

        Public Sub SaveToFile(filePath As String)
            Dim folder = Path.GetDirectoryName(Path.GetFullPath(filePath))
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            ' The file is written with XmlSerializer, so its layout follows this stub's public
            ' properties. The SDK writes its configuration with a DataContractSerializer instead,
            ' so the XML of the two can differ.
            Using w = XmlWriter.Create(filePath, New XmlWriterSettings With {.Indent = True})
                Dim s As New XmlSerializer(Me.GetType())
                s.Serialize(w, Me)
            End Using
        End Sub

        ''' <summary>Reads a configuration saved by SaveToFile. The work is done at once: the task returned is already completed.</summary>
        Public Shared Function LoadAsync(file As FileInfo, applicationType As ApplicationType, systemType As Type, applyTraceSettings As Boolean,
                                         certificatePasswordProvider As Object, telemetry As ITelemetryContext) As Task(Of ApplicationConfiguration)
            Try
                Dim configuration As ApplicationConfiguration
                Using r = XmlReader.Create(file.FullName)
                    configuration = CType(New XmlSerializer(If(systemType, GetType(ApplicationConfiguration))).Deserialize(r), ApplicationConfiguration)
                End Using
                If configuration.ApplicationType <> applicationType Then
                    Throw New ServiceResultException(StatusCodes.BadConfigurationError, "The configuration file is for a " & configuration.ApplicationType.ToString() & " application.")
                End If
                If applyTraceSettings AndAlso configuration.TraceConfiguration IsNot Nothing Then configuration.TraceConfiguration.ApplySettings()
                Return Task.FromResult(configuration)
            Catch ex As Exception
                Return Task.FromException(Of ApplicationConfiguration)(ex)
            End Try
        End Function

        ''' <summary>The extension element named after T, deserialized; Nothing when the file has none.</summary>
        Public Function ParseExtension(Of T)() As T
            If Extensions IsNot Nothing Then
                Dim root = GetType(T).GetCustomAttributes(GetType(XmlRootAttribute), False).Cast(Of XmlRootAttribute).FirstOrDefault()
                Dim name = If(root?.ElementName, GetType(T).Name)
                For Each e In Extensions
                    If e.LocalName = name Then Return CType(New XmlSerializer(GetType(T)).Deserialize(New XmlNodeReader(e)), T)
                Next
            End If
            Return Nothing
        End Function
    End Class

    Public Class TransportQuotas
        Public Property OperationTimeout As Integer
        Public Property MaxStringLength As Integer
        Public Property MaxByteStringLength As Integer
        Public Property MaxArrayLength As Integer
        Public Property MaxMessageSize As Integer
        Public Property MaxBufferSize As Integer
        Public Property ChannelLifetime As Integer
        Public Property SecurityTokenLifetime As Integer
    End Class

    Public Class StringCollection
        Inherits List(Of String)
    End Class

    Public Class SamplingRateGroup
        Public Sub New()
        End Sub
        Public Sub New(start As Integer, increment As Integer, count As Integer)
            Me.Start = start
            Me.Increment = increment
            Me.Count = count
        End Sub
        Public Property Start As Integer
        Public Property Increment As Integer
        Public Property Count As Integer
    End Class

    Public Class SamplingRateGroupCollection
        Inherits List(Of SamplingRateGroup)
    End Class

    Public Enum MessageSecurityMode
        Invalid = 0
        None = 1
        Sign = 2
        SignAndEncrypt = 3
    End Enum

    Public NotInheritable Class SecurityPolicies
        Private Const BaseUri As String = "http://opcfoundation.org/UA/SecurityPolicy#"
        Public Const None As String = BaseUri & "None"
        Public Const Basic256Sha256 As String = BaseUri & "Basic256Sha256"
        Public Const Aes128_Sha256_RsaOaep As String = BaseUri & "Aes128_Sha256_RsaOaep"
        Public Const Aes256_Sha256_RsaPss As String = BaseUri & "Aes256_Sha256_RsaPss"
    End Class

    Public Class ServerSecurityPolicy
        Public Property SecurityMode As MessageSecurityMode
        Public Property SecurityPolicyUri As String
    End Class

    Public Class ServerSecurityPolicyCollection
        Inherits List(Of ServerSecurityPolicy)
    End Class

    Public Enum UserTokenType
        Anonymous = 0
        UserName = 1
        Certificate = 2
        IssuedToken = 3
    End Enum

    Public Class UserTokenPolicy
        Public Property TokenType As UserTokenType
    End Class

    Public Class UserTokenPolicyCollection
        Inherits List(Of UserTokenPolicy)
    End Class

    Public Class ServerConfiguration
        Public Property BaseAddresses As New StringCollection()
        Public Property DiagnosticsEnabled As Boolean
        Public Property MaxSessionCount As Integer
        Public Property MinSessionTimeout As Integer
        Public Property MaxSessionTimeout As Integer
        Public Property MaxBrowseContinuationPoints As Integer
        Public Property MaxQueryContinuationPoints As Integer
        Public Property MaxHistoryContinuationPoints As Integer
        Public Property MaxRequestAge As Integer
        Public Property MinPublishingInterval As Integer
        Public Property MaxPublishingInterval As Integer
        Public Property PublishingResolution As Integer
        Public Property MaxSubscriptionLifetime As Integer
        Public Property MaxMessageQueueSize As Integer
        Public Property MaxNotificationQueueSize As Integer
        Public Property MaxNotificationsPerPublish As Integer
        Public Property MinMetadataSamplingInterval As Integer
        Public Property MaxRegistrationInterval As Integer
        Public Property MaxSubscriptionCount As Integer
        Public Property AvailableSamplingRates As New SamplingRateGroupCollection()
        Public ReadOnly Property SecurityPolicies As New ServerSecurityPolicyCollection()
        Public ReadOnly Property UserTokenPolicies As New UserTokenPolicyCollection()
    End Class

    Public NotInheritable Class CertificateStoreType
        Public Const Directory As String = "Directory"
    End Class

    Public Class CertificateStoreIdentifier
        Public Property StoreType As String
        Public Property StorePath As String
    End Class

    Public Class CertificateTrustList
        Inherits CertificateStoreIdentifier
    End Class

    ''' <summary>The application certificate as this stand-in keeps it: subject, key size and validity.</summary>
    Public Class CertificateInfo
        Public Property SubjectName As String
        Public Property KeySize As UShort
        Public Property NotBefore As DateTime
        Public Property NotAfter As DateTime
    End Class

    ''' <summary>Where the application certificate lives (a directory store) and its subject. The stand-in keeps one
    ''' record file per subject under StorePath\certs.</summary>
    Public Class CertificateIdentifier
        Public Property StoreType As String
        Public Property StorePath As String
        Public Property SubjectName As String

        Private Function recordPath() As String
            Dim name = String.Concat(SubjectName.Select(Function(c) If(Path.GetInvalidFileNameChars().Contains(c), "_"c, c)))
            Return Path.Combine(Utils.ReplaceSpecialFolderNames(StorePath), "certs", name & ".xml")
        End Function

        ''' <summary>The certificate of SubjectName in the store, or Nothing.</summary>
        Public Function Find() As CertificateInfo
            Dim f = recordPath()
            If Not File.Exists(f) Then Return Nothing
            Using r = XmlReader.Create(f)
                Return CType(New XmlSerializer(GetType(CertificateInfo)).Deserialize(r), CertificateInfo)
            End Using
        End Function

        ''' <summary>Puts a new certificate of SubjectName into the store (replacing any other) and returns it.</summary>
        Public Function Create(keySize As UShort, lifeTimeInMonths As UShort) As CertificateInfo
            Dim now = DateTime.UtcNow
            Dim info As New CertificateInfo With {.SubjectName = SubjectName, .KeySize = keySize, .NotBefore = now.AddDays(-1), .NotAfter = now.AddMonths(lifeTimeInMonths)}
            Dim f = recordPath()
            Directory.CreateDirectory(Path.GetDirectoryName(f))
            Using w = XmlWriter.Create(f, New XmlWriterSettings With {.Indent = True})
                Dim s As New XmlSerializer(GetType(CertificateInfo))
                s.Serialize(w, info)
            End Using
            Return info
        End Function

        ''' <summary>Removes the certificate of SubjectName from the store; False when there was none.</summary>
        Public Function Delete() As Boolean
            Dim f = recordPath()
            If Not File.Exists(f) Then Return False
            File.Delete(f)
            Return True
        End Function
    End Class

    Public NotInheritable Class CertificateFactory
        ''' <summary>Key size in bits.</summary>
        Public Const DefaultKeySize As UShort = 2048
        ''' <summary>Lifetime in months.</summary>
        Public Const DefaultLifeTime As UShort = 12
    End Class

    Public Class SecurityConfiguration
        Public Property ApplicationCertificate As CertificateIdentifier
        Public Property TrustedIssuerCertificates As New CertificateTrustList()
        Public Property TrustedPeerCertificates As New CertificateTrustList()
        Public Property RejectedCertificateStore As CertificateStoreIdentifier
        Public Property AutoAcceptUntrustedCertificates As Boolean
    End Class

    Public Class TraceConfiguration
        Public Property OutputFilePath As String
        Public Property DeleteOnLoad As Boolean
        ''' <summary>Bits 1 errors, 2 information, 4 stack trace, 8 service, 16 service detail, 32 operation,
        ''' 64 operation detail, 128 start/stop, 256 external system, 512 security.</summary>
        Public Property TraceMasks As Integer

        ''' <summary>Applies the settings when a configuration is loaded: DeleteOnLoad empties the trace file.</summary>
        Public Sub ApplySettings()
            ' Deleting the old trace file is the only effect here: TraceMasks and OutputFilePath
            ' set up no tracing in this stub. The SDK's ApplySettings also points its trace log at
            ' OutputFilePath and applies TraceMasks.
            If DeleteOnLoad AndAlso Not String.IsNullOrEmpty(OutputFilePath) AndAlso File.Exists(OutputFilePath) Then File.Delete(OutputFilePath)
        End Sub
    End Class

    Public Class CertificateValidationEventArgs
        Inherits EventArgs
        Public Sub New([error] As ServiceResult, certificate As X509Certificate2)
            Me.Error = [error]
            Me.Certificate = certificate
        End Sub
        Public ReadOnly Property [Error] As ServiceResult
        Public ReadOnly Property Certificate As X509Certificate2
        Public Property Accept As Boolean
    End Class

    Public Delegate Sub CertificateValidationEventHandler(sender As CertificateValidator, e As CertificateValidationEventArgs)

    ''' <summary>Raises CertificateValidation for a certificate the application does not trust (only a client connection
    ''' would bring one, and this stand-in has no network protocol).</summary>
    Public Class CertificateValidator
        Public Event CertificateValidation As CertificateValidationEventHandler
    End Class

    Public Class EndpointDescription
        Public Property EndpointUrl As String
        Public Property SecurityMode As MessageSecurityMode
        Public Property SecurityPolicyUri As String
    End Class

    Public Class EndpointDescriptionCollection
        Inherits List(Of EndpointDescription)
    End Class

    Public NotInheritable Class Utils
        Public Shared Function GetHostName() As String
            Return Net.Dns.GetHostName()
        End Function

        ''' <summary>Expands %ProgramData% (and other environment variables) and uses the platform's folder separator.</summary>
        Public Shared Function ReplaceSpecialFolderNames(path As String) As String
            If path Is Nothing Then Return Nothing
            path = path.Replace("%ProgramData%", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData))
            Return Environment.ExpandEnvironmentVariables(path).Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function
    End Class

End Namespace
