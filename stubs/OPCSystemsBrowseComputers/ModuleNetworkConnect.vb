' Stand-in for the outside assembly that lists the computers found on the network: here it
' finds only this machine.
Public Module ModuleNetworkConnect
    Public Function ReturnHosts() As String()
        Return New String() {System.Net.Dns.GetHostName()}
    End Function
End Module
