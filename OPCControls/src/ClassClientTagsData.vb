''' <summary>
''' Pairs a client tag data array with the network node it belongs to. Both values are set once in
''' the constructor and are only read back through read-only properties, which return the stored
''' array reference itself rather than a copy.
''' </summary>
Friend Class ClassClientTagsData
    Private m_tagClientsData() As Object
    Private m_NetworkNode As String
    Public Sub New(ByVal tagClientsData() As Object, ByVal NetworkNode As String)
        m_tagClientsData = tagClientsData
        m_NetworkNode = NetworkNode
    End Sub
    ReadOnly Property tagClientsData() As Object()
        Get
            Return m_tagClientsData
        End Get
    End Property
    ReadOnly Property NetworkNode() As String
        Get
            Return m_NetworkNode
        End Get
    End Property


End Class
