Imports System.Threading
Imports Landador.Communication

Imports Landador.Driver.IO
Imports Landador.Extensions
Imports Landador.McLog
Imports Landador.OPCUA

Imports System.ServiceProcess
Imports Landador.Utility
Imports Landador.Risorse

''' <summary>
''' Hosts LandadorApplication as a Windows service. Startup runs on a background thread, and
''' shutdown stops the application and the service channel before saving settings and closing the
''' service log.
''' </summary>
Friend Class LandadorService
  Inherits ServiceBase

  Private ReadOnly mLandadorApplication As LandadorApplication

  ''' <summary>
  ''' The work is handed to a new thread so that OnStart returns to the service control manager at
  ''' once.
  ''' </summary>
  Protected Overrides Sub OnStart(ByVal args() As String)
    Dim t As New Thread(AddressOf OnBackgroundStart)
    t.Start(Nothing)
  End Sub

  Protected Overrides Sub OnStop()
    'Ferma Applicazione
    mLandadorApplication.ApplicationIsStarted = False

    With mLandadorApplication
      .Progetto.Dispose()

      'Ferma ServiceChannel
      If (.StopServiceChannel() = False) Then
        Thread.Sleep(50)

        For i As Integer = 1 To 20
          If (ServiceChannel.ServiceChannels.Count = 0) Then
            If (.StopServiceChannel() = True) Then
              Exit For
            End If
          End If
          .ServiceLogger.WriteInfo(Risorse.TestiCommon.WaitingAppClosed2.FormatWith(i), True)
          Thread.Sleep(120)
        Next i

      End If

      .SaveServiceSetting()

      If (.ServiceLogger IsNot Nothing) Then
        With .ServiceLogger
          .WriteInfo(Risorse.TestiCommon.ServiceStopped.FormatWith(ServiceName), True)
          .Flush()
          .Dispose()
        End With
      End If
    End With

  End Sub

  Protected Overrides Sub OnContinue()
    MyBase.OnContinue()
  End Sub

  ''' <summary>
  ''' Only logs and disposes the logger; none of the OnStop steps run here.
  ''' </summary>
  Protected Overrides Sub OnShutdown()
    MyBase.OnShutdown()

    With mLandadorApplication.ServiceLogger
      .WriteInfo(Risorse.TestiCommon.ServiceStopped2.FormatWith(ServiceName), True)
      .Dispose()
    End With

  End Sub

#Region "Costruttore"

  Public Sub New(ByVal ma As LandadorApplication)
    MyBase.AutoLog = False
    MyBase.CanShutdown = True
    MyBase.ServiceName = "ModbusSlaveUAService"
    mLandadorApplication = ma
  End Sub

#End Region


  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try

    Finally
      MyBase.Dispose(disposing)
    End Try

  End Sub


  ''' <summary>
  ''' Thread entry point that awaits startService.
  ''' </summary>
  Protected Async Sub OnBackgroundStart(state As Object)

    Await startService()

  End Sub


  ''' <summary>
  ''' Loads the OPC configuration and returns early on failure, leaving the tags, channel and
  ''' application unstarted. Only when running as administrator does it update the URL reservation
  ''' and firewall ports. It then initialises the server, creates the tags, and starts the channel
  ''' and the application as the saved settings request.
  ''' </summary>
  Private Async Function startService() As Task

    mLandadorApplication.ServiceLogger.WriteInfo(Risorse.TestiCommon.ServiceStarted.FormatWith(Me.ServiceName), True)

    With mLandadorApplication
      'INIT SERVER OPC
      Await .ServerOPC.LoadConfiguration(.Logger, .SettingUA)

      If (.ServerOPC.IsConfigurationOK = False) Then
        .ServiceLogger.WriteError("OPC Server Configuration failed!!", True)
        Return
      Else

        If (Utils.UserUtils.IsAdministrator()) Then
          Driver.ServerConfigFunctions.UpdateReservation(.Logger, .SettingUA.ServerConfig)
          Driver.ServerConfigFunctions.SetFirewallAccessPorts(.SettingUA.ServerConfig)
        End If

        Await .ServerOPC.Initialize

      End If

    End With

    With mLandadorApplication
      ' Runs after the server is initialised because InitTags registers its variables on that
      ' server.
      .InitTags()

      'CARICA PROGETTO
      .VariableProjectName.Value = mLandadorApplication.ServiceSetting.ProjectFile

      If (.ServiceSetting.StartChannelOnStart) Then
        .StartServiceChannel()
      End If

      If (.ServiceSetting.StartAppOnStart) Then
        .ApplicationIsStarted = True
      End If
    End With

  End Function

End Class 'LandadorService
