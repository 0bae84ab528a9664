<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Private Components declared for the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not components Is Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pbWarning = New System.Windows.Forms.PictureBox
        Me.lblAvvertimento = New System.Windows.Forms.Label
        Me.btnRegistryRemove = New Landador.Controlli.ButtonEx2
        Me.btnRegistryAdd = New Landador.Controlli.ButtonEx2
        Me.btnServiceFilePath = New Landador.Controlli.ButtonEx2
        Me.lblServiceFilePath = New System.Windows.Forms.Label
        Me.lblServiceFilePathLbl = New System.Windows.Forms.Label
        Me.btnServiceStop = New Landador.Controlli.ButtonEx2
        Me.btnServiceStart = New Landador.Controlli.ButtonEx2
        Me.btnDisinstalla = New Landador.Controlli.ButtonEx2
        Me.btnInstalla = New Landador.Controlli.ButtonEx2
        Me.lblStatoServizioLbl = New System.Windows.Forms.Label
        Me.lblStatoServizio = New System.Windows.Forms.Label
        Me.lblStatoInstallazione = New System.Windows.Forms.Label
        Me.lblIsInstalled = New System.Windows.Forms.Label
        Me.gbConnessione = New Landador.Controlli.GroupBoxEx
        Me.btnConnetti = New Landador.Controlli.ButtonEx2
        Me.lblServer = New System.Windows.Forms.Label
        Me.btnDisconnetti = New Landador.Controlli.ButtonEx2
        Me.txtServer = New Landador.Controlli.RegExTextBox2
        Me.gbApplicazione = New Landador.Controlli.GroupBoxEx
        Me.lblStatoApplicazione = New System.Windows.Forms.Label
        Me.btnAppLogOptions = New Landador.Controlli.ButtonEx2
        Me.lblStatoApplicazioneLbl = New System.Windows.Forms.Label
        Me.btnStopApplication = New Landador.Controlli.ButtonEx2
        Me.btnStartApplication = New Landador.Controlli.ButtonEx2
        Me.gbOpzioni = New Landador.Controlli.GroupBoxEx
        Me.lblExitWithNoClient = New System.Windows.Forms.Label
        Me.chkExitWithNoClient = New System.Windows.Forms.CheckBox
        Me.gbLingua = New Landador.Controlli.GroupBoxEx
        Me.rbItaliano = New System.Windows.Forms.RadioButton
        Me.rbInglese = New System.Windows.Forms.RadioButton
        Me.chkStartAppOnStart = New System.Windows.Forms.CheckBox
        Me.btnInviaModifiche = New Landador.Controlli.ButtonEx2
        Me.lblStartAppOnStart = New System.Windows.Forms.Label
        Me.btnOpenProjectFile = New Landador.Controlli.ButtonEx2
        Me.lblProjectFile = New System.Windows.Forms.Label
        Me.lblProjectFileLbl = New System.Windows.Forms.Label
        Me.lblStartChannelOnStart = New System.Windows.Forms.Label
        Me.btnServiceLogOptions = New Landador.Controlli.ButtonEx2
        Me.chkStartChannelOnStart = New System.Windows.Forms.CheckBox
        Me.Timer1Secondo = New System.Windows.Forms.Timer(Me.components)
        Me.CultureManager1 = New Landador.Utils.CultureManager(Me.components)
        Me.mnuStrip = New System.Windows.Forms.MenuStrip
        Me.msFile = New System.Windows.Forms.ToolStripMenuItem
        Me.msFileEsci = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumenti = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiOpzioni = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.msStrumentiItaliano = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiInglese = New System.Windows.Forms.ToolStripMenuItem
        Me.msAiuto = New System.Windows.Forms.ToolStripMenuItem
        Me.msAiutoAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.ss = New System.Windows.Forms.StatusStrip
        Me.slSimulation = New System.Windows.Forms.ToolStripStatusLabel
        Me.slData = New System.Windows.Forms.ToolStripStatusLabel
        Me.slOra = New System.Windows.Forms.ToolStripStatusLabel
        Me.TabControl = New Landador.Controlli.TabControlEx
        Me.tpInstall = New System.Windows.Forms.TabPage
        Me.lblBordo = New System.Windows.Forms.Label
        Me.tpConnect = New System.Windows.Forms.TabPage
        Me.tpLogApp = New System.Windows.Forms.TabPage
        Me.ctlLogApp = New Landador.McLog.LoggerControl
        Me.tpLogSrv = New System.Windows.Forms.TabPage
        Me.ctlLogServizio = New Landador.McLog.LoggerControl
        Me.MyImageList1 = New Landador.Controlli.IconImageList
        CType(Me.pbWarning, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbConnessione.SuspendLayout()
        Me.gbApplicazione.SuspendLayout()
        Me.gbOpzioni.SuspendLayout()
        Me.gbLingua.SuspendLayout()
        Me.mnuStrip.SuspendLayout()
        Me.ss.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.tpInstall.SuspendLayout()
        Me.tpConnect.SuspendLayout()
        Me.tpLogApp.SuspendLayout()
        Me.tpLogSrv.SuspendLayout()
        Me.SuspendLayout()
        '
        'pbWarning
        '
        resources.ApplyResources(Me.pbWarning, "pbWarning")
        Me.pbWarning.Name = "pbWarning"
        Me.pbWarning.TabStop = False
        '
        'lblAvvertimento
        '
        resources.ApplyResources(Me.lblAvvertimento, "lblAvvertimento")
        Me.lblAvvertimento.ForeColor = System.Drawing.Color.Red
        Me.lblAvvertimento.Name = "lblAvvertimento"
        '
        'btnRegistryRemove
        '
        resources.ApplyResources(Me.btnRegistryRemove, "btnRegistryRemove")
        Me.btnRegistryRemove.Name = "btnRegistryRemove"
        Me.btnRegistryRemove.UseVisualStyleBackColor = True
        '
        'btnRegistryAdd
        '
        resources.ApplyResources(Me.btnRegistryAdd, "btnRegistryAdd")
        Me.btnRegistryAdd.Name = "btnRegistryAdd"
        Me.btnRegistryAdd.UseVisualStyleBackColor = True
        '
        'btnServiceFilePath
        '
        resources.ApplyResources(Me.btnServiceFilePath, "btnServiceFilePath")
        Me.MyImageList1.SetImageList(Me.btnServiceFilePath, CType(resources.GetObject("btnServiceFilePath.ImageList"), Boolean))
        Me.btnServiceFilePath.Name = "btnServiceFilePath"
        Me.btnServiceFilePath.UseVisualStyleBackColor = True
        '
        'lblServiceFilePath
        '
        resources.ApplyResources(Me.lblServiceFilePath, "lblServiceFilePath")
        Me.lblServiceFilePath.BackColor = System.Drawing.SystemColors.Window
        Me.lblServiceFilePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblServiceFilePath.Name = "lblServiceFilePath"
        '
        'lblServiceFilePathLbl
        '
        resources.ApplyResources(Me.lblServiceFilePathLbl, "lblServiceFilePathLbl")
        Me.lblServiceFilePathLbl.Name = "lblServiceFilePathLbl"
        '
        'btnServiceStop
        '
        resources.ApplyResources(Me.btnServiceStop, "btnServiceStop")
        Me.btnServiceStop.Name = "btnServiceStop"
        Me.btnServiceStop.UseVisualStyleBackColor = True
        '
        'btnServiceStart
        '
        resources.ApplyResources(Me.btnServiceStart, "btnServiceStart")
        Me.btnServiceStart.Name = "btnServiceStart"
        Me.btnServiceStart.UseVisualStyleBackColor = True
        '
        'btnDisinstalla
        '
        resources.ApplyResources(Me.btnDisinstalla, "btnDisinstalla")
        Me.btnDisinstalla.Name = "btnDisinstalla"
        Me.btnDisinstalla.UseVisualStyleBackColor = True
        '
        'btnInstalla
        '
        resources.ApplyResources(Me.btnInstalla, "btnInstalla")
        Me.btnInstalla.Name = "btnInstalla"
        Me.btnInstalla.UseVisualStyleBackColor = True
        '
        'lblStatoServizioLbl
        '
        resources.ApplyResources(Me.lblStatoServizioLbl, "lblStatoServizioLbl")
        Me.lblStatoServizioLbl.Name = "lblStatoServizioLbl"
        '
        'lblStatoServizio
        '
        Me.lblStatoServizio.BackColor = System.Drawing.SystemColors.Window
        Me.lblStatoServizio.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblStatoServizio, "lblStatoServizio")
        Me.lblStatoServizio.ForeColor = System.Drawing.Color.Yellow
        Me.lblStatoServizio.Name = "lblStatoServizio"
        '
        'lblStatoInstallazione
        '
        resources.ApplyResources(Me.lblStatoInstallazione, "lblStatoInstallazione")
        Me.lblStatoInstallazione.Name = "lblStatoInstallazione"
        '
        'lblIsInstalled
        '
        Me.lblIsInstalled.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblIsInstalled.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblIsInstalled, "lblIsInstalled")
        Me.lblIsInstalled.ForeColor = System.Drawing.Color.Yellow
        Me.lblIsInstalled.Name = "lblIsInstalled"
        '
        'gbConnessione
        '
        resources.ApplyResources(Me.gbConnessione, "gbConnessione")
        Me.gbConnessione.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.gbConnessione.Controls.Add(Me.btnConnetti)
        Me.gbConnessione.Controls.Add(Me.lblServer)
        Me.gbConnessione.Controls.Add(Me.btnDisconnetti)
        Me.gbConnessione.Controls.Add(Me.txtServer)
        Me.gbConnessione.Name = "gbConnessione"
        Me.gbConnessione.TabStop = False
        '
        'btnConnetti
        '
        resources.ApplyResources(Me.btnConnetti, "btnConnetti")
        Me.btnConnetti.Name = "btnConnetti"
        Me.btnConnetti.UseVisualStyleBackColor = True
        '
        'lblServer
        '
        resources.ApplyResources(Me.lblServer, "lblServer")
        Me.lblServer.Name = "lblServer"
        '
        'btnDisconnetti
        '
        resources.ApplyResources(Me.btnDisconnetti, "btnDisconnetti")
        Me.btnDisconnetti.Name = "btnDisconnetti"
        Me.btnDisconnetti.UseVisualStyleBackColor = True
        '
        'txtServer
        '
        Me.txtServer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtServer, "txtServer")
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Pattern = "^((((25[0-5]|2[0-4][0-9]|1[0-9][0-9]|[1-9][0-9]|[0-9])\.){3}(25[0-5]|2[0-4][0-9]|" & _
            "1[0-9][0-9]|[1-9][0-9]|[0-9]))(:\d{1,5})?|(\\\\[a-zA-Z]\w*\\[a-zA-Z]\w*|[a-zA-Z]\w*)(:\" & _
            "d{1,5})?)$"
        Me.txtServer.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.addr_inet
        Me.txtServer.RegExType = Landador.RegularExpressions.RegExp.Patterns.addr_inet
        '
        'gbApplicazione
        '
        resources.ApplyResources(Me.gbApplicazione, "gbApplicazione")
        Me.gbApplicazione.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.gbApplicazione.Controls.Add(Me.lblStatoApplicazione)
        Me.gbApplicazione.Controls.Add(Me.btnAppLogOptions)
        Me.gbApplicazione.Controls.Add(Me.lblStatoApplicazioneLbl)
        Me.gbApplicazione.Controls.Add(Me.btnStopApplication)
        Me.gbApplicazione.Controls.Add(Me.btnStartApplication)
        Me.gbApplicazione.Name = "gbApplicazione"
        Me.gbApplicazione.TabStop = False
        '
        'lblStatoApplicazione
        '
        Me.lblStatoApplicazione.BackColor = System.Drawing.Color.White
        Me.lblStatoApplicazione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblStatoApplicazione, "lblStatoApplicazione")
        Me.lblStatoApplicazione.ForeColor = System.Drawing.Color.Yellow
        Me.lblStatoApplicazione.Name = "lblStatoApplicazione"
        '
        'btnAppLogOptions
        '
        resources.ApplyResources(Me.btnAppLogOptions, "btnAppLogOptions")
        Me.btnAppLogOptions.Name = "btnAppLogOptions"
        Me.btnAppLogOptions.UseVisualStyleBackColor = True
        '
        'lblStatoApplicazioneLbl
        '
        resources.ApplyResources(Me.lblStatoApplicazioneLbl, "lblStatoApplicazioneLbl")
        Me.lblStatoApplicazioneLbl.Name = "lblStatoApplicazioneLbl"
        '
        'btnStopApplication
        '
        resources.ApplyResources(Me.btnStopApplication, "btnStopApplication")
        Me.btnStopApplication.Name = "btnStopApplication"
        Me.btnStopApplication.UseVisualStyleBackColor = True
        '
        'btnStartApplication
        '
        resources.ApplyResources(Me.btnStartApplication, "btnStartApplication")
        Me.btnStartApplication.Name = "btnStartApplication"
        Me.btnStartApplication.UseVisualStyleBackColor = True
        '
        'gbOpzioni
        '
        resources.ApplyResources(Me.gbOpzioni, "gbOpzioni")
        Me.gbOpzioni.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.gbOpzioni.Controls.Add(Me.lblExitWithNoClient)
        Me.gbOpzioni.Controls.Add(Me.chkExitWithNoClient)
        Me.gbOpzioni.Controls.Add(Me.gbLingua)
        Me.gbOpzioni.Controls.Add(Me.chkStartAppOnStart)
        Me.gbOpzioni.Controls.Add(Me.btnInviaModifiche)
        Me.gbOpzioni.Controls.Add(Me.lblStartAppOnStart)
        Me.gbOpzioni.Controls.Add(Me.btnOpenProjectFile)
        Me.gbOpzioni.Controls.Add(Me.lblProjectFile)
        Me.gbOpzioni.Controls.Add(Me.lblProjectFileLbl)
        Me.gbOpzioni.Controls.Add(Me.lblStartChannelOnStart)
        Me.gbOpzioni.Controls.Add(Me.btnServiceLogOptions)
        Me.gbOpzioni.Controls.Add(Me.chkStartChannelOnStart)
        Me.gbOpzioni.Name = "gbOpzioni"
        Me.gbOpzioni.TabStop = False
        '
        'lblExitWithNoClient
        '
        resources.ApplyResources(Me.lblExitWithNoClient, "lblExitWithNoClient")
        Me.lblExitWithNoClient.Name = "lblExitWithNoClient"
        '
        'chkExitWithNoClient
        '
        resources.ApplyResources(Me.chkExitWithNoClient, "chkExitWithNoClient")
        Me.chkExitWithNoClient.Name = "chkExitWithNoClient"
        Me.chkExitWithNoClient.UseVisualStyleBackColor = True
        '
        'gbLingua
        '
        Me.gbLingua.BorderColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.gbLingua.Controls.Add(Me.rbItaliano)
        Me.gbLingua.Controls.Add(Me.rbInglese)
        resources.ApplyResources(Me.gbLingua, "gbLingua")
        Me.gbLingua.Name = "gbLingua"
        Me.gbLingua.TabStop = False
        '
        'rbItaliano
        '
        resources.ApplyResources(Me.rbItaliano, "rbItaliano")
        Me.rbItaliano.Name = "rbItaliano"
        Me.rbItaliano.TabStop = True
        Me.rbItaliano.UseVisualStyleBackColor = True
        '
        'rbInglese
        '
        resources.ApplyResources(Me.rbInglese, "rbInglese")
        Me.rbInglese.Name = "rbInglese"
        Me.rbInglese.TabStop = True
        Me.rbInglese.UseVisualStyleBackColor = True
        '
        'chkStartAppOnStart
        '
        resources.ApplyResources(Me.chkStartAppOnStart, "chkStartAppOnStart")
        Me.chkStartAppOnStart.Name = "chkStartAppOnStart"
        Me.chkStartAppOnStart.UseVisualStyleBackColor = True
        '
        'btnInviaModifiche
        '
        resources.ApplyResources(Me.btnInviaModifiche, "btnInviaModifiche")
        Me.btnInviaModifiche.Name = "btnInviaModifiche"
        Me.btnInviaModifiche.UseVisualStyleBackColor = True
        '
        'lblStartAppOnStart
        '
        resources.ApplyResources(Me.lblStartAppOnStart, "lblStartAppOnStart")
        Me.lblStartAppOnStart.Name = "lblStartAppOnStart"
        '
        'btnOpenProjectFile
        '
        resources.ApplyResources(Me.btnOpenProjectFile, "btnOpenProjectFile")
        Me.MyImageList1.SetImageList(Me.btnOpenProjectFile, CType(resources.GetObject("btnOpenProjectFile.ImageList"), Boolean))
        Me.btnOpenProjectFile.Name = "btnOpenProjectFile"
        Me.btnOpenProjectFile.UseVisualStyleBackColor = True
        '
        'lblProjectFile
        '
        resources.ApplyResources(Me.lblProjectFile, "lblProjectFile")
        Me.lblProjectFile.BackColor = System.Drawing.Color.White
        Me.lblProjectFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProjectFile.Name = "lblProjectFile"
        '
        'lblProjectFileLbl
        '
        resources.ApplyResources(Me.lblProjectFileLbl, "lblProjectFileLbl")
        Me.lblProjectFileLbl.Name = "lblProjectFileLbl"
        '
        'lblStartChannelOnStart
        '
        resources.ApplyResources(Me.lblStartChannelOnStart, "lblStartChannelOnStart")
        Me.lblStartChannelOnStart.Name = "lblStartChannelOnStart"
        '
        'btnServiceLogOptions
        '
        resources.ApplyResources(Me.btnServiceLogOptions, "btnServiceLogOptions")
        Me.btnServiceLogOptions.Name = "btnServiceLogOptions"
        Me.btnServiceLogOptions.UseVisualStyleBackColor = True
        '
        'chkStartChannelOnStart
        '
        resources.ApplyResources(Me.chkStartChannelOnStart, "chkStartChannelOnStart")
        Me.chkStartChannelOnStart.Name = "chkStartChannelOnStart"
        Me.chkStartChannelOnStart.UseVisualStyleBackColor = True
        '
        'Timer1Secondo
        '
        Me.Timer1Secondo.Enabled = True
        Me.Timer1Secondo.Interval = 1000
        '
        'CultureManager1
        '
        Me.CultureManager1.ManagedControl = Me
        '
        'mnuStrip
        '
        Me.MyImageList1.SetImageList(Me.mnuStrip, CType(resources.GetObject("mnuStrip.ImageList"), Boolean))
        Me.mnuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msFile, Me.msStrumenti, Me.msAiuto})
        resources.ApplyResources(Me.mnuStrip, "mnuStrip")
        Me.mnuStrip.Name = "mnuStrip"
        '
        'msFile
        '
        Me.msFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msFileEsci})
        Me.msFile.Name = "msFile"
        resources.ApplyResources(Me.msFile, "msFile")
        '
        'msFileEsci
        '
        resources.ApplyResources(Me.msFileEsci, "msFileEsci")
        Me.MyImageList1.SetImageKeyTSI(Me.msFileEsci, resources.GetString("msFileEsci.ImageKeyTSI"))
        Me.msFileEsci.Name = "msFileEsci"
        '
        'msStrumenti
        '
        Me.msStrumenti.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msStrumentiOpzioni, Me.msStrumentiSep1, Me.msStrumentiItaliano, Me.msStrumentiInglese})
        Me.msStrumenti.Name = "msStrumenti"
        resources.ApplyResources(Me.msStrumenti, "msStrumenti")
        '
        'msStrumentiOpzioni
        '
        resources.ApplyResources(Me.msStrumentiOpzioni, "msStrumentiOpzioni")
        Me.MyImageList1.SetImageKeyTSI(Me.msStrumentiOpzioni, resources.GetString("msStrumentiOpzioni.ImageKeyTSI"))
        Me.msStrumentiOpzioni.Name = "msStrumentiOpzioni"
        '
        'msStrumentiSep1
        '
        Me.msStrumentiSep1.Name = "msStrumentiSep1"
        resources.ApplyResources(Me.msStrumentiSep1, "msStrumentiSep1")
        '
        'msStrumentiItaliano
        '
        resources.ApplyResources(Me.msStrumentiItaliano, "msStrumentiItaliano")
        Me.MyImageList1.SetImageKeyTSI(Me.msStrumentiItaliano, resources.GetString("msStrumentiItaliano.ImageKeyTSI"))
        Me.msStrumentiItaliano.Name = "msStrumentiItaliano"
        '
        'msStrumentiInglese
        '
        resources.ApplyResources(Me.msStrumentiInglese, "msStrumentiInglese")
        Me.MyImageList1.SetImageKeyTSI(Me.msStrumentiInglese, resources.GetString("msStrumentiInglese.ImageKeyTSI"))
        Me.msStrumentiInglese.Name = "msStrumentiInglese"
        '
        'msAiuto
        '
        Me.msAiuto.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msAiutoAbout})
        Me.msAiuto.Name = "msAiuto"
        resources.ApplyResources(Me.msAiuto, "msAiuto")
        '
        'msAiutoAbout
        '
        Me.msAiutoAbout.Name = "msAiutoAbout"
        resources.ApplyResources(Me.msAiutoAbout, "msAiutoAbout")
        '
        'ss
        '
        Me.MyImageList1.SetImageList(Me.ss, CType(resources.GetObject("ss.ImageList"), Boolean))
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slSimulation, Me.slData, Me.slOra})
        resources.ApplyResources(Me.ss, "ss")
        Me.ss.Name = "ss"
        Me.ss.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        '
        'slSimulation
        '
        resources.ApplyResources(Me.slSimulation, "slSimulation")
        Me.slSimulation.ForeColor = System.Drawing.Color.Red
        Me.slSimulation.Name = "slSimulation"
        Me.slSimulation.Spring = True
        '
        'slData
        '
        resources.ApplyResources(Me.slData, "slData")
        Me.slData.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.slData.BorderStyle = System.Windows.Forms.Border3DStyle.Bump
        Me.slData.Margin = New System.Windows.Forms.Padding(0, 1, -2, 2)
        Me.slData.Name = "slData"
        '
        'slOra
        '
        resources.ApplyResources(Me.slOra, "slOra")
        Me.slOra.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.slOra.BorderStyle = System.Windows.Forms.Border3DStyle.Bump
        Me.slOra.Margin = New System.Windows.Forms.Padding(0, 1, 10, 2)
        Me.slOra.Name = "slOra"
        '
        'TabControl
        '
        Me.TabControl.Bevel = True
        Me.TabControl.Controls.Add(Me.tpInstall)
        Me.TabControl.Controls.Add(Me.tpConnect)
        Me.TabControl.Controls.Add(Me.tpLogApp)
        Me.TabControl.Controls.Add(Me.tpLogSrv)
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.MyImageList1.SetImageList(Me.TabControl, CType(resources.GetObject("TabControl.ImageList"), Boolean))
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl.TabColorDarker = True
        Me.TabControl.UseBackColorBehindTabs = True
        '
        'tpInstall
        '
        Me.tpInstall.Controls.Add(Me.pbWarning)
        Me.tpInstall.Controls.Add(Me.lblServiceFilePathLbl)
        Me.tpInstall.Controls.Add(Me.lblAvvertimento)
        Me.tpInstall.Controls.Add(Me.lblIsInstalled)
        Me.tpInstall.Controls.Add(Me.btnRegistryRemove)
        Me.tpInstall.Controls.Add(Me.lblStatoInstallazione)
        Me.tpInstall.Controls.Add(Me.btnRegistryAdd)
        Me.tpInstall.Controls.Add(Me.lblStatoServizio)
        Me.tpInstall.Controls.Add(Me.btnServiceFilePath)
        Me.tpInstall.Controls.Add(Me.lblStatoServizioLbl)
        Me.tpInstall.Controls.Add(Me.lblServiceFilePath)
        Me.tpInstall.Controls.Add(Me.btnInstalla)
        Me.tpInstall.Controls.Add(Me.btnDisinstalla)
        Me.tpInstall.Controls.Add(Me.btnServiceStop)
        Me.tpInstall.Controls.Add(Me.btnServiceStart)
        Me.tpInstall.Controls.Add(Me.lblBordo)
        resources.ApplyResources(Me.tpInstall, "tpInstall")
        Me.tpInstall.Name = "tpInstall"
        '
        'lblBordo
        '
        Me.lblBordo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblBordo, "lblBordo")
        Me.lblBordo.ForeColor = System.Drawing.Color.Red
        Me.lblBordo.Name = "lblBordo"
        '
        'tpConnect
        '
        Me.tpConnect.Controls.Add(Me.gbConnessione)
        Me.tpConnect.Controls.Add(Me.gbApplicazione)
        Me.tpConnect.Controls.Add(Me.gbOpzioni)
        resources.ApplyResources(Me.tpConnect, "tpConnect")
        Me.tpConnect.Name = "tpConnect"
        '
        'tpLogApp
        '
        Me.tpLogApp.Controls.Add(Me.ctlLogApp)
        resources.ApplyResources(Me.tpLogApp, "tpLogApp")
        Me.tpLogApp.Name = "tpLogApp"
        '
        'ctlLogApp
        '
        resources.ApplyResources(Me.ctlLogApp, "ctlLogApp")
        Me.ctlLogApp.Name = "ctlLogApp"
        Me.ctlLogApp.ShowAutoscroll = True
        '
        'tpLogSrv
        '
        Me.tpLogSrv.Controls.Add(Me.ctlLogServizio)
        resources.ApplyResources(Me.tpLogSrv, "tpLogSrv")
        Me.tpLogSrv.Name = "tpLogSrv"
        '
        'ctlLogServizio
        '
        resources.ApplyResources(Me.ctlLogServizio, "ctlLogServizio")
        Me.ctlLogServizio.Name = "ctlLogServizio"
        Me.ctlLogServizio.ShowAutoscroll = True
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.mnuStrip)
        Me.Name = "frmMain"
        CType(Me.pbWarning, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbConnessione.ResumeLayout(False)
        Me.gbConnessione.PerformLayout()
        Me.gbApplicazione.ResumeLayout(False)
        Me.gbOpzioni.ResumeLayout(False)
        Me.gbLingua.ResumeLayout(False)
        Me.gbLingua.PerformLayout()
        Me.mnuStrip.ResumeLayout(False)
        Me.mnuStrip.PerformLayout()
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        Me.TabControl.ResumeLayout(False)
        Me.tpInstall.ResumeLayout(False)
        Me.tpConnect.ResumeLayout(False)
        Me.tpLogApp.ResumeLayout(False)
        Me.tpLogApp.PerformLayout()
        Me.tpLogSrv.ResumeLayout(False)
        Me.tpLogSrv.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1Secondo As System.Windows.Forms.Timer
    Friend WithEvents lblStatoServizioLbl As System.Windows.Forms.Label
    Friend WithEvents lblStatoServizio As System.Windows.Forms.Label
    Friend WithEvents lblStatoInstallazione As System.Windows.Forms.Label
    Friend WithEvents lblIsInstalled As System.Windows.Forms.Label
    Friend WithEvents gbApplicazione As Landador.Controlli.GroupBoxEx
    Friend WithEvents lblStatoApplicazione As System.Windows.Forms.Label
    Friend WithEvents btnAppLogOptions As Landador.Controlli.ButtonEx2
    Friend WithEvents lblStatoApplicazioneLbl As System.Windows.Forms.Label
    Friend WithEvents btnStopApplication As Landador.Controlli.ButtonEx2
    Friend WithEvents btnStartApplication As Landador.Controlli.ButtonEx2
    Friend WithEvents gbOpzioni As Landador.Controlli.GroupBoxEx
    Friend WithEvents chkStartAppOnStart As System.Windows.Forms.CheckBox
    Friend WithEvents btnInviaModifiche As Landador.Controlli.ButtonEx2
    Friend WithEvents lblStartAppOnStart As System.Windows.Forms.Label
    Friend WithEvents btnOpenProjectFile As Landador.Controlli.ButtonEx2
    Friend WithEvents lblProjectFile As System.Windows.Forms.Label
    Friend WithEvents lblProjectFileLbl As System.Windows.Forms.Label
    Friend WithEvents lblStartChannelOnStart As System.Windows.Forms.Label
    Friend WithEvents btnServiceLogOptions As Landador.Controlli.ButtonEx2
    Friend WithEvents chkStartChannelOnStart As System.Windows.Forms.CheckBox
    Friend WithEvents btnDisconnetti As Landador.Controlli.ButtonEx2
    Friend WithEvents btnConnetti As Landador.Controlli.ButtonEx2
    Friend WithEvents btnInstalla As Landador.Controlli.ButtonEx2
    Friend WithEvents btnServiceStop As Landador.Controlli.ButtonEx2
    Friend WithEvents btnServiceStart As Landador.Controlli.ButtonEx2
    Friend WithEvents btnDisinstalla As Landador.Controlli.ButtonEx2
    Friend WithEvents txtServer As Landador.Controlli.RegExTextBox2
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents gbConnessione As Landador.Controlli.GroupBoxEx
    Friend WithEvents btnServiceFilePath As Landador.Controlli.ButtonEx2
    Friend WithEvents lblServiceFilePath As System.Windows.Forms.Label
    Friend WithEvents lblServiceFilePathLbl As System.Windows.Forms.Label
    Friend WithEvents CultureManager1 As Landador.Utils.CultureManager
    Friend WithEvents lblExitWithNoClient As System.Windows.Forms.Label
    Friend WithEvents rbInglese As System.Windows.Forms.RadioButton
    Friend WithEvents rbItaliano As System.Windows.Forms.RadioButton
    Friend WithEvents btnRegistryRemove As Landador.Controlli.ButtonEx2
    Friend WithEvents btnRegistryAdd As Landador.Controlli.ButtonEx2
    Friend WithEvents chkExitWithNoClient As System.Windows.Forms.CheckBox
    Friend WithEvents gbLingua As Landador.Controlli.GroupBoxEx
    Friend WithEvents lblAvvertimento As System.Windows.Forms.Label
    Friend WithEvents pbWarning As System.Windows.Forms.PictureBox
    Friend WithEvents mnuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents msFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileEsci As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumenti As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiOpzioni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msStrumentiItaliano As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiInglese As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiutoAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ss As System.Windows.Forms.StatusStrip
    Friend WithEvents slSimulation As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents slData As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents slOra As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TabControl As Landador.Controlli.TabControlEx
    Friend WithEvents tpInstall As TabPage
    Friend WithEvents tpConnect As TabPage
    Friend WithEvents tpLogApp As TabPage
    Friend WithEvents tpLogSrv As TabPage
    Friend WithEvents ctlLogApp As Landador.McLog.LoggerControl
    Friend WithEvents ctlLogServizio As Landador.McLog.LoggerControl
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
    Friend WithEvents lblBordo As System.Windows.Forms.Label

End Class
