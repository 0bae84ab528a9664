Imports System

Namespace Risorse

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Testi

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Landador.Testi", GetType(Testi).Assembly)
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
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property About() As String
            Get
                Return ResourceManager.GetString("About", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ApplicationStarted() As String
            Get
                Return ResourceManager.GetString("ApplicationStarted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ApplicationStopped() As String
            Get
                Return ResourceManager.GetString("ApplicationStopped", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ClosedServerChannel() As String
            Get
                Return ResourceManager.GetString("ClosedServerChannel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStateClosed() As String
            Get
                Return ResourceManager.GetString("CommunicationStateClosed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStateClosing() As String
            Get
                Return ResourceManager.GetString("CommunicationStateClosing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStateCreated() As String
            Get
                Return ResourceManager.GetString("CommunicationStateCreated", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStateFaulted() As String
            Get
                Return ResourceManager.GetString("CommunicationStateFaulted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStateOpened() As String
            Get
                Return ResourceManager.GetString("CommunicationStateOpened", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStateOpening() As String
            Get
                Return ResourceManager.GetString("CommunicationStateOpening", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationStopping() As String
            Get
                Return ResourceManager.GetString("CommunicationStopping", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisconnectionRequest() As String
            Get
                Return ResourceManager.GetString("DisconnectionRequest", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileNotFound() As String
            Get
                Return ResourceManager.GetString("FileNotFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InitCompleated() As String
            Get
                Return ResourceManager.GetString("InitCompleated", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InitConnectionOK() As String
            Get
                Return ResourceManager.GetString("InitConnectionOK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InitServerChannel() As String
            Get
                Return ResourceManager.GetString("InitServerChannel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InitServerChannelOK() As String
            Get
                Return ResourceManager.GetString("InitServerChannelOK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadRuntimeSettingError() As String
            Get
                Return ResourceManager.GetString("LoadRuntimeSettingError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadRuntimeSettingOK() As String
            Get
                Return ResourceManager.GetString("LoadRuntimeSettingOK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OPC_Deregister_OK() As String
            Get
                Return ResourceManager.GetString("OPC_Deregister_OK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OPC_Register_OK() As String
            Get
                Return ResourceManager.GetString("OPC_Register_OK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ServiceHostState() As String
            Get
                Return ResourceManager.GetString("ServiceHostState", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ServiceInstalled() As String
            Get
                Return ResourceManager.GetString("ServiceInstalled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ServiceNotInstalled() As String
            Get
                Return ResourceManager.GetString("ServiceNotInstalled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SrvStatePaused() As String
            Get
                Return ResourceManager.GetString("SrvStatePaused", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SrvStateRunning() As String
            Get
                Return ResourceManager.GetString("SrvStateRunning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SrvStateStartPending() As String
            Get
                Return ResourceManager.GetString("SrvStateStartPending", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SrvStateStopped() As String
            Get
                Return ResourceManager.GetString("SrvStateStopped", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SrvStateStopPending() As String
            Get
                Return ResourceManager.GetString("SrvStateStopPending", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
