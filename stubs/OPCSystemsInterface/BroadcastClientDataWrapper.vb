' Stand-in for the outside interface assembly of the tag service: the client-side object that
' the service calls back with the packets of one destination.
Public Class BroadcastClientDataWrapper
    Inherits MarshalByRefObject

    Public Event ClientTagDataArrivedLocally(ByVal clientTagData() As Object)

    Private m_OPCSystems As IOPCSystems
    Private m_DestinationID As String

    Public Sub New(ByVal OPCSystems As IOPCSystems, ByVal DestinationID As String)
        m_OPCSystems = OPCSystems
        m_DestinationID = DestinationID
    End Sub

    ' Called by the service for each packet of this destination.
    Public Sub ClientTagDataArrived(ByVal clientTagData() As Object)
        RaiseEvent ClientTagDataArrivedLocally(clientTagData)
    End Sub

    ' The service keeps the object as long as the client does.
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class
