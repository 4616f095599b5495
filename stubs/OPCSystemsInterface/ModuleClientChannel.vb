' Stand-in for the outside interface assembly of the tag service: the client's remoting channel.
Imports System.Collections
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Serialization.Formatters

Public Module ModuleClientChannel
    ' Registers, once per process, a TCP channel named "tcp" that can also take the service's
    ' calls back to a BroadcastClientDataWrapper; it listens on this machine only.
    Public Sub RegClientChannel()
        SyncLock GetType(ModuleClientChannel)
            If ChannelServices.GetChannel("tcp") IsNot Nothing Then Exit Sub
            Dim props As New Hashtable
            props("name") = "tcp"
            props("port") = 0
            props("bindTo") = "127.0.0.1"
            props("machineName") = "localhost"
            Dim server As New BinaryServerFormatterSinkProvider
            server.TypeFilterLevel = TypeFilterLevel.Full
            ChannelServices.RegisterChannel(New TcpChannel(props, New BinaryClientFormatterSinkProvider, server), False)
        End SyncLock
    End Sub
End Module
