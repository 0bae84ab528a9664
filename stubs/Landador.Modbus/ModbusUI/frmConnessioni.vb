' Working replacement for the maker's Landador.ModbusUI library (slave dialog), written from its callers.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Landador.Modbus

Namespace ModbusUI

    ''' <summary>
    ''' Slave ("connection") dialog: New(app) adds a slave through app.MainForm.AddSlave, New(app, node)
    ''' edits the slave of a NodoSlave. Fields: name (unique in the project), TCP port, unit id (the pair
    ''' unique in the project). Nothing can be changed while the project runs.
    ''' </summary>
    Public Class frmConnessioni
        Inherits Form

        Private ReadOnly mApp As IModbusSlaveApplication
        Private ReadOnly mNodo As NodoSlave
        Private ReadOnly txtNome As New TextBox With {.MaxLength = 32}
        Private ReadOnly txtPorta As New NumericUpDown With {.Minimum = 1, .Maximum = 65535}
        Private ReadOnly txtUnitId As New NumericUpDown With {.Minimum = 0, .Maximum = 255}
        Private ReadOnly btnOK As New Button
        Private ReadOnly lblErrore As Label

        Public Sub New(app As IModbusSlaveApplication)
            Me.New(app, Nothing)
        End Sub

        Public Sub New(app As IModbusSlaveApplication, node As TreeNode)
            mApp = app
            mNodo = DirectCast(node, NodoSlave)
            Name = "frmConnessioni"
            lblErrore = BuildDialog(Me, app, If(mNodo Is Nothing, Txt("Nuova connessione (slave)", "New connection (slave)"), Txt("Proprietà connessione", "Connection properties")), btnOK,
                                    Txt("Nome", "Name"), txtNome, Txt("Porta TCP", "TCP port"), txtPorta, Txt("Unit ID (indirizzo)", "Unit ID (address)"), txtUnitId)
            If mNodo Is Nothing Then
                txtNome.Text = app.Project.GetUniqueSlaveName("Slave1")
                txtPorta.Value = 502
                Dim usati As Integer() = app.Project.Slaves.Where(Function(s) s.Port = 502).Select(Function(s) CInt(s.UnitId)).ToArray()
                txtUnitId.Value = Enumerable.Range(1, 247).FirstOrDefault(Function(n) Not usati.Contains(n))
            Else
                txtNome.Text = mNodo.Slave.Name
                txtPorta.Value = mNodo.Slave.Port
                txtUnitId.Value = mNodo.Slave.UnitId
            End If
            If app.DriverAvviato Then
                txtNome.Enabled = False
                txtPorta.Enabled = False
                txtUnitId.Enabled = False
            End If
            AddHandler txtNome.TextChanged, AddressOf valida
            AddHandler txtPorta.ValueChanged, AddressOf valida
            AddHandler txtUnitId.ValueChanged, AddressOf valida
            AddHandler btnOK.Click, AddressOf btnOK_Click
            valida(Nothing, Nothing)
        End Sub

        Private Sub valida(sender As Object, e As EventArgs)
            Dim slave As ModbusSlave = mNodo?.Slave
            Dim nome As String = txtNome.Text
            Dim altro As ModbusSlave = mApp.Project.Slaves.FirstOrDefault(Function(s) s IsNot slave AndAlso s.Port = txtPorta.Value AndAlso s.UnitId = txtUnitId.Value)
            Dim msg As String = Nothing
            If mApp.DriverAvviato Then
                msg = Txt("Non modificabile mentre il progetto è avviato.", "Cannot be changed while the project is running.")
            ElseIf Not Regex.IsMatch(nome, "^\w{1,32}$") Then
                msg = Txt("Nome non valido: da 1 a 32 lettere, cifre o '_'.", "Invalid name: 1 to 32 letters, digits or '_'.")
            ElseIf (slave Is Nothing OrElse nome <> slave.Name) AndAlso mApp.Project.IsPresent(nome) Then
                msg = Txt("Nome già usato da un'altra connessione.", "Name already used by another connection.")
            ElseIf altro IsNot Nothing Then
                msg = String.Format(Txt("Porta e Unit ID già usati da '{0}'.", "Port and Unit ID already used by '{0}'."), altro.Name)
            End If
            lblErrore.Text = msg
            btnOK.Enabled = msg Is Nothing
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs)
            If mNodo Is Nothing Then
                mApp.MainForm.AddSlave(New ModbusSlave With {.Name = txtNome.Text, .Port = CInt(txtPorta.Value), .UnitId = CByte(txtUnitId.Value)})
                mApp.Modificato = True
            Else
                Dim s As ModbusSlave = mNodo.Slave
                If s.Name <> txtNome.Text OrElse s.Port <> txtPorta.Value OrElse s.UnitId <> txtUnitId.Value Then
                    s.Name = txtNome.Text
                    s.Port = CInt(txtPorta.Value)
                    s.UnitId = CByte(txtUnitId.Value)
                    mNodo.Text = s.Name
                    mApp.Modificato = True
                End If
            End If
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
