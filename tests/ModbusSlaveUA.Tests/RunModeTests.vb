Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Landador.Finestre
Imports Landador.Modbus
Imports Landador.ModbusUI
Imports Opc.Ua

''' <summary>
''' 003's main window as the program runs it: LandadorApplication.Init, then the window's message loop on a
''' thread of its own (its Load event starts the OPC UA server). Per-user settings and logs go to a temporary
''' folder, removed when the window has closed; the machine-wide files the start writes are restored.
''' </summary>
Public NotInheritable Class MainWindow
    Implements IDisposable

    ''' <summary>
    ''' A folder name unique to this run; the constructor points XDG_CONFIG_HOME at it and Dispose
    ''' deletes it along with everything written there.
    ''' </summary>
    Private ReadOnly mConfig As String = Path.Combine(Path.GetTempPath(), "runmode-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Kept so Dispose can put the variable back as it was; a Nothing value removes the variable
    ''' again.
    ''' </summary>
    Private ReadOnly mOldConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private ReadOnly mUi As Thread
    ''' <summary>
    ''' Path to original bytes; Nothing marks a file that did not exist, so Dispose deletes it
    ''' instead of rewriting it.
    ''' </summary>
    Private ReadOnly mSaved As New Dictionary(Of String, Byte())
    Private mForm As frmMain

    Public Sub New()
        ' Set before the UI thread starts, so the application's start already sees the temporary
        ' folder.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", mConfig)
        Dim common = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        ' Captured before Init runs, because starting the application writes these three files.
        For Each f In {modMain.LandadorApplication.FileImpostazioniUA, Path.Combine(common, "Landador", "urlacl.txt"), Path.Combine(common, "WindowsFirewall", "rules.txt")}
            mSaved(f) = If(File.Exists(f), File.ReadAllBytes(f), Nothing)
        Next
        Dim shown As New ManualResetEventSlim
        ' The form is created on this thread, so every later access to it must be marshalled
        ' through Invoke (see Ui in the tests).
        mUi = New Thread(Sub()
                             modMain.LandadorApplication.Init(True, True)
                             mForm = modMain.LandadorApplication.FormMain
                             ' Lets the constructor's Wait below return once the window is on
                             ' screen.
                             AddHandler mForm.Shown, Sub() shown.Set()
                             Application.Run(mForm)
                         End Sub) With {.IsBackground = True}
        ' Windows Forms needs a single-threaded apartment, and it must be chosen before Start.
        mUi.SetApartmentState(ApartmentState.STA)
        mUi.Start()
        ' Wait returns False after 60 s without Shown, which fails the fixture.
        Assert.True(shown.Wait(60000))
        ' Being shown is not enough: the tests need VariableUsedTags set, polled every 50 ms for
        ' up to 15 s.
        RunModeTests.Until(Function() modMain.LandadorApplication.VariableUsedTags IsNot Nothing)
    End Sub

    Friend ReadOnly Property Form As frmMain
        Get
            Return mForm
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs synchronously on the UI thread. A running driver is stopped first and Modificato is
        ' cleared, as build does before File New, and only then is the form closed.
        mForm.Invoke(Sub()
                         If modMain.LandadorApplication.DriverAvviato Then mForm.msStop.PerformClick()
                         modMain.LandadorApplication.Modificato = False
                         mForm.Close()
                     End Sub)
        ' Application.Run returns once the form has closed; the 30 s cap keeps Dispose from
        ' hanging, and IsBackground keeps the thread from holding the process open.
        mUi.Join(30000)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", mOldConfig)
        ' Deleted only after the UI thread has ended, so nothing is still writing settings or logs
        ' into it.
        Directory.Delete(mConfig, True)
        For Each kv In mSaved
            If kv.Value Is Nothing Then File.Delete(kv.Key) Else File.WriteAllBytes(kv.Key, kv.Value)
        Next
    End Sub

End Class

''' <summary>modMain.LandadorApplication is one per process: the window's tests run alone, after the others.</summary>
<CollectionDefinition("003 window", DisableParallelization:=True)>
Public Class MainWindowCollection
    Implements ICollectionFixture(Of MainWindow)
End Class

''' <summary>Start and Stop in 003's window: Modbus masters served, OPC UA tags, simulation, the grid's new-value column.</summary>
<Collection("003 window")>
Public Class RunModeTests

    Private ReadOnly mForm As frmMain
    Private ReadOnly mPort As Integer
    ''' <summary>
    ''' Rebuilt by build for each test, mapping each variable's name to the object the grid rows are
    ''' bound to.
    ''' </summary>
    Private mVars As Dictionary(Of String, Variable)

    ''' <summary>
    ''' xUnit constructs the class once per test, so each test starts from a fresh, stopped project
    ''' on a newly chosen port.
    ''' </summary>
    Public Sub New(window As MainWindow)
        mForm = window.Form
        ' Port 0 makes the OS pick a free port; the listener is stopped straight away so the slave
        ' can bind that port.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        mPort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        ' build touches the form, so it must run on the UI thread.
        Ui(AddressOf build)
    End Sub

    ''' <summary>A new project: slave S1 on a free port, holding registers 0-19 with the variables a user would add.</summary>
    Private Sub build()
        ' Stops a driver left running by an earlier test, so every test begins stopped.
        If modMain.LandadorApplication.DriverAvviato Then mForm.msStop.PerformClick()
        modMain.LandadorApplication.Modificato = False
        mForm.msFileNuovo.PerformClick()
        mForm.AddSlave(New ModbusSlave With {.Name = "S1", .Port = mPort})
        ' The new project's only slave is the tree's first root node.
        Dim nodoSlave = CType(mForm.TV.Nodes(0), NodoSlave)
        Dim ma As New MemoryArea With {.Name = "HR", .Type = DataModel.HoldingRegisters, .Length = 20}
        mForm.AddMemoryArea(nodoSlave, ma)
        ' AddressBase1 n is register n-1. Intero takes register 0, Reale 1-2, Testo 3-6 (8
        ' characters, two per register), Bit bit 3 of register 8, Sim register 9, Vettore 10-12
        ' and Fisso 13, as the tests' reads show.
        For Each v In {New Variable With {.Name = "Intero", .DataType = ModbusSlaveDataType.INT16, .AddressBase1 = 1},
                       New Variable With {.Name = "Reale", .DataType = ModbusSlaveDataType.REAL, .AddressBase1 = 2},
                       New Variable With {.Name = "Testo", .DataType = ModbusSlaveDataType.StringLeft2, .AddressBase1 = 4, .Length = 8},
                       New Variable With {.Name = "Bit", .DataType = ModbusSlaveDataType.B_2, .AddressBase1 = 9, .Bit = 3},
                       New Variable With {.Name = "Sim", .DataType = ModbusSlaveDataType.INT16, .AddressBase1 = 10, .Simulation = SimulationType.Ramp},
                       New Variable With {.Name = "Vettore", .DataType = ModbusSlaveDataType.ArrayINT16, .AddressBase1 = 11, .Length = 3},
                       New Variable With {.Name = "Fisso", .DataType = ModbusSlaveDataType.UINT16, .AddressBase1 = 14, .IsWritable = False}}
            ma.Variables.Add(v)
        Next
        ' ToDictionary throws on a repeated name, so the names above must stay distinct.
        mVars = ma.Variables.ToDictionary(Function(v) v.Name)
        ' Selecting the memory-area node fills grdVariabili with these variables; Shown and Enter
        ' look up their rows there.
        mForm.TV.SelectedNode = nodoSlave.Nodes(0)
        mForm.TabControl.SelectedTab = mForm.tpVariabili
    End Sub

#Region "Helpers"

    Private Sub Ui(a As Action)
        ' Invoke blocks until the action has run on the UI thread, so any exception surfaces here.
        mForm.Invoke(a)
    End Sub

    Private Function Ui(Of T)(f As Func(Of T)) As T
        ' Invoke returns Object, cast back to the function's type.
        Return CType(mForm.Invoke(f), T)
    End Function

    ''' <summary>
    ''' Polls every 50 ms and fails after 15 s. It is Shared so that MainWindow can use it as well.
    ''' </summary>
    Friend Shared Sub Until(condition As Func(Of Boolean))
        Dim sw = Stopwatch.StartNew()
        While Not condition()
            Assert.True(sw.ElapsedMilliseconds < 15000, "timed out")
            Thread.Sleep(50)
        End While
    End Sub

    Private Function ReadRegisters(address As Integer, count As Integer) As UShort()
        ' Function code 3 reads holding registers; each value is narrowed to UShort.
        Return Registers(mPort, 3, address, count).Select(Function(v) CUShort(v)).ToArray()
    End Function

    Private Sub WriteRegister(address As Integer, value As UShort)
        ' Function code 6 writes one register. A normal reply echoes 6 as its first byte, while an
        ' exception reply would start with 0x86.
        Assert.Equal(6, Request(mPort, 6, address, value)(0))
    End Sub

    ''' <summary>
    ''' True only for a SocketException, meaning nothing listens on the slave's port; any other
    ''' exception propagates.
    ''' </summary>
    Private Function Refused() As Boolean
        Try
            Request(mPort, 3, 0, 1)
            Return False
        Catch ex As SocketException
            Return True
        End Try
    End Function

    ''' <summary>The value the grid shows in its Valore column for a variable.</summary>
    Private Function Shown(name As String) As Object
        Return Ui(Function()
                      Dim g = mForm.grdVariabili
                      ' Data rows begin after the fixed rows; First throws if no row is bound to
                      ' the named variable.
                      Dim r = Enumerable.Range(g.Rows.Fixed, mVars.Count).First(Function(i) CType(g.Rows(i).DataSource, Variable).Name = name)
                      Return CType(g.Rows(r).DataSource, Variable).Value
                  End Function)
    End Function

    ''' <summary>Types text into the grid's new-value cell of a variable, as a user does; refresh runs between typing and Enter.</summary>
    Private Sub Enter(name As String, text As String, Optional refresh As Action = Nothing)
        Ui(Sub()
               Dim g = mForm.grdVariabili
               g.Row = Enumerable.Range(g.Rows.Fixed, mVars.Count).First(Function(i) CType(g.Rows(i).DataSource, Variable).Name = name)
               ' Column 2 is the new-value column, which is visible only while the driver runs.
               g.Col = 2
               ' The first character is sent as a key press, which opens the grid's editor the way
               ' typing would.
               GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New KeyPressEventArgs(text(0))})
               ' Single fails unless exactly one editor TextBox is visible.
               Dim editor = g.Controls.OfType(Of TextBox)().Single(Function(t) t.Visible)
               ' Overwrites whatever the key press put there with the full text.
               editor.Text = text
               refresh?.Invoke()
               ' Enter on the editor commits the typed value. refresh has already run while the
               ' editor was open.
               GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(editor, {New KeyEventArgs(Keys.Enter)})
           End Sub)
    End Sub

    Private ReadOnly Property NodeManager As Landador.OPCUA.Server.LandadorNodeManager
        Get
            Return modMain.LandadorApplication.ServerOPC.Server.LandadorNodeManager
        End Get
    End Property

    Private Function OpcWrite(path As String, value As Object) As UInteger
        ' String identifier in the node manager's namespace; NumericRange.Empty writes the whole
        ' value. Code is compared with StatusCodes constants.
        Return NodeManager.Write(New NodeId(path, NodeManager.NamespaceIndex), NumericRange.Empty, value).Code
    End Function

#End Region

    <Fact>
    Public Sub StartServesModbusMastersAndStopEndsIt()
        Assert.True(Refused())
        Ui(Sub()
               mVars("Intero").Value = 1234 : mVars("Reale").Value = 3.5F : mVars("Testo").Value = "HELLO" : mVars("Bit").Value = True
               mForm.msStart.PerformClick()
           End Sub)
        Assert.True(modMain.LandadorApplication.DriverAvviato)
        ' While the driver runs, the new-value column is shown, adding variables is disabled, and
        ' ctlMA shows the selected node.
        Assert.True(Ui(Function() mForm.grdVariabili.Cols(2).Visible AndAlso Not mForm.msAddVariabile.Enabled AndAlso mForm.ctlMA.NodoMemoryArea Is mForm.TV.SelectedNode))

        ' The master finds the values the grid shows.
        Dim regs = ReadRegisters(0, 9)
        Assert.Equal(Shown("Intero"), CShort(regs(0)))
        ' The high word comes first. 3.5F is 0x40600000, so register 1 is 0x4060 and register 2 is
        ' 0.
        Assert.Equal(Shown("Reale"), BitConverter.ToSingle(BitConverter.GetBytes(CInt(regs(1)) << 16 Or regs(2)), 0))
        ' Two characters per register, high byte first. "HELLO" gives 0x4845, 0x4C4C and 0x4F00,
        ' plus a zero register; the trailing NULs are trimmed.
        Assert.Equal(Shown("Testo"), String.Concat(regs.Skip(3).Take(4).Select(Function(w) ChrW(w >> 8) & ChrW(w And &HFF))).TrimEnd(ChrW(0)))
        ' Bit 3 is mask 8.
        Assert.Equal(Shown("Bit"), (regs(8) And 8) <> 0)

        ' A master's write reaches the grid; the simulated variable moves.
        WriteRegister(0, &HFFD6US)
        Assert.Equal(CShort(-42), Shown("Intero"))
        Dim sim = CShort(Shown("Sim"))
        ' Waits both for the ramp to move and for register 9 to match the grid.
        Until(Function() CShort(Shown("Sim")) <> sim AndAlso CShort(ReadRegisters(9, 1)(0)) = CShort(Shown("Sim")))

        Ui(Sub() mForm.msStop.PerformClick())
        Assert.False(modMain.LandadorApplication.DriverAvviato)
        Assert.False(Ui(Function() mForm.grdVariabili.Cols(2).Visible))
        Assert.True(Ui(Function() mForm.msAddVariabile.Enabled))
        Assert.True(Refused())
        sim = CShort(Shown("Sim"))
        ' The ramp value still being the same after 1.2 s shows the simulation stopped along with
        ' the driver.
        Thread.Sleep(1200)
        Assert.Equal(sim, Shown("Sim"))
    End Sub

    <Fact>
    Public Sub NewValueColumnWritesTheVariable()
        Ui(Sub() mForm.msStart.PerformClick())
        Enter("Intero", "5;6")
        Assert.Equal(5US, ReadRegisters(0, 1)(0))
        Enter("Vettore", "1;2;3")
        Assert.Equal({1US, 2US, 3US}, ReadRegisters(10, 3))
        ' A wrong count of items, or a value of the wrong type, leaves the variable as it was.
        Enter("Vettore", "7;8")
        Enter("Intero", "abc")
        Assert.Equal({5US, 0US}, ReadRegisters(0, 2))
        Assert.Equal({1US, 2US, 3US}, ReadRegisters(10, 3))
        ' The live refresh of the grid does not lose a value being typed.
        Enter("Testo", "CIAO", Sub() mForm.AggiornaGrids())
        Assert.Equal("CIAO", Shown("Testo"))
        ' "CIAO" becomes 0x43 0x49 ("CI") and 0x41 0x4F ("AO").
        Assert.Equal({&H4349US, &H414FUS}, ReadRegisters(3, 2))
    End Sub

    <Fact>
    Public Sub OpcTagsFollowStartAndStop()
        ' Tag paths are slave.area.variable.
        Dim paths = mVars.Keys.Select(Function(n) "S1.HR." & n).ToArray()
        Assert.All(paths, Sub(p) Assert.Null(NodeManager.Find(p)))
        Ui(Sub()
               mVars("Reale").Value = 2.5F
               mForm.msStart.PerformClick()
           End Sub)
        Assert.All(paths, Sub(p) Assert.NotNull(NodeManager.Find(p)))
        Dim reale = CType(NodeManager.Find("S1.HR.Reale"), BaseDataVariableState)
        Assert.Equal(2.5F, reale.Value)
        ' Vettore's tag holds a Short array with one zero per item.
        Assert.Equal(New Short() {0, 0, 0}, CType(NodeManager.Find("S1.HR.Vettore"), BaseDataVariableState).Value)

        ' A master's write is published on the tag.
        WriteRegister(1, &H4120US)
        ' Asserted straight after the write, with no polling.
        Assert.Equal(10.0F, reale.Value)

        Ui(Sub() mForm.msStop.PerformClick())
        Assert.All(paths, Sub(p) Assert.Null(NodeManager.Find(p)))
        ' Stopping removes the slave's own node too, not only its variables.
        Assert.Null(NodeManager.Find("S1"))
        ' Started again: the tags come back with the values.
        Ui(Sub() mForm.msStart.PerformClick())
        ' The value written while running survives a Stop and a new Start.
        Assert.Equal(10.0F, CType(NodeManager.Find("S1.HR.Reale"), BaseDataVariableState).Value)
    End Sub

    <Fact>
    Public Sub OpcWriteReachesTheModbusVariable()
        Ui(Sub() mForm.msStart.PerformClick())
        Assert.Equal(StatusCodes.Good, OpcWrite("S1.HR.Intero", CShort(77)))
        Assert.Equal(StatusCodes.Good, OpcWrite("S1.HR.Vettore", New Short() {4, 5, 6}))
        Assert.Equal(StatusCodes.Good, OpcWrite("S1.HR.Testo", "OPC"))
        Assert.Equal(CShort(77), Shown("Intero"))
        ' "OPC" fills registers 3-4 as 0x4F50 ("OP") and 0x4300 ("C" and a NUL); registers 1-2
        ' (Reale) stay 0.
        Assert.Equal({77US, 0US, 0US, &H4F50US, &H4300US}, ReadRegisters(0, 5))
        Assert.Equal({4US, 5US, 6US}, ReadRegisters(10, 3))
        ' Wrong type, or a variable that is not writable: refused, nothing changes.
        Assert.Equal(StatusCodes.BadTypeMismatch, OpcWrite("S1.HR.Intero", "x"))
        ' Fisso was created with IsWritable = False.
        Assert.Equal(StatusCodes.BadNotWritable, OpcWrite("S1.HR.Fisso", 9US))
        Assert.Equal({77US}, ReadRegisters(0, 1))
        ' Register 13 is Fisso's, unchanged at 0.
        Assert.Equal({0US}, ReadRegisters(13, 1))
    End Sub

End Class
