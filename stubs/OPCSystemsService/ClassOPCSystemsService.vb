' Stand-in for the tag service, an outside server that can't be had here: the object behind
' IOPCSystems. Its tags and users come from tags.txt and users.txt beside it, and every answer is
' computed from them and from what clients have written and subscribed.
Imports System.IO

Public Class ClassOPCSystemsService
    Inherits MarshalByRefObject
    Implements IOPCSystems

    Public Const ClientPacketRate As Integer = 100
    Private Const Version As Integer = 113
    Private Const PasswordKey As String = "ENCRYPTION_KEY_PLACEHOLDER"
    Private Const OPCServerName As String = "OPCSystemsService.StandIn"
    Private Shared ReadOnly Parameters() As String = {"Value", "Desc", "Units"}
    Private Shared ReadOnly ParameterTypes() As String = {"Object", "String", "String"}

    Private Class ClassPoint
        Public Value As Object
        Public ValueType As Type
        Public TimeStamp As Date
    End Class

    Private Class ClassDestination
        Public Tags As New ArrayList
        Public Packets As New Queue
        Public Wrapper As BroadcastClientDataWrapper
    End Class

    ' Read only after New.
    Private m_TagNames As New ArrayList 'Group.Tag, in file order
    Private m_Users As New Hashtable 'user name -> encrypted password
    ' Guarded by m_Lock.
    Private m_Lock As New Object
    Private m_Points As New Hashtable 'Group.Tag.Parameter -> ClassPoint
    Private m_Destinations As New Hashtable 'destination id -> ClassDestination
    Private m_OPCItemAnswers As New Hashtable '"ReadOPCItems" or "WriteOPCItems" & request id -> answer

    Public Sub New(ByVal DataFolder As String)
        Dim f() As String
        For Each line As String In File.ReadAllLines(Path.Combine(DataFolder, "tags.txt"))
            If line.Trim = "" OrElse line.StartsWith("#") Then Continue For
            ' Group.Tag;Type;Value;Desc;Units
            f = line.Split(";"c)
            m_TagNames.Add(f(0))
            For i As Integer = 0 To Parameters.Length - 1
                Dim p As New ClassPoint
                p.Value = If(i = 0, ParseValue(f(1), f(2)), f(i + 2))
                p.ValueType = p.Value.GetType()
                p.TimeStamp = Now
                m_Points.Add(f(0) & "." & Parameters(i), p)
            Next
        Next
        Dim sc As New ClassSecEncrypt(PasswordKey)
        For Each line As String In File.ReadAllLines(Path.Combine(DataFolder, "users.txt"))
            If line.Trim = "" OrElse line.StartsWith("#") Then Continue For
            f = line.Split(";"c)
            m_Users(f(0)) = sc.EncryptData(f(1))
        Next
    End Sub

    Private Shared Function ParseValue(ByVal TypeName As String, ByVal Text As String) As Object
        Select Case TypeName
            Case "Double"
                Return Double.Parse(Text, CultureInfo.InvariantCulture)
            Case "Integer"
                Return Integer.Parse(Text, CultureInfo.InvariantCulture)
            Case "Boolean"
                Return Boolean.Parse(Text)
            Case Else
                Return Text
        End Select
    End Function

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

#Region "Subscriptions and packets"
    ' A packet as ClassOPCControlsClientTags.ProcessValues reads it: 1 the type (1), 2 the size,
    ' 3 the destination id, 4 the record count, then from 5 name, value, quality and time stamp a
    ' record. Caller holds m_Lock.
    Private Function MakePacket(ByVal DestinationID As String, ByVal Tags As ICollection) As Object()
        Dim packet(4 + Tags.Count * 4) As Object
        packet(0) = 0
        packet(1) = 1
        packet(2) = packet.Length
        packet(3) = DestinationID
        packet(4) = Tags.Count
        Dim i As Integer = 5
        For Each tag As String In Tags
            Dim p As ClassPoint = m_Points(tag)
            packet(i) = tag
            If p Is Nothing Then
                packet(i + 2) = False
                packet(i + 3) = Now
            Else
                packet(i + 1) = p.Value
                packet(i + 2) = True
                packet(i + 3) = p.TimeStamp
            End If
            i += 4
        Next
        Return packet
    End Function

    ' AllTags, when given, and NewTags are added to the destination's set: one destination serves
    ' every node name aliased to the node, and each name sends only its own full list. A packet
    ' brings the current values of NewTags, or of the whole set when RefreshAll is True.
    Private Sub Subscribe(ByVal DestinationID As String, ByVal NewTags() As String, ByVal AllTags() As String, ByVal RefreshAll As Boolean, ByVal Wrapper As BroadcastClientDataWrapper)
        SyncLock m_Lock
            Dim d As ClassDestination = m_Destinations(DestinationID)
            If d Is Nothing Then
                d = New ClassDestination
                m_Destinations(DestinationID) = d
            End If
            If Wrapper IsNot Nothing Then d.Wrapper = Wrapper
            If AllTags IsNot Nothing Then
                AddTags(d.Tags, AllTags)
            End If
            AddTags(d.Tags, NewTags)
            If RefreshAll Then
                QueuePacket(DestinationID, d, d.Tags)
            Else
                QueuePacket(DestinationID, d, NewTags)
            End If
        End SyncLock
    End Sub

    Private Shared Sub AddTags(ByVal List As ArrayList, ByVal Tags() As String)
        For Each tag As String In Tags
            If Not List.Contains(tag) Then List.Add(tag)
        Next
    End Sub

    Private Sub QueuePacket(ByVal DestinationID As String, ByVal d As ClassDestination, ByVal Tags As ICollection)
        If Tags.Count > 0 Then d.Packets.Enqueue(MakePacket(DestinationID, Tags))
    End Sub

    ' Called by the main thread: hands the queued packets of wrapper destinations to their
    ' wrappers, outside m_Lock and outside any incoming call. A wrapper that can't be reached is
    ' forgotten with its destination.
    Public Sub DeliverToWrappers()
        Dim deliveries As New ArrayList
        SyncLock m_Lock
            For Each de As DictionaryEntry In m_Destinations
                Dim d As ClassDestination = de.Value
                If d.Wrapper IsNot Nothing AndAlso d.Packets.Count > 0 Then
                    deliveries.Add(New Object() {de.Key, d.Wrapper, d.Packets.ToArray()})
                    d.Packets.Clear()
                End If
            Next
        End SyncLock
        For Each delivery() As Object In deliveries
            Dim wrapper As BroadcastClientDataWrapper = delivery(1)
            Try
                For Each packet() As Object In delivery(2)
                    wrapper.ClientTagDataArrived(packet)
                Next
            Catch
                SyncLock m_Lock
                    Dim d As ClassDestination = m_Destinations(delivery(0))
                    If d IsNot Nothing AndAlso d.Wrapper Is wrapper Then m_Destinations.Remove(delivery(0))
                End SyncLock
            End Try
        Next
    End Sub

    Public Sub SyncRefreshSpecificClientTagData(ByVal DestinationID As String, ByVal Tags() As String) Implements IOPCSystems.SyncRefreshSpecificClientTagData
        Subscribe(DestinationID, Tags, Nothing, False, Nothing)
    End Sub

    Public Sub SyncRefreshSpecificClientTagDataWithWatchDogRate(ByVal DestinationID As String, ByVal Tags() As String, ByVal WatchDogRate As Integer, ByVal RefreshAllTags As Boolean) Implements IOPCSystems.SyncRefreshSpecificClientTagDataWithWatchDogRate
        Subscribe(DestinationID, Tags, Nothing, RefreshAllTags, Nothing)
    End Sub

    Public Sub SecureSyncRefreshSpecificClientTagDataWithWatchDogRate(ByVal UserName As String, ByVal Password As String, ByVal DestinationID As String, ByVal Tags() As String, ByVal WatchDogRate As Integer, ByVal RefreshAllTags As Boolean) Implements IOPCSystems.SecureSyncRefreshSpecificClientTagDataWithWatchDogRate
        Subscribe(DestinationID, Tags, Nothing, RefreshAllTags, Nothing)
    End Sub

    Public Sub RefreshSpecificClientTagData(ByVal DestinationID As String, ByVal Tags() As String, ByVal Wrapper As BroadcastClientDataWrapper) Implements IOPCSystems.RefreshSpecificClientTagData
        Subscribe(DestinationID, Tags, Nothing, False, Wrapper)
    End Sub

    Public Sub RemoveClientTagBroadcasts(ByVal DestinationID As String, ByVal RefreshConnections As Boolean) Implements IOPCSystems.RemoveClientTagBroadcasts
        SyncLock m_Lock
            m_Destinations.Remove(DestinationID)
        End SyncLock
    End Sub

    ' {0, packet count, packet, packet, ...}, emptying the destination's queue; Nothing for a
    ' destination the service does not know.
    Public Function SyncGetClientTagData(ByVal DestinationID As String) As Object() Implements IOPCSystems.SyncGetClientTagData
        SyncLock m_Lock
            Dim d As ClassDestination = m_Destinations(DestinationID)
            If d Is Nothing Then Return Nothing
            Dim answer(d.Packets.Count + 1) As Object
            answer(0) = 0
            answer(1) = d.Packets.Count
            d.Packets.CopyTo(answer, 2)
            d.Packets.Clear()
            Return answer
        End SyncLock
    End Function
#End Region

#Region "Objects by name"
    Public Function GetVersion() As Integer Implements IOPCSystems.GetVersion
        Return Version
    End Function

    Public Function InRuntime() As Boolean Implements IOPCSystems.InRuntime
        Return True
    End Function

    Public Function GetOPCSystemsObject(ByVal ObjectName As String) As Object Implements IOPCSystems.GetOPCSystemsObject
        If ObjectName = "cg3Htn2h53Ns84ClientPacketRate" Or ObjectName = "ClientPacketRate" Then Return ClientPacketRate
        If ObjectName.StartsWith("SyncGetClientTagData") Then
            Dim answer() As Object = SyncGetClientTagData(ObjectName.Substring("SyncGetClientTagData".Length))
            If answer Is Nothing Then Return Nothing
            Return ClassAppCommandTranslator.ToBinary(answer)
        End If
        Return Nothing
    End Function

    Public Function SecureGetOPCSystemsObject(ByVal UserName As String, ByVal Password As String, ByVal ObjectName As String) As Object Implements IOPCSystems.SecureGetOPCSystemsObject
        ' The user check: the password arrives encrypted as the client's ModuleOPCSystems does it.
        If ObjectName = "ceKngw3H85At4" Then Return New Object() {"Success", m_Users.Contains(UserName) AndAlso m_Users(UserName) = Password}
        If ObjectName.StartsWith("ReadOPCItems") Or ObjectName.StartsWith("WriteOPCItems") Then
            SyncLock m_Lock
                Dim answer As Object = m_OPCItemAnswers(ObjectName)
                m_OPCItemAnswers.Remove(ObjectName)
                Return answer
            End SyncLock
        End If
        Return GetOPCSystemsObject(ObjectName)
    End Function

    Public Function SecureSetOPCSystemsObject(ByVal UserName As String, ByVal Password As String, ByVal ObjectName As String, ByVal Value As Object) As Object Implements IOPCSystems.SecureSetOPCSystemsObject
        Dim request() As Object
        Select Case ObjectName
            Case "RefreshClientTagDataAllTagsSameCompressed", "RefreshClientTagDataCompressed", "RefreshClientTagData"
                ' {1, destination id, new tags, all tags (Nothing: the new tags), watchdog s, refresh all}
                If ObjectName.EndsWith("Compressed") Then
                    request = ClassAppCommandTranslator.FromBinary(Value)
                Else
                    request = Value
                End If
                Dim allTags() As String = request(3)
                If allTags Is Nothing Then allTags = request(2)
                Subscribe(request(1), request(2), allTags, request(5), Nothing)
            Case "ReadOPCItems"
                ' {1, request id, items, timeout}: the items are the tags' values, named like the tags.
                request = Value
                Dim items() As String = request(2)
                Dim values(items.Length * 2 - 1) As Object
                SyncLock m_Lock
                    For i As Integer = 0 To items.Length - 1
                        Dim p As ClassPoint = m_Points(items(i) & ".Value")
                        If p Is Nothing Then
                            values(i * 2 + 1) = 1
                        Else
                            values(i * 2) = p.Value
                            values(i * 2 + 1) = 0
                        End If
                    Next
                    m_OPCItemAnswers("ReadOPCItems" & request(1)) = New Object() {"Ready", values}
                End SyncLock
            Case "WriteOPCItems"
                ' {1, request id, items, values, timeout}
                request = Value
                Dim items() As String = request(2)
                Dim tags(items.Length - 1) As String
                Dim codes(items.Length - 1) As Integer
                SyncLock m_Lock
                    For i As Integer = 0 To items.Length - 1
                        tags(i) = items(i) & ".Value"
                        If Not m_Points.Contains(tags(i)) Then codes(i) = 1
                    Next
                    SetValues(tags, request(3), Nothing)
                    m_OPCItemAnswers("WriteOPCItems" & request(1)) = New Object() {"Ready", codes}
                End SyncLock
            Case Else
                Return Nothing
        End Select
        Return New String() {"Success"}
    End Function
#End Region

#Region "Writes"
    ' Sets the known tags among Tags, leaving unknown ones alone, and queues a packet of the
    ' written tags to every destination subscribed to them. TimeStamps Nothing stamps them Now.
    Private Sub SetValues(ByVal Tags() As String, ByVal Values() As Object, ByVal TimeStamps() As Date)
        SyncLock m_Lock
            Dim written As New ArrayList
            For i As Integer = 0 To Tags.Length - 1
                Dim p As ClassPoint = m_Points(Tags(i))
                If p Is Nothing Then Continue For
                ' The written value takes the tag's type where it converts, else stays as written.
                Try
                    p.Value = Convert.ChangeType(Values(i), p.ValueType, CultureInfo.InvariantCulture)
                Catch
                    p.Value = Values(i)
                End Try
                p.TimeStamp = If(TimeStamps Is Nothing, Now, TimeStamps(i))
                If Not written.Contains(Tags(i)) Then written.Add(Tags(i))
            Next
            For Each de As DictionaryEntry In m_Destinations
                Dim d As ClassDestination = de.Value
                Dim changed As New ArrayList
                For Each tag As String In written
                    If d.Tags.Contains(tag) Then changed.Add(tag)
                Next
                QueuePacket(de.Key, d, changed)
            Next
        End SyncLock
    End Sub

    ' The client formats its time stamps with this pattern in the invariant culture.
    Private Shared Function ParseTimeStamps(ByVal TimeStamps() As String) As Date()
        Dim dates(TimeStamps.Length - 1) As Date
        For i As Integer = 0 To TimeStamps.Length - 1
            If Not Date.TryParseExact(TimeStamps(i), "MM/dd/yyyy HH:mm:ss.fff", CultureInfo.InvariantCulture, DateTimeStyles.None, dates(i)) Then dates(i) = Now
        Next
        Return dates
    End Function

    Public Sub WriteTagValues(ByVal Tags() As String, ByVal Values() As Object) Implements IOPCSystems.WriteTagValues
        SetValues(Tags, Values, Nothing)
    End Sub

    Public Sub SecureWriteTagValues(ByVal UserName As String, ByVal Password As String, ByVal Tags() As String, ByVal Values() As Object) Implements IOPCSystems.SecureWriteTagValues
        SetValues(Tags, Values, Nothing)
    End Sub

    Public Sub WriteTagValuesWithTimeStamps(ByVal Tags() As String, ByVal Values() As Object, ByVal TimeStamps() As Date) Implements IOPCSystems.WriteTagValuesWithTimeStamps
        SetValues(Tags, Values, TimeStamps)
    End Sub

    Public Sub SecureWriteTagValuesWithTimeStamps(ByVal UserName As String, ByVal Password As String, ByVal Tags() As String, ByVal Values() As Object, ByVal TimeStamps() As Date) Implements IOPCSystems.SecureWriteTagValuesWithTimeStamps
        SetValues(Tags, Values, TimeStamps)
    End Sub

    Public Sub WriteTagValuesWithTimeStampValues(ByVal Tags() As String, ByVal Values() As Object, ByVal TimeStamps() As String) Implements IOPCSystems.WriteTagValuesWithTimeStampValues
        SetValues(Tags, Values, ParseTimeStamps(TimeStamps))
    End Sub

    ' The stand-in keeps no alarm log: the event data goes to the console.
    Public Sub WriteTagValuesWithEventData(ByVal EventUserName As String, ByVal Tags() As String, ByVal Values() As Object, ByVal InCurrentEventClientInstance() As Boolean, ByVal TimeStamps() As String, ByVal Qualities() As Boolean, ByVal Descriptions() As String, ByVal Priorities() As Integer, ByVal Groups() As String) Implements IOPCSystems.WriteTagValuesWithEventData
        For i As Integer = 0 To Tags.Length - 1
            Console.WriteLine("Event: user {0}, tag {1}, value {2}, time {3}, source time {4}, quality {5}, description {6}, priority {7}, group {8}", EventUserName, Tags(i), Values(i), TimeStamps(i), InCurrentEventClientInstance(i), Qualities(i), Descriptions(i), Priorities(i), Groups(i))
        Next
        SetValues(Tags, Values, ParseTimeStamps(TimeStamps))
    End Sub

    Public Sub SecureWriteTagValuesWithEventData(ByVal UserName As String, ByVal Password As String, ByVal EventUserName As String, ByVal Tags() As String, ByVal Values() As Object, ByVal InCurrentEventClientInstance() As Boolean, ByVal TimeStamps() As String, ByVal Qualities() As Boolean, ByVal Descriptions() As String, ByVal Priorities() As Integer, ByVal Groups() As String) Implements IOPCSystems.SecureWriteTagValuesWithEventData
        WriteTagValuesWithEventData(EventUserName, Tags, Values, InCurrentEventClientInstance, TimeStamps, Qualities, Descriptions, Priorities, Groups)
    End Sub
#End Region

#Region "Browsing"
    ' The groups (Groups True) or the tags directly under ReferenceGroup: "" for the top, "G1.G2"
    ' for a nested group.
    Private Function Children(ByVal ReferenceGroup As String, ByVal Groups As Boolean) As String()
        Dim prefix As String = If(ReferenceGroup = "", "", ReferenceGroup & ".")
        Dim names As New ArrayList
        For Each tag As String In m_TagNames
            If Not tag.StartsWith(prefix) Then Continue For
            Dim rest As String = tag.Substring(prefix.Length)
            Dim i As Integer = rest.IndexOf(".")
            If (i >= 0) <> Groups Then Continue For
            If Groups Then rest = rest.Remove(i)
            If Not names.Contains(rest) Then names.Add(rest)
        Next
        Return names.ToArray(GetType(String))
    End Function

    ' Name, then full path, a child of BranchPath: the groups (Groups True) or the tags.
    Private Function Pairs(ByVal BranchPath As String, ByVal Groups As Boolean) As String()
        Dim answer As New ArrayList
        For Each name As String In Children(BranchPath, Groups)
            answer.Add(name)
            answer.Add(If(BranchPath = "", name, BranchPath & "." & name))
        Next
        Return answer.ToArray(GetType(String))
    End Function

    Private Shared Function WithSuccess(ByVal Names() As String) As String()
        Dim answer(Names.Length) As String
        answer(0) = "Success"
        Names.CopyTo(answer, 1)
        Return answer
    End Function

    Public Function GetListOfNetworkNodes() As String() Implements IOPCSystems.GetListOfNetworkNodes
        Return New String() {System.Net.Dns.GetHostName()}
    End Function

    Public Function SecureGetListOfNetworkNodes(ByVal UserName As String, ByVal Password As String) As String() Implements IOPCSystems.SecureGetListOfNetworkNodes
        Return WithSuccess(GetListOfNetworkNodes())
    End Function

    Public Function GetGroupNames(ByVal ReferenceGroup As String) As String() Implements IOPCSystems.GetGroupNames
        Return Children(ReferenceGroup, True)
    End Function

    Public Function SecureGetGroupNames(ByVal UserName As String, ByVal Password As String, ByVal ReferenceGroup As String) As String() Implements IOPCSystems.SecureGetGroupNames
        Return WithSuccess(Children(ReferenceGroup, True))
    End Function

    Public Function GetTagNames(ByVal ReferenceGroup As String) As String() Implements IOPCSystems.GetTagNames
        Return Children(ReferenceGroup, False)
    End Function

    Public Function SecureGetTagNames(ByVal UserName As String, ByVal Password As String, ByVal ReferenceGroup As String) As String() Implements IOPCSystems.SecureGetTagNames
        Return WithSuccess(Children(ReferenceGroup, False))
    End Function

    Public Function GetParameterNames(ByVal FullTagPath As String) As String() Implements IOPCSystems.GetParameterNames
        If m_TagNames.Contains(FullTagPath) Then Return Parameters.Clone()
        Return New String() {}
    End Function

    Public Function GetTag_Parameter_Strings() As String() Implements IOPCSystems.GetTag_Parameter_Strings
        Return Parameters.Clone()
    End Function

    Public Function GetTag_ParameterType_Strings() As String() Implements IOPCSystems.GetTag_ParameterType_Strings
        Return ParameterTypes.Clone()
    End Function

    ' The tag's parameter named by Attribute (by Parameter when Attribute is empty).
    Public Function GetTag_Parameter_Value(ByVal Parameter As String, ByVal Attribute As String, ByVal TagName As String, ByVal GroupPath As String) As Object Implements IOPCSystems.GetTag_Parameter_Value
        Dim name As String = If(GroupPath = "", TagName, GroupPath & "." & TagName) & "." & If(Attribute = "", Parameter, Attribute)
        SyncLock m_Lock
            Dim p As ClassPoint = m_Points(name)
            If p Is Nothing Then Return Nothing
            Return p.Value
        End SyncLock
    End Function

    ' The stand-in's one OPC server: its branches are the groups, its items the tags.
    Public Function GetListOfOPCServers3(ByVal NetworkNode As String, ByVal CategoryFolder As String, ByVal ServerAccess As Integer) As String() Implements IOPCSystems.GetListOfOPCServers3
        Return New String() {OPCServerName}
    End Function

    Public Function SecureGetListOfOPCServers3(ByVal UserName As String, ByVal Password As String, ByVal NetworkNode As String, ByVal CategoryFolder As String, ByVal ServerAccess As Integer) As String() Implements IOPCSystems.SecureGetListOfOPCServers3
        Return WithSuccess(GetListOfOPCServers3(NetworkNode, CategoryFolder, ServerAccess))
    End Function

    Public Function GetOPCBranches4(ByVal NetworkNode As String, ByVal CategoryFolder As String, ByVal OPCServer As String, ByVal BranchPath As String) As String() Implements IOPCSystems.GetOPCBranches4
        Return Pairs(BranchPath, True)
    End Function

    Public Function SecureGetOPCBranches4(ByVal UserName As String, ByVal Password As String, ByVal NetworkNode As String, ByVal CategoryFolder As String, ByVal OPCServer As String, ByVal BranchPath As String) As String() Implements IOPCSystems.SecureGetOPCBranches4
        Return WithSuccess(Pairs(BranchPath, True))
    End Function

    Public Function GetBrowseOPCItems3(ByVal NetworkNode As String, ByVal CategoryFolder As String, ByVal OPCServer As String, ByVal BranchPath As String) As String() Implements IOPCSystems.GetBrowseOPCItems3
        Return Pairs(BranchPath, False)
    End Function

    Public Function SecureGetBrowseOPCItems3(ByVal UserName As String, ByVal Password As String, ByVal NetworkNode As String, ByVal CategoryFolder As String, ByVal OPCServer As String, ByVal BranchPath As String) As String() Implements IOPCSystems.SecureGetBrowseOPCItems3
        Return WithSuccess(Pairs(BranchPath, False))
    End Function

    ' Browsing opens no OPC server connections here, so there is nothing to release.
    Public Sub DisconnectFromServers(ByVal CategoryFolder As String) Implements IOPCSystems.DisconnectFromServers
    End Sub
#End Region

End Class
