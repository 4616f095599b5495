''' <summary>
''' Holds one batch of tag writes: each tag path in Tags pairs with the value, timestamp and event
''' description, priority and group at the same index, and the two flags say whether the timestamp
''' and event arrays apply. The constructor stores each argument as given. Arrays are kept by
''' reference rather than copied, so later changes the caller makes to them show through here.
''' </summary>
Public Class ClassWriteTagsWithEvent

    Friend Tags() As String
    Friend Values() As Object
    Friend IncludeTimeStamps As Boolean
    Friend TimeStamps() As Date
    Friend IncludeEventData As Boolean
    Friend EventDescriptions() As String
    Friend EventPriorities() As Integer
    Friend EventGroups() As String
    Friend UserName As String
    Friend Password As String

    Public Sub New(ByVal WriteTags() As String, ByVal WriteValues() As Object, ByVal WriteIncludeTimeStamps As Boolean, ByVal WriteTimeStamps() As Date, ByVal WriteIncludeEventData As Boolean, WriteEventDescription() As String, ByVal WriteEventPriority() As Integer, ByVal WriteEventGroup() As String, Optional ByVal WriteUserName As String = "", Optional ByVal WritePassword As String = "")
        Tags = WriteTags
        Values = WriteValues
        IncludeTimeStamps = WriteIncludeTimeStamps
        TimeStamps = WriteTimeStamps
        IncludeEventData = WriteIncludeEventData
        EventDescriptions = WriteEventDescription
        EventPriorities = WriteEventPriority
        EventGroups = WriteEventGroup
        UserName = WriteUserName
        Password = WritePassword
    End Sub


End Class
