Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Landador.Finestre
Imports Landador.McLog
Imports Landador.OPCUA.Server
Imports Landador.Security

''' <summary>
''' 003's OPC UA server configuration: SettingsUA's file (_Common.ini) with its users, and the Tools > Server
''' configuration dialog (frmConfigServer, frmUsers) on an application of its own. Serialized with the other tests
''' that draw forms (libgdiplus is not safe across threads) or change the machine-wide stand-in files.
''' </summary>
<Collection("003 shared state")>
Public Class ServerConfigTests
    Implements IDisposable

    Private ReadOnly mFile As String = Path.GetTempFileName()
    Private ReadOnly mApp As New LandadorApplication() With {.SettingUA = New SettingsUA(), .Logger = New Log("test", False)}

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(mFile)
    End Sub

    ''' <summary>Shows the dialog (owned, as the main window shows it), runs the test on it, closes it.</summary>
    Private Sub WithDialog(test As Action(Of frmConfigServer))
        Using owner As New Form, dlg As New frmConfigServer(mApp)
            dlg.Show(owner)
            test(dlg)
            dlg.Close()
        End Using
    End Sub

    ''' <summary>"Add OPC UA user": frmUsers for a server user, filled in and confirmed; False when OK stays disabled.</summary>
    Private Function AddServerUser(dlg As frmConfigServer, name As String, password As String) As Boolean
        Using fu As New frmUsers(mApp, True)
            fu.Show(dlg)
            fu.txtNome.Text = name
            fu.txtPassword.Text = password
            Dim ok = fu.NavigationBar.btnOK.Enabled
            If ok Then fu.NavigationBar.btnOK.PerformClick() Else fu.Close()
            Return ok
        End Using
    End Function

    Private Shared Function GridUsers(dlg As frmConfigServer) As String()
        Dim g = dlg.grdUser
        Return Enumerable.Range(g.Rows.Fixed, g.Rows.Count - g.Rows.Fixed).Select(Function(r) CType(g.Rows(r).DataSource, User).FullName).ToArray()
    End Function

    <Fact>
    Public Sub PortAndUserSetInTheDialogAreSavedToTheCommonFileForTheNextStart()
        ' OK also updates the URL reservation and firewall stand-ins (machine-wide files): they are put back after.
        Dim common = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Dim files = {mApp.FileImpostazioniUA, Path.Combine(common, "Landador", "urlacl.txt"), Path.Combine(common, "WindowsFirewall", "rules.txt")}
        Dim before = files.Select(Function(f) If(File.Exists(f), File.ReadAllBytes(f), Nothing)).ToArray()
        Try
            WithDialog(Sub(dlg)
                           dlg.txtTcpPort.Value = 30021
                           Assert.Equal("opc.tcp://localhost:30021/Landador/ModbusSlave", dlg.lblTcpAddress.Text)
                           Assert.True(AddServerUser(dlg, "operatore", "Segreto123"))
                           Assert.True(AddServerUser(dlg, "ospite", "Ospite1"))
                           Assert.Equal({"operatore", "ospite"}, GridUsers(dlg))
                           ' Delete removes the selected row.
                           dlg.tc.SelectedTab = dlg.tpUsers
                           dlg.grdUser.Row = dlg.grdUser.Rows.Fixed + 1
                           dlg.btnDeleteUsers.PerformClick()
                           Assert.Equal({"operatore"}, GridUsers(dlg))
                           ' Nothing is saved before OK.
                           Assert.Equal(30011US, mApp.SettingUA.ServerConfig.TcpPort)
                           Assert.Empty(mApp.SettingUA.ServerConfig.Users)
                           dlg.NavigationBar.btnOK.PerformClick()
                       End Sub)
            Dim saved = SettingsUA.Restore(mApp.FileImpostazioniUA).ServerConfig
            Assert.Equal(30021US, saved.TcpPort)
            Dim u = saved.Users.Single()
            Assert.Equal({"operatore", "Segreto123", "OPC UA Server"}, {u.Name, u.Password, u.UserType})
            ' The next start's endpoints come from the saved configuration.
            Assert.Equal({"opc.tcp://localhost:30021/Landador/ModbusSlave"}, Driver.ServerConfigFunctions.GetServerConfiguration(saved).BaseAddresses)
        Finally
            For i = 0 To files.Length - 1
                If before(i) Is Nothing Then File.Delete(files(i)) Else File.WriteAllBytes(files(i), before(i))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub DialogKeepsAnEndpointALoginMethodASecurityModeAndTwoPorts()
        mApp.SettingUA.ServerConfig.Users.Add(New User With {.Name = "operatore", .Password = "Segreto123"})
        WithDialog(Sub(dlg)
                       ' Unticking every security mode is refused: None comes back; None may go while another stays.
                       dlg.chkSecurityModeSignEncrypt.Checked = False
                       dlg.chkSecurityModeNone.Checked = False
                       Assert.True(dlg.chkSecurityModeNone.Checked)
                       dlg.chkSecurityModeSign.Checked = True
                       dlg.chkSecurityModeNone.Checked = False
                       Assert.False(dlg.chkSecurityModeNone.Checked)
                       ' The same for the login methods, with anonymous; each method's option follows it.
                       dlg.chkAuthenticationAnonymousEnabled.Checked = False
                       Assert.True(dlg.chkAuthenticationAnonymousEnabled.Checked)
                       Assert.False(dlg.chkEnableAccessToAllWindowsUsers.Enabled)
                       dlg.chkAuthenticationUserNameEnabled.Checked = True
                       dlg.chkAuthenticationAnonymousEnabled.Checked = False
                       Assert.False(dlg.chkAuthenticationAnonymousEnabled.Checked)
                       Assert.False(dlg.chkDisableWriteWithAnonymous.Enabled)
                       Assert.True(dlg.chkEnableAccessToAllWindowsUsers.Enabled)
                       ' Turning off the only endpoint turns the other one on.
                       dlg.chkTcpEnable.Checked = False
                       Assert.True(dlg.chkHttpsEnable.Checked)
                       ' The port of the other endpoint moves down when both would be the same.
                       dlg.txtHttpsPort.Value = dlg.txtTcpPort.Value
                       Assert.Equal({30011D, 30010D}, {dlg.txtHttpsPort.Value, dlg.txtTcpPort.Value})
                       Assert.Equal("https://localhost:30011/Landador/ModbusSlave", dlg.lblHttpsAddress.Text)
                       Assert.True(dlg.lblRestartRequested.Visible AndAlso dlg.NavigationBar.btnApply.Enabled)
                       ' A server user needs a name, a password, and a name no saved user has.
                       Assert.False(AddServerUser(dlg, "ospite", ""))
                       Assert.False(AddServerUser(dlg, "operatore", "Altra1"))
                       Assert.True(AddServerUser(dlg, "ospite", "Ospite1"))
                       Assert.Equal({"operatore", "ospite"}, GridUsers(dlg))
                       ' Nor may a user be renamed to it.
                       Using fu As New frmUsers(mApp, CType(dlg.grdUser.Rows(dlg.grdUser.Rows.Fixed + 1).DataSource, User))
                           fu.Show(dlg)
                           fu.txtNome.Text = "operatore"
                           Assert.False(fu.NavigationBar.btnOK.Enabled)
                           fu.Close()
                       End Using
                   End Sub)
        ' Closed without OK: nothing reached the settings.
        With mApp.SettingUA.ServerConfig
            Assert.True(.SecurityModeNoneEnabled AndAlso .SecurityModeSignAndEncryptEnabled AndAlso .TcpEnable AndAlso .AuthenticationAnonymousEnabled)
            Assert.Equal("operatore", .Users.Single().Name)
        End With
    End Sub

    <Fact>
    Public Sub EveryServerSettingComesBackFromTheSettingsFile()
        Dim s As New SettingsUA()
        Dim props = GetType(ServerConfig).GetProperties().Where(Function(p) p.Name <> "Users").ToArray()
        ' Every value moved off its default, so none can come back by chance.
        For Each p In props
            Dim v = p.GetValue(s.ServerConfig)
            p.SetValue(s.ServerConfig, If(TypeOf v Is Boolean, Not CBool(v), If(TypeOf v Is UShort, CObj(CUShort(CUShort(v) + 1US)), CObj(CInt(v) + 1))))
        Next
        s.ServerConfig.Users.Add(New User With {.Name = "operatore", .Password = "Segreto123", .IsReadonly = True, .Description = "prova"})
        s.ServerConfig.Users.Add(New User With {.SidType = SidType.User, .Name = "mario", .Caption = "PC\mario"})
        s.TransportQuotas.OperationTimeout = 1234
        s.TransportQuotas.MaxArrayLength = 99
        s.Save(mFile)

        Dim r = SettingsUA.Restore(mFile)
        For Each p In props
            Assert.Equal(p.GetValue(s.ServerConfig), p.GetValue(r.ServerConfig))
        Next
        Assert.Equal({1234, 99}, {r.TransportQuotas.OperationTimeout, r.TransportQuotas.MaxArrayLength})
        Assert.Equal({"operatore|Segreto123|True|prova|OPC UA Server", "PC\mario||False||Windows"},
                     r.ServerConfig.Users.Select(Function(u) String.Join("|", u.FullName, u.Password, u.IsReadonly, u.Description, u.UserType)))
    End Sub

    <Fact>
    Public Sub PasswordIsEncryptedInTheFileAndPlainInMemory()
        Dim s As New SettingsUA()
        s.ServerConfig.Users.Add(New User With {.Name = "operatore", .Password = "Segreto123"})
        s.ServerConfig.Users.Add(New User With {.Name = "ospite", .Password = "Ospite1"})
        s.Save(mFile)
        Dim stored = XDocument.Load(mFile).Descendants("Password").Select(Function(x) x.Value).ToArray()
        Assert.DoesNotContain("Segreto123", File.ReadAllText(mFile))
        Assert.All(stored, Sub(p) Assert.Matches("^[A-Za-z0-9+/]{20,}=*$", p))
        Assert.Equal({"Segreto123", "Ospite1"}, SettingsUA.Restore(mFile).ServerConfig.Users.Select(Function(u) u.Password))
        ' A stored password that does not decrypt comes back empty; the other users still load.
        File.WriteAllText(mFile, File.ReadAllText(mFile).Replace(stored(0), "QUJD"))
        Assert.Equal({"", "Ospite1"}, SettingsUA.Restore(mFile).ServerConfig.Users.Select(Function(u) u.Password))
    End Sub

    <Fact>
    Public Sub MissingOrBrokenSettingsFileGivesTheDefaultServer()
        File.WriteAllText(mFile, "<SettingsUA><ServerConfig><TcpPort>")
        For Each f In {mFile, mFile & ".none"}
            Dim sc = SettingsUA.RestoreOrEmpty(f).ServerConfig
            Assert.Equal({30010US, 30011US}, {sc.HttpsPort, sc.TcpPort})
            Assert.True(sc.TcpEnable AndAlso sc.SecurityModeNoneEnabled AndAlso sc.AuthenticationAnonymousEnabled)
        Next
    End Sub

End Class
