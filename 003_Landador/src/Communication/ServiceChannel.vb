Imports System.ServiceModel
Imports Landador.Extensions
Imports Landador.McLog

Namespace Communication

  <ServiceBehavior(InstanceContextMode:=InstanceContextMode.PerSession)> _
  Public Class ServiceChannel
    Implements IServiceChannel

#Region "Variables"

    ''' <summary>
    ''' Callback proxy to the client of this session. It is Nothing until Connect runs and again
    ''' after privateDisconnect, so GetSettings, SetSettings and RefreshApplication expect Connect
    ''' to have been called first in the session.
    ''' </summary>
    Private mCallback As IServiceChannelCallback
    ''' <summary>
    ''' WithEvents: assigning the channel in Connect attaches the Opening, Opened, Closing, Closed
    ''' and Faulted handlers below, and setting it to Nothing detaches them.
    ''' </summary>
    Private WithEvents mContextChannel As IContextChannel

    ''' <summary>
    ''' Registry of connected sessions, shared by every instance. Connect and privateDisconnect both
    ''' lock on the list itself. LandadorService.OnStop polls its Count to wait for clients to
    ''' leave.
    ''' </summary>
    Private Shared ReadOnly msServiceChannels As New List(Of ServiceChannel)

#End Region

#Region "Properties"

    ''' <summary>
    ''' ServiceChannels (clients) Connected
    ''' </summary>
    Public Shared ReadOnly Property ServiceChannels() As List(Of ServiceChannel)
      Get
        ' Returns the live list rather than a copy, so callers see the same object that Connect
        ' and privateDisconnect lock on.
        Return msServiceChannels
      End Get
    End Property

    Private ReadOnly Property LandadorApplication() As LandadorApplication
      Get
        Return modMain.LandadorApplication
      End Get
    End Property

    Private ReadOnly Property Logger() As Log
      Get
        Return modMain.LandadorApplication.Logger
      End Get
    End Property

    Public ReadOnly Property Callback As IServiceChannelCallback
      Get
        Return mCallback
      End Get
    End Property

    Public ReadOnly Property ContextChannel() As IContextChannel
      Get
        Return mContextChannel
      End Get
    End Property


#End Region

    Public Sub New()
      Me.mCallback = Nothing
    End Sub

#Region "IServiceChannel"

    ''' <summary>
    ''' Must be the first call of a session. It captures the callback and channel from
    ''' OperationContext.Current, which exists only while a service operation runs, and then
    ''' registers this instance in the shared list.
    ''' </summary>
    Public Sub Connect() Implements IServiceChannel.Connect
      Me.LandadorApplication.ServiceLogger.WriteInfo(Landador.Risorse.TestiCommon.ConnectInit, True)
      Me.mCallback = OperationContext.Current.GetCallbackChannel(Of IServiceChannelCallback)
      Me.mContextChannel = OperationContext.Current.Channel

      ' Sessions run on their own instances and may connect or disconnect concurrently, so every
      ' change to the shared list is made under this lock.
      SyncLock ServiceChannel.msServiceChannels
        ServiceChannel.msServiceChannels.Add(Me)
      End SyncLock

      Me.LandadorApplication.ServiceLogger.WriteInfo(Landador.Risorse.TestiCommon.ConnectEnd.FormatWith(Me.mContextChannel.SessionId), True)
    End Sub

    Public Sub Disconnect() Implements IServiceChannel.Disconnect
      Me.privateDisconnect()
    End Sub

    ''' <summary>
    ''' The log settings and the three start and exit flags are always applied. The project file is
    ''' replaced and reloaded only while the application is stopped, so a running project is never
    ''' swapped. The merged settings are then saved and echoed back to the caller.
    ''' </summary>
    Public Sub SetSettings(ByVal serviceSetting As ServiceSettings) Implements IServiceChannel.SetSettings
      Me.LandadorApplication.ServiceLogger.WriteInfo(Landador.Risorse.TestiCommon.SetSettings.FormatWith(Me.mContextChannel.SessionId), True)

      With serviceSetting
        Me.LandadorApplication.ServiceLogger.Impostazioni = .SettingsServiceLog

        Me.LandadorApplication.ServiceSetting.StartAppOnStart = .StartAppOnStart
        Me.LandadorApplication.ServiceSetting.StartChannelOnStart = .StartChannelOnStart
        Me.LandadorApplication.ServiceSetting.ExitWithNoClient = .ExitWithNoClient

        If (Not Me.LandadorApplication.ApplicationIsStarted) Then
          Me.LandadorApplication.ServiceSetting.ProjectFile = .ProjectFile
          Me.LandadorApplication.VariableProjectName.Value = .ProjectFile
          ' The configuration is read before UpdateVariableTags so that the published used and
          ' licensed tag counts match the newly loaded project.
          Me.LandadorApplication.LeggiFileConfigurazione()
          Me.LandadorApplication.UpdateVariableTags()

        End If
        Me.LandadorApplication.ServiceSetting.Language = .Language
      End With

      ' Saving before the echo means the client receives the settings exactly as they were
      ' persisted.
      Me.LandadorApplication.SaveServiceSetting()

      Me.mCallback.SendSettings(Me.LandadorApplication.ServiceSetting)
    End Sub

    ''' <summary>
    ''' The reply goes through the callback rather than a return value, so the client receives it on
    ''' its callback contract.
    ''' </summary>
    Public Sub GetSettings() Implements IServiceChannel.GetSettings
      Me.mCallback.SendSettings(Me.LandadorApplication.ServiceSetting)
    End Sub

    ''' <summary>
    ''' Calling this again while the application is already started does nothing and writes no log
    ''' entry; StopApplication mirrors this for the stopped state.
    ''' </summary>
    Public Sub StartApplication() Implements IServiceChannel.StartApplication
      With Me.LandadorApplication
        If (.ApplicationIsStarted = False) Then
          .ServiceLogger.WriteInfo(Landador.Risorse.TestiCommon.StartApplication.FormatWith(Me.mContextChannel.SessionId), True)
          .ApplicationIsStarted = True
        End If
      End With
    End Sub

    Public Sub StopApplication() Implements IServiceChannel.StopApplication
      With Me.LandadorApplication
        If (.ApplicationIsStarted) Then
          .ServiceLogger.WriteInfo(Landador.Risorse.TestiCommon.StopApplication.FormatWith(Me.mContextChannel.SessionId), True)
          .ApplicationIsStarted = False
        End If
      End With

    End Sub

    Public Sub RefreshApplication() Implements IServiceChannel.RefreshApplication
      ' When the application Logger is Nothing, Nothing is sent in place of its log settings.
      Me.mCallback.ApplicationStatusChange(Me.LandadorApplication.ApplicationIsStarted, If(Logger Is Nothing, Nothing, Logger.Impostazioni))
    End Sub

    ''' <summary>
    ''' Replaces the settings of the application Logger, not of the ServiceLogger, and persists them
    ''' through SaveApplicationSetting.
    ''' </summary>
    Public Sub SetAppSettings(ByVal impLog As ImpostazioniLog) Implements IServiceChannel.SetAppSettings
      Me.LandadorApplication.ServiceLogger.WriteInfo(Landador.Risorse.TestiCommon.SetAppSettings.FormatWith(Me.mContextChannel.SessionId), True)
      Logger.Impostazioni = impLog
      Me.LandadorApplication.SaveApplicationSetting()
    End Sub

#End Region

    ''' <summary>
    ''' Disconnette Client
    ''' </summary>
    Private Sub privateDisconnect()
      ' This is reached both from Disconnect and from the channel's Closed event. SessionId is
      ' logged before the channel is cleared, and clearing it also detaches the event handlers.
      Me.LandadorApplication.ServiceLogger.WriteInfo(Landador.Risorse.TestiCommon.Disconnect.FormatWith(Me.mContextChannel.SessionId), True)

      Me.mContextChannel = Nothing
      SyncLock ServiceChannel.msServiceChannels
        ServiceChannel.msServiceChannels.Remove(Me)
      End SyncLock
      Me.mCallback = Nothing
    End Sub

    ''' <summary>
    ''' Covers clients that drop without calling Disconnect, so their session is still removed from
    ''' ServiceChannels.
    ''' </summary>
    Private Sub mContextChannel_Closed(sender As Object, e As EventArgs) Handles mContextChannel.Closed
      Me.LandadorApplication.ServiceLogger.WriteTrace("Context Channel Closed.", True)
      Me.privateDisconnect()
    End Sub

    ''' <summary>
    ''' Only logs; a session leaves ServiceChannels only through Disconnect or the Closed event.
    ''' </summary>
    Private Sub mContextChannel_Faulted(sender As Object, e As EventArgs) Handles mContextChannel.Faulted
      Me.LandadorApplication.ServiceLogger.WriteTrace("Context Channel Faulted.", True)
    End Sub

    Private Sub mContextChannel_Opening(sender As Object, e As EventArgs) Handles mContextChannel.Opening
      Me.LandadorApplication.ServiceLogger.WriteTrace("Context Channel Opening.", True)
    End Sub

    Private Sub mContextChannel_Closing(sender As Object, e As EventArgs) Handles mContextChannel.Closing
      Me.LandadorApplication.ServiceLogger.WriteTrace("Context Channel Closing.", True)
    End Sub

    Private Sub mContextChannel_Opened(sender As Object, e As EventArgs) Handles mContextChannel.Opened
      Me.LandadorApplication.ServiceLogger.WriteTrace("Context Channel Opened.", True)
    End Sub
  End Class

End Namespace
