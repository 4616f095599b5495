<Collection("service")>
Public Class LabelTests
    ' A label shows its tag's value in its float format, follows a change, and shows its
    ' bad-quality text for a tag that the service doesn't know.
    <Fact>
    Public Sub ShowsValueFollowsChangeAndBadQuality()
        Dim data As New OPCControlsData
        data.WriteTag("Tank.Level.Value", 42.5)
        Dim level As New OPCControlsLabel With {.TextOPCSystems_Tag = "Tank.Level.Value"}
        Dim unknown As New OPCControlsLabel With {.TextOPCSystems_Tag = "No.Such.Value"}
        Using f = ShowForm(level, unknown)
            Assert.True(WaitUntil(Function() level.Text = "42.500"), level.Text)
            data.WriteTag("Tank.Level.Value", 61.25)
            Assert.True(WaitUntil(Function() level.Text = "61.250"), level.Text)
            Assert.Equal(unknown.TextOPCSystemsBadQualityText, unknown.Text)
        End Using
    End Sub
End Class
