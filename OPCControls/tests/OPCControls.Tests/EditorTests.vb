Imports System.ComponentModel
Imports System.Windows.Forms.Design

<Collection("service")>
Public Class EditorTests
    ' What a property grid hands an editor: the context of the edited control, and a ShowDialog
    ' that shows the editor's dialog modally.
    Private Class EditorHost
        Implements ITypeDescriptorContext, IWindowsFormsEditorService
        Public Property Instance As Object Implements ITypeDescriptorContext.Instance
        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub
        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            Return If(serviceType Is GetType(IWindowsFormsEditorService), Me, Nothing)
        End Function
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub
        Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
        End Sub
        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return dialog.ShowDialog()
        End Function
    End Class

    Private Shared Function Child(ByVal Nodes As TreeNodeCollection, ByVal Text As String) As TreeNode
        Return Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = Text)
    End Function

    ' As an operator: the local service, expand the group and the tag, select its Value parameter.
    Private Shared Sub SelectValue(ByVal Services As TreeView, ByVal Tags As TreeView, ByVal Group As String, ByVal Tag As String)
        Services.SelectedNode = Child(Services.Nodes, "Local")
        Dim g = Child(Tags.Nodes, Group)
        g.Expand()
        Dim t = Child(g.Nodes, Tag)
        t.Expand()
        Tags.SelectedNode = Child(t.Nodes, "Value")
    End Sub

    Private Shared Sub AddMessage(ByVal d As FormTagMessages, ByVal Group As String, ByVal Tag As String)
        SelectValue(d.TreeViewServices, d.TreeViewTags, Group, Tag)
        d.ButtonAddTagMessage.PerformClick()
    End Sub

    ' The tag path editor's dialog browses the local service down to a parameter and
    ' the editor returns its path.
    <Fact>
    Public Sub TagPathEditorReturnsBrowsedPath()
        Dim label As New OPCControlsLabel
        Using f = ShowForm(label)
            WhenShown(Of FormBrowseTagParameterOPCControls)(
                Sub(d)
                    SelectValue(d.TreeViewServices, d.TreeViewTags, "Tank", "Level")
                    d.ButtonOK.PerformClick()
                End Sub)
            Dim host As New EditorHost With {.Instance = label}
            Assert.Equal("Tank.Level.Value", New OPCControlsTagPathEditor().EditValue(host, host, ""))
        End Using
    End Sub

    ' The tag message editor opens on messages not sorted by Order, keeps them,
    ' and returns them in Order with the added message last, formatted from the tag's Desc.
    <Fact>
    Public Sub TagMessageEditorKeepsUnsortedListAndAdds()
        Dim st As New OPCControlsScrollingText With {.Text_TagMessages = {
            New ClassScrollingTextTag With {.TagPath = "Tank.Level.Value", .Order = 3},
            New ClassScrollingTextTag With {.TagPath = "Tank.Setpoint.Value", .Order = 2},
            New ClassScrollingTextTag With {.TagPath = "Pump1.Running.Value", .Order = 1}}}
        Using f = ShowForm(st)
            Dim rows = 0
            WhenShown(Of FormTagMessages)(Sub(d)
                                              rows = d.ListViewTrendPointsToAdd.Items.Count
                                              AddMessage(d, "Recipe", "Index")
                                              d.ButtonOK.PerformClick()
                                          End Sub)
            Dim host As New EditorHost With {.Instance = st}
            Dim edited = CType(New OPCControlsTagMessageEditor().EditValue(host, host, st.Text_TagMessages), ClassScrollingTextTag())
            Assert.Equal(3, rows)
            Assert.Equal({"Pump1.Running.Value", "Tank.Setpoint.Value", "Tank.Level.Value", "Recipe.Index.Value"}, edited.Select(Function(m) m.TagPath))
            Assert.Equal(4, edited(3).Order)
            Assert.Equal("Recipe Index 0", edited(3).FormatInteger)
        End Using
    End Sub

    ' A message added at run time through the control's double-click shows its value.
    <Fact>
    Public Sub DoubleClickAddsMessageThatShowsItsValue()
        Call New OPCControlsData().WriteTag("Recipe.Index.Value", 7)
        Dim st As New OPCControlsScrollingText With {.TextCharsPerMinute = 1}
        Using f = ShowForm(st)
            WhenShown(Of FormTagMessages)(Sub(d)
                                              AddMessage(d, "Recipe", "Index")
                                              d.ButtonOK.PerformClick()
                                          End Sub)
            Raise(st, "OnDoubleClick", EventArgs.Empty)
            Assert.True(WaitUntil(Function() st.Text.StartsWith("Recipe Index 7  -  ")), st.Text)
        End Using
    End Sub

    ' The tag message form drops the rows of a list set to Nothing, and a node that could not
    ' be reached is tried again, not taken as connected.
    <Fact>
    Public Sub TagMessagesFormForgetsClearedListAndFailedNode()
        Using d As New FormTagMessages
            d.TagMessages = {New ClassScrollingTextTag With {.TagPath = "Tank.Level.Value"}}
            d.TagMessages = Nothing
            Assert.Equal(0, d.ListViewTrendPointsToAdd.Items.Count)
            ' Nothing listens on 127.0.0.2: the stand-in service binds 127.0.0.1 only.
            Dim connect = Function() CBool(GetType(FormTagMessages).GetMethod("GetOPCSystemsService", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(d, New Object() {"127.0.0.2"}))
            Assert.False(connect())
            Assert.False(connect())
        End Using
    End Sub

    ' Both browse forms take Expand Group and Collapse Group with no tag node selected.
    <Fact>
    Public Sub BrowseFormsExpandAndCollapseGroupWithNoNodeSelected()
        Using b As New FormBrowseTagParameterOPCControls, d As New FormTagMessages
            b.MenuItemExpandGroup.PerformClick()
            b.MenuItemCollapsGroup.PerformClick()
            d.MenuItemExpandGroup.PerformClick()
            d.MenuItemCollapsGroup.PerformClick()
        End Using
    End Sub
End Class
