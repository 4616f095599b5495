''' <summary>
''' Tracks the state of one network node: the set of source tags requested from it, plus flags, a
''' packet rate and timestamps that other code reads and sets directly. The tag set is kept twice. A
''' Hashtable is used for duplicate checks, and a String array is rebuilt from the Hashtable's keys
''' after each change. Both are only changed while holding the Hashtable's SyncRoot. AddSourceTags
''' merges into the existing set, or hands off to the SourceTags setter when the set is empty.
''' RemoveSourceTags always raises both its own NeedsRegularRefresh and the module-wide flag, even
''' when nothing was removed.
''' </summary>
Friend Class ClassClientTagsNetworkNodeInfo
    Private m_NetworkNode As String
    ''' <summary>
    ''' Keys and values are both the tag name, so Contains gives the duplicate check.
    ''' </summary>
    Private m_colSourceTags As New Collections.Hashtable
    ''' <summary>
    ''' Declared with upper bound -1, so SourceTags returns an empty array rather than Nothing
    ''' before any tags are set.
    ''' </summary>
    Private m_SourceTags(-1) As String
    ''' <summary>
    ''' Starts at construction time.
    ''' </summary>
    Private m_LastUpdateDateTime As Date = Now
    Private m_InAlarmState As Boolean = False
    Friend WaitingForSyncConnection As Boolean = False
    Private m_OPCSystemsVersion As Integer
    Friend ClientPacketRate As Integer = 100
    Friend NeedsRegularRefresh As Boolean = False
    Friend HasBeenSetAsBadWithoutRefresh As Boolean = False
    Friend WaitingForGetOPCSystemsServiceAsync As Boolean = False
    Friend NeedsFullRefresh As Boolean = False
    Friend NeedsRefreshAllTags As Boolean = False
    Friend Connected As Boolean = False

    ReadOnly Property NetworkNode() As String
        Get
            Return m_NetworkNode
        End Get
    End Property

    Property OPCSystemsVersion() As Integer
        Get
            Return m_OPCSystemsVersion
        End Get
        Set(ByVal value As Integer)
            m_OPCSystemsVersion = value
        End Set
    End Property

    Property SourceTags() As String()
        Get
            Return m_SourceTags
        End Get
        Set(ByVal value() As String)
            ' Rebuilds from scratch: clear, add each distinct tag once, then size the array to the
            ' distinct count. For example, {"A","B","A"} gives a two-element array. With zero
            ' tags, ReDim to -1 yields an empty array, which is why CopyTo is guarded.
            SyncLock m_colSourceTags.SyncRoot
                m_colSourceTags.Clear()
                Dim intTagCounter As Integer
                Dim intTotalTags As Integer = value.GetLength(0)
                Dim strCurrentTag As String
                For intTagCounter = 0 To (intTotalTags - 1)
                    strCurrentTag = value(intTagCounter)
                    If Not (m_colSourceTags.Contains(strCurrentTag)) Then
                        m_colSourceTags.Add(strCurrentTag, strCurrentTag)
                    End If
                Next
                ReDim m_SourceTags(m_colSourceTags.Count - 1)
                If m_colSourceTags.Count > 0 Then
                    ' Array order follows the Hashtable's key enumeration, not the order the tags
                    ' were given in.
                    m_colSourceTags.Keys.CopyTo(m_SourceTags, 0)
                End If
            End SyncLock
        End Set
    End Property

    Friend Sub AddSourceTags(ByVal TagsToAdd() As String)
        ' An empty input returns before taking the lock.
        If TagsToAdd.GetLength(0) < 1 Then Exit Sub
        SyncLock m_colSourceTags.SyncRoot
            ' With tags already present, only new ones are added and the array is rebuilt.
            ' Otherwise the setter does the work, re-entering the same SyncLock, which Monitor
            ' allows on the same thread.
            If m_colSourceTags.Count > 0 Then
                Dim intTagCounter As Integer
                Dim strCurrentTag As String
                For intTagCounter = 0 To (TagsToAdd.GetLength(0) - 1)
                    strCurrentTag = TagsToAdd(intTagCounter)
                    If Not (m_colSourceTags.Contains(strCurrentTag)) Then
                        m_colSourceTags.Add(strCurrentTag, strCurrentTag)
                    End If
                Next
                ReDim m_SourceTags(m_colSourceTags.Count - 1)
                If m_colSourceTags.Count > 0 Then
                    m_colSourceTags.Keys.CopyTo(m_SourceTags, 0)
                End If
            Else
                SourceTags = TagsToAdd
            End If
        End SyncLock
    End Sub

    Friend Sub RemoveSourceTags(ByVal TagsToRemove() As String)
        ' Records whether anything was actually removed, so the array is only rebuilt when the set
        ' changed.
        Dim blnTransfer As Boolean = False
        SyncLock m_colSourceTags.SyncRoot
            If m_colSourceTags.Count > 0 Then
                Dim strRemoveTag As String
                For Each strRemoveTag In TagsToRemove
                    If m_colSourceTags.Contains(strRemoveTag) Then
                        m_colSourceTags.Remove(strRemoveTag)
                        blnTransfer = True
                    End If
                Next
                If blnTransfer Then
                    ReDim m_SourceTags(m_colSourceTags.Count - 1)
                    If m_colSourceTags.Count > 0 Then
                        m_colSourceTags.Keys.CopyTo(m_SourceTags, 0)
                    End If
                End If
            End If
        End SyncLock
        ' Set even when no tag matched or the set was already empty.
        NeedsRegularRefresh = True
        ModuleOPCSystems.NeedsRegularRefresh = True
    End Sub
    Property LastUpdateDateTime() As DateTime
        Get
            Return m_LastUpdateDateTime
        End Get
        Set(ByVal Value As DateTime)
            m_LastUpdateDateTime = Value
        End Set
    End Property

    Property InAlarmState() As Boolean
        Get
            Return m_InAlarmState
        End Get
        Set(ByVal Value As Boolean)
            m_InAlarmState = Value
        End Set
    End Property

    Public Sub New(ByVal NetworkNode As String)
        m_NetworkNode = NetworkNode
    End Sub
End Class
