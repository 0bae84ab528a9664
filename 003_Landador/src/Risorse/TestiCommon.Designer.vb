Imports System

Namespace Risorse

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class TestiCommon

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Landador.TestiCommon", GetType(TestiCommon).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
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

        Public Shared ReadOnly Property ClosedServerChannel() As String
            Get
                Return ResourceManager.GetString("ClosedServerChannel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommunicationStateClosed() As String
            Get
                Return ResourceManager.GetString("CommunicationStateClosed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommunicationStateClosing() As String
            Get
                Return ResourceManager.GetString("CommunicationStateClosing", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommunicationStateCreated() As String
            Get
                Return ResourceManager.GetString("CommunicationStateCreated", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommunicationStateFaulted() As String
            Get
                Return ResourceManager.GetString("CommunicationStateFaulted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommunicationStateOpened() As String
            Get
                Return ResourceManager.GetString("CommunicationStateOpened", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommunicationStateOpening() As String
            Get
                Return ResourceManager.GetString("CommunicationStateOpening", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectEnd() As String
            Get
                Return ResourceManager.GetString("ConnectEnd", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectInit() As String
            Get
                Return ResourceManager.GetString("ConnectInit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Disconnect() As String
            Get
                Return ResourceManager.GetString("Disconnect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisconnectionRequest() As String
            Get
                Return ResourceManager.GetString("DisconnectionRequest", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorReadFile() As String
            Get
                Return ResourceManager.GetString("ErrorReadFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorWriteFile() As String
            Get
                Return ResourceManager.GetString("ErrorWriteFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FirewallNoPorts() As String
            Get
                Return ResourceManager.GetString("FirewallNoPorts", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InitCompleated() As String
            Get
                Return ResourceManager.GetString("InitCompleated", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InitServerChannel() As String
            Get
                Return ResourceManager.GetString("InitServerChannel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InitServerChannelOK() As String
            Get
                Return ResourceManager.GetString("InitServerChannelOK", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Licenza() As String
            Get
                Return ResourceManager.GetString("Licenza", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LicenzaCorporate() As String
            Get
                Return ResourceManager.GetString("LicenzaCorporate", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LicenzaDisabilitata() As String
            Get
                Return ResourceManager.GetString("LicenzaDisabilitata", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LicenzaService() As String
            Get
                Return ResourceManager.GetString("LicenzaService", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadRuntimeSettingError() As String
            Get
                Return ResourceManager.GetString("LoadRuntimeSettingError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Lunghezza() As String
            Get
                Return ResourceManager.GetString("Lunghezza", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property mnuAddDispositivo_Click() As String
            Get
                Return ResourceManager.GetString("mnuAddDispositivo_Click", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NuovoValore() As String
            Get
                Return ResourceManager.GetString("NuovoValore", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Ora() As String
            Get
                Return ResourceManager.GetString("Ora", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Ore() As String
            Get
                Return ResourceManager.GetString("Ore", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OreFunzionamento() As String
            Get
                Return ResourceManager.GetString("OreFunzionamento", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProjectLoad() As String
            Get
                Return ResourceManager.GetString("ProjectLoad", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PuntiIllimitati() As String
            Get
                Return ResourceManager.GetString("PuntiIllimitati", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RegistrazioneError() As String
            Get
                Return ResourceManager.GetString("RegistrazioneError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RegistrazioneError3() As String
            Get
                Return ResourceManager.GetString("RegistrazioneError3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScadenzaLicenza() As String
            Get
                Return ResourceManager.GetString("ScadenzaLicenza", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SenzaNome() As String
            Get
                Return ResourceManager.GetString("SenzaNome", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServiceHostState() As String
            Get
                Return ResourceManager.GetString("ServiceHostState", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServiceStarted() As String
            Get
                Return ResourceManager.GetString("ServiceStarted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServiceStopped() As String
            Get
                Return ResourceManager.GetString("ServiceStopped", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServiceStopped2() As String
            Get
                Return ResourceManager.GetString("ServiceStopped2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetAppSettings() As String
            Get
                Return ResourceManager.GetString("SetAppSettings", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetSettings() As String
            Get
                Return ResourceManager.GetString("SetSettings", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartApplication() As String
            Get
                Return ResourceManager.GetString("StartApplication", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingService() As String
            Get
                Return ResourceManager.GetString("StartingService", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StopApplication() As String
            Get
                Return ResourceManager.GetString("StopApplication", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property strDemoMode() As String
            Get
                Return ResourceManager.GetString("strDemoMode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StrLic() As String
            Get
                Return ResourceManager.GetString("StrLic", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property strModifiche() As String
            Get
                Return ResourceManager.GetString("strModifiche", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property strModifiche2() As String
            Get
                Return ResourceManager.GetString("strModifiche2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property strOPCServer2() As String
            Get
                Return ResourceManager.GetString("strOPCServer2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property strOPCServer4() As String
            Get
                Return ResourceManager.GetString("strOPCServer4", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValoriAmmessi() As String
            Get
                Return ResourceManager.GetString("ValoriAmmessi", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaitingAppClosed2() As String
            Get
                Return ResourceManager.GetString("WaitingAppClosed2", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
