' Stand-in for the tag service, an outside server that can't be had here: it publishes one
' ClassOPCSystemsService at tcp://localhost:58723/OPC Systems Interface, on this machine only,
' and serves until it is stopped.
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Serialization.Formatters

Module ModuleMain
    Sub Main()
        Dim service As New ClassOPCSystemsService(AppDomain.CurrentDomain.BaseDirectory)

        Dim props As New Hashtable
        props("port") = 58723
        props("bindTo") = "127.0.0.1"
        props("machineName") = "localhost"
        ' Full lets clients pass a BroadcastClientDataWrapper, which the service calls back.
        Dim server As New BinaryServerFormatterSinkProvider
        server.TypeFilterLevel = TypeFilterLevel.Full
        ChannelServices.RegisterChannel(New TcpChannel(props, New BinaryClientFormatterSinkProvider, server), False)
        RemotingServices.Marshal(service, "OPC Systems Interface")

        Console.WriteLine("OPCSystemsService ready on port 58723")
        Console.Out.Flush()

        ' This thread hands the wrappers their packets, outside any incoming call.
        Do
            Thread.Sleep(ClassOPCSystemsService.ClientPacketRate)
            service.DeliverToWrappers()
        Loop
    End Sub
End Module
