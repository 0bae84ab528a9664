' Implements the registration dialog. It shows the installation code and lets the user copy it
' out, paste a registration code in, and register that code. On load it fills the codes from the
' licence object held by the owning application and immediately runs the registration handler. The
' handler then writes the points, the maximum version, the option states and a coloured status
' message, and saves both codes to the licence file. The two label lists are built in Load and
' indexed by the same counter of enabled options in both Load and the handler.
Imports Landador.Extensions

Namespace Finestre
Friend Class frmRegistrazione
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ' Costruttore
    Public Sub New(ByVal ma As LandadorApplication, ByVal isDeviceLicense As Boolean)
        ' The application is stored after InitializeComponent, so it is available by the time Load
        ' reads it.
        MyBase.New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Applicazione proprietaria e tipo di licenza.
        mLandadorApplication = ma
        mIsDeviceLicense = isDeviceLicense
    End Sub

#End Region

    ' Area variabili private
    Private mIsDeviceLicense As Boolean = False

    ' Applicazione proprietaria
    Private mLandadorApplication As LandadorApplication
    ''' <summary>
    ''' Description labels of the optional features. Load fills one entry for each enabled option,
    ''' in order, starting at index 0.
    ''' </summary>
    Private mLblDescOpzione As List(Of Label)
    ''' <summary>
    ''' Status labels paired with mLblDescOpzione by index. btnRegistra_Click writes Abilitato or
    ''' Disabilitato into them.
    ''' </summary>
    Private mLblOpzione As List(Of Label)

#Region " Metodi privati "
    Private Sub rendering()

        ' Owner is read without a check, so the form must be shown with an owner. The owner's
        ' colour is copied only when the owner does not use the default Control colour.
        If Not Owner.BackColor = SystemColors.Control Then
            BackColor = Owner.BackColor
        End If

    End Sub
#End Region

#Region " Form "

    Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = AssemblyVersion.Icon

        rendering()

        btnTipoLicenza.Visible = mLandadorApplication.IsHardwareLicense
        ' The lists must exist before the PerformClick below, because the click handler indexes
        ' mLblOpzione.
        mLblDescOpzione = Utils.ControlUtils.GetControlList(Of Label)(gbOpzioni, lblDescOpzione0)
        mLblOpzione = Utils.ControlUtils.GetControlList(Of Label)(gbOpzioni, lblOpzione0)

        ' Versione senza licenza (Simulatore)
        If AssemblyVersion.NoLicensePoint Then
            lblPuntiLicenza.Visible = False
            lblPuntiUtilizzati.Visible = False
            lblPunti.Visible = False
            lblPuntiApp.Visible = False
        Else
            ' The device labels take the exact bounds of the point labels, so they appear in the
            ' same place in the layout.
            If mIsDeviceLicense Then
                lblPuntiLicenza.Visible = False
                lblPuntiUtilizzati.Visible = False
                lblDispositiviLicenza.Visible = True
                lblDispositiviUtilizzati.Visible = True
                With lblPuntiLicenza
                    lblDispositiviLicenza.SetBounds(.Left, .Top, .Width, .Height)
                End With
                With lblPuntiUtilizzati
                    lblDispositiviUtilizzati.SetBounds(.Left, .Top, .Width, .Height)
                End With
            End If
        End If

        With mLandadorApplication.License.LSW
            Me.txtCodiceInstallazione.Text = .InstallationCode
            Me.txtCodiceRegistrazione.Text = .RegistrationCode
        End With

        lblPuntiApp.Text = mLandadorApplication.PuntiApp.ToString()

        lblVersioneApp.Text = Configurazione.App.VersioneMaggiore.ToString() & "." & _
                              Configurazione.App.VersioneMinore.ToString("00")

        mLandadorApplication.License.ShowNag = False

        ' This runs btnRegistra_Click on the stored registration code, so the status labels are
        ' filled when the dialog opens.
        btnRegistra.PerformClick()

        Dim i As Integer
        Dim contOpzioni As Integer = 0

        ' Enabled options are packed into consecutive label slots. For example, if only options 1
        ' and 3 are enabled, they fill slots 0 and 1.
        For i = 0 To 3
            If AssemblyVersion.OptionEnabled(i) Then
                mLblDescOpzione(contOpzioni).Text = AssemblyVersion.OptionName(i)
                mLblDescOpzione(contOpzioni).Visible = True
                mLblOpzione(contOpzioni).Visible = True
                contOpzioni += 1
            End If
        Next

        ' The form shrinks by option count. With 0 options it loses 72 pixels and the group is
        ' hidden. With 1 or 2 it loses 24 pixels. With 3 or 4 the size is unchanged.
        If contOpzioni = 0 Then
            gbOpzioni.Visible = False
            Me.Height -= 72
        Else
            If contOpzioni < 3 Then
                Me.Height -= 24
                gbOpzioni.Height -= 24
            End If
        End If

    End Sub

#End Region

#Region " Sub di  gestione eventi "

    Private Sub btnCopia_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnCopia.Click

        ' Copies the code so the user can send it out to obtain a registration code.
        System.Windows.Forms.Clipboard.SetDataObject(Me.txtCodiceInstallazione.Text)

    End Sub

    Private Sub btnAppuntiFrom_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles btnAppuntiFrom.Click

        Me.txtCodiceRegistrazione.Text = System.Windows.Forms.Clipboard.GetText

    End Sub

    ''' <summary>
    ''' ok decides the colour of the status message, blue when true and red when false. tmp collects
    ''' the message text.
    ''' </summary>
    Private Sub btnRegistra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegistra.Click
        Dim ok As Boolean = True
        Dim tmp As String = String.Empty

        ' Richiesta di registrazione
        With mLandadorApplication.License.LSW
            ' Richiesta di registrazione
            .Register(txtCodiceRegistrazione.Text)

            If .IsLicenced Then
                ' A value of 0 points is shown as the unlimited-points text rather than as the
                ' number 0.
                If .Punti = 0 Then
                    ' Versione limitata all'uso interno
                    Me.lblPunti.Text = Risorse.TestiCommon.PuntiIllimitati
                Else
                    Dim _temp As Integer = .Punti
                    Me.lblPunti.Text = _temp.ToString()
                End If

                Dim contOpzioni As Integer = 0
                Dim i As Integer
                ' This uses the same packing as Load, so slot contOpzioni matches the description
                ' written there for option i.
                For i = 0 To 3
                    If AssemblyVersion.OptionEnabled(i) Then
                        If .Options(i) Then
                            mLblOpzione(contOpzioni).Text = Risorse.TestiComuni.Abilitato
                        Else
                            mLblOpzione(contOpzioni).Text = Risorse.TestiComuni.Disabilitato
                        End If
                        contOpzioni += 1
                    End If
                Next i

                ' Lettura versione massima
                Me.lblVersioneMax.Text = .MajorVersionMax.ToString() & "." & .MinorVersionMax.ToString("00")

                If .LicenceType = Landador.LicenzaSW.LicenceTypeEnum.Corporate Then
                    tmp = Risorse.TestiCommon.LicenzaCorporate
                Else
                    tmp = Risorse.TestiCommon.Licenza
                End If

                ' Verifica in caso di licenza temporanea o vecchia licenza
                If .MajorVersionMax * 1000 + .MinorVersionMax < Configurazione.App.VersioneMaggiore * 1000 + Configurazione.App.VersioneMinore Then
                    tmp = Risorse.TestiCommon.RegistrazioneError3 & vbCrLf & Risorse.TestiCommon.strDemoMode
                    ok = False
                Else
                    tmp &= Risorse.TestiCommon.StrLic.FormatWith(.MajorVersionMax.ToString() & "." & .MinorVersionMax.ToString().PadLeft(2, CType("0", Char)))
                    If .LicenzaTemporanea Then
                        tmp &= vbCrLf
                        ' A positive hour count is shown with the singular or plural unit.
                        ' Otherwise the expiry date is shown instead.
                        If .OreFunzionamento > 0 Then
                            If .OreFunzionamento = 1 Then
                                tmp &= Risorse.TestiCommon.OreFunzionamento.FormatWith(.OreFunzionamento.ToString(), Risorse.TestiCommon.Ora)
                            Else
                                tmp &= Risorse.TestiCommon.OreFunzionamento.FormatWith(.OreFunzionamento.ToString(), Risorse.TestiCommon.Ore)
                            End If

                        Else
                            tmp &= Risorse.TestiCommon.ScadenzaLicenza & .Scadenza.ToLongDateString()
                            ' The comparison uses one day past Scadenza. So a deadline at midnight
                            ' of a given day keeps ok true for the whole of that day.
                            If Now > .Scadenza.AddDays(1) Then
                                ok = False
                            End If
                        End If
                    End If
                End If
            Else
                ok = False
                Me.lblPunti.Text = "***"
                Me.lblVersioneMax.Text = "**.**"

                Dim i As Integer
                ' All four status slots are reset, whatever options are enabled.
                For i = 0 To 3
                    mLblOpzione(i).Text = Risorse.TestiComuni.Disabilitato
                Next i

                tmp = Risorse.TestiCommon.RegistrazioneError & vbCrLf & Risorse.TestiCommon.strDemoMode
            End If
        End With

        ' The disabled check runs only when the licence is otherwise valid, so only one failure
        ' reason is added.
        If ok AndAlso mLandadorApplication.License.IsDisabled Then
            tmp &= vbCrLf & Risorse.TestiCommon.LicenzaDisabilitata
            ok = False
        End If

        Me.lblLicenceType.Text = tmp
        If ok Then
            lblLicenceType.ForeColor = Color.Blue
        Else
            lblLicenceType.ForeColor = Color.Red
        End If

        ' Modalita` Hardware: salvataggio del file .lic
        With mLandadorApplication.License.LicenseSetting
            .InstallationCode = mLandadorApplication.License.LSW.InstallationCode
            .RegistrationCode = mLandadorApplication.License.LSW.RegistrationCode

            Try
                .Save(Configurazione.App.FileLicenza)
            Catch ex As Exception
                mLandadorApplication.Logger.WriteException(ex.Message, True)
            End Try

        End With
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        With mLandadorApplication
            ' The help topic is HelpPrefix followed by the form's Tag, so Tag must be set.
            .HTMLHelp.VisualizzaTopic(.HelpPrefix & Me.Tag.ToString(), Nothing)
        End With
    End Sub

    ''' <summary>
    ''' This button is visible only for hardware licences.
    ''' </summary>
    Private Sub btnTipoLicenza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTipoLicenza.Click
        ' Chiusura programma in caso di licenza non rotta, ma non valida
        With mLandadorApplication.License
            .LicenseSetting.SoftwareLicense = False
            .LicenseSetting.Save(mLandadorApplication.FileLicenza)
            ' Setting DialogResult to Cancel closes the dialog when it is shown modally.
            Me.DialogResult = DialogResult.Cancel
        End With
    End Sub

    Private Sub txtCodiceRegistrazione_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodiceRegistrazione.Enter
        ' Selecting all the text on focus lets a pasted or typed code replace the previous one.
        CType(sender, TextBox).SelectAll()
    End Sub

#End Region

End Class
End Namespace
