' Keeps client tag values coming from one or more IOPCSystems services and passes them to the
' controls through the ValuesChanged event. Each service connection is keyed by the alias-resolved
' node name. The public and Friend entry points only queue requests to refresh or drop tags and
' node names. A Threading.Timer drives ProcessValuesMaster, which on every tick polls each node in
' the background and drains the value queue. On every tenth tick, or on every tick once the period
' is above 500 ms, it also applies the queued requests, promotes finished connection attempts from
' colPendingOPCSystems into colOPCSystems, resends subscriptions and runs the watchdog. Per-node
' state lives in ClassClientTagsNetworkNodeInfo objects keyed by the node name as written in tag
' names, and the service calls used depend on the version each node reports.
Imports System.Threading
Imports OPCSystemsInterface

Public Class ClassOPCControlsClientTags

    ''' <summary>
    ''' Signature of localGetOPCSystemsServiceAsync, which is run through BeginInvoke so connecting
    ''' or resubscribing does not block the timer thread. It returns the node-info key so
    ''' CallbackGetOPCSystemsServiceAsync can clear that node's busy flag.
    ''' </summary>
    Delegate Function DelGetOPCSystemsServiceAsync(ByVal OriginalNetworkNode As String, ByVal NetworkNode As String, ByVal FullRefresh As Boolean, ByVal SourceTags() As String, ByVal RefreshAllTags As Boolean) As String
    ''' <summary>
    ''' Signature of GetSyncValuesFromNode, which GetSyncValues runs through BeginInvoke. The
    ''' returned node name lets CallbackMethod clear WaitingForSyncConnection for that node.
    ''' </summary>
    Delegate Function DelSyncValuesFromNode(ByVal NetworkNode As String, ByVal versionNumber As Integer) As String

    ''' <summary>
    ''' Holds live IOPCSystems connections keyed by the alias-resolved name: the GetNetworkNodeAlias
    ''' result, or the node itself when it has no alias. Several tag node names can therefore share
    ''' one connection.
    ''' </summary>
    Dim colOPCSystems As New Hashtable 'key=networkNode
    ''' <summary>
    ''' Holds connection attempts in progress (ClassPendingGetOPCSystemsAsyncClientTags), keyed like
    ''' colOPCSystems. An entry here stops the watchdog and localGetOPCSystemsServiceAsync from
    ''' starting a second attempt for the same name.
    ''' </summary>
    Dim colPendingOPCSystems As New Hashtable
    ''' <summary>
    ''' Holds event helpers, created only for services below version 17. They are keyed like
    ''' colOPCSystems and removed together with their connection.
    ''' </summary>
    Dim colWrappers As New Hashtable 'key=networkNode
    ''' <summary>
    ''' Holds per-node state keyed by the node name exactly as it appears in tag names, with
    ''' "localhost" for tags that have no \\node\ prefix. Each entry carries the node's tags,
    ''' version, packet rate, connection state and timing flags.
    ''' </summary>
    Dim colNetworkNodeInfo As New Hashtable

    ''' <summary>
    ''' Holds received packets until ProcessValues takes them. Poll threads and UpdateValues fill
    ''' it, so every access locks its SyncRoot.
    ''' </summary>
    Dim clientTagDataQueue As New Queue
    ''' <summary>
    ''' Re-entry guard for ProcessValuesMaster. The counter and target below decide which ticks run
    ''' the full housekeeping pass.
    ''' </summary>
    Private m_InProcessValuesMaster As Boolean = False
    Private m_ProcessValuesSubCount As Integer = 0
    Private m_ProcessValuesSubTarget As Integer = 10

    ''' <summary>
    ''' The timer is created stopped (Infinite due time and period) and started in Init. Its period
    ''' is changed to the client packet rate whenever a completed connection reports a different
    ''' rate.
    ''' </summary>
    Dim ProcessValuesTimer As New Threading.Timer(AddressOf ProcessValuesMaster, Nothing, Timeout.Infinite, Timeout.Infinite)
    ''' <summary>
    ''' Current timer period in milliseconds. It is compared before each Change so the timer is only
    ''' retimed when the rate really differs, and it also sets the watchdog interval.
    ''' </summary>
    Dim m_LastClientPacketRate As Integer = 100
    ''' <summary>
    ''' Time of the previous watchdog call. A gap larger than the watchdog interval is treated as a
    ''' clock change, not as a silent node.
    ''' </summary>
    Dim m_LastWatchDogDateTime As DateTime = Now

    ''' <summary>
    ''' Full tag names queued for unsubscribing, keyed by themselves so duplicates are ignored. A
    ''' later refresh request for the same tag takes it back out.
    ''' </summary>
    Dim m_ItemsToRemove As New Hashtable
    ''' <summary>
    ''' Node names queued for disconnecting. Keys are upper-case, so spellings that differ only in
    ''' case collapse into one entry.
    ''' </summary>
    Dim m_ListOfNodesToRemove As New Hashtable
    ''' <summary>
    ''' ClassSourceTagsRefresh requests queued by RefreshClientTagData and applied in batches by
    ''' ProcessRefreshClientTagData.
    ''' </summary>
    Dim m_ListOfSourceTagsToRefresh As New Queue

    ''' <summary>
    ''' Raised with a flat array holding four entries per tag, starting with the full tag name, as
    ''' built by SetBadQualityForNetworkNode and ProcessValues. It is raised from the timer callback
    ''' thread.
    ''' </summary>
    Public Event ValuesChanged(ByVal values() As Object)


    Sub New()
        Init()
    End Sub

    ''' <summary>
    ''' CreateNewGUID is called before the timer starts. The 100 ms period and
    ''' m_LastClientPacketRate are set to the same value because later code only calls Change when a
    ''' new packet rate differs from m_LastClientPacketRate.
    ''' </summary>
    Private Sub Init()
        CreateNewGUID()

        ProcessValuesTimer.Change(100, 100)
        m_LastClientPacketRate = 100
    End Sub

    ''' <summary>
    ''' Asks every known node to resubscribe its stored tags without a full reconnect. The lock on
    ''' colNetworkNodeInfo keeps the enumeration valid, and the actual connection work is handed to
    ''' the async path.
    ''' </summary>
    Friend Sub RefreshAllClients()
        Dim winfo As ClassClientTagsNetworkNodeInfo

        SyncLock colNetworkNodeInfo.SyncRoot
            For Each winfo In colNetworkNodeInfo.Values
                RefreshAllClientTagDataFromNetworkNode(winfo.NetworkNode, winfo.SourceTags, False)
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Queues a node name for ProcessNodesToRemove. For names that differ only in case, only the
    ''' first spelling is stored. Nothing is disconnected until the next housekeeping pass.
    ''' </summary>
    Friend Sub RemoveNetworkNodeAlias(ByVal Revised As String)
        SyncLock m_ListOfNodesToRemove.SyncRoot
            If m_ListOfNodesToRemove.Contains(Revised.ToUpper) = False Then
                m_ListOfNodesToRemove.Add(Revised.ToUpper, Revised)
            End If

        End SyncLock
    End Sub

    ''' <summary>
    ''' Disconnects queued node names that no node info still uses. The queue is copied and cleared
    ''' under its lock. Each name is then compared, ignoring case, with every NetworkNode in
    ''' colNetworkNodeInfo. A match keeps the connection; no match calls RemoveOPCSystemsService
    ''' with CallRefreshConnections True.
    ''' </summary>
    Private Sub ProcessNodesToRemove()
        Dim Keys() As String
        Dim winfo As ClassClientTagsNetworkNodeInfo
        Dim TestNode As String
        Dim FoundTest As Boolean
        Dim iCount As Integer

        SyncLock m_ListOfNodesToRemove.SyncRoot
            iCount = m_ListOfNodesToRemove.Count
            If iCount < 1 Then Exit Sub
            ReDim Keys(iCount - 1)
            ' Values, not the upper-case keys, are copied so the original spelling reaches
            ' RemoveOPCSystemsService, whose collections are keyed by that spelling.
            m_ListOfNodesToRemove.Values.CopyTo(Keys, 0)
            m_ListOfNodesToRemove.Clear()
        End SyncLock

        For Each TestNode In Keys
            FoundTest = False
            SyncLock colNetworkNodeInfo.SyncRoot
                If colNetworkNodeInfo.Count > 0 Then
                    For Each de As DictionaryEntry In colNetworkNodeInfo
                        winfo = de.Value
                        If winfo Is Nothing = False Then
                            If winfo.NetworkNode.ToUpper = TestNode.ToUpper Then
                                FoundTest = True
                            End If
                        End If
                    Next
                End If
            End SyncLock
            If FoundTest = False Then
                RemoveOPCSystemsService(TestNode, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Public entry point for dropping tags. It only records full tag names in m_ItemsToRemove,
    ''' ignoring duplicates. ProcessRemoveClientTagData decides later whether each tag is still in
    ''' use.
    ''' </summary>
    Sub RemoveClientTagData(ByVal SourceTags() As String)
        Dim SourceTag As String

        SyncLock m_ItemsToRemove.SyncRoot 'called from Timer and session threads. One at a time please.
            For Each SourceTag In SourceTags
                If m_ItemsToRemove.Contains(SourceTag) Then
                    'do nothing as already added
                Else
                    'add
                    m_ItemsToRemove.Add(SourceTag, SourceTag)
                End If
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Unsubscribes queued tags that no client still reads. It first builds the distinct node names
    ''' of the queued tags. Then, while holding colTagClientValues so client usage cannot change
    ''' meanwhile, it gathers each node's queued tags that are absent from colTagClientValues and
    ''' passes their short names to that node's RemoveSourceTags. Tags still read by a client are
    ''' skipped, and entries stay in m_ItemsToRemove after the pass.
    ''' </summary>
    Private Sub ProcessRemoveClientTagData()
        Dim colTempSystemNodes As ArrayList
        Dim colTempSystemNames As ArrayList
        Dim colTempRemoveTags As ArrayList
        Dim SystemNode As String
        Dim SystemName As String
        Dim winfo As ClassClientTagsNetworkNodeInfo
        Dim i As Integer
        Dim at As ArrayList
        Dim SourceTag As String
        Dim astring() As String

        SyncLock m_ItemsToRemove.SyncRoot 'called from Timer and session threads. One at a time please.
            If m_ItemsToRemove.Count < 1 Then Exit Sub

            colTempSystemNodes = New ArrayList
            colTempSystemNames = New ArrayList
            at = New ArrayList
            ReDim astring(-1)
            colTempRemoveTags = New ArrayList
            For Each SourceTag In m_ItemsToRemove.Keys

                SystemNode = GetNetworkNodeFromTag(SourceTag)
                If SystemNode = "" Then
                    SystemNode = "localhost"
                End If
                ' colTempSystemNodes and colTempSystemNames are filled in step, so index i of one
                ' matches index i of the other.
                If colTempSystemNodes.Contains(SystemNode) = False Then
                    colTempSystemNodes.Add(SystemNode)
                    SystemName = GetNetworkNodeAlias(SystemNode)
                    If SystemName <> "" Then
                        colTempSystemNames.Add(SystemName)
                    Else
                        colTempSystemNames.Add(SystemNode)
                    End If
                End If
            Next

            ' Locks are nested in the order m_ItemsToRemove, colTagClientValues,
            ' colNetworkNodeInfo.
            SyncLock colTagClientValues.SyncRoot
                'Any of these tags that remain on the m_ItemsToRemove array must be removed

                For i = 0 To colTempSystemNodes.Count - 1
                    SystemNode = colTempSystemNodes.Item(i)
                    SystemName = colTempSystemNames.Item(i)
                    colTempRemoveTags.Clear()
                    For Each SourceTag In m_ItemsToRemove.Keys
                        If colTagClientValues.Contains(SourceTag) = False Then
                            ' Each tag is handled only in the outer iteration for its own node.
                            ' Only the short name is passed on, because node info stores tags
                            ' without the \\node\ prefix.
                            If GetNetworkNodeFromTag(SourceTag) = SystemNode Then
                                SourceTag = GetShortNameFromTag(SourceTag)
                                If SourceTag <> "" Then
                                    colTempRemoveTags.Add(SourceTag)
                                End If
                            End If
                        End If
                    Next
                    If colTempRemoveTags.Count > 0 Then
                        ReDim astring(colTempRemoveTags.Count - 1)
                        If colTempRemoveTags.Count > 0 Then colTempRemoveTags.CopyTo(astring, 0)
                        SyncLock colNetworkNodeInfo.SyncRoot
                            ' A node with no node info is skipped silently.
                            If colNetworkNodeInfo.Contains(SystemNode) Then
                                winfo = colNetworkNodeInfo(SystemNode)
                                winfo.RemoveSourceTags(astring)
                            End If
                        End SyncLock
                    End If
                Next
            End SyncLock
        End SyncLock
    End Sub

    ''' <summary>
    ''' Public entry point that queues the request and returns at once. The tags are grouped by node
    ''' and subscribed on the next housekeeping pass. FullRefresh True makes every node the tags
    ''' name start a new connection attempt.
    ''' </summary>
    Public Sub RefreshClientTagData(ByVal SourceTags() As String, ByVal FullRefresh As Boolean)
        SyncLock m_ListOfSourceTagsToRefresh.SyncRoot
            m_ListOfSourceTagsToRefresh.Enqueue(New ClassSourceTagsRefresh(SourceTags, FullRefresh))
        End SyncLock
    End Sub

    ''' <summary>
    ''' Applies all queued refresh requests in one batch. Each tag is first taken out of
    ''' m_ItemsToRemove, so a tag removed and re-requested in the same interval stays subscribed.
    ''' Its short name is then grouped under its node in colNodes. A node is marked for full refresh
    ''' if any request naming it had FullRefresh set. Finally each node gets its tags merged into
    ''' node info and one GetOPCSystemsServiceAsync call.
    ''' </summary>
    Private Sub ProcessRefreshClientTagData()
        Dim colNodes As Hashtable
        Dim SystemNode As String
        Dim SystemNodeOriginal As String
        Dim winfo As ClassClientTagsNetworkNodeInfo
        Dim HasBeenAdded As Boolean
        Dim colFullSystemRefreshNodes As Hashtable
        Dim i As Integer
        Dim iCount As Integer
        Dim atsri() As ClassSourceTagsRefresh
        Dim at As ArrayList
        Dim atsr As ClassSourceTagsRefresh
        Dim SourceTag As String
        Dim FullRefresh As Boolean
        Dim SourceTags() As String
        Dim bFullRefresh As Boolean
        SyncLock m_ListOfSourceTagsToRefresh.SyncRoot
            iCount = m_ListOfSourceTagsToRefresh.Count
            If iCount < 1 Then Exit Sub
            ReDim atsri(iCount - 1)
            m_ListOfSourceTagsToRefresh.CopyTo(atsri, 0)
            m_ListOfSourceTagsToRefresh.Clear()
        End SyncLock
        at = New ArrayList
        colFullSystemRefreshNodes = New Hashtable
        colNodes = New Hashtable
        ' For example, requests {"\\PC2\A", "\\PC2\B"} and {"C"} with FullRefresh False give
        ' colNodes "PC2" → [A, B] and "localhost" → [C], and colFullSystemRefreshNodes stays
        ' empty.
        For i = 0 To atsri.Length - 1
            atsr = atsri(i)
            SourceTags = atsr.SourceTags
            FullRefresh = atsr.FullRefresh
            SyncLock m_ItemsToRemove.SyncRoot
                For Each SourceTag In SourceTags
                    If m_ItemsToRemove.Contains(SourceTag) = True Then
                        m_ItemsToRemove.Remove(SourceTag)
                    End If
                    SystemNode = GetNetworkNodeFromTag(SourceTag)
                    SourceTag = GetShortNameFromTag(SourceTag)
                    ' A name like "\\PC2" with nothing after the node gives an empty short name
                    ' and is dropped.
                    If SourceTag <> "" Then

                        If colNodes.Contains(SystemNode) = True Then
                            at = colNodes(SystemNode)
                        Else
                            at = New ArrayList
                            colNodes.Add(SystemNode, at)
                        End If
                        at.Add(SourceTag)

                        If FullRefresh = True Then
                            If colFullSystemRefreshNodes.Contains(SystemNode) = False Then
                                colFullSystemRefreshNodes.Add(SystemNode, SystemNode)
                            End If
                        End If

                        If SystemNode = "" Then
                            SystemNode = "localhost"
                        End If
                    End If
                Next
            End SyncLock
        Next

        If colNodes.Count > 0 Then
            For Each de As DictionaryEntry In colNodes
                at = de.Value
                SystemNode = de.Key
                ' colNodes keys are node names as written in tags. The connection collections use
                ' the alias-resolved name, so both names are passed on.
                SystemNodeOriginal = GetNetworkNodeAlias(SystemNode)
                If SystemNodeOriginal = "" Then
                    SystemNodeOriginal = SystemNode
                End If
                ' A node seen for the first time gets HasBeenAdded True, which is passed as
                ' RefreshAllTags. Its first request therefore carries RefreshAllTags True, while
                ' later requests for known nodes carry False.
                SyncLock colNetworkNodeInfo.SyncRoot
                    If colNetworkNodeInfo.Contains(SystemNode) Then
                        HasBeenAdded = False
                        winfo = colNetworkNodeInfo(SystemNode)
                    Else
                        HasBeenAdded = True
                        winfo = New ClassClientTagsNetworkNodeInfo(SystemNode)
                        colNetworkNodeInfo.Add(SystemNode, winfo)
                    End If

                    winfo.AddSourceTags(at.ToArray(GetType(String)))
                End SyncLock

                bFullRefresh = False
                If colFullSystemRefreshNodes.Contains(SystemNode) Then
                    bFullRefresh = True
                End If
                ' Argument order: the tag node name goes to the OriginalNetworkNode parameter and
                ' the alias-resolved name to the NetworkNode parameter.
                GetOPCSystemsServiceAsync(SystemNode, SystemNodeOriginal, bFullRefresh, at.ToArray(GetType(String)), HasBeenAdded)

            Next
        End If
    End Sub

    ''' <summary>
    ''' Sends a node's tag list down the async connect-and-refresh path. A node without node info
    ''' gets one seeded with SourceTags; an existing node keeps its own stored list, though the
    ''' request still carries SourceTags. FullRefresh is also passed as RefreshAllTags. An empty
    ''' node name does nothing.
    ''' </summary>
    Private Sub RefreshAllClientTagDataFromNetworkNode(ByVal NetworkNode As String, ByVal SourceTags() As String, ByVal FullRefresh As Boolean)
        Dim winfo As ClassClientTagsNetworkNodeInfo
        Dim NetworkNodeAlias As String

        If NetworkNode = "" Then Exit Sub

        NetworkNodeAlias = GetNetworkNodeAlias(NetworkNode)
        If NetworkNodeAlias = "" Then
            NetworkNodeAlias = NetworkNode
        End If

        If colNetworkNodeInfo.Contains(NetworkNode) Then
            winfo = colNetworkNodeInfo(NetworkNode)
        Else
            winfo = New ClassClientTagsNetworkNodeInfo(NetworkNode)
            winfo.SourceTags = SourceTags
            colNetworkNodeInfo.Add(NetworkNode, winfo)
        End If

        GetOPCSystemsServiceAsync(NetworkNode, NetworkNodeAlias, FullRefresh, SourceTags, FullRefresh)

    End Sub

    ''' <summary>
    ''' Forces a full reconnect and refresh of every tag stored for the given node name. Unknown
    ''' names are ignored.
    ''' </summary>
    Friend Sub RefreshClientTagDataForAlias(ByVal OriginalNetworkNode As String)
        Dim winfo As ClassClientTagsNetworkNodeInfo
        If colNetworkNodeInfo.Contains(OriginalNetworkNode) Then
            winfo = colNetworkNodeInfo(OriginalNetworkNode)
            If Not winfo Is Nothing Then
                RefreshAllClientTagDataFromNetworkNode(OriginalNetworkNode, winfo.SourceTags, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Detects silent nodes. A call with FullCheck False only records the time, so on a full check
    ''' the measured gap is one timer period. The watchdog interval in seconds comes from the packet
    ''' rate: below 200 ms it is rate/10 with a floor of 5, below 2000 ms it is rate/50, otherwise
    ''' rate/100, and it is never below WatchDogRate. Before that floor, 100 ms gives 10, 1000 ms
    ''' gives 20 and 5000 ms gives 50.
    ''' </summary>
    Private Sub WatchDogCheck(ByVal FullCheck As Boolean)
        Dim de As DictionaryEntry
        Dim winfo As ClassClientTagsNetworkNodeInfo
        Dim iWatchDogRate As Double
        Dim iCheckRate As Integer 'one second less than the watchdog rate
        Dim dtOld As DateTime
        Dim dtNew As DateTime
        Dim ts As TimeSpan
        If FullCheck = False Then
            m_LastWatchDogDateTime = Now
            Return
        End If

        dtNew = Now
        If m_LastClientPacketRate < 200 Then
            iWatchDogRate = m_LastClientPacketRate / 10
            If iWatchDogRate < 5 Then
                iWatchDogRate = 5
            End If
        ElseIf m_LastClientPacketRate < 2000 Then
            iWatchDogRate = m_LastClientPacketRate / 50
        Else
            iWatchDogRate = m_LastClientPacketRate / 100
        End If
        If iWatchDogRate < WatchDogRate Then
            iWatchDogRate = WatchDogRate
        End If
        ' The allowed gap between calls is one second less than the interval, so a 10 s interval
        ' allows 9 s.
        iCheckRate = iWatchDogRate - 1

        ' ts is negative in normal running because m_LastWatchDogDateTime lies in the past. Both
        ' signs are tested so a clock moved either forward or backward is caught.
        ts = m_LastWatchDogDateTime.Subtract(dtNew)
        ' After a jump, every node's LastUpdateDateTime is moved to one interval past now, so no
        ' node is reported bad because of the jump itself, and this pass ends.
        If ts.TotalSeconds > iCheckRate Or ts.TotalSeconds < (0 - iCheckRate) Then
            'lets reset it then. There are several ways it could have been changed.
            'the user changes the date forward by several minutes or more, then sets it back again
            SyncLock colNetworkNodeInfo.SyncRoot
                For Each de In colNetworkNodeInfo
                    winfo = de.Value
                    If winfo Is Nothing = False Then
                        winfo.LastUpdateDateTime = dtNew.AddSeconds(iWatchDogRate)
                    End If
                Next
            End SyncLock
            m_LastWatchDogDateTime = dtNew
            Exit Sub
        End If

        'now set lastWatchdogDateTime to Now
        m_LastWatchDogDateTime = dtNew
        ' A node is stale when its last update is older than now minus the interval; with a 10 s
        ' interval, that means older than 10 s.
        dtOld = dtNew.AddSeconds(0 - iWatchDogRate)
        ' colPendingOPCSystems is locked before colNetworkNodeInfo, the same order
        ' localGetOPCSystemsServiceAsync uses. The nested lock on colPendingOPCSystems below is
        ' re-entered by the same thread, which Monitor allows.
        SyncLock colPendingOPCSystems.SyncRoot
        SyncLock colNetworkNodeInfo.SyncRoot 'called from Timer and session threads. One at a time please.
            For Each de In colNetworkNodeInfo
                winfo = de.Value
                If winfo Is Nothing = False Then
                    ' A stale or flagged node with no pending attempt and no poll in flight is
                    ' marked disconnected. Its tags are reported with bad quality and a full
                    ' refresh is started. Its timestamp is reset to now so it gets a full interval
                    ' before the next verdict.
                    If winfo.LastUpdateDateTime < dtOld Or winfo.HasBeenSetAsBadWithoutRefresh = True Then
                        SyncLock colPendingOPCSystems.SyncRoot
                            If colPendingOPCSystems.Contains(winfo.NetworkNode) = False Then
                                If winfo.WaitingForSyncConnection = False Then
                                    winfo.HasBeenSetAsBadWithoutRefresh = False
                                    winfo.LastUpdateDateTime = dtNew
                                    winfo.Connected = False
                                    SetBadQualityForNetworkNode(winfo.NetworkNode)
                                    'Call RefreshSpecificClientTagData here so that the Quality is reset for these Tags
                                    RefreshAllClientTagDataFromNetworkNode(winfo.NetworkNode, winfo.SourceTags, True)
                                Else
                                    'waiting for SyncConnection to complete
                                End If
                            End If
                        End SyncLock
                        ' A node is still stale here only if a pending attempt or an in-flight
                        ' poll blocked the branch above. HasBeenSetAsBadWithoutRefresh makes bad
                        ' quality go out once, and the same flag makes a later pass retry the
                        ' refresh.
                        If winfo.LastUpdateDateTime < dtOld Then
                            'mark the network connection as bad, but just do it once here, the update will deal with setting them as bad
                            If winfo.HasBeenSetAsBadWithoutRefresh = False Then
                                winfo.HasBeenSetAsBadWithoutRefresh = True
                                winfo.Connected = False 'not really needed. It saves an extra loop, however.
                                SetBadQualityForNetworkNode(winfo.NetworkNode)
                            End If
                        End If
                    End If
                End If
            Next
        End SyncLock
        End SyncLock
    End Sub

    ''' <summary>
    ''' Reports every stored tag of a node as having no value and bad quality, stamped with the
    ''' current time. Names get the \\node\ prefix except for localhost, matching ProcessValues, so
    ''' controls map them to the same tags. For example, node "PC2" with tags {A} yields {"\\PC2\A",
    ''' Nothing, False, Now}. Unknown nodes and nodes without tags raise nothing.
    ''' </summary>
    Private Sub SetBadQualityForNetworkNode(ByVal NetworkNode As String)
        Dim iSource As Integer
        Dim vClientsData(-1) As Object
        Dim iClient As Integer
        Dim winfo As ClassClientTagsNetworkNodeInfo

        If colNetworkNodeInfo.Contains(NetworkNode) Then
            winfo = colNetworkNodeInfo(NetworkNode)
            ReDim vClientsData((winfo.SourceTags.GetLength(0) * 4) - 1)
            iClient = 0
            For iSource = 0 To winfo.SourceTags.GetLength(0) - 1
                If NetworkNode = "localhost" Then
                    vClientsData(iClient) = winfo.SourceTags(iSource)
                Else
                    vClientsData(iClient) = "\\" & NetworkNode & "\" & winfo.SourceTags(iSource)
                End If
                iClient += 1
                vClientsData(iClient) = Nothing 'value
                iClient += 1
                vClientsData(iClient) = False 'bad quality
                iClient += 1
                vClientsData(iClient) = Now 'time stamp
                iClient += 1
            Next

            If vClientsData.GetLength(0) > 0 Then
                RaiseEvent ValuesChanged(vClientsData)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts one background poll per node at version 17 or above; lower versions are not polled
    ''' here. WaitingForSyncConnection is set before BeginInvoke and cleared only by CallbackMethod,
    ''' so a slow node never has two polls in flight while the timer keeps ticking.
    ''' </summary>
    Private Sub GetSyncValues()
        Dim de As DictionaryEntry
        Dim winfo As ClassClientTagsNetworkNodeInfo
        Dim acb As DelSyncValuesFromNode
        Dim iar As IAsyncResult

        SyncLock colNetworkNodeInfo.SyncRoot
            For Each de In colNetworkNodeInfo
                winfo = de.Value
                If winfo.OPCSystemsVersion >= 17 Then
                    If winfo.WaitingForSyncConnection = False Then
                        'set

                        winfo.WaitingForSyncConnection = True
                        acb = New DelSyncValuesFromNode(AddressOf GetSyncValuesFromNode)
                        iar = acb.BeginInvoke(winfo.NetworkNode, winfo.OPCSystemsVersion, AddressOf CallbackMethod, acb)
                    End If
                End If
            Next
        End SyncLock

    End Sub

    ''' <summary>
    ''' Resends the full subscription to nodes flagged NeedsRegularRefresh, but only while the
    ''' shared NeedsRegularRefresh flag is set. Connected nodes at version 72 or above are resent
    ''' when no poll is in flight. A node with a poll in flight keeps its flag and sets
    ''' bStillWaiting, so the shared flag stays set for the next pass. Disconnected or older nodes
    ''' just have their flag cleared without any call. Any exception ends the pass silently.
    ''' </summary>
    Private Sub CheckNeedsRegularRefresh()
        Dim winfo As ClassClientTagsNetworkNodeInfo
        Dim de As DictionaryEntry
        Dim bStillWaiting As Boolean = False
        Try
            If NeedsRegularRefresh = False Then
                Exit Sub
            End If
            For Each de In colNetworkNodeInfo
                winfo = de.Value
                If winfo.NeedsRegularRefresh = True Then
                    If winfo.OPCSystemsVersion >= 72 Then
                        If winfo.Connected = True Then
                            Dim iClientPacketRate As Integer = 100
                            Dim iWatchDogRate As Integer
                            Dim SystemName As String


                            If winfo.WaitingForSyncConnection = False Then
                                NeedsRegularRefresh = False
                                winfo.NeedsRegularRefresh = False
                                SystemName = GetNetworkNodeAlias(winfo.NetworkNode)
                                If SystemName = "" Then
                                    SystemName = winfo.NetworkNode
                                End If
                                ' colOPCSystems is keyed by the alias-resolved name, not by the
                                ' node-info key.
                                If colOPCSystems(SystemName) Is Nothing = False Then
                                    Try
                                        Dim objOPCSystems As IOPCSystems = colOPCSystems(SystemName)
                                        iClientPacketRate = winfo.ClientPacketRate
                                        If iClientPacketRate < 200 Then
                                            iWatchDogRate = iClientPacketRate / 10
                                            If iWatchDogRate < 5 Then
                                                iWatchDogRate = 5
                                            End If
                                        ElseIf iClientPacketRate < 2000 Then
                                            iWatchDogRate = iClientPacketRate / 50
                                        Else
                                            iWatchDogRate = iClientPacketRate / 100
                                        End If
                                        If iWatchDogRate < WatchDogRate Then
                                            iWatchDogRate = WatchDogRate
                                        End If

                                        ' Uses the same six-slot layout as
                                        ' localGetOPCSystemsServiceAsync: a leading 1, the
                                        ' subscriber id (name plus InstanceGUID), this request's
                                        ' tags (empty here), all of the node's tags, the watchdog
                                        ' seconds and the refresh-all flag (False here).
                                        Dim atc(5) As Object
                                        Dim as0(-1) As String
                                        atc(0) = 1
                                        atc(1) = SystemName & InstanceGUID
                                        atc(2) = as0
                                        atc(3) = winfo.SourceTags
                                        atc(4) = iWatchDogRate
                                        atc(5) = False
                                        ' Version 113 and above take the array as compressed
                                        ' binary under a different object name; older versions
                                        ' take the array as it is.
                                        If winfo.OPCSystemsVersion >= 113 Then
                                            Dim abC As Byte() = ClassAppCommandTranslator.ToBinary(atc)
                                            objOPCSystems.SecureSetOPCSystemsObject(CurrentUserName, CurrentEncryptedPassword, "RefreshClientTagDataCompressed", abC)
                                        Else
                                            objOPCSystems.SecureSetOPCSystemsObject(CurrentUserName, CurrentEncryptedPassword, "RefreshClientTagData", atc)
                                        End If
                                    Catch
                                    End Try

                                End If
                            Else
                                NeedsRegularRefresh = True
                                bStillWaiting = True
                            End If
                        Else
                            NeedsRegularRefresh = False
                            winfo.NeedsRegularRefresh = False
                        End If
                    Else
                        NeedsRegularRefresh = False
                        winfo.NeedsRegularRefresh = False
                    End If
                End If
            Next
            If bStillWaiting = True Then
                NeedsRegularRefresh = True
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs when a GetSyncValuesFromNode poll completes. EndInvoke returns the node name, so that
    ''' node's WaitingForSyncConnection is cleared and GetSyncValues may poll it again.
    ''' </summary>
    Private Sub CallbackMethod(ByVal ar As IAsyncResult)
        Dim acb As DelSyncValuesFromNode
        Dim NetworkNode As String
        Dim winfo As ClassClientTagsNetworkNodeInfo
        Try
            acb = CType(ar.AsyncState, DelSyncValuesFromNode)
            NetworkNode = acb.EndInvoke(ar)
            If colNetworkNodeInfo.Contains(NetworkNode) Then
                winfo = colNetworkNodeInfo(NetworkNode)
                winfo.WaitingForSyncConnection = False
            End If
        Catch ex As Exception
            'no errors expected
        End Try
    End Sub

    ''' <summary>
    ''' Polls one node for queued client tag data. It returns early when the node is unknown or
    ''' marked disconnected, leaving reconnection to the watchdog. The connection is looked up by
    ''' the alias-resolved name. Version 113 and above fetch a compressed binary object; older
    ''' versions call SyncGetClientTagData. A null reply marks the node disconnected and backdates
    ''' its timestamp by two minutes, so the next full watchdog pass treats it as stale. The node
    ''' name is returned on every path for CallbackMethod.
    ''' </summary>
    Private Function GetSyncValuesFromNode(ByVal NetworkNode As String, ByVal NodesVersionNumber As Integer) As String
        Dim NodeOriginal As String
        Dim objOPCSystems As IOPCSystems
        Dim wInfo As ClassClientTagsNetworkNodeInfo
        Dim atcIN(-1) As Object
        Dim iClients As Integer
        Dim index1 As Integer
        Dim HasAlias As Boolean = False
        Dim abytes() As Byte

        Try
            If colNetworkNodeInfo.Contains(NetworkNode) = False Then
                Return NetworkNode
            End If
            wInfo = colNetworkNodeInfo(NetworkNode)
            If wInfo.Connected = False Then
                Return NetworkNode
            End If
            NodeOriginal = GetNetworkNodeAlias(wInfo.NetworkNode)
            If NodeOriginal = "" Then
                NodeOriginal = wInfo.NetworkNode
            Else
                HasAlias = True
            End If

        Catch ex As Exception
        End Try

        Try
            If colOPCSystems.Contains(NodeOriginal) Then
                'Check the data is valid
                Try
                    objOPCSystems = colOPCSystems(NodeOriginal)
                    If NodesVersionNumber >= 113 Then
                        abytes = objOPCSystems.GetOPCSystemsObject("SyncGetClientTagData" & NodeOriginal & InstanceGUID)
                        If abytes Is Nothing Then
                            atcIN = Nothing
                        Else
                            atcIN = ClassAppCommandTranslator.FromBinary(abytes)
                        End If
                    Else
                        atcIN = objOPCSystems.SyncGetClientTagData(NodeOriginal & InstanceGUID)
                    End If
                    If atcIN Is Nothing = False Then
                        Dim ServedNodes As ArrayList = GetServedNetworkNodes(NodeOriginal)
                        ' In the reply, slot 1 holds the packet count and packets follow from slot
                        ' 2, so with two packets they sit at atcIN(2) and atcIN(3).
                        index1 = atcIN(0)
                        iClients = atcIN(1)
                        If iClients > 0 Then
                            SyncLock clientTagDataQueue.SyncRoot
                                For i As Integer = 0 To iClients - 1
                                    ' Each packet is queued under the node name, under its alias
                                    ' when one exists, and under every other name the destination
                                    ' serves. ProcessValues prefixes tag names with the queued node
                                    ' name, so controls that use any of these names receive the values.
                                    clientTagDataQueue.Enqueue(New ClassClientTagsData(atcIN(i + 2), NetworkNode))
                                    If HasAlias = True Then
                                        clientTagDataQueue.Enqueue(New ClassClientTagsData(atcIN(i + 2), NodeOriginal))
                                    End If
                                    For Each ServedNode As ClassClientTagsNetworkNodeInfo In ServedNodes
                                        If ServedNode.NetworkNode <> NetworkNode AndAlso ServedNode.NetworkNode <> NodeOriginal Then clientTagDataQueue.Enqueue(New ClassClientTagsData(atcIN(i + 2), ServedNode.NetworkNode))
                                    Next
                                Next
                            End SyncLock
                        End If
                        ' Any non-null reply counts as a heartbeat, even one with zero packets, for
                        ' every connected name the destination serves; a name still to reconnect is
                        ' left to the watchdog, which retries it.
                        For Each ServedNode As ClassClientTagsNetworkNodeInfo In ServedNodes
                            If ServedNode.Connected Then ServedNode.LastUpdateDateTime = Now
                        Next
                    Else
                        wInfo.Connected = False
                        wInfo.LastUpdateDateTime = Now.AddMinutes(-2)
                    End If
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
        End Try
        Return NetworkNode
    End Function

    ' Every node name whose alias-resolved name is Node, compared without letter case: one
    ' destination on the service serves all of them.
    Private Function GetServedNetworkNodes(ByVal Node As String) As ArrayList
        ' For example, with keys "PC2" and "Plant", where "Plant" resolves to "PC2", a call with
        ' "pc2" returns both node infos. The lock keeps the enumeration valid while other threads
        ' add nodes.
        Dim ServedNodes As New ArrayList
        Dim Resolved As String
        SyncLock colNetworkNodeInfo.SyncRoot
            For Each de As DictionaryEntry In colNetworkNodeInfo
                Resolved = GetNetworkNodeAlias(de.Key)
                If Resolved = "" Then Resolved = de.Key
                If String.Compare(Resolved, Node, True) = 0 Then ServedNodes.Add(de.Value)
            Next
        End SyncLock
        Return ServedNodes
    End Function

    ''' <summary>
    ''' Accepts a pushed packet for a node. It queues the packet once for each name
    ''' GetOriginalNetworkNodes returns, or under NetworkNode itself when that returns none. Each
    ''' queued name with node info also gets LastUpdateDateTime set to now as a heartbeat. The
    ''' Hashtable indexer gives Nothing for a missing key, so names without node info are queued but
    ''' get no heartbeat.
    ''' </summary>
    Friend Sub UpdateValues(ByVal tagClientsData() As Object, ByVal NetworkNode As String)
        Dim winfo As ClassClientTagsNetworkNodeInfo
        Dim NetworkNodeOriginals() As String = GetOriginalNetworkNodes(NetworkNode)
        Dim NetworkNodeOriginal As String
        ' clientTagDataQueue is locked before colNetworkNodeInfo here.
        SyncLock clientTagDataQueue.SyncRoot
            SyncLock colNetworkNodeInfo.SyncRoot
                If NetworkNodeOriginals.GetLength(0) > 0 Then
                    For Each NetworkNodeOriginal In NetworkNodeOriginals
                        clientTagDataQueue.Enqueue(New ClassClientTagsData(tagClientsData, NetworkNodeOriginal))
                        winfo = colNetworkNodeInfo(NetworkNodeOriginal)
                        If winfo Is Nothing = False Then
                            winfo.LastUpdateDateTime = Now
                        End If
                    Next
                Else
                    clientTagDataQueue.Enqueue(New ClassClientTagsData(tagClientsData, NetworkNode))
                    winfo = colNetworkNodeInfo(NetworkNode)
                    If winfo Is Nothing = False Then
                        winfo.LastUpdateDateTime = Now
                    End If
                End If
            End SyncLock
        End SyncLock
    End Sub

    ''' <summary>
    ''' Drains the queue and turns accepted packets into one ValuesChanged event. The packet header
    ''' has the type in slot 1, the size in slot 2, the recipient id in slot 3 and the number of
    ''' entries in slot 4; four-slot entries start at slot 5. A packet is dropped when its type is
    ''' rejected, when its recipient id is not the alias-resolved name plus InstanceGUID, or when it
    ''' has no entries.
    ''' </summary>
    Private Sub ProcessValues()

        Dim ClientValuesToUpdate As New ArrayList
        'This second collection stores the values, updates them during the get/set cycle
        Dim tagClientsData() As Object
        Dim ClientTagData As ClassClientTagsData
        Dim NumberOfClientLoops As Integer
        Dim NetworkNode As String
        Dim SystemName As String
        Dim index As Integer

        Dim ClientHeaderSize As Integer = 5
        Dim ClientDataSize As Integer = 4
        Dim QueuedTagData(-1) As ClassClientTagsData
        Dim QueuedTagDataCount As Integer = 0
        Dim tagClientsDataSize As Integer
        Dim tagClientsDataType As Integer
        Dim doNotProcess As Boolean

        ' The queue is copied and cleared under its lock, so producers wait only for the copy and
        ' not for event handling.
        SyncLock clientTagDataQueue.SyncRoot
            If clientTagDataQueue.Count > 0 Then
                QueuedTagDataCount = clientTagDataQueue.Count
                ReDim QueuedTagData(QueuedTagDataCount - 1)
                clientTagDataQueue.CopyTo(QueuedTagData, 0)
                clientTagDataQueue.Clear()
            End If
        End SyncLock

        If QueuedTagDataCount > 0 Then
            For j As Integer = 0 To QueuedTagDataCount - 1
                doNotProcess = False
                ClientTagData = QueuedTagData(j)
                tagClientsData = ClientTagData.tagClientsData
                NetworkNode = ClientTagData.NetworkNode
                SystemName = GetNetworkNodeAlias(NetworkNode)
                If SystemName = "" Then
                    SystemName = NetworkNode
                End If
                tagClientsDataType = tagClientsData(1)
                tagClientsDataSize = tagClientsData(2)
                ' Types above 16 pass only with bit &H20 set, which jumps past the remaining type
                ' tests to the recipient check; for example, 33 passes and 17 is dropped. Among 0
                ' to 16, types 0, 3, 5, 7, 9, 11, 12 and 15 are dropped.
                If tagClientsDataType > 16 Then

                    If tagClientsDataType And &H20 Then
                        GoTo SkipThisOne2
                    End If

                    doNotProcess = True
                ElseIf tagClientsDataType = 0 Then
                    doNotProcess = True
                ElseIf tagClientsDataType = 3 Then
                    doNotProcess = True
                ElseIf tagClientsDataType = 5 Then
                    doNotProcess = True
                ElseIf tagClientsDataType = 7 Then
                    doNotProcess = True
                ElseIf tagClientsDataType = 9 Then
                    doNotProcess = True
                ElseIf tagClientsDataType = 11 Then
                    doNotProcess = True
                ElseIf tagClientsDataType = 12 Then
                    doNotProcess = True
                ElseIf tagClientsDataType = 15 Then
                    doNotProcess = True
                End If
SkipThisOne2:
                'Ignore this message if it is not for this computer
                If Not tagClientsData(3) = SystemName & InstanceGUID Then
                    doNotProcess = True
                End If

                If doNotProcess = False Then
                    NumberOfClientLoops = tagClientsData(4)
                End If
                If doNotProcess = False AndAlso NumberOfClientLoops < 1 Then
                    doNotProcess = True
                End If

                If doNotProcess = False Then
                    'Gets the values for each tag, and for each client reading that tag
                    For index = 0 To NumberOfClientLoops - 1
                        If NetworkNode = "localhost" Then
                            ClientValuesToUpdate.Add(tagClientsData(ClientHeaderSize + index * ClientDataSize))
                        Else
                            ClientValuesToUpdate.Add("\\" + NetworkNode + "\" + tagClientsData(ClientHeaderSize + index * ClientDataSize))
                        End If
                        ClientValuesToUpdate.Add(tagClientsData(ClientHeaderSize + index * ClientDataSize + 1))
                        ClientValuesToUpdate.Add(tagClientsData(ClientHeaderSize + index * ClientDataSize + 2))
                        ClientValuesToUpdate.Add(tagClientsData(ClientHeaderSize + index * ClientDataSize + 3))
                    Next
                End If
            Next
        End If

        ' Packets from all nodes in this tick go out in a single event. Nothing is raised when no
        ' packet was accepted.
        If ClientValuesToUpdate.Count > 0 Then
            RaiseEvent ValuesChanged(ClientValuesToUpdate.ToArray(GetType(Object)))
        End If
    End Sub

    ''' <summary>
    ''' Drops the connection for an alias-resolved name. The service is told to stop broadcasting to
    ''' this subscriber id, then the connection, any pending attempt and any wrapper are removed. An
    ''' empty name means localhost. If no connection is stored, the method returns before touching
    ''' pending attempts or wrappers. If RemoveClientTagBroadcasts throws, the connection stays in
    ''' colOPCSystems while the other two entries are still removed.
    ''' </summary>
    Private Sub RemoveOPCSystemsService(ByVal NetworkNode As String, ByVal CallRefreshConnections As Boolean)
        If NetworkNode = "" Then
            NetworkNode = "localhost"
        End If

        SyncLock colOPCSystems.SyncRoot
            If colOPCSystems.Contains(NetworkNode) = False Then
                Exit Sub
            End If
            Dim objOPCSystems As OPCSystemsInterface.IOPCSystems = colOPCSystems(NetworkNode)
            Try
                objOPCSystems.RemoveClientTagBroadcasts(NetworkNode & InstanceGUID, CallRefreshConnections)
                colOPCSystems.Remove(NetworkNode)
            Catch ex As Exception

            End Try
        End SyncLock

        Try
            SyncLock colPendingOPCSystems.SyncRoot
                colPendingOPCSystems.Remove(NetworkNode)
            End SyncLock
        Catch ex As Exception

        End Try

        Try
            SyncLock colWrappers.SyncRoot
                colWrappers.Remove(NetworkNode)
            End SyncLock
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Starts localGetOPCSystemsServiceAsync for a node, with at most one call in flight per node
    ''' through WaitingForGetOPCSystemsServiceAsync. While a call is running, a new request is not
    ''' started but is remembered in NeedsFullRefresh and NeedsRefreshAllTags. The next non-full
    ''' request then upgrades itself to a full refresh or a refresh of all tags, using all stored
    ''' tags. Nodes without node info are ignored.
    ''' </summary>
    Private Sub GetOPCSystemsServiceAsync(ByVal OriginalNetworkNode As String, ByVal NetworkNode As String, ByVal FullRefresh As Boolean, ByVal SourceTags() As String, ByVal RefreshAllTags As Boolean)

        If colNetworkNodeInfo.Contains(OriginalNetworkNode) Then
            Dim winfo As ClassClientTagsNetworkNodeInfo
            Dim dg As DelGetOPCSystemsServiceAsync
            winfo = colNetworkNodeInfo.Item(OriginalNetworkNode)

            If winfo.WaitingForGetOPCSystemsServiceAsync = False Then
                winfo.WaitingForGetOPCSystemsServiceAsync = True
                dg = New DelGetOPCSystemsServiceAsync(AddressOf localGetOPCSystemsServiceAsync)
                ' A remembered full refresh takes precedence over a remembered refresh-all, and
                ' either one replaces the current request instead of adding to it.
                If FullRefresh = False Then
                    If winfo.NeedsFullRefresh = True Then
                        'ensure that the update is done.
                        winfo.NeedsFullRefresh = False
                        winfo.NeedsRefreshAllTags = False 'this is handled here
                        dg.BeginInvoke(OriginalNetworkNode, NetworkNode, True, winfo.SourceTags, True, AddressOf CallbackGetOPCSystemsServiceAsync, dg)
                        Exit Sub
                    Else
                        If RefreshAllTags = False Then
                            If winfo.NeedsRefreshAllTags = True Then
                                'this request will refresh all tags
                                winfo.NeedsRefreshAllTags = False
                                dg.BeginInvoke(OriginalNetworkNode, NetworkNode, False, winfo.SourceTags, True, AddressOf CallbackGetOPCSystemsServiceAsync, dg)

                                Exit Sub
                            End If
                        End If
                    End If
                End If
                dg.BeginInvoke(OriginalNetworkNode, NetworkNode, FullRefresh, SourceTags, RefreshAllTags, AddressOf CallbackGetOPCSystemsServiceAsync, dg)
            Else
                ' Only full requests set NeedsFullRefresh, while every deferred request sets
                ' NeedsRefreshAllTags. Neither flag starts anything by itself; both wait for the
                ' next call to this method.
                If FullRefresh = True Then
                    winfo.NeedsFullRefresh = True
                End If
                winfo.NeedsRefreshAllTags = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clears the busy flag set by GetOPCSystemsServiceAsync. EndInvoke returns the node-info key,
    ''' which localGetOPCSystemsServiceAsync returns on each of its paths.
    ''' </summary>
    Private Sub CallbackGetOPCSystemsServiceAsync(ByVal ar As IAsyncResult)
        Dim NetworkNode As String
        Try
            Dim acb As DelGetOPCSystemsServiceAsync
            acb = CType(ar.AsyncState, DelGetOPCSystemsServiceAsync)
            NetworkNode = acb.EndInvoke(ar)
        Catch
        End Try
        Try
            If colNetworkNodeInfo.Contains(NetworkNode) Then
                Dim winfo As ClassClientTagsNetworkNodeInfo
                winfo = colNetworkNodeInfo.Item(NetworkNode)
                winfo.WaitingForGetOPCSystemsServiceAsync = False
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Connects to a service or resubscribes with it, running on a delegate thread. With
    ''' FullRefresh False and a stored connection, it resubscribes SourceTags using the call that
    ''' matches the service version, records version, packet rate and connection state on the node
    ''' info, and retimes the timer. With FullRefresh True, or with no stored connection, it creates
    ''' or extends a pending attempt that CheckPendingOPCSystems completes later.
    ''' OriginalNetworkNode keys node info and NetworkNode keys the connection collections.
    ''' </summary>
    Private Function localGetOPCSystemsServiceAsync(ByVal OriginalNetworkNode As String, ByVal NetworkNode As String, ByVal FullRefresh As Boolean, ByVal SourceTags() As String, ByVal RefreshAllTags As Boolean) As String
        Dim objOPCSystems As OPCSystemsInterface.IOPCSystems
        Dim ClientPacketRate As Integer = 100
        Dim NewOPCSystemsConnection As ClassPendingGetOPCSystemsAsyncClientTags
        Dim iWatchDogRate As Integer
        Dim iVer As Integer
        Dim ConnectedNodeInfo As ClassClientTagsNetworkNodeInfo
        Dim ServicesNodeInfo As ClassClientTagsNetworkNodeInfo
        Dim AllSourceTags() As String
        Dim atc(5) As Object
        Dim abC As Byte()
        Dim iFastestRate As Integer

        If FullRefresh = False Then
            If colOPCSystems(NetworkNode) Is Nothing = False Then
                Try
                    'If the connection already exists and FullRefresh is False

                    objOPCSystems = colOPCSystems(NetworkNode)
                    ' Version tiers: 60 and above read the packet rate under one object name and
                    ' 51 to 59 under another, while below 51 it stays 100. 72 and above send the
                    ' six-slot array, compressed from 113. 60 to 71 use the secure call, 34 to 59
                    ' the plain call with watchdog, 17 to 33 the call without watchdog, and below
                    ' 17 the oldest call with no callback object.
                    iVer = objOPCSystems.GetVersion
                    If iVer >= 17 Then
                        If iVer >= 34 Then
                            If iVer >= 51 Then
                                If iVer >= 60 Then
                                    ClientPacketRate = objOPCSystems.GetOPCSystemsObject("cg3Htn2h53Ns84ClientPacketRate")
                                Else
                                    ClientPacketRate = objOPCSystems.GetOPCSystemsObject("ClientPacketRate")
                                End If
                            End If

                            ' Uses the same watchdog formula as WatchDogCheck: before the
                            ' WatchDogRate floor, 150 ms gives 15 and 1500 ms gives 30.
                            If ClientPacketRate < 200 Then
                                iWatchDogRate = ClientPacketRate / 10
                                If iWatchDogRate < 5 Then
                                    iWatchDogRate = 5
                                End If
                            ElseIf ClientPacketRate < 2000 Then
                                iWatchDogRate = ClientPacketRate / 50
                            Else
                                iWatchDogRate = ClientPacketRate / 100
                            End If
                            If iWatchDogRate < WatchDogRate Then
                                iWatchDogRate = WatchDogRate
                            End If
                            If iVer >= 60 Then
                                If iVer >= 72 Then

                                    ' The full tag list comes from node info when present, copied
                                    ' under its lock so a concurrent AddSourceTags cannot change
                                    ' it during the copy. Otherwise the request's own tags are
                                    ' used.
                                    SyncLock colNetworkNodeInfo.SyncRoot
                                        If colNetworkNodeInfo.Contains(OriginalNetworkNode) Then
                                            ServicesNodeInfo = colNetworkNodeInfo(OriginalNetworkNode)
                                            ReDim AllSourceTags(ServicesNodeInfo.SourceTags.GetLength(0) - 1)
                                            ServicesNodeInfo.SourceTags.CopyTo(AllSourceTags, 0)
                                        Else
                                            ReDim AllSourceTags(SourceTags.GetLength(0) - 1)
                                            SourceTags.CopyTo(AllSourceTags, 0)
                                        End If
                                    End SyncLock

                                    atc(0) = 1
                                    atc(1) = NetworkNode & InstanceGUID
                                    atc(2) = SourceTags
                                    atc(3) = AllSourceTags
                                    atc(4) = iWatchDogRate
                                    atc(5) = RefreshAllTags

                                    If iVer >= 113 Then
                                        abC = ClassAppCommandTranslator.ToBinary(atc)
                                        objOPCSystems.SecureSetOPCSystemsObject(CurrentUserName, CurrentEncryptedPassword, "RefreshClientTagDataCompressed", abC)
                                    Else
                                        objOPCSystems.SecureSetOPCSystemsObject(CurrentUserName, CurrentEncryptedPassword, "RefreshClientTagData", atc)
                                    End If
                                Else
                                    objOPCSystems.SecureSyncRefreshSpecificClientTagDataWithWatchDogRate(CurrentUserName, CurrentEncryptedPassword, NetworkNode & InstanceGUID, SourceTags, iWatchDogRate, RefreshAllTags)
                                End If
                            Else
                                objOPCSystems.SyncRefreshSpecificClientTagDataWithWatchDogRate(NetworkNode & InstanceGUID, SourceTags, iWatchDogRate, RefreshAllTags)
                            End If
                        Else
                            objOPCSystems.SyncRefreshSpecificClientTagData(NetworkNode & InstanceGUID, SourceTags)
                        End If
                    Else
                        objOPCSystems.RefreshSpecificClientTagData(NetworkNode & InstanceGUID, SourceTags, Nothing)
                    End If

                    ' LastUpdateDateTime is set 30 s ahead, so a freshly resubscribed node gets
                    ' extra time before the watchdog can call it stale.
                    SyncLock colNetworkNodeInfo.SyncRoot
                        ConnectedNodeInfo = colNetworkNodeInfo(OriginalNetworkNode)
                        If ConnectedNodeInfo Is Nothing = False Then
                            ConnectedNodeInfo.OPCSystemsVersion = iVer
                            ConnectedNodeInfo.LastUpdateDateTime = Now.AddSeconds(30)
                            ConnectedNodeInfo.ClientPacketRate = ClientPacketRate
                            ConnectedNodeInfo.Connected = True
                        End If
                        ' The fastest rate is the smallest ClientPacketRate across all node infos,
                        ' capped at 10000. The timer itself follows the rate of this connection,
                        ' not the fastest one.
                        iFastestRate = 10000
                        For Each ConnectedNodeInfo In colNetworkNodeInfo.Values
                            If iFastestRate > ConnectedNodeInfo.ClientPacketRate Then iFastestRate = ConnectedNodeInfo.ClientPacketRate
                        Next

                        If ClientPacketRate <> m_LastClientPacketRate Then
                            ProcessValuesTimer.Change(ClientPacketRate, ClientPacketRate)
                            m_LastClientPacketRate = ClientPacketRate
                        End If
                        If iFastestRate <> FastestClientPacketRateInUse Then
                            SetFastestClientPacketRateInUse(iFastestRate)
                        End If
                    End SyncLock
                    Return OriginalNetworkNode
                Catch ex As Exception
                    ' On any failure the connection and wrapper are dropped, so the next request
                    ' for this name takes the pending-attempt path and reconnects.
                    Try
                        colOPCSystems.Remove(NetworkNode)
                    Catch
                    End Try
                    'Put here, so don't check again immediately.
                    Try
                        SyncLock colWrappers.SyncRoot
                            colWrappers.Remove(NetworkNode)
                        End SyncLock
                    Catch
                    End Try
                End Try
                Return OriginalNetworkNode
            End If
        Else
            'refreshAll the tags anyway
            iVer = 123
        End If

        'If the connection already exists and FullRefresh is True
        'Or if the connection does not yet exist
        SyncLock colPendingOPCSystems.SyncRoot

            ' Only one attempt runs per name; a later request just adds its tags to the running
            ' attempt.
            If colPendingOPCSystems.Contains(NetworkNode) Then
                'Has been started, just add additional tags
                NewOPCSystemsConnection = colPendingOPCSystems(NetworkNode)
                If NewOPCSystemsConnection Is Nothing = False Then
                    For Each stag As String In SourceTags
                        NewOPCSystemsConnection.AddSourceTag(stag)
                    Next
                End If
                Return OriginalNetworkNode
            End If

            ' When node info exists, the attempt carries every stored tag with RefreshAllTags
            ' True, and the node is marked disconnected until an attempt succeeds.
            Dim FoundServicesNodeinfo As Boolean = False
            SyncLock colNetworkNodeInfo.SyncRoot
                If colNetworkNodeInfo.Contains(OriginalNetworkNode) Then
                    ServicesNodeInfo = colNetworkNodeInfo(OriginalNetworkNode)
                    ServicesNodeInfo.Connected = False
                    ReDim SourceTags(ServicesNodeInfo.SourceTags.GetLength(0) - 1)
                    ServicesNodeInfo.SourceTags.CopyTo(SourceTags, 0)
                    FoundServicesNodeinfo = True
                End If
            End SyncLock
            If FoundServicesNodeinfo = True Then
                NewOPCSystemsConnection = New ClassPendingGetOPCSystemsAsyncClientTags(OriginalNetworkNode, NetworkNode, SourceTags, True)
            Else
                NewOPCSystemsConnection = New ClassPendingGetOPCSystemsAsyncClientTags(OriginalNetworkNode, NetworkNode, SourceTags, RefreshAllTags)
            End If
            Try
                colPendingOPCSystems.Add(NetworkNode, NewOPCSystemsConnection)
            Catch
            End Try
        End SyncLock
        Return OriginalNetworkNode
    End Function

    ''' <summary>
    ''' Promotes finished connection attempts on each housekeeping pass, under the lock on
    ''' colPendingOPCSystems. An attempt is handled when it reports Done or has waited more than
    ''' WatchDogRate*4 passes; with WatchDogRate 10, that is the 41st pass. A successful attempt has
    ''' its connection stored or replaced in colOPCSystems and receives the first subscription for
    ''' its tags. A failed attempt loses any stored connection and wrapper. Handled and null entries
    ''' are removed after the loop, because a Hashtable cannot be changed while it is being
    ''' enumerated.
    ''' </summary>
    Private Sub CheckPendingOPCSystems()
        Dim colTemp As New ArrayList
        Dim ConnectedNodeInfo As ClassClientTagsNetworkNodeInfo
        Dim NewOPCSystemsConnection As IOPCSystems
        Dim NewOPCSystemsConnectionInfo As ClassPendingGetOPCSystemsAsyncClientTags
        Dim wrapper As ClassClientTagsEventHelperOPCControls
        Dim iWatchDogRate As Integer
        Dim ClientPacketRate As Integer = 100
        Dim iVer As Integer
        Dim atc(5) As Object
        Dim abC As Byte()
        Dim iFastestRate As Integer

        SyncLock colPendingOPCSystems.SyncRoot 'called from Timer and session threads. One at a time please.
            For Each dpc As DictionaryEntry In colPendingOPCSystems
                NewOPCSystemsConnectionInfo = dpc.Value
                If NewOPCSystemsConnectionInfo Is Nothing = False Then


                    ' The counter goes up once per housekeeping pass, not once per timer tick.
                    NewOPCSystemsConnectionInfo.NumberOfCountsWaiting += 1

                    If NewOPCSystemsConnectionInfo.Done = True Or NewOPCSystemsConnectionInfo.NumberOfCountsWaiting > WatchDogRate * 4 Then
                        'remove this pending action
                        ConnectedNodeInfo = colNetworkNodeInfo(NewOPCSystemsConnectionInfo.OriginalNetworkNode)
                        If ConnectedNodeInfo Is Nothing = False Then
                            ' Whatever the outcome, the node gets 30 s of grace before the
                            ' watchdog may call it stale again.
                            ConnectedNodeInfo.LastUpdateDateTime = Now.AddSeconds(30)
                        End If
                        If NewOPCSystemsConnectionInfo.Success = True And NewOPCSystemsConnectionInfo.GetOPCSystems Is Nothing = False Then
                            NewOPCSystemsConnection = NewOPCSystemsConnectionInfo.GetOPCSystems
                            ClientPacketRate = 100
                            Try
                                iVer = NewOPCSystemsConnection.GetVersion
                                ' An existing connection under the same name is replaced, which is
                                ' how a FullRefresh reconnect takes effect.
                                SyncLock colOPCSystems.SyncRoot
                                    If colOPCSystems.Item(NewOPCSystemsConnectionInfo.NetworkNode) Is Nothing = False Then
                                        colOPCSystems.Item(NewOPCSystemsConnectionInfo.NetworkNode) = NewOPCSystemsConnectionInfo.GetOPCSystems
                                    Else
                                        colOPCSystems.Add(NewOPCSystemsConnectionInfo.NetworkNode, NewOPCSystemsConnectionInfo.GetOPCSystems)
                                    End If
                                End SyncLock
                                If iVer >= 17 Then
                                    If iVer >= 34 Then
                                        If iVer >= 51 Then
                                            If iVer >= 60 Then
                                                ClientPacketRate = NewOPCSystemsConnection.GetOPCSystemsObject("cg3Htn2h53Ns84ClientPacketRate")
                                            Else
                                                ClientPacketRate = NewOPCSystemsConnection.GetOPCSystemsObject("ClientPacketRate")
                                            End If
                                        End If

                                        If ClientPacketRate < 200 Then
                                            iWatchDogRate = ClientPacketRate / 10
                                            If iWatchDogRate < 5 Then
                                                iWatchDogRate = 5
                                            End If
                                        ElseIf ClientPacketRate < 2000 Then
                                            iWatchDogRate = ClientPacketRate / 50
                                        Else
                                            iWatchDogRate = ClientPacketRate / 100
                                        End If
                                        If iWatchDogRate < WatchDogRate Then
                                            iWatchDogRate = WatchDogRate
                                        End If

                                        If iVer >= 60 Then
                                            If iVer >= 72 Then
                                                atc(0) = 1
                                                atc(1) = NewOPCSystemsConnectionInfo.NetworkNode & InstanceGUID
                                                atc(2) = NewOPCSystemsConnectionInfo.SourceTags
                                                ' From version 113 the full-list slot is left empty
                                                ' and the call uses the object name for the case
                                                ' where the request's tags are the whole list. Older
                                                ' versions receive the same list in both slots.
                                                If iVer >= 113 Then
                                                    atc(3) = Nothing
                                                Else
                                                    atc(3) = NewOPCSystemsConnectionInfo.SourceTags
                                                End If
                                                atc(4) = iWatchDogRate
                                                atc(5) = NewOPCSystemsConnectionInfo.RefreshingAllTags
                                                If iVer >= 113 Then
                                                    abC = ClassAppCommandTranslator.ToBinary(atc)
                                                    NewOPCSystemsConnection.SecureSetOPCSystemsObject(CurrentUserName, CurrentEncryptedPassword, "RefreshClientTagDataAllTagsSameCompressed", abC)
                                                Else
                                                    NewOPCSystemsConnection.SecureSetOPCSystemsObject(CurrentUserName, CurrentEncryptedPassword, "RefreshClientTagData", atc)
                                                End If
                                            Else
                                                NewOPCSystemsConnection.SecureSyncRefreshSpecificClientTagDataWithWatchDogRate(CurrentUserName, CurrentEncryptedPassword, NewOPCSystemsConnectionInfo.NetworkNode & InstanceGUID, NewOPCSystemsConnectionInfo.SourceTags, iWatchDogRate, NewOPCSystemsConnectionInfo.RefreshingAllTags)
                                            End If
                                        Else
                                            NewOPCSystemsConnection.SyncRefreshSpecificClientTagDataWithWatchDogRate(NewOPCSystemsConnectionInfo.NetworkNode & InstanceGUID, NewOPCSystemsConnectionInfo.SourceTags, iWatchDogRate, NewOPCSystemsConnectionInfo.RefreshingAllTags)
                                        End If
                                    Else
                                        NewOPCSystemsConnection.SyncRefreshSpecificClientTagData(NewOPCSystemsConnectionInfo.NetworkNode & InstanceGUID, NewOPCSystemsConnectionInfo.SourceTags)
                                    End If
                                Else
                                    ' Below version 17, a ClassClientTagsEventHelperOPCControls is
                                    ' created with this instance, the name and the subscriber id.
                                    ' It is stored in colWrappers, replacing any older one, and
                                    ' its wrapper member is passed to the subscription call.
                                    wrapper = New ClassClientTagsEventHelperOPCControls(NewOPCSystemsConnection, Me, NewOPCSystemsConnectionInfo.NetworkNode, NewOPCSystemsConnectionInfo.NetworkNode & InstanceGUID)
                                    SyncLock colWrappers.SyncRoot
                                        If colWrappers.Item(NewOPCSystemsConnectionInfo.NetworkNode) Is Nothing = False Then
                                            colWrappers.Item(NewOPCSystemsConnectionInfo.NetworkNode) = wrapper
                                        Else
                                            colWrappers.Add(NewOPCSystemsConnectionInfo.NetworkNode, wrapper)
                                        End If
                                    End SyncLock
                                    NewOPCSystemsConnection.RefreshSpecificClientTagData(NewOPCSystemsConnectionInfo.NetworkNode & InstanceGUID, NewOPCSystemsConnectionInfo.SourceTags, wrapper.wrapper)
                                End If
                                'These relate to the pending GetOPCSystemsServiceAsync
                                If ConnectedNodeInfo Is Nothing = False Then
                                    ConnectedNodeInfo.OPCSystemsVersion = iVer
                                    ConnectedNodeInfo.ClientPacketRate = ClientPacketRate
                                    ConnectedNodeInfo.Connected = True
                                End If
                                ' A name that joined this attempt, all its tags sent with it, is
                                ' connected with it.
                                For Each ConnectedNodeInfo In GetServedNetworkNodes(NewOPCSystemsConnectionInfo.NetworkNode)
                                    ' All returns True for an empty tag list, so a served name
                                    ' with no tags is marked connected as well.
                                    If ConnectedNodeInfo.Connected = False AndAlso ConnectedNodeInfo.SourceTags.All(Function(t) NewOPCSystemsConnectionInfo.SourceTags.Contains(t)) Then
                                        ConnectedNodeInfo.OPCSystemsVersion = iVer
                                        ConnectedNodeInfo.ClientPacketRate = ClientPacketRate
                                        ConnectedNodeInfo.Connected = True
                                    End If
                                Next
                                iFastestRate = 10000
                                For Each ConnectedNodeInfo In colNetworkNodeInfo.Values
                                    If iFastestRate > ConnectedNodeInfo.ClientPacketRate Then iFastestRate = ConnectedNodeInfo.ClientPacketRate
                                Next
                                ' The timer period follows the packet rate of the connection just
                                ' completed.
                                If ClientPacketRate <> m_LastClientPacketRate Then
                                    ProcessValuesTimer.Change(ClientPacketRate, ClientPacketRate)
                                    m_LastClientPacketRate = ClientPacketRate
                                End If
                                If iFastestRate <> FastestClientPacketRateInUse Then
                                    SetFastestClientPacketRateInUse(iFastestRate)
                                End If
                            Catch ex As Exception
                                ' After a failure anywhere in this block, the node stays marked
                                ' disconnected and the entry is still removed. Once its 30 s grace
                                ' has passed, the watchdog starts a new attempt.
                                Try
                                    SyncLock colOPCSystems.SyncRoot
                                        colOPCSystems.Remove(NewOPCSystemsConnectionInfo.NetworkNode)
                                    End SyncLock
                                Catch
                                End Try
                                'Put here, so don't check again immediately.
                                Try
                                    SyncLock colWrappers.SyncRoot
                                        colWrappers.Remove(NewOPCSystemsConnectionInfo.NetworkNode)
                                    End SyncLock
                                Catch
                                End Try
                            End Try
                        Else
                            SyncLock colOPCSystems.SyncRoot
                                If colOPCSystems.Item(NewOPCSystemsConnectionInfo.NetworkNode) Is Nothing = False Then
                                    Try
                                        colOPCSystems.Remove(NewOPCSystemsConnectionInfo.NetworkNode)
                                    Catch ex As Exception

                                    End Try
                                    'GetOPCSystems Failed. Remove wrapper too
                                    Try
                                        SyncLock colWrappers.SyncRoot
                                            colWrappers.Remove(NewOPCSystemsConnectionInfo.NetworkNode)
                                        End SyncLock
                                    Catch
                                    End Try
                                End If
                            End SyncLock
                        End If

                        'Add it to a collection for removal
                        Try
                            colTemp.Add(dpc.Key)
                        Catch ex As Exception

                        End Try
                    End If
                Else
                    colTemp.Add(dpc.Key)
                End If
            Next
            If colTemp.Count > 0 Then
                For Each tempstring As String In colTemp
                    colPendingOPCSystems.Remove(tempstring)
                Next
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Timer callback. The flag makes an overlapping tick return at once instead of running
    ''' alongside the previous one. Every tick polls the nodes and drains the value queue.
    ''' Housekeeping runs on every tenth tick, or on every tick when the period is above 500 ms, so
    ''' it runs about once a second at 100 ms and on each tick at 1000 ms. Refresh requests are
    ''' applied before tag removals, so a tag requested again in the same interval leaves
    ''' m_ItemsToRemove first and stays subscribed.
    ''' </summary>
    Private Sub ProcessValuesMaster(ByVal state As Object)
        'This Sub is called by a timer.
        If m_InProcessValuesMaster = True Then Exit Sub
        m_InProcessValuesMaster = True

        m_ProcessValuesSubCount += 1
        If m_ProcessValuesSubCount >= m_ProcessValuesSubTarget Or m_LastClientPacketRate > 500 Then
            m_ProcessValuesSubCount = 0
            ProcessRefreshClientTagData()
            ProcessNodesToRemove()
            CheckPendingOPCSystems()
            ProcessRemoveClientTagData()
            CheckNeedsRegularRefresh()
            WatchDogCheck(True)
        Else
            WatchDogCheck(False)
        End If
        GetSyncValues()
        ProcessValues()

        m_InProcessValuesMaster = False
    End Sub

    ''' <summary>
    ''' Takes the node out of a "\\node\tag" name, so "\\PC2\Tag1" gives "PC2". A name without the
    ''' leading \\, with no backslash after the node, or with an empty node part such as "\\\Tag1"
    ''' gives "localhost", so the result is never empty.
    ''' </summary>
    Private Function GetNetworkNodeFromTag(ByVal TagName As String) As String
        Dim NodeName As String = TagName

        If NodeName.StartsWith("\\") = True Then
            NodeName = NodeName.Remove(0, 2)
            Dim i As Integer = NodeName.IndexOf("\")
            If i > 0 Then
                NodeName = NodeName.Remove(i)
            Else
                NodeName = "localhost"
            End If
        Else
            NodeName = "localhost"
        End If

        Return NodeName
    End Function

    ''' <summary>
    ''' Counterpart of GetNetworkNodeFromTag: "\\PC2\Tag1" gives "Tag1", and a name without the
    ''' leading \\ is returned unchanged. "\\PC2" with nothing after the node gives an empty string,
    ''' which callers use to skip the tag.
    ''' </summary>
    Private Function GetShortNameFromTag(ByVal TagName As String) As String
        Dim SourceTagName As String = TagName

        If SourceTagName.StartsWith("\\") = True Then
            SourceTagName = SourceTagName.Remove(0, 2)
            Dim i As Integer = SourceTagName.IndexOf("\")
            If i > 0 Then
                SourceTagName = SourceTagName.Remove(0, i + 1)
            Else
                SourceTagName = ""
            End If
        Else
            SourceTagName = TagName
        End If

        Return SourceTagName
    End Function

    ''' <summary>
    ''' Checks the current user name and encrypted password against every connected service at
    ''' version 65 or above, looked up by alias-resolved name. A reply passes only when it is
    ''' non-null, has at least two slots, has "Success" in slot 0 and has a slot 1 that converts to
    ''' True. Each failed test appends its own line, so one node can add several. Returns "Success"
    ''' when no line was added, including when no node qualifies.
    ''' </summary>
    Friend Function CheckAllServicesForValidUser() As String
        Dim NetworkNodeAlias As String
        Dim winfo As ClassClientTagsNetworkNodeInfo
        Dim objOPCSystems As IOPCSystems
        Dim ErrorString As String = ""
        Dim result() As Object
        ' Both collections stay locked for the whole loop, node info first, so neither can change
        ' while the services are queried.
        SyncLock colNetworkNodeInfo.SyncRoot
            SyncLock colOPCSystems.SyncRoot
                For Each de As DictionaryEntry In colNetworkNodeInfo
                    winfo = de.Value
                    If winfo.OPCSystemsVersion >= 65 Then
                        NetworkNodeAlias = GetNetworkNodeAlias(winfo.NetworkNode)
                        If NetworkNodeAlias = "" Then
                            NetworkNodeAlias = winfo.NetworkNode
                        End If
                        If colOPCSystems.Contains(NetworkNodeAlias) Then
                            Try
                                objOPCSystems = colOPCSystems(NetworkNodeAlias)
                                result = objOPCSystems.SecureGetOPCSystemsObject(CurrentUserName, CurrentEncryptedPassword, "ceKngw3H85At4")
                                Try
                                    If result Is Nothing = True Then
                                        ErrorString += "Unable to verify User and Password for " & NetworkNodeAlias & ControlChars.CrLf
                                    End If
                                    If result.GetLength(0) < 2 Then
                                        ErrorString += "Unable to verify User and Password for " & NetworkNodeAlias & ControlChars.CrLf
                                    End If
                                    If result(0) <> "Success" Then
                                        ErrorString += "Unable to verify User and Password for " & NetworkNodeAlias & ControlChars.CrLf
                                    End If
                                    If CBool(result(1)) = False Then
                                        ErrorString += "User or password not found in " & NetworkNodeAlias & ControlChars.CrLf
                                    End If
                                Catch
                                    ErrorString += "Unable to verify User and Password for " & NetworkNodeAlias & ControlChars.CrLf
                                End Try
                            Catch ex As Exception
                                ErrorString += "Unable to verify User and Password for " & NetworkNodeAlias & ControlChars.CrLf
                            End Try
                        End If
                    End If
                Next
            End SyncLock
        End SyncLock
        If ErrorString = "" Then
            CheckAllServicesForValidUser = "Success"
        Else
            CheckAllServicesForValidUser = ErrorString
        End If
    End Function

End Class
