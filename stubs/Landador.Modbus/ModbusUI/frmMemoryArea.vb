' Working replacement for the maker's Landador.ModbusUI library (memory area dialog), written from its callers.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Landador.Modbus

Namespace ModbusUI

    ''' <summary>
    ''' Memory area dialog: New(app, nodoSlave) adds an area to the slave through app.MainForm.AddMemoryArea,
    ''' New(app, nodoSlave, nodoMA) edits one. Fields: name (unique in the slave), Modbus table, start
    ''' address, length (no overlap with another area of the same table), values saved with the project.
    ''' While the project runs only "save values" can be changed.
    ''' </summary>
    Public Class frmMemoryArea
        Inherits Form

        Private Shared ReadOnly Tipi As DataModel() = {DataModel.Coils, DataModel.DiscreteInputs, DataModel.InputRegisters, DataModel.HoldingRegisters}

        Private ReadOnly mApp As IModbusSlaveApplication
        Private ReadOnly mNodoSlave As NodoSlave
        Private ReadOnly mNodoMA As NodoMemoryArea
        Private ReadOnly txtNome As New TextBox With {.MaxLength = 32}
        Private ReadOnly cmbTipo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly txtInizio As New NumericUpDown With {.Minimum = 0, .Maximum = 65535}
        Private ReadOnly txtLunghezza As New NumericUpDown With {.Minimum = 1, .Maximum = 65536}
        Private ReadOnly chkSalva As New CheckBox
        Private ReadOnly btnOK As New Button
        Private ReadOnly lblErrore As Label

        Public Sub New(app As IModbusSlaveApplication, nodoSlave As NodoSlave)
            Me.New(app, nodoSlave, Nothing)
        End Sub

        Public Sub New(app As IModbusSlaveApplication, nodoSlave As NodoSlave, nodoMA As NodoMemoryArea)
            mApp = app
            mNodoSlave = nodoSlave
            mNodoMA = nodoMA
            Name = "frmMemoryArea"
            cmbTipo.Items.AddRange({"Coils (0x)", "Discrete Inputs (1x)", "Input Registers (3x)", "Holding Registers (4x)"})
            lblErrore = BuildDialog(Me, app, If(nodoMA Is Nothing, Txt("Nuova memory area", "New memory area"), Txt("Proprietà memory area", "Memory area properties")) & " - " & nodoSlave.Slave.Name, btnOK,
                                    Txt("Nome", "Name"), txtNome, Txt("Tipo area", "Area type"), cmbTipo, Txt("Indirizzo iniziale", "Start address"), txtInizio,
                                    Txt("Lunghezza (elementi)", "Length (elements)"), txtLunghezza, Txt("Salva i valori", "Save values"), chkSalva)
            If nodoMA Is Nothing Then
                txtNome.Text = app.Project.GetUniqueMemoryAreaName(nodoSlave.Slave, "Area1")
                cmbTipo.SelectedIndex = Array.IndexOf(Tipi, DataModel.HoldingRegisters)
                txtInizio.Value = primoLibero(DataModel.HoldingRegisters)
                txtLunghezza.Value = 100
            Else
                With nodoMA.MemoryArea
                    txtNome.Text = .Name
                    cmbTipo.SelectedIndex = Array.IndexOf(Tipi, .Type)
                    txtInizio.Value = .StartAddress
                    txtLunghezza.Value = Math.Max(1, .Length)
                    chkSalva.Checked = .SaveValues
                End With
            End If
            If app.DriverAvviato Then
                For Each c As Control In {txtNome, cmbTipo, txtInizio, txtLunghezza}
                    c.Enabled = False
                Next
                chkSalva.Enabled = nodoMA IsNot Nothing
            End If
            AddHandler cmbTipo.SelectedIndexChanged, AddressOf cmbTipo_SelectedIndexChanged
            ' The number fields are checked on ValueChanged: reading Value while the user types commits the text typed so far.
            AddHandler txtNome.TextChanged, AddressOf valida
            AddHandler txtInizio.ValueChanged, AddressOf valida
            AddHandler txtLunghezza.ValueChanged, AddressOf valida
            AddHandler btnOK.Click, AddressOf btnOK_Click
            valida(Nothing, Nothing)
        End Sub

        Private ReadOnly Property tipo As DataModel
            Get
                Return Tipi(Math.Max(0, cmbTipo.SelectedIndex))
            End Get
        End Property

        ''' <summary>The first address after the areas of table t of the slave (0 if none).</summary>
        Private Function primoLibero(t As DataModel) As Integer
            Dim fine As Integer = mNodoSlave.Slave.MemoryAreas.Where(Function(a) a.Type = t).Select(Function(a) a.StartAddress + a.Length).DefaultIfEmpty(0).Max()
            Return Math.Min(fine, 65535)
        End Function

        Private Sub cmbTipo_SelectedIndexChanged(sender As Object, e As EventArgs)
            If mNodoMA Is Nothing Then txtInizio.Value = primoLibero(tipo)
            valida(sender, e)
        End Sub

        Private Sub valida(sender As Object, e As EventArgs)
            Dim ma As MemoryArea = mNodoMA?.MemoryArea
            Dim nome As String = txtNome.Text
            Dim inizio As Integer = CInt(txtInizio.Value), fine As Integer = inizio + CInt(txtLunghezza.Value)
            Dim altra As MemoryArea = mNodoSlave.Slave.MemoryAreas.FirstOrDefault(Function(a) a IsNot ma AndAlso a.Type = tipo AndAlso a.StartAddress < fine AndAlso inizio < a.StartAddress + a.Length)
            Dim registri As Boolean = tipo = DataModel.InputRegisters OrElse tipo = DataModel.HoldingRegisters
            Dim msg As String = Nothing
            If mApp.DriverAvviato Then
                msg = Txt("Mentre il progetto è avviato si può cambiare solo 'Salva i valori'.", "While the project is running only 'Save values' can be changed.")
                If ma Is Nothing Then msg = Txt("Non modificabile mentre il progetto è avviato.", "Cannot be changed while the project is running.")
            ElseIf Not Regex.IsMatch(nome, "^\w{1,32}$") Then
                msg = Txt("Nome non valido: da 1 a 32 lettere, cifre o '_'.", "Invalid name: 1 to 32 letters, digits or '_'.")
            ElseIf (ma Is Nothing OrElse nome <> ma.Name) AndAlso mApp.Project.IsMemoryAreaPresent(mNodoSlave.Slave, nome) Then
                msg = Txt("Nome già usato da un'altra area dello slave.", "Name already used by another area of the slave.")
            ElseIf fine > 65536 Then
                msg = Txt("L'area supera l'indirizzo 65535.", "The area goes past address 65535.")
            ElseIf altra IsNot Nothing Then
                msg = String.Format(Txt("Si sovrappone all'area '{0}'.", "Overlaps area '{0}'."), altra.Name)
            ElseIf ma IsNot Nothing AndAlso ma.Variables.Count > 0 AndAlso registri <> ma.IsRegisterArea Then
                msg = Txt("L'area ha variabili: il tipo può passare solo a un'altra area " & If(ma.IsRegisterArea, "di registri.", "di bit."),
                          "The area has variables: its type can only change to another " & If(ma.IsRegisterArea, "register area.", "bit area."))
            End If
            lblErrore.Text = msg
            btnOK.Enabled = msg Is Nothing OrElse (mApp.DriverAvviato AndAlso ma IsNot Nothing)
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs)
            Dim ma As MemoryArea = mNodoMA?.MemoryArea
            If ma Is Nothing Then
                ma = New MemoryArea With {.Name = txtNome.Text, .Type = tipo, .StartAddress = CInt(txtInizio.Value), .Length = CInt(txtLunghezza.Value), .SaveValues = chkSalva.Checked}
                mApp.MainForm.AddMemoryArea(mNodoSlave, ma)
                mApp.Modificato = True
            ElseIf mApp.DriverAvviato Then
                If ma.SaveValues <> chkSalva.Checked Then ma.SaveValues = chkSalva.Checked : mApp.Modificato = True
            ElseIf ma.Name <> txtNome.Text OrElse ma.Type <> tipo OrElse ma.StartAddress <> txtInizio.Value OrElse ma.Length <> txtLunghezza.Value OrElse ma.SaveValues <> chkSalva.Checked Then
                ma.Name = txtNome.Text
                ma.Type = tipo
                ma.StartAddress = CInt(txtInizio.Value)
                ma.Length = CInt(txtLunghezza.Value)
                ma.SaveValues = chkSalva.Checked
                mNodoMA.Text = ma.Name
                mApp.Modificato = True
                mApp.MainForm.AggiornaGrids(True)
            End If
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
