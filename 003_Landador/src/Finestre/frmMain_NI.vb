' Main window logic for the tray icon, the recent-projects list and the File, Tools and Help
' menus. Recent projects live only as menu items whose text is a two-digit number, " - " and the
' path, so every reader strips the first five characters to get the path back. Minimizing hides
' the window, and the tray icon shows it again with the last non-minimized state. The first time
' it is shown from the tray, the saved window settings are applied. Menu handlers mostly toggle
' check marks or open dialogs that get the shared application object.
Imports Landador.Comunicazioni.ComunicazioneDati
Imports Landador.Comunicazioni.CommandLine
Imports Landador.DAQ
Imports Landador.Firebird
Imports Landador.ModbusUI
Imports Landador.ModbusSlaveUI
Imports Landador.ModbusSlaveUI.Plugin
Imports Landador.ModbusSlave
Imports Landador.OPCUA
Imports Landador.Update
Imports Landador.Utility
Imports System.IO
Imports C1.Win.C1FlexGrid

Namespace Finestre
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Implements IModbusSlaveForm


#Region "Campi"

    ''' <summary>
    ''' Ensures the saved window settings are applied only once, on the first show from the tray
    ''' icon.
    ''' </summary>
    Private mSettingsReaded As Boolean = False
    Private mStatoFinestra As FormWindowState = FormWindowState.Normal    'Metto uno stato predefinito per evitare che ci siano dei problemi in fase di prima inizializzazione

#End Region 'Campi


#Region "Controlli"

#End Region 'Controlli


#Region "Costruttore"

    ''' <summary>
    ''' The application object passed here is stored before any handler runs, and every menu and
    ''' tray handler below relies on it.
    ''' </summary>
    Public Sub New(ma As LandadorApplication)
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent
        mLandadorApplication = ma

    End Sub

#End Region 'Costruttore

    ''' <summary>
    ''' Exposes the form's log control through the IModbusSlaveForm interface.
    ''' </summary>
    Public Overloads ReadOnly Property LogControl As Landador.McLog.ILogControl Implements IModbusSlaveForm.LogControl
        Get
            Return ctlLogger
        End Get
    End Property

#Region "Ultimi progetti aperti"

    ''' <summary>
    ''' The "00" format plus " - " makes a five-character prefix, e.g. 3 and "a.prj" give "03 -
    ''' a.prj". That is why Substring(5) recovers the path.
    ''' </summary>
    Private Function getFileRecenteText(i As Integer, nomefile As String) As String
        Return i.ToString("00") & " - " & nomefile
    End Function

    ''' <summary>
    ''' The getter rebuilds the list from the menu texts in menu order. The setter only adds entries
    ''' and never clears existing ones.
    ''' </summary>
    Public Property FileRecenti As List(Of String)
        Get
            FileRecenti = New List(Of String)
            With msFileProgettiRecenti.DropDownItems
                Dim i As Integer

                For i = 0 To .Count - 1
                    FileRecenti.Add(.Item(i).Text.Substring(5))
                Next
            End With
        End Get
        Set(ByVal value As List(Of String))
            If value IsNot Nothing Then
                Dim i As Integer
                Dim nf As String
                Dim indice As Integer
                Dim menu As ToolStripMenuItem

                indice = 0
                With msFileProgettiRecenti.DropDownItems
                    For i = 0 To value.Count - 1
                        nf = value(i).ToString()
                        ' Empty paths and files that no longer exist are skipped without using up
                        ' a number, so { "a", "", "b" } with both files present becomes "01 - a"
                        ' and "02 - b".
                        If nf.Length > 0 AndAlso System.IO.File.Exists(nf) Then
                            menu = New ToolStripMenuItem
                            menu.Text = getFileRecenteText(indice + 1, nf)
                            AddHandler menu.Click, mEventHandlerFileRecenti
                            ' Inserting at the running index keeps the loaded entries in order and
                            ' ahead of any items already in the menu.
                            .Insert(indice, menu)
                            indice += 1
                        End If
                    Next
                End With
            End If
        End Set
    End Property

    ''' <summary>
    ''' Moves a just-opened file to the top, removes its older copy, renumbers the list and caps its
    ''' length.
    ''' </summary>
    Private Sub aggiornaFileRecenti(nomeFile As String)
        Dim i As Integer
        Dim menu As ToolStripMenuItem

        With msFileProgettiRecenti.DropDownItems
            menu = New ToolStripMenuItem()
            menu.Text = getFileRecenteText(1, nomeFile)
            AddHandler menu.Click, mEventHandlerFileRecenti
            'Inserisco il nuovo file
            .Insert(0, menu)

            'Eventualmente rimuovo il vecchio file
            For i = .Count - 1 To 1 Step -1
                ' After the insert at 0, the item now at index i was numbered i, so this matches
                ' the old entry for the same file. For example, with [01-a, 02-b], opening b gives
                ' [01-b, 01-a, 02-b]. At i=2 "02 - b" matches and is removed, and renumbering
                ' gives [01-b, 02-a].
                If .Item(i).Text = getFileRecenteText(i, nomeFile) Then
                    ' The handler is detached before the item is dropped so the removed item no
                    ' longer raises file-open clicks.
                    RemoveHandler .Item(i).Click, mEventHandlerFileRecenti
                    .RemoveAt(i)
                End If
            Next i

            'Rinumero i file
            For i = 1 To .Count - 1
                .Item(i).Text = getFileRecenteText(i + 1, .Item(i).Text.Substring(5))
            Next

            ' A new file can only grow the list by one, so checking for exactly 21 entries is
            ' enough to trim the entry at MAX_FILE_RECENTI.
            If .Count = 21 Then
                RemoveHandler .Item(MAX_FILE_RECENTI).Click, mEventHandlerFileRecenti
                .RemoveAt(MAX_FILE_RECENTI)
            End If
        End With
    End Sub

    Private Sub msFileRecentiClick(sender As Object, e As EventArgs)
        Dim nf As String

        ' Strips the five-character number prefix to get the full path back.
        nf = CType(sender, ToolStripMenuItem).Text.Substring(5)
        fileApri(nf)
    End Sub

#End Region 'Ultimi progetti aperti


#Region "Metodi NotifyIcon"

    ''' <summary>
    ''' Handles both Resize and Move so the normal-state bounds are always current. Windows parks
    ''' minimized windows at -32000, and that value is ignored so it is never stored as a position.
    ''' </summary>
    Private Sub dimensioni_Resize(sender As Object, e As EventArgs) Handles Me.Resize, Me.Move
        If Me.WindowState = FormWindowState.Normal Then
            If Me.Left <> -32000 Then
                mLeft = Me.Left
            End If
            If Me.Top <> -32000 Then
                mTop = Me.Top
            End If
            mWidth = Me.Width
            mHeight = Me.Height
        End If
        ' The early exit means mStatoFinestra keeps the last non-minimized state, which the tray
        ' show then restores.
        If Me.WindowState = FormWindowState.Minimized Then
            'Quando la finestra viene minimizzata spariscie
            Me.Hide()
            Exit Sub
        End If
        mStatoFinestra = Me.WindowState
    End Sub

    Private Sub cmNiNascondi_Click(sender As Object, e As EventArgs) Handles cmNiNascondi.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Shows either Hide or Show in the tray menu, depending on whether the window is visible.
    ''' </summary>
    Private Sub cmNI_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmNI.Opening
        cmNiNascondi.Visible = Me.Visible
        cmNiVisualizza.Visible = Not Me.Visible
    End Sub

    ''' <summary>
    ''' Tray double-click and the tray Show item share this path.
    ''' </summary>
    Private Sub NI_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NI.DoubleClick, cmNiVisualizza.Click
        If Not mSettingsReaded Then
            mSettingsReaded = True
            ' Any error while applying the saved settings is swallowed, and the window is shown
            ' anyway with whatever state is current.
            Try
                If mLandadorApplication.Setting.SettingsFinestra IsNot Nothing Then
                    Me.Impostazioni = mLandadorApplication.Setting.SettingsFinestra
                    mStatoFinestra = mLandadorApplication.Setting.SettingsFinestra.WindowState
                Else
                    Me.StartPosition = FormStartPosition.WindowsDefaultLocation
                    Me.WindowState = FormWindowState.Normal
                    mStatoFinestra = FormWindowState.Normal
                End If
            Catch ex As Exception
            End Try
        End If

        ' WindowState is set after Show so a window hidden while minimized comes back maximized or
        ' normal, not minimized.
        Me.Show()
        Me.WindowState = mStatoFinestra
    End Sub

#End Region 'Metodi NotifyIcon

#Region "Metodi menù"

    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' When the reduced-start option is checked, the window hides as soon as it first appears
        ' and stays only in the tray.
        If msStrumentiRidotto.Checked Then
            Me.Hide()
        End If
    End Sub

    Private Sub msAiutoGuida_Click(sender As Object, e As System.EventArgs) Handles msAiutoGuida.Click
        With mLandadorApplication
            .HTMLHelp.VisualizzaTopic(.HelpPrefix & "Default.htm", Nothing)
        End With
    End Sub

    ''' <summary>
    ''' A positive width widens the about box by that many pixels; zero or a negative value keeps
    ''' its default size.
    ''' </summary>
    Public Sub ShowAbout(Optional width As Integer = 0)
        Dim fa As New frmAbout
        If width > 0 Then
            With fa
                .Width = .Width + width
            End With
        End If
        fa.LogoImage = AssemblyVersion.LogoAbout
        fa.Web = "http://www.vendor.example"
        fa.Email = "info@vendor.example"
        fa.ApplicationName = Configurazione.App.Descrizione
        fa.Version = Configurazione.App.FullVersionFormatted
        fa.Company = "Sample Company S.r.l."
        fa.Copyright = "Copyright © 2002-" & My.Resources.AnnoGen & " Sample Company S.r.l."
        fa.ByLandador = False
        fa.FileInfo = mLandadorApplication.GetLicenseTermsFile()
        fa.ShowAbout(Me)
    End Sub

    Private Sub msAiutoRegistrazione_Click(sender As Object, e As System.EventArgs) Handles msAiutoRegistrazione.Click
        mLandadorApplication.License.ShowLicenceForm(Me)
    End Sub

    Private Sub msAiutoUpdate_Click(sender As System.Object, e As System.EventArgs) Handles msAiutoUpdate.Click
        CheckUpdate.ShowUpdateForm(39, Me)
    End Sub

    Public Sub ShowLogger()
        Me.TabControl.SelectedTab = tpLog
    End Sub


    Private Sub msStrumentiOpzioni_Click(sender As System.Object, e As System.EventArgs) Handles msStrumentiOpzioni.Click
        Dim fo As New frmOpzioni(mLandadorApplication)
        fo.ShowDialog(Me)
        ' ShowDialog does not dispose the form, so it is disposed explicitly after it closes.
        fo.Dispose()

        ' Applies any date and time format change made in the options dialog.
        Me.updateDateTimeFormat()
    End Sub

    Private Sub msStrumentiOpzioniDebug_Click(sender As System.Object, e As System.EventArgs) Handles msStrumentiOpzioniDebug.Click
        ' Settings are saved only when the debug dialog is confirmed with OK.
        If mLandadorApplication.Logger.ShowSettingForm(Me, mLandadorApplication.HTMLHelp, True, True, True, True, True, True, mLandadorApplication.HelpPrefix) = Windows.Forms.DialogResult.OK Then
            mLandadorApplication.Setting.Save()
        End If
    End Sub

    Private Sub msStrumentiConfigServer_Click(sender As System.Object, e As System.EventArgs) Handles msStrumentiConfigServer.Click
        Dim fco As New frmConfigServer(mLandadorApplication)
        fco.ShowDialog(Me)
        fco.Dispose()
    End Sub

    Private Sub msStrumentiAvvio_Click(sender As System.Object, e As System.EventArgs) Handles msStrumentiAvvio.Click
        ' Start-up loading needs the last project, so checking this also checks the last-project
        ' option.
        msStrumentiAvvio.Checked = Not msStrumentiAvvio.Checked
        If msStrumentiAvvio.Checked Then
            msStrumentiUltimoProgetto.Checked = True
        End If
    End Sub

    Private Sub msStrumentiUltimoProgetto_Click(sender As System.Object, e As System.EventArgs) Handles msStrumentiUltimoProgetto.Click
        msStrumentiUltimoProgetto.Checked = Not msStrumentiUltimoProgetto.Checked
        ' Unchecking the last-project option also clears the start-up option, keeping the two
        ' consistent.
        If Not msStrumentiUltimoProgetto.Checked Then
            msStrumentiAvvio.Checked = False
        End If
    End Sub

    Private Sub msStrumentiRidotto_Click(sender As System.Object, e As System.EventArgs) Handles msStrumentiRidotto.Click
        msStrumentiRidotto.Checked = Not msStrumentiRidotto.Checked
    End Sub

    Private Sub msStrumentiSimulation_Click(sender As System.Object, e As System.EventArgs) Handles msStrumentiSimulation.Click
        msStrumentiSimulation.Checked = Not msStrumentiSimulation.Checked
    End Sub

    Private Sub msStrumentiTopMost_Click(sender As System.Object, e As System.EventArgs) Handles msStrumentiTopMost.Click
        msStrumentiTopMost.Checked = Not Me.msStrumentiTopMost.Checked
        ' The window's top-most state follows the menu check mark.
        Me.TopMost = msStrumentiTopMost.Checked
    End Sub

    Private Sub msStrumentiLingua_Click(sender As System.Object, e As System.EventArgs) Handles msStrumentiItaliano.Click, msStrumentiInglese.Click
        ' The window settings are captured before the language switch and applied again after it,
        ' so the window keeps the settings it had before.
        Dim imp As ImpostazioniFinestra
        imp = Me.Impostazioni
        If sender Is msStrumentiItaliano Then
            setLanguage(Languages.Italiano)
        Else
            setLanguage(Languages.Inglese)
        End If
        Me.Impostazioni = imp
    End Sub

    ''' <summary>
    ''' The tray Exit item and the File Exit item both close the form the same way.
    ''' </summary>
    Private Sub msFileEsci_Click(sender As System.Object, e As System.EventArgs) Handles cmNiEsci.Click, msFileEsci.Click
        Me.Close()
    End Sub


    Private Sub msFileSalva_Click(sender As System.Object, e As System.EventArgs) Handles msFileSalva.Click
        fileSalva()
    End Sub

    Private Sub msFileSalvaConNome_Click(sender As System.Object, e As System.EventArgs) Handles msFileSalvaConNome.Click
        fileSalvaConNome()
    End Sub

    Private Sub msFileNuovo_Click(sender As System.Object, e As System.EventArgs) Handles msFileNuovo.Click
        fileNuovo()
    End Sub

#End Region 'Metodi menù

End Class
End Namespace
