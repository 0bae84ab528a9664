Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Landador.OPCUA.Controls
Imports Landador.OPCUA.Server
Imports Opc.Ua

''' <summary>LandadorServer started on 003's configuration, and the ServerCtl that shows it.</summary>
Public Class ServerTests

    ''' <summary>
    ''' Turning HTTPS on adds a second base address beside the TCP one.
    ''' </summary>
    Private ReadOnly mConfig As ApplicationConfiguration = TestServer.Config(New ServerConfig With {.HttpsEnable = True})

    <Fact>
    Public Sub StartBuildsTheCompanyRootAndOneEndpointPerAddressAndPolicy()
        Dim server = TestServer.Start(mConfig)
        Dim nm = server.LandadorNodeManager
        ' The node manager must be registered with the server's master node manager.
        Assert.Contains(nm, server.CurrentInstance.NodeManager.NodeManagers)
        Assert.Equal("Landador", nm.Root.DisplayName.Text)
        Assert.Equal("Landador", nm.Root.NodeId.Identifier)
        Assert.Empty(server.CurrentInstance.SessionManager.GetSessions())
        Assert.Empty(server.CurrentInstance.SubscriptionManager.GetSubscriptions())

        ' FixupAppConfig put the host name into 003's "localhost" addresses.
        Dim host = Opc.Ua.Utils.GetHostName().ToLowerInvariant()
        ' 30011 and 30010 are the default TCP and HTTPS ports.
        Dim urls = {"opc.tcp://" & host & ":30011/Landador/ModbusSlave", "https://" & host & ":30010/Landador/ModbusSlave"}
        Dim endpoints = server.GetEndpoints()
        ' Two addresses times four security policies gives 8 endpoints.
        Assert.Equal(8, endpoints.Count)
        For Each url In urls
            ' The policies must appear in this order for each URL.
            Assert.Equal({SecurityPolicies.None, SecurityPolicies.Basic256Sha256, SecurityPolicies.Aes128_Sha256_RsaOaep, SecurityPolicies.Aes256_Sha256_RsaPss},
                         endpoints.Where(Function(e) e.EndpointUrl = url).Select(Function(e) e.SecurityPolicyUri))
        Next
    End Sub

    <Fact>
    Public Sub FailedStartIsAFaultedTaskWithoutNodeManager()
        Dim server = TestServer.NewServer()
        ' With both security modes off there is no policy to offer.
        Dim t = server.StartAsync(TestServer.Config(New ServerConfig With {.SecurityModeNoneEnabled = False, .SecurityModeSignAndEncryptEnabled = False}))
        ' The task is checked without awaiting it, so the start must fail synchronously.
        Assert.True(t.IsFaulted)
        Assert.Null(server.LandadorNodeManager)
    End Sub

    <Fact>
    Public Sub ServerCtlListsEachEndpointUrlOnceAndEmptyGrids()
        Dim server = TestServer.Start(mConfig)
        Using ctl As New ServerCtl()
            ctl.Initialize(server, mConfig)
            ' Searches nested controls; Single requires exactly one match.
            Dim cmb = CType(ctl.Controls.Find("cmbUrl", True).Single(), ComboBox)
            Assert.Equal(mConfig.ServerConfiguration.BaseAddresses, cmb.Items.Cast(Of String)())
            Assert.Equal(0, cmb.SelectedIndex)
            For Each name In {"grdSession", "grdSubscription"}
                Dim grd = CType(ctl.Controls.Find(name, True).Single(), C1FlexGrid)
                ' Only fixed rows means no data rows: the new server has no session or
                ' subscription.
                Assert.Equal(grd.Rows.Fixed, grd.Rows.Count)
            Next
        End Using
    End Sub

End Class
