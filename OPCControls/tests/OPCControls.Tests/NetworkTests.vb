<Collection("service")>
Public Class NetworkTests
    Private ReadOnly m_Service As ServiceFixture

    Public Sub New(ByVal Service As ServiceFixture)
        m_Service = Service
    End Sub

    ' Tags on a made-up node aliased to this machine, also written in other letter case,
    ' show their values on one form with a tag under this machine's own name (one destination on
    ' the service serves all these names). Each change on the service reaches its label, and no
    ' label shows bad quality while the service answers, past the watchdog time. The alias stays
    ' (process-wide), so the made-up name is never looked up.
    <Fact>
    Public Sub AliasedNodeShowsValue()
        Dim nodes As New OPCControlsNetworkNodes
        nodes.AddNetworkNodeAlias("PLANT7", "localhost")
        Dim data As New OPCControlsData
        Dim local As New OPCControlsLabel With {.TextOPCSystems_Tag = "Tank.Level.Value"}
        Dim aliased As New OPCControlsLabel With {.TextOPCSystems_Tag = "\\PLANT7\Tank.Setpoint.Value"}
        Dim lowerCase As New OPCControlsLabel With {.TextOPCSystems_Tag = "\\plant7\Recipe.Name.Value"}
        Dim labels = {local, aliased, lowerCase}
        Using f = ShowForm(labels)
            For round = 1 To 6
                data.WriteTag("Tank.Level.Value", round + 0.5)
                data.WriteTag("Tank.Setpoint.Value", round + 10.5)
                data.WriteTag("Recipe.Name.Value", "Batch " & round)
                Dim levelText = (round + 0.5).ToString("0.000"), setpointText = (round + 10.5).ToString("0.000"), nameText = "Batch " & round
                Dim shows = Function() local.Text = levelText AndAlso aliased.Text = setpointText AndAlso lowerCase.Text = nameText
                Assert.True(WaitUntil(shows), String.Join(" | ", labels.Select(Function(l) l.Text)))
                ' held, with no bad quality, while the service answers
                Assert.False(WaitUntil(Function() Not shows(), 2500), String.Join(" | ", labels.Select(Function(l) l.Text)))
            Next
        End Using
    End Sub

    ' With the service stopped, a bound label turns to its bad-quality text within the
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
