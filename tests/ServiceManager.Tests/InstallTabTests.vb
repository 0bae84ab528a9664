Imports System.Security.Principal
Imports Landador
Imports Landador.Extensions
Imports Landador.Risorse

''' <summary>The main window runs alone: its tests show it and drive the one service of the machine.</summary>
<CollectionDefinition("Service Manager window", DisableParallelization:=True)>
Public Class ManagerWindowCollection
End Class

''' <summary>
''' The Service Manager's Install tab on the Service Control Manager stand-in, shown as the program shows it:
''' install, start, connect to, stop and uninstall 003's service (bin/ModbusSlaveUA.exe under mono-service),
''' and the tab's rules. The service's machine-wide files are put back afterwards, its per-user ones go to a
''' temporary folder.
''' </summary>
<Collection("Service Manager window")>
Public Class InstallTabTests

    Private ReadOnly mLog As New List(Of String)

    Private Function Open() As frmMain
        modMain.Init()
        FormMain.Show()
        ServiceLogger.SendLogDelegate = Sub(s, t) mLog.Add(s)
        Return FormMain
    End Function

    ''' <summary>Runs the window's messages (timers, callbacks) until the condition holds.</summary>
    Private Shared Sub Pump(cond As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim sw = Diagnostics.Stopwatch.StartNew()
        Do Until cond()
            Assert.True(sw.Elapsed.TotalSeconds < seconds, "timed out")
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Held while the service's machine-wide files are in use (003's service tests use them too, from another
    ''' process): a loopback port that one process at a time can listen on.
    ''' </summary>
    Private Shared Function LockServiceFiles() As Net.Sockets.TcpListener
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 15039)
        Pump(Function()
                 Try
                     l.Start()
                     Return True
                 Catch ex As Net.Sockets.SocketException
                     Return False
                 End Try
             End Function, 300)
        Return l
    End Function

    Private Shared Sub AssertTab(f As frmMain, installed As String, state As String, install As Boolean, uninstall As Boolean, start As Boolean, [stop] As Boolean)
        Assert.Equal(installed, f.lblIsInstalled.Text)
        Assert.Equal(state, f.lblStatoServizio.Text)
        Assert.Equal({install, uninstall, start, [stop]}, {f.btnInstalla.Enabled, f.btnDisinstalla.Enabled, f.btnServiceStart.Enabled, f.btnServiceStop.Enabled})
        Assert.False(f.lblAvvertimento.Visible)
    End Sub

    <Fact>
    Public Sub InstallStartControlStopAndUninstallTheService()
        Dim lock = LockServiceFiles()
        Dim dir = Path.Combine(Path.GetTempPath(), System.Guid.NewGuid().ToString("N"))
        Dim common = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Dim srvFolder = Directory.CreateDirectory(Path.Combine(common, "Landador S.r.l.", "Modbus Slave UA")).FullName
        Dim saved = Directory.GetFiles(srvFolder).Concat({Path.Combine(common, "Landador", "urlacl.txt"), Path.Combine(common, "WindowsFirewall", "rules.txt")}) _
            .ToDictionary(Function(x) x, Function(x) If(File.Exists(x), File.ReadAllBytes(x), Nothing))
        Dim oldConfig = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Directory.CreateDirectory(dir)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", dir)
        ' The service's settings: channel on start, application not started, an empty project.
        Dim project = Path.Combine(dir, "empty.mosX")
        File.WriteAllText(project, "<Project />")
        Call New ServiceSettings(Path.Combine(srvFolder, "ModbusSlaveUASrv.ini")) With {.StartAppOnStart = False, .ProjectFile = project}.Save()
        Dim appLog As New List(Of String)
        Dim f = Open()
        ApplicationLogger.SendLogDelegate = Sub(s, t) appLog.Add(s)
        Setting.ServiceFilePath = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "ModbusSlaveUA.exe"))
        f.txtServer.Text = "localhost:8358"
        Try
            AssertTab(f, Testi.ServiceNotInstalled, "", True, False, False, False)
            f.btnInstalla.PerformClick()
            Assert.Contains(mLog, Function(l) l.Contains("ModbusSlaveUAService"))
            AssertTab(f, Testi.ServiceInstalled, Testi.SrvStateStopped, False, True, True, False)

            Dim srvLog = Path.Combine(srvFolder, "ModbusSlaveUASrv.log")
            Dim logLength = If(File.Exists(srvLog), New FileInfo(srvLog).Length, 0)
            f.btnServiceStart.PerformClick()
            AssertTab(f, Testi.ServiceInstalled, Testi.SrvStateRunning, False, False, False, True)

            ' Connect once the service has opened its channel; the settings and the status arrive.
            Dim connect = Sub()
                              f.TabControl.SelectedTab = f.tpConnect
                              Pump(Function()
                                       If f.btnConnetti.Enabled Then f.btnConnetti.PerformClick()
                                       Return f.ClientChannelConnected
                                   End Function)
                          End Sub
            connect()
            Pump(Function() f.lblProjectFile.Text = project AndAlso f.lblStatoApplicazione.Text = Testi.ApplicationStopped)
            Assert.False(f.chkStartAppOnStart.Checked)
            Assert.True(f.chkStartChannelOnStart.Checked)
            Assert.True(New FileInfo(srvLog).Length > logLength)

            f.btnStartApplication.PerformClick()
            Pump(Function() f.lblStatoApplicazione.Text = Testi.ApplicationStarted AndAlso appLog.Count > 0)
            f.btnStopApplication.PerformClick()
            Pump(Function() f.lblStatoApplicazione.Text = Testi.ApplicationStopped)

            ' File > Exit while connected ends the session; the program's end then drops its connection, once the
            ' service has had the time a process takes to end to finish the disconnect (dropped sooner, Mono's
            ' service sometimes leaves the next connection unanswered). Then a new Service Manager connects.
            Dim oldChannel = CType(f.ClientChannel, ServiceModel.ICommunicationObject)
            Dim lines = File.ReadAllLines(srvLog).Length
            f.msFileEsci.PerformClick()
            Pump(Function() File.ReadAllLines(srvLog).Skip(lines).Any(Function(l) l.Contains("Client disconnesso")))
            Threading.Thread.Sleep(500)
            oldChannel.Abort()
            f = Open()
            connect()

            ' Stopping the service closes the Service Manager's channel and ends the whole stop sequence.
            f.TabControl.SelectedTab = f.tpInstall
            f.btnServiceStop.PerformClick()
            Pump(Function() f.lblStatoServizio.Text = Testi.SrvStateStopped AndAlso Not f.ClientChannelConnected)
            Assert.EndsWith("ModbusSlaveUAService arrestato", File.ReadAllLines(srvLog).Last())
            Assert.True(f.btnConnetti.Enabled)
            AssertTab(f, Testi.ServiceInstalled, Testi.SrvStateStopped, False, True, True, False)
        Finally
            f.TabControl.SelectedTab = f.tpInstall
            If f.btnServiceStop.Enabled Then
                f.btnServiceStop.PerformClick()
                Pump(Function() f.btnDisinstalla.Enabled)
            End If
            If f.btnDisinstalla.Enabled Then f.btnDisinstalla.PerformClick()
            f.Dispose()
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", oldConfig)
            For Each x In Directory.GetFiles(srvFolder).Where(Function(n) Not saved.ContainsKey(n))
                File.Delete(x)
            Next
            For Each kv In saved
                If kv.Value Is Nothing Then File.Delete(kv.Key) Else File.WriteAllBytes(kv.Key, kv.Value)
            Next
            Directory.Delete(dir, True)
            lock.Stop()
        End Try
        AssertTab(f, Testi.ServiceNotInstalled, "", True, False, False, False)
    End Sub

    <Fact>
    Public Sub NonAdministratorHasNoServiceButtonsAndIsWarned()
        Dim f = Open()
        Try
            ' As the "nobody" user the once-a-second refresh finds no administrator.
            Using New WindowsIdentity(New IntPtr(65534)).Impersonate()
                Pump(Function() f.lblAvvertimento.Visible, 5)
            End Using
            Assert.Equal({False, False, False, False}, {f.btnInstalla.Enabled, f.btnDisinstalla.Enabled, f.btnServiceStart.Enabled, f.btnServiceStop.Enabled})
            Assert.True(f.pbWarning.Visible)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub MissingServiceFileIsReportedInsteadOfInstalled()
        Dim f = Open()
        Try
            Setting.ServiceFilePath = Path.Combine(Path.GetTempPath(), System.Guid.NewGuid().ToString("N"), "ModbusSlaveUA.exe")
            f.btnInstalla.PerformClick()
            Assert.Equal({Testi.FileNotFound.FormatWith(Setting.ServiceFilePath)}, mLog)
            Assert.Same(f.tpLogSrv, f.TabControl.SelectedTab)
            Assert.Equal(Testi.ServiceNotInstalled, f.lblIsInstalled.Text)
        Finally
            f.Dispose()
        End Try
    End Sub

End Class
