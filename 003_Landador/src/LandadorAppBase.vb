' Shared base for the application's two run modes: an interactive mode where Init builds the main
' form and its log, and a Windows service mode where InitService loads separate service settings
' and logs and then blocks in ServiceBase.Run. Both modes restore settings, pick the culture,
' create an empty Driver.Project and, when either license flag is set, a License object. In
' service mode, ApplicationIsStarted drives startApplication and stopApplication, which load the
' project file, connect or disconnect it and push status to every connected ServiceChannel. The
' WCF host is opened by StartServiceChannel; StopServiceChannel asks clients to shut down and
' retries on a 100 ms one-shot timer until none remain.
#Region "Imports"

Imports Landador.Risorse
Imports System.Globalization
Imports System.IO.Ports
Imports Landador.McLog
Imports Landador.Finestre
Imports Landador.Driver
Imports Landador.Extensions
Imports System.IO
Imports System.Threading
Imports System.ServiceProcess
Imports System.Reflection
Imports Landador.Utility
Imports System.ComponentModel
Imports System.ServiceModel
Imports Landador.Configurazione
Imports System.ComponentModel.Design
Imports System.Timers

#End Region

#Disable Warning BC42105 ' Le funzioni non possono restituire valori
''' <summary>
''' The DirectCast(Me, LandadorApplication) calls below throw InvalidCastException unless the
''' runtime instance is a LandadorApplication.
''' </summary>
Friend MustInherit Class LandadorAppBase

#Region "Local Storage"

  ''' <summary>
  ''' Holds the value of Modificato; its setter also refreshes the main form text.
  ''' </summary>
  Private mModificato As Boolean = False
  ''' <summary>
  ''' Backing flag shared by DriverAvviato and ApplicationIsStarted, so either property reports the
  ''' same running state.
  ''' </summary>
  Private mDriverAvviato As Boolean = False
  ''' <summary>
  ''' Derived in Init and InitService as software OR hardware license; when False, mLicense is never
  ''' created.
  ''' </summary>
  Private mIsLicense As Boolean = False
  Private mIsSoftwareLicense As Boolean = True
  Private mIsHardwareLicense As Boolean = True
  Private mFormMain As frmMain
  Private mLogger As Log
  Private mHTMLHelp As Configurazione.HTMLHelp
  Protected mSetting As Settings
  Protected mChiusura As Boolean = False
  Protected mProgetto As Driver.Project
  Protected mConfig As Configuration = New Configuration()
  Private mLicense As License
  ''' <summary>
  ''' 86400000 ms is 24 hours, and AutoReset defaults to True, so once started the license check
  ''' repeats daily. Only Init starts it.
  ''' </summary>
  Private WithEvents mTimerCheckLicence As System.Timers.Timer = New System.Timers.Timer(86400000)
  Private mServiceLogger As Log
  Private mServiceSetting As ServiceSettings
  Private mLandadorService As LandadorService
  Private WithEvents mServiceHost As System.ServiceModel.ServiceHost
  ''' <summary>
  ''' Retry interval used by StopServiceChannel while clients are still connected;
  ''' StopServiceChannel sets AutoReset to False, so each arm fires once.
  ''' </summary>
  Private WithEvents mTimerStopServiceChannel As New System.Timers.Timer(100)

#End Region

  Public MustOverride Function GetDataType(ByVal obj As Object) As Driver.ProtocolDataType

#Region "Init"

  ''' <summary>
  ''' Language must be applied before frmMain is constructed so the form is built under the chosen
  ''' UI culture. The log goes to the form's LogControl when one exists, filling it, and otherwise
  ''' to the file alone.
  ''' </summary>
  Friend Overridable Sub Init(ByVal isSoftwareLicense As Boolean, ByVal isHardwareLicense As Boolean)
    mSetting = Settings.RestoreOrEmpty(FileImpostazioni)
    setLanguage()
    mFormMain = New frmMain(DirectCast(Me, LandadorApplication))
    If mFormMain.LogControl Is Nothing Then
      mLogger = New Log(App.Descrizione & " Log", FileLog, True)
    Else
      mLogger = New Log(App.Descrizione & " Log", FileLog, mFormMain.LogControl)
      DirectCast(mFormMain.LogControl, Control).Dock = DockStyle.Fill
      mFormMain.LogControl.Log = mLogger
    End If
    mLogger.DateTimeFormat = mSetting.DateTimeFormat.DateTimeMs
    If Not mSetting.SettingsLog Is Nothing Then mLogger.Impostazioni = mSetting.SettingsLog
    mLogger.OrderInverted = True
    mIsSoftwareLicense = isSoftwareLicense
    mIsHardwareLicense = isHardwareLicense
    ' Equivalent to isSoftwareLicense OrElse isHardwareLicense: (False, True) gives True, and only
    ' (False, False) gives False.
    mIsLicense = If(isSoftwareLicense, True, isHardwareLicense)
    If mIsLicense Then
      mLicense = New License(DirectCast(Me, LandadorApplication))
      mLicense.Init()
    End If
    mProgetto = New Driver.Project
    mProgetto.OpzioniProgetto.DateTimeFormat.Index = mSetting.DateTimeFormat.Index
    mTimerCheckLicence.Start()
  End Sub

  ''' <summary>
  ''' Closes the open help window first, because SetHelpFile replaces mHTMLHelp. English uses the
  ''' "en" UI culture with invariant formatting; every other value uses it-IT for both UI and
  ''' formatting. The configuration is reloaded afterwards under the new culture.
  ''' </summary>
  Protected Overridable Sub setLanguage()
    mHTMLHelp?.Chiudi()
    If (mSetting.Language = Languages.Inglese) Then
      System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo("en")
      System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
    Else
      System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo("it-IT")
      System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("it-IT")
    End If
    SetHelpFile(mSetting.Language)
    mConfig.Load()
  End Sub

  Public Property Language As Languages
    Get
      Language = mSetting.Language
    End Get
    Set(ByVal value As Languages)
      mSetting.Language = value
      setLanguage()
    End Set
  End Property

  ''' <summary>
  ''' Builds the CHM name from the assembly name plus a language suffix, e.g. "X" with Inglese gives
  ''' "X.EN.CHM". Any other language leaves mHTMLHelp unchanged.
  ''' </summary>
  Friend Sub SetHelpFile(ByVal l As Languages)
    Select Case l
      Case Languages.Italiano
        mHTMLHelp = New Configurazione.HTMLHelp(App.Assembly & ".IT.CHM")
      Case Languages.Inglese
        mHTMLHelp = New Configurazione.HTMLHelp(App.Assembly & ".EN.CHM")
    End Select
  End Sub

  ''' <summary>
  ''' Returns the RTF terms file for the current language, or an empty string when the language is
  ''' neither Italiano nor Inglese.
  ''' </summary>
  Public Function GetLicenseTermsFile() As String
    Dim f As String = String.Empty
    Select Case mSetting.Language
      Case Languages.Italiano
        f = App.Assembly & ".IT.RTF"
      Case Languages.Inglese
        f = App.Assembly & ".EN.RTF"
    End Select
    Return f
  End Function

  Public Property Modificato() As Boolean
    Get
      Return mModificato
    End Get
    Set(ByVal value As Boolean)
      mModificato = value
      ' The null-conditional call skips the refresh when no form exists, as in service mode.
      mFormMain?.SetText()
    End Set
  End Property

  Public Overridable Property DriverAvviato() As Boolean
    Get
      Return mDriverAvviato
    End Get
    Set(ByVal value As Boolean)
      mDriverAvviato = value
    End Set
  End Property

  Public Overridable Function PuntiApp() As Integer

  End Function

#End Region

#Region "Properties"

  Public ReadOnly Property IsService() As Boolean
    Get
      ' True when modMain.IsUserInteractive returns False; StopRunning uses this to choose between
      ' the service path and the form path.
      Return Not modMain.IsUserInteractive()
    End Get
  End Property

  Public ReadOnly Property IsLicense() As Boolean
    Get
      Return mIsLicense
    End Get
  End Property

  Public ReadOnly Property IsSoftwareLicense() As Boolean
    Get
      Return mIsSoftwareLicense
    End Get
  End Property

  Public ReadOnly Property IsHardwareLicense() As Boolean
    Get
      Return mIsHardwareLicense
    End Get
  End Property

  Public ReadOnly Property FormMain() As frmMain
    Get
      Return mFormMain
    End Get
  End Property

  Public Property Logger() As Log
    Get
      Return mLogger
    End Get
    Set(ByVal value As Log)
      mLogger = value
    End Set
  End Property

  Public ReadOnly Property HTMLHelp() As Configurazione.HTMLHelp
    Get
      Return mHTMLHelp
    End Get
  End Property

  Public ReadOnly Property HelpPrefix() As String
    Get
      Return "UA\"
    End Get
  End Property

  Public ReadOnly Property License() As License
    Get
      Return mLicense
    End Get
  End Property

  Public ReadOnly Property Config() As Configuration
    Get
      Return mConfig
    End Get
  End Property

  Public Property Setting() As Settings
    Get
      Return mSetting
    End Get
    Set(ByVal value As Settings)
      mSetting = value
    End Set
  End Property

  Public Property Chiusura() As Boolean
    Get
      Return mChiusura
    End Get
    Set(ByVal value As Boolean)
      mChiusura = value
    End Set
  End Property

  Public Overridable Property Progetto() As Driver.Project
    Get
      Return mProgetto
    End Get
    Set(ByVal value As Driver.Project)
      mProgetto = value
    End Set
  End Property

  Public ReadOnly Property FileImpostazioni As String
    Get
      Return App.FileImpostazioni
    End Get
  End Property

  Public ReadOnly Property FileLog As String
    Get
      Return App.FileLog
    End Get
  End Property

  Public ReadOnly Property FileLicenza As String
    Get
      Return App.FileLicenza
    End Get
  End Property

#End Region

#Region "Stop"

  ''' <summary>
  ''' In service mode, setting ApplicationIsStarted to False runs stopApplication when the driver
  ''' was running. Otherwise the form handles the stop. Both paths then write the same info entry.
  ''' </summary>
  Friend Sub StopRunning()
    If IsService Then
      ApplicationIsStarted = False
    Else
      mFormMain.StopRunning()
    End If
    mLogger.WriteInfo(TestiCommon.strDemoMode, True)
  End Sub

#End Region

#Region "UI"

  Public Overridable Sub UpdateVariableTags()

  End Sub

#End Region

#Region "Service"

#Region "Properties"

  Public ReadOnly Property FileImpostazioniSrv As String
    Get
      ' The folder and file name are concatenated without inserting a separator, so
      ' CartellaImpostazioniGlobali must already end with one.
      Return App.CartellaImpostazioniGlobali & App.Assembly & "Srv.ini"
    End Get
  End Property

  Public ReadOnly Property FileLogSrv As String
    Get
      Return App.CartellaImpostazioniGlobali & App.Assembly & "Srv.log"
    End Get
  End Property

  Public ReadOnly Property FileImpostazioniApp As String
    Get
      Return App.CartellaImpostazioniGlobali & App.Assembly & ".ini"
    End Get
  End Property

  Public ReadOnly Property ServiceLogger() As Log
    Get
      Return mServiceLogger
    End Get
  End Property

  Public ReadOnly Property ServiceSetting() As ServiceSettings
    Get
      Return mServiceSetting
    End Get
  End Property

  Public ReadOnly Property LandadorService() As LandadorService
    Get
      ' Created lazily on first access; InitService reaches it through ServiceBase.Run.
      If mLandadorService Is Nothing Then mLandadorService = New LandadorService(DirectCast(Me, LandadorApplication))
      Return mLandadorService
    End Get
  End Property

#End Region

#Region "Setting"

  ''' <summary>
  ''' Needs mServiceLogger to exist, because it copies that logger's settings into the file. A
  ''' missing settings object is created for FileImpostazioniSrv. The service language is reapplied
  ''' before saving.
  ''' </summary>
  Public Sub SaveServiceSetting()
    If mServiceSetting Is Nothing Then mServiceSetting = New ServiceSettings(FileImpostazioniSrv)
    With mServiceSetting
      .SettingsServiceLog = ServiceLogger.Impostazioni
      setLanguageService()
      .Save()
    End With
  End Sub

  ''' <summary>
  ''' Always saves to FileImpostazioniApp in the global folder, not to the FileImpostazioni path
  ''' that Init restores from.
  ''' </summary>
  Public Sub SaveApplicationSetting()
    If mSetting Is Nothing Then mSetting = New Settings(FileImpostazioniApp)
    With mSetting
      .SettingsLog = Logger.Impostazioni
      .Save(FileImpostazioniApp)
    End With
  End Sub

#End Region

#Region "Start / Stop"

  ''' <summary>
  ''' Acts only when the value changes. The start path notifies clients here, while stopApplication
  ''' notifies them itself. On an exception, clients are still sent the current flag and the error
  ''' goes to the service log.
  ''' </summary>
  Public Property ApplicationIsStarted() As Boolean
    Get
      Return mDriverAvviato
    End Get
    Set(ByVal value As Boolean)
      If mDriverAvviato <> value Then
        Try
          If value = True Then
            startApplication()
            Me.StatusChanged()
          Else
            stopApplication()
          End If
        Catch ex As System.Exception
          Me.StatusChanged()
          mServiceLogger.WriteException(ex.ToString, True)
        End Try
      End If
    End Set
  End Property

  ''' <summary>
  ''' A False return from LeggiFileConfigurazione aborts the start before any connection is made. An
  ''' exception escaping it is only logged, and the start continues.
  ''' </summary>
  Protected Overridable Sub startApplication()
    Try
      If Not LeggiFileConfigurazione() Then Exit Sub
    Catch ex As System.Exception
      mLogger.WriteInfo(ex.ToString, True)
    End Try
    UpdateVariableTags()
    Try
      Logger.WriteInfo(TestiCommon.strOPCServer2 & App.VersioneConRevisione, True)
      ' The license check runs before DriverAvviato is set and before ConnectAll.
      If mIsLicense Then mLicense.LicenseControl(True)
      DriverAvviato = True
      mProgetto.ConnectAll()
    Catch ex As System.Exception
      mLogger.WriteInfo(ex.ToString, True)
    End Try
  End Sub

  ''' <summary>
  ''' The license control is called with False before DisconnectAll. Any exception from these steps
  ''' is logged, and the Set that called this does not see it.
  ''' </summary>
  Protected Overridable Sub stopApplication()
    Try
      If mIsLicense Then mLicense.LicenseControl(False)
      DriverAvviato = False
      mProgetto.DisconnectAll()
      Me.StatusChanged()
      mLogger.WriteInfo(TestiCommon.strOPCServer4, True)
    Catch ex As System.Exception
      mLogger.WriteException(ex.ToString, True)
    End Try
  End Sub

  ''' <summary>
  ''' Disposes the current project and replaces it in every branch, so mProgetto is never left
  ''' disposed. A ProjectFile of length 0 or 1, or a path that does not exist, yields a fresh empty
  ''' project and returns False; CP then stays empty in the load message. Any exception also yields
  ''' an empty project and returns False.
  ''' </summary>
  Public Function LeggiFileConfigurazione() As Boolean
    Dim CP As String = String.Empty
    Dim err As Boolean = False
    Try
      mProgetto.Dispose()
      If mServiceSetting.ProjectFile.Length <= 1 OrElse Not File.Exists(mServiceSetting.ProjectFile) Then
        mProgetto = New Driver.Project
        mProgetto.OpzioniProgetto.DateTimeFormat.Index = mSetting.DateTimeFormat.Index
        err = True
      Else
        CP = mServiceSetting.ProjectFile
        mProgetto = Project.Restore(CP)
      End If
      mLogger.WriteInfo(TestiCommon.ProjectLoad.FormatWith(CP), True)
    Catch ex As System.Exception
      mLogger.WriteError(ex.ToString, True)
      mProgetto = New Project
      mProgetto.OpzioniProgetto.DateTimeFormat.Index = mSetting.DateTimeFormat.Index
      err = True
    End Try
    If err Then
      mLogger.WriteInfo(TestiCommon.LoadRuntimeSettingError, True)
    End If
    Return Not err
  End Function

#End Region

#Region "Service Channel"

  Public ReadOnly Property ServiceHost() As System.ServiceModel.ServiceHost
    Get
      Return mServiceHost
    End Get
  End Property

#Region "Status Changed"

  ''' <summary>
  ''' Sends the running flag and the current log settings, or Nothing when no logger exists yet, to
  ''' every registered channel without checking its state.
  ''' </summary>
  Public Sub StatusChanged()
    Dim lset As ImpostazioniLog = Nothing
    If Not mLogger Is Nothing Then lset = mLogger.Impostazioni
    For Each ch As Communication.ServiceChannel In Communication.ServiceChannel.ServiceChannels
      ch.Callback.ApplicationStatusChange(mDriverAvviato, lset)
    Next
  End Sub

#End Region

#Region "Send Log"

  ''' <summary>
  ''' Installed as the application logger's SendLogDelegate in InitService. It forwards each entry
  ''' only to channels whose state is Opened.
  ''' </summary>
  Private Sub sendLog(ByVal str As String, ByVal tipo As McLog.TipoLog)
    Dim ch As Communication.ServiceChannel
    For Each ch In Communication.ServiceChannel.ServiceChannels
      If ch.ContextChannel.State = CommunicationState.Opened Then
        ch.Callback.SendLog(str, tipo)
      End If
    Next
  End Sub

#End Region

#Region "Service Host"

  ''' <summary>
  ''' A single handler for five host lifecycle events writes a trace line with the host state. On
  ''' Faulted the reference is dropped so that the next StartServiceChannel builds a new host.
  ''' </summary>
  Private Sub mServiceHost_Events(ByVal sender As Object, ByVal e As System.EventArgs) Handles mServiceHost.Closed, mServiceHost.Closing, mServiceHost.Faulted, mServiceHost.Opened, mServiceHost.Opening
    mServiceLogger.WriteTrace(TestiCommon.ServiceHostState.FormatWith(CommunicationStateToString(mServiceHost.State)), True)
    If mServiceHost.State = CommunicationState.Faulted Then
      Try
        mServiceHost = Nothing
      Catch ex As System.Exception
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Maps the six known states to localized texts; any other value falls back to its upper-case
  ''' enum name.
  ''' </summary>
  Friend Function CommunicationStateToString(ByVal s As CommunicationState) As String
    Dim ret As String
    Select Case s
      Case CommunicationState.Closed
        ret = TestiCommon.CommunicationStateClosed
      Case CommunicationState.Closing
        ret = TestiCommon.CommunicationStateClosing
      Case CommunicationState.Created
        ret = TestiCommon.CommunicationStateCreated
      Case CommunicationState.Faulted
        ret = TestiCommon.CommunicationStateFaulted
      Case CommunicationState.Opened
        ret = TestiCommon.CommunicationStateOpened
      Case CommunicationState.Opening
        ret = TestiCommon.CommunicationStateOpening
      Case Else
        ret = s.ToString.ToUpper
    End Select
    Return ret
  End Function

  ''' <summary>
  ''' Does nothing while a host reference exists. A failing Open is logged as an error, and the
  ''' reference is kept.
  ''' </summary>
  Public Sub StartServiceChannel()
    If mServiceHost Is Nothing Then
      mServiceLogger.WriteInfo(TestiCommon.InitServerChannel, True)
      mServiceHost = New System.ServiceModel.ServiceHost(GetType(Communication.ServiceChannel))
      Try
        mServiceHost.Open()
        mServiceLogger.WriteInfo(TestiCommon.InitServerChannelOK, True)
      Catch ex As System.Exception
        mServiceLogger.WriteError(ex.Message, True)
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Returns True only when no host remains. While clients are connected, each is sent
  ''' ShutdownRequest, the one-shot timer is armed and False is returned. When the timer elapses,
  ''' this method runs again on a timer thread, until the channel list is empty and the host is
  ''' closed.
  ''' </summary>
  Public Function StopServiceChannel() As Boolean
    ' Stopping first keeps a direct call from overlapping a pending retry.
    mTimerStopServiceChannel.Stop()
    If Not mServiceHost Is Nothing Then
      If Communication.ServiceChannel.ServiceChannels.Count > 0 Then
        mServiceLogger.WriteInfo(TestiCommon.DisconnectionRequest, True)
        For Each ch As Communication.ServiceChannel In Communication.ServiceChannel.ServiceChannels
          ch.Callback.ShutdownRequest()
        Next
        With mTimerStopServiceChannel
          .AutoReset = False
          .Start()
          Return False
        End With
      Else
        mServiceHost.Close()
        mServiceHost = Nothing
        mServiceLogger.WriteInfo(TestiCommon.ClosedServerChannel, True)
        Return True
      End If
    Else
      Return True
    End If
  End Function

  Private Sub mTimerStopServiceChannel_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mTimerStopServiceChannel.Elapsed
    StopServiceChannel()
  End Sub

#End Region

#End Region

#Region "Init Service"

  ''' <summary>
  ''' Unlike setLanguage, this changes only the UI culture, through My.Application. It pushes that
  ''' culture to TestiCommon and the utility library, then reloads the configuration.
  ''' </summary>
  Friend Sub setLanguageService()
    Dim c As String = "it-IT"
    If mServiceSetting.Language = Languages.Inglese Then c = "en"
    My.Application.ChangeUICulture(c)
    TestiCommon.Culture = My.Application.UICulture
    Global.Landador.Language.SetUtilityLanguage(My.Application.UICulture)
    mConfig.Load()
  End Sub

  ''' <summary>
  ''' The service settings and service log come first so every later step can log. When no log
  ''' settings are stored, tracing is enabled and saved at once. The application log and settings
  ''' are then read from the global folder. ServiceBase.Run blocks until the service ends, so the
  ''' final Flush runs at shutdown.
  ''' </summary>
  Friend Overridable Sub InitService(ByVal isSoftwareLicense As Boolean, ByVal isHardwareLicense As Boolean)
    mServiceSetting = ServiceSettings.RestoreOrEmpty(FileImpostazioniSrv)
    mServiceLogger = New Log("Service Log", FileLogSrv)
    If Not mServiceSetting.SettingsServiceLog Is Nothing Then
      mServiceLogger.Impostazioni = mServiceSetting.SettingsServiceLog
    Else
      mServiceLogger.Impostazioni.OpzioniLogFile.Trace = True
      mServiceSetting.SettingsServiceLog = mServiceLogger.Impostazioni
      SaveServiceSetting()
    End If
    setLanguageService()
    mServiceLogger.WriteInfo(TestiCommon.InitCompleated, True)
    mServiceLogger.Flush()
    mLogger = New Log("Application Log", FileLog)
    mSetting = Settings.RestoreOrEmpty(FileImpostazioniApp)
    If Not mSetting.SettingsLog Is Nothing Then mLogger.Impostazioni = mSetting.SettingsLog
    mIsSoftwareLicense = isSoftwareLicense
    mIsHardwareLicense = isHardwareLicense
    mIsLicense = If(isSoftwareLicense, True, isHardwareLicense)
    mProgetto = New Driver.Project
    mProgetto.OpzioniProgetto.DateTimeFormat.Index = mSetting.DateTimeFormat.Index
    If mIsLicense Then
      mLicense = New License(DirectCast(Me, LandadorApplication))
      mLicense.Init()
      Try
        mServiceLogger.WriteInfo(TestiCommon.LicenzaService & mLicense.LicenzaWindowsServiceOK, True)
      Catch ex As System.Exception
        mServiceLogger.WriteException(ex.ToString, True)
        mServiceLogger.Flush()
      End Try
    End If
    mLogger.SendLogDelegate = AddressOf sendLog
    mServiceLogger.WriteInfo(TestiCommon.StartingService, True)
    Try
      ServiceBase.Run(New ServiceBase() {Me.LandadorService})
    Catch ex As System.Exception
      mServiceLogger.WriteException(ex.ToString, True)
    End Try
    mServiceLogger.Flush()
  End Sub

#End Region

#End Region

#Region "Timer Check License"

  ''' <summary>
  ''' Async Sub runs on a timer thread; the awaited check is not observed by the timer.
  ''' </summary>
  Private Async Sub mTimerCheckLicence_Elapsed(sender As Object, e As ElapsedEventArgs) Handles mTimerCheckLicence.Elapsed
    Await mLicense.CheckIfLicenseIsValid()
  End Sub

#End Region

End Class
#Enable Warning BC42105 ' Le funzioni non possono restituire valori
