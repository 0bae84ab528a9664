Imports System.ComponentModel
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Timers
Imports Landador.Extensions
Imports Landador.McLog
Imports Landador.Controlli
Imports Landador.Configurazione
Imports Landador.Utils

''' <summary>
''' Manages a Windows service and a duplex net.tcp client connection to it from one window. Service
''' state comes from querying ServiceController by SERVICE_NAME. A one-second timer and, after start
''' or stop, a 100 ms timer re-run isInstalledToForm, and install and uninstall go through
''' ManagedInstallerClass with console output captured into the service log. startClientChannel
''' opens the channel, and mClientChannel and mChannel are assigned and cleared as a pair. UpdateUI
''' enables controls from whether mChannel is set, mModificato and ApplicationIsStarted. Option
''' edits change mServiceSetting in place and reach the service only through the send button.
''' </summary>
Class frmMain

#Region " Costanti "

    Private Const SUFFISSO_MODIFICATO As String = " *"

#End Region

#Region " Variabili & Oggetti "

    ''' <summary>
    ''' Replaced on every isInstalledToForm call; Nothing means no installed service has the
    ''' expected name, and the rest of the form treats that as "not installed".
    ''' </summary>
    Private mServiceController As System.ServiceProcess.ServiceController = Nothing

    ''' <summary>
    ''' One callback context, created with the form and passed to every channel factory, so server
    ''' callbacks land on the same handler across reconnects.
    ''' </summary>
    Private mInstanceContext As InstanceContext = New InstanceContext(New Communication.ChannelCallbackHandler)
    ''' <summary>
    ''' Typed proxy used for the service calls; the same object is also held in mChannel so its
    ''' state events can be handled.
    ''' </summary>
    Private mClientChannel As Communication.IServiceChannel
    ''' <summary>
    ''' Assigning this WithEvents field attaches the Closed/Faulted/Opening handlers below; setting
    ''' it to Nothing detaches them.
    ''' </summary>
    Private WithEvents mChannel As IChannel

    ''' <summary>
    ''' Settings shown in the options group; the setter fills the controls, and the control handlers
    ''' then write edits back into this same object.
    ''' </summary>
    Private mServiceSetting As ServiceSettings

    ''' <summary>
    ''' True after any option edit; reset when settings are loaded or a connection succeeds, and it
    ''' gates the send button in UpdateUI.
    ''' </summary>
    Private mModificato As Boolean = False

#End Region

#Region " Proprietà "

#Region " Impostazioni finestra "

    ''' <summary>
    ''' Last position and size seen while the window was Normal, so a maximized form saves its
    ''' restore bounds rather than the screen size.
    ''' </summary>
    Private mLeft, mTop As Integer
    Private mWidth, mHeight As Integer 'Dimensioni della form in forma normale

    ''' <summary>
    ''' The getter builds a new snapshot each time; the setter applies the bounds before the window
    ''' state so a maximized window still restores to the saved size.
    ''' </summary>
    Public Property Impostazioni() As ImpostazioniFinestra
        Get
            Dim imp As New ImpostazioniFinestra
            With imp
                .Left = mLeft
                .Top = mTop
                .Width = mWidth
                .Height = mHeight
                .WindowState = Me.WindowState
                .LoggerColumnsWidths.Clear()
                .LoggerColumnsWidths.AddRange(ServiceLogger.LogControl.ColumnsWidth)
            End With
            Return imp
        End Get
        Set(ByVal value As ImpostazioniFinestra)
            With value
                Me.SetBounds(.Left, .Top, .Width, .Height)
                ' A saved Minimized state is never reapplied, so the window never reopens
                ' minimized.
                If Not .WindowState = FormWindowState.Minimized Then Me.WindowState = .WindowState
                ' Lets the resize and layout finish before the log column widths are applied.
                Application.DoEvents()
                If .LoggerColumnsWidths IsNot Nothing Then ServiceLogger.LogControl.ColumnsWidth = .LoggerColumnsWidths
            End With
        End Set
    End Property

    ''' <summary>
    ''' Handles both Resize and Move; in Maximized or Minimized state the fields keep the last
    ''' Normal values.
    ''' </summary>
    Private Sub dimensioni_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize, Me.Move
        If Me.WindowState = FormWindowState.Normal Then
            mLeft = Me.Left
            mTop = Me.Top
            mWidth = Me.Width
            mHeight = Me.Height
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Assigning this loads every option control from the new object and clears the modified flag.
    ''' </summary>
    Public Property ServiceSetting() As ServiceSettings
        Get
            Return Me.mServiceSetting
        End Get
        Set(ByVal value As ServiceSettings)
            Me.mServiceSetting = value
            With Me.mServiceSetting
                Me.chkStartChannelOnStart.Checked = .StartChannelOnStart
                Me.chkStartAppOnStart.Checked = .StartAppOnStart
                Me.lblProjectFile.Text = .ProjectFile
                Me.rbItaliano.Checked = (.Language = Languages.Italiano)
                ' Always the opposite of the Italian button, so exactly one language is checked;
                ' any language other than Italiano shows as English.
                Me.rbInglese.Checked = Not Me.rbItaliano.Checked

            End With
            ' Setting the Checked values above raises the CheckedChanged handlers, which set
            ' mModificato to True, so it is cleared again only after all controls are loaded.
            Me.mModificato = False
            Me.UpdateUI()
        End Set
    End Property

#End Region

#Region " Costruttore "

    Sub New()

        ' Chiamata richiesta da Progettazione finestre.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

#End Region

#Region " Funzioni e routine private - Generali "

    Private Function getIcon() As System.Drawing.Icon
        Return My.Resources.ModSlave
    End Function

    ''' <summary>
    ''' The resource culture is set before any text is read; the "AppIcon" image added here is the
    ''' key setLanguage later gives the About menu item.
    ''' </summary>
    Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.setResourcesCulture()

        Me.Icon = Me.getIcon()

        Me.MyImageList1.ImageList.Images.Add("AppIcon", Me.Icon)

        Me.rendering()

        ' With the form as SynchronizingObject, Elapsed runs on the UI thread, so
        ' isInstalledToForm can touch controls directly.
        Me.mServiceStatusTimer.SynchronizingObject = Me

        Me.mServiceStatusTimer.AutoReset = True

        ' The registry buttons and the exit-with-no-client option are hidden at every start.
        Me.btnRegistryAdd.Visible = False
        Me.btnRegistryRemove.Visible = False
        Me.chkExitWithNoClient.Visible = False
        Me.lblExitWithNoClient.Visible = False


        'Verifica installazione servizio, ...
        Me.isInstalledToForm()
        'Aggiorna interfaccia
        Me.UpdateUI()

        'Impostazioni finestra
        Try
            ' Any failure while restoring saved window settings is swallowed and the designer
            ' layout is kept.
            If Setting.SettingsFinestra IsNot Nothing Then
                Impostazioni = Setting.SettingsFinestra
            End If
        Catch ex As Exception

        End Try

        'Carica le impostazioni nei relativi controlli
        With Setting
            Me.txtServer.Text = .Server
            lblServiceFilePath.Text = .ServiceFilePath

        End With

        ' At load this passes the value already stored, so the culture switch is skipped and only
        ' the title, About text and menu checks are set.
        Me.setLanguage(Setting.Language)

    End Sub

    ''' <summary>
    ''' On a missing file it logs the path as an error and switches to the service log tab, so the
    ''' user sees why install or uninstall did nothing.
    ''' </summary>
    Private Function isServiceFilePathOK() As Boolean

        With Setting

            If IO.File.Exists(.ServiceFilePath) Then
                Return True
            Else
                ServiceLogger.WriteError(Risorse.Testi.FileNotFound.FormatWith(.ServiceFilePath), True)
                Me.TabControl.SelectedTab = Me.tpLogSrv
                Return False
            End If

        End With

    End Function

    ''' <summary>
    ''' The channel is stopped first, then window layout, service log settings and the server text
    ''' are saved on every close before the base handling runs.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)

        ' Mono's service does not see a client process that ends: the session is ended here.
        Me.stopClientChannel()

        With Setting
            .SettingsServiceLog = ServiceLogger.Impostazioni
            .SettingsFinestra = Me.Impostazioni
            .Server = txtServer.Text
            .Save()
        End With

        MyBase.OnClosing(e)
    End Sub

    ''' <summary>
    ''' Uses the Office2007 renderer's top toolstrip color as the shared background for the form,
    ''' menu, status strip and every tab page.
    ''' </summary>
    Private Sub rendering()
        Landador.Controlli.Renderer.Utils.SetManagerRenderer(Landador.Controlli.Renderer.Utils.RendererType.Office2007)
        Dim r As New Landador.Controlli.Renderer.Office2007Renderer
        Me.BackColor = r.Toolstrip.BackgroundTop
        Me.mnuStrip.BackColor = r.Toolstrip.BackgroundTop
        Me.ss.BackColor = r.Toolstrip.BackgroundTop

        For Each tp As TabPage In Me.TabControl.TabPages
            tp.BackColor = r.Toolstrip.BackgroundTop
        Next

        Me.ctlLogApp.HeaderBackColor = ListViewEx.DefaultHeaderBackColor
        Me.ctlLogServizio.HeaderBackColor = Me.ctlLogApp.HeaderBackColor
        Me.TabControl.SelectedTabColor = Me.ctlLogApp.HeaderBackColor

    End Sub

    ''' <summary>
    ''' Besides the clock, re-queries the whole service list every tick, so external installs or
    ''' state changes appear within about a second.
    ''' </summary>
    Private Sub Timer1Secondo_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1Secondo.Tick

        Me.slOra.Text = Now.ToLongTimeString
        Me.slData.Text = Now.ToShortDateString

        Me.isInstalledToForm()

    End Sub

    Private Sub msFileEsci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msFileEsci.Click
        Me.Close()
    End Sub

    Private Sub msStrumentiOpzioni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiOpzioni.Click
        ServiceLogger.ShowSettingForm(Me, Nothing, True, True, True, True, True, True)
    End Sub

    Private Sub msAiutoAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAiutoAbout.Click
        Dim ab As New Finestre.frmAbout
        With ab
            .Width = .Width + 150
            .LogoImage = Risorse.LandadorRes.LogoAboutLandador
            .Web = "http://www.vendor.example"
            .Email = "info@vendor.example"
            .ApplicationName = App.Descrizione
            .Version = App.FullVersionFormatted 'VERSIONE
            .Company = App.Azienda
            .Copyright = App.Copyright
            .ByLandador = False
            .ShowDialog(Me)
        End With
    End Sub

#End Region

#Region " Funzioni e routine private - Servizio "

    ''' <summary>
    ''' The previous controller is disposed before enumerating; the first service whose name equals
    ''' SERVICE_NAME is kept, and the field stays Nothing when none matches.
    ''' </summary>
    Private Sub getServiceController()

        If Me.mServiceController IsNot Nothing Then
            Me.mServiceController.Dispose()
            Me.mServiceController = Nothing
        End If

        Dim srvs As System.ServiceProcess.ServiceController() = System.ServiceProcess.ServiceController.GetServices

        For Each sc As System.ServiceProcess.ServiceController In srvs
            If sc.ServiceName = SERVICE_NAME Then
                Me.mServiceController = sc
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' The five common states get localized text; any other state, such as PausePending, falls back
    ''' to its enum name in capitals, "PAUSEPENDING".
    ''' </summary>
    Private Function srvStatusToString(ByVal s As System.ServiceProcess.ServiceControllerStatus) As String

        Select Case s
            Case System.ServiceProcess.ServiceControllerStatus.Running
                Return Risorse.Testi.SrvStateRunning
            Case System.ServiceProcess.ServiceControllerStatus.Paused
                Return Risorse.Testi.SrvStatePaused
            Case System.ServiceProcess.ServiceControllerStatus.Stopped
                Return Risorse.Testi.SrvStateStopped
            Case System.ServiceProcess.ServiceControllerStatus.StartPending
                Return Risorse.Testi.SrvStateStartPending
            Case System.ServiceProcess.ServiceControllerStatus.StopPending
                Return Risorse.Testi.SrvStateStopPending
            Case Else
                Return s.ToString.ToUpper
        End Select

    End Function

    ''' <summary>
    ''' Recomputes every service-related control from the current controller: Start only when
    ''' Stopped, Stop only when Running, and both disabled in pending states.
    ''' </summary>
    Private Sub isInstalledToForm()

        Me.getServiceController()

        Dim isInstalled As Boolean = (Me.mServiceController IsNot Nothing)

        If isInstalled Then
            lblIsInstalled.Text = Risorse.Testi.ServiceInstalled
            lblIsInstalled.BackColor = Me.mColoreVerde

            Me.lblStatoServizio.Text = Me.srvStatusToString(mServiceController.Status)
            If mServiceController.Status = System.ServiceProcess.ServiceControllerStatus.Running Then
                Me.lblStatoServizio.BackColor = Me.mColoreVerde
            Else
                Me.lblStatoServizio.BackColor = Me.mColoreRosso
            End If

            Select Case Me.mServiceController.Status
                Case System.ServiceProcess.ServiceControllerStatus.Stopped
                    Me.btnServiceStart.Enabled = True
                    Me.btnServiceStop.Enabled = False
                Case System.ServiceProcess.ServiceControllerStatus.Running
                    Me.btnServiceStart.Enabled = False
                    Me.btnServiceStop.Enabled = True
                Case Else
                    Me.btnServiceStart.Enabled = False
                    Me.btnServiceStop.Enabled = False
            End Select

        Else
            lblIsInstalled.Text = Risorse.Testi.ServiceNotInstalled
            lblIsInstalled.BackColor = Me.mColoreRosso

            Me.lblStatoServizio.Text = String.Empty
            Me.lblStatoServizio.BackColor = Me.mColoreBianco

            Me.btnServiceStart.Enabled = False
            Me.btnServiceStop.Enabled = False
        End If

        ' Install needs no installed service; uninstall needs an installed service that is
        ' Stopped.
        Me.btnInstalla.Enabled = Not isInstalled
        Me.btnDisinstalla.Enabled = (isInstalled AndAlso Me.mServiceController.Status = System.ServiceProcess.ServiceControllerStatus.Stopped)

        ' Registry buttons follow the uninstall rule except that they also stay enabled when
        ' nothing is installed.
        If (Not isInstalled) OrElse (isInstalled AndAlso Me.mServiceController.Status = System.ServiceProcess.ServiceControllerStatus.Stopped) Then
            Me.btnRegistryAdd.Enabled = True
            Me.btnRegistryRemove.Enabled = True
        Else
            Me.btnRegistryAdd.Enabled = False
            Me.btnRegistryRemove.Enabled = False
        End If

        ' Without administrator rights every service and registry action is disabled, whatever was
        ' computed above, and the warning controls are shown.
        If Not UserUtils.IsAdministrator Then
            Me.btnServiceStart.Enabled = False
            Me.btnServiceStop.Enabled = False
            Me.btnRegistryAdd.Enabled = False
            Me.btnRegistryRemove.Enabled = False
            Me.btnInstalla.Enabled = False
            Me.btnDisinstalla.Enabled = False
            Me.lblAvvertimento.Visible = True
            Me.pbWarning.Visible = True
            Me.lblBordo.Visible = True
        End If


    End Sub

    ''' <summary>
    ''' InstallHelper reports its progress on the console, so Console.Out is redirected into a
    ''' memory stream for the call and restored before the captured text is read and logged.
    ''' </summary>
    Private Sub btnInstalla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstalla.Click

        If Me.isServiceFilePathOK Then
            Dim saveOut = Console.Out
            Try
                Me.Cursor = Cursors.WaitCursor

                Dim ms As New IO.MemoryStream
                Dim sw As New IO.StreamWriter(ms)

                Console.SetOut(sw)

                System.Configuration.Install.ManagedInstallerClass.InstallHelper(New String() {Setting.ServiceFilePath})

                Console.SetOut(saveOut)
                ' Flushing pushes the buffered writer text into the stream, and the position is
                ' rewound to 0 so the reader starts at the beginning.
                sw.Flush()

                Dim sr As New IO.StreamReader(ms)
                ms.Position = 0
                Dim s As String = sr.ReadToEnd()
                sr.Close()

                sw.Close()

                ServiceLogger.WriteInfo(s.Trim, True)

            Catch ex As Exception
                ' Restoring the console here as well keeps later console output from going to the
                ' abandoned stream after a failed install.
                Console.SetOut(saveOut)
                ServiceLogger.WriteError(ex.ToString, True)
            End Try
            Me.Cursor = Cursors.Default
            ' Runs whether or not the install succeeded, so the buttons match the real service
            ' state.
            Me.isInstalledToForm()
        End If

    End Sub

    Private Sub btnDisinstalla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisinstalla.Click

        If Me.isServiceFilePathOK Then
            Dim saveOut = Console.Out
            Try
                Me.Cursor = Cursors.WaitCursor

                Dim ms As New IO.MemoryStream
                Dim sw As New IO.StreamWriter(ms)

                Console.SetOut(sw)

                ' The "/u" argument makes the same helper uninstall; output capture and logging
                ' work exactly as in btnInstalla_Click.
                System.Configuration.Install.ManagedInstallerClass.InstallHelper(New String() {"/u", Setting.ServiceFilePath})

                Console.SetOut(saveOut)
                sw.Flush()

                Dim sr As New IO.StreamReader(ms)
                ms.Position = 0
                Dim s As String = sr.ReadToEnd()
                sr.Close()

                sw.Close()

                ServiceLogger.WriteInfo(s.Trim, True)

            Catch ex As Exception
                Console.SetOut(saveOut)
                ServiceLogger.WriteError(ex.ToString, True)
            End Try
            Me.Cursor = Cursors.Default
            Me.isInstalledToForm()
        End If

    End Sub

    ''' <summary>
    ''' Start only requests the start; the status timer then polls every 100 ms until the service
    ''' leaves its pending state.
    ''' </summary>
    Private Sub btnServiceStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServiceStart.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.mServiceController.Start()
            Me.mServiceStatusTimer.Start()
            Me.isInstalledToForm()
        Catch ex As Exception
            ServiceLogger.WriteException(ex.Message, True)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The timer is started even if Stop threw, so the display still follows whatever state the
    ''' service reaches.
    ''' </summary>
    Private Sub btnServiceStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServiceStop.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.mServiceController.Stop()
        Catch ex As Exception
            ServiceLogger.WriteException(ex.Message, True)
        End Try
        Me.mServiceStatusTimer.Start()
        Me.isInstalledToForm()
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region " Funzioni e routine private - Canale di comunicazione "

#Region " Funzioni e routine private "

    Private Sub btnConnetti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnetti.Click
        startClientChannel()
    End Sub

    Private Sub btnDisconnetti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisconnetti.Click
        Me.stopClientChannel()
    End Sub

    Private Sub startClientChannel()

        ' 50 * 1024 * 1024 = 52,428,800 bytes, applied to message size, buffer size and per-read
        ' quota so a full configuration fits in one message.
        Dim MAXSIZEBYTES As Integer = 50 * 1024 * 1024 'Dimensione massima della configurazione

        'Avvia il canale di comunicazione verso il server

        Dim addr As New EndpointAddress("net.tcp://" & Setting.Server & "/ServiceServer")
        Dim tcpB As New NetTcpBinding(SecurityMode.None)
        tcpB.MaxReceivedMessageSize = MAXSIZEBYTES
        tcpB.MaxBufferSize = MAXSIZEBYTES
        With tcpB.ReaderQuotas
            .MaxBytesPerRead = MAXSIZEBYTES
        End With
        Dim cf As New System.ServiceModel.DuplexChannelFactory(Of Communication.IServiceChannel)(Me.mInstanceContext, tcpB, addr)

        Try
            ' Mono's duplex channel connects when it is created, so a refused connection surfaces here.
            Me.mClientChannel = cf.CreateChannel
            ' Assigned before Connect so the state event handlers are already attached while the
            ' channel opens.
            Me.mChannel = Me.mClientChannel

            ' Connect, GetSettings and RefreshApplication run in this order; any exception stops
            ' the sequence and only its message is logged.
            Me.mClientChannel.Connect()
            ServiceLogger.WriteInfo(Risorse.Testi.InitConnectionOK.FormatWith(Setting.Server), True)

            Me.mClientChannel.GetSettings()

            Me.mClientChannel.RefreshApplication()

            Me.mModificato = False
            Me.UpdateUI()

        Catch ex As Exception
            ServiceLogger.WriteError(ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' Public so it can be called from outside the form; Disconnect is sent only when the channel
    ''' is Opened, and the references are cleared in every case.
    ''' </summary>
    Public Sub stopClientChannel()

        If Me.mChannel IsNot Nothing Then
            If Me.mChannel.State = CommunicationState.Opened Then

                Try
                    Me.mClientChannel.Disconnect()
                Catch ex As Exception
                    ServiceLogger.WriteError(ex.ToString, True)
                End Try

            End If
        End If

        Me.mChannel = Nothing
        Me.mClientChannel = Nothing

        Me.UpdateUI()

    End Sub

#End Region

#Region " Proprietà "

    Friend ReadOnly Property ClientChannel() As Communication.IServiceChannel
        Get
            Return Me.mClientChannel
        End Get
    End Property

    ''' <summary>
    ''' Connected means a proxy exists and its channel is in the Opened state; a faulted or closing
    ''' channel reports False.
    ''' </summary>
    Friend ReadOnly Property ClientChannelConnected() As Boolean
        Get
            Return (Me.mClientChannel IsNot Nothing AndAlso Me.mChannel.State = CommunicationState.Opened)
        End Get
    End Property

#End Region

#Region " Eventi "

    ''' <summary>
    ''' Clearing both references makes UpdateUI show the disconnected state; UpdateUI re-posts
    ''' itself to the UI thread if this runs on another thread.
    ''' </summary>
    Private Sub mChannel_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mChannel.Closed
        Me.mChannel = Nothing
        Me.mClientChannel = Nothing
        ServiceLogger.WriteTrace("Channel Closed.", True)
        Me.UpdateUI()
    End Sub
    Private Sub mChannel_Opening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mChannel.Opening
        ServiceLogger.WriteTrace("Channel Opening.", True)

    End Sub
    Private Sub mChannel_Closing(ByVal sender As Object, ByVal e As System.EventArgs) Handles mChannel.Closing
        ServiceLogger.WriteTrace("Channel Closing.", True)

    End Sub
    ''' <summary>
    ''' A faulted channel is dropped the same way as a closed one, so the user must press Connect
    ''' again.
    ''' </summary>
    Private Sub mChannel_Faulted(ByVal sender As Object, ByVal e As System.EventArgs) Handles mChannel.Faulted
        Me.mChannel = Nothing
        Me.mClientChannel = Nothing
        ServiceLogger.WriteTrace("Channel Faulted.", True)
        Me.UpdateUI()
    End Sub
    Private Sub mChannel_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles mChannel.Opened
        ServiceLogger.WriteTrace("Channel Opened.", True)

    End Sub

#End Region

#End Region

#Region " Funzioni e routine private - Impostazioni "

#Region " Funzioni e routine private "

    ''' <summary>
    ''' A temporary Log object only hosts the settings dialog; its result is copied into
    ''' mServiceSetting on OK and sent with the other options, and the object is disposed
    ''' afterwards.
    ''' </summary>
    Private Sub btnServiceLogOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServiceLogOptions.Click
        Dim serviceLog As New Log("Log del servizio", False)
        With serviceLog
            .Impostazioni = Me.mServiceSetting.SettingsServiceLog
            If .ShowSettingForm(Me, Nothing, True, True, True, True, True, True) = Windows.Forms.DialogResult.OK Then
                Me.mServiceSetting.SettingsServiceLog = .Impostazioni
                Me.mModificato = True
                Me.UpdateUI()
            End If
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Each option handler writes straight into mServiceSetting and marks the settings modified so
    ''' the send button can enable.
    ''' </summary>
    Private Sub chkStartChannelOnStart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStartChannelOnStart.CheckedChanged
        Me.mServiceSetting.StartChannelOnStart = Me.chkStartChannelOnStart.Checked
        Me.mModificato = True
        Me.UpdateUI()
    End Sub

    Private Sub chkStartAppOnStart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStartAppOnStart.CheckedChanged
        Me.mServiceSetting.StartAppOnStart = Me.chkStartAppOnStart.Checked
        Me.mModificato = True
        Me.UpdateUI()
    End Sub
    Private Sub chkExitWithNoClient_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExitWithNoClient.CheckedChanged
        Me.mServiceSetting.ExitWithNoClient = Me.chkExitWithNoClient.Checked
        Me.mModificato = True
        Me.UpdateUI()
    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler and a switch raises it for each button; the value
    ''' depends only on rbItaliano, so the last call leaves the final choice.
    ''' </summary>
    Private Sub rb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInglese.CheckedChanged, rbItaliano.CheckedChanged
        If rbItaliano.Checked Then
            Me.mServiceSetting.Language = Languages.Italiano
        Else
            Me.mServiceSetting.Language = Languages.Inglese
        End If
        Me.mModificato = True
        Me.UpdateUI()
    End Sub

    ''' <summary>
    ''' Sends the whole settings object; the button is enabled only while connected, modified and
    ''' with the application stopped.
    ''' </summary>
    Private Sub btnInviaModifiche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInviaModifiche.Click
        Me.mClientChannel.SetSettings(Me.mServiceSetting)
    End Sub

#End Region

#End Region

#Region " Funzioni e routine Pubbliche "

    Private Delegate Sub UpdateUIDel()

    'Invoke nell'interfaccia
    Public Sub UpdateUI()

        If Me.InvokeRequired Then

            Dim d As New UpdateUIDel(AddressOf UpdateUI)
            Me.BeginInvoke(d)

        Else

#Region " Connessione "

            ' "Connected" here means only that mChannel is set, which the channel event handlers
            ' and stopClientChannel clear.
            Dim cn As Boolean = (Me.mChannel IsNot Nothing)

            With txtServer
                .Enabled = Not cn
            End With

            ' Connecting needs both no open channel and a server text that passes the text box
            ' validation.
            Me.btnConnetti.Enabled = (Not cn AndAlso txtServer.IsValid)

            Me.btnDisconnetti.Enabled = cn

            Me.btnServiceLogOptions.Enabled = cn

            Me.gbOpzioni.Enabled = cn

            ' Settings can be sent only while the application is stopped.
            Me.btnInviaModifiche.Enabled = (cn AndAlso Me.mModificato AndAlso (Not ApplicationIsStarted))

            Me.btnStartApplication.Enabled = (cn AndAlso Not ApplicationIsStarted)
            Me.btnStopApplication.Enabled = (cn AndAlso ApplicationIsStarted)
            Me.btnAppLogOptions.Enabled = cn

            With Me.lblStatoApplicazione

                If cn Then
                    If ApplicationIsStarted Then
                        .Text = Risorse.Testi.ApplicationStarted
                        .BackColor = Me.mColoreVerde
                    Else
                        .Text = Risorse.Testi.ApplicationStopped
                        .BackColor = Me.mColoreRosso
                    End If
                Else
                    .Text = String.Empty
                    .BackColor = Me.mColoreBianco
                End If

            End With

#End Region

        End If

    End Sub

#End Region

#Region " Variabili & Oggetti "

    ''' <summary>
    ''' Interval 100 ms; AutoReset and the UI-thread SynchronizingObject are set in frm_Load, and it
    ''' runs only between a start/stop click and a stable service state.
    ''' </summary>
    Private WithEvents mServiceStatusTimer As New Timers.Timer(100)

    ''' <summary>
    ''' Shows the server text box validation message next to the control.
    ''' </summary>
    Private mEP As New ErrorProvider

    'Colori
    Private mColoreVerde As System.Drawing.Color = Color.FromArgb(0, 192, 0)

    Private mColoreRosso As System.Drawing.Color = Color.Red

    Private mColoreBianco As System.Drawing.Color = SystemColors.Window

#End Region

#Region " Funzioni e routine private "

    ''' <summary>
    ''' The filter is built from ProjectExtension minus its first character, so ".prj" gives "File
    ''' prj (*.prj)|*.prj".
    ''' </summary>
    Private Sub btnOpenProjectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenProjectFile.Click

        'Selezionare il file da aprire:
        Dim cd As New OpenFileDialog
        With cd
            .Filter = "File {0} (*.{0})|*.{0}".FormatWith(ProjectExtension.RemoveLeft(1))
            .FilterIndex = 1
            .RestoreDirectory = True
            .CheckFileExists = True
            ' The dialog starts in the folder of the current project file; an unusable path is
            ' ignored and the default folder is used.
            If lblProjectFile.Text.IsNotEmptyOrWhiteSpace Then
                Try
                    .InitialDirectory = System.IO.Path.GetDirectoryName(lblProjectFile.Text)
                Catch ex As Exception

                End Try
            End If

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The choice goes into mServiceSetting and is sent only through the send button.
                Me.mServiceSetting.ProjectFile = .FileName
                Me.lblProjectFile.Text = .FileName
                Me.mModificato = True
                Me.UpdateUI()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Only sends the request; the label and buttons change once ApplicationIsStarted reports the
    ''' new state.
    ''' </summary>
    Private Sub btnStartApplication_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartApplication.Click
        Me.mClientChannel.StartApplication()
    End Sub

    Private Sub btnStopApplication_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopApplication.Click
        Me.mClientChannel.StopApplication()
    End Sub

    ''' <summary>
    ''' Unlike the service options, application log settings are sent to the service as soon as the
    ''' dialog returns OK.
    ''' </summary>
    Private Sub btnAppLogOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppLogOptions.Click
        If ApplicationLogger.ShowSettingForm(Me, Nothing, True, True, True, True, True, True) = Windows.Forms.DialogResult.OK Then
            Me.mClientChannel.SetAppSettings(ApplicationLogger.Impostazioni)
        End If
    End Sub

    ''' <summary>
    ''' Stops polling unless the service is installed and in a pending state: no controller stops
    ''' it, Running stops it, Stopped stops it, StartPending keeps it running.
    ''' </summary>
    Private Sub mServiceStatusTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mServiceStatusTimer.Elapsed

        Me.isInstalledToForm()

        If Not (Me.mServiceController IsNot Nothing AndAlso _
         Me.mServiceController.Status <> System.ServiceProcess.ServiceControllerStatus.Running) OrElse _
         Me.mServiceController.Status = System.ServiceProcess.ServiceControllerStatus.Stopped Then
            Me.mServiceStatusTimer.Stop()
        End If

    End Sub

    ''' <summary>
    ''' A valid address is stored in Setting.Server at once and its error cleared; an invalid one
    ''' shows the validator message and leaves the stored server unchanged.
    ''' </summary>
    Private Sub txtServer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtServer.TextChanged
        Dim rxtxt As RegExTextBox2 = DirectCast(sender, RegExTextBox2)
        If rxtxt.IsValid Then
            Me.mEP.SetError(rxtxt, String.Empty)
            Setting.Server = Me.txtServer.Text
        Else
            Me.mEP.SetError(rxtxt, rxtxt.GetErrorMessage)
        End If
        Me.UpdateUI()
    End Sub

    ''' <summary>
    ''' Only a file named after SERVICE_FILE with ".exe" is offered; the path is stored in Setting
    ''' at once, without waiting for close.
    ''' </summary>
    Private Sub btnServiceFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServiceFilePath.Click
        'Selezionare il file da aprire:
        Dim cd As New OpenFileDialog
        With cd
            .Filter = "Service ({0}.exe)|{0}.exe".FormatWith(SERVICE_FILE)
            .FilterIndex = 1
            .RestoreDirectory = True
            .CheckFileExists = True

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Setting.ServiceFilePath = .FileName
                Me.lblServiceFilePath.Text = .FileName
            End If
        End With
    End Sub

#End Region

#Region " Multilingua "

    Private Sub msStrumentiInglese_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiInglese.Click
        Me.setLanguage(Lingue.Inglese)
    End Sub

    Private Sub msStrumentiItaliano_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiItaliano.Click
        Me.setLanguage(Lingue.Italiano)
    End Sub

    ''' <summary>
    ''' The culture work runs only when the language actually changes: "en" for English and "it-IT"
    ''' otherwise, then the resources, menu images, connection controls and service labels are
    ''' refreshed.
    ''' </summary>
    Private Sub setLanguage(ByVal lang As Lingue)
        With Setting
            If .Language <> lang Then
                .Language = lang
                If .Language = Lingue.Inglese Then
                    CultureManager.ApplicationUICulture = New System.Globalization.CultureInfo("en")
                Else
                    CultureManager.ApplicationUICulture = New System.Globalization.CultureInfo("it-IT")
                End If
                Me.setResourcesCulture()

                For Each tsi As ToolStripItem In Me.mnuStrip.Items
                    ' Every top-level menu item must be a ToolStripMenuItem for this cast; each
                    ' drop-down item gets back the image key it already has.
                    For Each dtsi As ToolStripItem In DirectCast(tsi, ToolStripMenuItem).DropDownItems
                        Me.MyImageList1.SetImageKeyTSI(dtsi, Me.MyImageList1.GetImageKeyTSI(dtsi))
                    Next
                Next

                Me.UpdateUI()

                Me.isInstalledToForm()
            End If

        End With

        With Me.msAiutoAbout
            ' Appended only when missing, so repeated calls do not add the name twice.
            If Not .Text.EndsWith(Configurazione.App.Nome) Then .Text &= Configurazione.App.Nome
            Me.MyImageList1.SetImageKeyTSI(Me.msAiutoAbout, "AppIcon")

            'Form text
            Me.Text = " " & Configurazione.App.Descrizione & " - " & Configurazione.App.VersioneFormattata

        End With

        With Setting
            'Selezione lingua
            Me.msStrumentiInglese.Checked = (.Language = Lingue.Inglese)
            Me.msStrumentiItaliano.Checked = (.Language = Lingue.Italiano)
        End With

    End Sub

    ''' <summary>
    ''' Copies the current thread's UI culture into the form's text resources and the utility
    ''' library, so both read strings in the same language.
    ''' </summary>
    Private Sub setResourcesCulture()
        Dim cc As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture
        Risorse.Testi.Culture = cc
        Language.SetUtilityLanguage(cc)
    End Sub

#End Region

    Private Sub btnRegistryAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegistryAdd.Click
    End Sub

    Private Sub btnRegistryRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegistryRemove.Click
    End Sub
End Class
