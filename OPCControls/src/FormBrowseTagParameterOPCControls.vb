' Lets the user browse a remote service over .NET Remoting TCP and build a tag reference from what
' they pick: tag groups, tags and their parameters, or OPC server branches and items. The left
' tree lists the local host and the network hosts. Picking one calls ShowTags, which goes through
' GetOPCSystemsService to reuse or rebuild the proxy cached in mOPCSystems for that host. The
' right tree fills lazily: each expandable node gets a placeholder child, and
' TreeViewTags_AfterExpand swaps it for data from the service, using the Secure calls with
' credentials when the service version is 60 or more. EnableBrowseSelection and EnableTagSelection
' mute the handlers while trees are rebuilt. A selection writes TextBoxTag, and UpdateFinalTag
' turns it into TextBoxFinalTag, adding DirectOPC options when that check box is on.
Imports OPCSystemsInterface
Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Lifetime
Imports System.Runtime.Serialization.Formatters
Imports OPCSystemsBrowseComputers

Public Class FormBrowseTagParameterOPCControls


    ''' <summary>
    ''' False while RefreshBrowseViews rebuilds the services tree, so TreeViewServices_AfterExpand
    ''' ignores expansions until the tree is complete.
    ''' </summary>
    Private EnableBrowseSelection As Boolean
    ''' <summary>
    ''' Remoting proxy for the service that is connected now. Nothing means there is no connection.
    ''' GetOPCSystemsService sets it, and the version-probe fallbacks in the Show methods reset it.
    ''' </summary>
    Private mOPCSystems As IOPCSystems
    ''' <summary>
    ''' A single TCP channel, created on first connect and registered with ChannelServices once,
    ''' then reused for every host.
    ''' </summary>
    Private Channel As TcpChannel

    ''' <summary>
    ''' Host the user picked. It is empty when the Network root is chosen, and then
    ''' TreeViewTags_AfterExpand does nothing.
    ''' </summary>
    Private ServiceNodeSelected As String
    ''' <summary>
    ''' Host that mOPCSystems is connected to. GetOPCSystemsService reuses the proxy only when the
    ''' requested host equals this value, so clearing it forces a reconnect.
    ''' </summary>
    Private ServiceNodeRetrieved As String
    ''' <summary>
    ''' Guard read by TreeViewTags_AfterSelect and by the end of TreeViewTags_AfterExpand. It is
    ''' False while the tag tree is being filled or expanded in code.
    ''' </summary>
    Private EnableTagSelection As Boolean


    ''' <summary>
    ''' Parameter names cached at connect time. ShowParameters uses them instead of asking the
    ''' service when the service version is below 36. They are emptied on each reconnect.
    ''' </summary>
    Private ParametersArray() As String
    Private ParameterTypesArray() As String
    Private LastNodeSelected As TreeNode
    ''' <summary>
    ''' Version reported by the connected service, or 0 when there is no connection. The thresholds
    ''' 36, 44 and 60 choose which service calls and tree nodes are used.
    ''' </summary>
    Private m_OPCSystemsVersion As Integer
    ''' <summary>
    ''' Proxy through which browse sessions were last opened. CheckIfDifferentOPCSystems compares it
    ''' with mOPCSystems to disconnect a previous service before a new one is used.
    ''' </summary>
    Private mLastUsedOPCSystems As IOPCSystems
    ''' <summary>
    ''' Host prefix that UpdateFinalTag uses for DirectOPC strings. Each host-selection handler
    ''' keeps it in step with ServiceNodeSelected.
    ''' </summary>
    Friend LastServiceNodeForDirectOPCTextUpdate As String

    ''' <summary>
    ''' Connects to whatever host text was typed, the same way as picking a node in the services
    ''' tree. An unreachable host ends in the error box shown by ShowTags.
    ''' </summary>
    Private Sub ButtonSelectNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelectNode.Click
        'Check Current User
        UpdateCurrentUser(False)


        Cursor.Current = Cursors.WaitCursor
        Me.ServiceNodeSelected = Me.TextBoxSelectedNode.Text
        Me.LastServiceNodeForDirectOPCTextUpdate = Me.ServiceNodeSelected
        Me.ShowTags(Me.ServiceNodeSelected)
        Me.Text = "Browse Tags - " & Me.ServiceNodeSelected
    End Sub

    ''' <summary>
    ''' The node's Tag decides the action. "Local" maps to "localhost". "NetworkNode" uses the node
    ''' text as the host. "Network" clears the tag tree and empties the selected host. The root node
    ''' and "Empty" placeholders change nothing.
    ''' </summary>
    Private Sub TreeViewServices_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewServices.AfterSelect

        'Check Current User
        UpdateCurrentUser(False)

        Cursor.Current = Cursors.WaitCursor
        ' Tag is an Object, so the comparison with a string is late bound. A node whose Tag is
        ' Nothing compares as an empty string and matches no branch.
        If e.Node.Tag = "Local" Then       'Local has been selected
            Me.ServiceNodeSelected = "localhost"
            Me.LastServiceNodeForDirectOPCTextUpdate = Me.ServiceNodeSelected
            Me.TextBoxSelectedNode.Text = Me.ServiceNodeSelected
            Me.ShowTags(Me.ServiceNodeSelected)

            Me.Text = "Browse Tags - Local"
        ElseIf e.Node.Tag = "NetworkNode" Then   'User has selected an actual network node
            Me.ServiceNodeSelected = e.Node.Text
            Me.LastServiceNodeForDirectOPCTextUpdate = Me.ServiceNodeSelected
            Me.TextBoxSelectedNode.Text = Me.ServiceNodeSelected
            Me.ShowTags(Me.ServiceNodeSelected)

            Me.Text = "Browse Tags - " & e.Node.Text
        ElseIf e.Node.Tag = "Network" Then      'Network has been selected
            Me.TreeViewTags.Nodes.Clear()
            Me.ServiceNodeSelected = ""
            Me.LastServiceNodeForDirectOPCTextUpdate = Me.ServiceNodeSelected
            Me.Text = "Browse Tags"
        End If

    End Sub

    ''' <summary>
    ''' Ends this form's browse sessions on the last used service, so server connections opened for
    ''' browsing do not outlive the dialog.
    ''' </summary>
    Private Sub FormBrowseTagParameterOPCControls_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.ReleaseOPCBrowseNodes()
    End Sub

    ''' <summary>
    ''' Starts without a proxy. The first host selection opens the connection.
    ''' </summary>
    Private Sub FormBrowseTagParameter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.mOPCSystems = Nothing


        Me.RefreshBrowseViews()

        Exit Sub

    End Sub

    ''' <summary>
    ''' Rebuilds the services tree with three roots. Local and Network each get one placeholder
    ''' child tagged "Empty", so the tree shows an expand glyph. TreeViewServices_AfterExpand
    ''' removes the placeholder and loads the real content.
    ''' </summary>
    Private Sub RefreshBrowseViews()

        Me.TreeViewTags.Nodes.Clear()

        Me.TreeViewServices.Nodes.Clear()
        Me.EnableBrowseSelection = False
        Dim TmpNode As TreeNode = Me.TreeViewServices.Nodes.Add("OPC Systems Services")
        TmpNode.ImageIndex = 11
        TmpNode.Tag = "OPC Systems"

        TmpNode = Me.TreeViewServices.Nodes.Add("Local")
        TmpNode.ImageIndex = 4
        TmpNode.Tag = "Local"
        TmpNode = TmpNode.Nodes.Add("Local")
        TmpNode.ImageIndex = 4
        TmpNode.Tag = "Empty"

        TmpNode = Me.TreeViewServices.Nodes.Add("Network")
        TmpNode.ImageIndex = 5
        TmpNode.Tag = "Network"
        TmpNode = TmpNode.Nodes.Add("Network")
        TmpNode.ImageIndex = 5
        TmpNode.Tag = "Empty"

        Me.EnableBrowseSelection = True

    End Sub

    ''' <summary>
    ''' Adds one node per host returned by ReturnHosts under the Network root, each with an "Empty"
    ''' placeholder. ReturnHosts is tried once, again if it throws, and once more if it returns an
    ''' empty array. An exception on the last try leaves Hosts as it was.
    ''' </summary>
    Private Sub RefreshNetworkNodeServices(ByRef RootNode As TreeNode)

        Cursor.Current = Cursors.WaitCursor

        Dim Hosts() As String

        Try
            Hosts = ReturnHosts()
        Catch ex As Exception
            Try
                Hosts = ReturnHosts()
            Catch ex2 As Exception

            End Try

        End Try
        Try
            ' If Hosts is still Nothing here, GetLength throws and the outer Catch swallows it.
            ' The Nothing check below then leaves without adding nodes.
            If Hosts.GetLength(0) < 1 Then
                Try
                    Hosts = ReturnHosts()
                Catch ex As Exception

                End Try



            End If

        Catch ex As Exception

        End Try

        If Hosts Is Nothing = True Then
            Exit Sub
        End If

        Dim i As Integer

        Dim HostString As String
        Dim TmpNode2 As TreeNode
        For Each HostString In Hosts

            TmpNode2 = RootNode.Nodes.Add(HostString)
            TmpNode2.ImageIndex = 4
            TmpNode2.Tag = "NetworkNode"

            ' The placeholder child gives each host an expand glyph. Expanding the host selects
            ' it, which loads its tags.
            TmpNode2 = TmpNode2.Nodes.Add(HostString)
            TmpNode2.ImageIndex = 1
            TmpNode2.Tag = "Empty"

        Next

        Me.TreeViewServices.Sorted = False
    End Sub

    ''' <summary>
    ''' Lazy loader for the services tree. It acts only while the first child is still the "Empty"
    ''' placeholder and removes that placeholder, so each root or host is processed once per
    ''' rebuild. Setting SelectedNode raises TreeViewServices_AfterSelect, which loads the tags of
    ''' that host.
    ''' </summary>
    Private Sub TreeViewServices_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewServices.AfterExpand
        If Me.EnableBrowseSelection = False Then
            Exit Sub
        End If

        'Check Current User
        UpdateCurrentUser(False)


        If e.Node.FirstNode.Tag = "Empty" Then
            e.Node.Nodes.Remove(e.Node.FirstNode)

            With e.Node
                If .Tag = "Local" Then
                    e.Node.Expand()
                    Me.TreeViewServices.SelectedNode = e.Node

                ElseIf .Tag = "NetworkNode" Then
                    e.Node.Expand()
                    Me.TreeViewServices.SelectedNode = e.Node

                ElseIf .Tag = "Network" Then
                    ' The Network root must get its host list before it is expanded again, or it
                    ' would show no children once the placeholder is gone.
                    Me.RefreshNetworkNodeServices(e.Node)
                    e.Node.Expand()
                    Me.TreeViewServices.SelectedNode = e.Node

                End If


            End With
        End If
    End Sub

    ''' <summary>
    ''' Fills the tag tree with the groups and tags under ReferenceGroup: at the top level when
    ''' RootNode is Nothing, otherwise under RootNode. GetVersion probes the cached proxy, and one
    ''' reconnect is tried if the probe fails. Tags are added before groups. Every tag and group
    ''' gets a child so that expanding it loads parameters or subgroups. Errors from both service
    ''' calls are gathered into one message box shown at the end.
    ''' </summary>
    Private Sub ShowTags(ByVal NetworkNode As String, Optional ByVal ReferenceGroup As String = "", Optional ByRef RootNode As TreeNode = Nothing)
        If Me.GetOPCSystemsService(NetworkNode) = False Then
            MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Try
            ' A cached proxy can be stale, because GetOPCSystemsService reuses it without
            ' contacting the service. Clearing ServiceNodeRetrieved makes the next
            ' GetOPCSystemsService call build a new proxy and record a new version.
            Me.m_OPCSystemsVersion = mOPCSystems.GetVersion
        Catch ex As Exception
            Me.m_OPCSystemsVersion = 0
            Try
                Me.mOPCSystems = Nothing
            Catch ex2 As Exception

            End Try
            Me.ServiceNodeRetrieved = ""
            Dim Success As Boolean = Me.GetOPCSystemsService(NetworkNode)
            If Success = False Then
                MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        End Try

        Dim ErrorMessage As String = ""
        Me.EnableTagSelection = False


        If RootNode Is Nothing = True Then
            Me.TreeViewTags.Nodes.Clear()
        Else
            RootNode.Nodes.Clear()
        End If

        Dim TmpNode As TreeNode
        ' The DirectOPC root appears only at the top level and only for version 44 or later. Its
        ' placeholder lets expansion load the local OPC servers.
        If Me.m_OPCSystemsVersion >= 44 Then
            If RootNode Is Nothing = True Then   'Then there is no node selected and we are at the top level
                TmpNode = Me.TreeViewTags.Nodes.Add("DirectOPC")
                TmpNode.ImageIndex = 14
                TmpNode.Tag = "DirectOPCYanwer2719KE"
                TmpNode = TmpNode.Nodes.Add("DirectOPC")
                TmpNode.ImageIndex = 1
                TmpNode.Tag = "Empty"
            End If
        End If

        Dim i As Integer

        ' Declaring with -1 creates zero-length arrays, so the loops below add nothing when a list
        ' could not be obtained.
        Dim GroupNames(-1) As String
        Dim TagNames(-1) As String
        ' The Secure calls return a status-prefixed array: element 0 is "Success" followed by the
        ' names, or else element 1 holds the error text. For example {"Success","G1","G2"} becomes
        ' GroupNames {"G1","G2"}, with the upper bound 3-2=1.
        If Me.m_OPCSystemsVersion >= 60 Then
            Dim BranchesAndItems() As String

            BranchesAndItems = mOPCSystems.SecureGetGroupNames(CurrentUserName, CurrentEncryptedPassword, ReferenceGroup)
            If BranchesAndItems Is Nothing = True Then
                ErrorMessage = ErrorMessage & "Cannot obtain Tag Groups" & vbCrLf
            Else
                If BranchesAndItems(0) = "Success" Then
                    ReDim GroupNames(BranchesAndItems.GetLength(0) - 2)
                    For i = 1 To BranchesAndItems.GetLength(0) - 1
                        GroupNames(i - 1) = BranchesAndItems(i)
                    Next

                Else
                    ErrorMessage = ErrorMessage & BranchesAndItems(1) & vbCrLf
                End If
            End If


            BranchesAndItems = mOPCSystems.SecureGetTagNames(CurrentUserName, CurrentEncryptedPassword, ReferenceGroup)
            If BranchesAndItems Is Nothing = True Then
                ErrorMessage = ErrorMessage & "Cannot obtain Tag Names" & vbCrLf
            Else
                If BranchesAndItems(0) = "Success" Then
                    ReDim TagNames(BranchesAndItems.GetLength(0) - 2)
                    For i = 1 To BranchesAndItems.GetLength(0) - 1
                        TagNames(i - 1) = BranchesAndItems(i)
                    Next

                Else
                    ErrorMessage = ErrorMessage & BranchesAndItems(1) & vbCrLf
                End If
            End If

        Else
            ' Services older than version 60 return plain name arrays without a status element.
            GroupNames = mOPCSystems.GetGroupNames(ReferenceGroup)
            TagNames = mOPCSystems.GetTagNames(ReferenceGroup)
        End If

        Dim count_Tag As Integer = 0
        ' Tag nodes are built off the tree in an array sized to the tag count, then attached in
        ' one AddRange call.
        Dim TagNodes(TagNames.GetLength(0) - 1) As TreeNode

        Dim TagName As String
        Dim TmpNode2 As TreeNode


        For Each TagName In TagNames
            TmpNode = New TreeNode(TagName)
            TmpNode.ImageIndex = 7
            TmpNode.Tag = "TagYanwer2719KE"
            ' This child's text is "Empty" but its Tag is left unset. ShowParameters clears the
            ' tag's children before adding parameters, so the child is removed there.
            TmpNode2 = TmpNode.Nodes.Add("Empty")


            TagNodes(count_Tag) = TmpNode
            count_Tag += 1
        Next

        If RootNode Is Nothing = True Then
            Me.TreeViewTags.Nodes.AddRange(TagNodes)
        Else
            RootNode.Nodes.AddRange(TagNodes)
        End If

        Dim GroupName As String
        For Each GroupName In GroupNames
            If RootNode Is Nothing = True Then
                TmpNode = Me.TreeViewTags.Nodes.Add(GroupName)
            Else
                TmpNode = RootNode.Nodes.Add(GroupName)
            End If

            TmpNode.ImageIndex = 1
            TmpNode.Tag = "GroupYanwer2719KE"
            TmpNode2 = TmpNode.Nodes.Add("Group")
            TmpNode2.ImageIndex = 1
            TmpNode2.Tag = "Empty"
        Next

        ' Selection is enabled again before the error box, so a partial tree stays usable after an
        ' error.
        Me.EnableTagSelection = True
        If ErrorMessage = "" Then
        Else
            MessageBox.Show(ErrorMessage, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If


    End Sub

    ''' <summary>
    ''' Lists OPC servers under RootNode. RootNode is either the local DirectOPC branch (empty
    ''' server host) or a remote network node (its text is the server host).
    ''' CheckIfDifferentOPCSystems first ends browse sessions on a previously used proxy. The
    ''' service must report version 44 or later. Each server node gets a placeholder so that
    ''' expanding it browses its branches and items. RootNode is dereferenced directly, so callers
    ''' pass a node.
    ''' </summary>
    Private Sub ShowOPCServers(ByVal NetworkNode As String, Optional ByRef RootNode As TreeNode = Nothing)
        If Me.GetOPCSystemsService(NetworkNode) = False Then
            MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor


        Dim ServerNodeName As String
        ' Only nodes created by ShowNetworkNodes carry this tag. Everything else, such as the
        ' DirectOPC node, browses locally.
        If RootNode.Tag = "NetworkNodeYanwer2719KE" Then    'User selected a Node on the Network
            ServerNodeName = RootNode.Text
        Else    'Then the user selected the local DirectOPC branch
            ServerNodeName = ""
        End If


        Me.CheckIfDifferentOPCSystems()

        Dim i As Integer
        Dim OPCServer As String

        Dim OPCServers() As String
        Dim Temp_OPCSystemsVersion As Integer
        ' Same probe and single reconnect as in ShowTags. After a reconnect, the version comes
        ' from what GetOPCSystemsService stored.
        Try
            Temp_OPCSystemsVersion = mOPCSystems.GetVersion
        Catch ex As Exception
            Try
                Me.mOPCSystems = Nothing
            Catch ex2 As Exception

            End Try
            Me.ServiceNodeRetrieved = ""
            Dim Success As Boolean = Me.GetOPCSystemsService(NetworkNode)
            If Success = False Then
                MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Temp_OPCSystemsVersion = Me.m_OPCSystemsVersion
        End Try
        If Temp_OPCSystemsVersion < 44 Then
            MessageBox.Show("Cannot Retrieve DirectOPC access on this version of the OPC Systems Service", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Me.EnableTagSelection = False
        If RootNode Is Nothing = True Then
            Me.TreeViewTags.Nodes.Clear()
        Else
            RootNode.Nodes.Clear()
        End If


        ' Second probe after the children were cleared. If the service stops answering here, the
        ' method leaves quietly with the node empty.
        Try
            Temp_OPCSystemsVersion = mOPCSystems.GetVersion
        Catch ex As Exception
            Me.EnableTagSelection = True
            Exit Sub
        End Try

        ' The category folder is "L" or "R" followed by GetInstanceGUID.
        ' CheckIfDifferentOPCSystems and ReleaseOPCBrowseNodes rebuild the same two strings to
        ' disconnect, so the format must match in all three places.
        Dim CategoryFolder As String
        If ServerNodeName = "" Then
            CategoryFolder = "L" & GetInstanceGUID()
        Else
            CategoryFolder = "R" & GetInstanceGUID()
        End If


        Dim ServerAccess As Integer = 0


        If Temp_OPCSystemsVersion >= 60 Then
            Dim BranchesAndItems() As String

            BranchesAndItems = mOPCSystems.SecureGetListOfOPCServers3(CurrentUserName, CurrentEncryptedPassword, ServerNodeName, CategoryFolder, ServerAccess)
            If BranchesAndItems Is Nothing = True Then
                MessageBox.Show("Error Returning OPC Server List", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                EnableTagSelection = True

                Exit Sub
            Else
                If BranchesAndItems(0) = "Success" Then
                    ReDim OPCServers(BranchesAndItems.GetLength(0) - 2)
                    For i = 1 To BranchesAndItems.GetLength(0) - 1
                        OPCServers(i - 1) = BranchesAndItems(i)
                    Next


                Else
                    MessageBox.Show(BranchesAndItems(1), "Error Returning OPC Server List", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    EnableTagSelection = True

                    Exit Sub
                End If
            End If  'If BranchesAndItems Is Nothing = True Then
        Else
            OPCServers = mOPCSystems.GetListOfOPCServers3(ServerNodeName, CategoryFolder, ServerAccess)
        End If



        ' Older calls report errors in band, as {"Error", message}. A one-element array is treated
        ' as a server name.
        If OPCServers Is Nothing = True Then
            Me.EnableTagSelection = True
            Exit Sub
        End If
        If OPCServers.GetLength(0) > 1 Then
            If OPCServers(0) = "Error" Then
                MessageBox.Show(OPCServers(1), "Error Returning OPC Server List", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.EnableTagSelection = True
                Exit Sub

            End If
        End If

        Dim TmpNode As TreeNode
        Dim TmpNode2 As TreeNode
        ' Each server node gets a placeholder child. Its "Empty" tag is what routes its expansion
        ' into the branch and item browse in TreeViewTags_AfterExpand.
        For Each OPCServer In OPCServers
            TmpNode = RootNode.Nodes.Add(OPCServer)
            TmpNode.ImageIndex = 0
            TmpNode.Tag = "OPCServerYanwer2719KE"
            TmpNode2 = TmpNode.Nodes.Add(OPCServer)
            TmpNode2.ImageIndex = 0
            TmpNode2.Tag = "Empty"
        Next

        Me.EnableTagSelection = True

        Exit Sub

    End Sub

    ''' <summary>
    ''' Fills the RemoteOPC branch with the hosts known to the connected service. Each host gets a
    ''' placeholder, so expanding it lists its servers through ShowOPCServers. An exception while
    ''' fetching leaves the tree unchanged. When the Secure call fails, an error box is shown,
    ''' NetworkNodes stays Nothing, and the branch is cleared and left empty.
    ''' </summary>
    Private Sub ShowNetworkNodes(ByRef RootNode As TreeNode)

        Dim NetworkNodes() As String
        Try
            Me.CheckIfDifferentOPCSystems()

            If Me.m_OPCSystemsVersion >= 60 Then

                Dim Nodes() As String
                Dim i As Integer
                Nodes = mOPCSystems.SecureGetListOfNetworkNodes(CurrentUserName, CurrentEncryptedPassword)
                If Nodes Is Nothing = True Then
                    MessageBox.Show("Error obtaining Network Nodes from OPC Systems Service", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    GoTo NetworkNodePreparationComplete
                Else
                    If Nodes(0) = "Success" Then
                        ReDim NetworkNodes(Nodes.GetLength(0) - 2)
                        For i = 1 To Nodes.GetLength(0) - 1
                            NetworkNodes(i - 1) = Nodes(i)
                        Next

                    Else
                        MessageBox.Show(Nodes(1), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        'Network Nodes remains Nothing
                    End If


                End If   'If Nodes Is Nothing = True then


            Else
                NetworkNodes = mOPCSystems.GetListOfNetworkNodes()


            End If    'If m_OPCSystemsVersion >= 60 Then


        Catch ex As Exception
            Exit Sub
        End Try

NetworkNodePreparationComplete:


        ' RootNode is dereferenced unconditionally below, so only the cleared-branch path makes
        ' sense for callers.
        If RootNode Is Nothing = True Then
            Me.TreeViewTags.Nodes.Clear()
        Else
            RootNode.Nodes.Clear()
        End If

        If NetworkNodes Is Nothing = False Then
            Dim NodeItem As String
            Dim TmpNode As TreeNode
            For Each NodeItem In NetworkNodes
                TmpNode = RootNode.Nodes.Add(NodeItem)
                TmpNode.ImageIndex = 4
                TmpNode.Tag = "NetworkNodeYanwer2719KE"

                TmpNode = TmpNode.Nodes.Add(NodeItem)
                TmpNode.ImageIndex = 1
                TmpNode.Tag = "Empty"
            Next
        End If

    End Sub

    ''' <summary>
    ''' Lists the parameters of the tag at FullTagPath, which is the tree path of the tag node. From
    ''' version 36 the service is asked for each tag; earlier versions use the list cached at
    ''' connect. Each node is tagged as a parameter so that TreeViewTags_AfterSelect builds the tag
    ''' string from its full path. The image index depends on the name: "Value", a set of alarm
    ''' limit and status names, names containing "TimeOn", and the rest.
    ''' </summary>
    Private Sub ShowParameters(ByVal NetworkNode As String, Optional ByVal FullTagPath As String = "", Optional ByRef RootNode As TreeNode = Nothing)

        If Me.GetOPCSystemsService(NetworkNode) = False Then
            MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim Temp_OPCSystemsVersion As Integer
        Try
            Temp_OPCSystemsVersion = mOPCSystems.GetVersion
        Catch ex As Exception
            Try
                Me.mOPCSystems = Nothing
            Catch ex2 As Exception

            End Try
            Me.ServiceNodeRetrieved = ""
            Dim Success As Boolean = Me.GetOPCSystemsService(NetworkNode)
            If Success = False Then
                MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Temp_OPCSystemsVersion = Me.m_OPCSystemsVersion
        End Try

        Dim ParameterNames() As String
        ' Probe and reconnect first, so that the version chosen here belongs to the current
        ' connection.
        If Temp_OPCSystemsVersion >= 36 Then
            ParameterNames = mOPCSystems.GetParameterNames(FullTagPath)
        Else
            ParameterNames = Me.ParametersArray
        End If

        Me.EnableTagSelection = False

        If RootNode Is Nothing = True Then
            Me.TreeViewTags.Nodes.Clear()
        Else
            RootNode.Nodes.Clear()
        End If

        Dim ParameterName As String
        Dim TmpNode As TreeNode

        For Each ParameterName In ParameterNames
            TmpNode = RootNode.Nodes.Add(ParameterName)

            Select Case ParameterName

                Case "Value"
                    TmpNode.ImageIndex = 8
                Case "HighHighAlarmLimit"
                    TmpNode.ImageIndex = 10
                Case "HighAlarmLimit"
                    TmpNode.ImageIndex = 10
                Case "LowAlarmLimit"
                    TmpNode.ImageIndex = 10
                Case "LowLowAlarmLimit"
                    TmpNode.ImageIndex = 10
                Case "DigitalAlarmLimit"
                    TmpNode.ImageIndex = 10
                Case "AlarmStatusHighHigh"
                    TmpNode.ImageIndex = 10
                Case "AlarmStatusHigh"
                    TmpNode.ImageIndex = 10
                Case "AlarmStatusLow"
                    TmpNode.ImageIndex = 10
                Case "AlarmStatusLowLow"
                    TmpNode.ImageIndex = 10
                Case "AlarmStatusDigital"
                    TmpNode.ImageIndex = 10
                Case "ROCAlarmLimit"
                    TmpNode.ImageIndex = 10
                Case "AlarmStatusROC"
                    TmpNode.ImageIndex = 10


                Case Else
                    If ParameterName.Contains("TimeOn") = True Then
                        TmpNode.ImageIndex = 12
                    Else
                        TmpNode.ImageIndex = 13
                    End If
            End Select
            TmpNode.Tag = "ParameterYanwer2719KE"
        Next

        Me.EnableTagSelection = True

        Exit Sub

    End Sub

    ''' <summary>
    ''' Returns True at once when a proxy exists for the same host, without contacting the service;
    ''' callers probe it with GetVersion. Otherwise it clears the tag tree, the parameter cache, the
    ''' version and the proxy, then builds a proxy for the host. Activator.GetObject does not
    ''' contact the server, so the first GetVersion call is what proves the service reachable.
    ''' ServiceNodeRetrieved is set only at the end, so a failed attempt never marks a host as
    ''' connected.
    ''' </summary>
    Private Function GetOPCSystemsService(ByVal NetworkNode As String) As Boolean
        'Here we obtain a connection to the OPC Systems Service
        '         Having a connection to the service we tell it to write to the 
        '          correct node on itself through a common tag name
        '          The task is complete when the service can see its own tags.
        '          If it cannot see its own tags, then something is wrong with
        '          its configuration and is reported thusly

        'Return False when mOPCSystems Is Nothing


        If (Me.mOPCSystems Is Nothing = False) And (NetworkNode = Me.ServiceNodeRetrieved) Then     'This service already exists and is still good
            Return True
        Else
            Me.ServiceNodeRetrieved = ""
            'First get rid of everything if there is something to get rid of
            Me.TreeViewTags.Nodes.Clear()

            Me.ServiceNodeRetrieved = ""
            Me.ClearParameterStrings()
            Try
                Me.m_OPCSystemsVersion = 0
                Me.mOPCSystems = Nothing
            Catch ex As Exception

            End Try

            Try

                ' ChannelServices.GetChannel finds the channel by name after the first
                ' registration. Registering the same channel name a second time raises an
                ' exception.
                If Me.Channel Is Nothing Then
                    Me.Channel = New TcpChannel
                End If
                Dim ch As IChannel = ChannelServices.GetChannel(Me.Channel.ChannelName)
                If ch Is Nothing Then
                    ChannelServices.RegisterChannel(Me.Channel, False)
                End If
                Dim SourceURL As String = "tcp://" & NetworkNode & ":58723/OPC Systems Interface"

                Me.mOPCSystems = DirectCast(Activator.GetObject(GetType(IOPCSystems), SourceURL), IOPCSystems)
                Try
                    Me.m_OPCSystemsVersion = Me.mOPCSystems.GetVersion
                Catch ex As Exception
                    'This service type inexistent
                    Me.m_OPCSystemsVersion = 0
                    Me.mOPCSystems = Nothing
                    ' Runs with mOPCSystems set to Nothing, so any previous proxy gets its browse
                    ' sessions ended and mLastUsedOPCSystems becomes Nothing.
                    CheckIfDifferentOPCSystems()
                    Return False
                End Try


            Catch ex As Exception

                'No Service on the Network Node
                'Return False, mOPCSystems should already be Nothing

                Return False
            End Try


        End If

        ' The previous service is disconnected before the parameter strings are read from the new
        ' one. The host is recorded last, only after both steps have worked.
        Me.CheckIfDifferentOPCSystems()
        Me.GetParameterStrings()



        Me.ServiceNodeRetrieved = NetworkNode
        Return True

    End Function


    ''' <summary>
    ''' Central lazy loader for the tag tree, dispatching on the expanded node's Tag. A group calls
    ''' ShowTags for its subgroups, a tag calls ShowParameters, a network node calls ShowOPCServers,
    ''' and DirectOPC loads the local servers plus a RemoteOPC branch or the network nodes. Any
    ''' other node that still holds an "Empty" placeholder is an OPC server or a folder under one,
    ''' and it is browsed through the branch and item calls. CheckBoxDirectOPC follows which kind of
    ''' node was expanded.
    ''' </summary>
    Private Sub TreeViewTags_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewTags.AfterExpand
        'Check Current User
        UpdateCurrentUser(False)

        Dim RootNode As TreeNode = e.Node
        Dim SelectionMade As Boolean = True

        ' With no host selected, expansion shows whatever children already exist and loads
        ' nothing.
        If Me.ServiceNodeSelected = "" Then
            Exit Sub
        End If

        If e.Node.Tag = "GroupYanwer2719KE" Then
            Me.CheckBoxDirectOPC.Checked = False
            If e.Node.FirstNode.Tag = "Empty" Then
                e.Node.Nodes.Remove(e.Node.FirstNode)
            End If

            SelectionMade = False

            ' The group's FullPath, joined with the TreeView path separator, is the ReferenceGroup
            ' passed to the service.
            Me.ShowTags(Me.ServiceNodeSelected, e.Node.FullPath, e.Node)

        End If

        If e.Node.Tag = "TagYanwer2719KE" Then
            Me.CheckBoxDirectOPC.Checked = False
            If e.Node.FirstNode.Tag = "Empty" Then
                e.Node.Nodes.Remove(e.Node.FirstNode)
            End If

            SelectionMade = False

            Me.ShowParameters(Me.ServiceNodeSelected, e.Node.FullPath, e.Node)

        End If

        If e.Node.Tag = "NetworkNodeYanwer2719KE" Then
            Me.CheckBoxDirectOPC.Checked = True
            If e.Node.FirstNode.Tag = "Empty" Then
                e.Node.Nodes.Remove(e.Node.FirstNode)
            End If

            SelectionMade = False

            Me.ShowOPCServers(Me.ServiceNodeSelected, e.Node)
        End If

        If e.Node.Tag = "DirectOPCYanwer2719KE" Then
            Me.CheckBoxDirectOPC.Checked = True

            If e.Node.FirstNode.Tag = "Empty" Then
                e.Node.Nodes.Remove(e.Node.FirstNode)
            End If

            SelectionMade = False

            ' RemoteOPC is added after ShowOPCServers because that call clears the node's children
            ' first. RemoteOPC shares the DirectOPC tag, so expanding it returns here and matches
            ' on its text instead.
            If e.Node.Text = "DirectOPC" Then
                Me.ShowOPCServers(Me.ServiceNodeSelected, e.Node)

                Dim TmpNode As TreeNode = e.Node.Nodes.Add("RemoteOPC")
                TmpNode.ImageIndex = 14
                TmpNode.Tag = "DirectOPCYanwer2719KE"
                TmpNode = TmpNode.Nodes.Add("RemoteOPC")
                TmpNode.ImageIndex = 14
                TmpNode.Tag = "Empty"

            End If

            If e.Node.Text = "RemoteOPC" Then
                Me.ShowNetworkNodes(e.Node)
            End If

        End If

        If SelectionMade = True Then
            Me.CheckBoxDirectOPC.Checked = True
        End If

        ' Reached by OPC server and folder nodes whose placeholder is still present. The node
        ' kinds handled above either removed theirs or are not tagged "Empty".
        If e.Node.FirstNode IsNot Nothing AndAlso e.Node.FirstNode.Tag = "Empty" Then

            If e.Node.FirstNode.Tag = "Empty" Then
                e.Node.Nodes.Remove(e.Node.FirstNode)
            End If

            If SelectionMade = True Then

                ' Walks up from the expanded node to its enclosing OPC server node. If there is
                ' none, it restores the cursor and leaves.
                Cursor.Current = Cursors.WaitCursor

                'Do Not check for RootNode.tag = Nothing
                'For user defined directories creates and attaches branches and itens to group

                While RootNode.Tag <> "OPCServerYanwer2719KE"
                    RootNode = RootNode.Parent

                    If RootNode Is Nothing Then
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If
                End While

                Dim OPCServer As String = RootNode.Text


                Dim NetworkNode As String
                ' A server under a network node is addressed as "host.server", for example "H1"
                ' and "Srv.1" give "H1.Srv.1". Under the local DirectOPC branch the host stays
                ' empty.
                If RootNode.Parent.Tag = "NetworkNodeYanwer2719KE" Then
                    NetworkNode = RootNode.Parent.Text
                    OPCServer = NetworkNode & "." & OPCServer
                Else
                    NetworkNode = ""
                End If


                Dim FormattedBranchFullPath As String

                ' Expanding the server node itself browses from the root branch, given as an empty
                ' path.
                If e.Node.Tag = "OPCServerYanwer2719KE" Then
                    FormattedBranchFullPath = ""
                    RootNode = e.Node

                Else
                    ' A folder's Tag is "Folder!" followed by the branch path returned by the
                    ' service. For servers whose names start with RSLinx or National Instruments,
                    ' and whenever the stored path is empty, the path comes from the tree instead.
                    ' For example a server at "DirectOPC\Srv" (13 characters) and a node at
                    ' "DirectOPC\Srv\A\B" drop 14 characters and give "A\B".
                    Dim FullPathOfNode As String = e.Node.Tag

                    If FullPathOfNode.Substring(0, 7) = "Folder!" Then

                        If RootNode.Text.StartsWith("RSLinx") Or RootNode.Text.StartsWith("National Instruments") Then
                            FormattedBranchFullPath = e.Node.FullPath.Remove(0, RootNode.FullPath.Length + 1)

                        Else
                            FormattedBranchFullPath = FullPathOfNode.Substring(7)

                        End If

                        If FormattedBranchFullPath = "" Then
                            FormattedBranchFullPath = e.Node.FullPath.Remove(0, RootNode.FullPath.Length + 1)
                        End If

                    End If
                End If

                Dim CategoryFolder As String
                If NetworkNode = "" Then
                    CategoryFolder = "L" & GetInstanceGUID()
                Else
                    CategoryFolder = "R" & GetInstanceGUID()
                End If


                Dim BranchesAndTags() As String
                Dim NodeItem As String
                Dim TmpNode As TreeNode
                Dim i As Integer

                ' The branches are fetched first and then the items, each with the same
                ' version-dependent Secure or plain call and the same status unwrapping used
                ' elsewhere.
                If Me.m_OPCSystemsVersion >= 60 Then

                    Dim BranchesAndItems() As String
                    BranchesAndItems = mOPCSystems.SecureGetOPCBranches4(CurrentUserName, CurrentEncryptedPassword, NetworkNode, CategoryFolder, OPCServer, FormattedBranchFullPath)
                    If BranchesAndItems Is Nothing = True Then
                        MessageBox.Show("Error Returning OPC Branches", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    Else
                        If BranchesAndItems(0) = "Success" Then
                            ReDim BranchesAndTags(BranchesAndItems.GetLength(0) - 2)
                            For i = 1 To BranchesAndItems.GetLength(0) - 1
                                BranchesAndTags(i - 1) = BranchesAndItems(i)
                            Next

                        Else
                            MessageBox.Show(BranchesAndItems(1), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    End If  'If BranchesAndItems Is Nothing = True Then
                Else
                    BranchesAndTags = mOPCSystems.GetOPCBranches4(NetworkNode, CategoryFolder, OPCServer, FormattedBranchFullPath)
                End If

                If BranchesAndTags Is Nothing = False Then
                    If BranchesAndTags.GetLength(0) > 1 Then
                        If BranchesAndTags(0) = "Error" Then
                            MessageBox.Show(BranchesAndTags(1), "Error Returning Branches", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If

                    End If
                    ' The branch list is flat pairs of name and full path. For example
                    ' {"A","P.A","B","P.B"} adds folders tagged "Folder!P.A" and "Folder!P.B". The
                    ' loop condition i < Length-1 ignores an unpaired last element.
                    If BranchesAndTags.GetLength(0) > 1 Then
                        i = 0
                        While i < BranchesAndTags.GetLength(0) - 1
                            Dim BranchName As String = BranchesAndTags(i)
                            i += 1
                            Dim BranchFullPath As String = BranchesAndTags(i)
                            i += 1

                            TmpNode = e.Node.Nodes.Add(BranchName)
                            TmpNode.ImageIndex = 1
                            TmpNode.Tag = "Folder!" & BranchFullPath
                            TmpNode = TmpNode.Nodes.Add("Empty")
                            TmpNode.ImageIndex = 1
                            TmpNode.Tag = "Empty"
                        End While

                    End If
                End If

                If Me.m_OPCSystemsVersion >= 60 Then

                    Dim BranchesAndItems() As String
                    BranchesAndItems = mOPCSystems.SecureGetBrowseOPCItems3(CurrentUserName, CurrentEncryptedPassword, NetworkNode, CategoryFolder, OPCServer, FormattedBranchFullPath)
                    If BranchesAndItems Is Nothing = True Then
                        MessageBox.Show("Error Returning OPC Items", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    Else
                        If BranchesAndItems(0) = "Success" Then
                            ReDim BranchesAndTags(BranchesAndItems.GetLength(0) - 2)
                            For i = 1 To BranchesAndItems.GetLength(0) - 1
                                BranchesAndTags(i - 1) = BranchesAndItems(i)
                            Next

                        Else
                            MessageBox.Show(BranchesAndItems(1), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    End If  'If BranchesAndItems Is Nothing = True Then
                Else
                    BranchesAndTags = mOPCSystems.GetBrowseOPCItems3(NetworkNode, CategoryFolder, OPCServer, FormattedBranchFullPath)
                End If

                If BranchesAndTags Is Nothing = True Then
                    Exit Sub
                End If
                ' An item error collapses the node and shows the message. A node-level failure is
                ' not retried on the next expand, because the placeholder is already gone.
                If BranchesAndTags.GetLength(0) > 1 Then
                    If BranchesAndTags(0) = "Error" Then
                        MessageBox.Show(BranchesAndTags(1), "Error Returning OPC Items", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        ' On an item error the expanded node is collapsed and removed from the
                        ' tree, unless it is the OPC server node, in which case only its children
                        ' are cleared.
                        e.Node.Collapse()
                        If e.Node.Tag <> "OPCServerYanwer2719KE" Then
                            Try
                                e.Node.Remove()
                            Catch ex As Exception
                            End Try

                        Else
                            Try
                                e.Node.Nodes.Clear()

                            Catch ex As Exception

                            End Try

                        End If

                        Exit Sub

                    End If

                End If

                Dim count_Tag As Integer = 0

                Try

                    ' The item list is flat pairs of display name and item ID. The ID is kept in
                    ' Tag, and TreeViewTags_AfterSelect copies it into TextBoxTag, for example
                    ' {"Temp","Srv.Temp"}.
                    If BranchesAndTags.GetLength(0) > 1 Then

                        i = 0
                        While i < BranchesAndTags.GetLength(0) - 1
                            Dim TagName As String = BranchesAndTags(i)
                            i += 1
                            Dim Parameter As String = BranchesAndTags(i)
                            i += 1


                            TmpNode = e.Node.Nodes.Add(TagName)
                            TmpNode.ImageIndex = 8
                            TmpNode.Tag = Parameter
                        End While

                    End If
                Catch ex As Exception

                End Try


            End If
        End If

        ' Runs the select logic for the expanded node directly, then makes it the selected and
        ' remembered node, so expanding an item container also updates the tag text.
        If Me.EnableTagSelection = False Then
            Exit Sub
        End If

        Me.TreeViewTags_AfterSelect(sender, e)
        Me.TreeViewTags.SelectedNode = e.Node
        Me.LastNodeSelected = e.Node
    End Sub

    ''' <summary>
    ''' Turns the selected node into TextBoxTag text. Parameter nodes use their tree FullPath,
    ''' prefixed with \\host\ when the service is not local; for example host "H2" and "G1\T1\Value"
    ''' give "\\H2\G1\T1\Value". Item nodes copy their Tag, which is the item ID. Structural nodes
    ''' and folders change only the DirectOPC check box.
    ''' </summary>
    Private Sub TreeViewTags_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewTags.AfterSelect
        If Me.EnableTagSelection = False Then
            Exit Sub
        End If
        'Check Current User
        UpdateCurrentUser(False)

        Dim FullTagPath As String

        If e.Node Is Nothing = False Then


            ' Tag, group and parameter nodes belong to the service's own tags, and every other
            ' real node belongs to DirectOPC. Placeholders leave the check box as it is.
            If e.Node.Tag = "TagYanwer2719KE" Or e.Node.Tag = "GroupYanwer2719KE" Or e.Node.Tag = "ParameterYanwer2719KE" Then
                Me.CheckBoxDirectOPC.Checked = False
            ElseIf e.Node.Tag <> "Empty" Then
                Me.CheckBoxDirectOPC.Checked = True
            End If

            If e.Node.Tag = "TagYanwer2719KE" Or _
    e.Node.Tag = "DirectOPCYanwer2719KE" Or _
    e.Node.Tag = "GroupYanwer2719KE" Or _
    e.Node.Tag = "OPCServerYanwer2719KE" Or _
    e.Node.Tag = "NetworkNodeYanwer2719KE" Or _
    e.Node.Tag = "Empty" Then
            Else
                Dim ParameterName As String
                Dim FinalTagString As String

                If e.Node.Tag = "ParameterYanwer2719KE" Then
                    FullTagPath = Me.TreeViewTags.SelectedNode.FullPath()
                    If Me.ServiceNodeRetrieved = "localhost" Or Me.ServiceNodeRetrieved = "" Then
                        FinalTagString = FullTagPath
                    Else
                        FinalTagString = "\\" & Me.ServiceNodeRetrieved & "\" & FullTagPath
                    End If
                    Me.TextBoxTag.Text = FinalTagString
                Else
                    Dim Parameter As String = e.Node.Tag

                    ' Folder nodes are branches, not items, so selecting them leaves TextBoxTag
                    ' unchanged.
                    If Parameter.StartsWith("Folder!") Then
                    Else
                        FullTagPath = e.Node.Tag
                        FinalTagString = FullTagPath
                        Me.TextBoxTag.Text = FinalTagString
                        Me.UpdateFinalTag()

                    End If

                End If

            End If


        End If

        Me.LastNodeSelected = e.Node
    End Sub

    ''' <summary>
    ''' Reloads from the node that is selected when the click happens, so clicking an already
    ''' selected host reads its tags again. The tag tree is cleared even when no node is selected.
    ''' </summary>
    Private Sub TreeViewServices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeViewServices.Click
        'Check Current User
        UpdateCurrentUser(False)


        Me.TreeViewTags.Nodes.Clear()
        If Me.TreeViewServices.SelectedNode Is Nothing = True Then
            Exit Sub
        End If
        Me.EnableTagSelection = False
        Cursor.Current = Cursors.WaitCursor
        If Me.TreeViewServices.SelectedNode.Tag = "Local" Then       'Local has been selected
            Me.ServiceNodeSelected = "localhost"
            Me.LastServiceNodeForDirectOPCTextUpdate = Me.ServiceNodeSelected
            Me.TextBoxSelectedNode.Text = Me.ServiceNodeSelected
            Me.ShowTags(Me.ServiceNodeSelected)
            Me.Text = "Browse Tags - Local"

        End If

        If Me.TreeViewServices.SelectedNode.Tag = "NetworkNode" Then       'A network node has been selected
            Me.ServiceNodeSelected = Me.TreeViewServices.SelectedNode.Text
            Me.LastServiceNodeForDirectOPCTextUpdate = Me.ServiceNodeSelected
            Me.TextBoxSelectedNode.Text = Me.ServiceNodeSelected
            Me.ShowTags(Me.ServiceNodeSelected)
            Me.Text = "Browse Tags - " & Me.TreeViewServices.SelectedNode.Text

        End If

        If Me.TreeViewServices.SelectedNode.Tag = "Network" Then       'Network has been selected
            Me.TreeViewTags.Nodes.Clear()
            Me.ServiceNodeSelected = ""
            Me.LastServiceNodeForDirectOPCTextUpdate = Me.ServiceNodeSelected
            Me.Text = "Browse Tags"

        End If
        Me.EnableTagSelection = True
    End Sub

    ''' <summary>
    ''' Caches the parameter names and parameter types from the newly connected service. It runs
    ''' after every successful connect, so the arrays always match the connected host.
    ''' </summary>
    Private Sub GetParameterStrings()
        'ParametersArray 0 = Value etc.

        Me.ParametersArray = Me.mOPCSystems.GetTag_Parameter_Strings()
        Me.ParameterTypesArray = Me.mOPCSystems.GetTag_ParameterType_Strings()

        Exit Sub

    End Sub
    ''' <summary>
    ''' Zero-length arrays rather than Nothing, so a For Each over them adds nothing while
    ''' disconnected.
    ''' </summary>
    Private Sub ClearParameterStrings()
        Me.ParametersArray = New String(-1) {}
        Me.ParameterTypesArray = New String(-1) {}

        Exit Sub
    End Sub

    ''' <summary>
    ''' ExpandAll raises AfterExpand for each node, which still loads its children. Turning off tag
    ''' selection stops each expansion from changing the selected node and the tag text.
    ''' </summary>
    Private Sub MenuItemExpandAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemExpandAll.Click
        Me.EnableTagSelection = False
        Me.TreeViewTags.ExpandAll()
        Me.EnableTagSelection = True

    End Sub

    Private Sub MenuItemCollapseAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemCollapseAll.Click
        Me.TreeViewTags.CollapseAll()

    End Sub

    ''' <summary>
    ''' Same guard as Expand All, limited to the selected node's subtree.
    ''' </summary>
    Private Sub MenuItemExpandGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemExpandGroup.Click
        Me.EnableTagSelection = False
        If Me.TreeViewTags.SelectedNode IsNot Nothing Then Me.TreeViewTags.SelectedNode.ExpandAll()
        Me.EnableTagSelection = True

    End Sub

    Private Sub MenuItemCollapsGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemCollapsGroup.Click
        If Me.TreeViewTags.SelectedNode IsNot Nothing Then Me.TreeViewTags.SelectedNode.Collapse()

    End Sub

    ''' <summary>
    ''' When the current proxy is not the one last used, the old one is asked to disconnect both
    ''' this instance's local and remote browse folders. This happens only if it still answers
    ''' GetVersion with a value above 1, and errors from an unreachable old service are ignored. The
    ''' current proxy, even Nothing, then becomes the last used one.
    ''' </summary>
    Private Sub CheckIfDifferentOPCSystems()
        If Me.mLastUsedOPCSystems Is Me.mOPCSystems Then
        Else
            If Me.mLastUsedOPCSystems Is Nothing = False Then
                Try
                    Dim InterfaceVersion As Integer = Me.mLastUsedOPCSystems.GetVersion
                    If InterfaceVersion > 1 Then
                        'Previous service still works, so disconnect from it before proceeding.
                        Dim CategoryFolder As String = "L" & GetInstanceGUID()
                        Me.mLastUsedOPCSystems.DisconnectFromServers(CategoryFolder)
                        CategoryFolder = "R" & GetInstanceGUID()
                        Me.mLastUsedOPCSystems.DisconnectFromServers(CategoryFolder)
                    End If
                Catch ex As Exception
                End Try
            End If
            Me.mLastUsedOPCSystems = Me.mOPCSystems

        End If
    End Sub

    ''' <summary>
    ''' Same disconnect as CheckIfDifferentOPCSystems, done unconditionally for the last used proxy.
    ''' The proxy is then forgotten, so a second call does nothing.
    ''' </summary>
    Friend Sub ReleaseOPCBrowseNodes()
        If Me.mLastUsedOPCSystems Is Nothing = False Then
            Try
                Dim InterfaceVersion As Integer = Me.mLastUsedOPCSystems.GetVersion
                If InterfaceVersion > 1 Then
                    'Previous service still works, so disconnect from it before proceeding.

                    Dim CategoryFolder As String = "L" & GetInstanceGUID()
                    Me.mLastUsedOPCSystems.DisconnectFromServers(CategoryFolder)
                    CategoryFolder = "R" & GetInstanceGUID()
                    Me.mLastUsedOPCSystems.DisconnectFromServers(CategoryFolder)
                End If
            Catch ex As Exception
            End Try
            Me.mLastUsedOPCSystems = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The check box switches the label and the visibility of the DirectOPC option controls, then
    ''' rebuilds the final tag. The tree handlers set it as the user moves between tag nodes and OPC
    ''' nodes.
    ''' </summary>
    Private Sub CheckBoxDirectOPC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxDirectOPC.CheckedChanged

        If Me.CheckBoxDirectOPC.Checked Then
            Me.LabelTag.Text = "OPC Item"

            Me.CheckBoxDirectOPC.ImageIndex = 14
        Else
            Me.LabelTag.Text = "Tag"
            Me.CheckBoxDirectOPC.ImageIndex = 7
        End If

        Me.LabelDirectOPCAccessPath.Visible = Me.CheckBoxDirectOPC.Checked
        Me.TextBoxDirectOPCAccessPath.Visible = Me.CheckBoxDirectOPC.Checked

        Me.LabelDirectOPCUpdateRate.Visible = Me.CheckBoxDirectOPC.Checked
        Me.TextBoxDirectOPCUpdateRate.Visible = Me.CheckBoxDirectOPC.Checked
        Me.LabelDirectOPCUpdateRateSeconds.Visible = Me.CheckBoxDirectOPC.Checked
        Me.LabelDirectOPCDataType.Visible = Me.CheckBoxDirectOPC.Checked
        Me.ComboBoxDirectOPCDataType.Visible = Me.CheckBoxDirectOPC.Checked
        Me.CheckBoxKeepOnScan.Visible = Me.CheckBoxDirectOPC.Checked

        Me.UpdateFinalTag()
    End Sub

    Private Sub TextBoxTag_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxTag.TextChanged
        Me.UpdateFinalTag()
    End Sub

    Private Sub ComboBoxDirectOPCDataType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxDirectOPCDataType.SelectedIndexChanged
        Me.UpdateFinalTag()
    End Sub

    ''' <summary>
    ''' Without DirectOPC the final tag is TextBoxTag unchanged. With DirectOPC, fields are joined
    ''' by colons in a fixed order: prefix and item, update rate, data type, access path,
    ''' keep-on-scan. For example host "H2", item "Srv.Temp", rate "0.5", no type, empty path and
    ''' unchecked give "\\H2\DirectOPC:Srv.Temp:DirectOPCUpdateRate:0.5:DirectOPCDataType:Object
    ''' Type:DirectOPCAccessPath::DirectOPCKeepOPCItemOnScan:False".
    ''' </summary>
    Private Sub UpdateFinalTag()
        If Me.CheckBoxDirectOPC.Checked Then

            'DirectOPC

            Dim OPCDataType As String
            Dim DirectOPCTag As String = ""
            ' An empty host or "localhost" in any letter case gets no \\host\ prefix.
            If Me.LastServiceNodeForDirectOPCTextUpdate = "" Then
                DirectOPCTag = "DirectOPC:" & Me.TextBoxTag.Text
            ElseIf Me.LastServiceNodeForDirectOPCTextUpdate.ToUpper = "LOCALHOST" Then
                DirectOPCTag = "DirectOPC:" & Me.TextBoxTag.Text
            Else
                DirectOPCTag = "\\" & Me.LastServiceNodeForDirectOPCTextUpdate & "\" & "DirectOPC:" & Me.TextBoxTag.Text
            End If


            Dim DirectOPCKeepOPCItemOnScan As Boolean

            Dim DirectOPCAccessPath As String = ""


            Dim UpdateRate As Double
            ' Text that is not a number, including empty text, gives a rate of 1. Parsing and
            ' ToString both follow the current culture, so a decimal separator can appear as a
            ' comma.
            Try
                UpdateRate = Convert.ToDouble(Me.TextBoxDirectOPCUpdateRate.Text)
            Catch ex As Exception
                UpdateRate = 1
            End Try

            DirectOPCTag = DirectOPCTag & ":" & "DirectOPCUpdateRate:" & UpdateRate.ToString

            OPCDataType = ""
            ' With no item selected, SelectedItem is Nothing, ToString throws, and the type falls
            ' back to "Object Type". An empty item text gets the same value.
            Try
                OPCDataType = Me.ComboBoxDirectOPCDataType.SelectedItem.ToString
            Catch ex As Exception
                OPCDataType = "Object Type"
            End Try
            If OPCDataType = "" Then
                OPCDataType = "Object Type"
            End If

            ''DirectOPCDataType
            DirectOPCTag = DirectOPCTag & ":" & "DirectOPCDataType" & ":" & OPCDataType

            DirectOPCAccessPath = ""
            DirectOPCAccessPath = Me.TextBoxDirectOPCAccessPath.Text

            ''DirectOPCAccessPath
            DirectOPCTag = DirectOPCTag & ":" & "DirectOPCAccessPath" & ":" & DirectOPCAccessPath

            ''DirectOPCKeepOPCItemOnScan
            DirectOPCKeepOPCItemOnScan = Me.CheckBoxKeepOnScan.Checked
            If DirectOPCKeepOPCItemOnScan = True Then
                DirectOPCTag = DirectOPCTag & ":" & "DirectOPCKeepOPCItemOnScan" & ":True"
            Else
                DirectOPCTag = DirectOPCTag & ":" & "DirectOPCKeepOPCItemOnScan" & ":False"
            End If


            Me.TextBoxFinalTag.Text = DirectOPCTag


        Else
            Me.TextBoxFinalTag.Text = Me.TextBoxTag.Text
        End If


    End Sub

    Private Sub TextBoxDirectOPCUpdateRate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDirectOPCUpdateRate.TextChanged
        Me.UpdateFinalTag()
    End Sub

    Private Sub TextBoxDirectOPCAccessPath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDirectOPCAccessPath.TextChanged
        Me.UpdateFinalTag()
    End Sub

    ''' <summary>
    ''' Works only after UpdateCurrentUser has run once and while nobody is logged in. An empty user
    ''' name is rejected before UserLogIn runs, and the toolbar is then refreshed by force.
    ''' </summary>
    Private Sub ToolStripMenuItemLogIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemLogIn.Click
        If Me.m_CurrentUserUpdated = False Then Exit Sub

        If CurrentUserName <> "" Then
            Exit Sub
        End If

        Using lg As New LoginFormUser
            If lg.ShowDialog = Windows.Forms.DialogResult.OK Then


                If lg.UsernameTextBox.Text = "" Then
                    MessageBox.Show("Invalid User Name", "Cannot Log In to Configure Application", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                UserLogIn(lg.UsernameTextBox.Text, lg.PasswordTextBox.Text)


            End If
        End Using

        Me.UpdateCurrentUser(True)


    End Sub

    ''' <summary>
    ''' After the log-off dialog the toolbar is refreshed by force, whatever the dialog's outcome.
    ''' </summary>
    Private Sub ToolStripMenuItemLogOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemLogOff.Click
        LogOffDialog()
        Me.UpdateCurrentUser(True)

    End Sub

    ''' <summary>
    ''' Set by the first UpdateCurrentUser call. Later calls from the tree handlers are then skipped
    ''' unless forced, so only log in and log off refresh the toolbar.
    ''' </summary>
    Private m_CurrentUserUpdated As Boolean = False

    ''' <summary>
    ''' Shows the current user name and makes the log-in and log-off items mutually exclusive: log
    ''' in is visible only while no user name is set.
    ''' </summary>
    Private Sub UpdateCurrentUser(ByVal ForceUpdate As Boolean)
        If Me.m_CurrentUserUpdated = True And ForceUpdate = False Then
            Exit Sub
        End If

        Me.m_CurrentUserUpdated = True
        Me.ToolStripTextBoxCurrentUser.Text = CurrentUserName

        If CurrentUserName = "" Then
            Me.ToolStripTextBoxCurrentUser.Visible = False
            Me.ToolStripMenuItemLogIn.Visible = True
            Me.ToolStripMenuItemLogOff.Visible = False

        Else
            Me.ToolStripTextBoxCurrentUser.Visible = True
            Me.ToolStripMenuItemLogIn.Visible = False
            Me.ToolStripMenuItemLogOff.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Keep-on-scan is one of the DirectOPC fields, so the final tag is rebuilt.
    ''' </summary>
    Private Sub CheckBoxKeepOnScan_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxKeepOnScan.CheckedChanged
        UpdateFinalTag()
    End Sub

End Class
