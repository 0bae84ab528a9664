Imports Landador
Imports Landador.Communication
Imports Landador.McLog
Imports Landador.Configurazione

''' <summary>The main window as modMain.Init builds it: address validation, the service's callbacks and the saved window place.</summary>
<Collection("Service Manager window")>
Public Class MainFormTests

    Public Sub New()
        ' Every test starts from a freshly initialised FormMain and Setting.
        modMain.Init()
    End Sub

    <Fact>
    Public Sub InvalidServerAddressDisablesConnect()
        ' A space in the host and a non-numeric port make the address invalid, which disables
        ' Connect. A valid address is written straight to Setting.Server.
        FormMain.txtServer.Text = "local host:x"
        Assert.False(FormMain.btnConnetti.Enabled)
        FormMain.txtServer.Text = "localhost:8358"
        Assert.True(FormMain.btnConnetti.Enabled)
        Assert.Equal("localhost:8358", Setting.Server)
    End Sub

    <Fact>
    Public Sub CallbacksUpdateTheForm()
        ' The handler is called directly, as the service's callbacks would be, and each call
        ' updates the shared FormMain.
        Dim handler As New ChannelCallbackHandler()
        handler.SendSettings(New ServiceSettings With {.StartAppOnStart = False, .ProjectFile = "/tmp/p.mosX", .Language = Languages.Inglese})
        Assert.False(FormMain.chkStartAppOnStart.Checked)
        Assert.Equal("/tmp/p.mosX", FormMain.lblProjectFile.Text)
        Assert.True(FormMain.rbInglese.Checked)

        Dim imp As New ImpostazioniLog()
        ' The status call sets the global flag and hands over the log settings object itself, not
        ' a copy.
        handler.ApplicationStatusChange(True, imp)
        Assert.True(ApplicationIsStarted)
        Assert.Same(imp, ApplicationLogger.Impostazioni)

        Dim lines As New List(Of String)
        ApplicationLogger.SendLogDelegate = Sub(str, tipo) lines.Add(str)
        handler.SendLog("application line", TipoLog.Informazioni)
        Assert.Contains("application line", lines)
    End Sub

    <Fact>
    Public Sub SavedWindowPlaceIsKeptWhenShown()
        ' The place is set before Show, and Show applies it, so Bounds matches exactly.
        Setting.SettingsFinestra = New ImpostazioniFinestra With {.Left = 60, .Top = 40, .Width = 420, .Height = 300}
        FormMain.Show()
        Assert.Equal(New Drawing.Rectangle(60, 40, 420, 300), FormMain.Bounds)
        FormMain.Dispose()
    End Sub

End Class
