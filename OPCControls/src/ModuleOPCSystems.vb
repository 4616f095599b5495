' Connects on-screen controls to a remote OPC Systems service. Controls register tag paths and
' callbacks here, a thread-pool timer works through the queued requests, and one remoting proxy is
' reused for each network node. Each timer tick runs AddClientTags, then WriteValues under
' m_OPCSystemsLock, then ProcessValues, so new and refreshed subscriptions are requested before
' queued writes go out and before incoming values are handed on. Values arrive through the
' m_ClientTags ValuesChanged event into m_DataQueue. They leave as flat arrays of four items per
' tag to data-control delegates, and as UpdateValue calls on ClassTagClientValue entries. Every
' caller of GetOPCSystemsService holds m_OPCSystemsLock, because that function replaces the shared
' proxy and version whenever the target node changes.
Imports OPCSystemsInterface

Module ModuleOPCSystems

#Region "Security"
    ''' <summary>
    ''' Name used for secure service calls when a write carries no credentials of its own. UserLogIn
    ''' sets it and LogOffDialog empties it.
    ''' </summary>
    Friend CurrentUserName As String = ""
    ''' <summary>
    ''' Holds the EncryptData result for the logged-in password, never the typed text. It is paired
    ''' with CurrentUserName for secure calls and is empty when nobody is logged in.
    ''' </summary>
    Friend CurrentEncryptedPassword As String = ""
#End Region

#Region "Club Client"
    ''' <summary>
    ''' Maps each data-control GUID to a Hashtable whose keys and values are both the full tag paths
    ''' that control asked for. It is consulted to decide whether another data control already holds
    ''' a path before that path is added to or dropped from the service.
    ''' </summary>
    Private m_ListOfDataComponents As New Hashtable
    ''' <summary>
    ''' Callback signature for data controls. ValuesArray is flat, with four slots per tag in the
    ''' order name, value, quality, timestamp, so a batch of 3 tags has 12 elements.
    ''' ClientPacketRate receives FastestClientPacketRateInUse.
    ''' </summary>
    Public Delegate Sub DelegateDataControlUpdateValues(ByVal ClientPacketRate As Integer, ByVal ValuesArray() As Object)
#End Region

#Region "Master Object"
    ''' <summary>
    ''' Single remoting proxy, pointing at whichever node was contacted last. GetOPCSystemsService
    ''' replaces it when the node changes, so it is only touched while m_OPCSystemsLock is held.
    ''' </summary>
    Private mOPCSystems As IOPCSystems
    ''' <summary>
    ''' Guards mOPCSystems, m_OPCSystemsVersion and m_lastusedNetworkNode against the timer thread
    ''' and the callers of the synchronous write and OPC-items functions.
    ''' </summary>
    Private m_OPCSystemsLock As New Object
#End Region

#Region "Write Values Queue"
    ''' <summary>
    ''' FIFO of ClassWriteTagsWithEvent requests. The WriteTags overloads fill it and WriteValues
    ''' empties it in one piece on each tick, so these writes are sent later and their errors never
    ''' reach the caller.
    ''' </summary>
    Private writeTagsWithEventQueue As New Queue
#End Region

#Region "OPC Receive Values Queueing"
    ''' <summary>
    ''' Maps each full tag path to a ClassTagClientValue. The entry is built from the first control
    ''' GUID and delegate for that path, and later controls are added to the same entry.
    ''' </summary>
    Friend colTagClientValues As New Hashtable
    ''' <summary>
    ''' Watchdog list mapping full tag path to the time it was requested. An entry leaves when a
    ''' value for the tag arrives in ProcessValues, or after WatchDogRate seconds in AddClientTags,
    ''' where a bad-quality value is sent instead.
    ''' </summary>
    Private colAddedTagsWithoutUpdate As New Hashtable
#End Region

#Region "Network Node Aliases"
    ''' <summary>
    ''' Keys are original node names in upper case, so lookups ignore case. Values keep both the
    ''' original and the revised node.
    ''' </summary>
    Private colNetworkNodeAlias As New Hashtable
#End Region

#Region "List of Add/Removed Components"
    ''' <summary>
    ''' Maps control GUID to its DelegateDataControlUpdateValues callback. Every incoming value
    ''' batch and every watchdog timeout is sent to all entries here.
    ''' </summary>
    Private colDataComponents As New Hashtable
#End Region

#Region "Client Tag"
    ''' <summary>
    ''' Declared WithEvents so m_ClientTags_ValuesChanged receives incoming values. It is also the
    ''' target of the RefreshClientTagData and RemoveClientTagData requests.
    ''' </summary>
    Private WithEvents m_ClientTags As New ClassOPCControlsClientTags
#End Region

#Region "Lists of Tags to add and Refresh"
    ''' <summary>
    ''' Pending path sets, keyed and valued by path, so a path queued twice is sent once.
    ''' AddClientTags copies and clears both on each tick.
    ''' </summary>
    Private m_TagsToAdd As New Hashtable
    Private m_TagsToRefresh As New Hashtable
#End Region

#Region "Reads from queue and calls for clients to update values"
    ''' <summary>
    ''' Re-entry flag for ProcessValuesMaster. Timer callbacks run on pool threads, so without it a
    ''' slow tick could overlap the next one.
    ''' </summary>
    Private m_InProcessValuesMaster As Boolean
    ''' <summary>
    ''' Starts at module initialisation with a 100 ms due time and period, matching the initial
    ''' FastestClientPacketRateInUse. SetFastestClientPacketRateInUse changes both values.
    ''' </summary>
    Private ProcessValuesTimer As New Threading.Timer(AddressOf ProcessValuesMaster, Nothing, 100, 100)
    ''' <summary>
    ''' Receives the raw Object() batches raised by m_ClientTags until ProcessValues drains them.
    ''' </summary>
    Private m_DataQueue As New Queue
    ''' <summary>
    ''' Retunes the timer to the new rate in milliseconds and records it. Passing the rate already
    ''' in use leaves the timer alone. For example, 250 makes the next tick fire after 250 ms and
    ''' then every 250 ms.
    ''' </summary>
    Friend Sub SetFastestClientPacketRateInUse(ByVal NewClientPacketRate As Integer)
        If Not FastestClientPacketRateInUse = NewClientPacketRate Then
            ProcessValuesTimer.Change(NewClientPacketRate, NewClientPacketRate)
            FastestClientPacketRateInUse = NewClientPacketRate
        End If
    End Sub
#End Region

#Region "Client Tag Events"
    Public Delegate Sub DelegateControlUpdateValues(ByVal FullTagPath As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
#End Region

    ''' <summary>
    ''' Watchdog timeout in seconds. AddClientTags adds it to each entry's request time to decide
    ''' when a tag has timed out.
    ''' </summary>
    Private m_WatchDogRate As Integer = 5
    Public Property WatchDogRate() As Integer
        Get
            Return m_WatchDogRate
        End Get
        Set(ByVal value As Integer)
            ' Floor of 5 seconds: assigning 2 stores 5, while assigning 10 stores 10.
            If value < 5 Then value = 5
            m_WatchDogRate = value
        End Set
    End Property

    ''' <summary>
    ''' Records or clears an alias so that tags naming Original are served through Revised. Empty
    ''' names mean localhost, and matching ignores case because the keys are upper case. Equal names
    ''' clear the alias: ('Plant1','PLANT1') deletes any Plant1 entry. Different names replace any
    ''' existing entry. In both cases m_ClientTags is asked to refresh the tag data for Original.
    ''' </summary>
    Friend Sub AddNetworkNodeAlias(ByVal Original As String, ByVal Revised As String)
        If Original = "" Then Original = "localhost"
        If Revised = "" Then Revised = "localhost"
        SyncLock colNetworkNodeAlias.SyncRoot
            ' Equal names mean no alias. The old revised node is withdrawn from m_ClientTags
            ' before the entry is dropped.
            If Original.ToUpper = Revised.ToUpper Then
                If colNetworkNodeAlias.Contains(Original.ToUpper) Then
                    Dim AliasItem As ClassNetworkNodeAlias = CType(colNetworkNodeAlias.Item(Original.ToUpper), ClassNetworkNodeAlias)
                    m_ClientTags.RemoveNetworkNodeAlias(AliasItem.RevisedNetworkNode)
                    colNetworkNodeAlias.Remove(Original.ToUpper)
                    'refresh all tags for original network node
                    m_ClientTags.RefreshClientTagDataForAlias(Original)
                End If
            Else
                ' Removing first and then adding replaces an existing alias, because Hashtable.Add
                ' throws on a duplicate key.
                If colNetworkNodeAlias.Contains(Original.ToUpper) Then colNetworkNodeAlias.Remove(Original.ToUpper)
                colNetworkNodeAlias.Add(Original.ToUpper, New ClassNetworkNodeAlias(Original, Revised))
                m_ClientTags.RefreshClientTagDataForAlias(Original)
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Returns the revised node for Original, matched without regard to case, or an empty string
    ''' when there is no alias. The write routines then fall back to Original itself.
    ''' </summary>
    Friend Function GetNetworkNodeAlias(ByVal Original As String) As String
        SyncLock colNetworkNodeAlias.SyncRoot
            If colNetworkNodeAlias.Contains(Original.ToUpper) Then
                Dim AliasItem As ClassNetworkNodeAlias = CType(colNetworkNodeAlias.Item(Original.ToUpper), ClassNetworkNodeAlias)
                Return AliasItem.RevisedNetworkNode
            Else
                Return ""
            End If
        End SyncLock
    End Function
    ''' <summary>
    ''' Reverse lookup that collects the original node names whose alias points at Revised. Stored
    ''' revised names are upper-cased before the comparison, while Revised is compared exactly as
    ''' passed. With no aliases or no match the result is an empty array, not Nothing.
    ''' </summary>
    Friend Function GetOriginalNetworkNodes(ByVal Revised As String) As String()
        ' Upper bound -1 makes a zero-length array, which is returned in both no-result cases.
        Dim ReturnArray(-1) As String
        Dim netnodes As New ArrayList
        SyncLock colNetworkNodeAlias.SyncRoot
            If colNetworkNodeAlias.Count < 1 Then Return ReturnArray
        End SyncLock

        SyncLock colNetworkNodeAlias.SyncRoot
            Dim de As DictionaryEntry
            Dim nn As ClassNetworkNodeAlias
            Dim en As IDictionaryEnumerator = colNetworkNodeAlias.GetEnumerator
            Do While en.MoveNext
                de = CType(en.Current, DictionaryEntry)
                nn = CType(de.Value, ClassNetworkNodeAlias)
                If nn.RevisedNetworkNode.ToUpper = Revised Then
                    netnodes.Add(nn.OriginalNetworkNode)
                End If
            Loop
        End SyncLock
        If netnodes.Count > 0 Then
            Return CType(netnodes.ToArray(GetType(String)), String())
        Else
            Return ReturnArray
        End If
    End Function

#Region "Current Instance"
    ''' <summary>
    ''' Empty until CreateNewGUID fills it; after that it keeps the same value for the life of the
    ''' module.
    ''' </summary>
    Public InstanceGUID As String
    Public ProcessCount As Integer

    ''' <summary>
    ''' Creates the instance GUID on the first call and returns the same string on every later call.
    ''' </summary>
    Public Function GetInstanceGUID() As String
        If InstanceGUID = "" Then CreateNewGUID()
        Return InstanceGUID
    End Function
    ''' <summary>
    ''' Builds a GUID from 16 bytes from a cryptographic random generator. The guard keeps an
    ''' existing value, so a second call changes nothing.
    ''' </summary>
    Friend Sub CreateNewGUID()
        If InstanceGUID = "" Then
            Dim g As Guid
            Dim bytes As Byte() = New Byte(15) {}
            Dim rng As New System.Security.Cryptography.RNGCryptoServiceProvider
            rng.GetBytes(bytes)
            rng.Dispose()
            g = New Guid(bytes)
            InstanceGUID = g.ToString
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Registers a value control for each path. A path seen for the first time gets a new
    ''' ClassTagClientValue and is queued for adding. A path already tracked gains this GUID and
    ''' delegate and is queued for refresh, so its current value is requested again on the next
    ''' tick. Locks are taken in the order colTagClientValues, m_TagsToAdd, m_TagsToRefresh.
    ''' </summary>
    Friend Sub AddControlGUID(ByVal FullParameterPaths() As String, ByVal ControlGUID As String, ByRef ControlDelegate As [Delegate])
        Dim fp As String
        SyncLock colTagClientValues.SyncRoot
            Dim ctcv As ClassTagClientValue
            SyncLock m_TagsToAdd.SyncRoot
                SyncLock m_TagsToRefresh.SyncRoot
                    For Each fp In FullParameterPaths
                        If Not colTagClientValues.Contains(fp) Then
                            ctcv = New ClassTagClientValue(fp, ControlGUID, ControlDelegate)
                            colTagClientValues.Add(fp, ctcv)
                            If Not m_TagsToAdd.Contains(fp) Then m_TagsToAdd.Add(fp, fp)
                        Else
                            ctcv = CType(colTagClientValues.Item(fp), ClassTagClientValue)
                            ctcv.AddControlGUID(ControlGUID, ControlDelegate)
                            If Not m_TagsToRefresh.Contains(fp) Then m_TagsToRefresh.Add(fp, fp)
                        End If
                    Next
                End SyncLock
            End SyncLock
        End SyncLock
    End Sub

    ''' <summary>
    ''' Registers or re-registers a data control. A new delegate replaces any earlier one for the
    ''' same GUID, and the existing path set is reused and extended, so two calls with different
    ''' paths accumulate both sets. A path already held by any data control, this one included, is
    ''' queued for refresh; any other path is queued for adding. Only m_ListOfDataComponents decides
    ''' this, not colTagClientValues.
    ''' </summary>
    Friend Sub AddDataControlGUID(ByVal FullParameterPaths() As String, ByVal ControlGUID As String, ByRef ControlDelegate As [Delegate])
        SyncLock colDataComponents.SyncRoot
            If colDataComponents.Contains(ControlGUID) Then
                colDataComponents.Item(ControlGUID) = ControlDelegate
            Else
                colDataComponents.Add(ControlGUID, ControlDelegate)
            End If
        End SyncLock
        ' Lock order here is colDataComponents (released first), then m_ListOfDataComponents,
        ' m_TagsToAdd and m_TagsToRefresh.
        SyncLock m_ListOfDataComponents.SyncRoot
            Dim GUIDTags As Hashtable
            If m_ListOfDataComponents.Contains(ControlGUID) Then
                GUIDTags = CType(m_ListOfDataComponents.Item(ControlGUID), Hashtable)
            Else
                GUIDTags = New Hashtable
            End If
            SyncLock m_TagsToAdd.SyncRoot
                SyncLock m_TagsToRefresh.SyncRoot
                    Dim fp As String
                    Dim GUIDEnumerator As Collections.IEnumerator
                    Dim ht As Hashtable
                    Dim iscontained As Boolean
                    For Each fp In FullParameterPaths
                        'first check that tag is not added already
                        iscontained = False
                        ' Exit Try ends the scan at the first data control that holds the path.
                        ' Finally still runs and disposes the enumerator if it implements
                        ' IDisposable.
                        Try
                            GUIDEnumerator = m_ListOfDataComponents.Values.GetEnumerator
                            Do While GUIDEnumerator.MoveNext
                                ht = CType(GUIDEnumerator.Current, Hashtable)
                                If ht.Contains(fp) Then
                                    iscontained = True
                                    Exit Try
                                End If
                            Loop
                        Finally
                            If TypeOf GUIDEnumerator Is IDisposable Then
                                TryCast(GUIDEnumerator, IDisposable).Dispose()
                            End If
                        End Try
                        If iscontained Then
                            'refresh tag cache
                            If Not m_TagsToRefresh.Contains(fp) Then m_TagsToRefresh.Add(fp, fp)
                        Else
                            'add tag
                            If Not m_TagsToAdd.Contains(fp) Then m_TagsToAdd.Add(fp, fp)
                        End If
                        ' The set is changed in place, so for a known GUID the stored Hashtable
                        ' already holds the new paths; only a new GUID needs adding below.
                        If Not GUIDTags.Contains(fp) Then GUIDTags.Add(fp, fp)
                    Next
                    If Not m_ListOfDataComponents.Contains(ControlGUID) Then
                        m_ListOfDataComponents.Add(ControlGUID, GUIDTags)
                    End If
                End SyncLock
            End SyncLock
        End SyncLock
    End Sub

    ''' <summary>
    ''' Queues a path for refresh on the next tick. A path already pending is not added a second
    ''' time.
    ''' </summary>
    Friend Sub AddRefreshTag(ByVal Tag As String)
        SyncLock m_TagsToRefresh.SyncRoot
            If Not m_TagsToRefresh.Contains(Tag) Then
                m_TagsToRefresh.Add(Tag, Tag)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Queues a plain write with no timestamps and no event data. When WriteUserName and
    ''' WritePassword are both empty, WriteValues sends the write with the logged-in credentials.
    ''' </summary>
    Friend Sub WriteTags(ByVal Tags() As String, ByVal Values() As Object, Optional ByVal WriteUserName As String = "", Optional ByVal WritePassword As String = "")
        SyncLock writeTagsWithEventQueue.SyncRoot
            writeTagsWithEventQueue.Enqueue(New ClassWriteTagsWithEvent(Tags, Values, False, Nothing, False, Nothing, Nothing, Nothing, WriteUserName, WritePassword))
        End SyncLock
    End Sub
    ''' <summary>
    ''' Queues a write that carries its own timestamps. TimeStamps is read by index alongside Tags,
    ''' so it needs at least as many entries.
    ''' </summary>
    Friend Sub WriteTags(ByVal Tags() As String, ByVal Values() As Object, ByVal TimeStamps() As DateTime, Optional ByVal WriteUserName As String = "", Optional ByVal WritePassword As String = "")
        SyncLock writeTagsWithEventQueue.SyncRoot
            writeTagsWithEventQueue.Enqueue(New ClassWriteTagsWithEvent(Tags, Values, True, TimeStamps, False, Nothing, Nothing, Nothing, WriteUserName, WritePassword))
        End SyncLock
    End Sub
    ''' <summary>
    ''' General form. When IncludeEvenData is set, WriteValues treats the request as an event write
    ''' even if IncludeTimeStamps is also set, and it reads the event arrays by index alongside
    ''' Tags.
    ''' </summary>
    Friend Sub WriteTags(ByVal Tags() As String, ByVal Values() As Object, ByVal IncludeTimeStamps As Boolean, ByVal TimeStamps() As DateTime, ByVal IncludeEvenData As Boolean, ByVal EventDescription() As String, ByVal EventPriority() As Integer, ByVal EventGroup() As String, Optional ByVal WriteUserName As String = "", Optional ByVal WritePassword As String = "")
        SyncLock writeTagsWithEventQueue.SyncRoot
            writeTagsWithEventQueue.Enqueue(New ClassWriteTagsWithEvent(Tags, Values, IncludeTimeStamps, TimeStamps, IncludeEvenData, EventDescription, EventPriority, EventGroup, WriteUserName, WritePassword))
        End SyncLock
    End Sub

    ''' <summary>
    ''' Detaches a value control from every path. Paths whose ClassTagClientValue returns True from
    ''' RemoveControlGUID are collected during enumeration and removed afterwards, because a
    ''' Hashtable cannot be changed while it is being enumerated. The service is then asked to drop
    ''' them, outside the lock. m_ListOfDataComponents is not consulted here.
    ''' </summary>
    Friend Sub RemoveControlGUID(ByVal ControlGUID As String)
        Dim RemovalList As New ArrayList
        SyncLock colTagClientValues.SyncRoot
            Dim de As DictionaryEntry
            Dim TagClientValue As ClassTagClientValue
            Dim _DicEnumerator As IDictionaryEnumerator = colTagClientValues.GetEnumerator
            Dim fp As String
            Do While _DicEnumerator.MoveNext
                de = CType(_DicEnumerator.Current, DictionaryEntry)
                TagClientValue = CType(de.Value, ClassTagClientValue)
                If Not TagClientValue Is Nothing Then
                    If TagClientValue.RemoveControlGUID(ControlGUID) Then
                        'true means that tag client value is ready to be removed
                        RemovalList.Add(de.Key)
                    End If
                End If
            Loop
            'now remove all from collection that are ready to be removed
            For Each fp In RemovalList
                ' A failed removal is ignored so the remaining keys are still processed.
                Try
                    colTagClientValues.Remove(fp)
                Catch ex As Exception
                End Try
            Next
        End SyncLock
        'notify OPC Systems Service that tags can be removed from reading if list is available
        If RemovalList.Count > 0 Then
            m_ClientTags.RemoveClientTagData(CType(RemovalList.ToArray(GetType(String)), String()))
        End If
    End Sub
    ''' <summary>
    ''' A path is dropped from the server only when no other data control and no entry in
    ''' colTagClientValues still uses it. Unknown GUIDs return at once. StillUsedPaths may list a path
    ''' more than once; the Contains check below absorbs that.
    ''' </summary>
    Friend Sub RemoveDataControlGUID(ByVal ControlGUID As String)
        ' The callback is dropped first, so later batches and timeouts no longer reach this
        ' control while its paths are being sorted.
        SyncLock colDataComponents.SyncRoot
            If colDataComponents.Contains(ControlGUID) Then
                colDataComponents.Remove(ControlGUID)
            End If
        End SyncLock
        Dim StillUsedPaths As New ArrayList
        Dim GUIDTags As Hashtable
        Dim fp As String
        SyncLock m_ListOfDataComponents.SyncRoot
            'first Remove GUIDs client
            If m_ListOfDataComponents.Contains(ControlGUID) Then
                GUIDTags = CType(m_ListOfDataComponents.Item(ControlGUID), Hashtable)
                m_ListOfDataComponents.Remove(ControlGUID)
            End If
            ' Exit Sub inside SyncLock still releases the lock. GUIDTags stays Nothing when the
            ' GUID was never registered.
            If GUIDTags Is Nothing Then Exit Sub
            'second look to see which tags are duplicated
            Dim ht As Hashtable
            ' This control's entry is already gone, so the scan only finds other data controls.
            For Each ht In m_ListOfDataComponents.Values
                For Each fp In GUIDTags.Values
                    If ht.Contains(fp) Then
                        StillUsedPaths.Add(fp)
                    End If
                Next
            Next
        End SyncLock
        'Third remove from TagClientValues
        SyncLock colTagClientValues.SyncRoot
            For Each fp In GUIDTags.Values
                If colTagClientValues.Contains(fp) Then
                    StillUsedPaths.Add(fp)
                End If
            Next
        End SyncLock
        ' GUIDTags was detached from m_ListOfDataComponents above, so trimming it affects no other
        ' control.
        For Each fp In StillUsedPaths
            If GUIDTags.Contains(fp) Then GUIDTags.Remove(fp)
        Next
        'fourth remove all data that is left in array and remove tags 
        If GUIDTags.Count > 0 Then
            Dim TagArray As New ArrayList
            For Each fp In GUIDTags.Keys
                TagArray.Add(fp)
            Next
            m_ClientTags.RemoveClientTagData(CType(TagArray.ToArray(GetType(String)), String()))
        End If
    End Sub

    ''' <summary>
    ''' Withdraws some paths from one data control without unregistering it. Only paths this control
    ''' actually holds are considered. A path listed twice is handled once, because on the second
    ''' pass Contains is already False. Each withdrawn path is dropped from the service unless
    ''' another data control or a value control still uses it. Nothing, or an unknown GUID, changes
    ''' nothing.
    ''' </summary>
    Friend Sub RemoveDataControlTags(ByVal ControlGUID As String, ByVal listOfTagsToRemove() As String)
        If listOfTagsToRemove Is Nothing Then Exit Sub
        Dim fp As String
        Dim GUIDTagsToRemove As New Hashtable
        Dim GUIDTags As Hashtable
        Dim StillUsedPaths As New ArrayList
        SyncLock m_ListOfDataComponents.SyncRoot
            'first see if tag is contained under this GUID
            If m_ListOfDataComponents.Contains(ControlGUID) Then
                GUIDTags = CType(m_ListOfDataComponents.Item(ControlGUID), Hashtable)
                For Each fp In listOfTagsToRemove
                    If GUIDTags.Contains(fp) Then
                        GUIDTags.Remove(fp)
                        GUIDTagsToRemove.Add(fp, fp)
                    End If
                Next
            End If
            ' This exit also covers an unknown GUID, since nothing was collected. The lock is
            ' released on the way out.
            If GUIDTagsToRemove.Count < 1 Then Exit Sub
            'second look to see which tagsToBeRemoved are duplicated
            Dim ht As Hashtable
            ' The paths were already removed from this control's set, so any match here belongs to
            ' another data control.
            For Each ht In m_ListOfDataComponents.Values
                For Each fp In GUIDTagsToRemove.Values
                    If ht.Contains(fp) Then
                        StillUsedPaths.Add(fp)
                    End If
                Next
            Next
        End SyncLock
        'again check if tag is duplicated in this GUID
        SyncLock colTagClientValues.SyncRoot
            For Each fp In GUIDTagsToRemove.Values
                If colTagClientValues.Contains(fp) Then
                    StillUsedPaths.Add(fp)
                End If
            Next
        End SyncLock
        For Each fp In StillUsedPaths
            If GUIDTagsToRemove.Contains(fp) Then GUIDTagsToRemove.Remove(fp)
        Next
        'fourth remove all data that is left in array and remove tags 
        If GUIDTagsToRemove.Count > 0 Then
            Dim TagArray As New ArrayList
            For Each fp In GUIDTagsToRemove.Keys
                TagArray.Add(fp)
            Next
            m_ClientTags.RemoveClientTagData(CType(TagArray.ToArray(GetType(String)), String()))
        End If
    End Sub

#Region "Process Values"
    ''' <summary>
    ''' First step of each tick. It drains both pending sets, stamps each path in the watchdog list,
    ''' and asks m_ClientTags for current values of their union in a single call. It then times out
    ''' watchdog entries older than m_WatchDogRate seconds. Each timed-out path is sent to every
    ''' data control as a bad-quality value, and its ClassTagClientValue is given its own stored
    ''' value again.
    ''' </summary>
    Private Sub AddClientTags()
        Dim len As Integer 'Length of array (Integer)
        Dim fp As String 'OPC VALIDATED FULL TAG PATH
        Dim i As Integer 'FOR / NEXT INDEX COUNTER
        Dim temptime As DateTime
        Dim ReadTagsAsColl As New Hashtable
        Dim count As Integer = 0
        'get list of tags to add
        Dim SendAddTags() As String = {}
        SyncLock m_TagsToAdd.SyncRoot
            If m_TagsToAdd.Count > 0 Then
                ' Copying and clearing under the lock hands this batch to the current tick. Paths
                ' queued by other threads after this point wait for the next tick.
                ReDim SendAddTags(m_TagsToAdd.Count - 1)
                m_TagsToAdd.Keys.CopyTo(SendAddTags, 0)
                m_TagsToAdd.Clear()
            End If
        End SyncLock
        len = SendAddTags.GetLength(0)
        If len > 0 Then
            SyncLock colAddedTagsWithoutUpdate.SyncRoot
                For i = 0 To len - 1
                    fp = SendAddTags(i)
                    If Not fp = "" Then
                        If colAddedTagsWithoutUpdate.Contains(fp) Then
                            Try
                                ' An existing stamp keeps its older time, so repeated requests do
                                ' not postpone the timeout. The stamp is reset to Now only when it
                                ' lies in the future, for example after the system clock moved
                                ' backwards.
                                temptime = CType(colAddedTagsWithoutUpdate.Item(fp), Date)
                                If temptime > Now Then colAddedTagsWithoutUpdate.Item(fp) = Now
                            Catch ex As Exception
                            End Try
                        Else
                            colAddedTagsWithoutUpdate.Add(fp, Now)
                        End If
                        'add tags to get current values for
                        Try
                            ' ReadTagsAsColl removes duplicates, so a path in both the add set and
                            ' the refresh set is requested only once.
                            If Not ReadTagsAsColl.Contains(fp) Then ReadTagsAsColl.Add(fp, fp)
                        Catch ex As Exception
                        End Try
                    End If
                Next
            End SyncLock
        End If
        'get list of tags to refresh
        Dim SendRefreshTags() As String = {}
        SyncLock m_TagsToRefresh.SyncRoot
            If m_TagsToRefresh.Count > 0 Then
                ReDim SendRefreshTags(m_TagsToRefresh.Count - 1)
                m_TagsToRefresh.Keys.CopyTo(SendRefreshTags, 0)
                m_TagsToRefresh.Clear()
            End If
        End SyncLock
        If SendRefreshTags.GetLength(0) > 0 Then
            SyncLock colAddedTagsWithoutUpdate.SyncRoot
                For Each fp In SendRefreshTags
                    If colAddedTagsWithoutUpdate.Contains(fp) Then
                        Try
                            temptime = CType(colAddedTagsWithoutUpdate.Item(fp), Date)
                            If temptime > Now Then colAddedTagsWithoutUpdate.Item(fp) = Now
                        Catch ex As Exception
                        End Try
                    Else
                        colAddedTagsWithoutUpdate.Add(fp, Now)
                    End If
                    'add tags to get current values for
                    If Not ReadTagsAsColl.Contains(fp) Then ReadTagsAsColl.Add(fp, fp)
                Next
            End SyncLock
        End If

        If ReadTagsAsColl.Count > 0 Then
            Dim ReadTagsAsArray(ReadTagsAsColl.Count - 1) As String
            ReadTagsAsColl.Keys.CopyTo(ReadTagsAsArray, 0)
            ' A single call covers both added and refreshed paths.
            m_ClientTags.RefreshClientTagData(ReadTagsAsArray, False)
        End If

        'now process any tags that need to be immediately updated as bad without timeout
        Dim NewValues As New Queue
        SyncLock colAddedTagsWithoutUpdate.SyncRoot
            If colAddedTagsWithoutUpdate.Count > 0 Then
                Dim de As DictionaryEntry
                Dim RemoveList As New ArrayList
                Dim _DicEnumerator As IDictionaryEnumerator = colAddedTagsWithoutUpdate.GetEnumerator
                Dim td As Date
                Do While _DicEnumerator.MoveNext
                    de = CType(_DicEnumerator.Current, DictionaryEntry)
                    td = CType(de.Value, Date)
                    ' Example with the default 5 seconds: a path stamped at 10:00:00 times out on
                    ' the first tick after 10:00:05, while a tick at 10:00:04.9 leaves it in
                    ' place.
                    If td.AddSeconds(m_WatchDogRate) < Now Then
                        fp = CType(de.Key, String)
                        ' A Nothing value with quality False, timestamped Now, marks the tag bad
                        ' for data controls.
                        NewValues.Enqueue(New ClassReceivedTagOPCControls(fp, Nothing, False, Now))
                        SyncLock colTagClientValues.SyncRoot
                            If colTagClientValues.Contains(fp) Then
                                Dim ctcv As ClassTagClientValue = CType(colTagClientValues.Item(fp), ClassTagClientValue)
                                ' The entry receives its own stored value, quality and timestamp;
                                ' no new data from the service is involved.
                                ctcv.UpdateValue(ctcv.Value, ctcv.Quality, ctcv.TimeStamp)
                            End If
                        End SyncLock
                        ' Timed-out paths leave the watchdog list, so each request is reported as
                        ' timed out at most once rather than on every tick.
                        RemoveList.Add(fp)
                    End If
                    'call upon items to updated as Timeout
                Loop
                Dim cnt As Integer = RemoveList.Count
                For ix As Integer = 0 To cnt - 1
                    colAddedTagsWithoutUpdate.Remove(RemoveList.Item(ix))
                Next
            End If
        End SyncLock

        'send NewValues to control
        If NewValues.Count > 0 Then
            Dim itemcnt As Integer = NewValues.Count
            ' Four slots per tag, as DelegateDataControlUpdateValues expects. For example, 2
            ' timed-out tags fill indices 0 to 7, with the second tag at 4 to 7.
            Dim ValuesArray(itemcnt * 4 - 1) As Object
            Dim CRVO As ClassReceivedTagOPCControls
            For i = 0 To itemcnt - 1
                CRVO = CType(NewValues.Dequeue, ClassReceivedTagOPCControls)
                ValuesArray(i * 4) = CRVO.Name
                ValuesArray(i * 4 + 1) = CRVO.Value
                ValuesArray(i * 4 + 2) = CRVO.Quality
                ValuesArray(i * 4 + 3) = CRVO.TimeStamp
            Next
            SyncLock colDataComponents.SyncRoot
                Dim DataComponentCount As Integer = colDataComponents.Count
                If DataComponentCount > 0 Then
                    Dim NewDelegate As DelegateDataControlUpdateValues
                    Dim de As DictionaryEntry
                    Dim _DicEnumerator As IDictionaryEnumerator = colDataComponents.GetEnumerator
                    Dim ar As IAsyncResult
                    Do While _DicEnumerator.MoveNext
                        de = CType(_DicEnumerator.Current, DictionaryEntry)
                        NewDelegate = CType(de.Value, DelegateDataControlUpdateValues)
                        ' BeginInvoke runs each callback on a pool thread, so a slow data control
                        ' does not hold up the tick. All controls receive the same ValuesArray
                        ' instance. The colDataComponents lock keeps registrations from changing
                        ' during the loop.
                        ar = NewDelegate.BeginInvoke(FastestClientPacketRateInUse, ValuesArray, Nothing, Nothing)
                    Loop
                End If
            End SyncLock
        End If
    End Sub
    ''' <summary>
    ''' Sends every queued write in one pass. Requests are grouped by their user name and password
    ''' pair, and each group uses its own credentials, or the logged-in ones when both are empty.
    ''' Within a group, requests are split into plain, timestamped and event-data lists. Each list
    ''' is partitioned by the node named in the tag path, and one service call is made per node,
    ''' through its alias when one exists. Service errors are swallowed. The caller holds
    ''' m_OPCSystemsLock.
    ''' </summary>
    Private Sub WriteValues()
        'first get all write values from oldest to newest and combine them
        SyncLock writeTagsWithEventQueue.SyncRoot
            ' Quick exit when nothing is queued; the real snapshot is taken under the lock further
            ' down.
            If writeTagsWithEventQueue.Count < 1 Then Exit Sub
        End SyncLock

        Dim SendTags() As String = {}
        Dim SendValues() As Object = {}
        Dim SendTagswithtimestamp() As String = {}
        Dim SendValueswithtimestamp() As Object = {}
        Dim SendTimeStamps() As DateTime = {}
        Dim SendTagswitheventdata() As String = {}
        Dim SendValueswitheventdata() As Object = {}
        Dim SendSourceTimeStamps() As Boolean = {}
        Dim SendTimeStampswitheventdata() As DateTime = {}
        Dim SendQualities() As Boolean = {}
        Dim SendEventDescriptions() As String = {}
        Dim SendEventPriorities() As Integer = {}
        Dim SendEventGroups() As String = {}

        Dim ndxevent, ndxtimestamp, ndxnormal As Integer
        ndxevent = 0
        ndxtimestamp = 0
        ndxnormal = 0
        Dim WriteTagsWithEventArray() As ClassWriteTagsWithEvent = {}
        Dim wtweusernamepasswordhashtable As New Hashtable
        SyncLock writeTagsWithEventQueue.SyncRoot
            If writeTagsWithEventQueue.Count > 0 Then
                ReDim WriteTagsWithEventArray(writeTagsWithEventQueue.Count - 1)
                ' Copying and clearing hands every request queued so far to this pass, oldest
                ' first. New WriteTags calls go to the next tick.
                writeTagsWithEventQueue.CopyTo(WriteTagsWithEventArray, 0)
                writeTagsWithEventQueue.Clear()
            End If
        End SyncLock
        Dim len As Integer = WriteTagsWithEventArray.GetLength(0)
        Dim wtwe As ClassWriteTagsWithEvent
        Dim ix As Integer
        Dim tempusernamepasswordkey As String
        Dim tempwtweusernamepasswordarrayarray As ArrayList
        For ix = 0 To len - 1
            wtwe = WriteTagsWithEventArray(ix)
            'get username and password
            tempusernamepasswordkey = wtwe.UserName & "_key_" & wtwe.Password
            If wtweusernamepasswordhashtable.Contains(tempusernamepasswordkey) Then
                tempwtweusernamepasswordarrayarray = CType(wtweusernamepasswordhashtable.Item(tempusernamepasswordkey), ArrayList)
            Else
                tempwtweusernamepasswordarrayarray = New ArrayList
                wtweusernamepasswordhashtable.Add(tempusernamepasswordkey, tempwtweusernamepasswordarrayarray)
            End If
            tempwtweusernamepasswordarrayarray.Add(wtwe)
        Next
        Dim tempwtwearray As ArrayList
        Dim tempUserName, tempPassword As String

        Dim tags() As String
        Dim values() As Object
        Dim timestamps() As DateTime
        Dim enddescriptions() As String
        Dim endpriorities() As Integer
        Dim endgroups() As String

        ' The indexes restart for each group, and ReDim Preserve resizes each list starting from
        ' that index, so every group sends only its own entries.
        For Each tempwtwearray In wtweusernamepasswordhashtable.Values
            len = tempwtwearray.Count
            ndxevent = 0
            ndxtimestamp = 0
            ndxnormal = 0
            tempUserName = CurrentUserName
            tempPassword = CurrentEncryptedPassword
            Dim setusernamepassword As Boolean = False
            For ix = 0 To len - 1
                wtwe = CType(tempwtwearray.Item(ix), ClassWriteTagsWithEvent)
                If Not wtwe Is Nothing Then
                    ' Only the first request sets the credentials. Every request in a group has
                    ' the same user name and password, so later requests would give the same
                    ' result.
                    If Not setusernamepassword Then
                        setusernamepassword = True
                        If Not wtwe.UserName = "" Or Not wtwe.Password = "" Then
                            tempUserName = wtwe.UserName
                            ' The password is encrypted the same way as in UserLogIn, so secure
                            ' calls receive the encrypted form in both cases.
                            Dim Encryptor As New ClassSecEncrypt("ENCRYPTION_KEY_PLACEHOLDER")
                            Dim EncryptedPassword As String = Encryptor.EncryptData(wtwe.Password)
                            tempPassword = EncryptedPassword
                        End If
                    End If
                    Dim IncludeTimeStamps, IncludeEventData As Boolean
                    IncludeTimeStamps = wtwe.IncludeTimeStamps
                    IncludeEventData = wtwe.IncludeEventData
                    tags = wtwe.Tags
                    values = wtwe.Values
                    ' Each request is placed in exactly one category: event data wins over
                    ' timestamps, and timestamps win over plain. Values, TimeStamps and the event
                    ' arrays must have at least as many entries as Tags.
                    Dim valuecount As Integer = tags.GetLength(0)
                    If IncludeTimeStamps Then timestamps = wtwe.TimeStamps
                    If IncludeEventData Then
                        enddescriptions = wtwe.EventDescriptions
                        endpriorities = wtwe.EventPriorities
                        endgroups = wtwe.EventGroups
                    End If

                    If valuecount > 0 Then
                        If IncludeEventData Then
                            ' The eight parallel event arrays grow together, so index ndxevent
                            ' lines up across all of them. Example: with 3 entries already filled,
                            ' a request of 2 grows them to 5 slots, and indices 3 and 4 are filled
                            ' next.
                            ReDim Preserve SendTagswitheventdata(ndxevent + valuecount - 1)
                            ReDim Preserve SendValueswitheventdata(ndxevent + valuecount - 1)
                            ReDim Preserve SendSourceTimeStamps(ndxevent + valuecount - 1)
                            ReDim Preserve SendTimeStampswitheventdata(ndxevent + valuecount - 1)
                            ReDim Preserve SendQualities(ndxevent + valuecount - 1)
                            ReDim Preserve SendEventDescriptions(ndxevent + valuecount - 1)
                            ReDim Preserve SendEventPriorities(ndxevent + valuecount - 1)
                            ReDim Preserve SendEventGroups(ndxevent + valuecount - 1)
                        ElseIf IncludeTimeStamps Then
                            ReDim Preserve SendTagswithtimestamp(ndxtimestamp + valuecount - 1)
                            ReDim Preserve SendValueswithtimestamp(ndxtimestamp + valuecount - 1)
                            ReDim Preserve SendTimeStamps(ndxtimestamp + valuecount - 1)
                        Else
                            ReDim Preserve SendTags(ndxnormal + valuecount - 1)
                            ReDim Preserve SendValues(ndxnormal + valuecount - 1)
                        End If
                        For count As Integer = 0 To valuecount - 1
                            If IncludeEventData Then
                                SendTagswitheventdata(ndxevent) = tags(count)
                                SendValueswitheventdata(ndxevent) = values(count)
                                ' Records whether the caller supplied timestamps. When not, Now is
                                ' used as the event time below.
                                SendSourceTimeStamps(ndxevent) = IncludeTimeStamps
                                If IncludeTimeStamps Then
                                    SendTimeStampswitheventdata(ndxevent) = timestamps(count)
                                Else
                                    SendTimeStampswitheventdata(ndxevent) = Now
                                End If
                                ' Always True here, because this branch runs only for event-data
                                ' requests.
                                SendQualities(ndxevent) = IncludeEventData
                                SendEventDescriptions(ndxevent) = enddescriptions(count)
                                SendEventPriorities(ndxevent) = endpriorities(count)
                                SendEventGroups(ndxevent) = endgroups(count)
                                ndxevent = ndxevent + 1
                            ElseIf IncludeTimeStamps Then
                                SendTagswithtimestamp(ndxtimestamp) = tags(count)
                                SendValueswithtimestamp(ndxtimestamp) = values(count)
                                SendTimeStamps(ndxtimestamp) = timestamps(count)
                                ndxtimestamp = ndxtimestamp + 1
                            Else
                                SendTags(ndxnormal) = tags(count)
                                SendValues(ndxnormal) = values(count)
                                ndxnormal = ndxnormal + 1
                            End If
                        Next
                    End If
                End If
            Next
            Dim NetworkNodesToWrite As New ArrayList
            Dim RevisedNetworkNodesToWrite As New ArrayList
            'get network node
            Dim ClearSendTagsVariables As New ArrayList
            Dim ClearSendValuesVariables As New ArrayList
            Dim ClearTimeStampsVariables As New ArrayList
            Dim ValidatedTimeStamps As New ArrayList
            Dim ValidatedInCurrentEventClientInstanceArray As New ArrayList
            Dim ValidatedQualities As New ArrayList
            Dim ValidatedPriorities As New ArrayList
            Dim ValidatedDescriptions As New ArrayList
            Dim ValidatedGroups As New ArrayList
            Dim incount As Integer
            Dim TempTag, TempNetworkNode, TempRevisedNetworkNode, TempShortName As String
            'run through SendTags and validate they can be written
            If ndxnormal > 0 Then
                ' One entry per original node name. NetworkNodesToWrite holds that name, and
                ' RevisedNetworkNodesToWrite holds the resolved node at the same index; the alias is used
                ' only to connect. Tags are matched to a node by the name in their path, not by
                ' the alias.
                For Each TempTag In SendTags
                    ' Example: '\\NODE1\Ramp.Value' yields NODE1, and a path without a leading
                    ' double backslash yields localhost.
                    TempNetworkNode = GetNetworkNodeFromTag(TempTag)
                    If TempNetworkNode = "" Then TempNetworkNode = "localhost"
                    TempRevisedNetworkNode = GetNetworkNodeAlias(TempNetworkNode)
                    If TempRevisedNetworkNode = "" Then TempRevisedNetworkNode = TempNetworkNode
                    ' NetworkNodesToWrite and RevisedNetworkNodesToWrite are filled together, so
                    ' the same index holds a node name and its resolved target.
                    If Not NetworkNodesToWrite.Contains(TempNetworkNode) Then
                        NetworkNodesToWrite.Add(TempNetworkNode)
                        RevisedNetworkNodesToWrite.Add(TempRevisedNetworkNode)
                    End If
                Next
                'now send service write tag values
                If NetworkNodesToWrite.Count > 0 Then
                    For incount = 0 To NetworkNodesToWrite.Count - 1
                        'clear all variables
                        TempNetworkNode = CType(NetworkNodesToWrite.Item(incount), String)
                        TempRevisedNetworkNode = CType(RevisedNetworkNodesToWrite.Item(incount), String)
                        ClearSendTagsVariables.Clear()
                        ClearSendValuesVariables.Clear()
                        'load all tagvalues for network node
                        ix = 0
                        For Each TempTag In SendTags
                            ' A tag's position in SendTags is also the position of its value in
                            ' SendValues, so ix advances for every tag, whether it matches this
                            ' node or not.
                            If GetNetworkNodeFromTag(TempTag) = TempNetworkNode Then
                                TempShortName = GetShortNameFromTag(TempTag)
                                ' A path that names only a node, such as '\\NODE1', has an empty
                                ' short name and is not sent.
                                If Not TempShortName = "" Then
                                    ClearSendTagsVariables.Add(TempShortName)
                                    ClearSendValuesVariables.Add(SendValues(ix))
                                End If
                            End If
                            ix = ix + 1
                        Next
                        ' Each node has its own Try, so an unreachable node does not stop writes
                        ' to the others. The failure is not reported.
                        Try
                            ' The connection goes to the alias target. Services at version 60 or
                            ' above get the credentialed call.
                            If GetOPCSystemsService(TempRevisedNetworkNode) = True Then
                                If m_OPCSystemsVersion >= 60 Then
                                    mOPCSystems.SecureWriteTagValues(tempUserName, tempPassword, CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()))
                                Else
                                    mOPCSystems.WriteTagValues(CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()))
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            End If
            'now write Tag Values with Time Stamps
            If ndxtimestamp > 0 Then
                For Each TempTag In SendTagswithtimestamp
                    TempNetworkNode = GetNetworkNodeFromTag(TempTag)
                    If TempNetworkNode = "" Then TempNetworkNode = "localhost"
                    TempRevisedNetworkNode = GetNetworkNodeAlias(TempNetworkNode)
                    If TempRevisedNetworkNode = "" Then TempRevisedNetworkNode = TempNetworkNode
                    If Not NetworkNodesToWrite.Contains(TempNetworkNode) Then
                        NetworkNodesToWrite.Add(TempNetworkNode)
                        RevisedNetworkNodesToWrite.Add(TempRevisedNetworkNode)
                    End If
                Next
                If NetworkNodesToWrite.Count > 0 Then
                    For incount = 0 To NetworkNodesToWrite.Count - 1
                        'clear all variables
                        TempNetworkNode = CType(NetworkNodesToWrite.Item(incount), String)
                        TempRevisedNetworkNode = CType(RevisedNetworkNodesToWrite.Item(incount), String)
                        ClearSendTagsVariables.Clear()
                        ClearSendValuesVariables.Clear()
                        ClearTimeStampsVariables.Clear()
                        ValidatedTimeStamps.Clear()
                        'load all tagvalues for network node
                        ix = 0
                        For Each TempTag In SendTagswithtimestamp
                            If GetNetworkNodeFromTag(TempTag) = TempNetworkNode Then
                                TempShortName = GetShortNameFromTag(TempTag)
                                If Not TempShortName = "" Then
                                    ClearSendTagsVariables.Add(TempShortName)
                                    ClearSendValuesVariables.Add(SendValueswithtimestamp(ix))
                                    ' In a custom format, "/" and ":" are replaced by the
                                    ' culture's separators; the invariant culture keeps them as
                                    ' written on every machine.
                                    ClearTimeStampsVariables.Add(SendTimeStamps(ix).ToString("MM/dd/yyyy HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture))
                                    ' The Date value is kept next to the formatted text: services
                                    ' at version 18 or above take Date values, and older ones take
                                    ' only the text.
                                    ValidatedTimeStamps.Add(SendTimeStamps(ix))
                                End If
                            End If
                            ix = ix + 1
                        Next
                        Try
                            If GetOPCSystemsService(TempRevisedNetworkNode) = True Then
                                ' Three-way choice by service version: 60 and above uses the
                                ' credentialed call, 18 to 59 the Date-based call, and below 18
                                ' the string-timestamp call. For example, version 40 goes to
                                ' WriteTagValuesWithTimeStamps.
                                If m_OPCSystemsVersion >= 18 Then
                                    If m_OPCSystemsVersion >= 60 Then
                                        mOPCSystems.SecureWriteTagValuesWithTimeStamps(tempUserName, tempPassword, CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()), CType(ValidatedTimeStamps.ToArray(GetType(Date)), Date()))
                                    Else
                                        mOPCSystems.WriteTagValuesWithTimeStamps(CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()), CType(ValidatedTimeStamps.ToArray(GetType(Date)), Date()))
                                    End If
                                Else
                                    mOPCSystems.WriteTagValuesWithTimeStampValues(CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()), CType(ClearTimeStampsVariables.ToArray(GetType(String)), String()))
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If

            End If
            'now write Tag Values with event data
            If ndxevent > 0 Then
                For Each TempTag In SendTagswitheventdata
                    TempNetworkNode = GetNetworkNodeFromTag(TempTag)
                    If TempNetworkNode = "" Then TempNetworkNode = "localhost"
                    TempRevisedNetworkNode = GetNetworkNodeAlias(TempNetworkNode)
                    If TempRevisedNetworkNode = "" Then TempRevisedNetworkNode = TempNetworkNode
                    If Not NetworkNodesToWrite.Contains(TempNetworkNode) Then
                        NetworkNodesToWrite.Add(TempNetworkNode)
                        RevisedNetworkNodesToWrite.Add(TempRevisedNetworkNode)
                    End If
                Next
                If NetworkNodesToWrite.Count > 0 Then
                    For incount = 0 To NetworkNodesToWrite.Count - 1
                        'clear all variables
                        TempNetworkNode = CType(NetworkNodesToWrite.Item(incount), String)
                        TempRevisedNetworkNode = CType(RevisedNetworkNodesToWrite.Item(incount), String)
                        ClearSendTagsVariables.Clear()
                        ClearSendValuesVariables.Clear()
                        ClearTimeStampsVariables.Clear()
                        ValidatedTimeStamps.Clear()
                        ValidatedInCurrentEventClientInstanceArray.Clear()
                        ValidatedQualities.Clear()
                        ValidatedPriorities.Clear()
                        ValidatedDescriptions.Clear()
                        ValidatedGroups.Clear()
                        'load all tagvalues for network node
                        ix = 0
                        For Each TempTag In SendTagswitheventdata
                            If GetNetworkNodeFromTag(TempTag) = TempNetworkNode Then
                                TempShortName = GetShortNameFromTag(TempTag)
                                If Not TempShortName = "" Then
                                    ClearSendTagsVariables.Add(TempShortName)
                                    ClearSendValuesVariables.Add(SendValueswitheventdata(ix))
                                    ValidatedInCurrentEventClientInstanceArray.Add(SendSourceTimeStamps(ix))
                                    ' Event writes always send their timestamps as
                                    ' invariant-culture text, whether the caller supplied them or
                                    ' Now was used.
                                    ClearTimeStampsVariables.Add(SendTimeStampswitheventdata(ix).ToString("MM/dd/yyyy HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture))
                                    ValidatedQualities.Add(SendQualities(ix))
                                    ValidatedDescriptions.Add(SendEventDescriptions(ix))
                                    ValidatedPriorities.Add(SendEventPriorities(ix))
                                    ValidatedGroups.Add(SendEventGroups(ix))
                                End If
                            End If
                            ix = ix + 1
                        Next
                        Try
                            If GetOPCSystemsService(TempRevisedNetworkNode) = True Then
                                If m_OPCSystemsVersion >= 60 Then
                                    ' tempUserName fills both the login argument and the user-name
                                    ' argument. Below version 60, only the user name is passed and
                                    ' no password.
                                    mOPCSystems.SecureWriteTagValuesWithEventData(tempUserName, tempPassword, tempUserName, CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()), CType(ValidatedInCurrentEventClientInstanceArray.ToArray(GetType(Boolean)), Boolean()), CType(ClearTimeStampsVariables.ToArray(GetType(String)), String()), CType(ValidatedQualities.ToArray(GetType(Boolean)), Boolean()), CType(ValidatedDescriptions.ToArray(GetType(String)), String()), CType(ValidatedPriorities.ToArray(GetType(Integer)), Integer()), CType(ValidatedGroups.ToArray(GetType(String)), String()))
                                Else
                                    mOPCSystems.WriteTagValuesWithEventData(tempUserName, CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()), CType(ValidatedInCurrentEventClientInstanceArray.ToArray(GetType(Boolean)), Boolean()), CType(ClearTimeStampsVariables.ToArray(GetType(String)), String()), CType(ValidatedQualities.ToArray(GetType(Boolean)), Boolean()), CType(ValidatedDescriptions.ToArray(GetType(String)), String()), CType(ValidatedPriorities.ToArray(GetType(Integer)), Integer()), CType(ValidatedGroups.ToArray(GetType(String)), String()))
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes one request immediately and reports the result for each tag. It splits and routes the
    ''' values the same way as WriteValues, but calls the service at once. The result has one entry
    ''' per input tag: 0, or 1 when the tag's node was unreachable, was not in runtime, or threw
    ''' during the call. Tags equal to Nothing returns Nothing, and an empty Tags array returns an
    ''' empty array. The whole service phase holds m_OPCSystemsLock, so it cannot interleave with
    ''' the timer's writes.
    ''' </summary>
    Friend Function SyncWriteWriteValues(ByVal Tags() As String, ByVal Values() As Object, ByVal IncludeTimestamps As Boolean, ByVal TimeStamps() As DateTime, ByVal IncludeEventData As Boolean, ByVal EventDescriptions() As String, ByVal EventPriorities() As Integer, ByVal EventGroups() As String, Optional ByVal WriteUserName As String = "", Optional ByVal WritePassword As String = "") As Integer()
        If Tags Is Nothing Then Return Nothing
        Dim len As Integer = Tags.GetLength(0)
        ' Integer arrays start at 0, so a tag counts as written unless a failure path below sets
        ' its entry to 1. A tag with an empty short name is never sent and keeps 0.
        Dim ReturnValues(len - 1) As Integer
        If len < 1 Then Return ReturnValues

        Dim SendTags() As String = {}
        Dim SendValues() As Object = {}
        Dim SendTagswithtimestamp() As String = {}
        Dim SendValueswithtimestamp() As Object = {}
        Dim SendTimeStamps() As DateTime = {}
        Dim SendTagswitheventdata() As String = {}
        Dim SendValueswitheventdata() As Object = {}
        Dim SendSourceTimeStamps() As Boolean = {}
        Dim SendTimeStampswitheventdata() As DateTime = {}
        Dim SendQualities() As Boolean = {}
        Dim SendEventDescriptions() As String = {}
        Dim SendEventPriorities() As Integer = {}
        Dim SendEventGroups() As String = {}

        Dim ndxevent, ndxtimestamp, ndxnormal As Integer
        ndxevent = 0
        ndxtimestamp = 0
        ndxnormal = 0
        Dim ix As Integer
        Dim tempUserName As String
        Dim tempPassword As String
        ' Credentials passed in take precedence when either one is non-empty, with the password
        ' encrypted as in UserLogIn. Otherwise the logged-in pair is used.
        If Not WriteUserName = "" Or Not WritePassword = "" Then
            tempUserName = WriteUserName
            Dim Encryptor As New ClassSecEncrypt("ENCRYPTION_KEY_PLACEHOLDER")
            Dim EncryptedPassword As String = Encryptor.EncryptData(WritePassword)
            tempPassword = EncryptedPassword
        Else
            tempUserName = CurrentUserName
            tempPassword = CurrentEncryptedPassword
        End If

        Dim tagArray() As String
        Dim valueArray() As Object
        Dim timeStampArray() As DateTime
        Dim enddescriptions() As String
        Dim endpriorities() As Integer
        Dim endgroups() As String

        tagArray = Tags
        valueArray = Values
        Dim valuecount As Integer = tagArray.GetLength(0)
        If IncludeTimestamps Then timeStampArray = TimeStamps
        If IncludeEventData Then
            enddescriptions = EventDescriptions
            endpriorities = EventPriorities
            endgroups = EventGroups
        End If

        ' Only one category applies to the whole call, so exactly one group of arrays is sized to
        ' len and the other two stay empty.
        If valuecount > 0 Then
            If IncludeEventData Then
                ReDim Preserve SendTagswitheventdata(len - 1)
                ReDim Preserve SendValueswitheventdata(len - 1)
                ReDim Preserve SendSourceTimeStamps(len - 1)
                ReDim Preserve SendTimeStampswitheventdata(len - 1)
                ReDim Preserve SendQualities(len - 1)
                ReDim Preserve SendEventDescriptions(len - 1)
                ReDim Preserve SendEventPriorities(len - 1)
                ReDim Preserve SendEventGroups(len - 1)
            ElseIf IncludeTimestamps Then
                ReDim Preserve SendTagswithtimestamp(len - 1)
                ReDim Preserve SendValueswithtimestamp(len - 1)
                ReDim Preserve SendTimeStamps(len - 1)
            Else
                ReDim Preserve SendTags(len - 1)
                ReDim Preserve SendValues(len - 1)
            End If
            ' Values, and TimeStamps and the event arrays when they are used, must hold at least
            ' len entries. A shorter array throws here, outside any Try.
            For count As Integer = 0 To len - 1
                If IncludeEventData Then
                    SendTagswitheventdata(ndxevent) = tagArray(count)
                    SendValueswitheventdata(ndxevent) = valueArray(count)
                    SendSourceTimeStamps(ndxevent) = IncludeTimestamps
                    If IncludeTimestamps Then
                        SendTimeStampswitheventdata(ndxevent) = timeStampArray(count)
                    Else
                        SendTimeStampswitheventdata(ndxevent) = Now
                    End If
                    SendQualities(ndxevent) = IncludeEventData
                    SendEventDescriptions(ndxevent) = enddescriptions(count)
                    SendEventPriorities(ndxevent) = endpriorities(count)
                    SendEventGroups(ndxevent) = endgroups(count)
                    ndxevent = ndxevent + 1
                ElseIf IncludeTimestamps Then
                    SendTagswithtimestamp(ndxtimestamp) = tagArray(count)
                    SendValueswithtimestamp(ndxtimestamp) = valueArray(count)
                    SendTimeStamps(ndxtimestamp) = timeStampArray(count)
                    ndxtimestamp = ndxtimestamp + 1
                Else
                    SendTags(ndxnormal) = tagArray(count)
                    SendValues(ndxnormal) = valueArray(count)
                    ndxnormal = ndxnormal + 1
                End If
            Next
        End If

        Dim NetworkNodesToWrite As New ArrayList
        Dim RevisedNetworkNodesToWrite As New ArrayList
        'get network node
        Dim ClearSendTagsVariables As New ArrayList
        Dim ClearSendValuesVariables As New ArrayList
        Dim ClearTimeStampsVariables As New ArrayList
        Dim ValidatedTimeStamps As New ArrayList
        Dim ValidatedInCurrentEventClientInstanceArray As New ArrayList
        Dim ValidatedQualities As New ArrayList
        Dim ValidatedPriorities As New ArrayList
        Dim ValidatedDescriptions As New ArrayList
        Dim ValidatedGroups As New ArrayList
        Dim ClearReturnArguments As New ArrayList
        Dim incount As Integer
        Dim TempTag, TempNetworkNode, TempRevisedNetworkNode, TempShortName As String
        ' Held across all three passes, because GetOPCSystemsService may switch the shared proxy
        ' from node to node.
        SyncLock m_OPCSystemsLock
        'run through SendTags and validate they can be written
        If ndxnormal > 0 Then
            For Each TempTag In SendTags
                TempNetworkNode = GetNetworkNodeFromTag(TempTag)
                If TempNetworkNode = "" Then TempNetworkNode = "localhost"
                TempRevisedNetworkNode = GetNetworkNodeAlias(TempNetworkNode)
                If TempRevisedNetworkNode = "" Then TempRevisedNetworkNode = TempNetworkNode
                If Not NetworkNodesToWrite.Contains(TempNetworkNode) Then
                    NetworkNodesToWrite.Add(TempNetworkNode)
                    RevisedNetworkNodesToWrite.Add(TempRevisedNetworkNode)
                End If
            Next
            'now send service write tag values
            If NetworkNodesToWrite.Count > 0 Then
                For incount = 0 To NetworkNodesToWrite.Count - 1
                    'clear all variables
                    TempNetworkNode = CType(NetworkNodesToWrite.Item(incount), String)
                    TempRevisedNetworkNode = CType(RevisedNetworkNodesToWrite.Item(incount), String)
                    ClearSendTagsVariables.Clear()
                    ClearSendValuesVariables.Clear()
                    ClearReturnArguments.Clear()
                    'load all tagvalues for network node
                    ix = 0
                    For Each TempTag In SendTags
                        If GetNetworkNodeFromTag(TempTag) = TempNetworkNode Then
                            TempShortName = GetShortNameFromTag(TempTag)
                            If Not TempShortName = "" Then
                                ClearSendTagsVariables.Add(TempShortName)
                                ClearSendValuesVariables.Add(SendValues(ix))
                                ' ClearReturnArguments keeps each sent tag's index in the caller's
                                ' arrays, so a failure marks exactly those result entries.
                                ClearReturnArguments.Add(ix)
                            End If
                        End If
                        ix = ix + 1
                    Next
                    Try
                        If GetOPCSystemsService(TempRevisedNetworkNode) Then
                            ' GetOPCSystemsService returns True for the last-used node after only
                            ' a version check, so runtime state is confirmed here before writing.
                            If mOPCSystems.InRuntime Then
                                If m_OPCSystemsVersion >= 60 Then
                                    mOPCSystems.SecureWriteTagValues(tempUserName, tempPassword, CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()))
                                Else
                                    mOPCSystems.WriteTagValues(CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()))
                                End If
                            Else
                                ' Service reached but not in runtime: every tag sent to this node
                                ' is reported as 1.
                                For ix = 0 To ClearReturnArguments.Count - 1
                                    ReturnValues(CType(ClearReturnArguments(ix), Integer)) = 1
                                Next
                            End If
                        Else
                            ' Node could not be reached: every tag for it is reported as 1.
                            For ix = 0 To ClearReturnArguments.Count - 1
                                ReturnValues(CType(ClearReturnArguments(ix), Integer)) = 1
                            Next
                        End If
                    Catch ex As Exception
                        ' The call threw: the tags for this node are marked 1, and the remaining
                        ' nodes are still tried.
                        For ix = 0 To ClearReturnArguments.Count - 1
                            ReturnValues(CType(ClearReturnArguments(ix), Integer)) = 1
                        Next
                    End Try

                Next
            End If
        End If
        'now write Tag Values with Time Stamps
        If ndxtimestamp > 0 Then
            For Each TempTag In SendTagswithtimestamp
                TempNetworkNode = GetNetworkNodeFromTag(TempTag)
                If TempNetworkNode = "" Then TempNetworkNode = "localhost"
                TempRevisedNetworkNode = GetNetworkNodeAlias(TempNetworkNode)
                If TempRevisedNetworkNode = "" Then TempRevisedNetworkNode = TempNetworkNode
                If Not NetworkNodesToWrite.Contains(TempNetworkNode) Then
                    NetworkNodesToWrite.Add(TempNetworkNode)
                    RevisedNetworkNodesToWrite.Add(TempRevisedNetworkNode)
                End If
            Next
            If NetworkNodesToWrite.Count > 0 Then
                For incount = 0 To NetworkNodesToWrite.Count - 1
                    'clear all variables
                    TempNetworkNode = CType(NetworkNodesToWrite.Item(incount), String)
                    TempRevisedNetworkNode = CType(RevisedNetworkNodesToWrite.Item(incount), String)
                    ClearSendTagsVariables.Clear()
                    ClearSendValuesVariables.Clear()
                    ClearTimeStampsVariables.Clear()
                    ValidatedTimeStamps.Clear()
                    ClearReturnArguments.Clear()
                    'load all tagvalues for network node
                    ix = 0
                    For Each TempTag In SendTagswithtimestamp
                        If GetNetworkNodeFromTag(TempTag) = TempNetworkNode Then
                            TempShortName = GetShortNameFromTag(TempTag)
                            If Not TempShortName = "" Then
                                ClearSendTagsVariables.Add(TempShortName)
                                ClearSendValuesVariables.Add(SendValueswithtimestamp(ix))
                                ClearTimeStampsVariables.Add(SendTimeStamps(ix).ToString("MM/dd/yyyy HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture))
                                ValidatedTimeStamps.Add(SendTimeStamps(ix))
                                ClearReturnArguments.Add(ix)
                            End If
                        End If
                        ix = ix + 1
                    Next
                    Try
                        If GetOPCSystemsService(TempRevisedNetworkNode) Then
                            If mOPCSystems.InRuntime Then
                                ' Same version choice as in WriteValues: 60 and above
                                ' credentialed, 18 to 59 Date-based, below 18 formatted strings.
                                If m_OPCSystemsVersion >= 18 Then
                                    If m_OPCSystemsVersion >= 60 Then
                                        mOPCSystems.SecureWriteTagValuesWithTimeStamps(tempUserName, tempPassword, CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()), CType(ValidatedTimeStamps.ToArray(GetType(Date)), Date()))
                                    Else
                                        mOPCSystems.WriteTagValuesWithTimeStamps(CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()), CType(ValidatedTimeStamps.ToArray(GetType(Date)), Date()))
                                    End If
                                Else
                                    mOPCSystems.WriteTagValuesWithTimeStampValues(CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()), CType(ClearTimeStampsVariables.ToArray(GetType(String)), String()))
                                End If
                            Else
                                For ix = 0 To ClearReturnArguments.Count - 1
                                    ReturnValues(CType(ClearReturnArguments(ix), Integer)) = 1
                                Next
                            End If
                        Else
                            For ix = 0 To ClearReturnArguments.Count - 1
                                ReturnValues(CType(ClearReturnArguments(ix), Integer)) = 1
                            Next
                        End If
                    Catch ex As Exception
                        For ix = 0 To ClearReturnArguments.Count - 1
                            ReturnValues(CType(ClearReturnArguments(ix), Integer)) = 1
                        Next
                    End Try

                Next
            End If

        End If
        'now write Tag Values with event data
        If ndxevent > 0 Then
            For Each TempTag In SendTagswitheventdata
                TempNetworkNode = GetNetworkNodeFromTag(TempTag)
                If TempNetworkNode = "" Then TempNetworkNode = "localhost"
                TempRevisedNetworkNode = GetNetworkNodeAlias(TempNetworkNode)
                If TempRevisedNetworkNode = "" Then TempRevisedNetworkNode = TempNetworkNode
                If Not NetworkNodesToWrite.Contains(TempNetworkNode) Then
                    NetworkNodesToWrite.Add(TempNetworkNode)
                    RevisedNetworkNodesToWrite.Add(TempRevisedNetworkNode)
                End If
            Next
            If NetworkNodesToWrite.Count > 0 Then
                For incount = 0 To NetworkNodesToWrite.Count - 1
                    'clear all variables
                    TempNetworkNode = CType(NetworkNodesToWrite.Item(incount), String)
                    TempRevisedNetworkNode = CType(RevisedNetworkNodesToWrite.Item(incount), String)
                    ClearSendTagsVariables.Clear()
                    ClearSendValuesVariables.Clear()
                    ClearTimeStampsVariables.Clear()
                    ValidatedTimeStamps.Clear()
                    ValidatedInCurrentEventClientInstanceArray.Clear()
                    ValidatedQualities.Clear()
                    ValidatedPriorities.Clear()
                    ValidatedDescriptions.Clear()
                    ValidatedGroups.Clear()
                    ClearReturnArguments.Clear()
                    'load all tagvalues for network node
                    ix = 0
                    For Each TempTag In SendTagswitheventdata
                        If GetNetworkNodeFromTag(TempTag) = TempNetworkNode Then
                            TempShortName = GetShortNameFromTag(TempTag)
                            If Not TempShortName = "" Then
                                ClearSendTagsVariables.Add(TempShortName)
                                ClearSendValuesVariables.Add(SendValueswitheventdata(ix))
                                ValidatedInCurrentEventClientInstanceArray.Add(SendSourceTimeStamps(ix))
                                ClearTimeStampsVariables.Add(SendTimeStampswitheventdata(ix).ToString("MM/dd/yyyy HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture))
                                ValidatedQualities.Add(SendQualities(ix))
                                ValidatedDescriptions.Add(SendEventDescriptions(ix))
                                ValidatedPriorities.Add(SendEventPriorities(ix))
                                ValidatedGroups.Add(SendEventGroups(ix))
                                ClearReturnArguments.Add(ix)
                            End If
                        End If
                        ix = ix + 1
                    Next
                    Try
                        If GetOPCSystemsService(TempRevisedNetworkNode) Then
                            If mOPCSystems.InRuntime Then
                                If m_OPCSystemsVersion >= 60 Then
                                    ' The user-name argument is CurrentUserName, the logged-in
                                    ' name, whatever credentials were passed to this function.
                                    mOPCSystems.SecureWriteTagValuesWithEventData(tempUserName, tempPassword, CurrentUserName, CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()), CType(ValidatedInCurrentEventClientInstanceArray.ToArray(GetType(Boolean)), Boolean()), CType(ClearTimeStampsVariables.ToArray(GetType(String)), String()), CType(ValidatedQualities.ToArray(GetType(Boolean)), Boolean()), CType(ValidatedDescriptions.ToArray(GetType(String)), String()), CType(ValidatedPriorities.ToArray(GetType(Integer)), Integer()), CType(ValidatedGroups.ToArray(GetType(String)), String()))
                                Else
                                    mOPCSystems.WriteTagValuesWithEventData(CurrentUserName, CType(ClearSendTagsVariables.ToArray(GetType(String)), String()), CType(ClearSendValuesVariables.ToArray(GetType(Object)), Object()), CType(ValidatedInCurrentEventClientInstanceArray.ToArray(GetType(Boolean)), Boolean()), CType(ClearTimeStampsVariables.ToArray(GetType(String)), String()), CType(ValidatedQualities.ToArray(GetType(Boolean)), Boolean()), CType(ValidatedDescriptions.ToArray(GetType(String)), String()), CType(ValidatedPriorities.ToArray(GetType(Integer)), Integer()), CType(ValidatedGroups.ToArray(GetType(String)), String()))
                                End If
                            Else
                                For ix = 0 To ClearReturnArguments.Count - 1
                                    ReturnValues(CType(ClearReturnArguments(ix), Integer)) = 1
                                Next
                            End If
                        Else
                            For ix = 0 To ClearReturnArguments.Count - 1
                                ReturnValues(CType(ClearReturnArguments(ix), Integer)) = 1
                            Next
                        End If
                    Catch ex As Exception
                        For ix = 0 To ClearReturnArguments.Count - 1
                            ReturnValues(CType(ClearReturnArguments(ix), Integer)) = 1
                        Next
                    End Try
                Next
            End If

        End If
        End SyncLock

        Return ReturnValues
    End Function
    ''' <summary>
    ''' Timer callback that runs one tick in a fixed order: subscriptions first, then writes under
    ''' m_OPCSystemsLock, then incoming values. A tick that starts while the previous one is still
    ''' running returns at once.
    ''' </summary>
    Private Sub ProcessValuesMaster(ByVal state As Object)
        If m_InProcessValuesMaster Then Exit Sub
        m_InProcessValuesMaster = True

        ' The Catch swallows any error so the flag below is always cleared. Otherwise one
        ' exception would leave the flag set, and every later tick would exit immediately.
        Try
            AddClientTags()
            SyncLock m_OPCSystemsLock
                WriteValues()
            End SyncLock
            ProcessValues()
        Catch ex As Exception
            'exception meaning services timer may have been disposed
        End Try

        m_InProcessValuesMaster = False
    End Sub

    ''' <summary>
    ''' Drains the batches received since the last tick. Each batch is a flat Object() with four
    ''' slots per tag, so 8 elements hold 2 tags. Every batch goes unchanged to all data controls,
    ''' in arrival order, and its tags leave the watchdog list. FoundData keeps only the newest
    ''' value per tag across batches. If one batch has A=1 and a later one A=2, data controls see
    ''' both, but A's ClassTagClientValue is updated once, with 2.
    ''' </summary>
    Private Sub ProcessValues()
        Dim ValueQueueArray() As Object = {}
        Dim CRVOArray() As Object
        Dim NewDelegate As DelegateDataControlUpdateValues
        Dim ar As IAsyncResult
        Dim ValueQueueCount As Integer = 0
        ' Copying and clearing lets event threads keep queuing while this tick works on its
        ' snapshot.
        SyncLock m_DataQueue.SyncRoot
            If m_DataQueue.Count > 0 Then
                ValueQueueCount = m_DataQueue.Count
                ReDim ValueQueueArray(ValueQueueCount - 1)
                m_DataQueue.CopyTo(ValueQueueArray, 0)
                m_DataQueue.Clear()
            End If
        End SyncLock
        If ValueQueueCount > 0 Then
            Dim FoundData As New Hashtable 'key is tagname, value is data
            Dim DataComponentCount As Integer
            Dim TagCount As Integer
            Dim de As DictionaryEntry
            Dim _DicEnumerator As IDictionaryEnumerator
            Dim TagName As String
            Dim i, ix As Integer
            Dim ctcv As ClassTagClientValue
            For i = 0 To ValueQueueCount - 1
                CRVOArray = CType(ValueQueueArray(i), Object())
                TagCount = CInt(CRVOArray.GetLength(0) / 4) 'divided by 4 because there are 4 pieces of information per OPC Value
                If Not TagCount > 0 Then Continue For 'skip if value count is zero --- may have happened
                ' A tag's arrival and its removal from the watchdog list happen under the same
                ' lock AddClientTags uses, so AddClientTags cannot time the tag out partway
                ' through a batch.
                SyncLock colAddedTagsWithoutUpdate.SyncRoot
                    For ix = 0 To TagCount - 1
                        TagName = CType(CRVOArray(ix * 4), String)
                        If FoundData.Contains(TagName) Then
                            FoundData.Item(TagName) = New ClassData(TagName, CRVOArray(ix * 4 + 1), CType(CRVOArray(ix * 4 + 2), Boolean), CType(CRVOArray(ix * 4 + 3), Date))
                        Else
                            FoundData.Add(TagName, New ClassData(TagName, CRVOArray(ix * 4 + 1), CType(CRVOArray(ix * 4 + 2), Boolean), CType(CRVOArray(ix * 4 + 3), Date)))
                        End If
                        If colAddedTagsWithoutUpdate.Contains(TagName) Then
                            colAddedTagsWithoutUpdate.Remove(TagName)
                        End If
                    Next
                End SyncLock
                'send value queue out by data control
                SyncLock colDataComponents.SyncRoot
                    DataComponentCount = colDataComponents.Count
                    If DataComponentCount > 0 Then
                        _DicEnumerator = colDataComponents.GetEnumerator
                        Do While _DicEnumerator.MoveNext
                            de = CType(_DicEnumerator.Current, DictionaryEntry)
                            NewDelegate = CType(de.Value, DelegateDataControlUpdateValues)
                            ' Runs on pool threads without waiting, as in AddClientTags. Each
                            ' control receives the same array instance that was queued.
                            ar = NewDelegate.BeginInvoke(FastestClientPacketRateInUse, CRVOArray, Nothing, Nothing)
                        Loop
                    End If
                End SyncLock
            Next
            If Not FoundData.Count > 0 Then Exit Sub
            Dim ReceivedData As ClassData
            ' Value controls are updated once per tag after all batches, under the same lock
            ' AddControlGUID and RemoveControlGUID use.
            SyncLock colTagClientValues.SyncRoot
                For Each ReceivedData In FoundData.Values
                    If colTagClientValues.Contains(ReceivedData.FullTagPath) Then
                        ctcv = CType(colTagClientValues.Item(ReceivedData.FullTagPath), ClassTagClientValue)
                        ctcv.UpdateValue(ReceivedData.Value, ReceivedData.Quality, ReceivedData.TimeStamp)
                    End If
                Next
            End SyncLock
        End If
    End Sub
#End Region

#Region "Update Values Event Queueing"

    ''' <summary>
    ''' Runs on whatever thread m_ClientTags raises ValuesChanged from, and only queues the batch;
    ''' all distribution happens on the timer tick.
    ''' </summary>
    Private Sub m_ClientTags_ValuesChanged(ByVal values() As Object) Handles m_ClientTags.ValuesChanged
        SyncLock m_DataQueue.SyncRoot
            m_DataQueue.Enqueue(values)
        End SyncLock
    End Sub

#End Region

    ''' <summary>
    ''' Node the shared proxy currently points at. It is reset to empty after a failure, so the next
    ''' call reconnects.
    ''' </summary>
    Private m_lastusedNetworkNode As String
    ''' <summary>
    ''' Stores valuesArray on the service under the name 'ReadOPCItems' and returns the service's
    ''' string array. It needs service version 95 or later. On any failure the result is a
    ''' two-element array of 'Error' and a message, so callers check element 0 rather than catching
    ''' exceptions. NetworkNode is used directly, without an alias lookup.
    ''' </summary>
    Friend Function SetReadOPCItems(ByVal NetworkNode As String, ByVal valuesArray() As Object) As String()
        Dim valueBack(1) As String
        SyncLock m_OPCSystemsLock
        If GetOPCSystemsService(NetworkNode) Then
            ' The version test comes after the connection check because m_OPCSystemsVersion is
            ' only current once GetOPCSystemsService has run.
            If Not m_OPCSystemsVersion >= 95 Then
                valueBack(0) = "Error"
                valueBack(1) = "OPC Systems Service Version does not support this function.  Upgrade OPC Systems Service."
                Return valueBack
            End If
            Try
                Return CType(mOPCSystems.SecureSetOPCSystemsObject(CurrentUserName, CurrentEncryptedPassword, "ReadOPCItems", valuesArray), String())
            Catch ex As Exception
                valueBack(0) = "Error"
                valueBack(1) = "OPC Systems Service is not reachable.  Service is not running or network is not available."
                Return valueBack
            End Try
        Else
            valueBack(0) = "Error"
            valueBack(1) = "OPC Systems Service is not reachable.  Service is not running or network is not available."
            Return valueBack
        End If
        End SyncLock
    End Function
    ''' <summary>
    ''' Fetches the object whose name is 'ReadOPCItems' followed by localInstanceGUID. It uses the
    ''' same version floor and the same error-array convention as SetReadOPCItems, but returns
    ''' Object() instead of String().
    ''' </summary>
    Friend Function GetReadOPCItems(ByVal NetworkNode As String, ByVal localInstanceGUID As String) As Object()
        Dim valueBack(1) As Object
        SyncLock m_OPCSystemsLock
        If GetOPCSystemsService(NetworkNode) Then
            If Not m_OPCSystemsVersion >= 95 Then
                valueBack(0) = "Error"
                valueBack(1) = "OPC Systems Service Version does not support this function.  Upgrade OPC Systems Service."
                Return valueBack
            End If
            Try
                Return CType(mOPCSystems.SecureGetOPCSystemsObject(CurrentUserName, CurrentEncryptedPassword, "ReadOPCItems" & localInstanceGUID), Object())
            Catch ex As Exception
                valueBack(0) = "Error"
                valueBack(1) = "OPC Systems Service is not reachable.  Service is not running or network is not available."
                Return valueBack
            End Try
        Else
            valueBack(0) = "Error"
            valueBack(1) = "OPC Systems Service is not reachable.  Service is not running or network is not available."
            Return valueBack
        End If
        End SyncLock
    End Function
    ''' <summary>
    ''' Write counterpart of SetReadOPCItems, using the name 'WriteOPCItems'. It requires version 96
    ''' or later, so a version-95 service gets the upgrade message here but not for reads.
    ''' </summary>
    Friend Function SetWriteOPCItems(ByVal NetworkNode As String, ByVal valuesArray() As Object) As String()
        Dim valueBack(1) As String
        SyncLock m_OPCSystemsLock
        If GetOPCSystemsService(NetworkNode) Then
            If Not m_OPCSystemsVersion >= 96 Then
                valueBack(0) = "Error"
                valueBack(1) = "OPC Systems Service Version does not support this function.  Upgrade OPC Systems Service."
                Return valueBack
            End If
            Try
                Return CType(mOPCSystems.SecureSetOPCSystemsObject(CurrentUserName, CurrentEncryptedPassword, "WriteOPCItems", valuesArray), String())
            Catch ex As Exception
                valueBack(0) = "Error"
                valueBack(1) = "OPC Systems Service is not reachable.  Service is not running or network is not available."
                Return valueBack
            End Try
        Else
            valueBack(0) = "Error"
            valueBack(1) = "OPC Systems Service is not reachable.  Service is not running or network is not available."
            Return valueBack
        End If
        End SyncLock
    End Function
    ''' <summary>
    ''' Fetches the object whose name is 'WriteOPCItems' followed by localInstanceGUID. It uses the
    ''' version-96 floor and the same two-element error result as the other OPC-items functions.
    ''' </summary>
    Friend Function GetWriteOPCItems(ByVal NetworkNode As String, ByVal localInstanceGUID As String) As Object()
        Dim valueBack(1) As Object
        SyncLock m_OPCSystemsLock
        If GetOPCSystemsService(NetworkNode) Then
            If Not m_OPCSystemsVersion >= 96 Then
                valueBack(0) = "Error"
                valueBack(1) = "OPC Systems Service Version does not support this function.  Upgrade OPC Systems Service."
                Return valueBack
            End If
            Try
                Return CType(mOPCSystems.SecureGetOPCSystemsObject(CurrentUserName, CurrentEncryptedPassword, "WriteOPCItems" & localInstanceGUID), Object())
            Catch ex As Exception
                valueBack(0) = "Error"
                valueBack(1) = "OPC Systems Service is not reachable.  Service is not running or network is not available."
                Return valueBack
            End Try
        Else
            valueBack(0) = "Error"
            valueBack(1) = "OPC Systems Service is not reachable.  Service is not running or network is not available."
            Return valueBack
        End If
        End SyncLock
    End Function

    ''' <summary>
    ''' Points mOPCSystems at NetworkNode and reports whether it can be used. For the last-used
    ''' node, a successful GetVersion is enough and returns True without a runtime check. Otherwise,
    ''' or after that probe fails, it registers the client channel, builds a new proxy and calls
    ''' GetVersion. Any failure clears the version and node and returns False. A fresh connection to
    ''' a service that is not in runtime returns False, but the node stays recorded, so the next
    ''' call for it takes the quick path. Callers must hold m_OPCSystemsLock.
    ''' </summary>
    Private Function GetOPCSystemsService(ByVal NetworkNode As String) As Boolean
        If m_lastusedNetworkNode = NetworkNode Then
            Try
                m_OPCSystemsVersion = mOPCSystems.GetVersion
                Return True
            Catch ex As Exception
                ' Clearing the node sends control into the reconnect branch below instead of
                ' returning.
                m_OPCSystemsVersion = 0
                m_lastusedNetworkNode = ""
            End Try
        End If
        Try
            'check to see if server mode changes
            If Not m_lastusedNetworkNode = NetworkNode Or mOPCSystems Is Nothing Then
                m_OPCSystemsVersion = 0
                mOPCSystems = Nothing
                RegClientChannel()
                Dim fullremotepath As String = "tcp://" & NetworkNode & ":58723/OPC Systems Interface"
                mOPCSystems = CType(Activator.GetObject(GetType(IOPCSystems), fullremotepath), IOPCSystems)
            End If
            Try
                'get OPC Systems Service Version
                m_OPCSystemsVersion = mOPCSystems.GetVersion
                m_lastusedNetworkNode = NetworkNode
                If Not mOPCSystems.InRuntime Then
                    Return False
                End If
            Catch ex As Exception
                m_OPCSystemsVersion = 0
                m_lastusedNetworkNode = ""
                mOPCSystems = Nothing
                Return False
            End Try
        Catch ex As Exception
            m_OPCSystemsVersion = 0
            m_lastusedNetworkNode = ""
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns the node named in a '\\node\rest' path, or localhost otherwise. '\\NODE1\Tank.Level'
    ''' gives NODE1, and 'Tank.Level' gives localhost. '\\NODE1' with no second backslash gives
    ''' localhost. '\\\Tank' also gives localhost, because the backslash found after the prefix is
    ''' at position 0.
    ''' </summary>
    Private Function GetNetworkNodeFromTag(ByVal TagName As String) As String
        Dim leftString As String = TagName
        If leftString.StartsWith("\\") Then
            leftString = leftString.Remove(0, 2)
            Dim i As Integer = leftString.IndexOf("\")
            If i > 0 Then
                leftString = leftString.Remove(i)
            Else
                leftString = "localhost"
            End If
        Else
            leftString = "localhost"
        End If
        Return leftString
    End Function

    ''' <summary>
    ''' Returns the part of the path after the node. '\\NODE1\Tank.Level' gives 'Tank.Level', and
    ''' 'Tank.Level' is returned unchanged. '\\NODE1' and '\\\Tank' give an empty string, which the
    ''' write routines skip.
    ''' </summary>
    Private Function GetShortNameFromTag(ByVal TagName As String) As String
        Dim leftString As String = TagName
        If leftString.StartsWith("\\") Then
            leftString = leftString.Remove(0, 2)
            Dim i As Integer = leftString.IndexOf("\")
            If i > 0 Then
                leftString = leftString.Remove(0, i + 1)
            Else
                leftString = ""
            End If
        Else
            leftString = TagName
        End If
        Return leftString
    End Function

    ''' <summary>
    ''' Modal login. OK with an empty user name shows an error and changes nothing, and Cancel does
    ''' nothing. The form is disposed after the dialog closes.
    ''' </summary>
    Friend Sub ShowUserLogInDialog()
        Dim uf As New LoginFormUser
        If uf.ShowDialog = DialogResult.OK Then
            If uf.UsernameTextBox.Text = "" Then
                MessageBox.Show("Invalid User Name", "Cannot Log In to Configure Application", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                UserLogIn(uf.UsernameTextBox.Text, uf.PasswordTextBox.Text)
            End If
        End If
        uf.Dispose()
    End Sub

    ''' <summary>
    ''' Stores new credentials, and refreshes every client only when the user name or the encrypted
    ''' password changed. Logging in again with the same name and password triggers no refresh. An
    ''' empty user name is ignored entirely, so the previous login stays in place.
    ''' </summary>
    Friend Sub UserLogIn(ByVal NewUserName As String, ByVal NewPassword As String)
        If NewUserName = "" Then Exit Sub
        Dim RefreshAll As Boolean = False
        If Not CurrentUserName = NewUserName Then RefreshAll = True
        CurrentUserName = NewUserName
        'doubly encrypt the password before sending the password
        Dim Encryptor As New ClassSecEncrypt("ENCRYPTION_KEY_PLACEHOLDER")
        Dim EncryptedPassword As String = Encryptor.EncryptData(NewPassword)
        If Not EncryptedPassword = CurrentEncryptedPassword Then
            RefreshAll = True
        End If
        CurrentEncryptedPassword = EncryptedPassword
        If RefreshAll Then
            RefreshAllClients()
        End If
    End Sub
    ''' <summary>
    ''' Clears both credentials. Clients are refreshed only if at least one credential was set, so
    ''' logging off twice refreshes only once.
    ''' </summary>
    Friend Sub LogOffDialog()
        Dim updateitems As Boolean = False
        If Not CurrentUserName = "" Then updateitems = True
        If Not CurrentEncryptedPassword = "" Then updateitems = True
        CurrentUserName = ""
        CurrentEncryptedPassword = ""
        If updateitems Then RefreshAllClients()
    End Sub

    ''' <summary>
    ''' Hands the refresh to m_ClientTags. UserLogIn and LogOffDialog call it after a credential
    ''' change.
    ''' </summary>
    Friend Sub RefreshAllClients()
        'call all tag events to update
        m_ClientTags.RefreshAllClients()
    End Sub

    ''' <summary>
    ''' Returns the string that m_ClientTags.CheckAllServicesForValidUser produces.
    ''' </summary>
    Friend Function CheckForValidUser() As String
        Return m_ClientTags.CheckAllServicesForValidUser
    End Function

    ''' <summary>
    ''' Rate in milliseconds. It starts at 100 to match the timer's initial period and is passed to
    ''' every data-control callback.
    ''' </summary>
    Friend FastestClientPacketRateInUse As Integer = 100
    Friend DesignModeHasBeenChecked As Boolean = False
    Friend InDesignMode As Boolean = False
    ''' <summary>
    ''' Version reported by the last successful GetVersion, or 0 after a connection failure. It
    ''' selects which service call is made: 60 or above chooses the credentialed writes, and 95 or
    ''' above allows SetReadOPCItems.
    ''' </summary>
    Private m_OPCSystemsVersion As Integer
    Friend NeedsRegularRefresh As Boolean = False

End Module
