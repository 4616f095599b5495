' Stand-in for the outside interface assembly of the tag service: the members that the
' project calls on it, with the types that its callers pass and read.
Public Interface IOPCSystems
    Function GetVersion() As Integer
    Function InRuntime() As Boolean
    Function GetOPCSystemsObject(ByVal ObjectName As String) As Object
    Function SecureGetOPCSystemsObject(ByVal UserName As String, ByVal Password As String, ByVal ObjectName As String) As Object
    Function SecureSetOPCSystemsObject(ByVal UserName As String, ByVal Password As String, ByVal ObjectName As String, ByVal Value As Object) As Object

    Function SyncGetClientTagData(ByVal DestinationID As String) As Object()
    Sub SyncRefreshSpecificClientTagData(ByVal DestinationID As String, ByVal Tags() As String)
    Sub SyncRefreshSpecificClientTagDataWithWatchDogRate(ByVal DestinationID As String, ByVal Tags() As String, ByVal WatchDogRate As Integer, ByVal RefreshAllTags As Boolean)
    Sub SecureSyncRefreshSpecificClientTagDataWithWatchDogRate(ByVal UserName As String, ByVal Password As String, ByVal DestinationID As String, ByVal Tags() As String, ByVal WatchDogRate As Integer, ByVal RefreshAllTags As Boolean)
    Sub RefreshSpecificClientTagData(ByVal DestinationID As String, ByVal Tags() As String, ByVal Wrapper As BroadcastClientDataWrapper)
    Sub RemoveClientTagBroadcasts(ByVal DestinationID As String, ByVal RefreshConnections As Boolean)

    Sub WriteTagValues(ByVal Tags() As String, ByVal Values() As Object)
    Sub SecureWriteTagValues(ByVal UserName As String, ByVal Password As String, ByVal Tags() As String, ByVal Values() As Object)
    Sub WriteTagValuesWithTimeStamps(ByVal Tags() As String, ByVal Values() As Object, ByVal TimeStamps() As Date)
    Sub SecureWriteTagValuesWithTimeStamps(ByVal UserName As String, ByVal Password As String, ByVal Tags() As String, ByVal Values() As Object, ByVal TimeStamps() As Date)
    Sub WriteTagValuesWithTimeStampValues(ByVal Tags() As String, ByVal Values() As Object, ByVal TimeStamps() As String)
    Sub WriteTagValuesWithEventData(ByVal EventUserName As String, ByVal Tags() As String, ByVal Values() As Object, ByVal InCurrentEventClientInstance() As Boolean, ByVal TimeStamps() As String, ByVal Qualities() As Boolean, ByVal Descriptions() As String, ByVal Priorities() As Integer, ByVal Groups() As String)
    Sub SecureWriteTagValuesWithEventData(ByVal UserName As String, ByVal Password As String, ByVal EventUserName As String, ByVal Tags() As String, ByVal Values() As Object, ByVal InCurrentEventClientInstance() As Boolean, ByVal TimeStamps() As String, ByVal Qualities() As Boolean, ByVal Descriptions() As String, ByVal Priorities() As Integer, ByVal Groups() As String)

    Function GetListOfNetworkNodes() As String()
    Function SecureGetListOfNetworkNodes(ByVal UserName As String, ByVal Password As String) As String()
    Function GetGroupNames(ByVal ReferenceGroup As String) As String()
    Function SecureGetGroupNames(ByVal UserName As String, ByVal Password As String, ByVal ReferenceGroup As String) As String()
    Function GetTagNames(ByVal ReferenceGroup As String) As String()
    Function SecureGetTagNames(ByVal UserName As String, ByVal Password As String, ByVal ReferenceGroup As String) As String()
    Function GetParameterNames(ByVal FullTagPath As String) As String()
    Function GetTag_Parameter_Strings() As String()
    Function GetTag_ParameterType_Strings() As String()
    Function GetTag_Parameter_Value(ByVal Parameter As String, ByVal Attribute As String, ByVal TagName As String, ByVal GroupPath As String) As Object
    Function GetListOfOPCServers3(ByVal NetworkNode As String, ByVal CategoryFolder As String, ByVal ServerAccess As Integer) As String()
    Function SecureGetListOfOPCServers3(ByVal UserName As String, ByVal Password As String, ByVal NetworkNode As String, ByVal CategoryFolder As String, ByVal ServerAccess As Integer) As String()
    Function GetOPCBranches4(ByVal NetworkNode As String, ByVal CategoryFolder As String, ByVal OPCServer As String, ByVal BranchPath As String) As String()
    Function SecureGetOPCBranches4(ByVal UserName As String, ByVal Password As String, ByVal NetworkNode As String, ByVal CategoryFolder As String, ByVal OPCServer As String, ByVal BranchPath As String) As String()
    Function GetBrowseOPCItems3(ByVal NetworkNode As String, ByVal CategoryFolder As String, ByVal OPCServer As String, ByVal BranchPath As String) As String()
    Function SecureGetBrowseOPCItems3(ByVal UserName As String, ByVal Password As String, ByVal NetworkNode As String, ByVal CategoryFolder As String, ByVal OPCServer As String, ByVal BranchPath As String) As String()
    Sub DisconnectFromServers(ByVal CategoryFolder As String)
End Interface
