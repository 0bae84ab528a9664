' Edits one user of the OPC UA server configuration, or creates a new one: either an internal user
' with name and password, or a Windows account picked from a list of local accounts. The
' constructors choose the user, and Load fills the account list and then calls toFrm to copy the
' user into the controls. Each edit calls modifica, which recomputes validity and updates the
' navigation bar buttons. applica writes the controls back into the user, adds a new user to the
' owner frmConfigServer and refreshes the owner's grids. Scrolling moves through
' mServerConfig.Users and applies any pending valid edits first.
Imports System
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Windows.Forms
Imports System.Data
Imports System.ComponentModel

Imports Landador.ModbusSlave
Imports Landador.Controlli
Imports Landador.Extensions
Imports Landador.OPCUA
Imports Landador.OPCUA.Server
Imports Landador.Security

Namespace Finestre

Friend Class frmUsers

#Region "Variabili private"
    ''' <summary>
    ''' These are shared, so the position where the last instance was closed is reused by the next
    ''' one opened in the same process. A value of -1 means no instance has been closed yet.
    ''' </summary>
    Private Shared mLeft As Integer = -1
    Private Shared mTop As Integer = -1

    Private mLandadorApplication As LandadorApplication
    Private mServerConfig As ServerConfig
    Private mUser As User
    Private mIsInternal As Boolean
    ''' <summary>
    ''' Holds the SidType of the chosen Windows account, or None for internal users. It is set by
    ''' toFrm and by the account list, and applica copies it into the user.
    ''' </summary>
    Private mSidType As SidType
    ''' <summary>
    ''' True while the user is not yet in the server list. applica clears it after the first add, so
    ''' later applies and scrolls do not add the user twice.
    ''' </summary>
    Private mNuova As Boolean
    ''' <summary>
    ''' mModificato marks unsaved edits. mIsOK stores the last validity result from modifica, and it
    ''' gates OK, scrolling and PageUp/PageDown.
    ''' </summary>
    Private mModificato As Boolean
    Private mIsOK As Boolean
    Private mEP As New ErrorProvider()
    ''' <summary>
    ''' Holds the last input control the user left, so focus can go back to it after a navigation
    ''' button takes focus.
    ''' </summary>
    Private mControlloPrec As Control

    ''' <summary>
    ''' modifica does nothing until Load sets this flag. Until then, TextChanged events raised while
    ''' controls are set up cannot change the state or the buttons.
    ''' </summary>
    Private mIsFormLoaded As Boolean
#End Region

#Region "Sub New, Load, Close"
    ''' <summary>
    ''' Opens an existing user for editing. Whether it is internal comes from the user itself.
    ''' </summary>
    Public Sub New(ma As LandadorApplication, user As User)

        ' Chiamata richiesta da Progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        mLandadorApplication = ma
        mServerConfig = mLandadorApplication.SettingUA.ServerConfig
        mUser = user
        mIsInternal = user.IsInternal
        mNuova = False

        posizionaFinestra()

    End Sub

    ''' <summary>
    ''' Opens a new, blank user. The caller decides whether it is internal or a Windows account.
    ''' </summary>
    Public Sub New(ma As LandadorApplication, isInternal As Boolean)

        ' Chiamata richiesta da Progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        mLandadorApplication = ma
        mServerConfig = mLandadorApplication.SettingUA.ServerConfig
        mUser = New User()
        mIsInternal = isInternal
        mNuova = True

        posizionaFinestra()

    End Sub

    Private Sub posizionaFinestra()
        ' Moves the window only after an earlier instance has recorded a position; otherwise the
        ' designer's start position applies.
        If mLeft <> -1 OrElse mTop <> -1 Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Left = mLeft
            Me.Top = mTop
        End If
    End Sub
#End Region

#Region "Handlers"
    Private Sub NavigationBar_ButtonHelpClick(sender As Object, e As EventArgs) Handles NavigationBar.ButtonHelpClick
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString(), Nothing)
    End Sub

    Private Sub NavigationBar_ButtonOkClick(sender As Object, e As EventArgs) Handles NavigationBar.ButtonOkClick
        ' OK saves only pending edits that passed validation. In every case the form then closes,
        ' so invalid edits are dropped.
        If mModificato AndAlso mIsOK Then
            applica()
        End If
        Close()
    End Sub

    Private Sub NavigationBar_ButtonApplyClick(sender As Object, e As EventArgs) Handles NavigationBar.ButtonApplyClick
        applica()
    End Sub

    Private Sub applica()
        With mUser
            ' Internal users keep their name and password with SidType None. Windows users take
            ' the account's SidType and caption, and their password is stored empty.
            If mIsInternal Then
                .SidType = SidType.None
                .Name = Me.txtNome.Text
                .Password = Me.txtPassword.Text
            Else
                .SidType = mSidType
                .Name = Me.txtNome.Text
                .Caption = Me.lblCaption.Text
                .Password = String.Empty
            End If
            .IsReadonly = Me.chkIsReadonly.Checked
            .Description = Me.txtDescrizione.Text
        End With
        ' The owner must be a frmConfigServer, otherwise DirectCast throws. A new user is added
        ' only once, and only here.
        If mNuova Then
            DirectCast(Me.Owner, frmConfigServer).AddUser(mUser)
            mNuova = False
        End If
        ' Clears the modified flag and recomputes validity before the owner grids are refreshed.
        modifica(False)
        With DirectCast(Me.Owner, frmConfigServer)
            .AggiornaGrids()
            .modificato(True)
        End With
    End Sub

    Private Sub init()
        NavigationBar.PerformScroll = New Landador.Controlli.NavigationBar.PerformScrollDelegate(AddressOf performScroll)
    End Sub

    Private Sub rendering()
        ' Takes on the owner's background only when the owner uses a colour other than the
        ' default.
        If Me.Owner.BackColor <> SystemColors.Control Then BackColor = Me.Owner.BackColor
    End Sub

    Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = AssemblyVersion.Icon
        init()
        rendering()
        getWindowsUsers()
        ' The account list sits over the caption label and is shown only while an account is being
        ' chosen.
        Me.cmbUsers.Top = Me.lblCaption.Top
        ' The flag must be set before toFrm, so that the modifica call at the end of toFrm updates
        ' validity and buttons.
        mIsFormLoaded = True
        toFrm()
        Me.txtNome.Select()
    End Sub

    Private Sub getWindowsUsers()
        ' Fills the list in three passes: local users get image 0, then aliases and well-known
        ' groups get image 1. Each item's Tag holds its Account, which is read back when an item
        ' is selected.
        Dim windowsUsers As ReadOnlyCollection(Of Account) = Account.GetLocalAccounts(Landador.Security.SidType.User)
        Dim acc As Account
        Dim item As ImageItem

        For Each acc In windowsUsers
            item = New ImageItem(acc.NTAccount.Value, 0, 0)
            item.Tag = acc
            Me.cmbUsers.Items.Add(item)
        Next

        windowsUsers = Account.GetLocalAccounts(Landador.Security.SidType.[Alias])
        For Each acc In windowsUsers
            item = New ImageItem(acc.NTAccount.Value, 1, 0)
            item.Tag = acc
            Me.cmbUsers.Items.Add(item)
        Next

        windowsUsers = Account.GetLocalAccounts(Landador.Security.SidType.WellKnownGroup)
        For Each acc In windowsUsers
            item = New ImageItem(acc.NTAccount.Value, 1, 0)
            item.Tag = acc
            Me.cmbUsers.Items.Add(item)
        Next

    End Sub

    Private Sub ctl_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtNome.Leave, txtPassword.Leave, txtDescrizione.Leave, chkIsReadonly.Leave
        mControlloPrec = sender
    End Sub

    ''' <summary>
    ''' Only the name and description boxes select all their text on entry.
    ''' </summary>
    Private Sub textbox_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txtNome.Enter, txtDescrizione.Enter
        selectText(sender)
    End Sub

    Private Sub frm_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        mLeft = Me.Left
        mTop = Me.Top
    End Sub

    Private Sub eventiValidating(sender As Object, e As EventArgs) Handles txtNome.TextChanged, txtPassword.TextChanged
        ' The sender is treated as a RegExTextBox2. Its own validity decides whether the error
        ' icon shows its message or is cleared.
        Dim ctl As Landador.Controlli.RegExTextBox2 = sender
        If ctl.IsValid Then
            mEP.SetError(ctl, String.Empty)
        Else
            mEP.SetError(ctl, ctl.GetErrorMessage())
        End If
        modifica(True)
    End Sub

#End Region

#Region "Funzioni private"
    Private Sub toFrm()
        ' The list starts hidden. It is shown only for a new Windows user or after the edit button
        ' is pressed.
        cmbUsers.Visible = False
        If mIsInternal Then
            Me.lblTipoUtente.Text = "OPC UA Server"
            Me.btnUserEdit.Visible = False
            Me.lblCaption.Visible = False
            Me.txtNome.Visible = True
            Me.txtPassword.Enabled = True
            Me.txtPassword.ZeroOrOne = False
        Else
            Me.lblTipoUtente.Text = "Windows"
            Me.btnUserEdit.Visible = True
            Me.lblCaption.Visible = True
            Me.txtNome.Visible = False
            ' Windows users have no password here, which matches applica storing an empty one.
            Me.txtPassword.Enabled = False
            Me.txtPassword.ZeroOrOne = True
        End If
        lblPassword.Enabled = txtPassword.Enabled
        If mNuova Then
            Me.txtNome.Text = String.Empty
            Me.txtPassword.Text = String.Empty
            Me.lblCaption.Text = String.Empty
            Me.chkIsReadonly.Checked = False
            Me.txtDescrizione.Text = String.Empty
            cmbUsers.Visible = Not (mIsInternal)
            mSidType = SidType.None
            If Not (mIsInternal) Then
                ' Opens the list at once, so a new Windows user starts by picking an account.
                cmbUsers.DroppedDown = True
            End If
        Else
            With mUser
                Me.txtNome.Text = .Name
                Me.lblCaption.Text = .Caption
                Me.txtPassword.Text = .Password
                Me.chkIsReadonly.Checked = .IsReadonly
                Me.txtDescrizione.Text = .Description
                mSidType = .SidType
            End With
        End If
        ' Loading values raises TextChanged, which marks the form as modified. This last call
        ' resets it to unmodified while keeping the fresh validity result.
        modifica(False)
    End Sub

    Private Sub controlChanged(sender As Object, e As EventArgs) Handles chkIsReadonly.CheckedChanged, txtDescrizione.TextChanged
        modifica(True)
    End Sub

    Private Sub modifica(ByVal modificato As Boolean)
        If mIsFormLoaded Then
            mModificato = modificato
            Dim isOK As Boolean
            ' An internal user needs a valid name and password. A Windows user only needs a
            ' non-empty caption.
            If mIsInternal Then
                isOK = txtNome.IsValid AndAlso txtPassword.IsValid
            Else
                isOK = lblCaption.Text.Length > 0
            End If
            ' Names must be unique across all users of any type. For example, a new user named
            ' "op" is rejected when any user "op" exists. A renamed user is accepted if no user
            ' has the new name or the match is itself. An unchanged name is not checked.
            Dim existing As User = getUser(Me.txtNome.Text)
            If mNuova Then
                isOK = isOK AndAlso existing Is Nothing
            Else
                If Me.txtNome.Text <> mUser.Name Then
                    isOK = isOK AndAlso (existing Is Nothing OrElse existing Is mUser)
                End If
            End If
            mIsOK = isOK
            ' Passes the current position and the count, so the navigation bar can enable its
            ' buttons to match validity and modified state.
            NavigationBar.UpdateNavButtons(Me.elementIndex, Me.elementsCount, isOK, modificato)
        End If
    End Sub

    ''' <summary>
    ''' Internal users (SidType None) match on name alone, while other types must match both name
    ''' and caption. The first match is returned, or Nothing if there is none.
    ''' </summary>
    Private Function getUser(userSidType As SidType, name As String, caption As String) As User
        Dim u As User
        For Each u In mServerConfig.Users
            If u.SidType = userSidType Then
                If userSidType = SidType.None Then
                    If u.Name = name Then
                        Return u
                    End If
                Else
                    If u.Name = name AndAlso u.Caption = caption Then
                        Return u
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function
    Private Function getUser(name As String) As User
        Dim u As User
        For Each u In mServerConfig.Users
            If u.Name = name Then
                Return u
            End If
        Next
        Return Nothing
    End Function

    Private Sub selectText(ByVal c As Object)
        ' Compares exact runtime types, so only those two classes get their text selected.
        If c IsNot Nothing AndAlso (c.GetType Is GetType(TextBox) OrElse c.GetType Is GetType(RegExTextBox2)) Then
            DirectCast(c, TextBox).SelectAll()
        End If
    End Sub

    Private ReadOnly Property elementsCount As Integer
        Get
            Return mServerConfig.Users.Count
        End Get
    End Property

    Private ReadOnly Property elementIndex As Integer
        Get
            ' Returns -1 while a new user has not yet been added to the list.
            Return mServerConfig.Users.IndexOf(mUser)
        End Get
    End Property

#End Region

#Region "Scroll"
    Private Sub btnFirst_Click(sender As Object, e As EventArgs) Handles NavigationBar.ButtonFirstClick
        doScroll(0)
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles NavigationBar.ButtonNextClick
        doScroll(elementIndex + 1)
    End Sub

    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles NavigationBar.ButtonPreviousClick
        doScroll(elementIndex - 1)
    End Sub

    Private Sub btnLast_Click(sender As Object, e As EventArgs) Handles NavigationBar.ButtonLastClick
        doScroll(Me.elementsCount - 1)
    End Sub

    Private Sub frm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If mIsOK Then
            If e.KeyCode = Keys.PageDown Then
                Dim index As Integer
                index = Me.elementIndex
                ' The keyboard path checks the bounds itself before scrolling one step.
                If index < Me.elementsCount - 1 Then
                    doScroll(index + 1)
                End If
            ElseIf e.KeyCode = Keys.PageUp Then
                Dim index As Integer
                index = Me.elementIndex
                If index > 0 Then
                    doScroll(index - 1)
                End If
            End If
        End If
    End Sub

    Private Sub doScroll(index As Integer)
        ' Saves pending valid edits before moving. When the current data is invalid, the index is
        ' ignored and the same user stays loaded.
        If mIsOK Then
            If mModificato Then applica()
            mUser = mServerConfig.Users(index)
            mIsInternal = mUser.IsInternal
            toFrm()
        End If
        ' After a navigation button click, focus goes back to the last input field. Otherwise
        ' focus is cleared and set again, which raises Enter so the newly loaded text is selected
        ' again.
        If ActiveControl.GetType Is GetType(Button) Then
            If mControlloPrec IsNot Nothing Then
                Me.ActiveControl = mControlloPrec
            End If
        Else
            Dim c As Control
            c = Me.ActiveControl
            Me.ActiveControl = Nothing
            Me.ActiveControl = c
        End If
    End Sub

    ''' <summary>
    ''' init installs this method as the bar's scroll delegate. It maps each scroll type to the same
    ''' target index that the button handlers use.
    ''' </summary>
    Private Sub performScroll(type As Landador.Controlli.NavigationBar.PerformScrollType)
        Select Case type
            Case Controlli.NavigationBar.PerformScrollType.First
                doScroll(0)
            Case Controlli.NavigationBar.PerformScrollType.Next
                doScroll(Me.elementIndex + 1)
            Case Controlli.NavigationBar.PerformScrollType.Previous
                doScroll(Me.elementIndex - 1)
            Case Controlli.NavigationBar.PerformScrollType.Last
                doScroll(Me.elementsCount - 1)
        End Select
    End Sub
#End Region

#Region "Visualizzazione oggetti aggiuntivi"


    Private Sub btnUserEdit_Click(sender As Object, e As EventArgs) Handles btnUserEdit.Click
        Me.cmbUsers.Visible = True
        ' Preselects the account whose caption matches the current one. Setting SelectedItem
        ' raises SelectedIndexChanged when the index changes, which copies the account back and
        ' hides the list again.
        If lblCaption.Text.IsNotEmptyOrWhiteSpace Then
            For Each ii As ImageItem In Me.cmbUsers.Items
                If CType(ii.Tag, Account).Caption = lblCaption.Text Then
                    cmbUsers.DroppedDown = True
                    cmbUsers.SelectedItem = ii
                End If
            Next
        End If

    End Sub

    Private Sub cmbUsers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbUsers.SelectedIndexChanged
        ' Copies the SidType, name and caption from the Account kept in the item's Tag. It then
        ' hides the list and marks the form modified, so the caption rule is checked again.
        Dim a As Account = CType(DirectCast(Me.cmbUsers.SelectedItem, ImageItem).Tag, Account)
        mSidType = a.SidType
        Me.txtNome.Text = a.Name
        Me.lblCaption.Text = a.Caption
        a = Nothing
        cmbUsers.Visible = False
        modifica(True)
    End Sub

#End Region

End Class
End Namespace
