<Collection("service")>
Public Class NetworkTests
    Private ReadOnly m_Service As ServiceFixture

    Public Sub New(ByVal Service As ServiceFixture)
        m_Service = Service
    End Sub

    ' Job 11: a tag on a made-up node, aliased to this machine, shows the value, also while the
    ' same tag is shown under this machine's own name (then both names share one connection). The
    ' alias stays (process-wide), so the made-up name is never looked up.
    <Fact>
    Public Sub AliasedNodeShowsValue()
        Dim nodes As New OPCControlsNetworkNodes
        nodes.AddNetworkNodeAlias("PLANT7", "localhost")
        Dim data As New OPCControlsData
        data.WriteTag("Tank.Setpoint.Value", 17.5)
        Dim local As New OPCControlsLabel With {.TextOPCSystems_Tag = "Tank.Setpoint.Value"}
        Using f = ShowForm(local)
            Assert.True(WaitUntil(Function() local.Text = "17.500"), local.Text)
            Dim aliased As New OPCControlsLabel With {.TextOPCSystems_Tag = "\\PLANT7\Tank.Setpoint.Value"}
            f.Controls.Add(aliased)
            Assert.True(WaitUntil(Function() aliased.Text = "17.500"), aliased.Text)
        End Using
    End Sub

    ' Job 13: with the service stopped, a bound label turns to its bad-quality text within the
    ' watchdog time; started again, the label shows the value once the client has reconnected.
    <Fact>
    Public Sub WatchdogShowsBadQualityAndRecovers()
        Dim name As New OPCControlsLabel With {.TextOPCSystems_Tag = "Recipe.Name.Value"}
        Dim up = True
        Try
            Using f = ShowForm(name)
                Dim v = CStr(ServiceFixture.ServiceValue("Recipe.Name.Value"))
                Assert.True(WaitUntil(Function() name.Text = v), name.Text)
                up = False
                m_Service.Stop()
                Assert.True(WaitUntil(Function() name.Text = name.TextOPCSystemsBadQualityText, 20000), name.Text)
                m_Service.Start()
                up = True
                v = CStr(ServiceFixture.ServiceValue("Recipe.Name.Value"))
                Assert.True(WaitUntil(Function() name.Text = v, 60000), name.Text)
            End Using
        Finally
            If Not up Then m_Service.Start()
        End Try
    End Sub
End Class
