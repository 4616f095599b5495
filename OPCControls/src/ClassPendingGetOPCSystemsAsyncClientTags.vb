Imports OPCSystemsInterface
''' <summary>
''' Each instance starts a background remoting activation of IOPCSystems on its node as soon as it
''' is constructed. No event signals completion, so callers poll Done and then read Success and
''' GetOPCSystems.
''' </summary>
Friend Class ClassPendingGetOPCSystemsAsyncClientTags
    Private m_OriginalNetworkNode As String
    Private m_NetworkNode As String
    ''' <summary>
    ''' Done becomes True on every outcome. Success becomes True only after the proxy has answered
    ''' GetVersion.
    ''' </summary>
    Private m_Done As Boolean = False
    Private m_Success As Boolean = False
    Private m_OPCSystems As IOPCSystems
    Private m_SourceTags() As String
    Private m_RefreshingAllTags As Boolean
    Friend NumberOfCountsWaiting As Integer = 0
    ReadOnly Property OriginalNetworkNode() As String
        Get
            Return m_OriginalNetworkNode
        End Get
    End Property

    ReadOnly Property NetworkNode() As String
        Get
            Return m_NetworkNode
        End Get
    End Property
    ReadOnly Property Done() As Boolean
        Get
            Return m_Done
        End Get
    End Property
    ReadOnly Property Success() As Boolean
        Get
            Return m_Success
        End Get
    End Property
    ReadOnly Property GetOPCSystems() As IOPCSystems
        Get
            Return m_OPCSystems
        End Get
    End Property

    ReadOnly Property SourceTags() As String()
        Get
            Return m_SourceTags
        End Get
    End Property

    ReadOnly Property RefreshingAllTags() As Boolean
        Get
            Return m_RefreshingAllTags
        End Get
    End Property
    Friend Sub AddSourceTag(ByVal TagName As String)
        Dim intIndex As Integer
        ' A linear scan returns early for a tag already present. Otherwise the array grows by one
        ' and the tag goes last, so three tags become four with the new one at index 3. The array
        ' must not be Nothing, or GetLength throws.
        For intIndex = 0 To (m_SourceTags.GetLength(0) - 1)
            If (TagName = m_SourceTags(intIndex)) Then
                Exit Sub
            End If
        Next
        ReDim Preserve m_SourceTags(m_SourceTags.GetLength(0))
        m_SourceTags(m_SourceTags.GetLength(0) - 1) = TagName
    End Sub

    Public Sub New(ByVal localOriginalNetworkNode As String, ByVal localNetworkNode As String, ByVal localSourceTags() As String, ByVal localRefreshingAllTags As Boolean)
        ' Empty node names fall back to localhost, so the URI built below always has a host.
        If localNetworkNode = "" Then localNetworkNode = "localhost"
        If localOriginalNetworkNode = "" Then localOriginalNetworkNode = "localhost"

        m_OriginalNetworkNode = localOriginalNetworkNode
        m_NetworkNode = localNetworkNode
        m_SourceTags = localSourceTags
        m_RefreshingAllTags = localRefreshingAllTags
        ' Activation starts inside the constructor, so the object may already be Done on return if
        ' starting failed.
        StartAsyncGetOPCSystemsService()
    End Sub

    ' The async version of the GetOPCSystemsService 
    Private Sub StartAsyncGetOPCSystemsService()
        Dim errorEncountered As Boolean = False
        ' Because activation can actually take some time we will Begin the Activator.GetObject on
        ' another thread with the OpenMethod and OpenComplete

        ' Register our channel (per app domain)
        RegClientChannel()

        ' Get a delegate 
        Try
            Dim ar As IAsyncResult
            Dim servUri As String = "tcp://" & NetworkNode & ":58723/OPC Systems Interface"

            ' Activator.GetObject is wrapped in a delegate so BeginInvoke can run it on a pool
            ' thread. The delegate is passed as the async state so OpenComplete can call EndInvoke
            ' on it.
            Dim d As New OpenMethod(AddressOf Activator.GetObject)

            ' Call the OPCSystemsService asynchronously
            ar = d.BeginInvoke(GetType(IOPCSystems), servUri, AddressOf OpenComplete, d)

        Catch
            ' A failure while starting leaves Success False and is reported only through Done.
            errorEncountered = True
        End Try

        If errorEncountered Then
            m_Done = True
            Exit Sub
        End If
    End Sub

    ' The MethodInvoker
    Delegate Function OpenMethod(ByVal type As Type, ByVal url As String) As Object

    ' The AsyncCallback function
    Private Sub OpenComplete(ByVal ar As IAsyncResult)

        Dim d As OpenMethod = CType(ar.AsyncState, OpenMethod)
        Dim localOPCSystems As IOPCSystems

        ' Get your result
        Try
            ' EndInvoke rethrows any exception raised by GetObject. Every failure path below sets
            ' Done and leaves Success False.
            localOPCSystems = CType(d.EndInvoke(ar), IOPCSystems)
        Catch ex As Exception
            m_Done = True
            Exit Sub
        End Try

        If localOPCSystems Is Nothing Then
            m_Done = True
            Exit Sub
        End If

        ' Confirm it is functional
        Try
            ' GetObject only builds a proxy without contacting the server, so this call is the
            ' first real round trip and shows that the service responds.
            localOPCSystems.GetVersion()
        Catch ex As Exception
            m_Done = True
            Exit Sub
        End Try

        ' It is ready to use
        m_OPCSystems = localOPCSystems
        ' The proxy and Success are written before Done, so Done is the last field set on success.
        m_Success = True
        m_Done = True
    End Sub
End Class
