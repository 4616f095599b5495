<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTagMessages
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTagMessages))
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.LabelNetworkNodeTip = New System.Windows.Forms.Label()
        Me.ButtonSelectNode = New System.Windows.Forms.Button()
        Me.TextBoxSelectedNode = New System.Windows.Forms.TextBox()
        Me.LabelSelectedNode = New System.Windows.Forms.Label()
        Me.ImageListforServices = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListMedium = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuTags = New System.Windows.Forms.ContextMenu()
        Me.MenuItemAddTagMessage = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItemExpandAll = New System.Windows.Forms.MenuItem()
        Me.MenuItemCollapseAll = New System.Windows.Forms.MenuItem()
        Me.MenuItemExpandGroup = New System.Windows.Forms.MenuItem()
        Me.MenuItemCollapsGroup = New System.Windows.Forms.MenuItem()
        Me.ContextMenuServices = New System.Windows.Forms.ContextMenu()
        Me.ContextMenuListOfTrendTags = New System.Windows.Forms.ContextMenu()
        Me.MenuItemDeleteTags = New System.Windows.Forms.MenuItem()
        Me.MenuItemDeleteAllTags = New System.Windows.Forms.MenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PropertyGridPenAttributes = New System.Windows.Forms.PropertyGrid()
        Me.Splitter3 = New System.Windows.Forms.Splitter()
        Me.ListViewTrendPointsToAdd = New System.Windows.Forms.ListView()
        Me.ColumnHeaderTrendPoints = New System.Windows.Forms.ColumnHeader()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.TextBoxPenToAdd = New System.Windows.Forms.TextBox()
        Me.ButtonAddTagMessage = New System.Windows.Forms.Button()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.TreeViewTags = New System.Windows.Forms.TreeView()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.TreeViewServices = New System.Windows.Forms.TreeView()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(718, 589)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(86, 34)
        Me.ButtonCancel.TabIndex = 8
        Me.ButtonCancel.Text = "Cancel"
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(12, 589)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(86, 34)
        Me.ButtonOK.TabIndex = 7
        Me.ButtonOK.Text = "OK"
        '
        'LabelNetworkNodeTip
        '
        Me.LabelNetworkNodeTip.Location = New System.Drawing.Point(11, 38)
        Me.LabelNetworkNodeTip.Name = "LabelNetworkNodeTip"
        Me.LabelNetworkNodeTip.Size = New System.Drawing.Size(240, 16)
        Me.LabelNetworkNodeTip.TabIndex = 17
        Me.LabelNetworkNodeTip.Text = "Select localhost, Network Node, or IP Address"
        '
        'ButtonSelectNode
        '
        Me.ButtonSelectNode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSelectNode.Location = New System.Drawing.Point(704, 12)
        Me.ButtonSelectNode.Name = "ButtonSelectNode"
        Me.ButtonSelectNode.Size = New System.Drawing.Size(96, 24)
        Me.ButtonSelectNode.TabIndex = 14
        Me.ButtonSelectNode.Text = "Select"
        '
        'TextBoxSelectedNode
        '
        Me.TextBoxSelectedNode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSelectedNode.Location = New System.Drawing.Point(91, 12)
        Me.TextBoxSelectedNode.Name = "TextBoxSelectedNode"
        Me.TextBoxSelectedNode.Size = New System.Drawing.Size(607, 20)
        Me.TextBoxSelectedNode.TabIndex = 15
        Me.TextBoxSelectedNode.Text = "localhost"
        '
        'LabelSelectedNode
        '
        Me.LabelSelectedNode.Location = New System.Drawing.Point(11, 14)
        Me.LabelSelectedNode.Name = "LabelSelectedNode"
        Me.LabelSelectedNode.Size = New System.Drawing.Size(80, 16)
        Me.LabelSelectedNode.TabIndex = 16
        Me.LabelSelectedNode.Text = "NetworkNode"
        '
        'ImageListforServices
        '
        Me.ImageListforServices.ImageStream = CType(resources.GetObject("ImageListforServices.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListforServices.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListforServices.Images.SetKeyName(0, "")
        Me.ImageListforServices.Images.SetKeyName(1, "")
        Me.ImageListforServices.Images.SetKeyName(2, "")
        Me.ImageListforServices.Images.SetKeyName(3, "")
        Me.ImageListforServices.Images.SetKeyName(4, "")
        Me.ImageListforServices.Images.SetKeyName(5, "")
        Me.ImageListforServices.Images.SetKeyName(6, "")
        Me.ImageListforServices.Images.SetKeyName(7, "")
        Me.ImageListforServices.Images.SetKeyName(8, "")
        Me.ImageListforServices.Images.SetKeyName(9, "Value_16.ico")
        Me.ImageListforServices.Images.SetKeyName(10, "timer_16.ico")
        '
        'ImageListMedium
        '
        Me.ImageListMedium.ImageStream = CType(resources.GetObject("ImageListMedium.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMedium.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListMedium.Images.SetKeyName(0, "")
        Me.ImageListMedium.Images.SetKeyName(1, "")
        Me.ImageListMedium.Images.SetKeyName(2, "")
        '
        'ContextMenuTags
        '
        Me.ContextMenuTags.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemAddTagMessage, Me.MenuItem2, Me.MenuItemExpandAll, Me.MenuItemCollapseAll, Me.MenuItemExpandGroup, Me.MenuItemCollapsGroup})
        '
        'MenuItemAddTagMessage
        '
        Me.MenuItemAddTagMessage.Index = 0
        Me.MenuItemAddTagMessage.Text = "Add Tag Message"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "-"
        '
        'MenuItemExpandAll
        '
        Me.MenuItemExpandAll.Index = 2
        Me.MenuItemExpandAll.Text = "Expand All"
        '
        'MenuItemCollapseAll
        '
        Me.MenuItemCollapseAll.Index = 3
        Me.MenuItemCollapseAll.Text = "Collapse All"
        '
        'MenuItemExpandGroup
        '
        Me.MenuItemExpandGroup.Index = 4
        Me.MenuItemExpandGroup.Text = "Expand Group"
        '
        'MenuItemCollapsGroup
        '
        Me.MenuItemCollapsGroup.Index = 5
        Me.MenuItemCollapsGroup.Text = "Collapse Group"
        '
        'ContextMenuListOfTrendTags
        '
        Me.ContextMenuListOfTrendTags.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemDeleteTags, Me.MenuItemDeleteAllTags})
        '
        'MenuItemDeleteTags
        '
        Me.MenuItemDeleteTags.Index = 0
        Me.MenuItemDeleteTags.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.MenuItemDeleteTags.Text = "Delete Tags"
        '
        'MenuItemDeleteAllTags
        '
        Me.MenuItemDeleteAllTags.Index = 1
        Me.MenuItemDeleteAllTags.Shortcut = System.Windows.Forms.Shortcut.CtrlDel
        Me.MenuItemDeleteAllTags.Text = "Delete All Tags"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Location = New System.Drawing.Point(14, 57)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel1.Size = New System.Drawing.Size(790, 526)
        Me.Panel1.TabIndex = 18
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.PropertyGridPenAttributes)
        Me.Panel3.Controls.Add(Me.Splitter3)
        Me.Panel3.Controls.Add(Me.ListViewTrendPointsToAdd)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(2, 243)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(786, 281)
        Me.Panel3.TabIndex = 2
        '
        'PropertyGridPenAttributes
        '
        Me.PropertyGridPenAttributes.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.PropertyGridPenAttributes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGridPenAttributes.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.PropertyGridPenAttributes.Location = New System.Drawing.Point(208, 0)
        Me.PropertyGridPenAttributes.Name = "PropertyGridPenAttributes"
        Me.PropertyGridPenAttributes.Size = New System.Drawing.Size(578, 281)
        Me.PropertyGridPenAttributes.TabIndex = 6
        '
        'Splitter3
        '
        Me.Splitter3.Location = New System.Drawing.Point(200, 0)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(8, 281)
        Me.Splitter3.TabIndex = 6
        Me.Splitter3.TabStop = False
        '
        'ListViewTrendPointsToAdd
        '
        Me.ListViewTrendPointsToAdd.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderTrendPoints})
        Me.ListViewTrendPointsToAdd.ContextMenu = Me.ContextMenuListOfTrendTags
        Me.ListViewTrendPointsToAdd.Dock = System.Windows.Forms.DockStyle.Left
        Me.ListViewTrendPointsToAdd.FullRowSelect = True
        Me.ListViewTrendPointsToAdd.GridLines = True
        Me.ListViewTrendPointsToAdd.HideSelection = False
        Me.ListViewTrendPointsToAdd.Location = New System.Drawing.Point(0, 0)
        Me.ListViewTrendPointsToAdd.Name = "ListViewTrendPointsToAdd"
        Me.ListViewTrendPointsToAdd.Size = New System.Drawing.Size(200, 281)
        Me.ListViewTrendPointsToAdd.TabIndex = 5
        Me.ListViewTrendPointsToAdd.UseCompatibleStateImageBehavior = False
        Me.ListViewTrendPointsToAdd.View = System.Windows.Forms.View.List
        '
        'ColumnHeaderTrendPoints
        '
        Me.ColumnHeaderTrendPoints.Text = "Trend Points"
        Me.ColumnHeaderTrendPoints.Width = 300
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.TextBoxPenToAdd)
        Me.Panel5.Controls.Add(Me.ButtonAddTagMessage)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(2, 209)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel5.Size = New System.Drawing.Size(786, 34)
        Me.Panel5.TabIndex = 3
        '
        'TextBoxPenToAdd
        '
        Me.TextBoxPenToAdd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxPenToAdd.Location = New System.Drawing.Point(8, 8)
        Me.TextBoxPenToAdd.Name = "TextBoxPenToAdd"
        Me.TextBoxPenToAdd.Size = New System.Drawing.Size(598, 20)
        Me.TextBoxPenToAdd.TabIndex = 5
        '
        'ButtonAddTagMessage
        '
        Me.ButtonAddTagMessage.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonAddTagMessage.Enabled = False
        Me.ButtonAddTagMessage.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonAddTagMessage.ImageIndex = 0
        Me.ButtonAddTagMessage.ImageList = Me.ImageListMedium
        Me.ButtonAddTagMessage.Location = New System.Drawing.Point(616, 2)
        Me.ButtonAddTagMessage.Name = "ButtonAddTagMessage"
        Me.ButtonAddTagMessage.Size = New System.Drawing.Size(168, 30)
        Me.ButtonAddTagMessage.TabIndex = 4
        Me.ButtonAddTagMessage.Text = "    Add Tag"
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(2, 199)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(786, 10)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Controls.Add(Me.Splitter2)
        Me.Panel2.Controls.Add(Me.TreeViewServices)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(2, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel2.Size = New System.Drawing.Size(786, 197)
        Me.Panel2.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.TreeViewTags)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(210, 2)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(574, 193)
        Me.Panel4.TabIndex = 4
        '
        'TreeViewTags
        '
        Me.TreeViewTags.ContextMenu = Me.ContextMenuTags
        Me.TreeViewTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewTags.HideSelection = False
        Me.TreeViewTags.ImageIndex = 0
        Me.TreeViewTags.ImageList = Me.ImageListforServices
        Me.TreeViewTags.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewTags.Name = "TreeViewTags"
        Me.TreeViewTags.PathSeparator = "."
        Me.TreeViewTags.SelectedImageIndex = 6
        Me.TreeViewTags.Size = New System.Drawing.Size(574, 193)
        Me.TreeViewTags.TabIndex = 3
        '
        'Splitter2
        '
        Me.Splitter2.Location = New System.Drawing.Point(202, 2)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(8, 193)
        Me.Splitter2.TabIndex = 3
        Me.Splitter2.TabStop = False
        '
        'TreeViewServices
        '
        Me.TreeViewServices.ContextMenu = Me.ContextMenuServices
        Me.TreeViewServices.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeViewServices.ImageIndex = 0
        Me.TreeViewServices.ImageList = Me.ImageListforServices
        Me.TreeViewServices.Location = New System.Drawing.Point(2, 2)
        Me.TreeViewServices.Name = "TreeViewServices"
        Me.TreeViewServices.SelectedImageIndex = 6
        Me.TreeViewServices.Size = New System.Drawing.Size(200, 193)
        Me.TreeViewServices.TabIndex = 2
        '
        'FormTagMessages
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(816, 635)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LabelNetworkNodeTip)
        Me.Controls.Add(Me.ButtonSelectNode)
        Me.Controls.Add(Me.TextBoxSelectedNode)
        Me.Controls.Add(Me.LabelSelectedNode)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(824, 400)
        Me.Name = "FormTagMessages"
        Me.Text = "Tag Messages"
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents LabelNetworkNodeTip As System.Windows.Forms.Label
    Friend WithEvents ButtonSelectNode As System.Windows.Forms.Button
    Friend WithEvents TextBoxSelectedNode As System.Windows.Forms.TextBox
    Friend WithEvents LabelSelectedNode As System.Windows.Forms.Label
    Friend WithEvents ImageListforServices As System.Windows.Forms.ImageList
    Friend WithEvents ImageListMedium As System.Windows.Forms.ImageList
    Friend WithEvents ContextMenuTags As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemAddTagMessage As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemExpandAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCollapseAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemExpandGroup As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCollapsGroup As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuServices As System.Windows.Forms.ContextMenu
    Friend WithEvents ContextMenuListOfTrendTags As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemDeleteTags As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemDeleteAllTags As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents PropertyGridPenAttributes As System.Windows.Forms.PropertyGrid
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents ListViewTrendPointsToAdd As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderTrendPoints As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents TextBoxPenToAdd As System.Windows.Forms.TextBox
    Friend WithEvents ButtonAddTagMessage As System.Windows.Forms.Button
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents TreeViewTags As System.Windows.Forms.TreeView
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents TreeViewServices As System.Windows.Forms.TreeView
End Class
