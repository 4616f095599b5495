''' <summary>
''' Holds one tag reading: path, value, quality flag and timestamp. All are set by the constructor
''' and remain writable Friend fields.
''' </summary>
Friend Class ClassData
    Friend FullTagPath As String
    Friend Value As Object
    Friend Quality As Boolean
    Friend TimeStamp As DateTime
    Public Sub New(ByVal newFullTagPath As String, ByVal newValue As Object, ByVal newQuality As Boolean, ByVal newTimeStamp As DateTime)
        FullTagPath = newFullTagPath
        Value = newValue
        Quality = newQuality
        TimeStamp = newTimeStamp
    End Sub
End Class
