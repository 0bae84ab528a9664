' Shows a read-only license summary dialog: licensed user, points, maximum version and option
' states, beside the application's own points and version. The Load handler hides and shrinks the
' sections that do not apply, then fills values from the license or masks them when unlicensed.
' The button switches the stored setting to a software license, saves it and closes the dialog
' with Cancel.
Imports Landador.Utils

Namespace Finestre
Friend Class frmRegMx
    Private mIsDeviceLicense As Boolean = False
    Private mLandadorApplication As LandadorApplication
    Private mLblDescOpzione As List(Of Label)
    Private mLblOpzione As List(Of Label)

    Public Sub New(ByVal ma As LandadorApplication, ByVal isDeviceLicense As Boolean)
        InitializeComponent()
        mLandadorApplication = ma
        mIsDeviceLicense = isDeviceLicense
    End Sub

    ''' <summary>
    ''' Reads Me.Owner, so the form must be shown with an owner; the owner's background is copied
    ''' only when it differs from the system control color.
    ''' </summary>
    Private Sub rendering()
        If Not (Me.Owner.BackColor = SystemColors.Control) Then
            Me.BackColor = Me.Owner.BackColor
        End If
    End Sub

    Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = Landador.AssemblyVersion.Icon
        rendering()

        btnTipoLicenza.Visible = mLandadorApplication.IsSoftwareLicense
        mLblDescOpzione = ControlUtils.GetControlList(Of Label)(gbOpzioni, lblDescOpzione0)
        mLblOpzione = ControlUtils.GetControlList(Of Label)(gbOpzioni, lblOpzione0)

        If AssemblyVersion.NoLicensePoint Then
            pnlPunti.Visible = False
            Me.Height -= pnlPunti.Height
        End If

        ' For a device license, the device labels take the exact position of the hidden points
        ' labels.
        If mIsDeviceLicense Then
            lblPuntiLicenza.Visible = False
            lblPuntiUtilizzati.Visible = False
            lblDispositiviLicenza.visible = True
            lblDispositiviUtilizzati.visible = True

            With lblPuntiLicenza
                lblDispositiviLicenza.setBounds(.left, .top, .width, .height)
            end with

            With lblPuntiUtilizzati
                lblDispositiviUtilizzati.setBounds(.left, .top, .width, .height)
            end with

        end if


        ' iii counts enabled options, packing them into the first label rows. With options 0 and 2
        ' enabled, rows 0 and 1 are used, iii = 2, and the form shrinks by (4 - 2) * 24 = 48.
        Dim i As Int32
        Dim iii As Int32 = 0

        For i = 0 To 3
            If AssemblyVersion.OptionEnabled(i) Then
                mLblDescOpzione(iii).Text = AssemblyVersion.OptionName(i)

                mLblDescOpzione(iii).Visible = True
                mLblOpzione(iii).Visible = True
                iii += 1
            End If
        Next
        Me.Height -= (4 - iii) * (24)

        pnlOpzioni.Height -= (4 - iii) * (24)
        ' With no option enabled, the whole panel is hidden and a further 24 pixels are removed.
        If iii = 0 Then
            pnlOpzioni.Visible = False
            Me.Height -= (24)
        End If

        With mLandadorApplication.License.LicMx
            If .IsLicenced Then
                lblUser.Text = .User

                ' A point count of zero is shown as unlimited.
                If .Punti = 0 Then
                    lblPunti.Text = Risorse.TestiCommon.PuntiIllimitati
                Else
                    lblPunti.Text = .Punti.ToString()
                End If

                ' The minor version is padded to two digits, so 3 and 5 display as "3.05".
                lblVersioneMax.Text = .MajorVersionMax.ToString() & "." & .MinorVersionMax.ToString("00")

                ' c advances exactly like iii did, so each option's state lands in the row that
                ' shows its name.
                Dim c As Int32 = 0
                For i = 0 To 3
                    If AssemblyVersion.OptionEnabled(i) Then
                        If .Options(i) Then
                            mLblOpzione(c).Text = Risorse.TestiComuni.Abilitato
                        Else
                            mLblOpzione(c).Text = Risorse.TestiComuni.Disabilitato
                        End If
                        c += 1
                    End If
                Next

            Else
                lblPunti.Text = "***"
                lblUser.Text = "************"
                lblVersioneMax.Text = "**.**"
                ' All four rows are set, including the hidden ones.
                For i = 0 To 3
                    mLblOpzione(i).Text = Risorse.TestiComuni.Disabilitato
                Next
            End If
        End With

        lblPuntiApp.Text = mLandadorApplication.PuntiApp().ToString
        lblVersioneApp.Text = Configurazione.App.VersioneMaggiore.ToString & "." & Configurazione.App.VersioneMinore.ToString("00")

        ' Runs after the fill so a disabled license replaces the user name with a red notice.
        With mLandadorApplication.License.LicMx
            If .IsLicenced Then
                If mLandadorApplication.License.IsDisabled Then
                    lblUser.Text = Risorse.TestiCommon.LicenzaDisabilitata
                    lblUser.ForeColor = System.Drawing.Color.Red
                End If
            End If
        End With


    End Sub

    ''' <summary>
    ''' Saves the choice to the license file and returns Cancel.
    ''' </summary>
    Private Sub btnTipoLicenza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTipoLicenza.Click
        With mLandadorApplication.License.LicenseSetting
            .SoftwareLicense = True
            .Save(Configurazione.App.FileLicenza)
        End With
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
