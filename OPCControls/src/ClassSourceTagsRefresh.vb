''' <summary>
''' Copies the given source tag array into its own, so later changes to the caller's array don't
''' reach it, and keeps a full-refresh flag.
''' </summary>
Public Class ClassSourceTagsRefresh
    Friend SourceTags() As String
    Friend FullRefresh As Boolean
    Public Sub New(ByVal NewSourceTags() As String, ByVal NewFullRefresh As Boolean)
        ReDim SourceTags(NewSourceTags.GetLength(0) - 1)
        NewSourceTags.CopyTo(SourceTags, 0)
        FullRefresh = NewFullRefresh
    End Sub
End Class
