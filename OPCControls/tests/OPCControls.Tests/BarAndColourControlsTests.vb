''' <summary>
''' Checks that bar, colour and visibility controls bound to one shared tag follow its value, and
''' that the bars write operator changes back. Each test seeds the tag through an OPCControlsData,
''' shows the controls on a form and waits until they pick up the value. Then it drives the
''' controls' events in order and checks the stored value after each step.
''' </summary>
<Collection("service")>
Public Class BarAndColourControlsTests
    ' The track bar and both scroll bars follow a number; the track bar writes its new
    ' position on the operator's mouse release, the scroll bars on their scroll event.
    <Fact>
    Public Sub BarsFollowNumberAndWriteNewPosition()
        Dim data As New OPCControlsData
        data.WriteTag("Tank.Setpoint.Value", 40.0)
        ' A TrackBar's Maximum defaults to 10, so it is raised to 100; otherwise setting Value to
        ' 55 would throw.
        Dim track As New OPCControlsTrackBar With {.Maximum = 100, .ValueOPCSystems_Tag = "Tank.Setpoint.Value", .ValueOPCSystemsSetValue = True}
        Dim hbar As New OPCControlsHScrollBar With {.ValueOPCSystems_Tag = "Tank.Setpoint.Value", .ValueOPCSystemsSetValue = True}
        Dim vbar As New OPCControlsVScrollBar With {.ValueOPCSystems_Tag = "Tank.Setpoint.Value", .ValueOPCSystemsSetValue = True}
        Using f = ShowForm(New Button, track, hbar, vbar)
            Assert.True(WaitUntil(Function() track.Value = 40 AndAlso hbar.Value = 40 AndAlso vbar.Value = 40))
            ' The release is raised on a focused track bar, as an operator's would be.
            track.Focus()
            track.Value = 55
            Raise(track, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Holds("Tank.Setpoint.Value", 55.0)
            hbar.Value = 60
            Raise(hbar, "OnScroll", New ScrollEventArgs(ScrollEventType.EndScroll, 60))
            Holds("Tank.Setpoint.Value", 60.0)
            vbar.Value = 70
            Raise(vbar, "OnScroll", New ScrollEventArgs(ScrollEventType.EndScroll, 70))
            Holds("Tank.Setpoint.Value", 70.0)
            ' The write of 70 came from the vertical bar, so this waits until the shared tag has
            ' flowed back to the horizontal one before its next event.
            Assert.True(WaitUntil(Function() hbar.Value = 70))
            ' A scroll event comes before the bar takes its new position.
            Raise(hbar, "OnScroll", New ScrollEventArgs(ScrollEventType.SmallIncrement, 71))
            Holds("Tank.Setpoint.Value", 71.0)
            Assert.True(WaitUntil(Function() vbar.Value = 71))
            Raise(vbar, "OnScroll", New ScrollEventArgs(ScrollEventType.SmallIncrement, 72))
            Holds("Tank.Setpoint.Value", 72.0)
        End Using
    End Sub

    ' Picture box and panel take their BackColor, the group box its visibility, from a
    ' discrete tag.
    <Fact>
    Public Sub ColourAndVisibilityFollowDiscreteTag()
        Dim data As New OPCControlsData
        data.WriteTag("Pump1.Running.Value", True)
        ' The expected colours are read from each control's own True and False colour properties,
        ' so the test does not depend on their defaults.
        Dim picture As New OPCControlsPictureBox With {.BackColorOPCSystems_Tag = "Pump1.Running.Value"}
        Dim panel As New OPCControlsPanel With {.BackColorOPCSystems_Tag = "Pump1.Running.Value"}
        Dim group As New OPCControlsGroupBox With {.VisibleOPCSystems_Tag = "Pump1.Running.Value"}
        Using f = ShowForm(picture, panel, group)
            Assert.True(WaitUntil(Function() picture.BackColor = picture.BackColorOPCSystemsTrue AndAlso
                panel.BackColor = panel.BackColorOPCSystemsTrue AndAlso group.Visible))
            data.WriteTag("Pump1.Running.Value", False)
            ' If the wait times out, the message shows all three states.
            Assert.True(WaitUntil(Function() picture.BackColor = picture.BackColorOPCSystemsFalse AndAlso
                panel.BackColor = panel.BackColorOPCSystemsFalse AndAlso Not group.Visible),
                $"{picture.BackColor} {panel.BackColor} {group.Visible}")
        End Using
    End Sub
End Class
