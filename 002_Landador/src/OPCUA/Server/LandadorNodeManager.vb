' Maintains a dynamic OPC UA address space where each tag is addressed by a path split on a
' separator character. The leading segments of a path become folders under a single root folder,
' and the last segment becomes a variable or property whose NodeId string is the full path.
' CreateAddressSpace must run first, because Find, AddVariable, AddProperty, RemoveTag and
' UpdateTag all start from the root it stores. Client lookups go through GetManagerHandle, which
' checks the predefined-node table and can call OnUnknownNodeId to have a missing node created on
' demand. OnMonitoredItemDeleted forwards nodes to OnRemoveNode. The private helpers build
' folders, objects, types, views, methods and data items, with write handlers that check type,
' index range and value limits.
Imports Microsoft.Extensions.Logging
Imports Opc.Ua
Imports Opc.Ua.Test
Imports Opc.Ua.Server
Imports Landador.OPCUA.Utility
Namespace OPCUA.Server
    Partial Public Class LandadorNodeManager
        Inherits CustomNodeManager2

#Region " Data Container "
        ''' <summary>
        ''' Set once in the constructor and never Nothing afterwards, since an absent configuration
        ''' extension is replaced by a default instance.
        ''' </summary>
        Private ReadOnly mConfiguration As LandadorServerConfiguration
        ''' <summary>
        ''' Random value source for getNewValue, created on first use rather than in the
        ''' constructor.
        ''' </summary>
        Private mGenerator As DataGenerator
        ''' <summary>
        ''' Top of every tag path: set by CreateAddressSpace, used as the starting point by Find and
        ''' addFolders, and the stopping point for RemoveTag's upward pruning.
        ''' </summary>
        Private mRoot As FolderState

        ''' <summary>
        ''' Supplies the Company value that CreateAddressSpace uses as both NodeId string and name
        ''' of the root folder.
        ''' </summary>
        Private ReadOnly mLandadorServer As LandadorServer
        ''' <summary>
        ''' Splits tag paths into segments, '.' unless the constructor is given another character;
        ''' addFolders also uses it to rebuild cumulative folder ids, so a given path always maps to
        ''' the same NodeIds.
        ''' </summary>
        Private ReadOnly mSep As Char
        ''' <summary>
        ''' Starts as OnWriteVariableInternal, so type checking and partial array writes are in
        ''' place until a different handler is assigned through OnWriteVariable.
        ''' </summary>
        Private mOnWriteVariable As NodeValueEventHandler = AddressOf OnWriteVariableInternal
        ''' <summary>
        ''' Optional hook that GetManagerHandle calls for node ids that are not yet registered;
        ''' while it is Nothing, unknown ids are refused.
        ''' </summary>
        Private mOnUnknownNodeId As UnknownNodeIdDelegate = Nothing
        ''' <summary>
        ''' Optional hook invoked with the node behind a monitored item when that item is deleted.
        ''' </summary>
        Private mOnRemoveNode As RemoveNodeDelegate = Nothing

        Public Sub New(server As IServerInternal,
                       configuration As ApplicationConfiguration,
                       landadorServer As LandadorServer, Optional ByVal sep As Char = "."c)
            ' The application URI is passed as the namespace URI, so NamespaceIndex, used in every
            ' NodeId and BrowseName built here, is that URI's index in the server's namespace
            ' table.
            MyBase.New(server, configuration, configuration.ApplicationUri)
            mSep = sep
            mLandadorServer = landadorServer
            ' Registers this manager as the NodeId factory, so ids the SDK assigns through
            ' SystemContext come from the [New] override below.
            SystemContext.NodeIdFactory = Me
            ' Falls back to default settings when the application configuration has no
            ' LandadorServerConfiguration extension.
            mConfiguration = configuration.ParseExtension(Of LandadorServerConfiguration)()
            If mConfiguration Is Nothing Then
                mConfiguration = New LandadorServerConfiguration()
            End If
        End Sub
        Protected Overrides Sub Dispose(disposing As Boolean)
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Nothing until CreateAddressSpace has run.
        ''' </summary>
        Public ReadOnly Property Root As FolderState
            Get
                Return mRoot
            End Get
        End Property

        Public Property OnWriteVariable As NodeValueEventHandler
            Get
                Return mOnWriteVariable
            End Get
            Set(value As NodeValueEventHandler)
                mOnWriteVariable = value
            End Set
        End Property
        ''' <summary>
        ''' GetManagerHandle looks the id up again after the delegate returns True, so the delegate
        ''' must also register the node (for example through AddVariable, which calls
        ''' AddPredefinedNode) for the request to succeed.
        ''' </summary>
        Public Property OnUnknownNodeId As UnknownNodeIdDelegate
            Get
                Return mOnUnknownNodeId
            End Get
            Set(value As UnknownNodeIdDelegate)
                mOnUnknownNodeId = value
            End Set
        End Property
        ''' <summary>
        ''' Receives the node of the handle whose monitored item was deleted.
        ''' </summary>
        Public Property OnRemoveNode As RemoveNodeDelegate
            Get
                Return mOnRemoveNode
            End Get
            Set(value As RemoveNodeDelegate)
                mOnRemoveNode = value
            End Set
        End Property
#End Region


#Region " INodeFactory "
        ''' <summary>
        ''' Derives a child's NodeId from its parent's string identifier: a child with SymbolicName
        ''' "X" under a parent whose id is "Line1.Motor" gets "Line1.Motor/X" in the parent's
        ''' namespace. A node that is not an instance, has no parent, or whose parent id is not a
        ''' string keeps the NodeId it already has.
        ''' </summary>
        Public Overrides Function [New](context As ISystemContext,
                                        node As NodeState) As NodeId
            Dim baseInstance = TryCast(node, BaseInstanceState)
            If baseInstance IsNot Nothing Then
                If baseInstance.Parent IsNot Nothing Then
                    Dim partId = TryCast(baseInstance.Parent.NodeId.Identifier, String)
                    If partId IsNot Nothing Then
                        Return New NodeId(partId & "/" & baseInstance.SymbolicName, baseInstance.Parent.NodeId.NamespaceIndex)
                    End If
                End If
            End If
            Return node.NodeId
        End Function

        ''' <summary>
        ''' Called by the server when it builds the address space; holding the manager's Lock keeps
        ''' lookups from seeing a half-built root.
        ''' </summary>
        Public Overrides Sub CreateAddressSpace(externalReferences As System.Collections.Generic.IDictionary(Of NodeId, System.Collections.Generic.IList(Of IReference)))
            SyncLock Lock
                Dim references As IList(Of IReference) = Nothing
                ' externalReferences collects references that other node managers must add to
                ' nodes they own; the list for the standard Objects folder is created if no
                ' manager has added one yet.
                If Not externalReferences.TryGetValue(ObjectIds.ObjectsFolder, references) Then
                    references = New List(Of IReference)()
                    externalReferences(ObjectIds.ObjectsFolder) = references
                End If
                Dim company = mLandadorServer.Company
                ' With no parent, the root is not attached to any other node state here; the links
                ' to the Objects folder are added by reference below.
                Dim root = createFolder(Nothing, company, company)

                ' Together, these two references link the root and the Objects folder in both
                ' directions: the inverse one is stored on the root, and the forward one is handed
                ' to the manager that owns the Objects folder, so browsing from Objects reaches
                ' the root.
                root.AddReference(ReferenceTypeIds.Organizes, True, ObjectIds.ObjectsFolder)
                references.Add(New NodeStateReference(ReferenceTypeIds.Organizes, False, root.NodeId))

                ' Marking the root as an event notifier and registering it as a root notifier lets
                ' clients subscribed to the Server object receive events raised below it.
                root.EventNotifier = EventNotifiers.SubscribeToEvents
                AddRootNotifier(root)

                mRoot = root
                'Anche se è un puntatore a un oggetto Folder
                'va anche aggiunto alla collezione degli oggetti (interni) gestiti dal server
                AddPredefinedNode(SystemContext, root)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Adds a scalar variable.
        ''' </summary>
        Public Function AddVariable(path As String, datatype As BuiltInType, statusCode As StatusCode, timestamp As DateTime, accessType As AccessRights, description As String) As NodeState
            ' Delegates with ValueRanks.Scalar, so the node expects single values rather than
            ' arrays.
            Return AddVariable(path, datatype, ValueRanks.Scalar, statusCode, timestamp, accessType, description)
        End Function
        Public Function AddVariable(path As String,
                                    datatype As BuiltInType,
                                    valueRank As Integer,
                                    statusCode As StatusCode,
                                    timestamp As DateTime,
                                    accessType As AccessRights,
                                    description As String) As NodeState

            ' If a node already exists at this path, the call does nothing and returns Nothing, so
            ' callers can tell a new node from a duplicate.
            Dim node = Find(path)
            If node Is Nothing Then
                Dim separators() As Char = {mSep}
                ' With separator '.', "Line1.Motor.Speed" gives three segments: folders Line1 and
                ' Motor, then the variable Speed.
                Dim segments() As String = path.Split(separators)
                ' Reuses existing folders and creates missing ones; for a single-segment path the
                ' parent is the root.
                Dim parent As BaseInstanceState = addFolders(segments)
                Dim name = segments(segments.Length - 1)
                ' The NodeId string is the whole path, such as "Line1.Motor.Speed", while the name
                ' is only the last segment; accessType is narrowed to the byte form used for
                ' access levels.
                Dim newVariable = createVariable(parent, path, name, datatype, valueRank, statusCode, timestamp, CByte(accessType), description)
                ' Registering the node as predefined is what lets GetManagerHandle resolve its
                ' NodeId.
                AddPredefinedNode(SystemContext, newVariable)
                Return newVariable
            Else
                Return Nothing
            End If
        End Function
        Public Function AddProperty(path As String, datatype As BuiltInType, statusCode As StatusCode, timestamp As DateTime, accessType As AccessRights, description As String) As NodeState
            ' Same flow as AddVariable, but the leaf is a property built by createProperty and is
            ' always scalar; an existing path again yields Nothing.
            Dim node = Find(path)
            If node Is Nothing Then
                Dim separators() As Char = {mSep}
                Dim segments() As String = path.Split(separators)
                Dim lastParent As BaseInstanceState = addFolders(segments)

                Dim name = segments(segments.Length - 1)
                Dim newProperty = createProperty(lastParent, path, name, datatype, ValueRanks.Scalar, statusCode, timestamp, CByte(accessType), description)
                AddPredefinedNode(SystemContext, newProperty)
                Return newProperty
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Removes the node at path, then prunes each ancestor folder that the removal left empty.
        ''' For "A.B.C", where A holds only B and B holds only C, the nodes C, B and A are removed
        ''' in turn. The root is never removed, and the walk stops at the first ancestor that still
        ''' has children. An unknown path does nothing.
        ''' </summary>
        Public Sub RemoveTag(path As String)

            Dim node = Find(path)
            If node IsNot Nothing Then
                Dim parent As NodeState
                Do
                    parent = node.Parent
                    ' Unregisters the node, so GetManagerHandle can no longer resolve it, before
                    ' detaching it from its parent's child list.
                    RemovePredefinedNode(SystemContext, node, Nothing)
                    parent.RemoveChild(node)
                    Dim children As New List(Of BaseInstanceState)
                    ' Children are read again after the removal to decide whether the parent is
                    ' now empty.
                    parent.GetChildren(SystemContext, children)
                    If children.Count = 0 AndAlso parent IsNot mRoot Then
                        ' The now-empty parent becomes the next node to remove.
                        node = CType(parent, BaseInstanceState)
                    Else
                        Exit Sub
                    End If
                Loop
            End If

        End Sub
        ''' <summary>
        ''' Stamps the update with the current UTC time.
        ''' </summary>
        Public Sub UpdateTag(path As String, value As Object, quality As StatusCode)

            UpdateTag(path, value, quality, DateTime.UtcNow)
        End Sub
        ''' <summary>
        ''' Sets value, status and timestamp directly, without going through the client write
        ''' handlers; ClearChangeMasks reports the change to the SDK, so monitored items on the node
        ''' are notified. A path that does not resolve is ignored.
        ''' </summary>
        Public Sub UpdateTag(path As String, value As Object, quality As StatusCode, timestamp As DateTime)
            Dim node As NodeState = Find(path)
            If node IsNot Nothing Then
                ' The property case is tested first; any other node at the path is treated as a
                ' BaseDataVariableState.
                Dim prop As PropertyState = TryCast(node, PropertyState)
                If prop IsNot Nothing Then
                    prop.StatusCode = quality
                    prop.Value = value
                    prop.Timestamp = timestamp
                    prop.ClearChangeMasks(SystemContext, False)
                Else
                    Dim variable As BaseDataVariableState = CType(node, BaseDataVariableState)
                    variable.StatusCode = quality
                    variable.Value = value
                    variable.Timestamp = timestamp
                    variable.ClearChangeMasks(SystemContext, False)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Walks or builds the folder chain for every segment except the last and returns the
        ''' deepest folder, or the root when the path has one segment. Folder ids are cumulative:
        ''' for "A.B.C" with '.', folder A gets id "A" and folder B gets id "A.B", in line with the
        ''' full-path id of the leaf.
        ''' </summary>
        Private Function addFolders(segments() As String) As BaseInstanceState
            Dim lastParent As BaseInstanceState = mRoot
            If segments.Length > 1 Then
                Dim node As BaseInstanceState

                Dim folderPath = segments(0)
                For i As Integer = 0 To segments.Length - 2
                    ' Folders are matched by SymbolicName, which createFolder sets to the segment
                    ' text.
                    node = lastParent.FindChildBySymbolicName(SystemContext, segments(i))
                    If node Is Nothing Then
                        node = createFolder(lastParent, folderPath, segments(i))
                        ' New folders are registered, so their NodeIds resolve as well.
                        AddPredefinedNode(SystemContext, node)
                    End If
                    lastParent = node
                    ' Prepares the id for the next level; after the last pass it holds the full
                    ' path, which is not used.
                    folderPath &= mSep & segments(i + 1)
                Next
            End If
            Return lastParent

        End Function
        ''' <summary>
        ''' Resolves a path by matching each segment against child SymbolicNames, starting below the
        ''' root, and returns Nothing as soon as one segment has no match. It only reads the tree
        ''' and does not take the Lock.
        ''' </summary>
        Public Function Find(path As String) As BaseInstanceState
            Dim separators() As Char = {mSep}
            Dim segments() As String = path.Split(separators)
            Dim lastParent As BaseInstanceState = mRoot
            Dim node As BaseInstanceState = Nothing
            For i As Integer = 0 To segments.Length - 1
                node = lastParent.FindChildBySymbolicName(SystemContext, segments(i))
                If node Is Nothing Then
                    Return Nothing
                End If
                lastParent = node
            Next
            Return node
        End Function
        ''' <summary>
        ''' Accepts any written value unchanged.
        ''' </summary>
        Private Function OnWriteTrigger(context As ISystemContext,
                                      node As NodeState,
                                      ByRef value As Object) As ServiceResult
            Return ServiceResult.Good
        End Function
#End Region

#Region " CustomNodeManager2 "

        ''' <summary>
        ''' Creates a new folder.
        ''' </summary>
        Private Function createFolder(parent As NodeState, path As String, name As String, Optional description As String = "") As FolderState
            ' path becomes the string NodeId in this manager's namespace, and name becomes
            ' SymbolicName, BrowseName and DisplayName. Attribute writes are disabled, and the
            ' folder raises no events unless changed later, as CreateAddressSpace does for the
            ' root.
            Dim folder As New FolderState(parent)
            folder.SymbolicName = name
            folder.ReferenceTypeId = ReferenceTypeIds.Organizes
            folder.TypeDefinitionId = ObjectTypeIds.FolderType
            folder.NodeId = New NodeId(path, NamespaceIndex)
            folder.BrowseName = New QualifiedName(name, NamespaceIndex)
            folder.DisplayName = folder.BrowseName.Name
            folder.WriteMask = AttributeWriteMask.None
            folder.UserWriteMask = AttributeWriteMask.None
            folder.EventNotifier = EventNotifiers.None
            folder.Description = description

            ' AddChild links the folder to its parent by the Organizes ReferenceTypeId set above;
            ' registering the folder as a predefined node is left to the caller.
            If parent IsNot Nothing Then
                parent.AddChild(folder)
            End If

            Return folder
        End Function
        ''' <summary>
        ''' Creates a new object.
        ''' </summary>
        Private Function createObject(parent As NodeState, path As String, name As String) As BaseObjectState
            ' Same setup as createFolder, but typed as BaseObjectType and without a description;
            ' registration is likewise left to the caller.
            Dim folder As New BaseObjectState(parent)
            folder.SymbolicName = name
            folder.ReferenceTypeId = ReferenceTypeIds.Organizes
            folder.TypeDefinitionId = ObjectTypeIds.BaseObjectType
            folder.NodeId = New NodeId(path, NamespaceIndex)
            folder.BrowseName = New QualifiedName(name, NamespaceIndex)
            folder.DisplayName = folder.BrowseName.Name
            folder.WriteMask = AttributeWriteMask.None
            folder.UserWriteMask = AttributeWriteMask.None
            folder.EventNotifier = EventNotifiers.None

            If parent IsNot Nothing Then
                parent.AddChild(folder)
            End If

            Return folder
        End Function

        ''' <summary>
        ''' Creates a new object type.
        ''' </summary>
        Private Function createObjectType(parent As NodeState, externalReferences As System.Collections.Generic.IDictionary(Of NodeId, System.Collections.Generic.IList(Of IReference)), path As String, name As String) As BaseObjectTypeState
            ' Declares a subtype of BaseObjectType. Because BaseObjectType belongs to another
            ' manager, the HasSubtype link is queued in externalReferences for that manager.
            ' Unlike the instance helpers, this one registers the type itself.
            Dim type As New BaseObjectTypeState()
            type.SymbolicName = name
            type.SuperTypeId = ObjectTypeIds.BaseObjectType
            type.NodeId = New NodeId(path, NamespaceIndex)
            type.BrowseName = New QualifiedName(name, NamespaceIndex)
            type.DisplayName = type.BrowseName.Name
            type.WriteMask = AttributeWriteMask.None
            type.UserWriteMask = AttributeWriteMask.None
            type.IsAbstract = False

            Dim references As IList(Of IReference) = Nothing

            If Not externalReferences.TryGetValue(ObjectTypeIds.BaseObjectType, references) Then
                references = New List(Of IReference)()
                externalReferences(ObjectTypeIds.BaseObjectType) = references
            End If

            references.Add(New NodeStateReference(ReferenceTypeIds.HasSubtype, False, type.NodeId))

            ' An optional parent is linked by Organizes references on both nodes rather than
            ' through AddChild.
            If parent IsNot Nothing Then
                parent.AddReference(ReferenceTypeIds.Organizes, False, type.NodeId)
                type.AddReference(ReferenceTypeIds.Organizes, True, parent.NodeId)
            End If

            AddPredefinedNode(SystemContext, type)
            Return type
        End Function

        Private Function createMeshVariable(parent As NodeState, path As String, name As String, ParamArray peers As NodeState()) As BaseDataVariableState
            ' The short createVariable overload gives a Double scalar with Good status, the
            ' current UTC time and read/write access.
            Dim variable As BaseDataVariableState = createVariable(parent, path, name, BuiltInType.Double, ValueRanks.Scalar)
            ' For each peer P and the new variable V, the result is P HasCause V and V HasEffect
            ' P, each stored on both ends as one forward and one inverse reference.
            If peers IsNot Nothing Then
                For Each peer In peers
                    ' add bi-directional assocations between variables.
                    peer.AddReference(ReferenceTypeIds.HasCause, False, variable.NodeId)
                    variable.AddReference(ReferenceTypeIds.HasCause, True, peer.NodeId)

                    peer.AddReference(ReferenceTypeIds.HasEffect, True, variable.NodeId)
                    variable.AddReference(ReferenceTypeIds.HasEffect, False, peer.NodeId)
                Next
            End If
            Return variable
        End Function

        ''' <summary>
        ''' Returns numVariables + 1 data items: one at path with the given name, then numbered
        ''' copies. With name "T", path "P" and numVariables 2, the results are T at P, T000 at
        ''' P/Mass/T000 and T001 at P/Mass/T001, all under the same parent; "Mass" appears only in
        ''' the ids.
        ''' </summary>
        Private Function createDataItemVariables(parent As NodeState, path As String, name As String, dataType As BuiltInType, valueRank As Integer, numVariables As UShort) As DataItemState()
            Dim variables As New List(Of DataItemState)

            ' add a test variable.
            variables.Add(createDataItemVariable(parent, path, name, dataType, valueRank))
            ' The bound is computed as Integer, so a numVariables of 0 gives -1 and skips the loop
            ' instead of wrapping.
            For ii As Integer = 0 To numVariables - 1
                Dim variableName As String = String.Format("{0}{1}", name, ii.ToString("000"))
                Dim variablePath As String = String.Format("{0}/Mass/{1}", path, variableName)
                variables.Add(createDataItemVariable(parent, variablePath, variableName, dataType, valueRank))
            Next
            Return variables.ToArray()
        End Function

        ''' <summary>
        ''' Rejects values whose type does not match the node's DataType and ValueRank, then rounds
        ''' any non-DateTime value to ValuePrecision decimal digits. With ValuePrecision 2, a
        ''' written 3.14159 becomes 3.14 and is cast back to the built-in type detected for the
        ''' incoming value before the SDK stores it.
        ''' </summary>
        Private Function OnWriteDataItem(context As ISystemContext,
                                        node As NodeState,
                                        indexRange As NumericRange,
                                          dataEncoding As QualifiedName,
                                          ByRef value As Object,
                                          ByRef statusCode As StatusCode,
                                          ByRef timestamp As DateTime) As ServiceResult

            Dim variable As DataItemState = TryCast(node, DataItemState)

            ' The returned TypeInfo also supplies the built-in type used for the cast back after
            ' rounding.
            Dim valueType As TypeInfo = TypeInfo.IsInstanceOfDataType(
                      value,
                      variable.DataType,
                      variable.ValueRank,
                      context.NamespaceUris,
                      context.TypeTable)

            If valueType Is Nothing OrElse valueType Is TypeInfo.Unknown Then
                Return StatusCodes.BadTypeMismatch
            End If

            ' round value to specified precision.
            If valueType.BuiltInType <> BuiltInType.DateTime Then
                Dim number As Double = Convert.ToDouble(value)
                number = Global.System.Math.Round(number, CInt(variable.ValuePrecision.Value))
                ' update the value.
                value = TypeInfo.Cast(number, valueType.BuiltInType)

            End If

            Return ServiceResult.Good
        End Function

        ''' <summary>
        ''' Overload chain that fills initialValues, then the final argument, with Nothing before
        ''' reaching the full createAnalogItemVariable.
        ''' </summary>
        Private Function createAnalogItemVariable(parent As NodeState, path As String, name As String, dataType As BuiltInType, valueRank As Integer) As DataItemState
            Return createAnalogItemVariable(parent, path, name, dataType, valueRank, Nothing)
        End Function

        Private Function createAnalogItemVariable(parent As NodeState, path As String, name As String, dataType As BuiltInType, valueRank As Integer, initialValues As Object) As DataItemState
            Return createAnalogItemVariable(parent, path, name, dataType, valueRank, initialValues, Nothing)
        End Function

        ''' <summary>
        ''' Builds a Boolean data item whose TrueState and FalseState properties hold the labels for
        ''' its two values; it is attached to the parent but not registered.
        ''' </summary>
        Private Function createTwoStateDiscreteItemVariable(parent As NodeState, path As String, name As String, trueState As String, falseState As String) As DataItemState
            Dim variable As New TwoStateDiscreteState(parent)

            variable.NodeId = New NodeId(path, NamespaceIndex)
            variable.BrowseName = New QualifiedName(name, NamespaceIndex)
            variable.DisplayName = variable.BrowseName.Name
            variable.WriteMask = AttributeWriteMask.None
            variable.UserWriteMask = AttributeWriteMask.None

            ' The final True asks the SDK to assign NodeIds to the nodes it creates, which it gets
            ' from the NodeIdFactory set in the constructor.
            variable.Create(
                SystemContext,
                Nothing,
                variable.BrowseName,
                Nothing,
                True)

            ' add mandatory values.
            variable.SymbolicName = name
            variable.ReferenceTypeId = ReferenceTypeIds.Organizes
            ' DataType and ValueRank must be set before getNewValue, because it reads them to
            ' choose the kind of random value.
            variable.DataType = DataTypeIds.Boolean
            variable.ValueRank = ValueRanks.Scalar
            variable.AccessLevel = AccessLevels.CurrentReadOrWrite
            variable.UserAccessLevel = AccessLevels.CurrentReadOrWrite
            variable.Historizing = False
            variable.Value = CBool(getNewValue(variable))
            variable.StatusCode = StatusCodes.Good
            variable.Timestamp = DateTime.UtcNow

            ' add optional values.
            With variable
                ' Clients may write the labels as well as the value.
                .TrueState.Value = trueState
                .TrueState.AccessLevel = AccessLevels.CurrentReadOrWrite
                .TrueState.UserAccessLevel = AccessLevels.CurrentReadOrWrite

                .FalseState.Value = falseState
                .FalseState.AccessLevel = AccessLevels.CurrentReadOrWrite
                .FalseState.UserAccessLevel = AccessLevels.CurrentReadOrWrite
            End With

            If parent IsNot Nothing Then
                parent.AddChild(variable)
            End If

            Return variable
        End Function

        ''' <summary>
        ''' Builds a UInt32 data item whose value indexes the EnumStrings array made from values; it
        ''' starts at 0, the first label.
        ''' </summary>
        Private Function createMultiStateDiscreteItemVariable(parent As NodeState, path As String, name As String, ParamArray values As String()) As DataItemState
            Dim variable As New MultiStateDiscreteState(parent)

            With variable
                .NodeId = New NodeId(path, NamespaceIndex)
                .BrowseName = New QualifiedName(name, NamespaceIndex)
                .DisplayName = variable.BrowseName.Name
                .WriteMask = AttributeWriteMask.None
                .UserWriteMask = AttributeWriteMask.None

                .Create(
                    SystemContext,
                    Nothing,
                    variable.BrowseName,
                    Nothing,
                    True)

                ' add mandatory values.
                .SymbolicName = name
                .ReferenceTypeId = ReferenceTypeIds.Organizes
                .DataType = DataTypeIds.UInt32
                .ValueRank = ValueRanks.Scalar
                .AccessLevel = AccessLevels.CurrentReadOrWrite
                .UserAccessLevel = AccessLevels.CurrentReadOrWrite
                .Historizing = False
                .Value = CType(0, UInt32)
                .StatusCode = StatusCodes.Good
                .Timestamp = DateTime.UtcNow

                ' An upper bound of values.Length - 1 gives one slot per label.
                Dim enumStrings As LocalizedText() = New LocalizedText(values.Length - 1) {}

                For ii As Integer = 0 To enumStrings.Length - 1
                    ' Each String converts implicitly to a LocalizedText.
                    enumStrings(ii) = values(ii)
                Next

                ' add optional values.
                With .EnumStrings
                    .Value = enumStrings
                    .AccessLevel = AccessLevels.CurrentReadOrWrite
                    .UserAccessLevel = AccessLevels.CurrentReadOrWrite
                End With
            End With

            If parent IsNot Nothing Then
                parent.AddChild(variable)
            End If

            Return variable
        End Function

        ''' <summary>
        ''' After the type check, allows only whole-value writes whose number lies between 0 and the
        ''' label count minus 1. With three labels, 2 is accepted, while 3 or -1 returns
        ''' BadOutOfRange. An accepted value is passed on unchanged.
        ''' </summary>
        Private Function OnWriteDiscrete(context As ISystemContext,
                                    node As NodeState,
                                    indexRange As NumericRange,
                                    dataEncoding As QualifiedName,
                                    ByRef value As Object,
                                    ByRef statusCode As StatusCode,
                                    ByRef timestamp As DateTime) As ServiceResult
            Dim variable As MultiStateDiscreteState = TryCast(node, MultiStateDiscreteState)
            Dim valueType As TypeInfo = TypeInfo.IsInstanceOfDataType(
                        value,
                        variable.DataType,
                        variable.ValueRank,
                        context.NamespaceUris,
                        context.TypeTable)

            If valueType Is Nothing OrElse valueType Is TypeInfo.Unknown Then
                Return StatusCodes.BadTypeMismatch
            End If

            ' can only update the entire array for multi-state discrete items.
            If indexRange <> Opc.Ua.NumericRange.Empty Then
                Return StatusCodes.BadIndexRangeInvalid
            End If


            Dim number As Double = Convert.ToDouble(value)
            If number >= variable.EnumStrings.Value.Length Or number < 0 Then
                Return StatusCodes.BadOutOfRange

            End If

            Return ServiceResult.Good
        End Function

        ''' <summary>
        ''' For arrays (ValueRank &gt;= 0), a write with an index range is merged into the current
        ''' value, and the merged array replaces the incoming one. For scalars, any index range is
        ''' refused, and the value must lie inside EURange with both bounds included: with Low 0 and
        ''' High 100, 100 is accepted and 100.5 returns BadOutOfRange. Array values are not compared
        ''' with EURange.
        ''' </summary>
        Private Function OnWriteAnalog(context As ISystemContext,
                                      node As NodeState,
                                      indexRange As NumericRange,
                                      dataEncoding As QualifiedName,
                                      ByRef value As Object,
                                      ByRef statusCode As StatusCode,
                                      ByRef timestamp As DateTime) As ServiceResult
            Dim variable As AnalogItemState = TryCast(node, AnalogItemState)

            Dim valueType As TypeInfo = TypeInfo.IsInstanceOfDataType(
                      value,
                      variable.DataType,
                      variable.ValueRank,
                      context.NamespaceUris,
                      context.TypeTable)

            If valueType Is Nothing OrElse valueType Is TypeInfo.Unknown Then
                Return StatusCodes.BadTypeMismatch
            End If

            ' check if all or nothing for index range.
            If variable.ValueRank >= 0 Then
                If indexRange <> Opc.Ua.NumericRange.Empty Then
                    ' apply the index range.
                    Dim target As Object = variable.Value
                    ' UpdateRange places the incoming elements into target at the positions the
                    ' range selects; a bad result is returned to the client as the write status.
                    Dim [error] As ServiceResult = indexRange.UpdateRange(target, value)
                    If ServiceResult.IsBad([error]) Then
                        Return [error]
                    End If
                    value = target
                End If
            Else
                If indexRange <> Opc.Ua.NumericRange.Empty Then
                    Return StatusCodes.BadIndexRangeInvalid
                End If
                ' check the EURange.
                Dim number As Double = Convert.ToDouble(value)
                If number < variable.EURange.Value.Low OrElse number > variable.EURange.Value.High Then
                    Return StatusCodes.BadOutOfRange
                End If

            End If

            Return ServiceResult.Good
        End Function


        ''' <summary>
        ''' Shorthand that uses Good status, the current UTC time and read/write access; the
        ''' description defaults to empty.
        ''' </summary>
        Private Function createVariable(parent As NodeState, path As String, name As String, dataType As BuiltInType, valueRank As Integer, Optional description As String = "") As BaseDataVariableState
            Return createVariable(parent, path, name, dataType, valueRank, Opc.Ua.StatusCodes.Good, DateTime.UtcNow, AccessLevels.CurrentReadOrWrite, description)
        End Function
        ''' <summary>
        ''' Checks the value's type against DataType and ValueRank; for arrays, it then merges an
        ''' index-range write into the current value so that only the addressed elements change.
        ''' Scalar values of a matching type are accepted as written.
        ''' </summary>
        Private Function OnWriteVariableInternal(context As ISystemContext,
                                      node As NodeState,
                                      indexRange As NumericRange,
                                      dataEncoding As QualifiedName,
                                      ByRef value As Object,
                                      ByRef statusCode As StatusCode,
                                      ByRef timestamp As DateTime) As ServiceResult
            Dim variable As BaseDataVariableState = TryCast(node, BaseDataVariableState)
            Dim valueType As TypeInfo = TypeInfo.IsInstanceOfDataType(
                value,
                variable.DataType,
                variable.ValueRank,
                context.NamespaceUris,
                context.TypeTable)

            If valueType Is Nothing OrElse valueType Is TypeInfo.Unknown Then
                Return StatusCodes.BadTypeMismatch
            End If

            ' check if just updating part of an array.
            If variable.ValueRank >= 0 Then
                If indexRange <> Opc.Ua.NumericRange.Empty Then
                    Dim target As Object = variable.Value
                    Dim [error] As ServiceResult = indexRange.UpdateRange(target, value)
                    If ServiceResult.IsBad([error]) Then
                        Return [error]
                    End If
                    value = target
                End If
            End If
            Return ServiceResult.Good
        End Function
        ''' <summary>
        ''' Creates a folder at path and numVariables variables inside it. With name "V" and path
        ''' "P", the children are V000 at P/V000, V001 at P/V001 and so on. Unlike
        ''' createDataItemVariables, there is no unnumbered variable, and a count of 0 leaves the
        ''' folder empty.
        ''' </summary>
        Private Function createVariables(parent As NodeState, path As String, name As String, dataType As BuiltInType, valueRank As Integer, numVariables As UShort) As BaseDataVariableState()
            Dim container As FolderState = createFolder(parent, path, name)

            Dim variables As New List(Of BaseDataVariableState)()

            For ii As Integer = 0 To numVariables - 1
                Dim variableName As String = String.Format("{0}{1}", name, ii.ToString("000"))
                Dim variablePath As String = String.Format("{0}/{1}", path, variableName)
                variables.Add(createVariable(container, variablePath, variableName, dataType, valueRank))
            Next
            Return variables.ToArray()
        End Function

        ''' <summary>
        ''' Declares a subtype of Structure. As in createObjectType, the HasSubtype link is queued
        ''' in externalReferences for the manager that owns Structure, and the type is registered
        ''' here.
        ''' </summary>
        Private Function createDataType(parent As NodeState, externalReferences As System.Collections.Generic.IDictionary(Of NodeId, System.Collections.Generic.IList(Of IReference)), path As String, name As String) As DataTypeState
            Dim type As New DataTypeState()
            With type
                .SymbolicName = name
                .SuperTypeId = DataTypeIds.Structure
                .NodeId = New NodeId(path, NamespaceIndex)
                .BrowseName = New QualifiedName(name, NamespaceIndex)
                .DisplayName = type.BrowseName.Name
                .WriteMask = AttributeWriteMask.None
                .UserWriteMask = AttributeWriteMask.None
                .IsAbstract = False

                Dim references As IList(Of IReference) = Nothing

                If Not externalReferences.TryGetValue(DataTypeIds.Structure, references) Then
                    references = New List(Of IReference)()
                    externalReferences(DataTypeIds.Structure) = references
                End If

                references.Add(New NodeStateReference(ReferenceTypeIds.HasSubtype, False, .NodeId))

                If parent IsNot Nothing Then
                    parent.AddReference(ReferenceTypeIds.Organizes, False, type.NodeId)
                    .AddReference(ReferenceTypeIds.Organizes, True, parent.NodeId)
                End If
            End With

            AddPredefinedNode(SystemContext, type)
            Return type
        End Function

        ''' <summary>
        ''' Declares a symmetric non-hierarchical reference type whose inverse name equals its
        ''' forward name; it is linked below NonHierarchicalReferences through externalReferences.
        ''' </summary>
        Private Function createReferenceType(parent As NodeState, externalReferences As System.Collections.Generic.IDictionary(Of NodeId, System.Collections.Generic.IList(Of IReference)), path As String, name As String) As ReferenceTypeState
            Dim type As New ReferenceTypeState()
            With type
                .SymbolicName = name
                .SuperTypeId = ReferenceTypeIds.NonHierarchicalReferences
                .NodeId = New NodeId(path, NamespaceIndex)
                .BrowseName = New QualifiedName(name, NamespaceIndex)
                .DisplayName = type.BrowseName.Name
                .WriteMask = AttributeWriteMask.None
                .UserWriteMask = AttributeWriteMask.None
                .IsAbstract = False
                .Symmetric = True
                .InverseName = name

                Dim references As IList(Of IReference) = Nothing

                If Not externalReferences.TryGetValue(ReferenceTypeIds.NonHierarchicalReferences, references) Then
                    references = New List(Of IReference)()
                    externalReferences(ReferenceTypeIds.NonHierarchicalReferences) = references
                End If

                references.Add(New NodeStateReference(ReferenceTypeIds.HasSubtype, False, .NodeId))

                If parent IsNot Nothing Then
                    parent.AddReference(ReferenceTypeIds.Organizes, False, .NodeId)
                    .AddReference(ReferenceTypeIds.Organizes, True, parent.NodeId)
                End If
            End With
            AddPredefinedNode(SystemContext, type)
            Return type
        End Function

        ''' <summary>
        ''' Places the view in the standard Views folder: the inverse Organizes reference is stored
        ''' on the view, and the forward one is queued for the manager that owns the Views folder.
        ''' ContainsNoLoops declares that browsing within the view cannot cycle.
        ''' </summary>
        Private Function createView(parent As NodeState, externalReferences As System.Collections.Generic.IDictionary(Of NodeId, System.Collections.Generic.IList(Of IReference)), path As String, name As String) As ViewState
            Dim view As New ViewState()
            With view
                .SymbolicName = name
                .NodeId = New NodeId(path, NamespaceIndex)
                .BrowseName = New QualifiedName(name, NamespaceIndex)
                .DisplayName = view.BrowseName.Name
                .WriteMask = AttributeWriteMask.None
                .UserWriteMask = AttributeWriteMask.None
                .ContainsNoLoops = True

                Dim references As IList(Of IReference) = Nothing

                If Not externalReferences.TryGetValue(ObjectIds.ViewsFolder, references) Then
                    references = New List(Of IReference)()
                    externalReferences(ObjectIds.ViewsFolder) = references
                End If

                .AddReference(ReferenceTypeIds.Organizes, True, ObjectIds.ViewsFolder)
                references.Add(New NodeStateReference(ReferenceTypeIds.Organizes, False, view.NodeId))

                If parent IsNot Nothing Then
                    parent.AddReference(ReferenceTypeIds.Organizes, False, .NodeId)
                    .AddReference(ReferenceTypeIds.Organizes, True, parent.NodeId)
                End If

            End With

            AddPredefinedNode(SystemContext, view)
            Return view
        End Function

        ''' <summary>
        ''' Attached by HasComponent and marked executable for all users; registration is left to
        ''' the caller.
        ''' </summary>
        Private Function createMethod(parent As NodeState, path As String, name As String) As MethodState
            Dim method As New MethodState(parent)

            method.SymbolicName = name
            method.ReferenceTypeId = ReferenceTypeIds.HasComponent
            method.NodeId = New NodeId(path, NamespaceIndex)
            method.BrowseName = New QualifiedName(name, NamespaceIndex)
            method.DisplayName = method.BrowseName.Name
            method.WriteMask = AttributeWriteMask.None
            method.UserWriteMask = AttributeWriteMask.None
            method.Executable = True
            method.UserExecutable = True

            If parent IsNot Nothing Then
                parent.AddChild(method)
            End If

            Return method
        End Function

        ''' <summary>
        ''' Returns a random value matching the variable's DataType and ValueRank, retrying until
        ''' the generator yields something other than Nothing. The generator is created on the first
        ''' call with BoundaryValueFrequency 0, and array dimensions are given as {10}.
        ''' </summary>
        Private Function getNewValue(variable As BaseVariableState) As Object
            If mGenerator Is Nothing Then
                mGenerator = New DataGenerator(Nothing, ClientUtils.Telemetry) With {
                    .BoundaryValueFrequency = 0
                }
            End If

            Dim value As Object = Nothing

            Do While value Is Nothing
                value = mGenerator.GetRandom(variable.DataType, variable.ValueRank, New UInt32() {10}, Server.TypeTree)
            Loop
            Return value
        End Function
#End Region

#Region " Delete "
        ''' <summary>
        ''' Reverses CreateAddressSpace under the same lock by unregistering the root and removing
        ''' it from the root notifiers; mRoot itself stays set.
        ''' </summary>
        Public Overrides Sub DeleteAddressSpace()
            SyncLock Lock
                ' free existing resources.
                RemovePredefinedNode(SystemContext, mRoot, Nothing)
                RemoveRootNotifier(mRoot)
            End SyncLock

        End Sub

#End Region


#Region "Overrides"
        ''' <summary>
        ''' Resolves a NodeId for the SDK. The trace line is written only when it differs from the
        ''' previous one, which a Static local keeps across calls, so repeated requests for the same
        ''' node log once in a row.
        ''' </summary>
        Protected Overrides Function GetManagerHandle(context As ServerSystemContext, nodeId As NodeId, cache As IDictionary(Of NodeId, NodeState)) As NodeHandle
            Static lastTrace As String = String.Empty
            If Not lastTrace = Landador.Risorse.TestiOpcUa.RequestNodeID & nodeId.ToString Then
                lastTrace = Landador.Risorse.TestiOpcUa.RequestNodeID & nodeId.ToString
                ClientUtils.Logger.LogTrace(lastTrace)
            End If
            SyncLock Lock

                ' quickly exclude nodes that are not in the namespace.
                If Not IsNodeIdInNamespace(nodeId) Then
                    Return Nothing
                End If

                Dim predefinedNode As NodeState = Nothing

                ' A node not yet registered gets one chance to be created by the host through
                ' OnUnknownNodeId. Without a callback, or when the callback creates no node, the
                ' request is refused.
                If Not PredefinedNodes.TryGetValue(nodeId, predefinedNode) Then
                    If mOnUnknownNodeId IsNot Nothing Then
                        ' After OnUnknownNodeId there will be a chance that the node is known
                        ' when second call to TryGetValue, return validated NodeHandle
                        If Not mOnUnknownNodeId.Invoke(nodeId) OrElse Not PredefinedNodes.TryGetValue(nodeId, predefinedNode) Then
                            Return Nothing
                        End If
                    Else
                        Return Nothing
                    End If
                End If

                ' Handles are marked Validated, so ValidateNode returns the node without further
                ' checks.
                Return New NodeHandle() With {
                    .NodeId = nodeId,
                    .Node = predefinedNode,
                    .Validated = True
                }
            End SyncLock
        End Function
        ''' <summary>
        ''' Returns the node of a validated handle, which is what GetManagerHandle always produces;
        ''' a missing or unvalidated handle gives Nothing.
        ''' </summary>
        Protected Overrides Function ValidateNode(context As ServerSystemContext, handle As NodeHandle, cache As IDictionary(Of NodeId, NodeState)) As NodeState
            If handle Is Nothing Then
                Return Nothing
            ElseIf handle.Validated Then
                Return handle.Node
            Else
                Return Nothing
            End If

        End Function
        ''' <summary>
        ''' Logs the deleted item's NodeId, then passes the handle's node to OnRemoveNode if a
        ''' callback is set.
        ''' </summary>
        Protected Overrides Sub OnMonitoredItemDeleted(context As ServerSystemContext, handle As NodeHandle, monitoredItem As ISampledDataChangeMonitoredItem)
            ClientUtils.Logger.LogTrace(Landador.Risorse.TestiOpcUa.MonitoredItemDeleted & monitoredItem.NodeId.ToString)
            mOnRemoveNode?.Invoke(handle.Node)
        End Sub


#End Region

    End Class
End Namespace
