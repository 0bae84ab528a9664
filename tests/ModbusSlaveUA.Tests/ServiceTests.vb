Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.ServiceProcess
Imports Landador
Imports Landador.Modbus
Imports Landador.Risorse
Imports Opc.Ua

''' <summary>
''' 003 run as mono-service runs it: in an AppDomain of its own, where Main finds itself non-interactive and
''' takes the service path (InitService; outside mono-service ServiceBase.Run returns at once), then the
''' service's OnStart; OnStop at the end. The tests' bodies run in that domain (ServiceSide). The service's
''' per-user files go to a temporary folder, its machine-wide ones are put back afterwards.
''' </summary>
Public Class ServiceFixture
    Implements IDisposable

    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), System.Guid.NewGuid().ToString("N"))
    Private ReadOnly mOldConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private ReadOnly mLock As TcpListener = LockServiceFiles()
    Private ReadOnly mDomain As AppDomain
    Private ReadOnly mSide As ServiceSide

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(mDir, "config"))
        mDomain = AppDomain.CreateDomain("ModbusSlaveUA service", Nothing, AppDomain.CurrentDomain.SetupInformation)
        mSide = CType(mDomain.CreateInstanceAndUnwrap(GetType(ServiceSide).Assembly.FullName, GetType(ServiceSide).FullName, False, BindingFlags.Default,
                                                      Nothing, {mDir}, Nothing, Nothing), ServiceSide)
        mSide.Start()
    End Sub

    ''' <summary>
    ''' Held while a test uses the service's machine-wide files (the Service Manager's tests use them too, from
    ''' another process): a loopback port that one process at a time can listen on.
    ''' </summary>
    Friend Shared Function LockServiceFiles() As TcpListener
        Dim l As New TcpListener(IPAddress.Loopback, 15039)
        ServiceSide.WaitFor(Function()
                                Try
                                    l.Start()
                                    Return True
                                Catch ex As SocketException
                                    Return False
                                End Try
                            End Function, 300000)
        Return l
    End Function

    ''' <summary>Runs a test body of ServiceSide in the service's domain.</summary>
    Friend Sub Run(test As String)
        mSide.Run(test)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mSide.Stop()
        AppDomain.Unload(mDomain)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", mOldConfig)
        Directory.Delete(mDir, True)
        mLock.Stop()
    End Sub

End Class

''' <summary>
''' The service's side, in its domain. The settings name a project with one slave: holding registers 0-9
''' (Fixed = 1234, Ramp simulated) and input registers 100-104 (In1 = -7).
''' </summary>
Partial Public Class ServiceSide
    Inherits MarshalByRefObject

    Private ReadOnly Dir As String
    Private ReadOnly ProjectFile As String
    Private ReadOnly Port As Integer = FreePort()
    Private ReadOnly mSaved As New Dictionary(Of String, Byte())

    Public Sub New(dir As String)
        Me.Dir = dir
        ProjectFile = Path.Combine(dir, "p.mosX")
    End Sub

    Private ReadOnly Property App As LandadorApplication
        Get
            Return modMain.LandadorApplication
        End Get
    End Property

    Public Sub Start()
        Dim common As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        For Each f In Directory.GetFiles(Configurazione.App.CartellaImpostazioniGlobali).Concat({Path.Combine(common, "Landador", "urlacl.txt"), Path.Combine(common, "WindowsFirewall", "rules.txt")})
            mSaved(f) = If(File.Exists(f), File.ReadAllBytes(f), Nothing)
        Next
        Directory.CreateDirectory(Dir)
        Dim slave As New ModbusSlave With {.Name = "Slave1", .Port = Port}
        Dim hr As New MemoryArea With {.Name = "HR", .Type = DataModel.HoldingRegisters, .Length = 10, .SaveValues = True}
        Dim ir As New MemoryArea With {.Name = "IR", .Type = DataModel.InputRegisters, .StartAddress = 100, .Length = 5, .SaveValues = True}
        slave.MemoryAreas.Add(hr)
        slave.MemoryAreas.Add(ir)
        hr.Variables.Add(New Variable With {.Name = "Fixed", .DataType = ModbusSlaveDataType.UINT16})
        hr.Variables.Add(New Variable With {.Name = "Ramp", .DataType = ModbusSlaveDataType.UINT16, .AddressBase1 = 2, .Simulation = SimulationType.Ramp, .SimulationMax = 1000})
        ir.Variables.Add(New Variable With {.Name = "In1", .DataType = ModbusSlaveDataType.INT16})
        hr.Variables(0).Value = 1234US
        ir.Variables(0).Value = -7S
        Dim p As New Driver.Project()
        p.Slaves.Add(slave)
        p.Save(ProjectFile)
        Call New ServiceSettings(App.FileImpostazioniSrv) With {.ProjectFile = ProjectFile, .StartChannelOnStart = False}.Save()

        modMain.Main()
        Service("OnStart", CObj(New String() {}))
        WaitFor(Function() App.ApplicationIsStarted)
    End Sub

    Public Sub [Stop]()
        Service("OnStop")
        For Each f In Directory.GetFiles(Configurazione.App.CartellaImpostazioniGlobali).Where(Function(x) Not mSaved.ContainsKey(x))
            File.Delete(f)
        Next
        For Each kv In mSaved
            If kv.Value Is Nothing Then File.Delete(kv.Key) Else File.WriteAllBytes(kv.Key, kv.Value)
        Next
    End Sub

    ''' <summary>Runs a test body; its failure comes back to the caller's domain as its text.</summary>
    Public Sub Run(test As String)
        Try
            GetType(ServiceSide).GetMethod(test, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Me, Nothing)
        Catch ex As TargetInvocationException
            Throw New Exception(ex.InnerException.ToString())
        End Try
    End Sub

    ''' <summary>Calls a ServiceBase handler of 003's service, as mono-service does.</summary>
    Private Sub Service(name As String, ParamArray args As Object())
        GetType(ServiceBase).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(App.LandadorService, args)
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    Friend Shared Sub WaitFor(cond As Func(Of Boolean), Optional ms As Integer = 20000)
        Dim sw = Diagnostics.Stopwatch.StartNew()
        Do Until cond()
            If sw.ElapsedMilliseconds > ms Then Throw New System.TimeoutException()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    Private Sub StartServesTheProjectToModbusMastersAndOpcUa()
        Assert.True(App.IsService)
        Assert.True(App.Progetto.Slaves.Single().IsConnected)
        Dim nm = App.ServerOPC.Server.LandadorNodeManager
        For Each id In {"Slave1.HR.Fixed", "Slave1.HR.Ramp", "Slave1.IR.In1", "IsRunning", "ProjectName", "UsedTags"}
            Assert.NotNull(nm.Find(id))
        Next
        Assert.Equal(True, CType(nm.Find("IsRunning"), BaseVariableState).Value)
        Assert.Equal(ProjectFile, CType(nm.Find("ProjectName"), BaseVariableState).Value)

        Dim hr = Registers(Port, 3, 0, 2)
        Assert.Equal(1234, hr(0))
        Assert.Equal({65529}, Registers(Port, 4, 100, 1))
        WaitFor(Function() Registers(Port, 3, 1, 1)(0) <> hr(1))

        ' A master's write is echoed, read back and reaches the variable's OPC UA tag.
        Assert.Equal({6, 0, 0, 17, 215}, Request(Port, 6, 0, 4567))
        Assert.Equal({4567}, Registers(Port, 3, 0, 1))
        WaitFor(Function() 4567US.Equals(CType(nm.Find("Slave1.HR.Fixed"), BaseVariableState).Value))
    End Sub

    Private Sub WritesOutsideTheHoldingRegistersGetIllegalDataAddress()
        Assert.Equal({&H86, 2}, Request(Port, 6, 500, 1))
        Assert.Equal({&H86, 2}, Request(Port, 6, 100, 1))
        Assert.Equal({&H83, 2}, Request(Port, 3, 9, 2))
    End Sub

    Private Sub MissingProjectFileGivesAnEmptyProjectAndIsLogged()
        Dim lines As New List(Of String)
        Dim push = App.Logger.SendLogDelegate
        App.Logger.SendLogDelegate = Sub(s, t) lines.Add(s)
        App.ApplicationIsStarted = False
        App.ServiceSetting.ProjectFile = Path.Combine(Dir, "missing.mosX")
        Try
            Assert.False(App.LeggiFileConfigurazione())
            Assert.Empty(App.Progetto.Slaves)
            Assert.Contains(TestiCommon.LoadRuntimeSettingError, lines)
            ' Starting is then abandoned: the application stays stopped.
            App.ApplicationIsStarted = True
            Assert.False(App.ApplicationIsStarted)
        Finally
            App.Logger.SendLogDelegate = push
            App.ServiceSetting.ProjectFile = ProjectFile
            App.ApplicationIsStarted = True
        End Try
        Assert.True(App.Progetto.Slaves.Single().IsConnected)
    End Sub

End Class

''' <summary>The service's tests run alone.</summary>
<CollectionDefinition("003 service", DisableParallelization:=True)>
Public Class ServiceCollection
    Implements ICollectionFixture(Of ServiceFixture)
End Class

<Collection("003 service")>
Public Class ServiceTests

    Private ReadOnly F As ServiceFixture

    Public Sub New(f As ServiceFixture)
        Me.F = f
    End Sub

    <Fact>
    Public Sub StartServesTheProjectToModbusMastersAndOpcUa()
        F.Run(NameOf(StartServesTheProjectToModbusMastersAndOpcUa))
    End Sub

    <Fact>
    Public Sub WritesOutsideTheHoldingRegistersGetIllegalDataAddress()
        F.Run(NameOf(WritesOutsideTheHoldingRegistersGetIllegalDataAddress))
    End Sub

    <Fact>
    Public Sub MissingProjectFileGivesAnEmptyProjectAndIsLogged()
        F.Run(NameOf(MissingProjectFileGivesAnEmptyProjectAndIsLogged))
    End Sub

End Class
