Imports System.Reflection
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms
Imports Landador.Finestre
Imports Landador.McLog
Imports Landador.Modbus
Imports Landador.ModbusUI

''' <summary>Windows with handles and modal dialogs on the test thread: run alone, not beside another window's thread.</summary>
<CollectionDefinition("003 edit windows", DisableParallelization:=True)>
Public Class EditWindowsCollection
End Class

''' <summary>
''' 003's project jobs on a main window of its own (not shown): its File menu, the recent-files menu, the Edit menu
''' on the tree and the variables grid, the grid's sorting, and the unique-name rules they rest on.
''' </summary>
<Collection("003 edit windows")>
Public Class ProjectEditTests
    Implements IDisposable

    Private ReadOnly mLogFile As String = Path.GetTempFileName()
    Private ReadOnly mFile As String = Path.Combine(Path.GetTempPath(), "edit-" & Guid.NewGuid().ToString("N") & ".mosX")
    Private ReadOnly mApp As LandadorApplication = EditWindow.NewApplication(mLogFile)
    Private ReadOnly mMain As frmMain = EditWindow.NewWindow(mApp)

    Public Sub Dispose() Implements IDisposable.Dispose
        mMain.Dispose()
        File.Delete(mLogFile)
        File.Delete(mFile)
    End Sub

    Private Function Slave(i As Integer) As NodoSlave
        Return CType(mMain.TV.Nodes(i), NodoSlave)
    End Function

    Private Function Area(slave As Integer, i As Integer) As NodoMemoryArea
        Return CType(mMain.TV.Nodes(slave).Nodes(i), NodoMemoryArea)
    End Function

    Private Function Names(vars As IEnumerable(Of Variable)) As String()
        Return vars.Select(Function(v) v.Name).ToArray()
    End Function

    ''' <summary>Selects a tree node, makes the tree the active control and clicks the Edit menu item.</summary>
    Private Sub OnTree(node As TreeNode, item As ToolStripMenuItem)
        mMain.TV.SelectedNode = node
        mMain.ActiveControl = mMain.TV
        EditWindow.Click(mMain, item)
    End Sub

    ''' <summary>Selects the area in the tree, the grid rows first..last (0-based), makes the grid active and clicks item.</summary>
    Private Sub OnGrid(area As TreeNode, first As Integer, last As Integer, item As ToolStripMenuItem)
        mMain.TV.SelectedNode = area
        mMain.ActiveControl = mMain.grdVariabili
        mMain.grdVariabili.Row = first + 1
        If last > first Then EditWindow.ExtendSelection(mMain.grdVariabili, last + 1)
        EditWindow.Click(mMain, item)
    End Sub

    <Fact>
    Public Sub SavedProjectComesBackWholeFromTheRecentFilesMenuAfterNew()
        EditWindow.Build(mMain)
        Dim hr = Area(0, 0).MemoryArea
        hr.SaveValues = True
        hr.Variables(0).Value = "-123"
        hr.Variables(2).Value = "ciao"
        mApp.Modificato = True
        Assert.EndsWith("*", mMain.Text)

        GetType(frmMain).GetField("mNomeFile", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(mMain, mFile)
        mMain.msFileSalva.PerformClick()
        Assert.False(mApp.Modificato)
        Assert.EndsWith(" - " & mFile, mMain.Text)
        Assert.Equal({"01 - " & mFile}, mMain.msFileProgettiRecenti.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text))

        mMain.msFileNuovo.PerformClick()
        Assert.Empty(mMain.TV.Nodes)
        Assert.Empty(mApp.Progetto.Slaves)
        Assert.Equal(0, mMain.grdVariabili.Rows.Count - mMain.grdVariabili.Rows.Fixed)

        mMain.msFileProgettiRecenti.DropDownItems(0).PerformClick()
        Assert.Equal({"S1", "S2"}, mMain.TV.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.Equal({"HR", "Bobine"}, Slave(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Dim s1 = Slave(0).Slave
        Assert.Equal(15050, s1.Port)
        Dim ma = s1.MemoryAreas(0)
        Assert.Same(s1, ma.ModbusSlave)
        Assert.Equal({"Intero", "Reale", "Testo"}, Names(ma.Variables))
        Dim t = ma.Variables(2)
        Assert.Same(ma, t.MemoryArea)
        Assert.Equal(ModbusSlaveDataType.StringLeft2, t.DataType)
        Assert.Equal(8, t.Length)
        Assert.Equal({"Descr", "False", "Ramp", "2"}, {t.Description, t.IsWritable.ToString, t.Simulation.ToString, t.SimulationStep.ToString})
        ' values come back only for the area that saves them
        Assert.Equal(-123S, ma.Variables(0).Value)
        Assert.Equal("ciao", t.Value)
        Assert.Equal({"Bobina"}, Names(s1.MemoryAreas(1).Variables))
        Assert.False(mApp.Modificato)
    End Sub

    <Fact>
    Public Sub UniqueNamesCountOnTrailingDigitsOrAppendANumberWithinTheirOwnParent()
        Dim p As New Driver.Project
        For Each n In {"Slave", "Slave_1", "Dev09", "Area007", "X123456"}
            p.Slaves.Add(New ModbusSlave With {.Name = n})
        Next
        Assert.Equal({"Nuovo", "Slave_2", "Slave_2", "Dev10", "Area008", "X123456_1"},
                     {"Nuovo", "Slave", "Slave_1", "Dev09", "Area007", "X123456"}.Select(Function(n) p.GetUniqueSlaveName(n)))
        Dim s1 = p.Slaves(0), s2 = p.Slaves(1)
        s1.MemoryAreas.Add(New MemoryArea With {.Name = "HR"})
        s1.MemoryAreas.Add(New MemoryArea With {.Name = "HR99"})
        Assert.Equal({"HR_1", "HR100", "HR"}, {p.GetUniqueMemoryAreaName(s1, "HR"), p.GetUniqueMemoryAreaName(s1, "HR99"), p.GetUniqueMemoryAreaName(s2, "HR")})
        Dim ma = s1.MemoryAreas(0)
        ma.Variables.Add(New Variable With {.Name = "T1"})
        ma.Variables.Add(New Variable With {.Name = "T2"})
        ma.Variables.Add(New Variable With {.Name = "Temp"})
        Assert.Equal({"T3", "Temp_1", "t1"}, {ma.GetUniqueVarName("T1"), ma.GetUniqueVarName("Temp"), ma.GetUniqueVarName("t1")})
    End Sub

    <Fact>
    Public Sub CopiedVariablesPasteIntoAnotherAreaUnderUniqueNamesAndOnlyWhereTheMenuAllows()
        EditWindow.Build(mMain)
        Dim hr = Area(0, 0), coils = Area(0, 1)
        OnTree(hr, mMain.msEditIncolla)
        Assert.False(mMain.msEditIncolla.Enabled)
        Assert.True(mMain.msEditCopia.Enabled)

        OnGrid(hr, 0, 1, mMain.msEditCopia)
        ' a variable goes into the grid of an area, not into the tree
        OnTree(Slave(1), mMain.msEditIncolla)
        Assert.False(mMain.msEditIncolla.Enabled)
        Assert.Empty(Slave(1).Nodes)
        OnGrid(coils, 0, 0, mMain.msEditIncolla)
        Assert.True(mMain.msEditIncolla.Enabled)
        EditWindow.Click(mMain, mMain.msEditIncolla)
        Assert.Equal({"Bobina", "Intero", "Reale", "Intero_1", "Reale_1"}, Names(coils.MemoryArea.Variables))
        Assert.All(coils.MemoryArea.Variables, Sub(v) Assert.Same(coils.MemoryArea, v.MemoryArea))
        Assert.Equal({"Intero", "Reale", "Testo"}, Names(hr.MemoryArea.Variables))
        Assert.Equal(5, mMain.grdVariabili.Rows.Count - mMain.grdVariabili.Rows.Fixed)
        Assert.True(mApp.Modificato)

        ' an area pastes into another slave, a slave beside the others, each under a free name
        OnTree(hr, mMain.msEditCopia)
        OnTree(Slave(1), mMain.msEditIncolla)
        OnTree(Slave(1).Nodes(0), mMain.msEditIncolla)
        Assert.Equal({"HR", "HR_1"}, Slave(1).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.Equal({"HR", "HR_1"}, Slave(1).Slave.MemoryAreas.Select(Function(a) a.Name))
        Assert.NotSame(hr.MemoryArea, Area(1, 0).MemoryArea)
        OnTree(Slave(0), mMain.msEditCopia)
        OnTree(Slave(0), mMain.msEditIncolla)
        Assert.Equal({"S1", "S2", "S3"}, mApp.Progetto.Slaves.Select(Function(s) s.Name))
        Assert.Equal({"HR", "Bobine"}, Slave(2).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
    End Sub

    <Fact>
    Public Sub CutMovesAnAreaAndDeleteRemovesVariablesAreasAndSlaves()
        EditWindow.Build(mMain)
        Dim hr = Area(0, 0)
        OnTree(hr, mMain.msEditTaglia)
        Assert.Equal({"Bobine"}, Slave(0).Slave.MemoryAreas.Select(Function(a) a.Name))
        Assert.Equal(1, Slave(0).Nodes.Count)
        OnTree(Slave(1), mMain.msEditIncolla)
        Assert.Equal({"HR"}, Slave(1).Slave.MemoryAreas.Select(Function(a) a.Name))
        Dim moved = Area(1, 0).MemoryArea
        Assert.Same(Slave(1).Slave, moved.ModbusSlave)
        Assert.Equal({"Intero", "Reale", "Testo"}, Names(moved.Variables))

        OnGrid(Area(1, 0), 0, 1, mMain.msEditElimina)
        Assert.Equal({"Testo"}, Names(moved.Variables))
        Assert.Equal(1, mMain.grdVariabili.Rows.Count - mMain.grdVariabili.Rows.Fixed)

        OnTree(Slave(0), mMain.msEditElimina)
        Assert.Equal({"S2"}, mApp.Progetto.Slaves.Select(Function(s) s.Name))
        Assert.Equal({"S2"}, mMain.TV.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.True(mApp.Modificato)
    End Sub

    <Fact>
    Public Sub AreaDialogKeepsTheNumbersTypedWithTheKeyboardAndRefusesAnOverlap()
        EditWindow.Build(mMain)
        mMain.TV.SelectedNode = Slave(0)
        EditWindow.Dialog(Of frmMemoryArea)(Sub() mMain.msAddDispositivo.PerformClick(),
               Sub(dlg)
                   Dim fields = dlg.Controls.OfType(Of NumericUpDown)().ToArray()
                   Dim ok = CType(dlg.AcceptButton, Button)
                   ' One key at a time into the field's text box, then the focus leaves it, as a click on OK does.
                   Dim type = Sub(field As NumericUpDown, keys As String)
                                  Dim box = field.Controls.OfType(Of TextBox)().Single()
                                  For i = 1 To keys.Length
                                      box.Text = keys.Substring(0, i)
                                  Next
                                  GetType(UpDownBase).GetMethod("OnTextBoxLostFocus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(field, {box, EventArgs.Empty})
                              End Sub
                   type(fields(1), "64")
                   type(fields(0), "15")
                   Assert.Equal("Si sovrappone all'area 'HR'.", dlg.Controls.OfType(Of Label)().Single(Function(l) l.ForeColor = Drawing.Color.Firebrick).Text)
                   Assert.False(ok.Enabled)
                   type(fields(0), "40")
                   ok.PerformClick()
                   If dlg.Visible Then dlg.Close()
               End Sub)
        Dim ma = Slave(0).Slave.MemoryAreas.Single(Function(a) a.Name = "Area1")
        Assert.Equal({40, 64}, {ma.StartAddress, ma.Length})
    End Sub

    <Fact>
    Public Sub GridSortsByNameAddressTypeAndValueFirstAscendingThenFlippingAndRefusesOtherColumns()
        EditWindow.Build(mMain)
        Dim vars = Area(0, 0).MemoryArea.Variables
        vars.Add(New Variable With {.Name = "Alfa", .DataType = ModbusSlaveDataType.LREAL, .AddressBase1 = 16})
        vars(0).Value = 7S
        vars(1).Value = 2.5F
        mMain.TV.SelectedNode = Area(0, 0)
        ' a click on a column header
        Dim sort = Sub(col As Integer) GetType(C1FlexGrid).GetMethod("DoSort", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mMain.grdVariabili, {col})
        ' a new column sorts ascending, the same one again descending
        sort(3)
        Assert.Equal({"Intero", "Reale", "Testo", "Alfa"}, Names(vars))
        sort(0)
        Assert.Equal({"Alfa", "Intero", "Reale", "Testo"}, Names(vars))
        sort(0)
        Assert.Equal({"Testo", "Reale", "Intero", "Alfa"}, Names(vars))
        sort(5)
        Assert.Equal({"Intero", "Alfa", "Reale", "Testo"}, Names(vars))
        sort(1)
        Assert.Equal({"Testo", "Alfa", "Reale", "Intero"}, Names(vars))
        ' the grid shows the sorted list itself
        Assert.Same(vars(0), mMain.grdVariabili.Rows(1).DataSource)
        sort(4)
        sort(8)
        Assert.Equal({"Testo", "Alfa", "Reale", "Intero"}, Names(vars))
        ' with a slave selected there is no list to sort
        mMain.TV.SelectedNode = Slave(0)
        sort(0)
    End Sub

End Class

''' <summary>What the edit tests share: the application of a window not shown, and the project a user builds in it.</summary>
Friend Module EditWindow

    ''' <summary>A LandadorApplication with what the window's File and Edit jobs use (no OPC UA server started).</summary>
    Public Function NewApplication(logFile As String) As LandadorApplication
        Dim app As New LandadorApplication() With {.Progetto = New Driver.Project, .Setting = New Settings, .Logger = New Log("test", logFile)}
        app.Config.Load()
        app.InitTags()
        Return app
    End Function

    ''' <summary>The application's main window, as Init makes it (not shown).</summary>
    Public Function NewWindow(app As LandadorApplication) As frmMain
        Dim main As New frmMain(app)
        Dim h As IntPtr = main.TV.Handle
        h = main.grdVariabili.Handle
        GetType(LandadorAppBase).GetField("mFormMain", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(app, main)
        Return main
    End Function

    ''' <summary>Runs open (which shows a dialog of type T modally) and hands the dialog, once shown, to answer.</summary>
    Public Sub Dialog(Of T As Form)(open As Action, answer As Action(Of T))
        Dim failure As Exception = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim dlg = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If dlg Is Nothing OrElse Not dlg.Visible Then Return
                                   timer.Stop()
                                   Try
                                       answer(dlg)
                                   Catch ex As Exception
                                       failure = ex
                                       dlg.Close()
                                   End Try
                               End Sub
        timer.Start()
        open()
        timer.Dispose()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Clicks an Edit menu item after the menu's state is worked out, as opening the menu does.</summary>
    Public Sub Click(main As frmMain, item As ToolStripMenuItem)
        GetType(frmMain).GetMethod("aggiornaMenuEdit", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, Nothing)
        item.PerformClick()
    End Sub

    ''' <summary>
    ''' Slave S1 (holding registers HR with Intero INT16, Reale REAL, Testo STRING(8); coils Bobine with Bobina) and an
    ''' empty slave S2, added as the dialogs add them.
    ''' </summary>
    Public Sub Build(main As frmMain)
        main.AddSlave(New ModbusSlave With {.Name = "S1", .Port = 15050})
        Dim s1 = CType(main.TV.Nodes(0), NodoSlave)
        Dim hr As New MemoryArea With {.Name = "HR", .Type = DataModel.HoldingRegisters, .Length = 20}
        main.AddMemoryArea(s1, hr)
        hr.Variables.Add(New Variable With {.Name = "Intero", .DataType = ModbusSlaveDataType.INT16, .AddressBase1 = 1})
        hr.Variables.Add(New Variable With {.Name = "Reale", .DataType = ModbusSlaveDataType.REAL, .AddressBase1 = 2})
        hr.Variables.Add(New Variable With {.Name = "Testo", .DataType = ModbusSlaveDataType.StringLeft2, .AddressBase1 = 4, .Length = 8,
                         .Description = "Descr", .IsWritable = False, .Simulation = SimulationType.Ramp, .SimulationStep = 2})
        Dim coils As New MemoryArea With {.Name = "Bobine", .Type = DataModel.Coils, .Length = 16}
        main.AddMemoryArea(s1, coils)
        coils.Variables.Add(New Variable With {.Name = "Bobina", .AddressBase1 = 3})
        main.AddSlave(New ModbusSlave With {.Name = "S2", .Port = 15051})
    End Sub

    ''' <summary>Extends the grid's row selection to row, as a shift-click does.</summary>
    Public Sub ExtendSelection(grid As C1.Win.C1FlexGrid.C1FlexGrid, row As Integer)
        GetType(C1.Win.C1FlexGrid.C1FlexGrid).GetMethod("MoveTo", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {row, -1, True})
    End Sub

End Module
