Imports System.Diagnostics
Imports System.Reflection
Imports Landador.Driver
Imports Landador.HttpApi
Imports Landador.OPCUA.Server
Imports Landador.OPCUA.Utility
Imports Opc.Ua

''' <summary>
''' 003's console switches -I/-U and the rules they rest on. The reservation, firewall and certificate stand-ins keep
''' machine-wide files: every test here puts them back as they were. Other tests that change these files belong in the
''' same collection, so that none of them runs while another has them changed.
''' </summary>
<Collection("Machine-wide files")>
Public Class CommandLineTests
    Implements IDisposable

    ''' <summary>
    ''' The common ini, the reservation list and the certificate folder all sit under this root, so
    ''' every guarded path is built from it.
    ''' </summary>
    Private Shared ReadOnly Common As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    ''' <summary>
    ''' Run starts this assembly under mono, and the firewall checks look up the ports opened for
    ''' this same path.
    ''' </summary>
    Private Shared ReadOnly Exe As String = GetType(ServerConfigFunctions).Assembly.Location
    ''' <summary>
    ''' The -I switch puts its certificate files here. Dispose deletes any file here that was not
    ''' present when the test class was constructed.
    ''' </summary>
    Private Shared ReadOnly CertDir As String = Path.Combine(Common, "Landador", "CertificateStores", "PrivateKeys", "certs")
    ''' <summary>
    ''' The ini folder is the Company and Title attributes of the assembly joined as a path, so
    ''' changing those attributes moves the ini.
    ''' </summary>
    Private Shared ReadOnly Product As String = Path.Combine(GetType(ServerConfigFunctions).Assembly.GetCustomAttribute(Of AssemblyCompanyAttribute)().Company,
        GetType(ServerConfigFunctions).Assembly.GetCustomAttribute(Of AssemblyTitleAttribute)().Title)
    ''' <summary>
    ''' The child process reads its endpoints from this file, so each test writes a SettingsUA here
    ''' before calling Run.
    ''' </summary>
    Private Shared ReadOnly CommonIni As String = Path.Combine(Common, Product, "ModbusSlaveUA_Common.ini")
    Private Shared ReadOnly UrlAcl As String = Path.Combine(Common, "Landador", "urlacl.txt")

    ' The Service Manager's tests change these files too, from another process.
    Private ReadOnly mLock As Net.Sockets.TcpListener = ServiceFixture.LockServiceFiles()
    ''' <summary>
    ''' Holds each guarded path with its bytes at construction, or Nothing when the file did not
    ''' exist then. Dispose reads Nothing as "delete it".
    ''' </summary>
    Private ReadOnly mSaved As New Dictionary(Of String, Byte())

    Public Sub New()
        ' xUnit builds a new instance for each test, so this list is taken fresh every time. Any
        ' certificate made during the test is therefore missing from mSaved. If the folder does
        ' not exist, no certificate files are added.
        Dim files = {CommonIni, CommonIni & ".bak", UrlAcl, WindowsFirewall.FirewallPolicy.RulesFile}.Concat(If(Directory.Exists(CertDir), Directory.GetFiles(CertDir), New String() {}))
        For Each f In files
            mSaved(f) = If(File.Exists(f), File.ReadAllBytes(f), Nothing)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(CertDir) Then
            ' Deletes the certificates the test created. Saved files are rewritten by the loop
            ' below.
            For Each f In Directory.GetFiles(CertDir).Where(Function(x) Not mSaved.ContainsKey(x))
                File.Delete(f)
            Next
        End If
        For Each kv In mSaved
            ' Nothing means the file did not exist before the test, so whatever the test left at
            ' that path is removed.
            If kv.Value Is Nothing Then
                File.Delete(kv.Key)
            Else
                ' The file's folder may have gone while the test ran, so it is recreated before
                ' the bytes are written back.
                Directory.CreateDirectory(Path.GetDirectoryName(kv.Key))
                File.WriteAllBytes(kv.Key, kv.Value)
            End If
        Next
        ' The listener is stopped only after every file is restored. Until then the other
        ' process's tests stay locked out.
        mLock.Stop()
    End Sub

    Private Shared Function Run(switch As String) As String
        ' The exe path is quoted so that a path with spaces stays one argument. MONO_IOMAP=all
        ' lets Mono resolve Windows-style paths.
        Dim psi As New ProcessStartInfo("mono", """" & Exe & """ " & switch) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            ' Output is read to the end before waiting, so a full redirected pipe cannot stall the
            ' child. The child must then exit within 60 seconds with code 0.
            Dim out = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(60000))
            Assert.Equal(0, p.ExitCode)
            Return out
        End Using
    End Function

    Private Shared Function Reservations() As String()
        ' Only URLs containing /Landador/ModbusSlave/ are kept, so other reservations on the
        ' machine do not affect the equality asserts.
        Return UrlReservation.GetAll().Select(Function(r) r.Url).Where(Function(u) u.Contains("/Landador/ModbusSlave/")).ToArray()
    End Function

    Private Shared Function HasCertificate() As Boolean
        ' A certificate counts when its file name starts with the server's subject name followed
        ' by a comma.
        Return Directory.Exists(CertDir) AndAlso Directory.GetFiles(CertDir, "CN=Landador OPC Server UA Modbus Slave,*").Any()
    End Function

    <Fact>
    Public Sub InstallAndUninstallSwitchesSetAndRemoveReservationFirewallAndCertificate()
        ' Only an administrator's switches are taken; anyone else would get the window.
        If Not Utils.UserUtils.IsAdministrator() Then Return
        ' HTTPS is on 48110 and TCP on 48111. Only the HTTPS endpoint gets a URL reservation, but
        ' both ports are opened in the firewall.
        Dim sc As New SettingsUA()
        sc.ServerConfig = New ServerConfig With {.HttpsEnable = True, .HttpsPort = 48110, .TcpEnable = True, .TcpPort = 48111}
        sc.Save(CommonIni)

        Dim out = Run("-I")
        Assert.Contains("Installazione in corso...", out)
        Assert.Contains("Installazione compleatata.", out)
        Assert.Equal({"https://+:48110/Landador/ModbusSlave/"}, Reservations())
        Assert.Equal({48110, 48111}, ConfigUtils.GetFirewallAccess(Exe).ToArray())
        Assert.True(HasCertificate())

        ' HTTPS off: the reservation goes and its port is closed.
        sc.ServerConfig.HttpsEnable = False
        sc.Save(CommonIni)
        ' The test expects the lower-case -i to act as -I, and it rereads the ini just saved.
        Run("-i")
        Assert.Empty(Reservations())
        Assert.Equal({48111}, ConfigUtils.GetFirewallAccess(Exe).ToArray())

        ' An unknown switch only ends the program.
        Assert.DoesNotContain("Installazione", Run("-X"))
        ' After an unknown switch, the firewall still shows only 48111 from the previous run.
        Assert.Equal({48111}, ConfigUtils.GetFirewallAccess(Exe).ToArray())

        out = Run("-U")
        Assert.Contains("Disinstallazione compleatata.", out)
        Assert.Empty(Reservations())
        Assert.Empty(ConfigUtils.GetFirewallAccess(Exe).ToArray())
        ' -U removes the reservation, every firewall port of the exe and the certificate.
        Assert.False(HasCertificate())
    End Sub

    <Theory>
    <InlineData(True, True)>
    <InlineData(True, False)>
    <InlineData(False, True)>
    <InlineData(False, False)>
    Public Sub ReservationAndFirewallFollowTheEnabledEndpoints(https As Boolean, tcp As Boolean)
        ' The ports differ from those of the first test. Each InlineData case sets its own flags.
        Dim sc As New ServerConfig With {.HttpsEnable = https, .HttpsPort = 48120, .TcpEnable = tcp, .TcpPort = 48121}
        Dim before = ServerConfigFunctions.GetFirewallAccessPorts()
        ' Without elevation, SetFirewallAccessPorts returns the same list that
        ' GetFirewallAccessPorts gave before.
        If Not Utils.UserUtils.IsAdministrator() Then
            ' Without elevation nothing is changed.
            Assert.Equal(before, ServerConfigFunctions.SetFirewallAccessPorts(sc))
            Return
        End If
        ' A port set before and no longer enabled is closed.
        ConfigUtils.SetFirewallAccess(Configurazione.App.Path, New List(Of Integer) From {48122})
        Dim log As New McLog.Log("test", False)
        ServerConfigFunctions.UpdateReservation(log, sc)
        Dim expected = If(https, {"https://+:48120/Landador/ModbusSlave/"}, New String() {})
        Assert.Equal(expected, Reservations())
        ' GetReservation gives the single reservation URL, or "" when HTTPS is off.
        Assert.Equal(If(https, expected(0), ""), ServerConfigFunctions.GetReservation())
        If https Then Assert.Equal({"Users", "Administrators"}, UrlReservation.GetAll().Single(Function(r) r.Url = expected(0)).Users)

        ' Expected order is HTTPS then TCP; with both on, {48120, 48121}. The read-back list is
        ' compared sorted.
        Dim ports = If(https, {48120}, New Integer() {}).Concat(If(tcp, {48121}, New Integer() {})).ToList()
        Assert.Equal(ports, ServerConfigFunctions.SetFirewallAccessPorts(sc))
        Assert.Equal(ports.OrderBy(Function(p) p).ToList(), ServerConfigFunctions.GetFirewallAccessPorts())

        ' Clears both, so the next InlineData case starts with no reservation and no ports.
        ServerConfigFunctions.DeleteReservation()
        ServerConfigFunctions.RemoveFirewallAccessPorts()
        Assert.Empty(Reservations())
        Assert.Empty(ServerConfigFunctions.GetFirewallAccessPorts())
    End Sub

    <Fact>
    Public Sub ServerConfigurationOffersOnePolicyPerEnabledModeAndAlgorithmAndOneTokenPerEnabledAuthentication()
        Dim algorithms = {SecurityPolicies.Basic256Sha256, SecurityPolicies.Aes128_Sha256_RsaOaep, SecurityPolicies.Aes256_Sha256_RsaPss}
        ' Flags 0 to 7 cover every combination. Bit 0 drives None and Anonymous, bit 1 Sign and
        ' UserName, bit 2 SignAndEncrypt and Certificate. For example, flags=5 expects four
        ' policies (None, then three SignAndEncrypt) and the tokens Anonymous and Certificate.
        For flags = 0 To 7
            Dim f0 = (flags And 1) <> 0, f1 = (flags And 2) <> 0, f2 = (flags And 4) <> 0
            Dim cfg = ServerConfigFunctions.GetServerConfiguration(New ServerConfig With {
                .SecurityModeNoneEnabled = f0, .SecurityModeSignEnabled = f1, .SecurityModeSignAndEncryptEnabled = f2,
                .AuthenticationAnonymousEnabled = f0, .AuthenticationUserNameEnabled = f1, .AuthenticationCertificateEnabled = f2})
            Dim policies As New List(Of String)
            If f0 Then policies.Add(MessageSecurityMode.None & " " & SecurityPolicies.None)
            ' Sign and SignAndEncrypt each give one policy per algorithm, in the order of the
            ' algorithms array.
            If f1 Then policies.AddRange(algorithms.Select(Function(a) MessageSecurityMode.Sign & " " & a))
            If f2 Then policies.AddRange(algorithms.Select(Function(a) MessageSecurityMode.SignAndEncrypt & " " & a))
            ' Lists are compared in order, so the policies must come None, Sign, SignAndEncrypt.
            Assert.Equal(policies, cfg.SecurityPolicies.Select(Function(p) p.SecurityMode & " " & p.SecurityPolicyUri).ToList())
            Dim tokens As New List(Of UserTokenType)
            If f0 Then tokens.Add(UserTokenType.Anonymous)
            If f1 Then tokens.Add(UserTokenType.UserName)
            If f2 Then tokens.Add(UserTokenType.Certificate)
            Assert.Equal(tokens, cfg.UserTokenPolicies.Select(Function(p) p.TokenType).ToList())
        Next
    End Sub

    <Theory>
    <InlineData(True, True, "opc.tcp://localhost:4841/Landador/ModbusSlave https://localhost:4843/Landador/ModbusSlave")>
    <InlineData(False, True, "https://localhost:4843/Landador/ModbusSlave")>
    <InlineData(True, False, "opc.tcp://localhost:4841/Landador/ModbusSlave")>
    <InlineData(False, False, "")>
    Public Sub BaseAddressesAreTcpThenHttpsOfTheEnabledEndpoints(tcp As Boolean, https As Boolean, expected As String)
        Dim sc As New ServerConfig With {.TcpEnable = tcp, .TcpPort = 4841, .HttpsEnable = https, .HttpsPort = 4843}
        Assert.Equal(expected, String.Join(" ", ServerConfigFunctions.GetBaseAddresses(sc)))
        ' GetServerConfiguration must list the same base addresses as GetBaseAddresses, TCP first.
        ' With both endpoints off, the list is empty.
        Assert.Equal(expected, String.Join(" ", ServerConfigFunctions.GetServerConfiguration(sc).BaseAddresses))
    End Sub

End Class
