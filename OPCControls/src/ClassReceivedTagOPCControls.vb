Public Class ClassReceivedTagOPCControls
    Friend Name As String
    Friend Value As Object
    Friend Quality As Boolean
    Friend TimeStamp As DateTime
    Public Sub New(ByVal FullTagPath As String, ByVal SetValue As Object, ByVal SetQuality As Boolean, ByVal SetTimeStamp As DateTime)
        Name = FullTagPath
        Value = SetValue
        Quality = SetQuality
        TimeStamp = SetTimeStamp

    End Sub

End Class
