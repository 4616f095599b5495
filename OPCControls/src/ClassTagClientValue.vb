''' <summary>
''' Holds the latest value, quality and timestamp of one tag, and its subscribing controls keyed by
''' control GUID with each control's update delegate. UpdateValue stores a new reading and then
''' fires every subscriber's delegate through BeginInvoke without waiting. Subscribers are added and
''' removed under the table's SyncRoot. RemoveControlGUID returns True once none remain.
''' </summary>
Friend Class ClassTagClientValue
    Private colControlGUIDs As New System.Collections.Hashtable
    Private m_FullParameterPath As String
    ''' <summary>
    ''' A bare Object stands in until the first UpdateValue, and quality starts False.
    ''' </summary>
    Private m_Value As Object = New Object
    Private m_Quality As Boolean
    Private m_TimeStamp As DateTime
    Public Sub New(ByVal FullParameterPath As String, ByVal ControlGUID As String, ByRef ControlDelegate As [Delegate])
        m_FullParameterPath = FullParameterPath
        m_Quality = False
        m_TimeStamp = Now
        SyncLock colControlGUIDs.SyncRoot
            colControlGUIDs.Add(ControlGUID, ControlDelegate)
        End SyncLock
    End Sub
    ReadOnly Property FullParameterPath() As String
        Get
            Return m_FullParameterPath
        End Get
    End Property
    ReadOnly Property Value() As Object
        Get
            Return m_Value
        End Get
    End Property
    ReadOnly Property Quality() As Boolean
        Get
            Return m_Quality
        End Get
    End Property

    ReadOnly Property TimeStamp() As DateTime
        Get
            Return m_TimeStamp
        End Get
    End Property

    Friend Sub AddControlGUID(ByVal ControlGUID As String, ByRef ControlDelegate As [Delegate])
        SyncLock colControlGUIDs.SyncRoot
            ' A GUID already present keeps its original delegate, and the new delegate is ignored.
            If Not colControlGUIDs.Contains(ControlGUID) Then
                colControlGUIDs.Add(ControlGUID, ControlDelegate)
            End If
        End SyncLock
    End Sub

    Friend Function RemoveControlGUID(ByVal ControlGUID As String) As Boolean
        SyncLock colControlGUIDs.SyncRoot

            ' Removing an unknown GUID does nothing. Any exception is swallowed, and the count
            ' check still runs.
            Try
                If colControlGUIDs.Contains(ControlGUID) Then
                    colControlGUIDs.Remove(ControlGUID)
                End If
            Catch
            End Try

            If colControlGUIDs.Count < 1 Then
                Return True
            Else
                Return False
            End If
        End SyncLock
    End Function
    Friend Function GetControlGUIDs() As String()
        ' Returns an empty array rather than Nothing when there are no subscribers.
        Dim values(-1) As String
        SyncLock colControlGUIDs.SyncRoot
            If colControlGUIDs.Count > 0 Then
                ReDim values(colControlGUIDs.Count - 1)
                colControlGUIDs.Keys.CopyTo(values, 0)
            End If
        End SyncLock
        Return values
    End Function

    Friend Sub UpdateValue(ByVal localValue As Object, ByVal localQuality As Boolean, ByVal localTimeStamp As DateTime)
        m_Value = localValue
        m_Quality = localQuality
        m_TimeStamp = localTimeStamp
        Dim controlMember As DelegateControlUpdateValues
        Dim controlAyncResult As IAsyncResult
        Dim de As DictionaryEntry
        SyncLock colControlGUIDs.SyncRoot
            Dim dictEnum As IDictionaryEnumerator
            dictEnum = colControlGUIDs.GetEnumerator
            While dictEnum.MoveNext()
                de = dictEnum.Current
                ' Delegates are stored as [Delegate], so each one must really be a
                ' DelegateControlUpdateValues, or this CType throws while the lock is held.
                controlMember = CType(de.Value, DelegateControlUpdateValues)
                ' Queues each call on the thread pool with no callback and discards the
                ' IAsyncResult. Handlers therefore run concurrently with later updates, and
                ' nothing here waits for them.
                controlAyncResult = controlMember.BeginInvoke(m_FullParameterPath, m_Value, m_Quality, m_TimeStamp, Nothing, Nothing)
            End While
        End SyncLock
    End Sub


End Class
