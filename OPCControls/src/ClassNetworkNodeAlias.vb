''' <summary>
''' Pairs an original network node name with a revised one. Both are set in the constructor and stay
''' changeable through read-write properties, with no checks on either value.
''' </summary>
Public Class ClassNetworkNodeAlias
    Private m_OriginalNetworkNode As String
    Private m_RevisedNetworkNode As String

    Public Sub New(ByVal Original As String, ByVal Revised As String)
        m_OriginalNetworkNode = Original
        m_RevisedNetworkNode = Revised
    End Sub

    Property OriginalNetworkNode() As String
        Get
            Return m_OriginalNetworkNode
        End Get
        Set(ByVal value As String)
            m_OriginalNetworkNode = value
        End Set
    End Property

    Property RevisedNetworkNode() As String
        Get
            Return m_RevisedNetworkNode
        End Get
        Set(ByVal value As String)
            m_RevisedNetworkNode = value
        End Set
    End Property

End Class
