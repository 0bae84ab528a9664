' Edits the OPC UA server settings held by the application object: transport quotas, endpoints,
' session and subscription limits, authentication, security modes, users and trace flags. On load,
' toForm copies the settings into the controls, and only then are the change handlers attached, so
' loading does not mark the form as edited. Edits build up in the controls and in the working user
' list mUsers. fromForm writes everything back, updates the URL reservation and firewall ports,
' and saves the file. The mIsModificato flag, set through modificato, decides whether OK applies
' before closing and whether Apply is enabled.
Imports Landador.Controlli
Imports Landador.Extensions

Namespace Finestre
Partial Friend Class frmConfigServer

#Region "Variabili"

    ''' <summary>
    ''' Dirty flag. It is set by every change handler and cleared after loading and after each
    ''' apply.
    ''' </summary>
    Private mIsModificato As Boolean
    ''' <summary>
    ''' Ports reported as open in the firewall. Reading and setting the firewall each replace the
    ''' whole list, and the Yes/No labels are checked against it.
    ''' </summary>
    Private mPorteFirewall As New List(Of Integer)
    Private mLandadorApplication As LandadorApplication
    ''' <summary>
    ''' Shows the validation message beside any RegExTextBox2 whose text is invalid; see modifica.
    ''' </summary>
    Private mEP As New ErrorProvider()
    Private mErrorColor As Color = Color.LightSalmon
    ''' <summary>
    ''' Maps each SidType value to its grid image, so column 0 of the user grid can draw the image
    ''' from the cell value.
    ''' </summary>
    Private mImgUserMap As Hashtable = New Hashtable()
    ''' <summary>
    ''' Working copy of the server users, bound to the grid through bsUser. The settings receive it
    ''' only in fromForm, where it replaces ServerConfig.Users.
    ''' </summary>
    Private mUsers As New List(Of OPCUA.Server.User)()

#End Region

    ''' <summary>
    ''' The application object supplies the settings, the file path, the logger and the help viewer
    ''' used by every other member.
    ''' </summary>
    Public Sub New(ma As LandadorApplication)
        InitializeComponent()
        mLandadorApplication = ma
    End Sub

    Private Sub NavigationBar_ButtonHelpClick(sender As Object, e As EventArgs) Handles NavigationBar.ButtonHelpClick
        ' The help topic is the form's Tag, so Tag must be set before help is requested.
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString(), Nothing)
    End Sub

    Private Sub NavigationBar_ButtonOkClick(sender As Object, e As EventArgs) Handles NavigationBar.ButtonOkClick
        ' Apply is clicked only when there are unsaved edits, so the same save path as the Apply
        ' button runs before closing. A form that is not dirty closes without writing anything.
        If mIsModificato Then NavigationBar.btnApply.PerformClick()
        Me.Close()
    End Sub

    Private Sub NavigationBar_ButtonApplyClick(sender As Object, e As EventArgs) Handles NavigationBar.ButtonApplyClick
        fromForm()
    End Sub

    ''' <summary>
    ''' Applies the form: copies every control into SettingUA, then updates the URL reservation and
    ''' firewall ports, then saves. The save comes last so the file holds the values just copied.
    ''' IntegerValue reads each numeric control.
    ''' </summary>
    Private Sub fromForm()
        With mLandadorApplication.SettingUA.TransportQuotas
            .OperationTimeout = txtOperationTimeout.IntegerValue()
            .ChannelLifetime = txtChannelLifetime.IntegerValue()
            .SecurityTokenLifetime = txtSecurityTokenLifetime.IntegerValue()
            .MaxBufferSize = txtMaxBufferSize.IntegerValue()
            .MaxMessageSize = txtMaxMessageSize.IntegerValue()
            .MaxStringLength = txtMaxStringLength.IntegerValue()
            .MaxArrayLength = txtMaxArrayLength.IntegerValue()
            .MaxByteStringLength = txtMaxByteStringLength.IntegerValue()
        End With
        With mLandadorApplication.SettingUA.ServerConfig
            .HttpsEnable = chkHttpsEnable.Checked
            ' Decimal.ToUInt16 throws OverflowException outside 0 to 65535, so port values must
            ' stay within that range.
            .HttpsPort = Decimal.ToUInt16(txtHttpsPort.Value)
            .TcpEnable = chkTcpEnable.Checked
            .TcpPort = Decimal.ToUInt16(txtTcpPort.Value)
            .DiagnosticsEnabled = chkDiagnosticsEnabled.Checked
            .MaxSessionCount = txtMaxSessionCount.IntegerValue()
            .MinSessionTimeout = txtMinSessionTimeout.IntegerValue()
            .MaxSessionTimeout = txtMaxSessionTimeout.IntegerValue()
            .MaxBrowseContinuationPoints = txtMaxBrowseContinuationPoints.IntegerValue()
            .MaxQueryContinuationPoints = txtMaxQueryContinuationPoints.IntegerValue()
            .MaxHistoryContinuationPoints = txtMaxHistoryContinuationPoints.IntegerValue()
            .MaxRequestAge = txtMaxRequestAge.IntegerValue()
            .MinPublishingInterval = txtMinPublishingInterval.IntegerValue()
            .MaxPublishingInterval = txtMaxPublishingInterval.IntegerValue()
            .PublishingResolution = txtPublishingResolution.IntegerValue()
            .MaxSubscriptionLifetime = txtMaxSubscriptionLifetime.IntegerValue()
            .MaxMessageQueueSize = txtMaxMessageQueueSize.IntegerValue()
            .MaxNotificationQueueSize = txtMaxNotificationQueueSize.IntegerValue()
            .MaxNotificationsPerPublish = txtMaxNotificationsPerPublish.IntegerValue()
            .MinMetadataSamplingInterval = txtMinMetadataSamplingInterval.IntegerValue()
            .MaxRegistrationInterval = txtMaxRegistrationInterval.IntegerValue()
            .MaxSubscriptionCount = txtMaxSubscriptionCount.IntegerValue()
            .AuthenticationAnonymousEnabled = chkAuthenticationAnonymousEnabled.Checked
            .DisableWriteWithAnonymous = chkDisableWriteWithAnonymous.Checked
            .AuthenticationUserNameEnabled = chkAuthenticationUserNameEnabled.Checked
            .AuthenticationCertificateEnabled = chkAuthenticationCertificateEnabled.Checked
            .EnableAccessToAllWindowsUsers = chkEnableAccessToAllWindowsUsers.Checked
            .SecurityModeNoneEnabled = chkSecurityModeNone.Checked
            .SecurityModeSignEnabled = chkSecurityModeSign.Checked
            .SecurityModeSignAndEncryptEnabled = chkSecurityModeSignEncrypt.Checked
            .AutoAcceptUntrustedCertificates = chkAutoAcceptUntrustedCertificates.Checked

            ' The stored list is replaced by the working list, so deletions made in the grid take
            ' effect here.
            .Users.Clear()
            .Users.AddRange(mUsers)

            ' Rebuilds the trace mask from zero, one bit per check box. For example, Errors plus
            ' StackTrace gives 1 Or 4 = 5. toForm reads the same bits back.
            .TraceMasks = 0
            If chkErrors.Checked Then .TraceMasks = .TraceMasks Or 1
            If chkInformation.Checked Then .TraceMasks = .TraceMasks Or 2
            If chkStackTrace.Checked Then .TraceMasks = .TraceMasks Or 4
            If chkService.Checked Then .TraceMasks = .TraceMasks Or 8
            If chkServiceDetail.Checked Then .TraceMasks = .TraceMasks Or 16
            If chkOperation.Checked Then .TraceMasks = .TraceMasks Or 32
            If chkOperationDetail.Checked Then .TraceMasks = .TraceMasks Or 64
            If chkStartStop.Checked Then .TraceMasks = .TraceMasks Or 128
            If chkExternalSystem.Checked Then .TraceMasks = .TraceMasks Or 256
            If chkSecurity.Checked Then .TraceMasks = .TraceMasks Or 512

            .DeleteTraceOnLoad = chkDeleteOnLoad.Checked
        End With
        With mLandadorApplication.SettingUA

            ' The reservation is updated from the config just written, then read back for display
            ' and checked against the HTTPS port.
            Landador.Driver.ServerConfigFunctions.UpdateReservation(mLandadorApplication.Logger, .ServerConfig)
            lblReservedUrl.Text = Landador.Driver.ServerConfigFunctions.GetReservation
            checkReservedUrl()

            'Apre le porte firewall che servono con e senza privilegi elevati
            mPorteFirewall = Landador.Driver.ServerConfigFunctions.SetFirewallAccessPorts(.ServerConfig)
            firewallPortsToFrm()

            .Save(mLandadorApplication.FileImpostazioniUA)
        End With

        ' Refreshes the grid from mUsers and clears the dirty flag, which disables Apply and hides
        ' the restart notice.
        bsUser.ResetBindings(False)
        Me.modificato(False)
    End Sub

    ''' <summary>
    ''' When the owner is not using the default control colour, copies its colour onto the form, tab
    ''' control and tabs, and keeps the grid's empty area in the window colour. Owner is read
    ''' without a check, so the form must be shown with an owner.
    ''' </summary>
    Private Sub rendering()
        If Owner.BackColor <> SystemColors.Control Then
            Dim c As Color = Owner.BackColor
            Me.BackColor = c
            tc.BackColor = c
            For Each tp As TabPage In tc.TabPages
                tp.BackColor = c
            Next

            With grdUser.Styles
                .EmptyArea.BackColor = SystemColors.Window
                .Normal.Border.Color = SystemColors.ControlDark
            End With
        End If
    End Sub

    ''' <summary>
    ''' The load order matters. Images and the grid must be prepared before data binds. Limits are
    ''' set before values load. Handlers are attached only after toForm so loading does not count as
    ''' editing. modificato(False) then clears the flag that the Handles-wired handlers set while
    ''' values were loaded.
    ''' </summary>
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Icon = AssemblyVersion.Icon

        rendering()

        MyImageList1.ImageList.Images.Add("User", il.Images(0))
        tc.TabPages(tc.TabPages.IndexOf(tpUsers)).ImageKey = "User"

        ' The Internal image is the form icon. Group and User images must already be in il under
        ' their enum names, because the map below looks them up by SidType.ToString.
        il.Images.Add("Internal", Icon.ToBitmap())

        With mImgUserMap
            .Add(Landador.Security.SidType.Group, il.Images(Landador.Security.SidType.Group.ToString))
            .Add(Landador.Security.SidType.User, il.Images(Landador.Security.SidType.User.ToString))
            .Add(Landador.Security.SidType.Internal, il.Images(Landador.Security.SidType.Internal.ToString))
        End With
        With grdUser.Cols(0)
            .ImageMap = mImgUserMap
            .ImageAndText = False
            .ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
        End With

        ' Makes the header row 20% taller. For example, 20 pixels becomes CInt(24.0) = 24.
        grdUser.Rows(0).HeightDisplay = CInt(grdUser.Rows(0).HeightDisplay * 1.2)

        ' Shown only when the process is not running as administrator.
        lblAdminRequested.Visible = Not Landador.Utils.UserUtils.IsAdministrator()

        setLimits()
        toForm()
        addHandlers()
        modificato(False)

        chkHttpsEnable.Select()

        setGridCaptionName()
    End Sub

    ''' <summary>
    ''' The three timing quotas step by 1000 and the size quotas by 1. All transport quotas have a
    ''' floor of 10. The server limits only get their maximum raised to Integer.MaxValue and keep
    ''' their designer minimum.
    ''' </summary>
    Private Sub setLimits()
        With txtOperationTimeout
            .Minimum = 10
            .Maximum = Integer.MaxValue
            .Increment = 1000
        End With

        With txtChannelLifetime
            .Minimum = 10
            .Maximum = Integer.MaxValue
            .Increment = 1000
        End With

        With txtSecurityTokenLifetime
            .Minimum = 10
            .Maximum = Integer.MaxValue
            .Increment = 1000
        End With

        With txtMaxBufferSize
            .Minimum = 10
            .Maximum = Integer.MaxValue
            .Increment = 1
        End With
        With txtMaxMessageSize
            .Minimum = 10
            .Maximum = Integer.MaxValue
            .Increment = 1
        End With
        With txtMaxStringLength
            .Minimum = 10
            .Maximum = Integer.MaxValue
            .Increment = 1
        End With
        With txtMaxArrayLength
            .Minimum = 10
            .Maximum = Integer.MaxValue
            .Increment = 1
        End With
        With txtMaxByteStringLength
            .Minimum = 10
            .Maximum = Integer.MaxValue
            .Increment = 1
        End With
        txtMaxSessionCount.Maximum = Integer.MaxValue
        txtMinSessionTimeout.Maximum = Integer.MaxValue
        txtMaxSessionTimeout.Maximum = Integer.MaxValue
        txtMaxBrowseContinuationPoints.Maximum = Integer.MaxValue
        txtMaxQueryContinuationPoints.Maximum = Integer.MaxValue
        txtMaxHistoryContinuationPoints.Maximum = Integer.MaxValue
        txtMaxRequestAge.Maximum = Integer.MaxValue
        txtMinPublishingInterval.Maximum = Integer.MaxValue
        txtMaxPublishingInterval.Maximum = Integer.MaxValue
        txtPublishingResolution.Maximum = Integer.MaxValue
        txtMaxSubscriptionLifetime.Maximum = Integer.MaxValue
        txtMaxMessageQueueSize.Maximum = Integer.MaxValue
        txtMaxNotificationQueueSize.Maximum = Integer.MaxValue
        txtMaxNotificationsPerPublish.Maximum = Integer.MaxValue
        txtMinMetadataSamplingInterval.Maximum = Integer.MaxValue
        txtMaxRegistrationInterval.Maximum = Integer.MaxValue
        txtMaxSubscriptionCount.Maximum = Integer.MaxValue
    End Sub

    ''' <summary>
    ''' Loads SettingUA into the controls. Only the ServerConfig part is inside the Try. If it
    ''' fails, the full exception text is shown and later controls keep their designer values.
    ''' </summary>
    Private Sub toForm()
        With mLandadorApplication.SettingUA.TransportQuotas
            txtOperationTimeout.Value = .OperationTimeout
            txtChannelLifetime.Value = .ChannelLifetime
            txtSecurityTokenLifetime.Value = .SecurityTokenLifetime
            txtMaxBufferSize.Value = .MaxBufferSize
            txtMaxMessageSize.Value = .MaxMessageSize
            txtMaxStringLength.Value = .MaxStringLength
            txtMaxArrayLength.Value = .MaxArrayLength
            txtMaxByteStringLength.Value = .MaxByteStringLength
        End With

        Try
            With mLandadorApplication.SettingUA.ServerConfig

                'Recupera le porte firewall attive
                mPorteFirewall = Driver.ServerConfigFunctions.GetFirewallAccessPorts()
                firewallPortsToFrm()

                chkHttpsEnable.Checked = .HttpsEnable
                txtHttpsPort.Value = .HttpsPort
                chkTcpEnable.Checked = .TcpEnable
                txtTcpPort.Value = .TcpPort
                chkDiagnosticsEnabled.Checked = .DiagnosticsEnabled
                txtMaxSessionCount.Value = .MaxSessionCount
                txtMinSessionTimeout.Value = .MinSessionTimeout
                txtMaxSessionTimeout.Value = .MaxSessionTimeout
                txtMaxBrowseContinuationPoints.Value = .MaxBrowseContinuationPoints
                txtMaxQueryContinuationPoints.Value = .MaxQueryContinuationPoints
                txtMaxHistoryContinuationPoints.Value = .MaxHistoryContinuationPoints
                txtMaxRequestAge.Value = .MaxRequestAge
                txtMinPublishingInterval.Value = .MinPublishingInterval
                txtMaxPublishingInterval.Value = .MaxPublishingInterval
                txtPublishingResolution.Value = .PublishingResolution
                txtMaxSubscriptionLifetime.Value = .MaxSubscriptionLifetime
                txtMaxMessageQueueSize.Value = .MaxMessageQueueSize
                txtMaxNotificationQueueSize.Value = .MaxNotificationQueueSize
                txtMaxNotificationsPerPublish.Value = .MaxNotificationsPerPublish
                txtMinMetadataSamplingInterval.Value = .MinMetadataSamplingInterval
                txtMaxRegistrationInterval.Value = .MaxRegistrationInterval
                txtMaxSubscriptionCount.Value = .MaxSubscriptionCount
                chkAuthenticationAnonymousEnabled.Checked = .AuthenticationAnonymousEnabled
                chkDisableWriteWithAnonymous.Checked = .DisableWriteWithAnonymous
                chkAuthenticationUserNameEnabled.Checked = .AuthenticationUserNameEnabled
                chkAuthenticationCertificateEnabled.Checked = .AuthenticationCertificateEnabled
                chkEnableAccessToAllWindowsUsers.Checked = .EnableAccessToAllWindowsUsers
                chkSecurityModeNone.Checked = .SecurityModeNoneEnabled
                chkSecurityModeSign.Checked = .SecurityModeSignEnabled
                chkSecurityModeSignEncrypt.Checked = .SecurityModeSignAndEncryptEnabled
                chkAutoAcceptUntrustedCertificates.Checked = .AutoAcceptUntrustedCertificates

                lblReservedUrl.Text = Landador.Driver.ServerConfigFunctions.GetReservation
                checkReservedUrl()
                ' AddRange appends to mUsers, so this assumes toForm runs once per form on an
                ' empty list. Binding the working list means grid edits do not touch the settings
                ' until applied.
                mUsers.AddRange(.Users)
                bsUser.DataSource = mUsers
                ' Each check box takes one bit of the mask. For example, a mask of 5 checks Errors
                ' (1) and StackTrace (4) only.
                chkErrors.Checked = (.TraceMasks And 1) > 0
                chkInformation.Checked = (.TraceMasks And 2) > 0
                chkStackTrace.Checked = (.TraceMasks And 4) > 0
                chkService.Checked = (.TraceMasks And 8) > 0
                chkServiceDetail.Checked = (.TraceMasks And 16) > 0
                chkOperation.Checked = (.TraceMasks And 32) > 0
                chkOperationDetail.Checked = (.TraceMasks And 64) > 0
                chkStartStop.Checked = (.TraceMasks And 128) > 0
                chkExternalSystem.Checked = (.TraceMasks And 256) > 0
                chkSecurity.Checked = (.TraceMasks And 512) > 0
                chkDeleteOnLoad.Checked = .DeleteTraceOnLoad
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the open ports as a comma list, for example 4840 and 443 become "4840, 443". An empty
    ''' list shows the resource text instead. Each endpoint is marked Yes, or No in the error
    ''' colour, depending on whether its current port is in mPorteFirewall.
    ''' </summary>
    Private Sub firewallPortsToFrm()
        Dim ports As String = String.Empty
        For Each p As Integer In mPorteFirewall
            If Not String.IsNullOrEmpty(ports) Then ports &= ", "
            ports &= p.ToString
        Next
        If [String].IsNullOrEmpty(ports) Then
            lblFirewallAccessPorts.Text = Landador.Risorse.TestiCommon.FirewallNoPorts
        Else
            lblFirewallAccessPorts.Text = ports
        End If

        If getIsFirewallOK(Decimal.ToInt32(txtHttpsPort.Value)) Then
            lblHttpsFirewallAccess.Text = "Sì"
            lblHttpsFirewallAccess.BackColor = SystemColors.Control
        Else
            lblHttpsFirewallAccess.Text = "No"
            lblHttpsFirewallAccess.BackColor = mErrorColor
        End If

        If getIsFirewallOK(Decimal.ToInt32(txtTcpPort.Value)) Then
            lblTcpFirewallAccess.Text = "Sì"
            lblTcpFirewallAccess.BackColor = SystemColors.Control
        Else
            lblTcpFirewallAccess.Text = "No"
            lblTcpFirewallAccess.BackColor = mErrorColor
        End If
    End Sub

    ''' <summary>
    ''' Only controls that have no Handles-declared handler are wired here. The HTTPS, TCP,
    ''' authentication and security-mode controls already call modificato from their own handlers.
    ''' </summary>
    Private Sub addHandlers()
        AddHandler txtChannelLifetime.TextChanged, AddressOf modifica
        AddHandler txtMaxArrayLength.TextChanged, AddressOf modifica
        AddHandler txtMaxBufferSize.TextChanged, AddressOf modifica
        AddHandler txtMaxByteStringLength.TextChanged, AddressOf modifica
        AddHandler txtMaxMessageSize.TextChanged, AddressOf modifica
        AddHandler txtMaxStringLength.TextChanged, AddressOf modifica
        AddHandler txtOperationTimeout.TextChanged, AddressOf modifica
        AddHandler txtSecurityTokenLifetime.TextChanged, AddressOf modifica
        AddHandler chkDiagnosticsEnabled.CheckedChanged, AddressOf modifica
        AddHandler txtMaxSessionCount.TextChanged, AddressOf modifica
        AddHandler txtMinSessionTimeout.TextChanged, AddressOf modifica
        AddHandler txtMaxSessionTimeout.TextChanged, AddressOf modifica
        AddHandler txtMaxBrowseContinuationPoints.TextChanged, AddressOf modifica
        AddHandler txtMaxQueryContinuationPoints.TextChanged, AddressOf modifica
        AddHandler txtMaxHistoryContinuationPoints.TextChanged, AddressOf modifica
        AddHandler txtMaxRequestAge.TextChanged, AddressOf modifica
        AddHandler txtMinPublishingInterval.TextChanged, AddressOf modifica
        AddHandler txtMaxPublishingInterval.TextChanged, AddressOf modifica
        AddHandler txtPublishingResolution.TextChanged, AddressOf modifica
        AddHandler txtMaxSubscriptionLifetime.TextChanged, AddressOf modifica
        AddHandler txtMaxMessageQueueSize.TextChanged, AddressOf modifica
        AddHandler txtMaxNotificationQueueSize.TextChanged, AddressOf modifica
        AddHandler txtMaxNotificationsPerPublish.TextChanged, AddressOf modifica
        AddHandler txtMinMetadataSamplingInterval.TextChanged, AddressOf modifica
        AddHandler txtMaxRegistrationInterval.TextChanged, AddressOf modifica
        AddHandler txtMaxSubscriptionCount.TextChanged, AddressOf modifica
        AddHandler chkDisableWriteWithAnonymous.CheckedChanged, AddressOf modifica
        AddHandler chkErrors.CheckedChanged, AddressOf modifica
        AddHandler chkInformation.CheckedChanged, AddressOf modifica
        AddHandler chkStackTrace.CheckedChanged, AddressOf modifica
        AddHandler chkService.CheckedChanged, AddressOf modifica
        AddHandler chkServiceDetail.CheckedChanged, AddressOf modifica
        AddHandler chkOperation.CheckedChanged, AddressOf modifica
        AddHandler chkOperationDetail.CheckedChanged, AddressOf modifica
        AddHandler chkStartStop.CheckedChanged, AddressOf modifica
        AddHandler chkExternalSystem.CheckedChanged, AddressOf modifica
        AddHandler chkSecurity.CheckedChanged, AddressOf modifica
        AddHandler chkDeleteOnLoad.CheckedChanged, AddressOf modifica
        AddHandler chkAutoAcceptUntrustedCertificates.CheckedChanged, AddressOf modifica
    End Sub

    ''' <summary>
    ''' Shared change handler. It updates the error marker for RegExTextBox2 senders, then marks the
    ''' form dirty whether or not the value is valid.
    ''' </summary>
    Private Sub modifica(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is Landador.Controlli.RegExTextBox2 Then
            Dim txt = DirectCast(sender, Landador.Controlli.RegExTextBox2)
            If txt.IsValid Then
                mEP.SetError(txt, String.Empty)
            Else
                mEP.SetError(txt, txt.GetErrorMessage)
            End If
        End If
        modificato(True)
    End Sub

    ''' <summary>
    ''' Apply and the restart notice follow val, so both show only while there are unapplied edits.
    ''' </summary>
    Friend Sub modificato(ByVal val As Boolean)
        mIsModificato = val
        Dim SalvataggioPermesso As Boolean = True
        NavigationBar.btnOK.Enabled = SalvataggioPermesso
        lblRestartRequested.Visible = If(SalvataggioPermesso = False, False, val)
        NavigationBar.btnApply.Enabled = If(SalvataggioPermesso = False, False, val)
    End Sub

    ''' <summary>
    ''' Rebuilds the HTTPS address label and enforces two rules. At least one transport stays
    ''' enabled: unchecking HTTPS while TCP is off re-checks TCP. The ports must differ: if HTTPS is
    ''' set to 4840 while TCP is 4840, TCP becomes 4839, which raises TcpChanged, and the ports no
    ''' longer match.
    ''' </summary>
    Private Sub httpsChanged(sender As Object, e As EventArgs) Handles chkHttpsEnable.CheckedChanged, txtHttpsPort.ValueChanged
        modificato(True)
        lblHttpsAddress.Text = "https://localhost:" & txtHttpsPort.Value.ToString & "/Landador/ModbusSlave"
        If sender Is chkHttpsEnable Then
            If Not chkHttpsEnable.Checked AndAlso Not chkTcpEnable.Checked Then chkTcpEnable.Checked = True
        Else
            If txtHttpsPort.Value = txtTcpPort.Value Then txtTcpPort.Value -= 1
        End If
        firewallPortsToFrm()
        checkReservedUrl()
    End Sub

    ''' <summary>
    ''' Mirror of httpsChanged. Unchecking TCP while HTTPS is off re-checks HTTPS, and a TCP port
    ''' equal to the HTTPS port pushes the HTTPS port down by one. It does not re-check the
    ''' reservation, which depends only on the HTTPS port.
    ''' </summary>
    Private Sub TcpChanged(sender As Object, e As EventArgs) Handles chkTcpEnable.CheckedChanged, txtTcpPort.ValueChanged
        modificato(True)
        lblTcpAddress.Text = "opc.tcp://localhost:" & txtTcpPort.Value.ToString & "/Landador/ModbusSlave"
        If sender Is chkTcpEnable Then
            If Not chkHttpsEnable.Checked AndAlso Not chkTcpEnable.Checked Then chkHttpsEnable.Checked = True
        Else
            If txtHttpsPort.Value = txtTcpPort.Value Then txtHttpsPort.Value -= 1
        End If
        firewallPortsToFrm()
    End Sub

#Region "Reserved Url"

    Private Sub checkReservedUrl()
        Dim iserror As Boolean
        If chkHttpsEnable.Checked Then
            If lblReservedUrl.Text.IsEmptyOrWhiteSpace Then
                iserror = True
            Else
                iserror = Not lblReservedUrl.Text.StartsWith("https://+:" & txtHttpsPort.Value.ToString)
            End If
        Else
            iserror = lblReservedUrl.Text.IsNotEmptyOrWhiteSpace
        End If

        If iserror Then
            lblReservedUrl.BackColor = mErrorColor
        Else
            lblReservedUrl.BackColor = lblHttpsAddress.BackColor
        End If
    End Sub
#End Region


#Region "Firewall Access"
    ''' <summary>
    ''' Plain membership test on the last list read or set; nothing is queried here.
    ''' </summary>
    Private Function getIsFirewallOK(port As Integer) As Boolean
        Return mPorteFirewall.Contains(port)
    End Function

#End Region

    ''' <summary>
    ''' Keeps at least one authentication method on, falling back to anonymous. Each sub-option is
    ''' enabled only while its parent method is checked. The Windows-users box triggers this handler
    ''' but is not part of the at-least-one rule.
    ''' </summary>
    Private Sub chkAuthentication_CheckedChanged(sender As Object, e As EventArgs) Handles chkAuthenticationAnonymousEnabled.CheckedChanged, chkAuthenticationUserNameEnabled.CheckedChanged, chkAuthenticationCertificateEnabled.CheckedChanged, chkEnableAccessToAllWindowsUsers.CheckedChanged
        If Not chkAuthenticationAnonymousEnabled.Checked AndAlso Not chkAuthenticationUserNameEnabled.Checked AndAlso Not chkAuthenticationCertificateEnabled.Checked Then
            chkAuthenticationAnonymousEnabled.Checked = True
        End If
        chkDisableWriteWithAnonymous.Enabled = chkAuthenticationAnonymousEnabled.Checked
        chkEnableAccessToAllWindowsUsers.Enabled = chkAuthenticationUserNameEnabled.Checked
        modificato(True)
    End Sub

    ''' <summary>
    ''' Keeps at least one security mode on, falling back to None when all three are cleared.
    ''' </summary>
    Private Sub chkSecurityMode_CheckedChanged(sender As Object, e As EventArgs) Handles chkSecurityModeNone.CheckedChanged, chkSecurityModeSign.CheckedChanged, chkSecurityModeSignEncrypt.CheckedChanged
        If Not chkSecurityModeNone.Checked AndAlso Not chkSecurityModeSign.Checked AndAlso Not chkSecurityModeSignEncrypt.Checked Then
            chkSecurityModeNone.Checked = True
        End If
        modificato(True)
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAddOPCUAServer.Click, btnAddWindows.Click
        ' The Boolean passed to frmUsers is True only for the OPC UA server button and False for
        ' the Windows button.
        Dim frm As New frmUsers(mLandadorApplication, CType(sender, Button) Is btnAddOPCUAServer)
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Rebinds the grid to mUsers so users added through AddUser appear.
    ''' </summary>
    Public Sub AggiornaGrids()
        bsUser.ResetBindings(False)
    End Sub

    ''' <summary>
    ''' Only appends to the working list. It neither refreshes the grid nor marks the form dirty;
    ''' the settings receive the user on the next apply.
    ''' </summary>
    Public Sub AddUser(user As OPCUA.Server.User)
        mUsers.Add(user)
    End Sub

    ''' <summary>
    ''' Double-clicking a data cell cancels the grid's default handling and opens the user editor
    ''' for that row. Clicks outside cells behave normally.
    ''' </summary>
    Private Sub grd_BeforeDoubleClick(sender As Object, e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles grdUser.BeforeDoubleClick
        Dim hti = DirectCast(sender, C1.Win.C1FlexGrid.C1FlexGrid).HitTest(e.X, e.Y)
        If hti.Type = C1.Win.C1FlexGrid.HitTestTypeEnum.Cell Then
            e.Cancel = True
            userPropertyFromRow(hti.Row)
        End If
    End Sub

    Private Sub userPropertyFromRow(row As Integer)
        ' Each grid row's DataSource is the bound User object itself, so the editor works on the
        ' same instance held in mUsers.
        Dim user = DirectCast(grdUser.Rows(row).DataSource, OPCUA.Server.User)
        Dim frm As New frmUsers(mLandadorApplication, user)
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    Private Sub btnDeleteUsers_Click(sender As Object, e As EventArgs) Handles btnDeleteUsers.Click
        Dim c = grdUser.Selection
        If c.IsValid Then
            ' Walks the selected row range from bottom to top and removes each bound user by
            ' reference. The grid is refreshed once after the loop.
            For r As Integer = c.BottomRow To c.TopRow Step -1
                Dim user = DirectCast(grdUser.Rows(r).DataSource, OPCUA.Server.User)
                mUsers.Remove(user)
            Next
        End If
        c = Nothing

        bsUser.ResetBindings(False)
        modificato(True)
    End Sub

    ''' <summary>
    ''' Sets grid column captions from resource text by bound property name. The SidType column
    ''' shows only an image, so its caption is blank.
    ''' </summary>
    Private Sub setGridCaptionName()
        With grdUser

            .Cols("SidType").Caption = String.Empty
            .Cols("UserType").Caption = Risorse.TestiComuni.Tipo
            .Cols("FullName").Caption = Risorse.TestiComuni.Nome
            .Cols("IsReadonly").Caption = Risorse.TestiOpcUa.IsReadonly
            .Cols("Description").Caption = Risorse.TestiComuni.Descrizione
        End With
    End Sub

    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        selectDeselectAll(True)
    End Sub

    Private Sub btnDeselectAll_Click(sender As Object, e As EventArgs) Handles btnDeselectAll.Click
        selectDeselectAll(False)
    End Sub

    ''' <summary>
    ''' Sets all ten trace check boxes at once. Once handlers are attached, each change marks the
    ''' form dirty. The delete-on-load box is not touched.
    ''' </summary>
    Private Sub selectDeselectAll(val As Boolean)
        chkErrors.Checked = val
        chkInformation.Checked = val
        chkStackTrace.Checked = val
        chkService.Checked = val
        chkServiceDetail.Checked = val
        chkOperation.Checked = val
        chkOperationDetail.Checked = val
        chkStartStop.Checked = val
        chkExternalSystem.Checked = val
        chkSecurity.Checked = val
    End Sub
End Class
End Namespace
