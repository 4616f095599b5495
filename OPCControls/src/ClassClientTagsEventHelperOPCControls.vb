Imports OPCSystemsInterface

''' <summary>
''' Relays tag data pushed through a BroadcastClientDataWrapper into the shared
''' ClassOPCControlsClientTags object for one network node.
''' </summary>
Public Class ClassClientTagsEventHelperOPCControls
    Friend WithEvents wrapper As BroadcastClientDataWrapper
    Private m_OPCsystems As IOPCSystems
    Private m_ClientTags As ClassOPCControlsClientTags
    Private m_NetworkNode As String

    Public Sub New(ByRef localOPCSystems As IOPCSystems, ByRef localClientTags As ClassOPCControlsClientTags, ByVal NetworkNode As String, ByVal NetworkNode_GUIDString As String)
        m_OPCsystems = localOPCSystems
        m_ClientTags = localClientTags
        m_NetworkNode = NetworkNode
        ' The wrapper is built from the same IOPCSystems and the node GUID string, and its
        ' ClientTagDataArrivedLocally event is what drives the handler below.
        wrapper = New BroadcastClientDataWrapper(localOPCSystems, NetworkNode_GUIDString)

    End Sub

    Private Sub wrapper_ClientTagDataArrivedLocally(ByVal clientTagData() As Object) Handles wrapper.ClientTagDataArrivedLocally

        ' Passes the array on unchanged and labels it with the node name given at construction,
        ' not the GUID string.
        m_ClientTags.UpdateValues(clientTagData, m_NetworkNode)

    End Sub

End Class
