<Collection("service")>
Public Class ButtonTextBoxTests
    Private ReadOnly m_Data As New OPCControlsData

    ' Writes of the library are queued in order: once a later write has arrived, an earlier one has too.
    Private Sub StillHolds(ByVal Tag As String, ByVal Value As Object)
        Dim mark = Guid.NewGuid().ToString()
        m_Data.WriteTag("Recipe.Name.Value", mark)
        Holds("Recipe.Name.Value", mark)
        Assert.Equal(Value, ServiceFixture.ServiceValue(Tag))
    End Sub

    Private Shared Sub Press(ByVal ParamArray Keys() As Button)
        For Each k In Keys
            k.PerformClick()
        Next
    End Sub

    ' A fixed value is written on click; the confirm mode writes after OK only, the yes/no mode after Yes only.
    <Fact>
    Public Sub ButtonWritesFixedValueAndAfterConfirmOrYes()
        m_Data.WriteTag("Recipe.Index.Value", 1)
        Dim btn As New OPCControlsButton With {.SetValueOPCSystems = True, .SetValueOPCSystems_Tag = "Recipe.Index.Value",
            .SetValueOPCSystemsDataType = OPCControlsButton.DataTypeTypes.IntegerNumber, .SetValueOPCSystemsIntegerValue = 2}
        Using f = ShowForm(btn)
            Holds("Recipe.Index.Value", 1)
            btn.PerformClick()
            Holds("Recipe.Index.Value", 2)

            btn.SetValueOPCSystemsDataType = OPCControlsButton.DataTypeTypes.IntegerNumberConfirm
            btn.SetValueOPCSystemsIntegerValue = 3
            WhenShown(Of FormConfirm)(Sub(d) d.ButtonCancel.PerformClick())
            btn.PerformClick()
            StillHolds("Recipe.Index.Value", 2)
            Dim asked = ""
            WhenShown(Of FormConfirm)(Sub(d)
                                          asked = d.TextBoxChangeValue.Text
                                          d.ButtonOK.PerformClick()
                                      End Sub)
            btn.PerformClick()
            Holds("Recipe.Index.Value", 3)
            Assert.Equal("Change Value to 3", asked)

            btn.SetValueOPCSystemsDataType = OPCControlsButton.DataTypeTypes.IntegerNumberYesNo
            btn.SetValueOPCSystemsIntegerValue = 4
            WhenShown(Of FormYesNo)(Sub(d) d.ButtonNo.PerformClick())
            btn.PerformClick()
            StillHolds("Recipe.Index.Value", 3)
            WhenShown(Of FormYesNo)(Sub(d) d.ButtonYes.PerformClick())
            btn.PerformClick()
            Holds("Recipe.Index.Value", 4)
        End Using

        ' A yes/no toggle of a tag that has given no good value asks nothing.
        Dim toggle As New OPCControlsButton With {.SetValueOPCSystems = True, .SetValueOPCSystems_Tag = "Pump1.Stopped.Value",
            .SetValueOPCSystemsDataType = OPCControlsButton.DataTypeTypes.LogicalDiscrete,
            .SetValueOPCSystemsDiscreteValue = OPCControlsButton.SetDiscreteTypes.ToggleValueYesNo}
        Using f = ShowForm(toggle)
            Dim toggleAsked = False
            Dim watch = WhenShown(Of FormYesNo)(Sub(d)
                                                    toggleAsked = True
                                                    d.ButtonYes.PerformClick()
                                                End Sub)
            toggle.PerformClick()
            watch.Stop()
            Assert.False(toggleAsked)
        End Using
    End Sub

    ' A number keyed on the keypad (or the small one) is written; a letter gives the number error form and no write.
    <Fact>
    Public Sub ButtonWritesKeypadEntryAndRejectsLetters()
        m_Data.WriteTag("Tank.Setpoint.Value", 10.0)
        Dim btn As New OPCControlsButton With {.SetValueOPCSystems = True, .SetValueOPCSystems_Tag = "Tank.Setpoint.Value",
            .SetValueOPCSystemsDataType = OPCControlsButton.DataTypeTypes.KeyPadEntryFloat}
        Using f = ShowForm(btn)
            Holds("Tank.Setpoint.Value", 10.0)
            WhenShown(Of FormDataEntryOPCControls)(Sub(d) Press(d.Button1, d.Button2, d.ButtonPeriod, d.Button5, d.ButtonEnter))
            btn.PerformClick()
            Holds("Tank.Setpoint.Value", 12.5)
            btn.SetValueOPCSystemsDataType = OPCControlsButton.DataTypeTypes.KeyPadEntrySmallInteger
            WhenShown(Of FormDataEntrySmall)(Sub(d) Press(d.ButtonMinus, d.Button7, d.ButtonEnter))
            btn.PerformClick()
            Holds("Tank.Setpoint.Value", -7.0)

            btn.SetValueOPCSystemsDataType = OPCControlsButton.DataTypeTypes.KeyPadEntryFloat
            Dim errorShown = False
            WhenShown(Of FormDataEntryOPCControls)(Sub(d)
                                                       d.TextBoxValue.Text = "x"
                                                       d.ButtonEnter.PerformClick()
                                                   End Sub)
            WhenShown(Of FormNumberErrorOPCControls)(Sub(d)
                                                         errorShown = True
                                                         d.ButtonOK.PerformClick()
                                                     End Sub)
            btn.PerformClick()
            Assert.True(errorShown)
            StillHolds("Tank.Setpoint.Value", -7.0)
        End Using
    End Sub

    ' The text box shows its tag's value, writes what is typed on Enter and what is keyed on its click keypad.
    <Fact>
    Public Sub TextBoxShowsValueAndWritesEnteredValue()
        m_Data.WriteTag("Tank.Setpoint.Value", 20.0)
        Dim tb As New OPCControlsTextBox With {.TextOPCSystems_Tag = "Tank.Setpoint.Value"}
        ' The first control takes the focus: the box shows no update while it has the focus.
        Using f = ShowForm(New Button, tb)
            Assert.True(WaitUntil(Function() tb.Text = "20.000"), tb.Text)
            tb.Text = "33.5"
            Raise(tb, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Holds("Tank.Setpoint.Value", 33.5)

            tb.TextOPCSystemsSendValueWithKeyboardOnClick = True
            WhenShown(Of FormDataEntryOPCControls)(Sub(d) Press(d.Button4, d.Button1, d.ButtonEnter))
            Raise(tb, "OnClick", EventArgs.Empty)
            Holds("Tank.Setpoint.Value", 41.0)
            Assert.True(WaitUntil(Function() tb.Text = "41.000"), tb.Text)
        End Using
    End Sub

    ' The keyboards type letters in the case Shift and Caps Lock give, Shift's symbols, and the text is written.
    <Fact>
    Public Sub KeyboardsTypeWithShiftAndCapsLock()
        m_Data.WriteTag("Recipe.Name.Value", "start")
        Dim btn As New OPCControlsButton With {.SetValueOPCSystems = True, .SetValueOPCSystems_Tag = "Recipe.Name.Value",
            .SetValueOPCSystemsDataType = OPCControlsButton.DataTypeTypes.KeyBoardTextSmall}
        Dim tb As New OPCControlsTextBox With {.TextOPCSystems_Tag = "Recipe.Name.Value", .TextOPCSystemsSendValueWithKeyboardOnClick = True,
            .TextOPCSystemsSendValueWithKeyboardType = OPCControlsTextBox.KeyPadTypes.KeyBoardTextMedium}
        Using f = ShowForm(btn, tb)
            Holds("Recipe.Name.Value", "start")
            ' Caps Lock starts on: Shift+A, B, Caps Lock off, C, Shift+D, Shift+1, 2.
            WhenShown(Of FormKeyboard)(Sub(k) Press(k.ButtonShiftLeft, k.ButtonA, k.ButtonB, k.ButtonCapLocks, k.ButtonC,
                k.ButtonShiftRight, k.ButtonD, k.ButtonShiftLeft, k.Button1, k.Button2, k.ButtonEnter))
            btn.PerformClick()
            Holds("Recipe.Name.Value", "aBcD!2")

            WhenShown(Of FormKeyboardMedium)(Sub(k) Press(k.ButtonShiftLeft, k.ButtonA, k.ButtonB, k.ButtonCapLocks, k.ButtonC,
                k.ButtonShiftRight, k.ButtonD, k.ButtonShiftLeft, k.Button1, k.Button2, k.ButtonSpace, k.ButtonE, k.ButtonEnter))
            Raise(tb, "OnClick", EventArgs.Empty)
            Holds("Recipe.Name.Value", "aBcD!2 e")
        End Using
    End Sub
End Class
