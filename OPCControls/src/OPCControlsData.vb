' Subscribes a set of tag names to a data service, buffers the value packets the service hands
' back, and turns them into change events. It also offers blocking read and write helpers. AddTag
' and AddTags register tags under a random per-instance key, naming UpdateValues as the callback.
' UpdateValues queues each packet, and a thread-pool timer runs ProcessValuesMaster. That method
' drains the queue, drops tags no longer subscribed, compares each value with the cached last one
' in m_ReceivedTags, and raises per-tag and batch events. The write methods forward to
' ModuleOPCSystems.WriteTags, adding operator-event fields when enabled. SyncReadTags and the
' confirmed write poll a second queue fed under the key plus "SyncRead", and Dispose stops the
' timer and unregisters both keys.
Imports OPCSystemsInterface.ModuleOPCSystems
Imports System.Security.Cryptography
Imports System.Threading

''' <summary>
''' Inheriting Component lets a designer container own the instance and dispose it along with the
''' form that hosts it.
''' </summary>
Public Class OPCControlsData
    Inherits System.ComponentModel.Component

    ''' <summary>
    ''' Raised from ProcessValuesMaster, which runs on a System.Threading.Timer callback, so
    ''' handlers run on a thread-pool thread and must marshal to the UI thread before touching
    ''' controls.
    ''' </summary>
    Public Event ValuesChanged(ByVal Tag As String, ByVal Value As Object, ByVal Quality As Boolean)
    Public Event ValuesChangedWithTimeStamp(ByVal Tag As String, ByVal Value As Object, ByVal Quality As Boolean, ByVal TimeStamp As Date)
    ''' <summary>
    ''' Raised once per timer tick that produced any change, with four parallel arrays of equal
    ''' length in the same order as the per-tag events of that tick.
    ''' </summary>
    Public Event ValuesChangedAll(ByVal Tags() As String, ByVal Values() As Object, ByVal Qualities() As Boolean, ByVal TimeStamps() As Date)

    ''' <summary>
    ''' Random key set once by CreateNewGUID; it names this instance's subscription, is extended
    ''' with "SyncRead" for blocking reads, and is extended with a counter to build request ids.
    ''' </summary>
    Private m_InstanceGUID As String
    ''' <summary>
    ''' Per-instance sequence numbers appended to m_InstanceGUID, so each ReadOPCItems or
    ''' WriteOPCItems request polls its own reply.
    ''' </summary>
    Private m_ReadOPCItemCount As Integer = 0
    Private m_WriteOPCItemCount As Integer = 0

    ''' <summary>
    ''' Tag name to ClassReceivedTagOPCControls holding the last value, quality and timestamp that
    ''' were reported; ProcessValuesMaster uses it to decide whether a new packet is a change.
    ''' </summary>
    Private m_ReceivedTags As New Hashtable
    ''' <summary>
    ''' Set of currently subscribed tag names, stored with the name as both key and value; packets
    ''' for names not in here are ignored.
    ''' </summary>
    Private m_Tags As New Hashtable

    ''' <summary>
    ''' When m_SetValueOperatorEvent is True, every write passes these description, priority and
    ''' group values along, one copy per tag.
    ''' </summary>
    Private m_SetValueOperatorEvent As Boolean = False
    Private m_SetValueOperatorEventDescription As String = ""
    Private m_SetValueOperatorEventPriority As Integer = 0
    Private m_SetValueOperatorEventGroup As String = "Operator Events"

    ''' <summary>
    ''' m_DataQueue holds raw packets from UpdateValues until the timer drains them;
    ''' m_SyncReadDataQueue holds packets from UpdateSyncReadValues for the blocking read and
    ''' confirmed write loops. Both are locked on SyncRoot because producers and consumers run on
    ''' different threads.
    ''' </summary>
    Private m_DataQueue As New Queue
    Private m_SyncReadDataQueue As New Queue
    ''' <summary>
    ''' Starts ticking 100 ms after construction, every 100 ms, whether or not any tags are
    ''' subscribed; an empty queue makes a tick do nothing.
    ''' </summary>
    Private ProcessValuesTimer As New Threading.Timer(AddressOf ProcessValuesMaster, Nothing, 100, 100)
    ''' <summary>
    ''' Mirrors the timer's current period so the timer is only rescheduled when the service reports
    ''' a different rate.
    ''' </summary>
    Private m_LastClientPacketRate As Integer = 100

    ''' <summary>
    ''' Guard so that a tick arriving while the previous one is still processing returns at once
    ''' instead of raising events in parallel.
    ''' </summary>
    Private m_InProcessValuesMaster As Boolean
    ''' <summary>
    ''' Set once tags are registered under the main key, and set once the "SyncRead" key is used;
    ''' Dispose only unregisters the keys whose flag is set.
    ''' </summary>
    Private m_InRuntime As Boolean = False
    Private m_SyncReadDataUsed As Boolean = False

    ''' <summary>
    ''' Delegates are built once and kept in fields, so every registration passes the same instance
    ''' bound to this object's UpdateValues or UpdateSyncReadValues.
    ''' </summary>
    Private ControlUpdateDelegate As New DelegateDataControlUpdateValues(AddressOf UpdateValues) 'Create a new delegate to use
    Private SyncReadControlUpdateDelegate As New DelegateDataControlUpdateValues(AddressOf UpdateSyncReadValues)

    ''' <summary>
    ''' Adding itself to the container means disposing the container also runs this component's
    ''' Dispose, which stops the timer and unregisters its keys.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()
        Container.Add(Me)
    End Sub

    ''' <summary>
    ''' Init runs after InitializeComponent, so the instance key exists before any AddTag, read or
    ''' write can use it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by MyBase.New.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Init()
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed cleanup only happens when called through Dispose, not from a finalizer.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            ' The timer is disposed before unregistering, so no new tick starts
            ' ProcessValuesMaster while the registrations are being removed.
            ProcessValuesTimer.Dispose()
            If m_InRuntime Then
                RemoveDataControlGUID(m_InstanceGUID)
            End If
            If m_SyncReadDataUsed Then
                RemoveDataControlGUID(m_InstanceGUID & "SyncRead")
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' Kept so designer and serialized settings still load; the getter always returns True and
    ''' assigned values are discarded.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
    System.ComponentModel.DefaultValueAttribute(True), _
    System.ComponentModel.DescriptionAttribute("SyncConnection property always enabled.")> _
    Public Property SyncConnection() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            'Do Nothing, Always True and ignored
        End Set
    End Property

    ''' <summary>
    ''' Switches every write path in this class, including SyncWriteTags and the confirmed write, to
    ''' the ModuleOPCSystems.WriteTags overload that carries operator-event description, priority
    ''' and group.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
  System.ComponentModel.DefaultValueAttribute(False), _
  System.ComponentModel.DescriptionAttribute("Enable Operator Event")> _
    Public Property SetValueOperatorEvent() As Boolean
        Get
            Return m_SetValueOperatorEvent
        End Get
        Set(ByVal Value As Boolean)
            m_SetValueOperatorEvent = Value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
  System.ComponentModel.DefaultValueAttribute(""), _
  System.ComponentModel.DescriptionAttribute("Description for Operator Event")> _
    Public Property SetValueOperatorEventDescription() As String
        Get
            Return m_SetValueOperatorEventDescription
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventDescription = Value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
  System.ComponentModel.DefaultValueAttribute(0), _
  System.ComponentModel.DescriptionAttribute("Priority for Operator Event")> _
    Public Property SetValueOperatorEventPriority() As Integer
        Get
            Return m_SetValueOperatorEventPriority
        End Get
        Set(ByVal Value As Integer)
            m_SetValueOperatorEventPriority = Value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
  System.ComponentModel.DefaultValueAttribute("Operator Events"), _
  System.ComponentModel.DescriptionAttribute("Group Name for Operator Event")> _
    Public Property SetValueOperatorEventGroup() As String
        Get
            Return m_SetValueOperatorEventGroup
        End Get
        Set(ByVal Value As String)
            m_SetValueOperatorEventGroup = Value
        End Set
    End Property


    ''' <summary>
    ''' The key is only created when empty, so it is generated once per instance and stays stable
    ''' for its lifetime.
    ''' </summary>
    Private Sub Init()
        If m_InstanceGUID = "" Then
            CreateNewGUID()
        End If
    End Sub

    ''' <summary>
    ''' Subscribes a single tag; an empty name is ignored and nothing is registered.
    ''' </summary>
    Public Sub AddTag(ByVal Tag As String)
        If Tag = "" Then Exit Sub
        Dim tags(0) As String
        tags(0) = Tag
        ' Dropping any cached value means the next packet for this tag counts as first-seen and
        ' raises events even if the value is unchanged, so a re-added tag always reports its
        ' current value.
        SyncLock m_ReceivedTags.SyncRoot
            If m_ReceivedTags.Contains(Tag) Then
                m_ReceivedTags.Remove(Tag)
            End If
        End SyncLock
        SyncLock m_Tags.SyncRoot
            If Not m_Tags.Contains(Tag) Then
                m_Tags.Add(Tag, Tag)
            End If
        End SyncLock
        ' Registers under the main key with the UpdateValues delegate and marks the instance as
        ' needing unregistration on Dispose.
        AddDataControlGUID(tags, m_InstanceGUID, ControlUpdateDelegate)
        m_InRuntime = True
    End Sub

    ''' <summary>
    ''' Bulk form of AddTag; the caller's array is copied first, so later changes to it do not alter
    ''' what is registered.
    ''' </summary>
    Public Sub AddTags(ByVal Tags() As String)
        If Tags Is Nothing Then Exit Sub
        Dim TagArray(Tags.GetLength(0) - 1) As String
        Tags.CopyTo(TagArray, 0)
        Dim Tag As String
        ' Locks are taken in the order m_ReceivedTags then m_Tags, the same order as RemoveTags
        ' and ProcessValuesMaster, so these paths cannot deadlock each other.
        SyncLock m_ReceivedTags.SyncRoot
            SyncLock m_Tags.SyncRoot
                For Each Tag In TagArray
                    If m_ReceivedTags.Contains(Tag) Then
                        m_ReceivedTags.Remove(Tag)
                    End If
                    ' Empty names still have their cache entry checked but are not added to
                    ' m_Tags, so packets for them are ignored; the full copied array, empties
                    ' included, is still passed on for registration.
                    If Tag <> "" Then
                        If Not m_Tags.Contains(Tag) Then
                            m_Tags.Add(Tag, Tag)
                        End If
                    End If
                Next
            End SyncLock
        End SyncLock
        ' A zero-length array registers nothing and leaves m_InRuntime unchanged.
        If TagArray.GetLength(0) > 0 Then
            AddDataControlGUID(TagArray, m_InstanceGUID, ControlUpdateDelegate)
            m_InRuntime = True
        End If
    End Sub

    ''' <summary>
    ''' Unsubscribes one tag. Removing it from m_Tags makes ProcessValuesMaster ignore packets for
    ''' it that are already queued, and removing the cache entry makes a later AddTag treat it as
    ''' new.
    ''' </summary>
    Public Sub RemoveTag(ByVal Tag As String)
        Dim Tags(0) As String
        Tags(0) = Tag
        SyncLock m_ReceivedTags.SyncRoot
            If m_ReceivedTags.Contains(Tag) Then
                m_ReceivedTags.Remove(Tag)
            End If
        End SyncLock
        SyncLock m_Tags.SyncRoot
            If m_Tags.Contains(Tag) Then
                m_Tags.Remove(Tag)
            End If
        End SyncLock
        Tags = New String() {Tag}
        ' Tells the service to stop sending this tag for this instance's key; the registration
        ' itself stays, so Dispose still unregisters the key.
        RemoveDataControlTags(m_InstanceGUID, Tags)
    End Sub

    ''' <summary>
    ''' Bulk form of RemoveTag; Nothing returns without changes, and each name is removed from both
    ''' local sets under the same lock order as AddTags.
    ''' </summary>
    Public Sub RemoveTags(ByVal Tags() As String)
        If Tags Is Nothing Then Exit Sub
        Dim TagArray(Tags.GetLength(0) - 1) As String
        Tags.CopyTo(TagArray, 0)
        Dim Tag As String
        SyncLock (m_ReceivedTags.SyncRoot)
            SyncLock (m_Tags.SyncRoot)
                For Each Tag In TagArray
                    If m_ReceivedTags.Contains(Tag) Then
                        m_ReceivedTags.Remove(Tag)
                    End If
                    If m_Tags.Contains(Tag) Then
                        m_Tags.Remove(Tag)
                    End If
                Next
            End SyncLock
        End SyncLock
        RemoveDataControlTags(m_InstanceGUID, Tags)
    End Sub

    ''' <summary>
    ''' Public single-tag writes; the overloads without credentials pass empty strings for user name
    ''' and password through localWriteTag.
    ''' </summary>
    Public Sub WriteTag(ByVal Tag As String, ByVal Value As Object, ByVal WriteUserName As String, ByVal WritePassword As String)
        localWriteTag(Tag, Value, WriteUserName, WritePassword)
    End Sub

    Public Sub WriteTag(ByVal Tag As String, ByVal Value As Object)
        localWriteTag(Tag, Value)
    End Sub

    ''' <summary>
    ''' Wraps one tag and value into single-element arrays, because every write path below works on
    ''' arrays.
    ''' </summary>
    Private Sub localWriteTag(ByVal Tag As String, ByVal Value As Object, Optional ByVal WriteUserName As String = "", Optional ByVal WritePassword As String = "")
        Dim Tags(0) As String
        Dim Values(0) As Object
        Tags(0) = Tag
        Values(0) = Value
        If m_SetValueOperatorEvent Then
            Dim Descriptions(0) As String
            Descriptions(0) = m_SetValueOperatorEventDescription
            Dim Priorities(0) As Integer
            Priorities(0) = m_SetValueOperatorEventPriority
            Dim Groups(0) As String
            Groups(0) = m_SetValueOperatorEventGroup
            ' False and Nothing mean no timestamps are sent; the True flag asks for an operator
            ' event with the configured description, priority and group.
            ModuleOPCSystems.WriteTags(Tags, Values, False, Nothing, True, Descriptions, Priorities, Groups, WriteUserName, WritePassword)
        Else
            ' Unqualified WriteTags resolves to this class's own WriteTags, so the call goes
            ' through localWriteTags, which copies the arrays and checks m_SetValueOperatorEvent
            ' again before reaching ModuleOPCSystems.
            WriteTags(Tags, Values, WriteUserName, WritePassword)
        End If
    End Sub

    ''' <summary>
    ''' Timestamped single-tag writes; the TimeStamp is sent with the value instead of the write
    ''' time.
    ''' </summary>
    Public Sub WriteTag(ByVal Tag As String, ByVal Value As Object, ByVal TimeStamp As Date, ByVal WriteUserName As String, ByVal WritePassword As String)
        localWriteTag(Tag, Value, TimeStamp, WriteUserName, WritePassword)
    End Sub

    Public Sub WriteTag(ByVal Tag As String, ByVal Value As Object, ByVal TimeStamp As Date)
        localWriteTag(Tag, Value, TimeStamp)
    End Sub

    ''' <summary>
    ''' Same as the untimestamped localWriteTag, plus a one-element timestamp array.
    ''' </summary>
    Private Sub localWriteTag(ByVal Tag As String, ByVal Value As Object, ByVal TimeStamp As Date, Optional ByVal WriteUserName As String = "", Optional ByVal WritePassword As String = "")

        Dim Tags(0) As String
        Dim Values(0) As Object
        Dim TimeStamps(0) As Date
        Tags(0) = Tag
        Values(0) = Value
        TimeStamps(0) = TimeStamp
        If m_SetValueOperatorEvent Then
            Dim Descriptions(0) As String
            Descriptions(0) = m_SetValueOperatorEventDescription
            Dim Priorities(0) As Integer
            Priorities(0) = m_SetValueOperatorEventPriority
            Dim Groups(0) As String
            Groups(0) = m_SetValueOperatorEventGroup
            ' The first True says a timestamp array is supplied, the second requests the operator
            ' event.
            ModuleOPCSystems.WriteTags(Tags, Values, True, TimeStamps, True, Descriptions, Priorities, Groups, WriteUserName, WritePassword)
        Else
            ' Resolves to this class's timestamped WriteTags overload, which then reaches
            ' localWriteTags with TimeStamps.
            WriteTags(Tags, Values, TimeStamps, WriteUserName, WritePassword)
        End If
    End Sub


    ''' <summary>
    ''' Public multi-tag writes without timestamps; they are fire-and-forget and return nothing.
    ''' </summary>
    Public Sub WriteTags(ByVal Tags() As String, ByVal Values() As Object, ByVal WriteUserName As String, ByVal WritePassword As String)
        localWriteTags(Tags, Values, WriteUserName, WritePassword)
    End Sub

    Public Sub WriteTags(ByVal Tags() As String, ByVal Values() As Object)
        localWriteTags(Tags, Values)
    End Sub

    ''' <summary>
    ''' A Nothing Tags or Values array returns without writing anything.
    ''' </summary>
    Private Sub localWriteTags(ByVal Tags() As String, ByVal Values() As Object, Optional ByVal WriteUserName As String = "", Optional ByVal WritePassword As String = "")
        If Tags Is Nothing Then Exit Sub
        If Values Is Nothing Then Exit Sub 'Do not add the Tags
        ' Copies are sized from each source array separately, so Tags and Values are not checked
        ' to be the same length here.
        Dim TagArray(Tags.GetLength(0) - 1) As String
        Dim ValuesArray(Values.GetLength(0) - 1) As Object
        Tags.CopyTo(TagArray, 0)
        Values.CopyTo(ValuesArray, 0)
        Dim i As Integer

        ' The operator-event arrays are filled with the same three settings for every tag, so a
        ' five-tag write sends five identical descriptions, priorities and groups.
        If m_SetValueOperatorEvent Then
            Dim Descriptions((Tags.GetLength(0) - 1)) As String
            Dim Priorities((Tags.GetLength(0) - 1)) As Integer
            Dim Groups((Tags.GetLength(0) - 1)) As String
            For i = 0 To (Tags.GetLength(0) - 1)
                Descriptions(i) = m_SetValueOperatorEventDescription
                Priorities(i) = m_SetValueOperatorEventPriority
                Groups(i) = m_SetValueOperatorEventGroup
            Next
            ModuleOPCSystems.WriteTags(TagArray, ValuesArray, False, Nothing, True, Descriptions, Priorities, Groups, WriteUserName, WritePassword)
        Else
            ModuleOPCSystems.WriteTags(TagArray, ValuesArray, WriteUserName, WritePassword)
        End If
    End Sub

    ''' <summary>
    ''' Timestamped multi-tag writes; each element of TimeStamps goes with the tag and value at the
    ''' same index.
    ''' </summary>
    Public Sub WriteTags(ByVal Tags() As String, ByVal Values() As Object, ByVal TimeStamps() As Date, ByVal WriteUserName As String, ByVal WritePassword As String)
        localWriteTags(Tags, Values, TimeStamps, WriteUserName, WritePassword)
    End Sub

    Public Sub WriteTags(ByVal Tags() As String, ByVal Values() As Object, ByVal TimeStamps() As Date)
        localWriteTags(Tags, Values, TimeStamps)
    End Sub

    ''' <summary>
    ''' Same as the untimestamped localWriteTags, with the timestamp array also copied and passed
    ''' on.
    ''' </summary>
    Private Sub localWriteTags(ByVal Tags() As String, ByVal Values() As Object, ByVal TimeStamps() As Date, Optional ByVal WriteUserName As String = "", Optional ByVal WritePassword As String = "")
        If Tags Is Nothing Then Exit Sub
        If Values Is Nothing Then Exit Sub
        Dim TagsArray(Tags.GetLength(0) - 1) As String
        Dim ValuesArray(Values.GetLength(0) - 1) As Object
        Dim TimeStampsArray(TimeStamps.GetLength(0) - 1) As Date
        Tags.CopyTo(TagsArray, 0)
        Values.CopyTo(ValuesArray, 0)
        TimeStamps.CopyTo(TimeStampsArray, 0)
        Dim i As Integer
        If m_SetValueOperatorEvent Then
            Dim Descriptions((Tags.GetLength(0) - 1)) As String
            Dim Priorities((Tags.GetLength(0) - 1)) As Integer
            Dim Groups((Tags.GetLength(0) - 1)) As String
            For i = 0 To (Tags.GetLength(0) - 1)
                Descriptions(i) = m_SetValueOperatorEventDescription
                Priorities(i) = m_SetValueOperatorEventPriority
                Groups(i) = m_SetValueOperatorEventGroup
            Next
            ' The first True marks TimeStampsArray as present, the second requests the operator
            ' event.
            ModuleOPCSystems.WriteTags(TagsArray, ValuesArray, True, TimeStampsArray, True, Descriptions, Priorities, Groups, WriteUserName, WritePassword)
        Else
            ModuleOPCSystems.WriteTags(TagsArray, ValuesArray, TimeStampsArray, WriteUserName, WritePassword)
        End If
    End Sub


    ''' <summary>
    ''' Builds the instance key from 16 bytes of cryptographic randomness so that instances on one
    ''' machine, or several clients of one service, are very unlikely to share a key.
    ''' </summary>
    Private Sub CreateNewGUID()
        Dim binGuid(15) As Byte

        Dim RngCrypto As New RNGCryptoServiceProvider()
        RngCrypto.GetBytes(binGuid) ' Get random bytes between 0 and 255.
        RngCrypto.Dispose()

        ' Guid(Byte()) takes the bytes as they are, so the key is random-formatted text in the
        ' usual 36-character Guid string form rather than a generated version-4 Guid.
        Dim newGuid As New Guid(binGuid)
        m_InstanceGUID = newGuid.ToString
    End Sub

    ''' <summary>
    ''' Callback for subscribed tags. It only queues the flat packet, four entries per tag, and
    ''' leaves the parsing to the timer thread, so the caller is not held up by event handlers.
    ''' </summary>
    Friend Sub UpdateValues(ByVal ClientPacketUpdateRate As Integer, ByVal ValuesArray() As Object)
        SyncLock m_DataQueue.SyncRoot
            m_DataQueue.Enqueue(ValuesArray)
        End SyncLock

        ' The timer follows the service's packet rate; for example a rate of 250 calls Change(250,
        ' 250), so the next tick comes 250 ms later and then every 250 ms, and the rate is stored
        ' so equal rates do not reschedule.
        If m_LastClientPacketRate <> ClientPacketUpdateRate Then
            ProcessValuesTimer.Change(ClientPacketUpdateRate, ClientPacketUpdateRate)
            m_LastClientPacketRate = ClientPacketUpdateRate
        End If
    End Sub

    ''' <summary>
    ''' Callback for the "SyncRead" key. Packets go to m_SyncReadDataQueue and are consumed by
    ''' SyncReadTags or the confirmed write, not by ProcessValuesMaster; the shared timer is still
    ''' retuned to the reported rate.
    ''' </summary>
    Friend Sub UpdateSyncReadValues(ByVal ClientPacketUpdateRate As Integer, ByVal ValuesArray() As Object)
        SyncLock m_SyncReadDataQueue.SyncRoot
            m_SyncReadDataQueue.Enqueue(ValuesArray)
        End SyncLock

        If m_LastClientPacketRate <> ClientPacketUpdateRate Then
            ProcessValuesTimer.Change(ClientPacketUpdateRate, ClientPacketUpdateRate)
            m_LastClientPacketRate = ClientPacketUpdateRate
        End If
    End Sub

    ''' <summary>
    ''' Submits one read request, then polls for its reply. The request id is the instance key plus
    ''' a counter, for example key &amp; "7", so the reply can be fetched by that id. Each item's
    ''' value comes back with an error code the service supplies.
    ''' </summary>
    <System.ComponentModel.Description("This is a synchronous read to the OPC Systems Service.  This is a blocking call and should only be called one at a time.  Not as efficient as using the data change events with AddTags method for continuous monitoring.  Returns the OPC Item values.  The Errors array will be set to 0 for success, 1 for bad quality, 2 for timeout response.  The Timeout is in milliseconds.")> _
    Public Function ReadOPCItems(ByVal NetworkNode As String, ByVal OPCItems() As String, ByRef Errors() As Integer, Optional ByVal Timeout As Integer = 10000) As Object()
        ' A Nothing item list returns Nothing and leaves the ByRef Errors array as it was.
        If OPCItems Is Nothing Then Return Nothing
        ' An empty node name defaults to the local machine.
        If NetworkNode = "" Then NetworkNode = "localhost"
        Dim WriteParameters() As Object
        Dim ReturnValues() As Object
        Dim StrReturn() As String

        Dim i As Integer
        Dim Count As Integer = OPCItems.GetLength(0)
        Dim ReadCount As Integer
        Dim Done As Boolean

        Dim ReturnValuesArray() As Object
        Dim ReturnOPCItemArray() As Object
        Dim ReturnArray(Count - 1) As Object
        ' Errors is reallocated to one entry per item, starting at 0, before anything can fail, so
        ' every return below hands back an Errors array of the same length as OPCItems.
        ReDim Errors(Count - 1)
        Dim Started As Date = Now

        ' With zero items ReturnArray and Errors are empty arrays and no request is sent.
        If OPCItems.GetLength(0) < 1 Then Return ReturnArray

        ReturnValues = New Object() {}
        ReadCount = 0

        ' The counter is incremented, then reset to 0 once it passes 2147483645, so it never
        ' reaches Integer.MaxValue and the increment cannot overflow; after 2147483645 the next id
        ' uses 0.
        m_ReadOPCItemCount += 1
        If m_ReadOPCItemCount > 2147483645 Then m_ReadOPCItemCount = 0
        Dim ReadOPCItemCount As Integer = m_ReadOPCItemCount
        ' Request layout is {1, request id, item names, timeout in ms}; Timeout is passed to the
        ' service and not measured by the polling loop below.
        WriteParameters = New Object() {1, m_InstanceGUID & ReadOPCItemCount.ToString, OPCItems, Timeout}
        StrReturn = SetReadOPCItems(NetworkNode, WriteParameters)
        ' Any first status other than "Success" fails the whole call with code 2 for every item
        ' and a ReturnArray of Nothing values.
        If StrReturn(0) <> "Success" Then
            For i = 0 To (Count - 1)
                Errors(i) = 2
            Next
            Return ReturnArray
        End If
        Done = False
        ' Polls every 100 ms. DoEvents keeps the UI thread's message loop running while it waits,
        ' so form events can run re-entrantly during this call.
        Do While Not Done
            ReturnValuesArray = GetReadOPCItems(NetworkNode, m_InstanceGUID & ReadOPCItemCount.ToString)
            If ReturnValuesArray Is Nothing Then
                For i = 0 To (Count - 1)
                    Errors(i) = 2
                Next
                Return ReturnArray
            End If
            If ReturnValuesArray.GetLength(0) < 1 Then
                For i = 0 To (Count - 1)
                    Errors(i) = 2
                Next
                Return ReturnArray
            End If
            If ReturnValuesArray(0) = "Error" Then
                For i = 0 To (Count - 1)
                    Errors(i) = 2
                Next
                Return ReturnArray
            End If
            ' "Timeout" and "Ready" both carry a result in element 1, a flat array of value and
            ' error-code pairs; other statuses, such as a pending one, fall through to sleep and
            ' poll again.
            If ReturnValuesArray(0) = "Timeout" Or ReturnValuesArray(0) = "Ready" Then
                ReturnOPCItemArray = ReturnValuesArray(1)
                ' Pairs are counted as half the flat length, for example six entries give three
                ' items; a count that differs from the request marks every item 2.
                ReadCount = ReturnOPCItemArray.GetLength(0) / 2
                If ReadCount <> Count Then
                    For i = 0 To (Count - 1)
                        Errors(i) = 2
                    Next
                    Return ReturnArray
                End If
                ' Item i takes its value from index 2*i and its error code from index 2*i+1; for i
                ' = 1 that is indexes 2 and 3.
                For i = 0 To (Count - 1)
                    ReturnArray(i) = ReturnOPCItemArray((i * 2))
                    Errors(i) = CInt(ReturnOPCItemArray(((i * 2) + 1)))
                Next
                Return ReturnArray
            End If
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(100)
        Loop
        Return ReturnArray
    End Function

    ''' <summary>
    ''' Write counterpart of ReadOPCItems, using its own request counter and the same
    ''' submit-then-poll pattern; on a matching reply it returns the service's own code array
    ''' instead of ReturnArray.
    ''' </summary>
    <System.ComponentModel.Description("This is a synchronous write to OPC Items on OPC Servers.  This is a blocking call and should only be called one at a time.  Returns the status of success or failure as integers..  The Errors array will be set to 0 for success, 1 for failure, 2 for timeout response, 3 for invalid array size.  The Timeout is in milliseconds and the default is 10 seconds.")> _
    Public Function WriteOPCItems(ByVal NetworkNode As String, ByVal OPCItems() As String, ByVal WriteValues() As Object, Optional ByVal Timeout As Integer = 10000) As Integer()
        If OPCItems Is Nothing Then Return Nothing 'do not add the Tags
        Dim WriteParameters() As Object
        Dim Returnvalue() As Object
        Dim StrReturn() As String
        Dim i As Integer
        Dim Count As Integer = OPCItems.GetLength(0)
        Dim WriteCount As Integer
        Dim Done As Boolean
        Dim ReturnArray(Count - 1) As Integer
        Dim Started As Date
        Dim ReturnCount As Integer
        Dim WriteReturnValues() As Integer
        ' A missing or wrongly sized values array returns code 3 for every item without contacting
        ' the service.
        If WriteValues Is Nothing Then
            For i = 0 To (Count - 1)
                ReturnArray(i) = 3 'Invalid Array Size
            Next
            Return ReturnArray
        Else
            If (Count <> WriteValues.GetLength(0)) Then
                For i = 0 To (Count - 1)
                    ReturnArray(i) = 3 'Invalid Array Size
                Next
                Return ReturnArray
            End If
        End If

        ' The empty-node default is applied only after the array checks, so those checks do not
        ' depend on NetworkNode.
        If NetworkNode = "" Then NetworkNode = "localhost"

        Started = Now
        If OPCItems.GetLength(0) < 1 Then Return ReturnArray

        WriteCount = 0

        ' Same wrap rule as the read counter: ids run up to 2147483645, then restart at 0.
        m_WriteOPCItemCount += 1
        If m_WriteOPCItemCount > 2147483645 Then m_WriteOPCItemCount = 0
        Dim WriteOPCItemCount As Integer = m_WriteOPCItemCount
        ' Write request layout is {1, request id, item names, values, timeout in ms}.
        WriteParameters = New Object() {1, m_InstanceGUID & WriteOPCItemCount.ToString, OPCItems, WriteValues, Timeout}
        StrReturn = SetWriteOPCItems(NetworkNode, WriteParameters)
        If StrReturn(0) <> "Success" Then
            For i = 0 To (Count - 1)
                ReturnArray(i) = 2 'Timeout or Failure
            Next
            Return ReturnArray
        End If
        Done = False
        Do While Not Done
            Returnvalue = GetWriteOPCItems(NetworkNode, m_InstanceGUID & WriteOPCItemCount.ToString)
            If Returnvalue Is Nothing Then
                For i = 0 To (Count - 1)
                    ReturnArray(i) = 2 'Timeout or Failure
                Next
                Return ReturnArray
            End If
            If Returnvalue.GetLength(0) < 1 Then
                For i = 0 To (Count - 1)
                    ReturnArray(i) = 2 'Nothing
                Next
                Return ReturnArray
            End If
            If Returnvalue(0) = "Error" Then
                For i = 0 To (Count - 1)
                    ReturnArray(i) = 2 'Timeout or Failure
                Next
                Return ReturnArray
            End If
            ' On "Timeout" or "Ready", element 1 is taken as an Integer array of per-item codes; a
            ' length that differs from the request gives code 3 for every item.
            If Returnvalue(0) = "Timeout" Or Returnvalue(0) = "Ready" Then
                WriteReturnValues = Returnvalue(1)
                ReturnCount = WriteReturnValues.GetLength(0)
                If ReturnCount <> Count Then
                    'Errors
                    For i = 0 To (Count - 1)
                        ReturnArray(i) = 3 'Count conflict
                    Next
                    Return ReturnArray
                End If
                Return WriteReturnValues
            End If
            ' Pumps messages and waits 100 ms between polls, as in ReadOPCItems.
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(100)
        Loop
        Return ReturnArray
    End Function

    ''' <summary>
    ''' Subscribes the tags temporarily under the "SyncRead" key and waits until each has appeared
    ''' in at least one packet or Timeout ms have passed. A tag is answered by any packet that names
    ''' it, good or bad.
    ''' </summary>
    <System.ComponentModel.Description("This is a synchronous read to the OPC Systems Service.  Not as efficient as using the data change events with AddTags method.  Returns the tag values.  The Errors array will be set to 0 for success, 1 for bad quality, 2 for timeout response.  The Timeout is in milliseconds.")> _
    Public Function SyncReadTags(ByVal Tags() As String, ByRef Errors() As Integer, Optional ByVal Timeout As Integer = 10000) As Object()
        If Tags Is Nothing Then Return Nothing

        Dim ii As Integer
        Dim Count As Integer = Tags.GetLength(0)
        Dim i As Integer
        Dim Tag As String
        Dim ReturnArray(Count - 1) As Object
        ' Errors is reallocated to the length of Tags before the empty check, so an empty Tags
        ' array gets empty results.
        ReDim Errors(Count - 1)
        Dim Started As Date = Now

        If Tags.GetLength(0) < 1 Then Return ReturnArray

        Dim Name As String
        Dim TimeOutHash As New Hashtable
        Dim ValuesHash As New Hashtable
        Dim ValuesHashGood As New Hashtable
        Dim ReturnValues() As Object = New Object() {}
        Dim ReturnCount As Integer = 0
        Dim Value As Object
        Dim Quality As Boolean
        Dim ReturnValuesArray() As Object
        Dim ReturnValuesCount As Integer
        ' Duplicate names are tracked once; in the final loop each occurrence is answered from the
        ' same hash entry, so duplicates get the same value and code.
        For Each Tag In Tags
            If Not (TimeOutHash.Contains(Tag)) Then
                TimeOutHash.Add(Tag, Tag)
                ValuesHash.Add(Tag, Nothing)
                ValuesHashGood.Add(Tag, False)
            End If
        Next
        '//Clear sync read queue
        SyncLock m_SyncReadDataQueue.SyncRoot
            ' Clearing before registering drops packets left over from an earlier sync call, so
            ' only replies arriving after this point count.
            m_SyncReadDataQueue.Clear()
        End SyncLock
        If Tags.GetLength(0) > 0 Then
            m_SyncReadDataUsed = True
            ' Marking m_SyncReadDataUsed makes Dispose unregister the "SyncRead" key; this method
            ' adds registrations but never removes them.
            AddDataControlGUID(Tags, m_InstanceGUID & "SyncRead", SyncReadControlUpdateDelegate)
        End If

        ' TimeOutHash holds the tags still waiting; each pass drains the whole queue under its
        ' lock and then parses the packets outside the lock.
        Do While TimeOutHash.Count > 0

            SyncLock m_SyncReadDataQueue.SyncRoot
                If m_SyncReadDataQueue.Count > 0 Then
                    ReturnCount = m_SyncReadDataQueue.Count
                    ReturnValues = New Object(ReturnCount - 1) {}
                    m_SyncReadDataQueue.CopyTo(ReturnValues, 0)
                    m_SyncReadDataQueue.Clear()
                End If
            End SyncLock
            ' Packets use the same four-entry layout as the main subscription: name, value,
            ' quality, timestamp at offsets 0 to 3.
            If ReturnCount > 0 Then
                For i = 0 To (ReturnCount - 1)
                    ReturnValuesArray = ReturnValues(i)
                    ReturnValuesCount = ReturnValuesArray.GetLength(0) / 4
                    For ii = 0 To (ReturnValuesCount - 1) Step 1
                        Name = CType(ReturnValuesArray((ii * 4)), String)
                        ' Names not asked for in this call are skipped, since the "SyncRead" key
                        ' may still carry tags from earlier calls.
                        If ValuesHash.Contains(Name) Then
                            If TimeOutHash.Contains(Name) Then
                                TimeOutHash.Remove(Name)
                            End If
                            Value = ReturnValuesArray(((ii * 4) + 1))
                            Quality = CType(ReturnValuesArray(((ii * 4) + 2)), Boolean)
                            ValuesHashGood(Name) = Quality
                            ' A bad-quality reply marks the tag answered with quality False but
                            ' keeps the value already stored, Nothing if no good value came, so
                            ' the caller gets Nothing with code 1.
                            If Quality Then
                                ValuesHash(Name) = Value
                            End If
                        End If
                    Next
                Next
            End If
            If TimeOutHash.Count < 1 Then
                Exit Do
            End If
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(10)
            ' Elapsed time is measured with Now against the start; a negative span, meaning the
            ' clock went back, ends the wait instead of blocking on a time that may not come.
            Dim Finished As Date = Now
            Dim ElapseTime As System.TimeSpan = Finished.Subtract(Started)
            If ElapseTime.TotalMilliseconds < 0 Then
                Exit Do 'Should never happen.
            End If
            If ElapseTime.TotalMilliseconds > Timeout Then Exit Do
        Loop
        Dim Last As Integer
        ' Results follow the caller's order: unanswered tags get Nothing and code 2, answered ones
        ' code 0 for good quality or 1 for bad. For example, A good with 5 and B bad give {5,
        ' Nothing} and {0, 1}.
        For Last = 0 To (Count - 1) Step 1
            Name = Tags(Last)
            ReturnArray(Last) = ValuesHash(Name)
            If TimeOutHash.Contains(Name) Then
                'Timed Out
                ReturnArray(Last) = Nothing
                Errors(Last) = 2
            Else
                If CType(ValuesHashGood(Name), Boolean) Then
                    Errors(Last) = 0
                Else
                    Errors(Last) = 1
                End If
            End If
        Next
        Return ReturnArray
    End Function

    <System.ComponentModel.Description("This is a synchronous write to the OPC Systems Service.  Not as efficient as using the WriteTags method and then confirm values with the AddTags method.  Returns an array of error codes for each tag.  The Errors array will be set to 0 for success, 1 for service not reachable, 2 if values array is not the same size as the Tags array.  Nothing if Tags Array is nothing.")> _
    Public Function SyncWriteTags(ByVal Tags() As String, ByVal Values() As Object, ByVal WriteUserName As String, ByVal WritePassword As String) As Integer()
        Return localSyncWriteTags(Tags, Values, WriteUserName, WritePassword)
    End Function

    <System.ComponentModel.Description("This is a synchronous write to the OPC Systems Service.  Not as efficient as using the WriteTags method and then confirm values with the AddTags method.  Returns an array of error codes for each tag.  The Errors array will be set to 0 for success, 1 for service not reachable, 2 if values array is not the same size as the Tags array.  Nothing if Tags Array is nothing.")> _
    Public Function SyncWriteTags(ByVal Tags() As String, ByVal Values() As Object) As Integer()
        Return localSyncWriteTags(Tags, Values)
    End Function

    ''' <summary>
    ''' Nothing Tags returns Nothing; a missing or wrongly sized Values array returns code 2 for
    ''' every tag without writing.
    ''' </summary>
    Private Function localSyncWriteTags(ByVal Tags() As String, ByVal Values() As Object, Optional ByVal WriteUserName As String = "", Optional ByVal WritePassword As String = "") As Integer()
        If Tags Is Nothing Then Return Nothing

        Dim Count As Integer = Tags.GetLength(0)
        Dim ValuesCount As Integer
        Dim ReturnValues(Count - 1) As Integer
        Dim i As Integer
        '2 - Values array does not equal Tags Array
        If Values Is Nothing Then
            For i = 0 To (Count - 1) Step 1
                ReturnValues(i) = 2 '2 - Values array does not equal Tags Array
            Next
            Return ReturnValues
        Else
            ValuesCount = Values.GetLength(0)
            If Count <> ValuesCount Then
                For i = 0 To (Count - 1) Step 1
                    ReturnValues(i) = 2 '2 - Values array does not equal Tags Array
                Next
                Return ReturnValues
            End If
            ' Operator-event settings are copied into per-tag arrays exactly as in localWriteTags,
            ' and the result of SyncWriteWriteValues is returned unchanged.
            If m_SetValueOperatorEvent Then
                Dim Des(Count - 1) As String
                Dim Pri(Count - 1) As Integer
                Dim grp(Count - 1) As String
                For i = 0 To (Count - 1)
                    Des(i) = m_SetValueOperatorEventDescription
                    Pri(i) = m_SetValueOperatorEventPriority
                    grp(i) = m_SetValueOperatorEventGroup
                Next
                Return SyncWriteWriteValues(Tags, Values, False, Nothing, True, Des, Pri, grp, WriteUserName, WritePassword)
            Else
                Return SyncWriteWriteValues(Tags, Values, False, Nothing, False, Nothing, Nothing, Nothing, WriteUserName, WritePassword)
            End If
        End If
    End Function

    ''' <summary>
    ''' Public confirmed writes; the overload without credentials defaults to a 10000 ms timeout and
    ''' a deadband of 0.0001.
    ''' </summary>
    <System.ComponentModel.Description("This is a blocking write method to wait for the values that are written to be returned back from the service with full confirmation.  Returns an array of error codes for each tag.  The Errors array will be set to 0 for success, 1 for service not reachable during write, 2 if the value returned was never equal to the desired value or within the deadband for Double and Single values within the timeout period. 3 if values array is not the same size as the Tags array.  Nothing if Tags Array is nothing.")> _
    Public Function SyncWriteTagsWithConfirmation(ByVal Tags() As String, ByVal Values() As Object, ByVal Timeout As Integer, ByVal FloatDeadband As Double, ByVal WriteUserName As String, ByVal WritePassword As String) As Integer()
        Return localSyncWriteTagsWithConfirmation(Tags, Values, Timeout, FloatDeadband, WriteUserName, WritePassword)
    End Function

    <System.ComponentModel.Description("This is a blocking write method to wait for the values that are written to be returned back from the service with full confirmation.  Returns an array of error codes for each tag.  The Errors array will be set to 0 for success, 1 for service not reachable during write, 2 if the value returned was never equal to the desired value or within the deadband for Double and Single values within the timeout period. 3 if values array is not the same size as the Tags array.  Nothing if Tags Array is nothing.")> _
    Public Function SyncWriteTagsWithConfirmation(ByVal Tags() As String, ByVal Values() As Object, Optional ByVal Timeout As Integer = 10000, Optional ByVal FloatDeadband As Double = 0.0001) As Integer()
        Return localSyncWriteTagsWithConfirmation(Tags, Values, Timeout, FloatDeadband)
    End Function


    ''' <summary>
    ''' Writes synchronously, then subscribes the written tags under the "SyncRead" key and waits
    ''' until each reports a good value matching what was written. Only tags whose write code was 0
    ''' are monitored. A tag that never matches before Timeout has its code changed to 2 in the
    ''' array that is returned.
    ''' </summary>
    Private Function localSyncWriteTagsWithConfirmation(ByVal Tags() As String, ByVal Values() As Object, Optional ByVal Timeout As Integer = 10000, Optional ByVal FloatDeadband As Double = 0.0001, Optional ByVal WriteUserName As String = "", Optional ByVal WritePassword As String = "") As Integer()
        If Tags Is Nothing Then Return Nothing

        Dim i As Integer
        Dim ii As Integer
        Dim Count As Integer = Tags.GetLength(0)
        Dim Tag As String
        Dim ReturnArray(Count - 1) As Integer
        If Count < 1 Then Return ReturnArray

        Dim Name As String
        Dim TimeOutHash As Hashtable
        Dim LastValueHash As Hashtable
        Dim ReturnValues() As Object = New Object() {}
        Dim ReturnCount As Integer = 0
        Dim Value As Object
        Dim Quality As Boolean
        Dim ReturnValuesArray() As Object
        Dim ReturnValuesCount As Integer
        Dim ExpectedValue As Object

        Dim TagsToMonitor As New ArrayList
        Dim TagsToMonitorHash As Hashtable
        Dim WriteReturnValues() As Integer

        ' A Nothing Values array yields code 2 for every tag while a length mismatch yields code
        ' 3, matching the codes in the description text.
        If Values Is Nothing Then
            For i = 0 To (Count - 1) Step 1
                ReturnArray(i) = 2 '2 Values array not equal to Tags Array
            Next
            Return ReturnArray
        Else
            Dim ValuesCount As Integer = Values.GetLength(0)
            If Count <> ValuesCount Then
                For i = 0 To (Count - 1) Step 1
                    ReturnArray(i) = 3 'Values array not equal to Tags Array
                Next
                Return ReturnArray
            End If
        End If


        If m_SetValueOperatorEvent Then
            Dim Descriptions(Count - 1) As String
            Dim Priorities(Count - 1) As Integer
            Dim Groups(Count - 1) As String
            For i = 0 To (Count - 1)
                Descriptions(i) = m_SetValueOperatorEventDescription
                Priorities(i) = m_SetValueOperatorEventPriority
                Groups(i) = m_SetValueOperatorEventGroup
            Next
            WriteReturnValues = SyncWriteWriteValues(Tags, Values, False, Nothing, True, Descriptions, Priorities, Groups, WriteUserName, WritePassword)
        Else
            WriteReturnValues = SyncWriteWriteValues(Tags, Values, False, Nothing, False, Nothing, Nothing, Nothing, WriteUserName, WritePassword)
        End If

        ' Every tag is written, then the ones whose write code is 0 are indexed. TagsToMonitor
        ' lists them, LastValueHash holds the expected value per tag, and TagsToMonitorHash holds
        ' the tag's position, so a timeout can set the right entry in WriteReturnValues.
        ReDim ReturnValues(Count - 1)
        Dim started1 As Date = Now
        LastValueHash = New Hashtable
        TagsToMonitorHash = New Hashtable
        For i = 0 To (Count - 1) Step 1
            If WriteReturnValues(i) = 0 Then
                Tag = Tags(i)
                TagsToMonitor.Add(Tag)
                LastValueHash.Add(Tag, Values(i))
                TagsToMonitorHash.Add(Tag, i)
            End If
        Next
        ' If no write succeeded there is nothing to confirm, and the write codes are returned as
        ' they are.
        If TagsToMonitor.Count < 1 Then
            Return WriteReturnValues
        End If

        TimeOutHash = New Hashtable
        Dim QueuedReplies() As Object = New Object() {}
        ReturnCount = 0
        ' The deadline uses UtcNow so local clock changes such as daylight saving do not move it;
        ' for example Timeout 10000 gives a stop time 10 s after the write returned.
        Dim writeTime As Date = Date.UtcNow
        Dim Stoptime As Date = writeTime.AddMilliseconds(Timeout)
        For Each Tag In TagsToMonitor
            If Not (TimeOutHash.Contains(Tag)) Then
                TimeOutHash.Add(Tag, Tag)
            End If
        Next
        '//Clear sync read queue
        SyncLock m_SyncReadDataQueue.SyncRoot
            ' Stale packets from earlier sync calls are discarded so an old value cannot confirm
            ' this write.
            m_SyncReadDataQueue.Clear()
        End SyncLock
        If Tags.GetLength(0) > 0 Then
            m_SyncReadDataUsed = True
            ' Only the monitored tags are registered, converted from the ArrayList to a String
            ' array.
            AddDataControlGUID(CType(TagsToMonitor.ToArray(GetType(String)), String()), m_InstanceGUID & "SyncRead", SyncReadControlUpdateDelegate)
        End If
        Dim CurrentTime As Date
        Do While TimeOutHash.Count > 0
            CurrentTime = Date.UtcNow
            ' Past the deadline, or with the clock set back before the write time, every tag still
            ' pending gets code 2 and the wait ends.
            If CurrentTime > Stoptime Or CurrentTime < writeTime Then
                'Timed Out
                For Each de As DictionaryEntry In TimeOutHash
                    Tag = CStr(de.Key)
                    i = CInt(TagsToMonitorHash(Tag))
                    WriteReturnValues(i) = 2
                Next
                Exit Do
            End If
            SyncLock m_SyncReadDataQueue.SyncRoot
                If m_SyncReadDataQueue.Count > 0 Then
                    ReturnCount = m_SyncReadDataQueue.Count
                    QueuedReplies = New Object(ReturnCount - 1) {}
                    m_SyncReadDataQueue.CopyTo(QueuedReplies, 0)
                    m_SyncReadDataQueue.Clear()
                End If
            End SyncLock
            ' The queue is drained under its lock and parsed outside it; bad-quality entries are
            ' ignored, so they neither confirm nor fail a tag.
            If ReturnCount > 0 Then
                For i = 0 To (ReturnCount - 1)
                    ReturnValuesArray = QueuedReplies(i)
                    ReturnValuesCount = ReturnValuesArray.GetLength(0) / 4
                    For ii = 0 To (ReturnValuesCount - 1) Step 1
                        Name = CType(ReturnValuesArray((ii * 4)), String)
                        If LastValueHash.Contains(Name) Then
                            Quality = CType(ReturnValuesArray(((ii * 4) + 2)), Boolean)
                            If Quality Then 'Good Quality
                                Try
                                    Value = ReturnValuesArray(((ii * 4) + 1))
                                    ExpectedValue = LastValueHash(Name)
                                    ' Doubles and Singles match within the deadband on either
                                    ' side. For example, expected 10.0, deadband 0.0001 and
                                    ' returned 10.00005 give 10.00015 >= 10 and 9.99995 <= 10, so
                                    ' the tag is confirmed.
                                    If Value.GetType Is GetType(Double) Or Value.GetType Is GetType(Single) Then
                                        If (((Value + FloatDeadband) >= ExpectedValue) And ((Value - FloatDeadband) <= ExpectedValue)) Then
                                            If TimeOutHash.Contains(Name) Then
                                                TimeOutHash.Remove(Name)
                                            End If
                                        End If
                                    Else
                                        ' Other types are compared with late-bound equality; if a
                                        ' comparison throws, the exception is swallowed and the
                                        ' tag stays pending until it matches or times out.
                                        If Value = ExpectedValue Then
                                            If TimeOutHash.Contains(Name) Then
                                                TimeOutHash.Remove(Name)
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    'Don't care about this error
                                End Try
                            End If
                        End If
                    Next
                Next
            End If
            If TimeOutHash.Count < 1 Then
                Exit Do
            End If
            ' Pumps messages and waits 10 ms between passes, like SyncReadTags.
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        Loop
        ' The result holds the original write codes, with 2 in place of 0 for tags that were
        ' written but not confirmed in time.
        Return WriteReturnValues
    End Function


    ''' <summary>
    ''' Timer callback that turns queued packets into events. It raises events only for tags in
    ''' m_Tags: on first arrival, on a good value that differs, or on a quality flip. Changes are
    ''' collected so one ValuesChangedAll follows the per-tag events.
    ''' </summary>
    Private Sub ProcessValuesMaster(ByVal state As Object)
        ' Plain Boolean flag, set here and cleared at the end, so a tick that starts while one is
        ' running returns and leaves its packets queued for the next tick.
        If m_InProcessValuesMaster Then Exit Sub 'Do not have two threads in this area!
        m_InProcessValuesMaster = True

        Dim ValuesToBeSent As New Queue
        Dim ReturnValues() As Object = New Object() {}


        Dim y As ClassReceivedTagOPCControls
        Dim NewReceivedTag As ClassReceivedTagOPCControls

        Dim ReturnCount As Integer = 0
        Dim ReturnItemsList As Integer

        Dim SendUpdate As Boolean
        Dim Quality As Boolean
        Dim AlreadyUpdated As Boolean

        Dim KeyName As String
        Dim TimeStamp As Date

        Dim Value As Object

        Dim ReturnValuesArray() As Object
        Dim ReturnValueCount As Integer
        Dim ex As Exception

        Dim i As Integer
        Dim ivalue As Integer


        ' All packets are copied and the queue emptied under its lock, so UpdateValues can keep
        ' queuing while this tick works on its copy.
        SyncLock m_DataQueue.SyncRoot
            If m_DataQueue.Count > 0 Then
                ReturnCount = m_DataQueue.Count
                ReDim ReturnValues(ReturnCount - 1)
                m_DataQueue.CopyTo(ReturnValues, 0)
                m_DataQueue.Clear()
            End If
        End SyncLock

        If ReturnCount > 0 Then
            ' Both tag tables stay locked while events are raised, so handlers that call AddTag or
            ' RemoveTag on another thread wait until the tick ends.
            SyncLock m_ReceivedTags.SyncRoot
                SyncLock m_Tags.SyncRoot
                    For i = 0 To (ReturnCount - 1)
                        ReturnValuesArray = CType(ReturnValues(i), Object())
                        ' Each packet holds four entries per tag; for example a length of 12 gives
                        ' three tags, the second starting at index 4.
                        ReturnValueCount = (ReturnValuesArray.GetLength(0) / 4)

                        For ReturnItemsList = 0 To (ReturnValueCount - 1)

                            ' Packets can still name tags removed after they were queued; the
                            ' m_Tags check below drops those.
                            KeyName = CType(ReturnValuesArray(ReturnItemsList * 4), String)

                            'Skip if tag not in real list
                            If m_Tags.Contains(KeyName) Then
                                Value = ReturnValuesArray((ReturnItemsList * 4) + 1)
                                Quality = CType(ReturnValuesArray((ReturnItemsList * 4) + 2), Boolean)
                                TimeStamp = CType(ReturnValuesArray((ReturnItemsList * 4) + 3), Date)

                                'Not in Received Tags, Add Event, add value
                                If Not m_ReceivedTags.Contains(KeyName) Then

                                    ' First packet for a tag since it was added always raises both
                                    ' per-tag events and joins the batch, whatever its quality.
                                    RaiseEvent ValuesChanged(KeyName, Value, Quality)
                                    RaiseEvent ValuesChangedWithTimeStamp(KeyName, Value, Quality, TimeStamp)

                                    NewReceivedTag = New ClassReceivedTagOPCControls(KeyName, Value, Quality, TimeStamp)

                                    ValuesToBeSent.Enqueue(NewReceivedTag)
                                    ' A separate object goes into the cache so later updates to
                                    ' the cache entry do not change the queued batch entry.
                                    m_ReceivedTags.Add(KeyName, New ClassReceivedTagOPCControls(KeyName, Value, Quality, TimeStamp))
                                Else
                                    'Exists in received tags.  Add event if value changes only
                                    y = CType(m_ReceivedTags.Item(KeyName), ClassReceivedTagOPCControls)
                                    SendUpdate = False

                                    AlreadyUpdated = False
                                    ' While quality stays bad, the cached value and timestamp are
                                    ' updated silently and no event is raised.
                                    If Not y.Quality And Not Quality Then
                                        y.Value = Value
                                        y.Quality = Quality
                                        y.TimeStamp = TimeStamp
                                        AlreadyUpdated = True
                                    End If
                                    If Not AlreadyUpdated Then
                                        Try
                                            If y.Quality And Quality Then
                                                ' Both qualities are good at this point, so only a
                                                ' value that differs from the cached one raises an
                                                ' event; a new timestamp on an equal value does not.
                                                If y.Value <> Value Or Not y.Quality = Quality And Not y.TimeStamp = TimeStamp Then
                                                    SendUpdate = True
                                                End If
                                            Else
                                                ' Any quality change, good to bad or bad to good,
                                                ' raises an event even if the value is the same.
                                                If y.Quality <> Quality Then SendUpdate = True
                                            End If
                                        Catch ex
                                            ' A comparison that throws, for example between types
                                            ' that cannot be compared with <>, is treated as a
                                            ' change so the update is not lost.
                                            SendUpdate = True
                                        End Try

                                        If SendUpdate Then
                                            ' Events fire before the cache is updated, and the
                                            ' cache then holds the value just reported.
                                            RaiseEvent ValuesChanged(KeyName, Value, Quality)
                                            RaiseEvent ValuesChangedWithTimeStamp(KeyName, Value, Quality, TimeStamp)

                                            ValuesToBeSent.Enqueue(New ClassReceivedTagOPCControls(KeyName, Value, Quality, TimeStamp))

                                            'Update the last received value
                                            y.Value = Value
                                            y.Quality = Quality
                                            y.TimeStamp = TimeStamp
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                End SyncLock
            End SyncLock
        End If
        ' Builds the batch arrays in the same order the per-tag events were raised during this
        ' tick.
        If ValuesToBeSent.Count > 0 Then
            ivalue = ValuesToBeSent.Count
            Dim ChangedTags(ivalue - 1) As String
            Dim ChangedValues(ivalue - 1) As Object
            Dim ChangedQualities(ivalue - 1) As Boolean
            Dim ChangedTimeStamps(ivalue - 1) As Date
            For i = 0 To (ivalue - 1)
                NewReceivedTag = CType(ValuesToBeSent.Dequeue, ClassReceivedTagOPCControls)
                ChangedTags(i) = NewReceivedTag.Name
                ChangedValues(i) = NewReceivedTag.Value
                ChangedQualities(i) = NewReceivedTag.Quality
                ChangedTimeStamps(i) = NewReceivedTag.TimeStamp
            Next
            ' Raised only when this tick produced at least one change.
            RaiseEvent ValuesChangedAll(ChangedTags, ChangedValues, ChangedQualities, ChangedTimeStamps)
        End If
        ' Clearing the flag lets the next tick process again; it is not reset if an event handler
        ' throws.
        m_InProcessValuesMaster = False 'Done processing, can allow process again
    End Sub


End Class
