' Options dialog for editing the project's date-time format. On load it fills the combo with the
' configured formats and selects the project's current index. A user change marks the dialog as
' modified and enables Apply. Apply, or OK after a change, writes the selected index back to the
' project options and flags the application as modified.
Namespace Finestre
Friend Class frmOpzioni
    Dim mIsOK As Boolean
    Private mModificato As Boolean
    Private mLandadorApplication As LandadorApplication

    Private mEP As New ErrorProvider()
    '--------------------------------------- 
    Public Sub New(ByVal ma As LandadorApplication)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        mLandadorApplication = ma
    End Sub

    '--------------------------------------- 
    Private Sub btnApplica_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles NavigationBar.ButtonApplyClick
        With mLandadorApplication.Progetto.OpzioniProgetto
        End With
        ' This handler and NavigationBar_ButtonApplyClick are both wired to ButtonApplyClick, so
        ' each Apply click runs both.
        modificato(False)
        mLandadorApplication.Modificato = True
    End Sub


    '--------------------------------------- 
    Private Sub NavigationBar_ButtonHelpClick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles NavigationBar.ButtonHelpClick
        With mLandadorApplication
            ' The help topic is the application's prefix joined with this form's Tag, so Tag must
            ' be set before Help is pressed.
            .HTMLHelp.VisualizzaTopic(.HelpPrefix + Tag.ToString, Nothing)
        End With
    End Sub


    '--------------------------------------- 
    Private Sub NavigationBar_ButtonOkClick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles NavigationBar.ButtonOkClick
        ' OK writes back only after a change; mIsOK is always True here, so in practice only
        ' mModificato decides.
        If mModificato AndAlso mIsOK Then applica()
        Close()
    End Sub

    '--------------------------------------- 
    Private Sub NavigationBar_ButtonApplyClick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles NavigationBar.ButtonApplyClick
        applica()
    End Sub

    '--------------------------------------- 
    Private Sub applica()
        fromForm()
        mLandadorApplication.Modificato = True
    End Sub

    '--------------------------------------- 
    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        rendering()
        Me.AcceptButton = Me.NavigationBar.btnOK
        Me.CancelButton = Me.NavigationBar.btnCancel

        ' The combo must be filled before toForm sets SelectedIndex, because an index past the
        ' item count would throw.
        Landador.Utils.ControlUtils.SetDataSourceCombo(Me.cmbDateTimeFormatIndex, mLandadorApplication.Config.Constants.DateTimeFormats)

        toForm()
    End Sub

    '---------------------------------------
    Private Sub rendering()
        Me.Icon = AssemblyVersion.Icon

        ' This assumes the dialog is shown with an owner; without one, Owner is Nothing and this
        ' line fails.
        If Me.Owner.BackColor <> SystemColors.Control Then
            Me.BackColor = Me.Owner.BackColor
        End If

    End Sub

    '--------------------------------------- 
    Private Sub toForm()
        With mLandadorApplication.Progetto.OpzioniProgetto
            Me.cmbDateTimeFormatIndex.SelectedIndex = .DateTimeFormat.Index
        End With

        ' Setting SelectedIndex above raises SelectedIndexChanged, which marks the form as
        ' modified, so this resets the flag after loading.
        modificato(False)
    End Sub

    '--------------------------------------- 
    Private Sub fromForm()
        mLandadorApplication.Progetto.OpzioniProgetto.DateTimeFormat.Index = Me.cmbDateTimeFormatIndex.SelectedIndex
        modificato(False)
    End Sub


    'gestione modifiche controlli
    Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDateTimeFormatIndex.SelectedIndexChanged
        ' Only text boxes of this type get error-provider feedback; for the combo, the handler
        ' just marks the form as modified.
        If TypeOf sender Is Landador.Controlli.RegExTextBox2 Then
            Dim txt As Landador.Controlli.RegExTextBox2 = CType(sender, Landador.Controlli.RegExTextBox2)
            If txt.IsValid Then
                mEP.SetError(txt, String.Empty)
            Else
                mEP.SetError(txt, txt.GetErrorMessage)
            End If
        End If

        modificato(True)
    End Sub

    '--------------------------------------- 
    Private Sub modificato(ByVal val As Boolean)
        mModificato = val
        Dim isOK As Boolean = True
        mIsOK = isOK
        NavigationBar.btnOK.Enabled = isOK
        ' OK stays enabled; Apply follows val, so it is on after a change and off after loading or
        ' applying.
        NavigationBar.btnApply.Enabled = If(Not isOK, False, val)
    End Sub

End Class
End Namespace
