<Collection("service")>
Public Class SelectionControlsTests
    ' The operator's click writes the configured value: the check box (once its Checked tag
    ' has reported) the value for its new Checked state, the radio button its Checked value; a
    ' right-click on the unchecked radio button writes nothing.
    <Fact>
    Public Sub CheckBoxAndRadioButtonWriteTheirValueOnClick()
        Dim data As New OPCControlsData
        data.WriteTag("Pump1.Running.Value", False)
        data.WriteTag("Recipe.Name.Value", "Batch A")
        Dim box As New OPCControlsCheckBox With {.CheckedOPCSystems_Tag = "Pump1.Running.Value",
            .SetValueOPCSystems_Tag = "Pump1.Running.Value", .SetValueOPCSystems = True}
        Dim radio As New OPCControlsRadioButton With {.SetValueOPCSystems_Tag = "Recipe.Name.Value", .SetValueOPCSystems = True,
            .SetValueOPCSystemsDataType = OPCControlsRadioButton.DataTypeTypes.TextString, .SetValueOPCSystemsStringValueChecked = "Batch R"}
        Using f = ShowForm(box, radio)
            Assert.True(WaitUntil(Function() Not box.Checked))
            OperatorClick(radio, True)
            OperatorClick(box)
            Holds("Pump1.Running.Value", True)
            Assert.Equal("Batch A", ServiceFixture.ServiceValue("Recipe.Name.Value"))
            OperatorClick(radio)
            Holds("Recipe.Name.Value", "Batch R")
        End Using
    End Sub

    ' Combo box and list box select the tag's index and write the operator's selection.
    <Fact>
    Public Sub ComboBoxAndListBoxFollowIndexAndWriteSelection()
        Dim data As New OPCControlsData
        data.WriteTag("Recipe.Index.Value", 1)
        Dim combo As New OPCControlsComboBox
        Dim list As New OPCControlsListBox
        combo.Items.AddRange(New Object() {"A", "B", "C"})
        list.Items.AddRange(New Object() {"A", "B", "C"})
        For Each c As Object In New Object() {combo, list}
            c.SelectedIndexOPCSystems_Tag = "Recipe.Index.Value"
            c.SetValueOPCSystems = True
        Next
        Using f = ShowForm(New Button, combo, list)
            Assert.True(WaitUntil(Function() combo.SelectedIndex = 1 AndAlso list.SelectedIndex = 1))
            combo.Focus()
            combo.SelectedIndex = 2
            Holds("Recipe.Index.Value", 2)
            list.Focus()
            list.SelectedIndex = 0
            Holds("Recipe.Index.Value", 0)
            Assert.True(WaitUntil(Function() combo.SelectedIndex = 0))
        End Using
    End Sub
End Class
