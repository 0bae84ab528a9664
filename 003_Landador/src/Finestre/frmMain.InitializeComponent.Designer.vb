Namespace Finestre
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pnlSX = New System.Windows.Forms.Panel()
        Me.TV = New Landador.Controlli.TreeViewEx()
        Me.cmsTV = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmTaglia = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmCopia = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmIncolla = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmElimina = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmProprietà = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmConnessione = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmDispositivo = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmVariabile = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlInfo = New System.Windows.Forms.Panel()
        Me.pnlInfoServer = New System.Windows.Forms.Panel()
        Me.lblOpcClient = New System.Windows.Forms.Label()
        Me.lblOpcClientLbl = New System.Windows.Forms.Label()
        Me.lblLicensePoint = New System.Windows.Forms.Label()
        Me.lblUsedPoint = New System.Windows.Forms.Label()
        Me.lblLicensePointLbl = New System.Windows.Forms.Label()
        Me.lblUsedPointLbl = New System.Windows.Forms.Label()
        Me.Splitter = New System.Windows.Forms.Splitter()
        Me.TabControl = New Landador.Controlli.TabControlEx()
        Me.tpGenerale = New System.Windows.Forms.TabPage()
        Me.tpModbus = New System.Windows.Forms.TabPage()
        Me.ctlMA = New Landador.ModbusUI.ctlMemoryArea()
        Me.tpVariabili = New System.Windows.Forms.TabPage()
        Me.grdVariabili = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.bsVariable = New System.Windows.Forms.BindingSource(Me.components)
        Me.tpStato = New System.Windows.Forms.TabPage()
        Me.tpLog = New System.Windows.Forms.TabPage()
        Me.ctlLogger = New Landador.McLog.LoggerControl()
        Me.cmNiVisualizza = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmNiNascondi = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmNiSep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmNiEsci = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStrip = New System.Windows.Forms.MenuStrip()
        Me.msFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileNuovo = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileApri = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileSalva = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileSalvaConNome = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.msFileProgettiRecenti = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.msFileImporta = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileEsporta = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.msFileEsci = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditTaglia = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditCopia = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditIncolla = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditElimina = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.msEditProprietà = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAddConnessione = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAddDispositivo = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAddVariabile = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAddSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.msAddVariabili = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumenti = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiOpzioni = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiOpzioniOPC = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiConfigServer = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiOpzioniDebug = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.msStrumentiAvvio = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiUltimoProgetto = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiExitWithNoClient = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiRidotto = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiTopMost = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.msStrumentiItaliano = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiInglese = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.msStrumentiSimulation = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStop = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAiuto = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAiutoGuida = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAiutoSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.msAiutoUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAiutoRegistrazione = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAiutoAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.ts = New System.Windows.Forms.ToolStrip()
        Me.tsNuovo = New System.Windows.Forms.ToolStripButton()
        Me.tsApri = New System.Windows.Forms.ToolStripButton()
        Me.tsSalva = New System.Windows.Forms.ToolStripButton()
        Me.tsSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsConnessione = New System.Windows.Forms.ToolStripButton()
        Me.tsDispositivo = New System.Windows.Forms.ToolStripButton()
        Me.tsVariabile = New System.Windows.Forms.ToolStripButton()
        Me.tsVariabili = New System.Windows.Forms.ToolStripButton()
        Me.tsSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsTaglia = New System.Windows.Forms.ToolStripButton()
        Me.tsCopia = New System.Windows.Forms.ToolStripButton()
        Me.tsIncolla = New System.Windows.Forms.ToolStripButton()
        Me.tsElimina = New System.Windows.Forms.ToolStripButton()
        Me.tsProperty = New System.Windows.Forms.ToolStripButton()
        Me.tsSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsStart = New System.Windows.Forms.ToolStripButton()
        Me.tsStop = New System.Windows.Forms.ToolStripButton()
        Me.tsSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsEsci = New System.Windows.Forms.ToolStripButton()
        Me.tsHelp = New System.Windows.Forms.ToolStripButton()
        Me.tsCmbView = New System.Windows.Forms.ToolStripComboBox()
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.cmNI = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ss = New System.Windows.Forms.StatusStrip()
        Me.slVer = New System.Windows.Forms.ToolStripStatusLabel()
        Me.slSimulation = New System.Windows.Forms.ToolStripStatusLabel()
        Me.slData = New System.Windows.Forms.ToolStripStatusLabel()
        Me.slOra = New System.Windows.Forms.ToolStripStatusLabel()
        Me.NI = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.CultureManager1 = New Landador.Utils.CultureManager(Me.components)
        Me.Timer1Secondo = New System.Windows.Forms.Timer(Me.components)
        Me.tmrUpdateVar = New System.Windows.Forms.Timer(Me.components)
        Me.pnlSX.SuspendLayout()
        Me.cmsTV.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        Me.pnlInfoServer.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.tpModbus.SuspendLayout()
        Me.tpVariabili.SuspendLayout()
        CType(Me.grdVariabili, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsVariable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpLog.SuspendLayout()
        Me.mnuStrip.SuspendLayout()
        Me.ts.SuspendLayout()
        Me.cmNI.SuspendLayout()
        Me.ss.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSX
        '
        Me.pnlSX.Controls.Add(Me.TV)
        Me.pnlSX.Controls.Add(Me.pnlInfo)
        resources.ApplyResources(Me.pnlSX, "pnlSX")
        Me.pnlSX.Name = "pnlSX"
        '
        'TV
        '
        Me.TV.AllowDrop = True
        resources.ApplyResources(Me.TV, "TV")
        Me.TV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TV.ContextMenuStrip = Me.cmsTV
        Me.TV.FullRowSelect = True
        Me.MyImageList1.SetImageList(Me.TV, CType((resources.GetObject("TV.ImageList")), Boolean))
        Me.TV.ItemHeight = 16
        Me.TV.Name = "TV"
        '
        'cmsTV
        '
        Me.MyImageList1.SetImageList(Me.cmsTV, CType((resources.GetObject("cmsTV.ImageList")), Boolean))
        Me.cmsTV.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmTaglia, Me.cmCopia, Me.cmIncolla, Me.cmElimina, Me.cmSep1, Me.cmProprietà, Me.cmSep2, Me.cmConnessione, Me.cmDispositivo, Me.cmVariabile})
        Me.cmsTV.Name = "cmsTV"
        resources.ApplyResources(Me.cmsTV, "cmsTV")
        '
        'cmTaglia
        '
        Me.cmTaglia.Name = "cmTaglia"
        resources.ApplyResources(Me.cmTaglia, "cmTaglia")
        '
        'cmCopia
        '
        Me.cmCopia.Name = "cmCopia"
        resources.ApplyResources(Me.cmCopia, "cmCopia")
        '
        'cmIncolla
        '
        Me.cmIncolla.Name = "cmIncolla"
        resources.ApplyResources(Me.cmIncolla, "cmIncolla")
        '
        'cmElimina
        '
        Me.cmElimina.Name = "cmElimina"
        resources.ApplyResources(Me.cmElimina, "cmElimina")
        '
        'cmSep1
        '
        Me.cmSep1.Name = "cmSep1"
        resources.ApplyResources(Me.cmSep1, "cmSep1")
        '
        'cmProprietà
        '
        Me.cmProprietà.Name = "cmProprietà"
        resources.ApplyResources(Me.cmProprietà, "cmProprietà")
        '
        'cmSep2
        '
        Me.cmSep2.Name = "cmSep2"
        resources.ApplyResources(Me.cmSep2, "cmSep2")
        '
        'cmConnessione
        '
        Me.cmConnessione.Name = "cmConnessione"
        resources.ApplyResources(Me.cmConnessione, "cmConnessione")
        '
        'cmDispositivo
        '
        Me.cmDispositivo.Name = "cmDispositivo"
        resources.ApplyResources(Me.cmDispositivo, "cmDispositivo")
        '
        'cmVariabile
        '
        Me.cmVariabile.Name = "cmVariabile"
        resources.ApplyResources(Me.cmVariabile, "cmVariabile")
        '
        'pnlInfo
        '
        resources.ApplyResources(Me.pnlInfo, "pnlInfo")
        Me.pnlInfo.Controls.Add(Me.pnlInfoServer)
        Me.pnlInfo.Name = "pnlInfo"
        '
        'pnlInfoServer
        '
        Me.pnlInfoServer.Controls.Add(Me.lblOpcClient)
        Me.pnlInfoServer.Controls.Add(Me.lblOpcClientLbl)
        Me.pnlInfoServer.Controls.Add(Me.lblLicensePoint)
        Me.pnlInfoServer.Controls.Add(Me.lblUsedPoint)
        Me.pnlInfoServer.Controls.Add(Me.lblLicensePointLbl)
        Me.pnlInfoServer.Controls.Add(Me.lblUsedPointLbl)
        resources.ApplyResources(Me.pnlInfoServer, "pnlInfoServer")
        Me.pnlInfoServer.Name = "pnlInfoServer"
        '
        'lblOpcClient
        '
        resources.ApplyResources(Me.lblOpcClient, "lblOpcClient")
        Me.lblOpcClient.BackColor = System.Drawing.SystemColors.Window
        Me.lblOpcClient.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOpcClient.Name = "lblOpcClient"
        '
        'lblOpcClientLbl
        '
        resources.ApplyResources(Me.lblOpcClientLbl, "lblOpcClientLbl")
        Me.lblOpcClientLbl.Name = "lblOpcClientLbl"
        '
        'lblLicensePoint
        '
        resources.ApplyResources(Me.lblLicensePoint, "lblLicensePoint")
        Me.lblLicensePoint.BackColor = System.Drawing.SystemColors.Window
        Me.lblLicensePoint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLicensePoint.Name = "lblLicensePoint"
        '
        'lblUsedPoint
        '
        resources.ApplyResources(Me.lblUsedPoint, "lblUsedPoint")
        Me.lblUsedPoint.BackColor = System.Drawing.SystemColors.Window
        Me.lblUsedPoint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUsedPoint.Name = "lblUsedPoint"
        '
        'lblLicensePointLbl
        '
        resources.ApplyResources(Me.lblLicensePointLbl, "lblLicensePointLbl")
        Me.lblLicensePointLbl.Name = "lblLicensePointLbl"
        '
        'lblUsedPointLbl
        '
        resources.ApplyResources(Me.lblUsedPointLbl, "lblUsedPointLbl")
        Me.lblUsedPointLbl.Name = "lblUsedPointLbl"
        '
        'Splitter
        '
        resources.ApplyResources(Me.Splitter, "Splitter")
        Me.Splitter.Name = "Splitter"
        Me.Splitter.TabStop = False
        '
        'TabControl
        '
        Me.TabControl.Bevel = True
        Me.TabControl.Controls.Add(Me.tpGenerale)
        Me.TabControl.Controls.Add(Me.tpModbus)
        Me.TabControl.Controls.Add(Me.tpVariabili)
        Me.TabControl.Controls.Add(Me.tpStato)
        Me.TabControl.Controls.Add(Me.tpLog)
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.MyImageList1.SetImageList(Me.TabControl, CType((resources.GetObject("TabControl.ImageList")), Boolean))
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl.TabColorDarker = True
        Me.TabControl.UseBackColorBehindTabs = True
        '
        'tpGenerale
        '
        resources.ApplyResources(Me.tpGenerale, "tpGenerale")
        Me.tpGenerale.Name = "tpGenerale"
        '
        'tpModbus
        '
        Me.tpModbus.Controls.Add(Me.ctlMA)
        resources.ApplyResources(Me.tpModbus, "tpModbus")
        Me.tpModbus.Name = "tpModbus"
        '
        'ctlMA
        '
        resources.ApplyResources(Me.ctlMA, "ctlMA")
        Me.ctlMA.GridFormatColumns = True
        Me.ctlMA.Name = "ctlMA"
        Me.ctlMA.View = Landador.ModbusUI.ViewsEnum.Immagine
        '
        'tpVariabili
        '
        Me.tpVariabili.Controls.Add(Me.grdVariabili)
        resources.ApplyResources(Me.tpVariabili, "tpVariabili")
        Me.tpVariabili.Name = "tpVariabili"
        '
        'grdVariabili
        '
        Me.grdVariabili.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdVariabili.AutoGenerateColumns = False
        Me.grdVariabili.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        resources.ApplyResources(Me.grdVariabili, "grdVariabili")
        Me.grdVariabili.ContextMenuStrip = Me.cmsTV
        Me.grdVariabili.DataSource = Me.bsVariable
        Me.grdVariabili.ExtendLastCol = True
        Me.grdVariabili.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Solid
        Me.grdVariabili.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.grdVariabili.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me.grdVariabili.Name = "grdVariabili"
        Me.grdVariabili.Rows.Count = 1
        Me.grdVariabili.Rows.DefaultSize = 18
        Me.grdVariabili.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.grdVariabili.StyleInfo = resources.GetString("grdVariabili.StyleInfo")
        Me.grdVariabili.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'bsVariable
        '
        Me.bsVariable.DataSource = GetType(Landador.Modbus.Variable)
        '
        'tpStato
        '
        resources.ApplyResources(Me.tpStato, "tpStato")
        Me.tpStato.Name = "tpStato"
        '
        'tpLog
        '
        Me.tpLog.Controls.Add(Me.ctlLogger)
        resources.ApplyResources(Me.tpLog, "tpLog")
        Me.tpLog.Name = "tpLog"
        '
        'ctlLogger
        '
        resources.ApplyResources(Me.ctlLogger, "ctlLogger")
        Me.ctlLogger.Name = "ctlLogger"
        '
        'cmNiVisualizza
        '
        Me.cmNiVisualizza.Name = "cmNiVisualizza"
        resources.ApplyResources(Me.cmNiVisualizza, "cmNiVisualizza")
        '
        'cmNiNascondi
        '
        Me.cmNiNascondi.Name = "cmNiNascondi"
        resources.ApplyResources(Me.cmNiNascondi, "cmNiNascondi")
        '
        'cmNiSep
        '
        Me.cmNiSep.Name = "cmNiSep"
        resources.ApplyResources(Me.cmNiSep, "cmNiSep")
        '
        'cmNiEsci
        '
        resources.ApplyResources(Me.cmNiEsci, "cmNiEsci")
        Me.MyImageList1.SetImageKeyTSI(Me.cmNiEsci, resources.GetString("cmNiEsci.ImageKeyTSI"))
        Me.cmNiEsci.Name = "cmNiEsci"
        '
        'mnuStrip
        '
        Me.MyImageList1.SetImageList(Me.mnuStrip, CType((resources.GetObject("mnuStrip.ImageList")), Boolean))
        Me.mnuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msFile, Me.msEdit, Me.msAdd, Me.msStrumenti, Me.msStart, Me.msStop, Me.msAiuto})
        resources.ApplyResources(Me.mnuStrip, "mnuStrip")
        Me.mnuStrip.Name = "mnuStrip"
        '
        'msFile
        '
        Me.msFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msFileNuovo, Me.msFileApri, Me.msFileSalva, Me.msFileSalvaConNome, Me.msFileSep1, Me.msFileProgettiRecenti, Me.msFileSep2, Me.msFileImporta, Me.msFileEsporta, Me.msFileSep3, Me.msFileEsci})
        Me.msFile.Name = "msFile"
        resources.ApplyResources(Me.msFile, "msFile")
        '
        'msFileNuovo
        '
        resources.ApplyResources(Me.msFileNuovo, "msFileNuovo")
        Me.MyImageList1.SetImageKeyTSI(Me.msFileNuovo, resources.GetString("msFileNuovo.ImageKeyTSI"))
        Me.msFileNuovo.Name = "msFileNuovo"
        '
        'msFileApri
        '
        resources.ApplyResources(Me.msFileApri, "msFileApri")
        Me.MyImageList1.SetImageKeyTSI(Me.msFileApri, resources.GetString("msFileApri.ImageKeyTSI"))
        Me.msFileApri.Name = "msFileApri"
        '
        'msFileSalva
        '
        resources.ApplyResources(Me.msFileSalva, "msFileSalva")
        Me.MyImageList1.SetImageKeyTSI(Me.msFileSalva, resources.GetString("msFileSalva.ImageKeyTSI"))
        Me.msFileSalva.Name = "msFileSalva"
        '
        'msFileSalvaConNome
        '
        resources.ApplyResources(Me.msFileSalvaConNome, "msFileSalvaConNome")
        Me.MyImageList1.SetImageKeyTSI(Me.msFileSalvaConNome, resources.GetString("msFileSalvaConNome.ImageKeyTSI"))
        Me.msFileSalvaConNome.Name = "msFileSalvaConNome"
        '
        'msFileSep1
        '
        Me.msFileSep1.Name = "msFileSep1"
        resources.ApplyResources(Me.msFileSep1, "msFileSep1")
        '
        'msFileProgettiRecenti
        '
        Me.msFileProgettiRecenti.Name = "msFileProgettiRecenti"
        resources.ApplyResources(Me.msFileProgettiRecenti, "msFileProgettiRecenti")
        '
        'msFileSep2
        '
        Me.msFileSep2.Name = "msFileSep2"
        resources.ApplyResources(Me.msFileSep2, "msFileSep2")
        '
        'msFileImporta
        '
        resources.ApplyResources(Me.msFileImporta, "msFileImporta")
        Me.MyImageList1.SetImageKeyTSI(Me.msFileImporta, resources.GetString("msFileImporta.ImageKeyTSI"))
        Me.msFileImporta.Name = "msFileImporta"
        '
        'msFileEsporta
        '
        resources.ApplyResources(Me.msFileEsporta, "msFileEsporta")
        Me.MyImageList1.SetImageKeyTSI(Me.msFileEsporta, resources.GetString("msFileEsporta.ImageKeyTSI"))
        Me.msFileEsporta.Name = "msFileEsporta"
        '
        'msFileSep3
        '
        Me.msFileSep3.Name = "msFileSep3"
        resources.ApplyResources(Me.msFileSep3, "msFileSep3")
        '
        'msFileEsci
        '
        resources.ApplyResources(Me.msFileEsci, "msFileEsci")
        Me.MyImageList1.SetImageKeyTSI(Me.msFileEsci, resources.GetString("msFileEsci.ImageKeyTSI"))
        Me.msFileEsci.Name = "msFileEsci"
        '
        'msEdit
        '
        Me.msEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msEditTaglia, Me.msEditCopia, Me.msEditIncolla, Me.msEditElimina, Me.msEditSep1, Me.msEditProprietà})
        Me.msEdit.Name = "msEdit"
        resources.ApplyResources(Me.msEdit, "msEdit")
        '
        'msEditTaglia
        '
        resources.ApplyResources(Me.msEditTaglia, "msEditTaglia")
        Me.MyImageList1.SetImageKeyTSI(Me.msEditTaglia, resources.GetString("msEditTaglia.ImageKeyTSI"))
        Me.msEditTaglia.Name = "msEditTaglia"
        '
        'msEditCopia
        '
        resources.ApplyResources(Me.msEditCopia, "msEditCopia")
        Me.MyImageList1.SetImageKeyTSI(Me.msEditCopia, resources.GetString("msEditCopia.ImageKeyTSI"))
        Me.msEditCopia.Name = "msEditCopia"
        '
        'msEditIncolla
        '
        resources.ApplyResources(Me.msEditIncolla, "msEditIncolla")
        Me.MyImageList1.SetImageKeyTSI(Me.msEditIncolla, resources.GetString("msEditIncolla.ImageKeyTSI"))
        Me.msEditIncolla.Name = "msEditIncolla"
        '
        'msEditElimina
        '
        resources.ApplyResources(Me.msEditElimina, "msEditElimina")
        Me.MyImageList1.SetImageKeyTSI(Me.msEditElimina, resources.GetString("msEditElimina.ImageKeyTSI"))
        Me.msEditElimina.Name = "msEditElimina"
        '
        'msEditSep1
        '
        Me.msEditSep1.Name = "msEditSep1"
        resources.ApplyResources(Me.msEditSep1, "msEditSep1")
        '
        'msEditProprietà
        '
        resources.ApplyResources(Me.msEditProprietà, "msEditProprietà")
        Me.MyImageList1.SetImageKeyTSI(Me.msEditProprietà, resources.GetString("msEditProprietà.ImageKeyTSI"))
        Me.msEditProprietà.Name = "msEditProprietà"
        '
        'msAdd
        '
        Me.msAdd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msAddConnessione, Me.msAddDispositivo, Me.msAddVariabile, Me.msAddSep1, Me.msAddVariabili})
        Me.msAdd.Name = "msAdd"
        resources.ApplyResources(Me.msAdd, "msAdd")
        '
        'msAddConnessione
        '
        resources.ApplyResources(Me.msAddConnessione, "msAddConnessione")
        Me.MyImageList1.SetImageKeyTSI(Me.msAddConnessione, resources.GetString("msAddConnessione.ImageKeyTSI"))
        Me.msAddConnessione.Name = "msAddConnessione"
        '
        'msAddDispositivo
        '
        resources.ApplyResources(Me.msAddDispositivo, "msAddDispositivo")
        Me.MyImageList1.SetImageKeyTSI(Me.msAddDispositivo, resources.GetString("msAddDispositivo.ImageKeyTSI"))
        Me.msAddDispositivo.Name = "msAddDispositivo"
        '
        'msAddVariabile
        '
        resources.ApplyResources(Me.msAddVariabile, "msAddVariabile")
        Me.MyImageList1.SetImageKeyTSI(Me.msAddVariabile, resources.GetString("msAddVariabile.ImageKeyTSI"))
        Me.msAddVariabile.Name = "msAddVariabile"
        '
        'msAddSep1
        '
        Me.msAddSep1.Name = "msAddSep1"
        resources.ApplyResources(Me.msAddSep1, "msAddSep1")
        '
        'msAddVariabili
        '
        resources.ApplyResources(Me.msAddVariabili, "msAddVariabili")
        Me.MyImageList1.SetImageKeyTSI(Me.msAddVariabili, resources.GetString("msAddVariabili.ImageKeyTSI"))
        Me.msAddVariabili.Name = "msAddVariabili"
        '
        'msStrumenti
        '
        Me.msStrumenti.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msStrumentiOpzioni, Me.msStrumentiOpzioniOPC, Me.msStrumentiConfigServer, Me.msStrumentiOpzioniDebug, Me.msStrumentiSep1, Me.msStrumentiAvvio, Me.msStrumentiUltimoProgetto, Me.msStrumentiExitWithNoClient, Me.msStrumentiRidotto, Me.msStrumentiTopMost, Me.msStrumentiSep2, Me.msStrumentiItaliano, Me.msStrumentiInglese, Me.msStrumentiSep3, Me.msStrumentiSimulation})
        Me.msStrumenti.Name = "msStrumenti"
        resources.ApplyResources(Me.msStrumenti, "msStrumenti")
        '
        'msStrumentiOpzioni
        '
        resources.ApplyResources(Me.msStrumentiOpzioni, "msStrumentiOpzioni")
        Me.MyImageList1.SetImageKeyTSI(Me.msStrumentiOpzioni, resources.GetString("msStrumentiOpzioni.ImageKeyTSI"))
        Me.msStrumentiOpzioni.Name = "msStrumentiOpzioni"
        '
        'msStrumentiOpzioniOPC
        '
        resources.ApplyResources(Me.msStrumentiOpzioniOPC, "msStrumentiOpzioniOPC")
        Me.MyImageList1.SetImageKeyTSI(Me.msStrumentiOpzioniOPC, resources.GetString("msStrumentiOpzioniOPC.ImageKeyTSI"))
        Me.msStrumentiOpzioniOPC.Name = "msStrumentiOpzioniOPC"
        '
        'msStrumentiConfigServer
        '
        resources.ApplyResources(Me.msStrumentiConfigServer, "msStrumentiConfigServer")
        Me.MyImageList1.SetImageKeyTSI(Me.msStrumentiConfigServer, resources.GetString("msStrumentiConfigServer.ImageKeyTSI"))
        Me.msStrumentiConfigServer.Name = "msStrumentiConfigServer"
        '
        'msStrumentiOpzioniDebug
        '
        Me.msStrumentiOpzioniDebug.Name = "msStrumentiOpzioniDebug"
        resources.ApplyResources(Me.msStrumentiOpzioniDebug, "msStrumentiOpzioniDebug")
        '
        'msStrumentiSep1
        '
        Me.msStrumentiSep1.Name = "msStrumentiSep1"
        resources.ApplyResources(Me.msStrumentiSep1, "msStrumentiSep1")
        '
        'msStrumentiAvvio
        '
        Me.msStrumentiAvvio.Name = "msStrumentiAvvio"
        resources.ApplyResources(Me.msStrumentiAvvio, "msStrumentiAvvio")
        '
        'msStrumentiUltimoProgetto
        '
        Me.msStrumentiUltimoProgetto.Name = "msStrumentiUltimoProgetto"
        resources.ApplyResources(Me.msStrumentiUltimoProgetto, "msStrumentiUltimoProgetto")
        '
        'msStrumentiExitWithNoClient
        '
        Me.msStrumentiExitWithNoClient.Name = "msStrumentiExitWithNoClient"
        resources.ApplyResources(Me.msStrumentiExitWithNoClient, "msStrumentiExitWithNoClient")
        '
        'msStrumentiRidotto
        '
        Me.msStrumentiRidotto.Name = "msStrumentiRidotto"
        resources.ApplyResources(Me.msStrumentiRidotto, "msStrumentiRidotto")
        '
        'msStrumentiTopMost
        '
        Me.msStrumentiTopMost.Name = "msStrumentiTopMost"
        resources.ApplyResources(Me.msStrumentiTopMost, "msStrumentiTopMost")
        '
        'msStrumentiSep2
        '
        Me.msStrumentiSep2.Name = "msStrumentiSep2"
        resources.ApplyResources(Me.msStrumentiSep2, "msStrumentiSep2")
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
        'msStrumentiSep3
        '
        Me.msStrumentiSep3.Name = "msStrumentiSep3"
        resources.ApplyResources(Me.msStrumentiSep3, "msStrumentiSep3")
        '
        'msStrumentiSimulation
        '
        Me.msStrumentiSimulation.Name = "msStrumentiSimulation"
        resources.ApplyResources(Me.msStrumentiSimulation, "msStrumentiSimulation")
        '
        'msStart
        '
        Me.msStart.Name = "msStart"
        resources.ApplyResources(Me.msStart, "msStart")
        '
        'msStop
        '
        Me.msStop.Name = "msStop"
        resources.ApplyResources(Me.msStop, "msStop")
        '
        'msAiuto
        '
        Me.msAiuto.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msAiutoGuida, Me.msAiutoSep1, Me.msAiutoUpdate, Me.msAiutoRegistrazione, Me.msAiutoAbout})
        Me.msAiuto.Name = "msAiuto"
        resources.ApplyResources(Me.msAiuto, "msAiuto")
        '
        'msAiutoGuida
        '
        resources.ApplyResources(Me.msAiutoGuida, "msAiutoGuida")
        Me.MyImageList1.SetImageKeyTSI(Me.msAiutoGuida, resources.GetString("msAiutoGuida.ImageKeyTSI"))
        Me.msAiutoGuida.Name = "msAiutoGuida"
        '
        'msAiutoSep1
        '
        Me.msAiutoSep1.Name = "msAiutoSep1"
        resources.ApplyResources(Me.msAiutoSep1, "msAiutoSep1")
        '
        'msAiutoUpdate
        '
        resources.ApplyResources(Me.msAiutoUpdate, "msAiutoUpdate")
        Me.MyImageList1.SetImageKeyTSI(Me.msAiutoUpdate, resources.GetString("msAiutoUpdate.ImageKeyTSI"))
        Me.msAiutoUpdate.Name = "msAiutoUpdate"
        '
        'msAiutoRegistrazione
        '
        Me.msAiutoRegistrazione.Name = "msAiutoRegistrazione"
        resources.ApplyResources(Me.msAiutoRegistrazione, "msAiutoRegistrazione")
        '
        'msAiutoAbout
        '
        Me.msAiutoAbout.Name = "msAiutoAbout"
        resources.ApplyResources(Me.msAiutoAbout, "msAiutoAbout")
        '
        'ts
        '
        Me.ts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MyImageList1.SetImageList(Me.ts, CType((resources.GetObject("ts.ImageList")), Boolean))
        Me.ts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsNuovo, Me.tsApri, Me.tsSalva, Me.tsSep1, Me.tsConnessione, Me.tsDispositivo, Me.tsVariabile, Me.tsVariabili, Me.tsSep2, Me.tsTaglia, Me.tsCopia, Me.tsIncolla, Me.tsElimina, Me.tsProperty, Me.tsSep3, Me.tsStart, Me.tsStop, Me.tsSep4, Me.tsEsci, Me.tsHelp, Me.tsCmbView})
        resources.ApplyResources(Me.ts, "ts")
        Me.ts.Name = "ts"
        '
        'tsNuovo
        '
        Me.tsNuovo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsNuovo, "tsNuovo")
        Me.MyImageList1.SetImageKeyTSI(Me.tsNuovo, resources.GetString("tsNuovo.ImageKeyTSI"))
        Me.tsNuovo.Name = "tsNuovo"
        '
        'tsApri
        '
        Me.tsApri.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsApri, "tsApri")
        Me.MyImageList1.SetImageKeyTSI(Me.tsApri, resources.GetString("tsApri.ImageKeyTSI"))
        Me.tsApri.Name = "tsApri"
        '
        'tsSalva
        '
        Me.tsSalva.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsSalva, "tsSalva")
        Me.MyImageList1.SetImageKeyTSI(Me.tsSalva, resources.GetString("tsSalva.ImageKeyTSI"))
        Me.tsSalva.Name = "tsSalva"
        '
        'tsSep1
        '
        Me.tsSep1.Name = "tsSep1"
        resources.ApplyResources(Me.tsSep1, "tsSep1")
        '
        'tsConnessione
        '
        Me.tsConnessione.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsConnessione, "tsConnessione")
        Me.MyImageList1.SetImageKeyTSI(Me.tsConnessione, resources.GetString("tsConnessione.ImageKeyTSI"))
        Me.tsConnessione.Name = "tsConnessione"
        '
        'tsDispositivo
        '
        Me.tsDispositivo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsDispositivo, "tsDispositivo")
        Me.MyImageList1.SetImageKeyTSI(Me.tsDispositivo, resources.GetString("tsDispositivo.ImageKeyTSI"))
        Me.tsDispositivo.Name = "tsDispositivo"
        '
        'tsVariabile
        '
        Me.tsVariabile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsVariabile, "tsVariabile")
        Me.MyImageList1.SetImageKeyTSI(Me.tsVariabile, resources.GetString("tsVariabile.ImageKeyTSI"))
        Me.tsVariabile.Name = "tsVariabile"
        '
        'tsVariabili
        '
        Me.tsVariabili.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsVariabili, "tsVariabili")
        Me.MyImageList1.SetImageKeyTSI(Me.tsVariabili, resources.GetString("tsVariabili.ImageKeyTSI"))
        Me.tsVariabili.Name = "tsVariabili"
        '
        'tsSep2
        '
        Me.tsSep2.Name = "tsSep2"
        resources.ApplyResources(Me.tsSep2, "tsSep2")
        '
        'tsTaglia
        '
        Me.tsTaglia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsTaglia, "tsTaglia")
        Me.MyImageList1.SetImageKeyTSI(Me.tsTaglia, resources.GetString("tsTaglia.ImageKeyTSI"))
        Me.tsTaglia.Name = "tsTaglia"
        '
        'tsCopia
        '
        Me.tsCopia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsCopia, "tsCopia")
        Me.MyImageList1.SetImageKeyTSI(Me.tsCopia, resources.GetString("tsCopia.ImageKeyTSI"))
        Me.tsCopia.Name = "tsCopia"
        '
        'tsIncolla
        '
        Me.tsIncolla.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsIncolla, "tsIncolla")
        Me.MyImageList1.SetImageKeyTSI(Me.tsIncolla, resources.GetString("tsIncolla.ImageKeyTSI"))
        Me.tsIncolla.Name = "tsIncolla"
        '
        'tsElimina
        '
        Me.tsElimina.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsElimina, "tsElimina")
        Me.MyImageList1.SetImageKeyTSI(Me.tsElimina, resources.GetString("tsElimina.ImageKeyTSI"))
        Me.tsElimina.Name = "tsElimina"
        '
        'tsProperty
        '
        Me.tsProperty.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsProperty, "tsProperty")
        Me.MyImageList1.SetImageKeyTSI(Me.tsProperty, resources.GetString("tsProperty.ImageKeyTSI"))
        Me.tsProperty.Name = "tsProperty"
        '
        'tsSep3
        '
        Me.tsSep3.Name = "tsSep3"
        resources.ApplyResources(Me.tsSep3, "tsSep3")
        '
        'tsStart
        '
        Me.tsStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsStart, "tsStart")
        Me.MyImageList1.SetImageKeyTSI(Me.tsStart, resources.GetString("tsStart.ImageKeyTSI"))
        Me.tsStart.Name = "tsStart"
        '
        'tsStop
        '
        Me.tsStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsStop, "tsStop")
        Me.MyImageList1.SetImageKeyTSI(Me.tsStop, resources.GetString("tsStop.ImageKeyTSI"))
        Me.tsStop.Name = "tsStop"
        '
        'tsSep4
        '
        Me.tsSep4.Name = "tsSep4"
        resources.ApplyResources(Me.tsSep4, "tsSep4")
        '
        'tsEsci
        '
        Me.tsEsci.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsEsci, "tsEsci")
        Me.MyImageList1.SetImageKeyTSI(Me.tsEsci, resources.GetString("tsEsci.ImageKeyTSI"))
        Me.tsEsci.Name = "tsEsci"
        '
        'tsHelp
        '
        Me.tsHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsHelp, "tsHelp")
        Me.MyImageList1.SetImageKeyTSI(Me.tsHelp, resources.GetString("tsHelp.ImageKeyTSI"))
        Me.tsHelp.Name = "tsHelp"
        '
        'tsCmbView
        '
        Me.tsCmbView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.tsCmbView, "tsCmbView")
        Me.tsCmbView.Name = "tsCmbView"
        '
        'cmNI
        '
        Me.MyImageList1.SetImageList(Me.cmNI, CType((resources.GetObject("cmNI.ImageList")), Boolean))
        Me.cmNI.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmNiVisualizza, Me.cmNiNascondi, Me.cmNiSep, Me.cmNiEsci})
        Me.cmNI.Name = "cmNI"
        resources.ApplyResources(Me.cmNI, "cmNI")
        '
        'ss
        '
        Me.MyImageList1.SetImageList(Me.ss, CType((resources.GetObject("ss.ImageList")), Boolean))
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slVer, Me.slSimulation, Me.slData, Me.slOra})
        resources.ApplyResources(Me.ss, "ss")
        Me.ss.Name = "ss"
        Me.ss.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        '
        'slVer
        '
        resources.ApplyResources(Me.slVer, "slVer")
        Me.slVer.Margin = New System.Windows.Forms.Padding(0, 1, 0, 2)
        Me.slVer.Name = "slVer"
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
        'NI
        '
        Me.NI.ContextMenuStrip = Me.cmNI
        resources.ApplyResources(Me.NI, "NI")
        '
        'CultureManager1
        '
        Me.CultureManager1.ExcludeProperties.Add("ColumnInfo")
        Me.CultureManager1.ManagedControl = Me
        '
        'Timer1Secondo
        '
        Me.Timer1Secondo.Enabled = True
        Me.Timer1Secondo.Interval = 1000
        '
        'tmrUpdateVar
        '
        Me.tmrUpdateVar.Enabled = True
        Me.tmrUpdateVar.Interval = 500
        '
        'frmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Splitter)
        Me.Controls.Add(Me.pnlSX)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.ts)
        Me.Controls.Add(Me.mnuStrip)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnuStrip
        Me.Name = "frmMain"
        Me.pnlSX.ResumeLayout(False)
        Me.cmsTV.ResumeLayout(False)
        Me.pnlInfo.ResumeLayout(False)
        Me.pnlInfoServer.ResumeLayout(False)
        Me.TabControl.ResumeLayout(False)
        Me.tpModbus.ResumeLayout(False)
        Me.tpVariabili.ResumeLayout(False)
        CType(Me.grdVariabili, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsVariable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpLog.ResumeLayout(False)
        Me.tpLog.PerformLayout()
        Me.mnuStrip.ResumeLayout(False)
        Me.mnuStrip.PerformLayout()
        Me.ts.ResumeLayout(False)
        Me.ts.PerformLayout()
        Me.cmNI.ResumeLayout(False)
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
