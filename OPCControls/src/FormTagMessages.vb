' Builds an ordered list of scrolling-text tag messages by browsing the tags of an OPC Systems
' service on this machine or on a network host. The host is picked from a tree or typed in.
' Selecting a service node calls ShowTags, which opens or reuses a .NET Remoting TCP proxy through
' GetOPCSystemsService, reads the service version, and fills the tag tree with groups, tags and
' their parameter names. Children tagged "Empty" make nodes look expandable, and the AfterExpand
' handlers remove them and load the real children on demand. Choosing a parameter node puts its
' full path into TextBoxPenToAdd, and AddTagMessage turns that path into a ClassScrollingTextTag
' whose format strings come from the tag's description and units. The m_TagMessages array, the
' list view rows and the property grid selection share one index, so each change to the array is
' followed by a rebuild or a matching append of the rows.
Imports OPCSystemsInterface
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.ComponentModel

Public Class FormTagMessages
    ''' <summary>
    ''' Backing store for the messages; row i of ListViewTrendPointsToAdd shows element i, and the
    ''' property setter keeps the elements sorted by Order.
    ''' </summary>
    Private m_TagMessages() As ClassScrollingTextTag
    ''' <summary>
    ''' While False, TreeViewServices_AfterExpand ignores expansions, so the services tree can be
    ''' rebuilt without reading hosts or tags.
    ''' </summary>
    Private EnableBrowseSelection As Boolean
    Private mOPCSystems As OPCSystemsInterface.IOPCSystems
    ''' <summary>
    ''' ServiceNodeSelected is the host being browsed, or "" after the Network node is picked;
    ''' ServiceNodeRetrieved is the host the current proxy was opened for, and the connection cache
    ''' and the remote path prefix use it.
    ''' </summary>
    Private ServiceNodeSelected, ServiceNodeRetrieved As String
    ''' <summary>
    ''' While False, TreeViewTags_AfterSelect does nothing and TreeViewTags_AfterExpand does not
    ''' move the selection, so bulk loading and expanding leave the chosen path alone.
    ''' </summary>
    Private EnableTagSelection As Boolean
    ''' <summary>
    ''' Parameter names and types read from the connected service; ParametersArray supplies the
    ''' children added under every tag node.
    ''' </summary>
    Dim ParametersArray(), ParameterTypesArray() As String
    Dim LastNodeSelected As TreeNode
    ''' <summary>
    ''' Controls whether the context menu offers adding a message; it is True only after a parameter
    ''' node was selected.
    ''' </summary>
    Dim LastNodeSelectedIsParameter As Boolean = False

    ''' <summary>
    ''' Version reported by the connected service, or 0 when there is none; at 60 or above ShowTags
    ''' uses the secure calls with the user's credentials.
    ''' </summary>
    Private m_LastSelectedOPCSystemsVersion As Integer = 0

    Public Property TagMessages() As ClassScrollingTextTag()
        Get
            ' Returns a new array ordered by Order that holds references to the same message
            ' objects, so edits to them reach the stored list.
            If m_TagMessages Is Nothing Then Return Nothing
            Dim CurrentOrder, NextOrder As Integer
            Dim TagMessage As ClassScrollingTextTag
            Dim MyTagMessages(m_TagMessages.Length - 1) As ClassScrollingTextTag
            ' Each pass of the While collects every message whose Order equals CurrentOrder, then
            ' jumps CurrentOrder to the smallest Order above it. The first pass also collects
            ' negative orders, as if they were 0. For orders {3, -2, 1} the passes yield -2, then
            ' 1, then 3, and equal orders keep their array sequence.
            CurrentOrder = 0
            Dim i As Integer = 0
            While i < m_TagMessages.Length
                For Each TagMessage In m_TagMessages
                    If (TagMessage.Order = CurrentOrder) Or (TagMessage.Order < 0 And CurrentOrder = 0) Then
                        MyTagMessages(i) = TagMessage
                        i += 1
                    End If
                Next
                ' Integer.MaxValue survives only when no larger Order exists, which happens once
                ' every message has been placed and i has reached the length.
                NextOrder = Integer.MaxValue
                For Each TagMessage In m_TagMessages
                    If NextOrder > TagMessage.Order And TagMessage.Order > CurrentOrder Then
                        NextOrder = TagMessage.Order
                    End If
                Next
                CurrentOrder = NextOrder
            End While
            Return MyTagMessages
        End Get
        Set(ByVal Value As ClassScrollingTextTag())
            ' Always starts from an empty array, so a Nothing value clears the list and its rows.
            m_TagMessages = New ClassScrollingTextTag() {}
            If Value Is Nothing Then
                RefreshPenList()
                Exit Property
            End If
            If m_TagMessages Is Nothing Then
                m_TagMessages = New ClassScrollingTextTag() {}
            End If
            Dim TagMessageInserted As Boolean
            Dim TagMessage, LocalTagMessage As ClassScrollingTextTag
            Dim j As Integer
            ' Inserts each message before the first stored one with a larger Order, so equal
            ' orders keep the sequence in which they arrive. With stored orders {1, 3}, a message
            ' with Order 2 lands between them, and one with Order 3 goes after the existing 3.
            ' Nothing entries are skipped.
            For Each TagMessage In Value
                If Not (TagMessage Is Nothing) Then
                    j = 0
                    TagMessageInserted = True
                    ' One slot larger than the current array; when no larger Order is met during
                    ' the walk, the new message fills that last slot.
                    Dim TempTagMessages(m_TagMessages.Length) As ClassScrollingTextTag
                    If m_TagMessages.Length > 0 Then
                        For Each LocalTagMessage In m_TagMessages
                            If TagMessageInserted AndAlso LocalTagMessage.Order > TagMessage.Order Then
                                TempTagMessages(j) = TagMessage
                                j += 1
                                TagMessageInserted = False
                            End If
                            TempTagMessages(j) = LocalTagMessage
                            j += 1
                        Next
                    End If
                    If TagMessageInserted Then
                        TempTagMessages(j) = TagMessage
                    End If
                    ReDim m_TagMessages(TempTagMessages.Length - 1)
                    For j = 0 To TempTagMessages.Length - 1
                        m_TagMessages(j) = TempTagMessages(j)
                    Next
                End If
            Next
            ' Rebuilds the rows from the sorted array so each row index matches its message again.
            RefreshPenList()
        End Set
    End Property

    ''' <summary>
    ''' Loads the tags of the selected service node into the tag tree. EnableTagSelection is held
    ''' False during the load so the tag tree's handlers ignore the rebuild. Only the three
    ''' recognised node kinds turn it back on; any other node tag leaves it False.
    ''' </summary>
    Private Sub TreeViewServices_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewServices.AfterSelect
        TreeViewTags.Nodes.Clear()
        If TreeViewServices.SelectedNode Is Nothing Then Exit Sub
        EnableTagSelection = False
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' "Local" maps to localhost and "NetworkNode" to the host name shown on the node, while
        ' "Network" only empties the browse target.
        If e.Node.Tag = "Local" Then
            ServiceNodeSelected = "localhost"
            TextBoxSelectedNode.Text = ServiceNodeSelected
            ShowTags(ServiceNodeSelected)
            Me.Text = "Tags - Local"
            EnableTagSelection = True
        ElseIf e.Node.Tag = "NetworkNode" Then
            ServiceNodeSelected = e.Node.Text
            TextBoxSelectedNode.Text = ServiceNodeSelected
            ShowTags(ServiceNodeSelected)
            Me.Text = "Tags - " & e.Node.Text
            EnableTagSelection = True
        ElseIf e.Node.Tag = "Network" Then
            TreeViewTags.Nodes.Clear()
            ServiceNodeSelected = ""
            Me.Text = "Tags"
            EnableTagSelection = True
        End If
    End Sub
    ''' <summary>
    ''' Repeats the load when a node is clicked. GetOPCSystemsService reuses the proxy for an
    ''' unchanged host, so only the tag lists are read again. Unlike AfterSelect, this handler turns
    ''' tag selection back on for every node kind.
    ''' </summary>
    Private Sub TreeViewServices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeViewServices.Click
        TreeViewTags.Nodes.Clear()
        If TreeViewServices.SelectedNode Is Nothing Then Exit Sub
        EnableTagSelection = False
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If TreeViewServices.SelectedNode.Tag = "Local" Then
            ServiceNodeSelected = "localhost"
            TextBoxSelectedNode.Text = ServiceNodeSelected
            ShowTags(ServiceNodeSelected)
            Me.Text = "Browse Tags - Local"
        End If
        If TreeViewServices.SelectedNode.Tag = "NetworkNode" Then
            ServiceNodeSelected = TreeViewServices.SelectedNode.Text
            TextBoxSelectedNode.Text = ServiceNodeSelected
            ShowTags(ServiceNodeSelected)
            Me.Text = "Browse Tags - " & TreeViewServices.SelectedNode.Text
        End If
        If TreeViewServices.SelectedNode.Tag = "Network" Then
            TreeViewTags.Nodes.Clear()
            ServiceNodeSelected = ""
            Me.Text = "Browse Tags"
        End If
        EnableTagSelection = True
    End Sub
    Private Sub FormTagMessages_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Drops any proxy so the first ShowTags connects afresh.
        mOPCSystems = Nothing
        RefreshBrowseViews()
    End Sub

    ''' <summary>
    ''' Rebuilds the services tree with the label node, Local and Network. Only Local and Network
    ''' get "Empty" children, so the label node cannot be expanded.
    ''' </summary>
    Private Sub RefreshBrowseViews()
        Dim RootNode As TreeNode
        TreeViewTags.Nodes.Clear()
        TreeViewServices.Nodes.Clear()
        EnableBrowseSelection = False
        RootNode = TreeViewServices.Nodes.Add("OPC Systems Services")
        RootNode.ImageIndex = 8
        RootNode.Tag = "OPC Systems"
        RootNode = TreeViewServices.Nodes.Add("Local")
        RootNode.ImageIndex = 4
        RootNode.Tag = "Local"
        ' Adding an Empty Node to Local node causes Explorer like behaviour because it gives the impression
        '  that Local node can be expanded. Thus causing the Node Expanded Event to be raised only when
        '  Local Node is expanded by the user. SelectedNode is set in the NodeExpanded Event.
        RootNode = RootNode.Nodes.Add("Local")
        RootNode.ImageIndex = 4
        RootNode.Tag = "Empty"
        RootNode = TreeViewServices.Nodes.Add("Network")
        RootNode.ImageIndex = 5
        RootNode.Tag = "Network"
        ' Adding an Empty Node to Network node causes Explorer like behaviour because it gives the impression
        '  that Network node can be expanded. Thus causing the Node Expanded Event to be raised only when
        '  Network Node is expanded by the user. SelectedNode is set in the NodeExpanded Event.
        RootNode = RootNode.Nodes.Add("Network")
        RootNode.ImageIndex = 5
        RootNode.Tag = "Empty"
        EnableBrowseSelection = True

    End Sub
    ''' <summary>
    ''' Adds one NetworkNode entry per host from ModuleNetworkConnect.ReturnHosts, each with its own
    ''' "Empty" child. When the list is Nothing, the Network node is left without children.
    ''' </summary>
    Private Sub RefreshServices(ByRef RootNode As TreeNode)
        Dim ComputerList() As String
        Dim NewNode As TreeNode
        Dim Computer As String

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ComputerList = ModuleNetworkConnect.ReturnHosts()
        If ComputerList Is Nothing Then Exit Sub
        For Each Computer In ComputerList
            NewNode = RootNode.Nodes.Add(Computer)
            NewNode.ImageIndex = 4
            NewNode.Tag = "NetworkNode"
            ' Adding an Empty Node to each of the Computers causes Explorer like behaviour because it gives the impression
            '  that a Computer Node can be expanded. Thus causing the Node Expanded Event to be raised only when
            '  a Computer Node is expanded by the user. SelectedNode is set in the NodeExpanded Event.
            NewNode = NewNode.Nodes.Add(Computer)
            NewNode.ImageIndex = 1
            NewNode.Tag = "Empty"
        Next
        TreeViewServices.Sorted = False
    End Sub

    ''' <summary>
    ''' On a node's first expansion its "Empty" child is removed, and for Network the host list is
    ''' read; later expansions find a real first child and do nothing. Setting SelectedNode raises
    ''' AfterSelect, which is what loads the tags for Local and host nodes.
    ''' </summary>
    Private Sub TreeViewServices_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewServices.AfterExpand
        If Not EnableBrowseSelection Then Exit Sub
        If e.Node.FirstNode.Tag = "Empty" Then
            e.Node.Nodes.Remove(e.Node.FirstNode)
            Select Case e.Node.Tag
                Case "Local"
                    e.Node.Expand()
                    TreeViewServices.SelectedNode = e.Node
                Case "NetworkNode"
                    e.Node.Expand()
                    TreeViewServices.SelectedNode = e.Node
                Case "Network"
                    RefreshServices(e.Node)
                    e.Node.Expand()
                    TreeViewServices.SelectedNode = e.Node
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Fills the tag tree, or the children of RootNode when one is given, with the tags and
    ''' subgroups under ReferenceGroup, which is "" for the top level. A failed connection shows an
    ''' error before anything is cleared, so the old tree stays. Tags are added before groups; each
    ''' tag gets one child per parameter name, and each group gets an "Empty" child for later
    ''' loading.
    ''' </summary>
    Private Sub ShowTags(ByVal NetworkNode As String, Optional ByVal ReferenceGroup As String = "", Optional ByRef RootNode As TreeNode = Nothing)
        Dim NewNode As TreeNode
        Dim Tagname, TagGroupName As String
        Dim TagnamesArray(), GroupNamesArray() As String
        Dim i As Integer
        Dim Parameter As String
        Dim Result As Boolean
        Dim ResultString As String = ""

        Result = GetOPCSystemsService(NetworkNode)
        If Not Result Then
            MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        If RootNode Is Nothing Then
            TreeViewTags.Nodes.Clear()
        Else
            RootNode.Nodes.Clear()
        End If
        ReDim GroupNamesArray(-1)
        ReDim TagnamesArray(-1)
        Dim ReadValues() As String
        ' Secure replies carry "Success" in element 0 followed by the names, or an error text in
        ' element 1. For {"Success", "G1", "G2"} the upper bound is 3 - 2 = 1, so the array holds
        ' G1 and G2; a bare {"Success"} yields an empty array.
        If m_LastSelectedOPCSystemsVersion >= 60 Then
            ReadValues = mOPCSystems.SecureGetGroupNames(CurrentUserName, CurrentEncryptedPassword, ReferenceGroup)
            If ReadValues Is Nothing Then
                ' Errors are collected here while the tree is still built from whichever list was
                ' read, and all of them appear in one message box at the end.
                ResultString &= "Cannot obtain Tag Groups" & ControlChars.CrLf
            Else
                If ReadValues(0) = "Success" Then
                    ReDim GroupNamesArray(ReadValues.GetLength(0) - 2)
                    For i = 1 To ReadValues.GetLength(0) - 1
                        GroupNamesArray(i - 1) = ReadValues(i)
                    Next
                Else
                    ResultString &= ReadValues(1) & ControlChars.CrLf
                End If
            End If
            ReadValues = mOPCSystems.SecureGetTagNames(CurrentUserName, CurrentEncryptedPassword, ReferenceGroup)
            If ReadValues Is Nothing Then
                ResultString &= "Cannot obtain Tag Names" & ControlChars.CrLf
            Else
                If ReadValues(0) = "Success" Then
                    ReDim TagnamesArray(ReadValues.GetLength(0) - 2)
                    For i = 1 To ReadValues.GetLength(0) - 1
                        TagnamesArray(i - 1) = ReadValues(i)
                    Next
                Else
                    ResultString &= ReadValues(1) & ControlChars.CrLf
                End If
            End If
        Else
            GroupNamesArray = mOPCSystems.GetGroupNames(ReferenceGroup)
            TagnamesArray = mOPCSystems.GetTagNames(ReferenceGroup)
        End If
        For Each Tagname In TagnamesArray
            If RootNode Is Nothing Then
                NewNode = TreeViewTags.Nodes.Add(Tagname)
            Else
                NewNode = RootNode.Nodes.Add(Tagname)
            End If
            NewNode.ImageIndex = 7
            NewNode.Tag = "Tag"
            For Each Parameter In ParametersArray
                Dim ParameterNode As TreeNode
                ParameterNode = NewNode.Nodes.Add(Parameter)
                ' The Value parameter gets its own icon, index 9; every other parameter uses index
                ' 10.
                If Parameter = "Value" Then
                    ParameterNode.ImageIndex = 9
                Else
                    ParameterNode.ImageIndex = 10
                End If
                ParameterNode.Tag = "Parameter"
            Next
        Next
        For Each TagGroupName In GroupNamesArray
            If RootNode Is Nothing Then
                NewNode = TreeViewTags.Nodes.Add(TagGroupName)
            Else
                NewNode = RootNode.Nodes.Add(TagGroupName)
            End If
            NewNode.ImageIndex = 1
            NewNode.Tag = "Group"
            NewNode = NewNode.Nodes.Add("Group")
            NewNode.ImageIndex = 1
            NewNode.Tag = "Empty"
        Next

        If ResultString = "" Then
            Return
        End If
        MessageBox.Show(ResultString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Function GetOPCSystemsService(ByVal NetworkNode As String) As Boolean
        ' Returns True at once when a proxy exists for the same host. Otherwise it records the
        ' host first, clears the parameter names and version, and connects on port 58723.
        If Not mOPCSystems Is Nothing And NetworkNode = ServiceNodeRetrieved Then
            Return True
        End If
        ServiceNodeRetrieved = NetworkNode
        ClearParameterStrings()
        Try
            mOPCSystems = Nothing
        Catch ex As Exception
        End Try
        m_LastSelectedOPCSystemsVersion = 0
        RegClientChannel()
        Dim ChannelString As String
        Try
            ChannelString = "tcp://" & NetworkNode & ":58723/OPC Systems Interface"
            ' Activator.GetObject only builds the proxy, so the GetVersion call is what reaches
            ' the service and throws when the service cannot be reached.
            mOPCSystems = CType(Activator.GetObject(GetType(IOPCSystems), ChannelString), IOPCSystems)
            m_LastSelectedOPCSystemsVersion = mOPCSystems.GetVersion
        Catch ex As Exception
            m_LastSelectedOPCSystemsVersion = 0
            ' Dropped, so the next call for this node connects again.
            mOPCSystems = Nothing
            Return False
        End Try
        ' Parameter names are read only after a successful connection; until then the arrays stay
        ' empty.
        GetParameterStrings()
        Return True
    End Function
    ''' <summary>
    ''' Removes the "Empty" child on a node's first expansion. Every expansion of a Group node then
    ''' reloads its children from the service, passing the node's FullPath as the reference group.
    ''' When tag selection is on, the expanded node also becomes the selection.
    ''' </summary>
    Private Sub TreeViewTags_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewTags.AfterExpand
        If e.Node.FirstNode.Tag = "Empty" Then
            e.Node.Nodes.Remove(e.Node.FirstNode)
        End If
        If ServiceNodeSelected = "" Then Exit Sub
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Select Case e.Node.Tag
            Case "Group"
                ShowTags(ServiceNodeSelected, e.Node.FullPath, e.Node)
        End Select

        If EnableTagSelection Then
            ' Runs the select logic for the expanded node before making it the selection.
            TreeViewTags_AfterSelect(sender, e)
            TreeViewTags.SelectedNode = e.Node
            LastNodeSelected = e.Node
        End If
    End Sub

    ''' <summary>
    ''' Only a Parameter node yields a path to add. Any other node, or none, empties
    ''' TextBoxPenToAdd, which disables the add button through TextChanged.
    ''' </summary>
    Private Sub TreeViewTags_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewTags.AfterSelect

        Dim NewTagPath As String
        If Not EnableTagSelection Then Exit Sub

        If e.Node Is Nothing Then
            LastNodeSelectedIsParameter = False
            TextBoxPenToAdd.Text = ""
        Else
            If e.Node.Tag = "Tag" Then
                Dim TagPath, TagName As String
                TagName = e.Node.Text
                TagPath = e.Node.FullPath
                If TagPath = TagName Then
                    TagPath = ""
                Else
                    TagPath = TagPath.Remove(TagPath.Length - TagName.Length - 1, TagName.Length + 1)
                End If
                Dim Node As TreeNode
                Node = TreeViewTags.SelectedNode
            End If
            If e.Node.Tag = "Parameter" Then
                LastNodeSelectedIsParameter = True
                ' Selected Node is a Parameter node
                ' Get the Group and Tag Name of the node's parent and combine with Parameter
                Dim TagPath As String
                ' For a remote host the path gets a \\host\ prefix; host plant1 turns a FullPath P
                ' into \\plant1\P, and GetShortNameFromTag strips that prefix again.
                TagPath = TreeViewTags.SelectedNode.FullPath
                If ServiceNodeRetrieved = "localhost" Or ServiceNodeRetrieved = "" Then
                    NewTagPath = TagPath
                Else
                    NewTagPath = "\\" & ServiceNodeRetrieved & "\" & TagPath
                End If
                TextBoxPenToAdd.Text = NewTagPath
            Else
                LastNodeSelectedIsParameter = False
                TextBoxPenToAdd.Text = ""
            End If
        End If

        LastNodeSelected = e.Node
    End Sub

    ''' <summary>
    ''' Both arrays come from the service the proxy points to.
    ''' </summary>
    Private Sub GetParameterStrings()
        ParametersArray = mOPCSystems.GetTag_Parameter_Strings()
        ParameterTypesArray = mOPCSystems.GetTag_ParameterType_Strings()
    End Sub

    ''' <summary>
    ''' Uses empty arrays rather than Nothing, so the For Each over ParametersArray in ShowTags runs
    ''' zero times.
    ''' </summary>
    Private Sub ClearParameterStrings()
        ReDim ParametersArray(-1)
        ReDim ParameterTypesArray(-1)
    End Sub

    Private Sub MenuItemExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemExpandAll.Click
        ' Selection is suspended so that each expansion raised by ExpandAll does not select its
        ' node.
        EnableTagSelection = False
        TreeViewTags.ExpandAll()
        EnableTagSelection = True
    End Sub

    Private Sub MenuItemCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCollapseAll.Click
        TreeViewTags.CollapseAll()
    End Sub

    Private Sub MenuItemExpandGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemExpandGroup.Click
        ' Selection is suspended for the same reason while the selected node's subtree is
        ' expanded.
        EnableTagSelection = False
        If TreeViewTags.SelectedNode IsNot Nothing Then TreeViewTags.SelectedNode.ExpandAll()
        EnableTagSelection = True
    End Sub

    Private Sub MenuItemCollapsGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCollapsGroup.Click
        If TreeViewTags.SelectedNode IsNot Nothing Then TreeViewTags.SelectedNode.Collapse()
    End Sub

    Private Sub MenuItemAddTagMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemAddTagMessage.Click
        AddTagMessage()
    End Sub

    ''' <summary>
    ''' Appends a message for the path in TextBoxPenToAdd with an Order one above the highest
    ''' existing one. The search starts from 0, so negative orders are ignored: orders {2, 5} give
    ''' 6, and an empty list gives 1. m_TagMessages must already be an array, as the setter and the
    ''' delete handlers leave it.
    ''' </summary>
    Private Sub AddTagMessage()
        If TextBoxPenToAdd.Text = "" Then Exit Sub
        Dim ScrollingTagMessage As ClassScrollingTextTag
        Dim FullTagText As String = TextBoxPenToAdd.Text
        Dim MaxOrder As Integer
        Dim TagFound As Boolean
        Dim i As Integer
        Dim ShortName As String = GetShortNameFromTag(TextBoxPenToAdd.Text)
        Dim TagName, GroupPath As String
        Dim ExistingMessage As ClassScrollingTextTag

        MaxOrder = 0
        If Not m_TagMessages Is Nothing Then
            For Each ExistingMessage In m_TagMessages
                If ExistingMessage.Order > MaxOrder Then
                    MaxOrder = ExistingMessage.Order
                End If
            Next
        End If

        TagFound = False
        Dim Description, Units, TrueValue, FalseValue, FormatFloat, FormatInteger As String
        FormatFloat = "0.000"
        FormatInteger = "0"
        TrueValue = "True"
        FalseValue = "False"

        Dim ShortNameParts() As String
        ' Splits the short name into groups, tag and parameter. "G1.G2.Pump.Value" gives TagName
        ' "Pump" and GroupPath "G1.G2", while "Pump.Value" gives TagName "Pump" and GroupPath "". The
        ' parameter part is not used.
        ShortNameParts = Split(ShortName, ".")
        If ShortNameParts.GetLength(0) > 2 Then
            TagName = ShortNameParts(ShortNameParts.GetLength(0) - 2)
            GroupPath = ShortNameParts(0)
            For i = 1 To ShortNameParts.GetLength(0) - 3
                GroupPath &= "." & ShortNameParts(i)
            Next
            TagFound = True
        ElseIf ShortNameParts.GetLength(0) = 2 Then
            TagName = ShortNameParts(0)
            GroupPath = ""
            TagFound = True
        Else
            TagName = ""
            GroupPath = ""
            TagFound = False
        End If

        ' Description and units come from the current proxy, the host last connected, whatever
        ' host the path names. Description "Pump speed" with units "rpm" gives "Pump speed 0.000
        ' rpm", "Pump speed 0 rpm", "Pump speed is True" and "Pump speed is False". With neither,
        ' the plain defaults stay, and they also stay when the name has no tag part.
        If TagFound Then
            Description = CStr(mOPCSystems.GetTag_Parameter_Value("Value", "Desc", TagName, GroupPath))
            Units = CStr(mOPCSystems.GetTag_Parameter_Value("Value", "Units", TagName, GroupPath))
            If Description <> "" Then
                TrueValue = Description & " is True"
                FalseValue = Description & " is False"
                If Units = "" Then
                    FormatFloat = Description & " 0.000"
                    FormatInteger = Description & " 0"
                Else
                    FormatFloat = Description & " 0.000 " & Units
                    FormatInteger = Description & " 0 " & Units
                End If
            Else
                If Units = "" Then
                    FormatFloat = "0.000"
                    FormatInteger = "0"
                Else
                    FormatFloat = "0.000 " & Units
                    FormatInteger = "0 " & Units
                End If
                TrueValue = "True"
                FalseValue = "False"
            End If
        Else
            Description = ""
            Units = ""
        End If
        ScrollingTagMessage = New ClassScrollingTextTag
        ScrollingTagMessage.TagPath = FullTagText
        ScrollingTagMessage.Order = MaxOrder + 1
        ScrollingTagMessage.FormatFloat = FormatFloat
        ScrollingTagMessage.FormatInteger = FormatInteger
        ScrollingTagMessage.FormatBooleanTrue = TrueValue
        ScrollingTagMessage.FormatBooleanFalse = FalseValue
        ' Grows the array by one and appends the row directly, which keeps row and array indices
        ' equal without a full refresh.
        ReDim Preserve m_TagMessages(m_TagMessages.Length)
        m_TagMessages(m_TagMessages.Length - 1) = ScrollingTagMessage
        ListViewTrendPointsToAdd.Items.Add(FullTagText)
    End Sub
    ''' <summary>
    ''' Rebuilds every row in array order; the selection and delete handlers rely on this to map row
    ''' indices to messages.
    ''' </summary>
    Friend Sub RefreshPenList()
        Dim TagMessage As ClassScrollingTextTag
        ListViewTrendPointsToAdd.Clear()
        For Each TagMessage In m_TagMessages
            ListViewTrendPointsToAdd.Items.Add(TagMessage.TagPath)
        Next
    End Sub

    ''' <summary>
    ''' Shows the message of a single selected row in the property grid, which edits that object in
    ''' place; a changed Order takes effect the next time the TagMessages getter sorts. When several
    ''' rows are selected, the grid is left as it was.
    ''' </summary>
    Private Sub ListViewTrendPointsToAdd_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewTrendPointsToAdd.SelectedIndexChanged
        If ListViewTrendPointsToAdd.SelectedIndices.Count <> 1 Then Exit Sub
        Dim i As Integer
        i = ListViewTrendPointsToAdd.SelectedIndices(0)
        If i < 0 Then
            PropertyGridPenAttributes.SelectedObject = Nothing
            Exit Sub
        End If
        Dim TagMessage As ClassScrollingTextTag
        TagMessage = m_TagMessages(i)
        If TagMessage Is Nothing Then
            PropertyGridPenAttributes.SelectedObject = Nothing
        Else
            PropertyGridPenAttributes.SelectedObject = TagMessage
        End If
    End Sub

    ''' <summary>
    ''' Copies each message whose row is not selected into NewTagMessages, counting them in j, then
    ''' shrinks the array to j elements. Deleting rows 1 and 3 of four keeps rows 0 and 2, and j = 0
    ''' gives an empty array rather than Nothing.
    ''' </summary>
    Private Sub MenuItemDeleteTags_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDeleteTags.Click
        If m_TagMessages.Length < 1 Then Exit Sub
        If ListViewTrendPointsToAdd.SelectedIndices.Count < 1 Then Exit Sub
        Dim j, i As Integer
        j = 0
        Dim NewTagMessages(m_TagMessages.Length - 1) As ClassScrollingTextTag
        If ListViewTrendPointsToAdd.SelectedIndices.Count > 0 Then
            PropertyGridPenAttributes.SelectedObject = Nothing
            For i = 0 To m_TagMessages.Length - 1
                If ListViewTrendPointsToAdd.SelectedIndices.Contains(i) Then Continue For
                NewTagMessages(j) = m_TagMessages(i)
                j += 1
            Next
        End If
        ReDim m_TagMessages(j - 1)
        If j > 0 Then
            For i = 0 To j - 1
                m_TagMessages(i) = NewTagMessages(i)
            Next
        End If
        RefreshPenList()
    End Sub

    Private Sub MenuItemDeleteAllTags_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDeleteAllTags.Click
        ' An upper bound of -1 leaves an empty array, so AddTagMessage can still grow it.
        ReDim m_TagMessages(-1)
        PropertyGridPenAttributes.SelectedObject = Nothing
        RefreshPenList()
    End Sub

    Private Sub ContextMenuListOfTrendTags_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuListOfTrendTags.Popup
        ' The add item appears only after a parameter node was selected.
        MenuItemAddTagMessage.Visible = LastNodeSelectedIsParameter
    End Sub

    Private Sub ButtonAddTagMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddTagMessage.Click
        AddTagMessage()
    End Sub

    ''' <summary>
    ''' Connects to the host typed in the box; the title changes even when ShowTags reports that the
    ''' service could not be reached.
    ''' </summary>
    Private Sub ButtonSelectNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelectNode.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ServiceNodeSelected = TextBoxSelectedNode.Text
        ShowTags(ServiceNodeSelected)
        EnableTagSelection = True
        Me.Text = "Browse Tags - " & ServiceNodeSelected
    End Sub

    Private Sub TextBoxPenToAdd_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxPenToAdd.TextChanged
        ' The button is enabled only when there is a path; AddTagMessage also returns early on an
        ' empty one.
        If TextBoxPenToAdd.Text = "" Then
            ButtonAddTagMessage.Enabled = False
        Else
            ButtonAddTagMessage.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Strips a \\host\ prefix, so "\\plant1\G1.Pump.Value" becomes "G1.Pump.Value". An empty host
    ''' or a missing backslash after the host yields "". Paths without the prefix come back
    ''' unchanged.
    ''' </summary>
    Private Function GetShortNameFromTag(ByVal TagName As String) As String
        Dim NewName As String
        Dim index As Integer
        NewName = TagName
        If NewName.StartsWith("\\") Then
            NewName = NewName.Remove(0, 2)
            index = NewName.IndexOf("\")
            If index > 0 Then
                NewName = NewName.Remove(0, index + 1)
            Else
                NewName = ""
            End If
        Else
            NewName = TagName
        End If
        Return NewName
    End Function
End Class
