<Collection("service")>
Public Class TickerAndStatusTests
    ' The scrolling text joins its tag messages' values in order, each in its message's own
    ' format; the status bar shows its tag's value.
    <Fact>
    Public Sub TickerJoinsMessagesAndStatusBarShowsValue()
        Dim data As New OPCControlsData
        data.WriteTags({"Recipe.Name.Value", "Recipe.Index.Value", "Tank.Setpoint.Value"}, New Object() {"Batch T", 7, 33.25})
        ' One character a minute keeps the window at the start of the joined text.
        Dim ticker As New OPCControlsScrollingText With {.TextCharsPerMinute = 1, .Text_TagMessages = {
            New ClassScrollingTextTag With {.TagPath = "Recipe.Name.Value"},
            New ClassScrollingTextTag With {.TagPath = "Recipe.Index.Value", .FormatInteger = "000"}}}
        Dim status As New OPCControlsStatusBar With {.TextOPCSystems_Tag = "Tank.Setpoint.Value"}
        Using f = ShowForm(ticker, status)
            Assert.True(WaitUntil(Function() ticker.Text.StartsWith("Batch T  -  007  -  ")), ticker.Text)
            Assert.True(WaitUntil(Function() status.Text = "33.250"), status.Text)
        End Using
    End Sub
End Class
