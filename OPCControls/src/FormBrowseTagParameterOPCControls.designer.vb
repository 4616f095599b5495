Partial Class FormBrowseTagParameterOPCControls
    Inherits System.Windows.Forms.Form

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TreeViewServices As System.Windows.Forms.TreeView
    Friend WithEvents TreeViewTags As System.Windows.Forms.TreeView
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents TextBoxTag As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuTags As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemExpandAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCollapseAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemExpandGroup As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCollapsGroup As System.Windows.Forms.MenuItem
    Friend WithEvents ImageListforServices As System.Windows.Forms.ImageList
    Friend WithEvents LabelNetworkNodeTip As System.Windows.Forms.Label
    Friend WithEvents ButtonSelectNode As System.Windows.Forms.Button
    Friend WithEvents TextBoxSelectedNode As System.Windows.Forms.TextBox
    Friend WithEvents LabelSelectedNode As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents LabelTag As System.Windows.Forms.Label
    Friend WithEvents LabelDirectOPCAccessPath As System.Windows.Forms.Label
    Friend WithEvents TextBoxDirectOPCAccessPath As System.Windows.Forms.TextBox
    Friend WithEvents LabelDirectOPCUpdateRate As System.Windows.Forms.Label
    Friend WithEvents TextBoxDirectOPCUpdateRate As System.Windows.Forms.TextBox
    Friend WithEvents LabelDirectOPCDataType As System.Windows.Forms.Label
    Friend WithEvents LabelDirectOPCUpdateRateSeconds As System.Windows.Forms.Label
    Friend WithEvents ComboBoxDirectOPCDataType As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxDirectOPC As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxFinalTag As System.Windows.Forms.TextBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItemLogIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemLogOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripTextBoxCurrentUser As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents CheckBoxKeepOnScan As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBrowseTagParameterOPCControls))
        Me.TreeViewServices = New System.Windows.Forms.TreeView
        Me.ImageListforServices = New System.Windows.Forms.ImageList(Me.components)
        Me.TreeViewTags = New System.Windows.Forms.TreeView
        Me.ContextMenuTags = New System.Windows.Forms.ContextMenu
        Me.MenuItemExpandAll = New System.Windows.Forms.MenuItem
        Me.MenuItemCollapseAll = New System.Windows.Forms.MenuItem
        Me.MenuItemExpandGroup = New System.Windows.Forms.MenuItem
        Me.MenuItemCollapsGroup = New System.Windows.Forms.MenuItem
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.TextBoxTag = New System.Windows.Forms.TextBox
        Me.LabelNetworkNodeTip = New System.Windows.Forms.Label
        Me.ButtonSelectNode = New System.Windows.Forms.Button
        Me.TextBoxSelectedNode = New System.Windows.Forms.TextBox
        Me.LabelSelectedNode = New System.Windows.Forms.Label
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.LabelTag = New System.Windows.Forms.Label
        Me.LabelDirectOPCAccessPath = New System.Windows.Forms.Label
        Me.TextBoxDirectOPCAccessPath = New System.Windows.Forms.TextBox
        Me.LabelDirectOPCUpdateRate = New System.Windows.Forms.Label
        Me.TextBoxDirectOPCUpdateRate = New System.Windows.Forms.TextBox
        Me.LabelDirectOPCDataType = New System.Windows.Forms.Label
        Me.LabelDirectOPCUpdateRateSeconds = New System.Windows.Forms.Label
        Me.ComboBoxDirectOPCDataType = New System.Windows.Forms.ComboBox
        Me.CheckBoxDirectOPC = New System.Windows.Forms.CheckBox
        Me.TextBoxFinalTag = New System.Windows.Forms.TextBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.ToolStripMenuItemLogIn = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemLogOff = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripTextBoxCurrentUser = New System.Windows.Forms.ToolStripTextBox
        Me.CheckBoxKeepOnScan = New System.Windows.Forms.CheckBox
        Me.Panel1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeViewServices
        '
        Me.TreeViewServices.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeViewServices.ImageIndex = 0
        Me.TreeViewServices.ImageList = Me.ImageListforServices
        Me.TreeViewServices.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewServices.Name = "TreeViewServices"
        Me.TreeViewServices.SelectedImageIndex = 6
        Me.TreeViewServices.Size = New System.Drawing.Size(200, 238)
        Me.TreeViewServices.TabIndex = 2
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
        Me.ImageListforServices.Images.SetKeyName(9, "")
        Me.ImageListforServices.Images.SetKeyName(10, "")
        Me.ImageListforServices.Images.SetKeyName(11, "")
        Me.ImageListforServices.Images.SetKeyName(12, "clock.ico")
        Me.ImageListforServices.Images.SetKeyName(13, "performance.ico")
        Me.ImageListforServices.Images.SetKeyName(14, "OPC_16.ico")
        Me.ImageListforServices.Images.SetKeyName(15, "go_16.png")
        Me.ImageListforServices.Images.SetKeyName(16, "stop_16.png")
        '
        'TreeViewTags
        '
        Me.TreeViewTags.ContextMenu = Me.ContextMenuTags
        Me.TreeViewTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewTags.HideSelection = False
        Me.TreeViewTags.ImageIndex = 0
        Me.TreeViewTags.ImageList = Me.ImageListforServices
        Me.TreeViewTags.Location = New System.Drawing.Point(208, 0)
        Me.TreeViewTags.Name = "TreeViewTags"
        Me.TreeViewTags.PathSeparator = "."
        Me.TreeViewTags.SelectedImageIndex = 6
        Me.TreeViewTags.Size = New System.Drawing.Size(328, 238)
        Me.TreeViewTags.TabIndex = 3
        '
        'ContextMenuTags
        '
        Me.ContextMenuTags.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemExpandAll, Me.MenuItemCollapseAll, Me.MenuItemExpandGroup, Me.MenuItemCollapsGroup})
        '
        'MenuItemExpandAll
        '
        Me.MenuItemExpandAll.Index = 0
        Me.MenuItemExpandAll.Text = "Expand All"
        '
        'MenuItemCollapseAll
        '
        Me.MenuItemCollapseAll.Index = 1
        Me.MenuItemCollapseAll.Text = "Collapse All"
        '
        'MenuItemExpandGroup
        '
        Me.MenuItemExpandGroup.Index = 2
        Me.MenuItemExpandGroup.Text = "Expand Group"
        '
        'MenuItemCollapsGroup
        '
        Me.MenuItemCollapsGroup.Index = 3
        Me.MenuItemCollapsGroup.Text = "Collapse Group"
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(7, 402)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(86, 34)
        Me.ButtonOK.TabIndex = 4
        Me.ButtonOK.Text = "OK"
        '
        'TextBoxTag
        '
        Me.TextBoxTag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxTag.Location = New System.Drawing.Point(99, 337)
        Me.TextBoxTag.Name = "TextBoxTag"
        Me.TextBoxTag.Size = New System.Drawing.Size(443, 20)
        Me.TextBoxTag.TabIndex = 5
        '
        'LabelNetworkNodeTip
        '
        Me.LabelNetworkNodeTip.Location = New System.Drawing.Point(5, 54)
        Me.LabelNetworkNodeTip.Name = "LabelNetworkNodeTip"
        Me.LabelNetworkNodeTip.Size = New System.Drawing.Size(240, 16)
        Me.LabelNetworkNodeTip.TabIndex = 11
        Me.LabelNetworkNodeTip.Text = "Select localhost, Network Node, or IP Address"
        '
        'ButtonSelectNode
        '
        Me.ButtonSelectNode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSelectNode.Location = New System.Drawing.Point(448, 30)
        Me.ButtonSelectNode.Name = "ButtonSelectNode"
        Me.ButtonSelectNode.Size = New System.Drawing.Size(96, 24)
        Me.ButtonSelectNode.TabIndex = 0
        Me.ButtonSelectNode.Text = "Select"
        '
        'TextBoxSelectedNode
        '
        Me.TextBoxSelectedNode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSelectedNode.Location = New System.Drawing.Point(88, 32)
        Me.TextBoxSelectedNode.Name = "TextBoxSelectedNode"
        Me.TextBoxSelectedNode.Size = New System.Drawing.Size(352, 20)
        Me.TextBoxSelectedNode.TabIndex = 1
        Me.TextBoxSelectedNode.Text = "localhost"
        '
        'LabelSelectedNode
        '
        Me.LabelSelectedNode.Location = New System.Drawing.Point(8, 34)
        Me.LabelSelectedNode.Name = "LabelSelectedNode"
        Me.LabelSelectedNode.Size = New System.Drawing.Size(80, 16)
        Me.LabelSelectedNode.TabIndex = 10
        Me.LabelSelectedNode.Text = "NetworkNode"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(456, 402)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(86, 34)
        Me.ButtonCancel.TabIndex = 6
        Me.ButtonCancel.Text = "Cancel"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.TreeViewTags)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.TreeViewServices)
        Me.Panel1.Location = New System.Drawing.Point(8, 72)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(536, 238)
        Me.Panel1.TabIndex = 12
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(200, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(8, 238)
        Me.Splitter1.TabIndex = 3
        Me.Splitter1.TabStop = False
        '
        'LabelTag
        '
        Me.LabelTag.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelTag.AutoSize = True
        Me.LabelTag.Location = New System.Drawing.Point(2, 340)
        Me.LabelTag.Name = "LabelTag"
        Me.LabelTag.Size = New System.Drawing.Size(26, 13)
        Me.LabelTag.TabIndex = 13
        Me.LabelTag.Text = "Tag"
        '
        'LabelDirectOPCAccessPath
        '
        Me.LabelDirectOPCAccessPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelDirectOPCAccessPath.AutoSize = True
        Me.LabelDirectOPCAccessPath.Location = New System.Drawing.Point(2, 362)
        Me.LabelDirectOPCAccessPath.Name = "LabelDirectOPCAccessPath"
        Me.LabelDirectOPCAccessPath.Size = New System.Drawing.Size(92, 13)
        Me.LabelDirectOPCAccessPath.TabIndex = 14
        Me.LabelDirectOPCAccessPath.Text = "OPC Access Path"
        Me.LabelDirectOPCAccessPath.Visible = False
        '
        'TextBoxDirectOPCAccessPath
        '
        Me.TextBoxDirectOPCAccessPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxDirectOPCAccessPath.Location = New System.Drawing.Point(99, 359)
        Me.TextBoxDirectOPCAccessPath.Name = "TextBoxDirectOPCAccessPath"
        Me.TextBoxDirectOPCAccessPath.Size = New System.Drawing.Size(443, 20)
        Me.TextBoxDirectOPCAccessPath.TabIndex = 8
        Me.TextBoxDirectOPCAccessPath.Visible = False
        '
        'LabelDirectOPCUpdateRate
        '
        Me.LabelDirectOPCUpdateRate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelDirectOPCUpdateRate.AutoSize = True
        Me.LabelDirectOPCUpdateRate.Location = New System.Drawing.Point(2, 383)
        Me.LabelDirectOPCUpdateRate.Name = "LabelDirectOPCUpdateRate"
        Me.LabelDirectOPCUpdateRate.Size = New System.Drawing.Size(93, 13)
        Me.LabelDirectOPCUpdateRate.TabIndex = 16
        Me.LabelDirectOPCUpdateRate.Text = "OPC Update Rate"
        Me.LabelDirectOPCUpdateRate.Visible = False
        '
        'TextBoxDirectOPCUpdateRate
        '
        Me.TextBoxDirectOPCUpdateRate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBoxDirectOPCUpdateRate.Location = New System.Drawing.Point(99, 380)
        Me.TextBoxDirectOPCUpdateRate.Name = "TextBoxDirectOPCUpdateRate"
        Me.TextBoxDirectOPCUpdateRate.Size = New System.Drawing.Size(67, 20)
        Me.TextBoxDirectOPCUpdateRate.TabIndex = 9
        Me.TextBoxDirectOPCUpdateRate.Text = "1.0"
        Me.TextBoxDirectOPCUpdateRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxDirectOPCUpdateRate.Visible = False
        '
        'LabelDirectOPCDataType
        '
        Me.LabelDirectOPCDataType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelDirectOPCDataType.AutoSize = True
        Me.LabelDirectOPCDataType.Location = New System.Drawing.Point(229, 383)
        Me.LabelDirectOPCDataType.Name = "LabelDirectOPCDataType"
        Me.LabelDirectOPCDataType.Size = New System.Drawing.Size(57, 13)
        Me.LabelDirectOPCDataType.TabIndex = 18
        Me.LabelDirectOPCDataType.Text = "Data Type"
        Me.LabelDirectOPCDataType.Visible = False
        '
        'LabelDirectOPCUpdateRateSeconds
        '
        Me.LabelDirectOPCUpdateRateSeconds.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelDirectOPCUpdateRateSeconds.AutoSize = True
        Me.LabelDirectOPCUpdateRateSeconds.Location = New System.Drawing.Point(171, 383)
        Me.LabelDirectOPCUpdateRateSeconds.Name = "LabelDirectOPCUpdateRateSeconds"
        Me.LabelDirectOPCUpdateRateSeconds.Size = New System.Drawing.Size(49, 13)
        Me.LabelDirectOPCUpdateRateSeconds.TabIndex = 19
        Me.LabelDirectOPCUpdateRateSeconds.Text = "Seconds"
        Me.LabelDirectOPCUpdateRateSeconds.Visible = False
        '
        'ComboBoxDirectOPCDataType
        '
        Me.ComboBoxDirectOPCDataType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxDirectOPCDataType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDirectOPCDataType.Items.AddRange(New Object() {"Double Float", "Single Float", "Signed Byte", "Unsigned Byte", "Short Integer", "Unsigned Short Integer", "Integer", "Unsigned Integer", "Long Integer", "Unsigned Long Integer", "Boolean", "String", "Array Double", "Array Integer", "Array String", "Array Single", "Array Byte", "Array Bool", "Object Type"})
        Me.ComboBoxDirectOPCDataType.Location = New System.Drawing.Point(290, 380)
        Me.ComboBoxDirectOPCDataType.MaxDropDownItems = 19
        Me.ComboBoxDirectOPCDataType.Name = "ComboBoxDirectOPCDataType"
        Me.ComboBoxDirectOPCDataType.Size = New System.Drawing.Size(159, 21)
        Me.ComboBoxDirectOPCDataType.TabIndex = 10
        Me.ComboBoxDirectOPCDataType.Visible = False
        '
        'CheckBoxDirectOPC
        '
        Me.CheckBoxDirectOPC.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxDirectOPC.AutoSize = True
        Me.CheckBoxDirectOPC.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxDirectOPC.ImageIndex = 7
        Me.CheckBoxDirectOPC.ImageList = Me.ImageListforServices
        Me.CheckBoxDirectOPC.Location = New System.Drawing.Point(13, 316)
        Me.CheckBoxDirectOPC.Name = "CheckBoxDirectOPC"
        Me.CheckBoxDirectOPC.Size = New System.Drawing.Size(109, 17)
        Me.CheckBoxDirectOPC.TabIndex = 7
        Me.CheckBoxDirectOPC.Text = "Direct OPC          "
        Me.CheckBoxDirectOPC.UseVisualStyleBackColor = True
        '
        'TextBoxFinalTag
        '
        Me.TextBoxFinalTag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxFinalTag.Location = New System.Drawing.Point(99, 410)
        Me.TextBoxFinalTag.Name = "TextBoxFinalTag"
        Me.TextBoxFinalTag.ReadOnly = True
        Me.TextBoxFinalTag.Size = New System.Drawing.Size(351, 20)
        Me.TextBoxFinalTag.TabIndex = 21
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemLogIn, Me.ToolStripMenuItemLogOff, Me.ToolStripTextBoxCurrentUser})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(547, 24)
        Me.MenuStrip1.TabIndex = 74
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItemLogIn
        '
        Me.ToolStripMenuItemLogIn.Image = CType(resources.GetObject("ToolStripMenuItemLogIn.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemLogIn.Name = "ToolStripMenuItemLogIn"
        Me.ToolStripMenuItemLogIn.Size = New System.Drawing.Size(65, 21)
        Me.ToolStripMenuItemLogIn.Text = "Log In"
        Me.ToolStripMenuItemLogIn.Visible = False
        '
        'ToolStripMenuItemLogOff
        '
        Me.ToolStripMenuItemLogOff.Image = CType(resources.GetObject("ToolStripMenuItemLogOff.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemLogOff.Name = "ToolStripMenuItemLogOff"
        Me.ToolStripMenuItemLogOff.Size = New System.Drawing.Size(71, 21)
        Me.ToolStripMenuItemLogOff.Text = "Log Off"
        Me.ToolStripMenuItemLogOff.Visible = False
        '
        'ToolStripTextBoxCurrentUser
        '
        Me.ToolStripTextBoxCurrentUser.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ToolStripTextBoxCurrentUser.Name = "ToolStripTextBoxCurrentUser"
        Me.ToolStripTextBoxCurrentUser.ReadOnly = True
        Me.ToolStripTextBoxCurrentUser.Size = New System.Drawing.Size(100, 21)
        Me.ToolStripTextBoxCurrentUser.Visible = False
        '
        'CheckBoxKeepOnScan
        '
        Me.CheckBoxKeepOnScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxKeepOnScan.AutoSize = True
        Me.CheckBoxKeepOnScan.Checked = True
        Me.CheckBoxKeepOnScan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxKeepOnScan.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxKeepOnScan.Location = New System.Drawing.Point(163, 316)
        Me.CheckBoxKeepOnScan.Name = "CheckBoxKeepOnScan"
        Me.CheckBoxKeepOnScan.Size = New System.Drawing.Size(152, 17)
        Me.CheckBoxKeepOnScan.TabIndex = 75
        Me.CheckBoxKeepOnScan.Text = "Keep On Continuous Scan"
        Me.CheckBoxKeepOnScan.UseVisualStyleBackColor = True
        Me.CheckBoxKeepOnScan.Visible = False
        '
        'FormBrowseTagParameterOPCControls
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(547, 443)
        Me.Controls.Add(Me.CheckBoxKeepOnScan)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.CheckBoxDirectOPC)
        Me.Controls.Add(Me.TextBoxFinalTag)
        Me.Controls.Add(Me.ComboBoxDirectOPCDataType)
        Me.Controls.Add(Me.LabelDirectOPCUpdateRateSeconds)
        Me.Controls.Add(Me.LabelDirectOPCDataType)
        Me.Controls.Add(Me.TextBoxDirectOPCUpdateRate)
        Me.Controls.Add(Me.LabelDirectOPCUpdateRate)
        Me.Controls.Add(Me.TextBoxDirectOPCAccessPath)
        Me.Controls.Add(Me.LabelDirectOPCAccessPath)
        Me.Controls.Add(Me.LabelTag)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.LabelNetworkNodeTip)
        Me.Controls.Add(Me.ButtonSelectNode)
        Me.Controls.Add(Me.TextBoxSelectedNode)
        Me.Controls.Add(Me.LabelSelectedNode)
        Me.Controls.Add(Me.TextBoxTag)
        Me.Controls.Add(Me.ButtonOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(400, 200)
        Me.Name = "FormBrowseTagParameterOPCControls"
        Me.Text = "Browse Tag and Parameter"
        Me.Panel1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
