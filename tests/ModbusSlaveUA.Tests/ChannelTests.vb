Imports System.ServiceModel
Imports Landador
Imports Landador.McLog
Imports Landador.Risorse
Imports Ch = Landador.Communication

<Collection("003 service")>
Public Class ChannelTests

    Private ReadOnly F As ServiceFixture

    Public Sub New(f As ServiceFixture)
        Me.F = f
    End Sub

    <Fact>
    Public Sub ClientsGetSettingsStatusAndApplicationLog()
        F.Run(NameOf(ClientsGetSettingsStatusAndApplicationLog))
    End Sub

End Class

Partial Public Class ServiceSide

    ''' <summary>A connected client; its callbacks are queued as Boolean (status), ServiceSettings and String (log line).</summary>
    <CallbackBehavior(UseSynchronizationContext:=False, ConcurrencyMode:=ConcurrencyMode.Multiple)>
    Private Class Client
        Implements Ch.IServiceChannelCallback

        Friend ReadOnly Channel As Ch.IServiceChannel
        Private ReadOnly mEvents As New List(Of Object)

        Public Sub New(address As String)
            Channel = New DuplexChannelFactory(Of Ch.IServiceChannel)(New InstanceContext(Me), New NetTcpBinding(SecurityMode.None), address).CreateChannel()
            Channel.Connect()
        End Sub

        ''' <summary>Waits for the first callback of type T that matches, and takes it from the queue.</summary>
        Friend Function [Next](Of T)(Optional match As Func(Of T, Boolean) = Nothing) As T
            Dim r As T
            WaitFor(Function()
                        SyncLock mEvents
                            Dim i = mEvents.FindIndex(Function(e) TypeOf e Is T AndAlso (match Is Nothing OrElse match(CType(e, T))))
                            If i >= 0 Then r = CType(mEvents(i), T) : mEvents.RemoveAt(i)
                            Return i >= 0
                        End SyncLock
                    End Function)
            Return r
        End Function

        Private Sub Add(e As Object)
            SyncLock mEvents
                mEvents.Add(e)
            End SyncLock
        End Sub

        Public Sub ShutdownRequest() Implements Ch.IServiceChannelCallback.ShutdownRequest
        End Sub

        Public Sub ApplicationStatusChange(isStarted As Boolean, impLog As ImpostazioniLog) Implements Ch.IServiceChannelCallback.ApplicationStatusChange
            Add(isStarted)
        End Sub

        Public Sub SendSettings(serviceSetting As ServiceSettings) Implements Ch.IServiceChannelCallback.SendSettings
            Add(serviceSetting)
        End Sub

        Public Sub SendLog(str As String, tipo As TipoLog) Implements Ch.IServiceChannelCallback.SendLog
            Add(str)
        End Sub
    End Class

    ''' <summary>
    ''' 003's ServiceChannel hosted on a loopback port as the service hosts it (net.tcp, no security), and two
    ''' clients that speak its contract as the Service Manager does.
    ''' </summary>
    Private Sub ClientsGetSettingsStatusAndApplicationLog()
        Dim address = "net.tcp://localhost:" & FreePort() & "/ServiceServer"
        Dim host As New ServiceHost(GetType(Ch.ServiceChannel))
        host.AddServiceEndpoint(GetType(Ch.IServiceChannel), New NetTcpBinding(SecurityMode.None), address)
        host.Open()
        Dim a As New Client(address), b As New Client(address)
        Assert.Equal(2, Ch.ServiceChannel.ServiceChannels.Count)
        a.Channel.GetSettings()
        Dim s = a.Next(Of ServiceSettings)()
        Assert.Equal(ProjectFile, s.ProjectFile)

        ' While the application runs, new settings are saved and echoed, but the project stays.
        s.StartAppOnStart = False
        s.ProjectFile = Path.Combine(Dir, "missing.mosX")
        a.Channel.SetSettings(s)
        Assert.Equal(ProjectFile, a.Next(Of ServiceSettings)().ProjectFile)
        Assert.False(ServiceSettings.Restore(App.FileImpostazioniSrv).StartAppOnStart)

        ' Stop and start reach every client, with the application's log lines.
        a.Channel.StopApplication()
        Assert.False(a.Next(Of Boolean)())
        Assert.False(b.Next(Of Boolean)())
        b.Next(Of String)(Function(l) l = TestiCommon.strOPCServer4)

        ' Stopped, the project is read at once: a missing file leaves an empty project and is logged.
        a.Channel.SetSettings(s)
        Assert.Equal(s.ProjectFile, a.Next(Of ServiceSettings)().ProjectFile)
        a.Next(Of String)(Function(l) l = TestiCommon.LoadRuntimeSettingError)
        Assert.Empty(App.Progetto.Slaves)
        s.ProjectFile = ProjectFile
        a.Channel.SetSettings(s)
        a.Next(Of ServiceSettings)()
        Assert.Single(App.Progetto.Slaves)

        a.Channel.StartApplication()
        Assert.True(a.Next(Of Boolean)())
        Assert.True(b.Next(Of Boolean)())
        b.Next(Of String)(Function(l) l.StartsWith(TestiCommon.strOPCServer2))
        b.Channel.RefreshApplication()
        Assert.True(b.Next(Of Boolean)())

        a.Channel.SetAppSettings(New ImpostazioniLog With {.OpzioniLogFile = New OpzioniLog With {.Trace = True}})
        WaitFor(Function() App.Logger.Impostazioni.OpzioniLogFile.Trace)
        Assert.True(Settings.RestoreOrEmpty(App.FileImpostazioniApp).SettingsLog.OpzioniLogFile.Trace)

        a.Channel.Disconnect()
        b.Channel.Disconnect()
        WaitFor(Function() Ch.ServiceChannel.ServiceChannels.Count = 0)
        host.Close()
    End Sub

End Class
