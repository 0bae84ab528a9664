' Handles the main window's language switching and its startup sequence. setLanguage stores the
' chosen language and resets the UI, thread and resource cultures. It then rebuilds everything
' that depends on culture: menu images, the view list, grid captions, menus, grids and the OPC UA
' server status control. frm_Load copies saved settings into the menu check states, then loads and
' initializes the OPC UA server configuration. It then restores the window placement and opens
' either the last project or a new one, starting it right away if the settings ask for that.
Imports System.Windows.Forms
Imports System.Data.DataSetExtensions
Imports Landador.Controlli
Imports Landador.Utils
Imports Landador.Configurazione
Imports Landador.Risorse
Imports Landador.ModbusUI
Imports Landador.ModbusUI.Risorse
Imports Landador.Finestre.frmMain
Imports Landador.Driver
Imports Landador.OPCUA

Namespace Finestre
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    Implements Landador.ILandadorFormMain
    Implements Landador.ModbusUI.IModbusSlaveForm

    ''' <summary>
    ''' The culture switch and image refresh run only when the language actually changes. Everything
    ''' after the inner End If runs on every call, so calling with the current language still
    ''' refreshes the UI.
    ''' </summary>
    Private Sub setLanguage(ByVal lang As Languages)
        With mLandadorApplication.Setting
            If (.Language <> lang) Then
                .Language = lang
                ' Help is closed before SetHelpFile below loads the help file for the new
                ' language.
                mLandadorApplication.HTMLHelp.Chiudi()
                If (.Language = Languages.Inglese) Then
                    CultureManager.ApplicationUICulture = New System.Globalization.CultureInfo("en")
                    ' English formats numbers and dates with the invariant culture, while Italian
                    ' uses it-IT for both the UI culture and formatting.
                    System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
                Else
                    CultureManager.ApplicationUICulture = New System.Globalization.CultureInfo("it-IT")
                    System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("it-IT")
                End If

                mLandadorApplication.SetHelpFile(.Language)
                ' setResourcesCulture reads the current thread's UI culture, so it comes after the
                ' new UI culture has been assigned.
                setResourcesCulture()
                ' Each image key is assigned the value it already has, so the image is applied
                ' again. DirectCast throws if a top-level item is not a ToolStripMenuItem.
                For Each item As ToolStripItem In mnuStrip.Items
                    For Each itemDD As ToolStripItem In DirectCast(item, ToolStripMenuItem).DropDownItems
                        MyImageList1.SetImageKeyTSI(itemDD,
                                                    MyImageList1.GetImageKeyTSI(itemDD))
                    Next
                Next
                For Each item As ToolStripItem In ts.Items
                    MyImageList1.SetImageKeyTSI(item,
                            MyImageList1.GetImageKeyTSI(item))
                Next
            End If
            addView()
            ' The EndsWith check stops repeated calls from appending the description a second
            ' time.
            If Not msAiutoAbout.Text.EndsWith(App.Descrizione + " ...") Then msAiutoAbout.Text += App.Descrizione + " ..."
            MyImageList1.SetImageKeyTSI(msAiutoAbout, "AppIcon")
            SetText()
            NI.Text = App.Descrizione
            msStrumentiInglese.Checked = .Language = Languages.Inglese
            msStrumentiItaliano.Checked = .Language = Languages.Italiano
        End With
        setGridCaptionName()
        loadMenuIcons(True)
        aggiornaMenu()

        AggiornaGrids(False)
        TV.ExpandAll()
        ' The old server control is kept until the new one is docked in tpStato, and only then is
        ' it removed and disposed. The new control is initialized only when a server configuration
        ' exists.
        Dim ctrl = mServerControl
        mServerControl = New OPCUA.Controls.ServerCtl
        Me.tpStato.Controls.Add(mServerControl)
        mServerControl.Dock = DockStyle.Fill
        If Not mLandadorApplication.ServerOPC.Configuration Is Nothing Then
            mServerControl.Initialize(mLandadorApplication.ServerOPC.Server, mLandadorApplication.ServerOPC.Configuration)
        End If
        If Not ctrl Is Nothing Then
            Me.tpStato.Controls.Remove(ctrl)
            ctrl.Dispose()
        End If
        msStrumentiConfigServer.Visible = True
        rendering()
    End Sub

    Private Sub setResourcesCulture()
        ' Only these three resource classes and the ModbusUI configuration get their culture
        ' updated here.
        Dim culture = Threading.Thread.CurrentThread.CurrentUICulture
        Risorse.TestiCommon.Culture = culture
        Risorse.TestiComuni.Culture = culture
        Risorse.OPCError.Culture = culture
        ModbusUIConfig.UpdateLanguage()
    End Sub

    Private Sub setGridCaptionName()
        With Me.grdVariabili
            .Cols(grdVariabiliCols.Address).Caption = TestiComuni.Indirizzo
            .Cols(grdVariabiliCols.DataTypeToString).Caption = TestiComuni.TipoDato
            .Cols(grdVariabiliCols.ValueToString).Caption = TestiComuni.Valore
            .Cols(grdVariabiliCols.NuovoValore).Caption = Risorse.TestiCommon.NuovoValore
            .Cols(grdVariabiliCols.Name).Caption = TestiComuni.Nome
            .Cols(grdVariabiliCols.Description).Caption = TestiComuni.Descrizione
            .Cols(grdVariabiliCols.IsWritable).Caption = Risorse.TestiLoc.Scrivibile
            .Cols(grdVariabiliCols.Length).Caption = Risorse.TestiCommon.Lunghezza
        End With
    End Sub

    ''' <summary>
    ''' The values are column indexes in grdVariabili. Bit gets no caption in setGridCaptionName.
    ''' </summary>
    Private Enum grdVariabiliCols
        Name = 0
        ValueToString = 1
        NuovoValore = 2
        Address = 3
        Bit = 4
        DataTypeToString = 5
        Length = 6
        IsWritable = 7
        Description = 8
    End Enum

    Private Sub addView()
        tsCmbView.Items.Clear()
        For Each v As ConstLocDS.ViewsRow In ModbusUIConfig.Config.Views
            tsCmbView.Items.Add(v.Nome)
        Next
        ' The combo index is the integer value of ctlMA.View, so this relies on the rows of
        ' Config.Views being in the same order as the ViewsEnum values.
        tsCmbView.SelectedIndex = CInt(ctlMA.View)
    End Sub

    Private Sub tsCmbView_SelectedIndexChanged(ByVal sender As System.Object,
                                               ByVal e As System.EventArgs) _
                                               Handles tsCmbView.SelectedIndexChanged
        ctlMA.View = CType(tsCmbView.SelectedIndex, ViewsEnum)
    End Sub


    Public Function GetTreeView() As TreeView Implements IModbusSlaveForm.GetTreeView
        Return Me.TV
    End Function

    Private Sub UpdateDateTimeFormat() Implements ILandadorFormMain.UpdateDateTimeFormat
        With Me.mLandadorApplication
            ' The logger and the server use the same millisecond format from the project options,
            ' while the settings keep only its index.
            .Logger.DateTimeFormat = .Progetto.OpzioniProgetto.DateTimeFormat.DateTimeMs
            .ServerOPC.Server.DateTimeFormat = .Progetto.OpzioniProgetto.DateTimeFormat.DateTimeMs
            .Setting.DateTimeFormat.Index = .Progetto.OpzioniProgetto.DateTimeFormat.Index
        End With
    End Sub

    ''' <summary>
    ''' Because this is an Async Sub, each Await hands control back to the message loop, so the form
    ''' keeps processing events while the server configuration loads.
    ''' </summary>
    Private Async Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        loadMenuIcons(False)
        init()
        rendering()
        msFileSep2.Visible = AssemblyVersion.ImportEnabled
        msFileImporta.Visible = AssemblyVersion.ImportEnabled
        msFileEsporta.Visible = AssemblyVersion.ImportEnabled
        With Me.mLandadorApplication.Setting
            FileRecenti = .FileRecenti
            msStrumentiAvvio.Checked = .Avviato
            msStrumentiExitWithNoClient.Checked = False
            ' If loading the last configuration is requested but the recent-file list is empty,
            ' both last-project loading and reduced start are switched off in the settings.
            If (.CaricaUltimaConf) Then
                If .FileRecenti.Count > 0 Then
                    mNomeFile = .FileRecenti.Item(0).ToString()
                Else
                    .CaricaUltimaConf = False
                    .AvviaRidotto = False
                End If
            End If
            msStrumentiUltimoProgetto.Checked = .CaricaUltimaConf
            msStrumentiRidotto.Checked = .AvviaRidotto
            msStrumentiTopMost.Checked = .TopMost
            TopMost = .TopMost
        End With
        With Me.mLandadorApplication
            Await .ServerOPC.LoadConfiguration(Me.mLandadorApplication.Logger, Me.mLandadorApplication.SettingUA)
            ' When the configuration is not valid, loading stops here: no tags are initialized, no
            ' window placement is restored and no project is opened.
            If Not (.ServerOPC.IsConfigurationOK) Then Exit Sub
            ' Reservation and firewall port settings are applied only when running with
            ' administrator rights.
            If Utils.UserUtils.IsAdministrator Then
                ServerConfigFunctions.UpdateReservation(Me.mLandadorApplication.Logger, Me.mLandadorApplication.SettingUA.ServerConfig)
                ServerConfigFunctions.SetFirewallAccessPorts(Me.mLandadorApplication.SettingUA.ServerConfig)

            End If

            If Await .ServerOPC.Initialize() Then
                Me.mServerControl.Initialize(.ServerOPC.Server, .ServerOPC.Configuration)
            End If
            .InitTags()
            If (.Setting.AvviaRidotto) Then
                ' Reduced start moves the window to -32000,-32000, off screen, and skips the saved
                ' window settings; mSettingsReaded is not set on this path.
                Me.Left = -32000
                Me.Top = -32000
                Me.WindowState = FormWindowState.Normal
            Else
                mSettingsReaded = True
                ' Any error while applying the saved window settings is swallowed, so loading
                ' continues with the project.
                Try
                    If Not .Setting.SettingsFinestra Is Nothing Then
                        Me.Impostazioni = .Setting.SettingsFinestra

                    Else
                        Me.StartPosition = FormStartPosition.WindowsDefaultLocation
                        Me.WindowState = FormWindowState.Normal
                    End If
                Catch ex As Exception

                End Try

            End If
        End With
        If Me.msStrumentiUltimoProgetto.Checked Then
            fileApri(Me.mNomeFile)
        Else
            fileNuovo()
        End If
        ' Auto-start happens only together with last-project loading, and it works by simulating a
        ' click on msStart.
        If Me.msStrumentiAvvio.Checked AndAlso Me.msStrumentiUltimoProgetto.Checked Then
            Me.msStart.PerformClick()
        End If
    End Sub

    Private Async Sub msAiuto_DropDownOpened(sender As Object, e As EventArgs) _
        Handles msAiuto.DropDownOpened
        ' License validity is checked again each time the Help menu opens.
        Await Me.mLandadorApplication.License.CheckIfLicenseIsValid
    End Sub

End Class
End Namespace
