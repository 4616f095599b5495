' Stand-in for the outside interface assembly of the tag service: the compressed form of the
' argument and reply arrays of its "...Compressed" and "SyncGetClientTagData" commands.
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.Serialization.Formatters.Binary

Public Class ClassAppCommandTranslator
    Public Shared Function ToBinary(ByVal Values() As Object) As Byte()
        Using ms As New MemoryStream
            Using gz As New GZipStream(ms, CompressionMode.Compress)
                Call New BinaryFormatter().Serialize(gz, Values)
            End Using
            Return ms.ToArray()
        End Using
    End Function

    Public Shared Function FromBinary(ByVal Data() As Byte) As Object()
        Using gz As New GZipStream(New MemoryStream(Data), CompressionMode.Decompress)
            Return CType(New BinaryFormatter().Deserialize(gz), Object())
        End Using
    End Function
End Class
