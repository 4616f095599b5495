' One of each control of the library, bound in code to the tags of the tag service; the property
' grid stands in for the designer's property browser and opens the library's editors.
Public Class FormExample
    Inherits Form

    ''' <summary>
    ''' Declared WithEvents so that the Handles clause on Data_ValuesChanged attaches to this
    ''' instance. FormExample_FormClosed disposes the object and then sets the field to Nothing, and
    ''' for a WithEvents field that assignment also detaches the handler.
    ''' </summary>
    Private WithEvents Data As New OPCControlsData
    Private ReadOnly Login As New OPCControlsLogin
    ''' <summary>
    ''' New entries appear at the top, because Data_ValuesChanged inserts each line at index 0.
    ''' </summary>
    Private ReadOnly DataList As New ListBox With {.Width = 260, .Height = 120}
    Private ReadOnly UserLabel As New Label With {.AutoSize = True}

    ''' <summary>
    ''' Every control is built and bound in code here. The flow panel collects the controls, and the
    ''' flow panel, the property grid and the status bar are added to the form only at the end.
    ''' </summary>
    Public Sub New()
        Text = "OPCControls example"
        Size = New Size(1200, 760)
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill}

        flow.Controls.Add(New OPCControlsLabel With {.TextOPCSystems_Tag = "Tank.Level.Value", .AutoSize = True})
        ' The text box, the first button, the track bar and the vertical scroll bar all name
        ' Tank.Setpoint.Value, so one tag is shown and written by several kinds of control at
        ' once.
        flow.Controls.Add(New OPCControlsTextBox With {.TextOPCSystems_Tag = "Tank.Setpoint.Value",
            .TextOPCSystemsDisableUpdateWithFocus = False, .TextOPCSystemsSendValueWithKeyboardOnClick = True,
            .TextOPCSystemsSendValueWithKeyboardType = OPCControlsTextBox.KeyPadTypes.KeyPadEntryFloat})
        flow.Controls.Add(New OPCControlsButton With {.Width = 120, .TextOPCSystems_Tag = "Tank.Setpoint.Value",
            .SetValueOPCSystems_Tag = "Tank.Setpoint.Value", .SetValueOPCSystems = True,
            .SetValueOPCSystemsDataType = OPCControlsButton.DataTypeTypes.KeyPadEntryFloat})
        ' This button, the check box and the radio button below all name Pump1.Running.Value both
        ' to show it and to write it. The picture box, panel and group box use the same path for
        ' their back colour.
        flow.Controls.Add(New OPCControlsButton With {.Width = 120, .TextOPCSystems_Tag = "Pump1.Running.Value",
            .TextOPCSystemsFormatBooleanTrue = "Pump on", .TextOPCSystemsFormatBooleanFalse = "Pump off",
            .BackColorOPCSystems_Tag = "Pump1.Running.Value",
            .SetValueOPCSystems_Tag = "Pump1.Running.Value", .SetValueOPCSystems = True,
            .SetValueOPCSystemsDataType = OPCControlsButton.DataTypeTypes.LogicalDiscrete,
            .SetValueOPCSystemsDiscreteValue = OPCControlsButton.SetDiscreteTypes.ToggleValueYesNo})
        flow.Controls.Add(New OPCControlsCheckBox With {.Width = 140, .TextOPCSystems_Tag = "Pump1.Running.Desc",
            .CheckedOPCSystems_Tag = "Pump1.Running.Value",
            .SetValueOPCSystems_Tag = "Pump1.Running.Value", .SetValueOPCSystems = True})
        flow.Controls.Add(New OPCControlsRadioButton With {.Text = "Pump stopped",
            .CheckedOPCSystems_Tag = "Pump1.Running.Value", .CheckedOPCSystemsOnTrue = False,
            .SetValueOPCSystems_Tag = "Pump1.Running.Value", .SetValueOPCSystems = True,
            .SetValueOPCSystemsDiscreteValueChecked = False})

        ' One array fills both the combo box and the list box, so index 1 means "Recipe 1" in
        ' each. Both bind their selected index to Recipe.Index.Value.
        Dim recipes = New Object() {"Recipe 0", "Recipe 1", "Recipe 2"}
        Dim combo As New OPCControlsComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        combo.Items.AddRange(recipes)
        combo.SelectedIndexOPCSystems_Tag = "Recipe.Index.Value"
        combo.SetValueOPCSystems = True
        flow.Controls.Add(combo)
        Dim list As New OPCControlsListBox With {.Height = 60}
        list.Items.AddRange(recipes)
        list.SelectedIndexOPCSystems_Tag = "Recipe.Index.Value"
        list.SetValueOPCSystems = True
        flow.Controls.Add(list)

        flow.Controls.Add(New OPCControlsTrackBar With {.Maximum = 100, .TickFrequency = 10, .ValueOPCSystems_Tag = "Tank.Setpoint.Value", .ValueOPCSystemsSetValue = True})
        flow.Controls.Add(New OPCControlsHScrollBar With {.Width = 200, .ValueOPCSystems_Tag = "Tank.Level.Value", .ValueOPCSystemsSetValue = True})
        flow.Controls.Add(New OPCControlsVScrollBar With {.Height = 100, .ValueOPCSystems_Tag = "Tank.Setpoint.Value", .ValueOPCSystemsSetValue = True})
        flow.Controls.Add(New OPCControlsPictureBox With {.Size = New Size(60, 60), .BackColorOPCSystems_Tag = "Pump1.Running.Value"})
        flow.Controls.Add(New OPCControlsPanel With {.Size = New Size(60, 60), .BackColorOPCSystems_Tag = "Pump1.Running.Value"})
        flow.Controls.Add(New OPCControlsGroupBox With {.Size = New Size(160, 60), .TextOPCSystems_Tag = "Recipe.Name.Value",
            .BackColorOPCSystems_Tag = "Pump1.Running.Value"})

        ' The ticker is the object the property grid shows, so its properties, including this
        ' message array, can be edited while the form runs.
        Dim ticker As New OPCControlsScrollingText With {.Width = 300}
        ' Two messages with Order values 0 and 1, one for the recipe name and one for the tank
        ' level.
        ticker.Text_TagMessages = New ClassScrollingTextTag() {
            New ClassScrollingTextTag With {.TagPath = "Recipe.Name.Value", .Order = 0},
            New ClassScrollingTextTag With {.TagPath = "Tank.Level.Value", .Order = 1}}
        flow.Controls.Add(ticker)

        ' OPCControlsData: two tags, and every change its ValuesChanged event brings.
        flow.Controls.Add(DataList)

        ' OPCControlsLogin: log in, log off, and the current user.
        Dim buttonIn As New Button With {.Text = "Log in..."}
        ' ShowUser runs after the login call returns, so the label shows whoever is current once
        ' the dialog has closed.
        AddHandler buttonIn.Click, Sub()
                                       Login.ShowUserLogIn()
                                       ShowUser()
                                   End Sub
        Dim buttonOff As New Button With {.Text = "Log off"}
        AddHandler buttonOff.Click, Sub()
                                        Login.LogOff()
                                        ShowUser()
                                    End Sub
        flow.Controls.AddRange(New Control() {buttonIn, buttonOff, UserLabel})
        ' Fills the label once before any button is pressed.
        ShowUser()

        ' OPCControlsNetworkNodes: the clients' watchdog rate, in seconds.
        Call New OPCControlsNetworkNodes().SetWatchDogRate(10)

        Controls.Add(flow)
        ' Docked right with a width of 360, the grid sits beside the flow panel, which fills the
        ' rest of the form.
        Controls.Add(New PropertyGrid With {.Dock = DockStyle.Right, .Width = 360, .SelectedObject = ticker})
        Controls.Add(New OPCControlsStatusBar With {.TextOPCSystems_Tag = "Recipe.Name.Value"})
    End Sub

    ''' <summary>
    ''' Load is raised after the form's handle exists, so the BeginInvoke calls that changes on
    ''' these tags lead to have a handle to post to.
    ''' </summary>
    Private Sub FormExample_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Only these two paths go to the data object. The list therefore shows changes for the
        ' tank level and the recipe index only, and not for the other bound tags.
        Data.AddTags(New String() {"Tank.Level.Value", "Recipe.Index.Value"})
    End Sub

    ' The events stop before the form's handle goes.
    Private Sub FormExample_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Data.Dispose()
        Data = Nothing
    End Sub

    Private Sub ShowUser()
        ' The & operator treats Nothing as an empty string, so when there is no user the label
        ' reads "User: ".
        UserLabel.Text = "User: " & Login.CurrentUser()
    End Sub

    ' Raised on a timer thread, so the list is filled on the form's thread.
    Private Sub Data_ValuesChanged(ByVal Tag As String, ByVal Value As Object, ByVal Quality As Boolean) Handles Data.ValuesChanged
        ' BeginInvoke posts the insert to the form's thread and returns at once, so the raising
        ' thread never waits on the UI. Example: tag Tank.Level.Value with value 12.5 and quality
        ' False adds "Tank.Level.Value = 12.5 (bad)", using the current culture's decimal
        ' separator.
        BeginInvoke(Sub() DataList.Items.Insert(0, Tag & " = " & CStr(Value) & If(Quality, "", " (bad)")))
    End Sub
End Class
