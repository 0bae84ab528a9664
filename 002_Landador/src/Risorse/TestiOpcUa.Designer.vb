Option Strict On
Option Explicit On

Namespace Risorse

    '''<summary>
    '''  Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class TestiOpcUa

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        '''<summary>
        '''  Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Landador.TestiOpcUa", GetType(TestiOpcUa).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le
        '''  ricerche di risorse eseguite utilizzando questa classe di risorse fortemente tipizzata.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Boolean.
        '''</summary>
        Public Shared ReadOnly Property _Boolean() As String
            Get
                Return ResourceManager.GetString("Boolean", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Byte.
        '''</summary>
        Public Shared ReadOnly Property _Byte() As String
            Get
                Return ResourceManager.GetString("Byte", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Double.
        '''</summary>
        Public Shared ReadOnly Property _Double() As String
            Get
                Return ResourceManager.GetString("Double", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a SByte.
        '''</summary>
        Public Shared ReadOnly Property _SByte() As String
            Get
                Return ResourceManager.GetString("SByte", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a CannotAccessPrivateKey.
        '''</summary>
        Public Shared ReadOnly Property CannotAccessPrivateKey() As String
            Get
                Return ResourceManager.GetString("CannotAccessPrivateKey", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a CertificateAutomatically.
        '''</summary>
        Public Shared ReadOnly Property CertificateAutomaticallyAccepted() As String
            Get
                Return ResourceManager.GetString("CertificateAutomaticallyAccepted", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a CertificateCreated.
        '''</summary>
        Public Shared ReadOnly Property CertificateCreated() As String
            Get
                Return ResourceManager.GetString("CertificateCreated", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Certificate.
        '''</summary>
        Public Shared ReadOnly Property CertificateInstall() As String
            Get
                Return ResourceManager.GetString("CertificateInstall", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a CheckingAppInstCertific.
        '''</summary>
        Public Shared ReadOnly Property CheckingAppInstCertificate() As String
            Get
                Return ResourceManager.GetString("CheckingAppInstCertificate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a CheckingDomainsInCertif.
        '''</summary>
        Public Shared ReadOnly Property CheckingDomainsInCertificate() As String
            Get
                Return ResourceManager.GetString("CheckingDomainsInCertificate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a ConfigurationNotSpecify.
        '''</summary>
        Public Shared ReadOnly Property ConfigurationNotSpecifyCertificate() As String
            Get
                Return ResourceManager.GetString("ConfigurationNotSpecifyCertificate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione con sotto..
        '''</summary>
        Public Shared ReadOnly Property ConnectionStateConnected() As String
            Get
                Return ResourceManager.GetString("ConnectionStateConnected", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione in corso.
        '''</summary>
        Public Shared ReadOnly Property ConnectionStateConnecting() As String
            Get
                Return ResourceManager.GetString("ConnectionStateConnecting", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Non connesso/Disconnesso.
        '''</summary>
        Public Shared ReadOnly Property ConnectionStateStopped() As String
            Get
                Return ResourceManager.GetString("ConnectionStateStopped", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a CraetingAppInstCertific.
        '''</summary>
        Public Shared ReadOnly Property CreatingAppInstCertificate() As String
            Get
                Return ResourceManager.GetString("CreatingAppInstCertificate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a DeletingAppInstCertific.
        '''</summary>
        Public Shared ReadOnly Property DeletingAppInstCertificate() As String
            Get
                Return ResourceManager.GetString("DeletingAppInstCertificate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a ErrorAcceptingCertificate.
        '''</summary>
        Public Shared ReadOnly Property ErrorAcceptingCertificate() As String
            Get
                Return ResourceManager.GetString("ErrorAcceptingCertificate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Extension object.
        '''</summary>
        Public Shared ReadOnly Property ExtensionObject() As String
            Get
                Return ResourceManager.GetString("ExtensionObject", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Float.
        '''</summary>
        Public Shared ReadOnly Property Float() As String
            Get
                Return ResourceManager.GetString("Float", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore nella cancellazion..
        '''</summary>
        Public Shared ReadOnly Property HttpApiErrorNoDelete() As String
            Get
                Return ResourceManager.GetString("HttpApiErrorNoDelete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore nella istanzi..
        '''</summary>
        Public Shared ReadOnly Property HttpApiErrorNoInit() As String
            Get
                Return ResourceManager.GetString("HttpApiErrorNoInit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore nella lettur..
        '''</summary>
        Public Shared ReadOnly Property HttpApiErrorNoRead() As String
            Get
                Return ResourceManager.GetString("HttpApiErrorNoRead", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore nella scrittur..
        '''</summary>
        Public Shared ReadOnly Property HttpApiErrorNoSet() As String
            Get
                Return ResourceManager.GetString("HttpApiErrorNoSet", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a ID sessione.
        '''</summary>
        Public Shared ReadOnly Property IdSessione() As String
            Get
                Return ResourceManager.GetString("IdSessione", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Int16.
        '''</summary>
        Public Shared ReadOnly Property Int16() As String
            Get
                Return ResourceManager.GetString("Int16", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Int32.
        '''</summary>
        Public Shared ReadOnly Property Int32() As String
            Get
                Return ResourceManager.GetString("Int32", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Int64.
        '''</summary>
        Public Shared ReadOnly Property Int64() As String
            Get
                Return ResourceManager.GetString("Int64", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a IsReadonly.
        '''</summary>
        Public Shared ReadOnly Property IsReadonly() As String
            Get
                Return ResourceManager.GetString("IsReadonly", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Sottoscritto.
        '''</summary>
        Public Shared ReadOnly Property IsSottoscrizione() As String
            Get
                Return ResourceManager.GetString("IsSottoscrizione", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Aggiornamento ritardato.
        '''</summary>
        Public Shared ReadOnly Property KeepAliveLate() As String
            Get
                Return ResourceManager.GetString("KeepAliveLate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a LoadServerConfiguration.
        '''</summary>
        Public Shared ReadOnly Property LoadServerConfigurationFailed() As String
            Get
                Return ResourceManager.GetString("LoadServerConfigurationFailed", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Username/Password non a norma.
        '''</summary>
        Public Shared ReadOnly Property LoginFailed() As String
            Get
                Return ResourceManager.GetString("LoginFailed", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Monitored item da sotto..
        '''</summary>
        Public Shared ReadOnly Property MonitoredItemCount() As String
            Get
                Return ResourceManager.GetString("MonitoredItemCount", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a MonitoredItemDeleted.
        '''</summary>
        Public Shared ReadOnly Property MonitoredItemDeleted() As String
            Get
                Return ResourceManager.GetString("MonitoredItemDeleted", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a NextSequenceNumber.
        '''</summary>
        Public Shared ReadOnly Property NextSequenceNumber() As String
            Get
                Return ResourceManager.GetString("NextSequenceNumber", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a NoKeepAliveResponse.
        '''</summary>
        Public Shared ReadOnly Property NoKeepAliveResponse() As String
            Get
                Return ResourceManager.GetString("NoKeepAliveResponse", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a NoKeepAliveSend.
        '''</summary>
        Public Shared ReadOnly Property NoKeepAliveSend() As String
            Get
                Return ResourceManager.GetString("NoKeepAliveSend", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Applicazione.
        '''</summary>
        Public Shared ReadOnly Property NomeApplicazione() As String
            Get
                Return ResourceManager.GetString("NomeApplicazione", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Notification N.
        '''</summary>
        Public Shared ReadOnly Property NotificationN() As String
            Get
                Return ResourceManager.GetString("NotificationN", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a NotTrustedCertificate.
        '''</summary>
        Public Shared ReadOnly Property NotTrustedCertificate() As String
            Get
                Return ResourceManager.GetString("NotTrustedCertificate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Scrittura non ammessa..
        '''</summary>
        Public Shared ReadOnly Property OPCUA_NoWriteAllowed() As String
            Get
                Return ResourceManager.GetString("OPCUA_NoWriteAllowed", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore nella ricezione se..
        '''</summary>
        Public Shared ReadOnly Property PublishError() As String
            Get
                Return ResourceManager.GetString("PublishError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Ultimo aggiornamento.
        '''</summary>
        Public Shared ReadOnly Property PublishingInterval() As String
            Get
                Return ResourceManager.GetString("PublishingInterval", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Richiesta.
        '''</summary>
        Public Shared ReadOnly Property RequestNodeID() As String
            Get
                Return ResourceManager.GetString("RequestNodeID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore di configurazione.
        '''</summary>
        Public Shared ReadOnly Property ServerConfigurationError() As String
            Get
                Return ResourceManager.GetString("ServerConfigurationError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a ServerStateCommunication.
        '''</summary>
        Public Shared ReadOnly Property ServerStateCommunicationFault() As String
            Get
                Return ResourceManager.GetString("ServerStateCommunicationFault", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione fallita.
        '''</summary>
        Public Shared ReadOnly Property ServerStateFailed() As String
            Get
                Return ResourceManager.GetString("ServerStateFailed", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Configurazione mancant.
        '''</summary>
        Public Shared ReadOnly Property ServerStateNoConfiguration() As String
            Get
                Return ResourceManager.GetString("ServerStateNoConfiguration", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Servizio startato e operativo.
        '''</summary>
        Public Shared ReadOnly Property ServerStateRunning() As String
            Get
                Return ResourceManager.GetString("ServerStateRunning", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Disconnessione in corso.
        '''</summary>
        Public Shared ReadOnly Property ServerStateShutdown() As String
            Get
                Return ResourceManager.GetString("ServerStateShutdown", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Server startato ma sosp..
        '''</summary>
        Public Shared ReadOnly Property ServerStateSuspended() As String
            Get
                Return ResourceManager.GetString("ServerStateSuspended", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Test.
        '''</summary>
        Public Shared ReadOnly Property ServerStateTest() As String
            Get
                Return ResourceManager.GetString("ServerStateTest", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Status ignoto.
        '''</summary>
        Public Shared ReadOnly Property ServerStateUnknown() As String
            Get
                Return ResourceManager.GetString("ServerStateUnknown", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Stato.
        '''</summary>
        Public Shared ReadOnly Property ServerStatus() As String
            Get
                Return ResourceManager.GetString("ServerStatus", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a SessioneChiusura.
        '''</summary>
        Public Shared ReadOnly Property SessionClosing() As String
            Get
                Return ResourceManager.GetString("SessionClosing", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Sessione.
        '''</summary>
        Public Shared ReadOnly Property Sessione() As String
            Get
                Return ResourceManager.GetString("Sessione", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a SessioneRiaperura.
        '''</summary>
        Public Shared ReadOnly Property SessionReactivating() As String
            Get
                Return ResourceManager.GetString("SessionReactivating", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a SessioneReconnect.
        '''</summary>
        Public Shared ReadOnly Property SessionReconnect() As String
            Get
                Return ResourceManager.GetString("SessionReconnect", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Reconnected.
        '''</summary>
        Public Shared ReadOnly Property SessionReconnectOK() As String
            Get
                Return ResourceManager.GetString("SessionReconnectOK", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a SessionReplacingChannel.
        '''</summary>
        Public Shared ReadOnly Property SessionReplacingChannel() As String
            Get
                Return ResourceManager.GetString("SessionReplacingChannel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a ChangeMask.
        '''</summary>
        Public Shared ReadOnly Property SubscriptionChangeMaskCreated() As String
            Get
                Return ResourceManager.GetString("SubscriptionChangeMaskCreated", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a ChangeMash.
        '''</summary>
        Public Shared ReadOnly Property SubscriptionChangeMaskDeleted() As String
            Get
                Return ResourceManager.GetString("SubscriptionChangeMaskDeleted", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a ChangeMask.
        '''</summary>
        Public Shared ReadOnly Property SubscriptionChangeMaskItemsAdded() As String
            Get
                Return ResourceManager.GetString("SubscriptionChangeMaskItemsAdded", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a ChangeMask.
        '''</summary>
        Public Shared ReadOnly Property SubscriptionChangeMaskItemsCreated() As String
            Get
                Return ResourceManager.GetString("SubscriptionChangeMaskItemsCreated", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a ChangeMask.
        '''</summary>
        Public Shared ReadOnly Property SubscriptionChangeMaskItemsDeleted() As String
            Get
                Return ResourceManager.GetString("SubscriptionChangeMaskItemsDeleted", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a ChangeMask.
        '''</summary>
        Public Shared ReadOnly Property SubscriptionChangeMaskItemsModified() As String
            Get
                Return ResourceManager.GetString("SubscriptionChangeMaskItemsModified", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a ChangeMask.
        '''</summary>
        Public Shared ReadOnly Property SubscriptionChangeMaskItemsRemoved() As String
            Get
                Return ResourceManager.GetString("SubscriptionChangeMaskItemsRemoved", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a ChangeMask.
        '''</summary>
        Public Shared ReadOnly Property SubscriptionChangeMaskModified() As String
            Get
                Return ResourceManager.GetString("SubscriptionChangeMaskModified", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a ChangeMask.
        '''</summary>
        Public Shared ReadOnly Property SubscriptionChangeMaskTransferred() As String
            Get
                Return ResourceManager.GetString("SubscriptionChangeMaskTransferred", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Subscription.
        '''</summary>
        Public Shared ReadOnly Property SubscriptionsChanged() As String
            Get
                Return ResourceManager.GetString("SubscriptionsChanged", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Tentativo di riconncess..
        '''</summary>
        Public Shared ReadOnly Property TryReconnect() As String
            Get
                Return ResourceManager.GetString("TryReconnect", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a UInt16.
        '''</summary>
        Public Shared ReadOnly Property UInt16() As String
            Get
                Return ResourceManager.GetString("UInt16", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a UInt32.
        '''</summary>
        Public Shared ReadOnly Property UInt32() As String
            Get
                Return ResourceManager.GetString("UInt32", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a UInt64.
        '''</summary>
        Public Shared ReadOnly Property UInt64() As String
            Get
                Return ResourceManager.GetString("UInt64", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a Ultimo contatto.
        '''</summary>
        Public Shared ReadOnly Property UltimoContatto() As String
            Get
                Return ResourceManager.GetString("UltimoContatto", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a UnexpectedInvoking.
        '''</summary>
        Public Shared ReadOnly Property UnexpectedInvoking() As String
            Get
                Return ResourceManager.GetString("UnexpectedInvoking", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a UserIdentityNotSupporte.
        '''</summary>
        Public Shared ReadOnly Property UserIdentityNotSupported() As String
            Get
                Return ResourceManager.GetString("UserIdentityNotSupported", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a UserNameAccepted.
        '''</summary>
        Public Shared ReadOnly Property UserNameAccepted() As String
            Get
                Return ResourceManager.GetString("UserNameAccepted", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Cerca una stringa localizzata simile a X509TokenAccepted.
        '''</summary>
        Public Shared ReadOnly Property X509TokenAccepted() As String
            Get
                Return ResourceManager.GetString("X509TokenAccepted", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
