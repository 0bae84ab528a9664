Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmConfigServer
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigServer))
        Me.cmdAnnulla = New Landador.Controlli.ButtonEx2()
        Me.btnHelp = New Landador.Controlli.ButtonEx2()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblMaxStringLength = New System.Windows.Forms.Label()
        Me.txtMaxStringLength = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxByteStringLength = New System.Windows.Forms.Label()
        Me.txtMaxByteStringLength = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxArrayLength = New System.Windows.Forms.Label()
        Me.txtMaxArrayLength = New System.Windows.Forms.NumericUpDown()
        Me.lblSecurityTokenLifetime = New System.Windows.Forms.Label()
        Me.txtSecurityTokenLifetime = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxMessageSize = New System.Windows.Forms.Label()
        Me.txtMaxMessageSize = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxBufferSize = New System.Windows.Forms.Label()
        Me.txtMaxBufferSize = New System.Windows.Forms.NumericUpDown()
        Me.lblChannelLifetime = New System.Windows.Forms.Label()
        Me.txtChannelLifetime = New System.Windows.Forms.NumericUpDown()
        Me.lblOperationTimeout = New System.Windows.Forms.Label()
        Me.txtOperationTimeout = New System.Windows.Forms.NumericUpDown()
        Me.tc = New Landador.Controlli.TabControlEx()
        Me.tpAddressess = New System.Windows.Forms.TabPage()
        Me.PanelEx7 = New Landador.Controlli.PanelEx()
        Me.lblFirewallAccessPorts = New System.Windows.Forms.Label()
        Me.PanelEx6 = New Landador.Controlli.PanelEx()
        Me.lblFirewallAccessPortsLbl = New System.Windows.Forms.Label()
        Me.PanelEx5 = New Landador.Controlli.PanelEx()
        Me.lblTcpAddressLbl = New System.Windows.Forms.Label()
        Me.PanelEx4 = New Landador.Controlli.PanelEx()
        Me.lblHttpAddressLbl = New System.Windows.Forms.Label()
        Me.PanelEx3 = New Landador.Controlli.PanelEx()
        Me.lblTcpFirewallAccess = New System.Windows.Forms.Label()
        Me.txtTcpPort = New System.Windows.Forms.NumericUpDown()
        Me.lblTcpAddress = New System.Windows.Forms.Label()
        Me.chkTcpEnable = New System.Windows.Forms.CheckBox()
        Me.PanelEx1 = New Landador.Controlli.PanelEx()
        Me.lblHttpsFirewallAccess = New System.Windows.Forms.Label()
        Me.lblReservedUrl = New System.Windows.Forms.Label()
        Me.txtHttpsPort = New System.Windows.Forms.NumericUpDown()
        Me.chkHttpsEnable = New System.Windows.Forms.CheckBox()
        Me.lblHttpsAddress = New System.Windows.Forms.Label()
        Me.PanelEx2 = New Landador.Controlli.PanelEx()
        Me.lblFirewallAccess = New System.Windows.Forms.Label()
        Me.lblHttpEnable = New Landador.Controlli.LabelEx()
        Me.lblTcpPort = New System.Windows.Forms.Label()
        Me.lblIndirizzo = New System.Windows.Forms.Label()
        Me.lblIndirizzoRiservato = New System.Windows.Forms.Label()
        Me.lblRestartRequested = New System.Windows.Forms.Label()
        Me.lblAdminRequested = New System.Windows.Forms.Label()
        Me.tpOptions = New System.Windows.Forms.TabPage()
        Me.lblMaxRegistrationInterval = New System.Windows.Forms.Label()
        Me.txtMaxRegistrationInterval = New System.Windows.Forms.NumericUpDown()
        Me.lblMinMetadataSamplingInterval = New System.Windows.Forms.Label()
        Me.txtMinMetadataSamplingInterval = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxNotificationsPerPublish = New System.Windows.Forms.Label()
        Me.txtMaxNotificationsPerPublish = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxNotificationQueueSize = New System.Windows.Forms.Label()
        Me.txtMaxNotificationQueueSize = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxMessageQueueSize = New System.Windows.Forms.Label()
        Me.txtMaxMessageQueueSize = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxSubscriptionLifetime = New System.Windows.Forms.Label()
        Me.txtMaxSubscriptionLifetime = New System.Windows.Forms.NumericUpDown()
        Me.lblPublishingResolution = New System.Windows.Forms.Label()
        Me.txtPublishingResolution = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxSubscriptionCount = New System.Windows.Forms.Label()
        Me.txtMaxSubscriptionCount = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxRequestAge = New System.Windows.Forms.Label()
        Me.txtMaxRequestAge = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxHistoryContinuationPoints = New System.Windows.Forms.Label()
        Me.txtMaxHistoryContinuationPoints = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxQueryContinuationPoints = New System.Windows.Forms.Label()
        Me.txtMaxQueryContinuationPoints = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxBrowseContinuationPoints = New System.Windows.Forms.Label()
        Me.txtMaxBrowseContinuationPoints = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxSessionTimeout = New System.Windows.Forms.Label()
        Me.txtMaxSessionTimeout = New System.Windows.Forms.NumericUpDown()
        Me.lblMinSessionTimeout = New System.Windows.Forms.Label()
        Me.txtMinSessionTimeout = New System.Windows.Forms.NumericUpDown()
        Me.chkDiagnosticsEnabled = New System.Windows.Forms.CheckBox()
        Me.lblMaxPublishingInterval = New System.Windows.Forms.Label()
        Me.txtMaxPublishingInterval = New System.Windows.Forms.NumericUpDown()
        Me.lblMinPublishingInterval = New System.Windows.Forms.Label()
        Me.txtMinPublishingInterval = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxSessionCount = New System.Windows.Forms.Label()
        Me.txtMaxSessionCount = New System.Windows.Forms.NumericUpDown()
        Me.lblDiagnosticsEnabled = New System.Windows.Forms.Label()
        Me.tpOptionsTransport = New System.Windows.Forms.TabPage()
        Me.gbTraceMask = New Landador.Controlli.GroupBoxEx()
        Me.chkDeleteOnLoad = New System.Windows.Forms.CheckBox()
        Me.btnDeselectAll = New Landador.Controlli.ButtonEx2()
        Me.btnSelectAll = New Landador.Controlli.ButtonEx2()
        Me.chkSecurity = New System.Windows.Forms.CheckBox()
        Me.chkExternalSystem = New System.Windows.Forms.CheckBox()
        Me.chkStartStop = New System.Windows.Forms.CheckBox()
        Me.chkOperationDetail = New System.Windows.Forms.CheckBox()
        Me.chkOperation = New System.Windows.Forms.CheckBox()
        Me.chkServiceDetail = New System.Windows.Forms.CheckBox()
        Me.chkService = New System.Windows.Forms.CheckBox()
        Me.chkStackTrace = New System.Windows.Forms.CheckBox()
        Me.chkInformation = New System.Windows.Forms.CheckBox()
        Me.chkErrors = New System.Windows.Forms.CheckBox()
        Me.gbTransportQuotas = New Landador.Controlli.GroupBoxEx()
        Me.tpSecurity = New System.Windows.Forms.TabPage()
        Me.gbSecurityMode = New Landador.Controlli.GroupBoxEx()
        Me.lblSecurityModeNone = New System.Windows.Forms.Label()
        Me.lblSecurityModeSign = New System.Windows.Forms.Label()
        Me.chkSecurityModeSign = New System.Windows.Forms.CheckBox()
        Me.chkSecurityModeNone = New System.Windows.Forms.CheckBox()
        Me.lblSecurityModeSignEncrypt = New System.Windows.Forms.Label()
        Me.chkSecurityModeSignEncrypt = New System.Windows.Forms.CheckBox()
        Me.gbUserTokenPolicy = New Landador.Controlli.GroupBoxEx()
        Me.lblAuthenticationAnonymousEnabled = New System.Windows.Forms.Label()
        Me.chkEnableAccessToAllWindowsUsers = New System.Windows.Forms.CheckBox()
        Me.lblDisableWriteWithAnonymous = New System.Windows.Forms.Label()
        Me.lblEnableAccessToAllWindowsUsers = New System.Windows.Forms.Label()
        Me.chkDisableWriteWithAnonymous = New System.Windows.Forms.CheckBox()
        Me.chkAuthenticationCertificateEnabled = New System.Windows.Forms.CheckBox()
        Me.chkAuthenticationAnonymousEnabled = New System.Windows.Forms.CheckBox()
        Me.lblAuthenticationCertificateEnabled = New System.Windows.Forms.Label()
        Me.lblAuthenticationUserNameEnabled = New System.Windows.Forms.Label()
        Me.chkAuthenticationUserNameEnabled = New System.Windows.Forms.CheckBox()
        Me.tpUsers = New System.Windows.Forms.TabPage()
        Me.btnDeleteUsers = New Landador.Controlli.ButtonEx2()
        Me.btnAddOPCUAServer = New Landador.Controlli.ButtonEx2()
        Me.btnAddWindows = New Landador.Controlli.ButtonEx2()
        Me.grdUser = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.bsUser = New System.Windows.Forms.BindingSource(Me.components)
        Me.NavigationBar = New Landador.Controlli.NavigationBar()
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.chkAutoAcceptUntrustedCertificates = New System.Windows.Forms.CheckBox()
        Me.lblAutoAcceptUntrustedCertificates = New System.Windows.Forms.Label()
        CType(Me.txtMaxStringLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxByteStringLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxArrayLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSecurityTokenLifetime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxMessageSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxBufferSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtChannelLifetime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOperationTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tc.SuspendLayout()
        Me.tpAddressess.SuspendLayout()
        Me.PanelEx7.SuspendLayout()
        Me.PanelEx6.SuspendLayout()
        Me.PanelEx5.SuspendLayout()
        Me.PanelEx4.SuspendLayout()
        Me.PanelEx3.SuspendLayout()
        CType(Me.txtTcpPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelEx1.SuspendLayout()
        CType(Me.txtHttpsPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelEx2.SuspendLayout()
        Me.tpOptions.SuspendLayout()
        CType(Me.txtMaxRegistrationInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMinMetadataSamplingInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxNotificationsPerPublish, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxNotificationQueueSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxMessageQueueSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxSubscriptionLifetime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPublishingResolution, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxSubscriptionCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxRequestAge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxHistoryContinuationPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxQueryContinuationPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxBrowseContinuationPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxSessionTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMinSessionTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxPublishingInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMinPublishingInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxSessionCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpOptionsTransport.SuspendLayout()
        Me.gbTraceMask.SuspendLayout()
        Me.gbTransportQuotas.SuspendLayout()
        Me.tpSecurity.SuspendLayout()
        Me.gbSecurityMode.SuspendLayout()
        Me.gbUserTokenPolicy.SuspendLayout()
        Me.tpUsers.SuspendLayout()
        CType(Me.grdUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdAnnulla, "cmdAnnulla")
        Me.cmdAnnulla.Name = "cmdAnnulla"
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.Name = "btnHelp"
        '
        'lblMaxStringLength
        '
        resources.ApplyResources(Me.lblMaxStringLength, "lblMaxStringLength")
        Me.lblMaxStringLength.Name = "lblMaxStringLength"
        '
        'txtMaxStringLength
        '
        resources.ApplyResources(Me.txtMaxStringLength, "txtMaxStringLength")
        Me.txtMaxStringLength.Name = "txtMaxStringLength"
        '
        'lblMaxByteStringLength
        '
        resources.ApplyResources(Me.lblMaxByteStringLength, "lblMaxByteStringLength")
        Me.lblMaxByteStringLength.Name = "lblMaxByteStringLength"
        '
        'txtMaxByteStringLength
        '
        resources.ApplyResources(Me.txtMaxByteStringLength, "txtMaxByteStringLength")
        Me.txtMaxByteStringLength.Name = "txtMaxByteStringLength"
        '
        'lblMaxArrayLength
        '
        resources.ApplyResources(Me.lblMaxArrayLength, "lblMaxArrayLength")
        Me.lblMaxArrayLength.Name = "lblMaxArrayLength"
        '
        'txtMaxArrayLength
        '
        resources.ApplyResources(Me.txtMaxArrayLength, "txtMaxArrayLength")
        Me.txtMaxArrayLength.Name = "txtMaxArrayLength"
        '
        'lblSecurityTokenLifetime
        '
        resources.ApplyResources(Me.lblSecurityTokenLifetime, "lblSecurityTokenLifetime")
        Me.lblSecurityTokenLifetime.Name = "lblSecurityTokenLifetime"
        '
        'txtSecurityTokenLifetime
        '
        resources.ApplyResources(Me.txtSecurityTokenLifetime, "txtSecurityTokenLifetime")
        Me.txtSecurityTokenLifetime.Name = "txtSecurityTokenLifetime"
        '
        'lblMaxMessageSize
        '
        resources.ApplyResources(Me.lblMaxMessageSize, "lblMaxMessageSize")
        Me.lblMaxMessageSize.Name = "lblMaxMessageSize"
        '
        'txtMaxMessageSize
        '
        resources.ApplyResources(Me.txtMaxMessageSize, "txtMaxMessageSize")
        Me.txtMaxMessageSize.Name = "txtMaxMessageSize"
        '
        'lblMaxBufferSize
        '
        resources.ApplyResources(Me.lblMaxBufferSize, "lblMaxBufferSize")
        Me.lblMaxBufferSize.Name = "lblMaxBufferSize"
        '
        'txtMaxBufferSize
        '
        resources.ApplyResources(Me.txtMaxBufferSize, "txtMaxBufferSize")
        Me.txtMaxBufferSize.Name = "txtMaxBufferSize"
        '
        'lblChannelLifetime
        '
        resources.ApplyResources(Me.lblChannelLifetime, "lblChannelLifetime")
        Me.lblChannelLifetime.Name = "lblChannelLifetime"
        '
        'txtChannelLifetime
        '
        resources.ApplyResources(Me.txtChannelLifetime, "txtChannelLifetime")
        Me.txtChannelLifetime.Name = "txtChannelLifetime"
        '
        'lblOperationTimeout
        '
        resources.ApplyResources(Me.lblOperationTimeout, "lblOperationTimeout")
        Me.lblOperationTimeout.Name = "lblOperationTimeout"
        '
        'txtOperationTimeout
        '
        resources.ApplyResources(Me.txtOperationTimeout, "txtOperationTimeout")
        Me.txtOperationTimeout.Name = "txtOperationTimeout"
        '
        'tc
        '
        resources.ApplyResources(Me.tc, "tc")
        Me.tc.Bevel = True
        Me.tc.Controls.Add(Me.tpAddressess)
        Me.tc.Controls.Add(Me.tpOptions)
        Me.tc.Controls.Add(Me.tpOptionsTransport)
        Me.tc.Controls.Add(Me.tpSecurity)
        Me.tc.Controls.Add(Me.tpUsers)
        Me.MyImageList1.SetImageList(Me.tc, CType(resources.GetObject("tc.ImageList"), Boolean))
        Me.tc.Name = "tc"
        Me.tc.SelectedIndex = 0
        Me.tc.TabColorDarker = True
        Me.tc.UseBackColorBehindTabs = True
        '
        'tpAddressess
        '
        Me.tpAddressess.BackColor = System.Drawing.SystemColors.Control
        Me.tpAddressess.Controls.Add(Me.PanelEx7)
        Me.tpAddressess.Controls.Add(Me.PanelEx6)
        Me.tpAddressess.Controls.Add(Me.PanelEx5)
        Me.tpAddressess.Controls.Add(Me.PanelEx4)
        Me.tpAddressess.Controls.Add(Me.PanelEx3)
        Me.tpAddressess.Controls.Add(Me.PanelEx1)
        Me.tpAddressess.Controls.Add(Me.PanelEx2)
        Me.tpAddressess.Controls.Add(Me.lblRestartRequested)
        Me.tpAddressess.Controls.Add(Me.lblAdminRequested)
        resources.ApplyResources(Me.tpAddressess, "tpAddressess")
        Me.tpAddressess.Name = "tpAddressess"
        '
        'PanelEx7
        '
        Me.PanelEx7.Controls.Add(Me.lblFirewallAccessPorts)
        resources.ApplyResources(Me.PanelEx7, "PanelEx7")
        Me.PanelEx7.Name = "PanelEx7"
        Me.PanelEx7.Style.Line1 = True
        Me.PanelEx7.Style.LineColor1 = System.Drawing.SystemColors.Highlight
        '
        'lblFirewallAccessPorts
        '
        resources.ApplyResources(Me.lblFirewallAccessPorts, "lblFirewallAccessPorts")
        Me.lblFirewallAccessPorts.BackColor = System.Drawing.SystemColors.Window
        Me.lblFirewallAccessPorts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFirewallAccessPorts.Name = "lblFirewallAccessPorts"
        '
        'PanelEx6
        '
        Me.PanelEx6.Controls.Add(Me.lblFirewallAccessPortsLbl)
        resources.ApplyResources(Me.PanelEx6, "PanelEx6")
        Me.PanelEx6.Name = "PanelEx6"
        Me.PanelEx6.Style.Line1 = True
        Me.PanelEx6.Style.LineColor1 = System.Drawing.SystemColors.Highlight
        '
        'lblFirewallAccessPortsLbl
        '
        resources.ApplyResources(Me.lblFirewallAccessPortsLbl, "lblFirewallAccessPortsLbl")
        Me.lblFirewallAccessPortsLbl.Name = "lblFirewallAccessPortsLbl"
        '
        'PanelEx5
        '
        Me.PanelEx5.Controls.Add(Me.lblTcpAddressLbl)
        resources.ApplyResources(Me.PanelEx5, "PanelEx5")
        Me.PanelEx5.Name = "PanelEx5"
        Me.PanelEx5.Style.Line1 = True
        Me.PanelEx5.Style.LineColor1 = System.Drawing.SystemColors.Highlight
        '
        'lblTcpAddressLbl
        '
        resources.ApplyResources(Me.lblTcpAddressLbl, "lblTcpAddressLbl")
        Me.lblTcpAddressLbl.Name = "lblTcpAddressLbl"
        '
        'PanelEx4
        '
        Me.PanelEx4.Controls.Add(Me.lblHttpAddressLbl)
        resources.ApplyResources(Me.PanelEx4, "PanelEx4")
        Me.PanelEx4.Name = "PanelEx4"
        Me.PanelEx4.Style.Line1 = True
        Me.PanelEx4.Style.LineColor1 = System.Drawing.SystemColors.Highlight
        '
        'lblHttpAddressLbl
        '
        resources.ApplyResources(Me.lblHttpAddressLbl, "lblHttpAddressLbl")
        Me.lblHttpAddressLbl.Name = "lblHttpAddressLbl"
        '
        'PanelEx3
        '
        Me.PanelEx3.Controls.Add(Me.lblTcpFirewallAccess)
        Me.PanelEx3.Controls.Add(Me.txtTcpPort)
        Me.PanelEx3.Controls.Add(Me.lblTcpAddress)
        Me.PanelEx3.Controls.Add(Me.chkTcpEnable)
        resources.ApplyResources(Me.PanelEx3, "PanelEx3")
        Me.PanelEx3.Name = "PanelEx3"
        Me.PanelEx3.Style.Line1 = True
        Me.PanelEx3.Style.LineColor1 = System.Drawing.SystemColors.Highlight
        '
        'lblTcpFirewallAccess
        '
        resources.ApplyResources(Me.lblTcpFirewallAccess, "lblTcpFirewallAccess")
        Me.lblTcpFirewallAccess.BackColor = System.Drawing.SystemColors.Window
        Me.lblTcpFirewallAccess.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTcpFirewallAccess.Name = "lblTcpFirewallAccess"
        '
        'txtTcpPort
        '
        resources.ApplyResources(Me.txtTcpPort, "txtTcpPort")
        Me.txtTcpPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.txtTcpPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtTcpPort.Name = "txtTcpPort"
        Me.txtTcpPort.Value = New Decimal(New Integer() {30001, 0, 0, 0})
        '
        'lblTcpAddress
        '
        resources.ApplyResources(Me.lblTcpAddress, "lblTcpAddress")
        Me.lblTcpAddress.BackColor = System.Drawing.SystemColors.Window
        Me.lblTcpAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTcpAddress.Name = "lblTcpAddress"
        '
        'chkTcpEnable
        '
        resources.ApplyResources(Me.chkTcpEnable, "chkTcpEnable")
        Me.chkTcpEnable.Name = "chkTcpEnable"
        Me.chkTcpEnable.UseVisualStyleBackColor = True
        '
        'PanelEx1
        '
        Me.PanelEx1.Controls.Add(Me.lblHttpsFirewallAccess)
        Me.PanelEx1.Controls.Add(Me.lblReservedUrl)
        Me.PanelEx1.Controls.Add(Me.txtHttpsPort)
        Me.PanelEx1.Controls.Add(Me.chkHttpsEnable)
        Me.PanelEx1.Controls.Add(Me.lblHttpsAddress)
        resources.ApplyResources(Me.PanelEx1, "PanelEx1")
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Style.Line1 = True
        Me.PanelEx1.Style.LineColor1 = System.Drawing.SystemColors.Highlight
        '
        'lblHttpsFirewallAccess
        '
        resources.ApplyResources(Me.lblHttpsFirewallAccess, "lblHttpsFirewallAccess")
        Me.lblHttpsFirewallAccess.BackColor = System.Drawing.SystemColors.Window
        Me.lblHttpsFirewallAccess.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHttpsFirewallAccess.Name = "lblHttpsFirewallAccess"
        '
        'lblReservedUrl
        '
        resources.ApplyResources(Me.lblReservedUrl, "lblReservedUrl")
        Me.lblReservedUrl.BackColor = System.Drawing.SystemColors.Window
        Me.lblReservedUrl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblReservedUrl.Name = "lblReservedUrl"
        '
        'txtHttpsPort
        '
        resources.ApplyResources(Me.txtHttpsPort, "txtHttpsPort")
        Me.txtHttpsPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.txtHttpsPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtHttpsPort.Name = "txtHttpsPort"
        Me.txtHttpsPort.Value = New Decimal(New Integer() {29999, 0, 0, 0})
        '
        'chkHttpsEnable
        '
        resources.ApplyResources(Me.chkHttpsEnable, "chkHttpsEnable")
        Me.chkHttpsEnable.Name = "chkHttpsEnable"
        Me.chkHttpsEnable.UseVisualStyleBackColor = True
        '
        'lblHttpsAddress
        '
        resources.ApplyResources(Me.lblHttpsAddress, "lblHttpsAddress")
        Me.lblHttpsAddress.BackColor = System.Drawing.SystemColors.Window
        Me.lblHttpsAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHttpsAddress.Name = "lblHttpsAddress"
        '
        'PanelEx2
        '
        Me.PanelEx2.Controls.Add(Me.lblFirewallAccess)
        Me.PanelEx2.Controls.Add(Me.lblHttpEnable)
        Me.PanelEx2.Controls.Add(Me.lblTcpPort)
        Me.PanelEx2.Controls.Add(Me.lblIndirizzo)
        Me.PanelEx2.Controls.Add(Me.lblIndirizzoRiservato)
        resources.ApplyResources(Me.PanelEx2, "PanelEx2")
        Me.PanelEx2.Name = "PanelEx2"
        Me.PanelEx2.Style.Line1 = True
        Me.PanelEx2.Style.LineColor1 = System.Drawing.SystemColors.Highlight
        '
        'lblFirewallAccess
        '
        resources.ApplyResources(Me.lblFirewallAccess, "lblFirewallAccess")
        Me.lblFirewallAccess.Name = "lblFirewallAccess"
        '
        'lblHttpEnable
        '
        resources.ApplyResources(Me.lblHttpEnable, "lblHttpEnable")
        Me.lblHttpEnable.Name = "lblHttpEnable"
        '
        'lblTcpPort
        '
        resources.ApplyResources(Me.lblTcpPort, "lblTcpPort")
        Me.lblTcpPort.Name = "lblTcpPort"
        '
        'lblIndirizzo
        '
        resources.ApplyResources(Me.lblIndirizzo, "lblIndirizzo")
        Me.lblIndirizzo.Name = "lblIndirizzo"
        '
        'lblIndirizzoRiservato
        '
        resources.ApplyResources(Me.lblIndirizzoRiservato, "lblIndirizzoRiservato")
        Me.lblIndirizzoRiservato.Name = "lblIndirizzoRiservato"
        '
        'lblRestartRequested
        '
        resources.ApplyResources(Me.lblRestartRequested, "lblRestartRequested")
        Me.lblRestartRequested.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblRestartRequested.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRestartRequested.ForeColor = System.Drawing.Color.Red
        Me.lblRestartRequested.Name = "lblRestartRequested"
        '
        'lblAdminRequested
        '
        resources.ApplyResources(Me.lblAdminRequested, "lblAdminRequested")
        Me.lblAdminRequested.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblAdminRequested.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAdminRequested.ForeColor = System.Drawing.Color.Red
        Me.lblAdminRequested.Name = "lblAdminRequested"
        '
        'tpOptions
        '
        Me.tpOptions.BackColor = System.Drawing.SystemColors.Control
        Me.tpOptions.Controls.Add(Me.lblMaxRegistrationInterval)
        Me.tpOptions.Controls.Add(Me.txtMaxRegistrationInterval)
        Me.tpOptions.Controls.Add(Me.lblMinMetadataSamplingInterval)
        Me.tpOptions.Controls.Add(Me.txtMinMetadataSamplingInterval)
        Me.tpOptions.Controls.Add(Me.lblMaxNotificationsPerPublish)
        Me.tpOptions.Controls.Add(Me.txtMaxNotificationsPerPublish)
        Me.tpOptions.Controls.Add(Me.lblMaxNotificationQueueSize)
        Me.tpOptions.Controls.Add(Me.txtMaxNotificationQueueSize)
        Me.tpOptions.Controls.Add(Me.lblMaxMessageQueueSize)
        Me.tpOptions.Controls.Add(Me.txtMaxMessageQueueSize)
        Me.tpOptions.Controls.Add(Me.lblMaxSubscriptionLifetime)
        Me.tpOptions.Controls.Add(Me.txtMaxSubscriptionLifetime)
        Me.tpOptions.Controls.Add(Me.lblPublishingResolution)
        Me.tpOptions.Controls.Add(Me.txtPublishingResolution)
        Me.tpOptions.Controls.Add(Me.lblMaxSubscriptionCount)
        Me.tpOptions.Controls.Add(Me.txtMaxSubscriptionCount)
        Me.tpOptions.Controls.Add(Me.lblMaxRequestAge)
        Me.tpOptions.Controls.Add(Me.txtMaxRequestAge)
        Me.tpOptions.Controls.Add(Me.lblMaxHistoryContinuationPoints)
        Me.tpOptions.Controls.Add(Me.txtMaxHistoryContinuationPoints)
        Me.tpOptions.Controls.Add(Me.lblMaxQueryContinuationPoints)
        Me.tpOptions.Controls.Add(Me.txtMaxQueryContinuationPoints)
        Me.tpOptions.Controls.Add(Me.lblMaxBrowseContinuationPoints)
        Me.tpOptions.Controls.Add(Me.txtMaxBrowseContinuationPoints)
        Me.tpOptions.Controls.Add(Me.lblMaxSessionTimeout)
        Me.tpOptions.Controls.Add(Me.txtMaxSessionTimeout)
        Me.tpOptions.Controls.Add(Me.lblMinSessionTimeout)
        Me.tpOptions.Controls.Add(Me.txtMinSessionTimeout)
        Me.tpOptions.Controls.Add(Me.chkDiagnosticsEnabled)
        Me.tpOptions.Controls.Add(Me.lblMaxPublishingInterval)
        Me.tpOptions.Controls.Add(Me.txtMaxPublishingInterval)
        Me.tpOptions.Controls.Add(Me.lblMinPublishingInterval)
        Me.tpOptions.Controls.Add(Me.txtMinPublishingInterval)
        Me.tpOptions.Controls.Add(Me.lblMaxSessionCount)
        Me.tpOptions.Controls.Add(Me.txtMaxSessionCount)
        Me.tpOptions.Controls.Add(Me.lblDiagnosticsEnabled)
        resources.ApplyResources(Me.tpOptions, "tpOptions")
        Me.tpOptions.Name = "tpOptions"
        '
        'lblMaxRegistrationInterval
        '
        resources.ApplyResources(Me.lblMaxRegistrationInterval, "lblMaxRegistrationInterval")
        Me.lblMaxRegistrationInterval.Name = "lblMaxRegistrationInterval"
        '
        'txtMaxRegistrationInterval
        '
        resources.ApplyResources(Me.txtMaxRegistrationInterval, "txtMaxRegistrationInterval")
        Me.txtMaxRegistrationInterval.Name = "txtMaxRegistrationInterval"
        '
        'lblMinMetadataSamplingInterval
        '
        resources.ApplyResources(Me.lblMinMetadataSamplingInterval, "lblMinMetadataSamplingInterval")
        Me.lblMinMetadataSamplingInterval.Name = "lblMinMetadataSamplingInterval"
        '
        'txtMinMetadataSamplingInterval
        '
        resources.ApplyResources(Me.txtMinMetadataSamplingInterval, "txtMinMetadataSamplingInterval")
        Me.txtMinMetadataSamplingInterval.Name = "txtMinMetadataSamplingInterval"
        '
        'lblMaxNotificationsPerPublish
        '
        resources.ApplyResources(Me.lblMaxNotificationsPerPublish, "lblMaxNotificationsPerPublish")
        Me.lblMaxNotificationsPerPublish.Name = "lblMaxNotificationsPerPublish"
        '
        'txtMaxNotificationsPerPublish
        '
        resources.ApplyResources(Me.txtMaxNotificationsPerPublish, "txtMaxNotificationsPerPublish")
        Me.txtMaxNotificationsPerPublish.Name = "txtMaxNotificationsPerPublish"
        '
        'lblMaxNotificationQueueSize
        '
        resources.ApplyResources(Me.lblMaxNotificationQueueSize, "lblMaxNotificationQueueSize")
        Me.lblMaxNotificationQueueSize.Name = "lblMaxNotificationQueueSize"
        '
        'txtMaxNotificationQueueSize
        '
        resources.ApplyResources(Me.txtMaxNotificationQueueSize, "txtMaxNotificationQueueSize")
        Me.txtMaxNotificationQueueSize.Name = "txtMaxNotificationQueueSize"
        '
        'lblMaxMessageQueueSize
        '
        resources.ApplyResources(Me.lblMaxMessageQueueSize, "lblMaxMessageQueueSize")
        Me.lblMaxMessageQueueSize.Name = "lblMaxMessageQueueSize"
        '
        'txtMaxMessageQueueSize
        '
        resources.ApplyResources(Me.txtMaxMessageQueueSize, "txtMaxMessageQueueSize")
        Me.txtMaxMessageQueueSize.Name = "txtMaxMessageQueueSize"
        '
        'lblMaxSubscriptionLifetime
        '
        resources.ApplyResources(Me.lblMaxSubscriptionLifetime, "lblMaxSubscriptionLifetime")
        Me.lblMaxSubscriptionLifetime.Name = "lblMaxSubscriptionLifetime"
        '
        'txtMaxSubscriptionLifetime
        '
        resources.ApplyResources(Me.txtMaxSubscriptionLifetime, "txtMaxSubscriptionLifetime")
        Me.txtMaxSubscriptionLifetime.Name = "txtMaxSubscriptionLifetime"
        '
        'lblPublishingResolution
        '
        resources.ApplyResources(Me.lblPublishingResolution, "lblPublishingResolution")
        Me.lblPublishingResolution.Name = "lblPublishingResolution"
        '
        'txtPublishingResolution
        '
        resources.ApplyResources(Me.txtPublishingResolution, "txtPublishingResolution")
        Me.txtPublishingResolution.Name = "txtPublishingResolution"
        '
        'lblMaxSubscriptionCount
        '
        resources.ApplyResources(Me.lblMaxSubscriptionCount, "lblMaxSubscriptionCount")
        Me.lblMaxSubscriptionCount.Name = "lblMaxSubscriptionCount"
        '
        'txtMaxSubscriptionCount
        '
        resources.ApplyResources(Me.txtMaxSubscriptionCount, "txtMaxSubscriptionCount")
        Me.txtMaxSubscriptionCount.Name = "txtMaxSubscriptionCount"
        '
        'lblMaxRequestAge
        '
        resources.ApplyResources(Me.lblMaxRequestAge, "lblMaxRequestAge")
        Me.lblMaxRequestAge.Name = "lblMaxRequestAge"
        '
        'txtMaxRequestAge
        '
        resources.ApplyResources(Me.txtMaxRequestAge, "txtMaxRequestAge")
        Me.txtMaxRequestAge.Name = "txtMaxRequestAge"
        '
        'lblMaxHistoryContinuationPoints
        '
        resources.ApplyResources(Me.lblMaxHistoryContinuationPoints, "lblMaxHistoryContinuationPoints")
        Me.lblMaxHistoryContinuationPoints.Name = "lblMaxHistoryContinuationPoints"
        '
        'txtMaxHistoryContinuationPoints
        '
        resources.ApplyResources(Me.txtMaxHistoryContinuationPoints, "txtMaxHistoryContinuationPoints")
        Me.txtMaxHistoryContinuationPoints.Name = "txtMaxHistoryContinuationPoints"
        '
        'lblMaxQueryContinuationPoints
        '
        resources.ApplyResources(Me.lblMaxQueryContinuationPoints, "lblMaxQueryContinuationPoints")
        Me.lblMaxQueryContinuationPoints.Name = "lblMaxQueryContinuationPoints"
        '
        'txtMaxQueryContinuationPoints
        '
        resources.ApplyResources(Me.txtMaxQueryContinuationPoints, "txtMaxQueryContinuationPoints")
        Me.txtMaxQueryContinuationPoints.Name = "txtMaxQueryContinuationPoints"
        '
        'lblMaxBrowseContinuationPoints
        '
        resources.ApplyResources(Me.lblMaxBrowseContinuationPoints, "lblMaxBrowseContinuationPoints")
        Me.lblMaxBrowseContinuationPoints.Name = "lblMaxBrowseContinuationPoints"
        '
        'txtMaxBrowseContinuationPoints
        '
        resources.ApplyResources(Me.txtMaxBrowseContinuationPoints, "txtMaxBrowseContinuationPoints")
        Me.txtMaxBrowseContinuationPoints.Name = "txtMaxBrowseContinuationPoints"
        '
        'lblMaxSessionTimeout
        '
        resources.ApplyResources(Me.lblMaxSessionTimeout, "lblMaxSessionTimeout")
        Me.lblMaxSessionTimeout.Name = "lblMaxSessionTimeout"
        '
        'txtMaxSessionTimeout
        '
        resources.ApplyResources(Me.txtMaxSessionTimeout, "txtMaxSessionTimeout")
        Me.txtMaxSessionTimeout.Name = "txtMaxSessionTimeout"
        '
        'lblMinSessionTimeout
        '
        resources.ApplyResources(Me.lblMinSessionTimeout, "lblMinSessionTimeout")
        Me.lblMinSessionTimeout.Name = "lblMinSessionTimeout"
        '
        'txtMinSessionTimeout
        '
        resources.ApplyResources(Me.txtMinSessionTimeout, "txtMinSessionTimeout")
        Me.txtMinSessionTimeout.Name = "txtMinSessionTimeout"
        '
        'chkDiagnosticsEnabled
        '
        resources.ApplyResources(Me.chkDiagnosticsEnabled, "chkDiagnosticsEnabled")
        Me.chkDiagnosticsEnabled.Name = "chkDiagnosticsEnabled"
        Me.chkDiagnosticsEnabled.UseVisualStyleBackColor = True
        '
        'lblMaxPublishingInterval
        '
        resources.ApplyResources(Me.lblMaxPublishingInterval, "lblMaxPublishingInterval")
        Me.lblMaxPublishingInterval.Name = "lblMaxPublishingInterval"
        '
        'txtMaxPublishingInterval
        '
        resources.ApplyResources(Me.txtMaxPublishingInterval, "txtMaxPublishingInterval")
        Me.txtMaxPublishingInterval.Name = "txtMaxPublishingInterval"
        '
        'lblMinPublishingInterval
        '
        resources.ApplyResources(Me.lblMinPublishingInterval, "lblMinPublishingInterval")
        Me.lblMinPublishingInterval.Name = "lblMinPublishingInterval"
        '
        'txtMinPublishingInterval
        '
        resources.ApplyResources(Me.txtMinPublishingInterval, "txtMinPublishingInterval")
        Me.txtMinPublishingInterval.Name = "txtMinPublishingInterval"
        '
        'lblMaxSessionCount
        '
        resources.ApplyResources(Me.lblMaxSessionCount, "lblMaxSessionCount")
        Me.lblMaxSessionCount.Name = "lblMaxSessionCount"
        '
        'txtMaxSessionCount
        '
        resources.ApplyResources(Me.txtMaxSessionCount, "txtMaxSessionCount")
        Me.txtMaxSessionCount.Name = "txtMaxSessionCount"
        '
        'lblDiagnosticsEnabled
        '
        resources.ApplyResources(Me.lblDiagnosticsEnabled, "lblDiagnosticsEnabled")
        Me.lblDiagnosticsEnabled.Name = "lblDiagnosticsEnabled"
        '
        'tpOptionsTransport
        '
        Me.tpOptionsTransport.BackColor = System.Drawing.SystemColors.Control
        Me.tpOptionsTransport.Controls.Add(Me.gbTraceMask)
        Me.tpOptionsTransport.Controls.Add(Me.gbTransportQuotas)
        resources.ApplyResources(Me.tpOptionsTransport, "tpOptionsTransport")
        Me.tpOptionsTransport.Name = "tpOptionsTransport"
        '
        'gbTraceMask
        '
        Me.gbTraceMask.Controls.Add(Me.chkDeleteOnLoad)
        Me.gbTraceMask.Controls.Add(Me.btnDeselectAll)
        Me.gbTraceMask.Controls.Add(Me.btnSelectAll)
        Me.gbTraceMask.Controls.Add(Me.chkSecurity)
        Me.gbTraceMask.Controls.Add(Me.chkExternalSystem)
        Me.gbTraceMask.Controls.Add(Me.chkStartStop)
        Me.gbTraceMask.Controls.Add(Me.chkOperationDetail)
        Me.gbTraceMask.Controls.Add(Me.chkOperation)
        Me.gbTraceMask.Controls.Add(Me.chkServiceDetail)
        Me.gbTraceMask.Controls.Add(Me.chkService)
        Me.gbTraceMask.Controls.Add(Me.chkStackTrace)
        Me.gbTraceMask.Controls.Add(Me.chkInformation)
        Me.gbTraceMask.Controls.Add(Me.chkErrors)
        resources.ApplyResources(Me.gbTraceMask, "gbTraceMask")
        Me.gbTraceMask.Name = "gbTraceMask"
        Me.gbTraceMask.TabStop = False
        '
        'chkDeleteOnLoad
        '
        resources.ApplyResources(Me.chkDeleteOnLoad, "chkDeleteOnLoad")
        Me.chkDeleteOnLoad.Name = "chkDeleteOnLoad"
        Me.chkDeleteOnLoad.UseVisualStyleBackColor = True
        '
        'btnDeselectAll
        '
        resources.ApplyResources(Me.btnDeselectAll, "btnDeselectAll")
        Me.btnDeselectAll.Name = "btnDeselectAll"
        Me.btnDeselectAll.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        resources.ApplyResources(Me.btnSelectAll, "btnSelectAll")
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'chkSecurity
        '
        resources.ApplyResources(Me.chkSecurity, "chkSecurity")
        Me.chkSecurity.Name = "chkSecurity"
        Me.chkSecurity.UseVisualStyleBackColor = True
        '
        'chkExternalSystem
        '
        resources.ApplyResources(Me.chkExternalSystem, "chkExternalSystem")
        Me.chkExternalSystem.Name = "chkExternalSystem"
        Me.chkExternalSystem.UseVisualStyleBackColor = True
        '
        'chkStartStop
        '
        resources.ApplyResources(Me.chkStartStop, "chkStartStop")
        Me.chkStartStop.Name = "chkStartStop"
        Me.chkStartStop.UseVisualStyleBackColor = True
        '
        'chkOperationDetail
        '
        resources.ApplyResources(Me.chkOperationDetail, "chkOperationDetail")
        Me.chkOperationDetail.Name = "chkOperationDetail"
        Me.chkOperationDetail.UseVisualStyleBackColor = True
        '
        'chkOperation
        '
        resources.ApplyResources(Me.chkOperation, "chkOperation")
        Me.chkOperation.Name = "chkOperation"
        Me.chkOperation.UseVisualStyleBackColor = True
        '
        'chkServiceDetail
        '
        resources.ApplyResources(Me.chkServiceDetail, "chkServiceDetail")
        Me.chkServiceDetail.Name = "chkServiceDetail"
        Me.chkServiceDetail.UseVisualStyleBackColor = True
        '
        'chkService
        '
        resources.ApplyResources(Me.chkService, "chkService")
        Me.chkService.Name = "chkService"
        Me.chkService.UseVisualStyleBackColor = True
        '
        'chkStackTrace
        '
        resources.ApplyResources(Me.chkStackTrace, "chkStackTrace")
        Me.chkStackTrace.Name = "chkStackTrace"
        Me.chkStackTrace.UseVisualStyleBackColor = True
        '
        'chkInformation
        '
        resources.ApplyResources(Me.chkInformation, "chkInformation")
        Me.chkInformation.Name = "chkInformation"
        Me.chkInformation.UseVisualStyleBackColor = True
        '
        'chkErrors
        '
        resources.ApplyResources(Me.chkErrors, "chkErrors")
        Me.chkErrors.Name = "chkErrors"
        Me.chkErrors.UseVisualStyleBackColor = True
        '
        'gbTransportQuotas
        '
        Me.gbTransportQuotas.Controls.Add(Me.txtOperationTimeout)
        Me.gbTransportQuotas.Controls.Add(Me.lblMaxStringLength)
        Me.gbTransportQuotas.Controls.Add(Me.lblMaxMessageSize)
        Me.gbTransportQuotas.Controls.Add(Me.txtMaxStringLength)
        Me.gbTransportQuotas.Controls.Add(Me.txtMaxMessageSize)
        Me.gbTransportQuotas.Controls.Add(Me.lblOperationTimeout)
        Me.gbTransportQuotas.Controls.Add(Me.txtSecurityTokenLifetime)
        Me.gbTransportQuotas.Controls.Add(Me.lblMaxByteStringLength)
        Me.gbTransportQuotas.Controls.Add(Me.lblMaxBufferSize)
        Me.gbTransportQuotas.Controls.Add(Me.lblSecurityTokenLifetime)
        Me.gbTransportQuotas.Controls.Add(Me.txtMaxByteStringLength)
        Me.gbTransportQuotas.Controls.Add(Me.txtMaxBufferSize)
        Me.gbTransportQuotas.Controls.Add(Me.txtChannelLifetime)
        Me.gbTransportQuotas.Controls.Add(Me.txtMaxArrayLength)
        Me.gbTransportQuotas.Controls.Add(Me.lblMaxArrayLength)
        Me.gbTransportQuotas.Controls.Add(Me.lblChannelLifetime)
        resources.ApplyResources(Me.gbTransportQuotas, "gbTransportQuotas")
        Me.gbTransportQuotas.Name = "gbTransportQuotas"
        Me.gbTransportQuotas.TabStop = False
        '
        'tpSecurity
        '
        Me.tpSecurity.BackColor = System.Drawing.SystemColors.Control
        Me.tpSecurity.Controls.Add(Me.chkAutoAcceptUntrustedCertificates)
        Me.tpSecurity.Controls.Add(Me.lblAutoAcceptUntrustedCertificates)
        Me.tpSecurity.Controls.Add(Me.gbSecurityMode)
        Me.tpSecurity.Controls.Add(Me.gbUserTokenPolicy)
        resources.ApplyResources(Me.tpSecurity, "tpSecurity")
        Me.tpSecurity.Name = "tpSecurity"
        '
        'gbSecurityMode
        '
        Me.gbSecurityMode.Controls.Add(Me.lblSecurityModeNone)
        Me.gbSecurityMode.Controls.Add(Me.lblSecurityModeSign)
        Me.gbSecurityMode.Controls.Add(Me.chkSecurityModeSign)
        Me.gbSecurityMode.Controls.Add(Me.chkSecurityModeNone)
        Me.gbSecurityMode.Controls.Add(Me.lblSecurityModeSignEncrypt)
        Me.gbSecurityMode.Controls.Add(Me.chkSecurityModeSignEncrypt)
        resources.ApplyResources(Me.gbSecurityMode, "gbSecurityMode")
        Me.gbSecurityMode.Name = "gbSecurityMode"
        Me.gbSecurityMode.TabStop = False
        '
        'lblSecurityModeNone
        '
        resources.ApplyResources(Me.lblSecurityModeNone, "lblSecurityModeNone")
        Me.lblSecurityModeNone.Name = "lblSecurityModeNone"
        '
        'lblSecurityModeSign
        '
        resources.ApplyResources(Me.lblSecurityModeSign, "lblSecurityModeSign")
        Me.lblSecurityModeSign.Name = "lblSecurityModeSign"
        '
        'chkSecurityModeSign
        '
        resources.ApplyResources(Me.chkSecurityModeSign, "chkSecurityModeSign")
        Me.chkSecurityModeSign.Name = "chkSecurityModeSign"
        Me.chkSecurityModeSign.UseVisualStyleBackColor = True
        '
        'chkSecurityModeNone
        '
        resources.ApplyResources(Me.chkSecurityModeNone, "chkSecurityModeNone")
        Me.chkSecurityModeNone.Name = "chkSecurityModeNone"
        Me.chkSecurityModeNone.UseVisualStyleBackColor = True
        '
        'lblSecurityModeSignEncrypt
        '
        resources.ApplyResources(Me.lblSecurityModeSignEncrypt, "lblSecurityModeSignEncrypt")
        Me.lblSecurityModeSignEncrypt.Name = "lblSecurityModeSignEncrypt"
        '
        'chkSecurityModeSignEncrypt
        '
        resources.ApplyResources(Me.chkSecurityModeSignEncrypt, "chkSecurityModeSignEncrypt")
        Me.chkSecurityModeSignEncrypt.Name = "chkSecurityModeSignEncrypt"
        Me.chkSecurityModeSignEncrypt.UseVisualStyleBackColor = True
        '
        'gbUserTokenPolicy
        '
        Me.gbUserTokenPolicy.Controls.Add(Me.lblAuthenticationAnonymousEnabled)
        Me.gbUserTokenPolicy.Controls.Add(Me.chkEnableAccessToAllWindowsUsers)
        Me.gbUserTokenPolicy.Controls.Add(Me.lblDisableWriteWithAnonymous)
        Me.gbUserTokenPolicy.Controls.Add(Me.lblEnableAccessToAllWindowsUsers)
        Me.gbUserTokenPolicy.Controls.Add(Me.chkDisableWriteWithAnonymous)
        Me.gbUserTokenPolicy.Controls.Add(Me.chkAuthenticationCertificateEnabled)
        Me.gbUserTokenPolicy.Controls.Add(Me.chkAuthenticationAnonymousEnabled)
        Me.gbUserTokenPolicy.Controls.Add(Me.lblAuthenticationCertificateEnabled)
        Me.gbUserTokenPolicy.Controls.Add(Me.lblAuthenticationUserNameEnabled)
        Me.gbUserTokenPolicy.Controls.Add(Me.chkAuthenticationUserNameEnabled)
        resources.ApplyResources(Me.gbUserTokenPolicy, "gbUserTokenPolicy")
        Me.gbUserTokenPolicy.Name = "gbUserTokenPolicy"
        Me.gbUserTokenPolicy.TabStop = False
        '
        'lblAuthenticationAnonymousEnabled
        '
        resources.ApplyResources(Me.lblAuthenticationAnonymousEnabled, "lblAuthenticationAnonymousEnabled")
        Me.lblAuthenticationAnonymousEnabled.Name = "lblAuthenticationAnonymousEnabled"
        '
        'chkEnableAccessToAllWindowsUsers
        '
        resources.ApplyResources(Me.chkEnableAccessToAllWindowsUsers, "chkEnableAccessToAllWindowsUsers")
        Me.chkEnableAccessToAllWindowsUsers.Name = "chkEnableAccessToAllWindowsUsers"
        Me.chkEnableAccessToAllWindowsUsers.UseVisualStyleBackColor = True
        '
        'lblDisableWriteWithAnonymous
        '
        resources.ApplyResources(Me.lblDisableWriteWithAnonymous, "lblDisableWriteWithAnonymous")
        Me.lblDisableWriteWithAnonymous.Name = "lblDisableWriteWithAnonymous"
        '
        'lblEnableAccessToAllWindowsUsers
        '
        resources.ApplyResources(Me.lblEnableAccessToAllWindowsUsers, "lblEnableAccessToAllWindowsUsers")
        Me.lblEnableAccessToAllWindowsUsers.Name = "lblEnableAccessToAllWindowsUsers"
        '
        'chkDisableWriteWithAnonymous
        '
        resources.ApplyResources(Me.chkDisableWriteWithAnonymous, "chkDisableWriteWithAnonymous")
        Me.chkDisableWriteWithAnonymous.Name = "chkDisableWriteWithAnonymous"
        Me.chkDisableWriteWithAnonymous.UseVisualStyleBackColor = True
        '
        'chkAuthenticationCertificateEnabled
        '
        resources.ApplyResources(Me.chkAuthenticationCertificateEnabled, "chkAuthenticationCertificateEnabled")
        Me.chkAuthenticationCertificateEnabled.Name = "chkAuthenticationCertificateEnabled"
        Me.chkAuthenticationCertificateEnabled.UseVisualStyleBackColor = True
        '
        'chkAuthenticationAnonymousEnabled
        '
        resources.ApplyResources(Me.chkAuthenticationAnonymousEnabled, "chkAuthenticationAnonymousEnabled")
        Me.chkAuthenticationAnonymousEnabled.Name = "chkAuthenticationAnonymousEnabled"
        Me.chkAuthenticationAnonymousEnabled.UseVisualStyleBackColor = True
        '
        'lblAuthenticationCertificateEnabled
        '
        resources.ApplyResources(Me.lblAuthenticationCertificateEnabled, "lblAuthenticationCertificateEnabled")
        Me.lblAuthenticationCertificateEnabled.Name = "lblAuthenticationCertificateEnabled"
        '
        'lblAuthenticationUserNameEnabled
        '
        resources.ApplyResources(Me.lblAuthenticationUserNameEnabled, "lblAuthenticationUserNameEnabled")
        Me.lblAuthenticationUserNameEnabled.Name = "lblAuthenticationUserNameEnabled"
        '
        'chkAuthenticationUserNameEnabled
        '
        resources.ApplyResources(Me.chkAuthenticationUserNameEnabled, "chkAuthenticationUserNameEnabled")
        Me.chkAuthenticationUserNameEnabled.Name = "chkAuthenticationUserNameEnabled"
        Me.chkAuthenticationUserNameEnabled.UseVisualStyleBackColor = True
        '
        'tpUsers
        '
        Me.tpUsers.BackColor = System.Drawing.SystemColors.Control
        Me.tpUsers.Controls.Add(Me.btnDeleteUsers)
        Me.tpUsers.Controls.Add(Me.btnAddOPCUAServer)
        Me.tpUsers.Controls.Add(Me.btnAddWindows)
        Me.tpUsers.Controls.Add(Me.grdUser)
        resources.ApplyResources(Me.tpUsers, "tpUsers")
        Me.tpUsers.Name = "tpUsers"
        '
        'btnDeleteUsers
        '
        resources.ApplyResources(Me.btnDeleteUsers, "btnDeleteUsers")
        Me.btnDeleteUsers.Name = "btnDeleteUsers"
        Me.btnDeleteUsers.UseVisualStyleBackColor = True
        '
        'btnAddOPCUAServer
        '
        resources.ApplyResources(Me.btnAddOPCUAServer, "btnAddOPCUAServer")
        Me.btnAddOPCUAServer.Name = "btnAddOPCUAServer"
        Me.btnAddOPCUAServer.UseVisualStyleBackColor = True
        '
        'btnAddWindows
        '
        resources.ApplyResources(Me.btnAddWindows, "btnAddWindows")
        Me.btnAddWindows.Name = "btnAddWindows"
        Me.btnAddWindows.UseVisualStyleBackColor = True
        '
        'grdUser
        '
        Me.grdUser.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdUser.AllowEditing = False
        resources.ApplyResources(Me.grdUser, "grdUser")
        Me.grdUser.AutoGenerateColumns = False
        Me.grdUser.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.grdUser.DataSource = Me.bsUser
        Me.grdUser.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.grdUser.ExtendLastCol = True
        Me.grdUser.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Solid
        Me.grdUser.Name = "grdUser"
        Me.grdUser.Rows.Count = 1
        Me.grdUser.Rows.DefaultSize = 18
        Me.grdUser.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.grdUser.StyleInfo = resources.GetString("grdUser.StyleInfo")
        Me.grdUser.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'bsUser
        '
        Me.bsUser.DataSource = GetType(Landador.OPCUA.Server.User)
        '
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        Me.NavigationBar.NavigationBarVisible = False
        '
        'il
        '
        Me.il.ImageStream = CType(resources.GetObject("il.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        Me.il.Images.SetKeyName(0, "User")
        Me.il.Images.SetKeyName(1, "Alias")
        '
        'chkAutoAcceptUntrustedCertificates
        '
        resources.ApplyResources(Me.chkAutoAcceptUntrustedCertificates, "chkAutoAcceptUntrustedCertificates")
        Me.chkAutoAcceptUntrustedCertificates.Name = "chkAutoAcceptUntrustedCertificates"
        Me.chkAutoAcceptUntrustedCertificates.UseVisualStyleBackColor = True
        '
        'lblAutoAcceptUntrustedCertificates
        '
        resources.ApplyResources(Me.lblAutoAcceptUntrustedCertificates, "lblAutoAcceptUntrustedCertificates")
        Me.lblAutoAcceptUntrustedCertificates.Name = "lblAutoAcceptUntrustedCertificates"
        '
        'frmConfigServer
        '
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.cmdAnnulla
        Me.Controls.Add(Me.NavigationBar)
        Me.Controls.Add(Me.tc)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigServer"
        Me.ShowInTaskbar = False
        Me.Tag = "UA\ConfigServer.htm"
        CType(Me.txtMaxStringLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxByteStringLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxArrayLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSecurityTokenLifetime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxMessageSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxBufferSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtChannelLifetime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOperationTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tc.ResumeLayout(False)
        Me.tpAddressess.ResumeLayout(False)
        Me.PanelEx7.ResumeLayout(False)
        Me.PanelEx6.ResumeLayout(False)
        Me.PanelEx5.ResumeLayout(False)
        Me.PanelEx4.ResumeLayout(False)
        Me.PanelEx3.ResumeLayout(False)
        CType(Me.txtTcpPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelEx1.ResumeLayout(False)
        CType(Me.txtHttpsPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelEx2.ResumeLayout(False)
        Me.tpOptions.ResumeLayout(False)
        CType(Me.txtMaxRegistrationInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMinMetadataSamplingInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxNotificationsPerPublish, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxNotificationQueueSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxMessageQueueSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxSubscriptionLifetime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPublishingResolution, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxSubscriptionCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxRequestAge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxHistoryContinuationPoints, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxQueryContinuationPoints, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxBrowseContinuationPoints, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxSessionTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMinSessionTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxPublishingInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMinPublishingInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxSessionCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpOptionsTransport.ResumeLayout(False)
        Me.gbTraceMask.ResumeLayout(False)
        Me.gbTransportQuotas.ResumeLayout(False)
        Me.tpSecurity.ResumeLayout(False)
        Me.tpSecurity.PerformLayout()
        Me.gbSecurityMode.ResumeLayout(False)
        Me.gbUserTokenPolicy.ResumeLayout(False)
        Me.tpUsers.ResumeLayout(False)
        CType(Me.grdUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdAnnulla As Landador.Controlli.ButtonEx2
    Friend WithEvents btnHelp As Landador.Controlli.ButtonEx2
    Friend WithEvents lblOperationTimeout As System.Windows.Forms.Label
    Friend WithEvents txtOperationTimeout As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblChannelLifetime As System.Windows.Forms.Label
    Friend WithEvents txtChannelLifetime As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxBufferSize As System.Windows.Forms.Label
    Friend WithEvents txtMaxBufferSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxMessageSize As System.Windows.Forms.Label
    Friend WithEvents txtMaxMessageSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxStringLength As System.Windows.Forms.Label
    Friend WithEvents txtMaxStringLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxByteStringLength As System.Windows.Forms.Label
    Friend WithEvents txtMaxByteStringLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxArrayLength As System.Windows.Forms.Label
    Friend WithEvents txtMaxArrayLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSecurityTokenLifetime As System.Windows.Forms.Label
    Friend WithEvents txtSecurityTokenLifetime As System.Windows.Forms.NumericUpDown
    Friend WithEvents tc As Landador.Controlli.TabControlEx
    Friend WithEvents tpAddressess As System.Windows.Forms.TabPage
    Friend WithEvents tpOptionsTransport As System.Windows.Forms.TabPage
    Friend WithEvents tpOptions As System.Windows.Forms.TabPage
    Friend WithEvents lblDiagnosticsEnabled As System.Windows.Forms.Label
    Friend WithEvents lblMaxPublishingInterval As System.Windows.Forms.Label
    Friend WithEvents txtMaxPublishingInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMinPublishingInterval As System.Windows.Forms.Label
    Friend WithEvents txtMinPublishingInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxSessionCount As System.Windows.Forms.Label
    Friend WithEvents txtMaxSessionCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkDiagnosticsEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents lblMaxRegistrationInterval As System.Windows.Forms.Label
    Friend WithEvents txtMaxRegistrationInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMinMetadataSamplingInterval As System.Windows.Forms.Label
    Friend WithEvents txtMinMetadataSamplingInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxNotificationsPerPublish As System.Windows.Forms.Label
    Friend WithEvents txtMaxNotificationsPerPublish As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxNotificationQueueSize As System.Windows.Forms.Label
    Friend WithEvents txtMaxNotificationQueueSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxMessageQueueSize As System.Windows.Forms.Label
    Friend WithEvents txtMaxMessageQueueSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxSubscriptionLifetime As System.Windows.Forms.Label
    Friend WithEvents txtMaxSubscriptionLifetime As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPublishingResolution As System.Windows.Forms.Label
    Friend WithEvents txtPublishingResolution As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxSubscriptionCount As System.Windows.Forms.Label
    Friend WithEvents txtMaxSubscriptionCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxRequestAge As System.Windows.Forms.Label
    Friend WithEvents txtMaxRequestAge As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxHistoryContinuationPoints As System.Windows.Forms.Label
    Friend WithEvents txtMaxHistoryContinuationPoints As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxQueryContinuationPoints As System.Windows.Forms.Label
    Friend WithEvents txtMaxQueryContinuationPoints As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxBrowseContinuationPoints As System.Windows.Forms.Label
    Friend WithEvents txtMaxBrowseContinuationPoints As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxSessionTimeout As System.Windows.Forms.Label
    Friend WithEvents txtMaxSessionTimeout As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMinSessionTimeout As System.Windows.Forms.Label
    Friend WithEvents txtMinSessionTimeout As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblIndirizzo As System.Windows.Forms.Label
    Friend WithEvents lblTcpAddressLbl As System.Windows.Forms.Label
    Friend WithEvents txtTcpPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblHttpAddressLbl As System.Windows.Forms.Label
    Friend WithEvents chkTcpEnable As System.Windows.Forms.CheckBox
    Friend WithEvents txtHttpsPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblTcpPort As System.Windows.Forms.Label
    Friend WithEvents chkHttpsEnable As System.Windows.Forms.CheckBox
    Friend WithEvents lblIndirizzoRiservato As System.Windows.Forms.Label
    Friend WithEvents lblTcpAddress As System.Windows.Forms.Label
    Friend WithEvents lblHttpsAddress As System.Windows.Forms.Label
    Friend WithEvents lblReservedUrl As System.Windows.Forms.Label
    Friend WithEvents lblAdminRequested As System.Windows.Forms.Label
    Friend WithEvents lblRestartRequested As System.Windows.Forms.Label
    Friend WithEvents PanelEx5 As Landador.Controlli.PanelEx
    Friend WithEvents PanelEx4 As Landador.Controlli.PanelEx
    Friend WithEvents PanelEx3 As Landador.Controlli.PanelEx
    Friend WithEvents PanelEx1 As Landador.Controlli.PanelEx
    Friend WithEvents PanelEx2 As Landador.Controlli.PanelEx
    Friend WithEvents lblHttpEnable As Landador.Controlli.LabelEx
    Friend WithEvents lblTcpFirewallAccess As System.Windows.Forms.Label
    Friend WithEvents lblHttpsFirewallAccess As System.Windows.Forms.Label
    Friend WithEvents lblFirewallAccess As System.Windows.Forms.Label
    Friend WithEvents PanelEx7 As Landador.Controlli.PanelEx
    Friend WithEvents lblFirewallAccessPorts As System.Windows.Forms.Label
    Friend WithEvents PanelEx6 As Landador.Controlli.PanelEx
    Friend WithEvents lblFirewallAccessPortsLbl As System.Windows.Forms.Label
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar
    Friend WithEvents tpSecurity As System.Windows.Forms.TabPage
    Friend WithEvents chkDisableWriteWithAnonymous As System.Windows.Forms.CheckBox
    Friend WithEvents lblDisableWriteWithAnonymous As System.Windows.Forms.Label
    Friend WithEvents chkAuthenticationAnonymousEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents lblAuthenticationAnonymousEnabled As System.Windows.Forms.Label
    Friend WithEvents chkAuthenticationUserNameEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents lblAuthenticationUserNameEnabled As System.Windows.Forms.Label
    Friend WithEvents chkAuthenticationCertificateEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents lblAuthenticationCertificateEnabled As System.Windows.Forms.Label
    Friend WithEvents chkEnableAccessToAllWindowsUsers As System.Windows.Forms.CheckBox
    Friend WithEvents lblEnableAccessToAllWindowsUsers As System.Windows.Forms.Label
    Friend WithEvents bsUser As System.Windows.Forms.BindingSource
    Friend WithEvents tpUsers As System.Windows.Forms.TabPage
    Friend WithEvents grdUser As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnAddOPCUAServer As Landador.Controlli.ButtonEx2
    Friend WithEvents btnAddWindows As Landador.Controlli.ButtonEx2
    Friend WithEvents il As System.Windows.Forms.ImageList
    Friend WithEvents btnDeleteUsers As Landador.Controlli.ButtonEx2
    Friend WithEvents gbTransportQuotas As Landador.Controlli.GroupBoxEx
    Friend WithEvents gbTraceMask As Landador.Controlli.GroupBoxEx
    Friend WithEvents chkErrors As System.Windows.Forms.CheckBox
    Friend WithEvents chkInformation As System.Windows.Forms.CheckBox
    Friend WithEvents chkSecurity As System.Windows.Forms.CheckBox
    Friend WithEvents chkExternalSystem As System.Windows.Forms.CheckBox
    Friend WithEvents chkStartStop As System.Windows.Forms.CheckBox
    Friend WithEvents chkOperationDetail As System.Windows.Forms.CheckBox
    Friend WithEvents chkOperation As System.Windows.Forms.CheckBox
    Friend WithEvents chkServiceDetail As System.Windows.Forms.CheckBox
    Friend WithEvents chkService As System.Windows.Forms.CheckBox
    Friend WithEvents chkStackTrace As System.Windows.Forms.CheckBox
    Friend WithEvents btnDeselectAll As Landador.Controlli.ButtonEx2
    Friend WithEvents btnSelectAll As Landador.Controlli.ButtonEx2
    Friend WithEvents chkDeleteOnLoad As System.Windows.Forms.CheckBox
    Friend WithEvents gbUserTokenPolicy As Landador.Controlli.GroupBoxEx
    Friend WithEvents gbSecurityMode As Landador.Controlli.GroupBoxEx
    Friend WithEvents lblSecurityModeNone As System.Windows.Forms.Label
    Friend WithEvents lblSecurityModeSign As System.Windows.Forms.Label
    Friend WithEvents chkSecurityModeSign As System.Windows.Forms.CheckBox
    Friend WithEvents chkSecurityModeNone As System.Windows.Forms.CheckBox
    Friend WithEvents lblSecurityModeSignEncrypt As System.Windows.Forms.Label
    Friend WithEvents chkSecurityModeSignEncrypt As System.Windows.Forms.CheckBox
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
    Friend WithEvents chkAutoAcceptUntrustedCertificates As System.Windows.Forms.CheckBox
    Friend WithEvents lblAutoAcceptUntrustedCertificates As System.Windows.Forms.Label
End Class
End Namespace
