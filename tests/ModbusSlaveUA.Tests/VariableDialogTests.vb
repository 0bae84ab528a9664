Imports System.Windows.Forms
Imports Landador.Finestre
Imports Landador.Modbus
Imports Landador.ModbusUI

''' <summary>003's variable dialog (frmVariabili) as the main window opens it: Add > Variable and Edit > Properties.</summary>
<Collection("003 edit windows")>
Public Class VariableDialogTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test gets its own log file, application
    ''' and window; Dispose deletes the file.
    ''' </summary>
    Private ReadOnly mLogFile As String = Path.GetTempFileName()
    ''' <summary>
    ''' Field initializers run in declaration order, so mLogFile exists before mApp, and mApp exists
    ''' before mMain is created from it.
    ''' </summary>
    Private ReadOnly mApp As LandadorApplication = EditWindow.NewApplication(mLogFile)
    Private ReadOnly mMain As frmMain = EditWindow.NewWindow(mApp)
    Private ReadOnly mHR As MemoryArea

    ''' <summary>
    ''' The first child of the first tree node must be a NodoMemoryArea, or the cast throws.
    ''' Selecting it makes it the area that the Add and Properties commands act on, which is why the
    ''' tests check mHR afterwards.
    ''' </summary>
    Public Sub New()
        EditWindow.Build(mMain)
        Dim node = mMain.TV.Nodes(0).Nodes(0)
        mHR = CType(node, NodoMemoryArea).MemoryArea
        mMain.TV.SelectedNode = node
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mMain.Dispose()
        File.Delete(mLogFile)
    End Sub

    <Fact>
    Public Sub NewVariableNeedsAFreeValidNameAndTakesOnlyTheAreasTypesAndAddresses()
        ' The first delegate opens the dialog; the second runs while the dialog is shown.
        EditWindow.Dialog(Of frmVariabili)(Sub() mMain.msAddVariabile.PerformClick(),
               Sub(dlg)
                   Dim tipi = dlg.cmbTipoDati.Items.Cast(Of Object).Select(Function(i) dlg.cmbTipoDati.GetItemText(i)).ToArray()
                   Assert.Contains("INT32", tipi)
                   Assert.DoesNotContain("BIT[]", tipi)
                   Assert.Equal(ModbusSlaveDataType.B_1, dlg.cmbTipoDati.SelectedValue)
                   Dim ok = dlg.NavigationBar.btnOK
                   Assert.False(ok.Enabled)
                   ' These names are refused: "Intero" already names a variable of the area, one
                   ' has a space, and one has 33 characters.
                   For Each refused In {"Intero", "due parole", New String("x"c, 33)}
                       dlg.txtNome.Text = refused
                       Assert.False(ok.Enabled, refused)
                   Next
                   dlg.txtNome.Text = "Nuovo"
                   Assert.True(ok.Enabled)
                   ' the last start address keeps the whole variable inside the 20 registers
                   dlg.cmbTipoDati.SelectedValue = ModbusSlaveDataType.INT32
                   ' INT32 takes two registers, so in a 20-register area the last start is 19
                   ' (registers 19 and 20), giving the range 1 to 19.
                   Assert.Equal({1D, 19D}, {dlg.txtIndirizzo.Minimum, dlg.txtIndirizzo.Maximum})
                   Assert.False(dlg.txtLunghezza.Enabled)
                   Assert.False(dlg.cmbBit.Visible)
                   dlg.cmbTipoDati.SelectedValue = ModbusSlaveDataType.B_2
                   ' B_2 fits one register, so address 20 is allowed and a bit can be chosen.
                   Assert.Equal(20D, dlg.txtIndirizzo.Maximum)
                   Assert.True(dlg.cmbBit.Visible And dlg.cmbBit.Enabled)
                   dlg.cmbTipoDati.SelectedValue = ModbusSlaveDataType.StringLeft2
                   Assert.True(dlg.txtLunghezza.Enabled)
                   Assert.False(dlg.cmbBit.Enabled)
                   dlg.cmbTipoDati.SelectedValue = ModbusSlaveDataType.INT32
                   dlg.txtIndirizzo.Value = 19
                   dlg.chkWritable.Checked = False
                   dlg.txtDescrizione.Text = "Contatore"
                   ok.PerformClick()
               End Sub)
        Dim v = mHR.Variables.Last()
        Assert.Equal({"Nuovo", "INT32", "19", "False", "Contatore"}, {v.Name, v.DataType.ToString, v.AddressBase1.ToString, v.IsWritable.ToString, v.Description})
        Assert.Same(mHR, v.MemoryArea)
        ' Rows.Fixed excludes the header rows, so 4 is the area's three variables plus the new
        ' one.
        Assert.Equal(4, mMain.grdVariabili.Rows.Count - mMain.grdVariabili.Rows.Fixed)
        Assert.True(mApp.Modificato)
    End Sub

    <Fact>
    Public Sub PropertiesPageThroughTheAreaApplyingValidChangesAndCancelKeepsTheRest()
        ' Properties edits the grid's current row, and row 1 is the first variable, "Intero".
        mMain.ActiveControl = mMain.grdVariabili
        mMain.grdVariabili.Row = 1
        EditWindow.Dialog(Of frmVariabili)(Sub() EditWindow.Click(mMain, mMain.msEditProprietà),
               Sub(dlg)
                   Dim nav = dlg.NavigationBar
                   Assert.Equal("Intero", dlg.txtNome.Text)
                   Assert.False(nav.btnPrevious.Enabled)
                   Assert.False(nav.btnApply.Enabled)
                   dlg.txtDescrizione.Text = "primo"
                   Assert.True(nav.btnApply.Enabled)
                   ' Paging with a pending change keeps it: "primo" is stored even though Apply is
                   ' never clicked.
                   nav.btnNext.PerformClick()
                   Assert.Equal("Reale", dlg.txtNome.Text)
                   ' a name of another variable of the area stops paging and applying
                   dlg.txtNome.Text = "Testo"
                   Assert.False(nav.btnNext.Enabled Or nav.btnApply.Enabled Or nav.btnOK.Enabled)
                   dlg.txtNome.Text = "Reale2"
                   ' Apply commits "Reale2"; the later description is thrown away by Cancel, so
                   ' Reale's description stays empty.
                   nav.btnApply.PerformClick()
                   dlg.txtDescrizione.Text = "non applicata"
                   nav.btnCancel.PerformClick()
               End Sub)
        Assert.Equal({"Intero", "Reale2", "Testo"}, mHR.Variables.Select(Function(v) v.Name))
        Assert.Equal({"primo", "", "Descr"}, mHR.Variables.Select(Function(v) v.Description))
        ' Grid row 2 is bound to the renamed variable itself, not a copy.
        Assert.Equal("Reale2", CType(mMain.grdVariabili.Rows(2).DataSource, Variable).Name)
    End Sub

    <Fact>
    Public Sub PagingFromATwoRegisterVariableToOneAtTheAreaEndShowsItsAddress()
        ' "Ultimo" is placed right after "Reale", at the area's last register, 20.
        mHR.Variables.Insert(2, New Variable With {.Name = "Ultimo", .DataType = ModbusSlaveDataType.INT16, .AddressBase1 = 20})
        mMain.ActiveControl = mMain.grdVariabili
        mMain.grdVariabili.Row = 2
        EditWindow.Dialog(Of frmVariabili)(Sub() EditWindow.Click(mMain, mMain.msEditProprietà),
               Sub(dlg)
                   Assert.Equal({"Reale", "19"}, {dlg.txtNome.Text, dlg.txtIndirizzo.Maximum.ToString})
                   dlg.NavigationBar.btnNext.PerformClick()
                   ' The maximum must rise from 19 to 20 before the value is set, or 20 would be
                   ' clamped to 19.
                   Assert.Equal({"Ultimo", "20"}, {dlg.txtNome.Text, dlg.txtIndirizzo.Value.ToString})
                   dlg.NavigationBar.btnCancel.PerformClick()
               End Sub)
    End Sub

End Class
