' Provides the dialog for creating or editing one Modbus variable inside a memory area, and for
' browsing the area's other variables without closing it. Passing Nothing as the variable puts the
' form in insert mode: `cancella` fills in defaults, while `toFrm` loads an existing variable.
' Every edit goes through `modifica`, which checks the name and updates the navigation buttons.
' `applica` writes the controls back into the `Variable`, or appends a new one to the area. While
' the driver is running, only the description and the simulation settings are written. Navigation
' and duplication first apply pending changes, then reload the form from another variable. The
' window position is kept in shared fields, so each new instance reopens where the last one was
' closed.
Imports Landador.RegularExpressions
Imports System.ComponentModel
Imports Landador.Modbus
Imports Landador.Risorse
Imports Landador.Utils
Imports Landador.ModbusUI
Imports Landador.Risorse.TestiCommon
Imports Landador.Controlli
Imports Landador.Extensions

Namespace Finestre

Friend Class frmVariabili
    Private mLandadorApplication As LandadorApplication             'Riferimento all'applicazione
    Private mMemoryArea As MemoryArea                           'MemoryArea relativa all'elenco delle variabili
    Private mVariabile As Variable                             'Variabile da editare
    Private mNodoMemoryArea As NodoMemoryArea                   'Nodo interessato
    Private mNuova As Boolean                                   'Flag che indica se è un inserimento nuovo o una modifica

    Private mArea As DataModel                              'Tipo memoria
    ''' <summary>
    ''' Data type currently chosen in `cmbTipoDati`, refreshed by
    ''' `cmbTipoDati_SelectedIndexChanged`; `checkBit` and `getNewClass` read it.
    ''' </summary>
    Private mTipoDato As ModbusSlaveDataType
    Private ValAmmessi As String = TestiCommon.ValoriAmmessi

    'Area di stato del modulo
    Private mModificato As Boolean                              'Flag che indica se il form è stato modificato dall'utente
    ''' <summary>
    ''' Result of the last name check in `modifica`; OK, page keys and `doScroll` act only while it
    ''' is True.
    ''' </summary>
    Private mIsOK As Boolean
    Private mEP As New ErrorProvider
    ''' <summary>
    ''' Last edit control left by the user; `doScroll` gives focus back to it when focus has moved
    ''' onto a button.
    ''' </summary>
    Private mControlloPrec As Control
    ''' <summary>
    ''' ID/name table bound to `cmbTipoDati`; `addDatatype` fills it with the types allowed in this
    ''' area.
    ''' </summary>
    Private mTabellaTipi As New TabDS.ID_NomeDataTable
    ''' <summary>
    ''' Stays False until the constructor finishes, so change events raised by `InitializeComponent`
    ''' do not reach `modifica`.
    ''' </summary>
    Private mEndInit As Boolean
    ''' <summary>
    ''' -1 means no instance has been closed yet, so the designer's start position is kept.
    ''' </summary>
    Private Shared mLeft As Integer = -1
    Private Shared mTop As Integer = -1

    ''' <summary>
    ''' A Nothing `var` selects insert mode. `nodoMemoryArea` must not be Nothing, because its
    ''' `MemoryArea` is read at once.
    ''' </summary>
    Public Sub New(ByVal ma As LandadorApplication, ByVal nodoMemoryArea As NodoMemoryArea, ByVal var As Variable)


        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        mLandadorApplication = ma
        mNuova = var Is Nothing
        mNodoMemoryArea = nodoMemoryArea
        mMemoryArea = mNodoMemoryArea.MemoryArea
        mArea = mMemoryArea.Type
        If mNuova Then
            mVariabile = Nothing
        Else
            mVariabile = var
        End If
        posizionaFinestra()
        mEndInit = True

    End Sub

    Public Sub New(ByVal ma As LandadorApplication, ByVal nodoMemoryArea As NodoMemoryArea)
        Me.New(ma, nodoMemoryArea, Nothing)
    End Sub

    'metodo che riposiziona la finestra nelle ultime coordinate salvate
    Private Sub posizionaFinestra()
        ' `frm_Closing` always saves both values together, so after the first close both differ
        ' from -1.
        If mLeft <> -1 OrElse mTop <> -1 Then
            StartPosition = FormStartPosition.Manual
            Left = mLeft
            Top = mTop
        End If
    End Sub

#Region "Eventi form"

    Private Sub NavigationBar_ButtonHelpClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonHelpClick
        ' The form's `Tag` is the help topic, so it must be set before Help is pressed.
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Tag.ToString, Nothing)
    End Sub

    Private Sub NavigationBar_ButtonOkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonOkClick
        ' OK saves only pending changes with a valid name; in any other case the form closes
        ' without writing anything.
        If mModificato AndAlso mIsOK Then
            'Applicazione modifiche
            applica()
        End If
        Close()
    End Sub

    Private Sub NavigationBar_ButtonApplyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonApplyClick
        applica()
    End Sub

    ''' <summary>
    ''' Writes the form into the model. While the driver runs, only the runtime fields are applied.
    ''' Otherwise a new variable is built and appended, or the existing one gets every field.
    ''' </summary>
    Private Sub applica()
        If mLandadorApplication.DriverAvviato Then
            applicaDriverAvviato()
        Else
            If mNuova Then
                mVariabile = getNewClass()
                mMemoryArea.Variables.Add(mVariabile)
                ' From here on the same object is edited, `elementIndex` finds it, and duplication
                ' can be enabled.
                mNuova = False
            Else
                If txtNome.Text <> mVariabile.Name Then
                    mVariabile.Name = txtNome.Text
                End If
                With mVariabile
                    .AddressBase1 = Decimal.ToUInt16(txtIndirizzo.Value)
                    .DataType = DirectCast(cmbTipoDati.SelectedValue, ModbusSlaveDataType)
                    .Bit = cmbBit.SelectedIndex
                    .Length = Decimal.ToInt32(txtLunghezza.Value)
                    .IsWritable = chkWritable.Checked
                    ' Description and simulation fields are written by the same routine used while
                    ' the driver runs.
                    applicaDriverAvviato()
                End With
            End If
        End If

        ' Clears the modified flag and re-checks the name against the now current variable.
        modifica(False)
        mLandadorApplication.Modificato = True
    End Sub

    Private Sub init()
        NavigationBar.PerformScroll = New NavigationBar.PerformScrollDelegate(AddressOf performScroll)
        With txtStep
            ' Step must be positive: 0.0001 up to 1000. Min and max share the range -1000 to 1000.
            .Minimum = CDec(0.0001)
            .Maximum = CDec(1000)
        End With
        With txtMin
            .Minimum = CDec(-1000)
            .Maximum = CDec(1000)
        End With
        With txtMax
            .Minimum = CDec(-1000)
            .Maximum = CDec(1000)
        End With
    End Sub

    Private Sub rendering()
        ' Needs an `Owner`; its background color is copied only when it differs from the default
        ' control color.
        If Owner.BackColor <> SystemColors.Control Then BackColor = Owner.BackColor
    End Sub

    Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Icon = AssemblyVersion.Icon
        '1 Init e rendering
        init()
        rendering()

        '2 Inserimento tipodati
        ControlUtils.SetDataSourceCombo(cmbTipoDati, mTabellaTipi)
        ' Runs before `cancella`/`toFrm`, so the combo already holds the values they select.
        addDatatype()
      

        '4 Inserimento costanti
        ControlUtils.LoadComboBox(cmbSimulazione, mLandadorApplication.Config.ConstantsLoc.SimulationType)


        If mNuova Then
            'Caricamento valori iniziali della maschera
            cancella()
        Else
            'Visualizzazione valori correnti nella maschera
            toFrm()
        End If
        txtNome.Focus()

        ' With the driver running, the fields that define the variable's layout are locked. Only
        ' the description and simulation remain editable, matching `applicaDriverAvviato`.
        If mLandadorApplication.DriverAvviato Then
            txtNome.Enabled = False
            txtIndirizzo.Enabled = False
            cmbTipoDati.Enabled = False
            cmbBit.Enabled = False
            txtLunghezza.Enabled = False
            chkWritable.Enabled = False
        End If
    End Sub


    Private Sub addDatatype()
        ' Takes the data types of the Custom PLC definition, keeping only those of this memory
        ' area's type and skipping IDs already in the table.
        For Each tipo As Landador.ModbusUI.Risorse.DefinitionDS.TipoDatiRow In ModbusUIConfig.Config.TipoDatiFindByIDTipoPLC(ModbusUILib.DriverPLC.Custom)
            'Aggiunta solo dei modbusSlave per una determinata area
            If CType(tipo.IDArea, DataModel) = mMemoryArea.Type AndAlso mTabellaTipi.FindByID(tipo.IDTipoDati) Is Nothing Then
                'il tipo dato è associabile, lo inserisco
                mTabellaTipi.AddID_NomeRow(tipo.IDTipoDati, tipo.ElencoTipoDatiRow.Nome)
            End If
        Next

        'Forzatura lato primo valore
        cmbTipoDati.SelectedIndex = 0
        ' Called directly so the address range and the bit/length controls are set up even when
        ' setting the index raises no change event.
        cmbTipoDati_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub cmbTipoDati_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTipoDati.SelectedIndexChanged
        ' An empty combo leaves the previous type and the address limits untouched.
        If cmbTipoDati.SelectedValue Is Nothing Then Exit Sub
        mTipoDato = DirectCast(cmbTipoDati.SelectedValue, ModbusSlaveDataType)

        Dim numElem As Integer = 1
        Try
            ' If the type has no definition row, the lookup fails and the element count stays 1.
            numElem = ModbusUIConfig.Config.Definition.ElencoTipoDati.FindByID(mTipoDato).NumElem
        Catch ex As Exception

        End Try

        ' Upper bound for the base-1 start address, derived from the area length and the element
        ' count of the type. For example, an area of length 100 with a two-element type gives 100
        ' + 1 - 2 = 99.
        Dim MaxRegister As Integer = mMemoryArea.Length + 1 - numElem

        txtIndirizzo.Minimum = CDec(1)
        txtIndirizzo.Maximum = CDec(MaxRegister)

        'checkLunghezza
        checkBit()
        ' Types from `StringLeft2` onward in enum order have an editable length. All others are
        ' forced to length 1.
        Dim enab As Boolean = mTipoDato >= ModbusSlaveDataType.StringLeft2
        txtLunghezza.Enabled = enab
        If Not enab Then
            txtLunghezza.Value = CDec(1)
        End If
        'checkindirizzo
        TT.SetToolTip(txtIndirizzo, ValAmmessi & "1-" & MaxRegister)
    End Sub

    ''' <summary>
    ''' Clamps before assigning, because `NumericUpDown.Value` throws outside Minimum..Maximum. For
    ''' example, 300 with Maximum 255 becomes 255.
    ''' </summary>
    Private Sub setUpDownValue(ByVal ud As NumericUpDown, ByVal value As Integer)
        Dim val As Decimal = CDec(value)
        If value < ud.Minimum Then val = ud.Minimum
        If value > ud.Maximum Then val = ud.Maximum
        ud.Value = val
    End Sub

    ''' <summary>
    ''' The bit selector appears only in register areas, for `B_2` and `StringLeft2`. For
    ''' `StringLeft2` it is fixed at index 0 and disabled.
    ''' </summary>
    Private Sub checkBit()
        cmbBit.Enabled = True
        If mMemoryArea.IsRegisterArea Then
            'è un'area registro
            If mTipoDato = ModbusSlaveDataType.B_2 Then
                cmbBit.Visible = True
                If cmbBit.SelectedIndex = -1 Then cmbBit.SelectedIndex = 0 'caso serve solo per le prime volte, dopo non entra mai più
            ElseIf mTipoDato = ModbusSlaveDataType.StringLeft2 Then
                cmbBit.Visible = True
                cmbBit.Enabled = False
                cmbBit.SelectedIndex = 0
            Else
                cmbBit.Visible = False
            End If
        Else
            '----> è un area flag
            cmbBit.Visible = False
        End If
        ' The label follows the combo's visibility.
        lblBit.Visible = cmbBit.Visible
    End Sub

    Private Sub ctl_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNome.Leave, txtIndirizzo.Leave, cmbBit.Leave, cmbTipoDati.Leave, txtDescrizione.Leave
        ' Remembers the control for focus restoring in `doScroll`.
        mControlloPrec = CType(sender, Control)
    End Sub

    Private Sub textbox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNome.Enter, txtDescrizione.Enter
        DirectCast(sender, TextBox).SelectAll()
    End Sub

    ''' <summary>
    ''' Clones the current variable into the next free slot with a unique name, then shows the
    ''' clone. The button is enabled only for an existing, unmodified, valid variable while the
    ''' driver is stopped, so `mVariabile` is set here.
    ''' </summary>
    Private Sub btnDuplica_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDuplica.Click
        Dim newVar As New Variable
        'inserisco i dati
        With newVar
            .DataType = mVariabile.DataType
            .Description = mVariabile.Description
            .MemoryArea = mMemoryArea
            .AddressBase1 = mVariabile.AddressBase1
            .Bit = mVariabile.Bit
            .Length = mVariabile.Length
            .IsWritable = mVariabile.IsWritable
            .Simulation = mVariabile.Simulation
            .SimulationStep = mVariabile.SimulationStep
            .SimulationMin = mVariabile.SimulationMin
            .SimulationMax = mVariabile.SimulationMax
            .Name = mMemoryArea.GetUniqueVarName(mVariabile.Name)

            'gestione indirizzo bit (flag e registro non bit di 16)
            If .IsBit Then
                ' Bits advance one at a time and wrap into the next address. For example, address
                ' 10 bit 15 becomes address 11 bit 0, and bit 3 becomes bit 4.
                If .Bit = 15 Then
                    .Bit = 0
                    .AddressBase1 += 1
                Else
                    .Bit += 1
                End If
            Else
                ' Other types move past their own elements. For example, address 10 with 2
                ' elements becomes 12.
                .AddressBase1 += CUShort(mVariabile.NumElements)
            End If
        End With
        'aggiungo a memory area
        mMemoryArea.Variables.Add(newVar)
        mVariabile = newVar
        ' `mIsOK` is True and nothing is modified here, so `doScroll` just loads the clone, which
        ' is the last item in the list.
        doScroll(mMemoryArea.Variables.Count - 1)
        modMain.LandadorApplication.FormMain.AggiornaGrids(False)
        txtNome.Focus()
        mLandadorApplication.Modificato = True
    End Sub

    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Read back by `posizionaFinestra` in the next instance.
        mLeft = Left
        mTop = Top
    End Sub

    ''' <summary>
    ''' Only the name box is checked. Its error is shown through the error provider, then the form
    ''' is marked modified.
    ''' </summary>
    Private Sub eventiValidating(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNome.TextChanged
        Dim tb As RegExTextBox2 = DirectCast(sender, RegExTextBox2)
        If tb.IsValid Then
            mEP.SetError(tb, String.Empty)
        Else
            mEP.SetError(tb, tb.GetErrorMessage)
        End If
        modifica(True)
    End Sub

    ''' <summary>
    ''' Defaults for a new variable: address 1, writable, first simulation entry, range 0-100, step
    ''' 1.
    ''' </summary>
    Private Sub cancella()
        txtNome.Text = String.Empty
        txtDescrizione.Text = String.Empty
        txtIndirizzo.Value = CDec(1)


        '---> cerca il primo elemento della combo  (non è detto che il primo elemento sia associato 
        '     ad un valore 0 per l'enumeratore)
        cmbTipoDati.SelectedValue = ModbusSlaveDataType.B_1
        chkWritable.Checked = True
        cmbSimulazione.SelectedIndex = 0
        txtMin.Value = CDec(0)
        txtMax.Value = CDec(100)
        txtStep.Value = CDec(1)
    End Sub

    ''' <summary>
    ''' Writes the fields that may change while the driver runs. It needs `mVariabile` set. The
    ''' simulation type comes from the combo index, so the combo order must follow `SimulationType`.
    ''' </summary>
    Private Sub applicaDriverAvviato()
        With mVariabile
            .Simulation = CType(cmbSimulazione.SelectedIndex, SimulationType)
            .SimulationStep = txtStep.DoubleValue
            .SimulationMin = txtMin.DoubleValue
            .SimulationMax = txtMax.DoubleValue
            .Description = txtDescrizione.Text
        End With
    End Sub

    ''' <summary>
    ''' Builds a variable from the controls. It uses `mTipoDato`, which the type combo's handler has
    ''' already synced.
    ''' </summary>
    Private Function getNewClass() As Variable
        getNewClass = New Variable
        With getNewClass
            .Name = txtNome.Text
            .DataType = mTipoDato
            .Description = txtDescrizione.Text
            .Bit = cmbBit.SelectedIndex
            .IsWritable = chkWritable.Checked
            .AddressBase1 = Decimal.ToUInt16(txtIndirizzo.Value)
            .MemoryArea = mMemoryArea
            .Length = Decimal.ToInt32(txtLunghezza.Value)
            .Simulation = CType(cmbSimulazione.SelectedIndex, SimulationType)
            .SimulationStep = txtStep.DoubleValue
            .SimulationMin = txtMin.DoubleValue
            .SimulationMax = txtMax.DoubleValue
        End With
    End Function

    ''' <summary>
    ''' Setting the controls raises change events that mark the form modified, so `modifica(False)`
    ''' at the end resets that.
    ''' </summary>
    Private Sub toFrm()
        With mVariabile
            txtNome.Text = .Name
            ' The type sets the address range, so it comes before the address.
            cmbTipoDati.SelectedValue = .DataType
            txtIndirizzo.Value = CDec(.AddressBase1)
            chkWritable.Checked = .IsWritable
            ' The combo index is the bit number.
            cmbBit.SelectedIndex = .Bit
            ' Clamped into the control's range instead of throwing on a stored length outside it.
            setUpDownValue(txtLunghezza, .Length)
            txtDescrizione.Text = .Description
            cmbSimulazione.SelectedIndex = .Simulation
            txtStep.SetValue(.SimulationStep)
            txtMin.SetValue(.SimulationMin)
            txtMax.SetValue(.SimulationMax)
        End With
        modifica(False)
    End Sub

    ''' <summary>
    ''' Any edit marks the form modified. The type combo is also handled by its own handler above.
    ''' </summary>
    Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescrizione.TextChanged, txtIndirizzo.ValueChanged, cmbTipoDati.SelectedIndexChanged, cmbBit.SelectedIndexChanged, txtLunghezza.ValueChanged, txtMax.ValueChanged, txtMin.ValueChanged, txtStep.ValueChanged, cmbSimulazione.SelectedIndexChanged, chkWritable.CheckedChanged
        modifica(True)
    End Sub

    ''' <summary>
    ''' Ignored until the constructor is done. The name must match its pattern and, when new or
    ''' renamed, must not already exist in the area. The result drives the navigation bar and the
    ''' duplicate button.
    ''' </summary>
    Private Sub modifica(ByVal modificato As Boolean)
        If Not mEndInit Then
            Return
        End If
        mModificato = modificato
        Dim iIsOK As Boolean = txtNome.IsValid
        If mNuova Then
            iIsOK = iIsOK AndAlso Not mMemoryArea.Variables.Contains(txtNome.Text)
        Else
            ' An unchanged name is already in the list under this very variable, so it is not
            ' checked for duplicates.
            If txtNome.Text <> mVariabile.Name Then iIsOK = iIsOK AndAlso Not mMemoryArea.Variables.Contains(txtNome.Text)
        End If
        mIsOK = iIsOK
        NavigationBar.UpdateNavButtons(elementIndex, elementsCount, iIsOK, modificato)
        ' Duplicate is enabled only when the name is valid, nothing is pending, the driver is
        ' stopped and an existing variable is shown.
        btnDuplica.Enabled = iIsOK AndAlso Not modificato AndAlso Not mLandadorApplication.DriverAvviato AndAlso Not mNuova 'occorre solo dopo un inserimento che duplica non è ancora abilitato  
    End Sub

    Private ReadOnly Property elementsCount() As Integer
        Get
            Return mMemoryArea.Variables.Count
        End Get
    End Property

    Private ReadOnly Property elementIndex() As Integer
        Get
            Return mMemoryArea.Variables.IndexOf(mVariabile)
        End Get
    End Property


    Private Sub frm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Page keys do nothing while the name is invalid, so pending edits are never lost or
        ' applied invalid.
        If Not mIsOK Then Return
        If e.KeyCode = Keys.PageDown Then
            Dim index As Integer = elementIndex
            If index < elementsCount - 1 Then
                doScroll(index + 1)
            End If
        ElseIf e.KeyCode = Keys.PageUp Then
            Dim index As Integer = elementIndex
            If index > 0 Then
                doScroll(index - 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves pending changes, then loads the variable at `index`. Callers must pass an index within
    ''' the list; the page keys check the bounds themselves.
    ''' </summary>
    Private Sub doScroll(ByVal index As Integer)
        If mIsOK Then
            If mModificato Then applica()
            mVariabile = mMemoryArea.Variables(index)
            toFrm()
        End If
        'RIPRISTINO IL FUOCO SUL CONTROLLO ATTIVO AL DI FUORI DI QUELLI DELLA NAVIGATION BAR
        If ActiveControl.GetType Is GetType(Button) Then
            If mControlloPrec IsNot Nothing Then
                ActiveControl = mControlloPrec
            End If
        Else
            Dim ctl As Control = ActiveControl
            ' Clearing and resetting focus makes the control receive Enter again, so
            ' `textbox_Enter` reselects its text.
            ActiveControl = Nothing
            ActiveControl = ctl
        End If
    End Sub

    ''' <summary>
    ''' Delegate given to the navigation bar in `init`. Next and Previous are relative to the
    ''' variable shown now.
    ''' </summary>
    Private Sub performScroll(ByVal type As NavigationBar.PerformScrollType)
        Select Case type
            Case NavigationBar.PerformScrollType.First 'go to first element
                doScroll(0)
            Case NavigationBar.PerformScrollType.Next 'go to next element
                doScroll(elementIndex + 1)
            Case NavigationBar.PerformScrollType.Previous 'go to previous element
                doScroll(elementIndex - 1)
            Case NavigationBar.PerformScrollType.Last 'go to last element
                doScroll(elementsCount - 1)
        End Select
    End Sub

    ''' <summary>
    ''' Losing focus after a step edit also counts as a modification, in addition to `ValueChanged`.
    ''' </summary>
    Private Sub txtStep_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStep.Validated
        modifica(True)
    End Sub

#End Region

End Class
End Namespace
