<Collection("service")>
Public Class DataTests
    ' AddTags brings a ValuesChanged for each tag; WriteTags changes what the service holds,
    ' and the subscription then brings the written values.
    <Fact>
    Public Sub AddTagsRaisesValuesAndWriteTagsWrites()
        Dim seen = Hashtable.Synchronized(New Hashtable)
        Using data As New OPCControlsData
            AddHandler data.ValuesChanged, Sub(t, v, q) seen(t) = v
            data.AddTags({"Tank.Setpoint.Value", "Recipe.Index.Value"})
            Assert.True(WaitUntil(Function() seen.Count = 2), seen.Count.ToString)
            Dim sp = CDbl(seen("Tank.Setpoint.Value")) + 1, ix = CInt(seen("Recipe.Index.Value")) + 1
            data.WriteTags({"Tank.Setpoint.Value", "Recipe.Index.Value"}, New Object() {sp, ix})
            Assert.True(WaitUntil(Function() Equals(seen("Tank.Setpoint.Value"), sp) AndAlso Equals(seen("Recipe.Index.Value"), ix)))
            Assert.Equal(sp, ServiceFixture.ServiceValue("Tank.Setpoint.Value"))
        End Using
    End Sub

    ' With operator events on, a sync write of two tags writes both
    ' (one-element event arrays made it throw); reads and confirmed writes answer per tag, with an
    ' error code for an unknown tag (1: bad quality; 2: never confirmed).
    <Fact>
    Public Sub SyncReadsAndWritesAnswerPerTag()
        Using data As New OPCControlsData With {.SetValueOperatorEvent = True}
            Dim errs() As Integer = Nothing
            Dim before = data.SyncReadTags({"Tank.Setpoint.Value", "Recipe.Index.Value", "No.Such.Value"}, errs)
            Assert.Equal({0, 0, 1}, errs)
            Dim sp = CDbl(before(0)) + 1, ix = CInt(before(1)) + 1
            Assert.Equal({0, 0}, data.SyncWriteTags({"Tank.Setpoint.Value", "Recipe.Index.Value"}, New Object() {sp, ix}))
            Assert.Equal(sp, ServiceFixture.ServiceValue("Tank.Setpoint.Value"))
            Assert.Equal(ix, ServiceFixture.ServiceValue("Recipe.Index.Value"))
            Assert.Equal({0, 2}, data.SyncWriteTagsWithConfirmation({"Tank.Setpoint.Value", "No.Such.Value"}, New Object() {sp + 1, 1.0}, 1500))
            Assert.Equal(sp + 1, ServiceFixture.ServiceValue("Tank.Setpoint.Value"))
        End Using
    End Sub

    ' OPC items on the node are written and read back, each with its own code (1 for an
    ' unknown item).
    <Fact>
    Public Sub OPCItemsWriteAndReadBack()
        Using data As New OPCControlsData
            Dim errs() As Integer = Nothing
            Dim sp = CDbl(ServiceFixture.ServiceValue("Tank.Setpoint.Value")) + 1
            Assert.Equal({0, 1}, data.WriteOPCItems("localhost", {"Tank.Setpoint", "No.Such"}, New Object() {sp, 1.0}))
            Dim back = data.ReadOPCItems("localhost", {"Tank.Setpoint", "No.Such"}, errs)
            Assert.Equal({0, 1}, errs)
            Assert.Equal(sp, back(0))
        End Using
    End Sub
End Class
