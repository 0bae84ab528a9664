' Plain stand-in for the OPC UA SDK: the in-memory address space (node ids, names, node states, references).
Namespace Opc.Ua

    ''' <summary>A node id: namespace index plus a numeric (UInteger) or String identifier; equal ids are equal keys.</summary>
    Public Class NodeId
        Public ReadOnly Property Identifier As Object
        Public ReadOnly Property NamespaceIndex As UShort
        Public Sub New(value As UInteger, namespaceIndex As UShort)
            Identifier = value
            Me.NamespaceIndex = namespaceIndex
        End Sub
        Public Sub New(value As String, namespaceIndex As UShort)
            Identifier = value
            Me.NamespaceIndex = namespaceIndex
        End Sub
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, NodeId)
            Return other IsNot Nothing AndAlso other.NamespaceIndex = NamespaceIndex AndAlso Object.Equals(other.Identifier, Identifier)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return NamespaceIndex Xor If(Identifier Is Nothing, 0, Identifier.GetHashCode())
        End Function
        ''' <summary>Text form "ns=1;s=Area.Tag" or "i=85".</summary>
        Public Overrides Function ToString() As String
            Return If(NamespaceIndex > 0, "ns=" & NamespaceIndex & ";", "") & If(TypeOf Identifier Is String, "s=", "i=") & Convert.ToString(Identifier)
        End Function
    End Class

    Public Class QualifiedName
        Public ReadOnly Property Name As String
        Public ReadOnly Property NamespaceIndex As UShort
        Public Sub New(name As String, namespaceIndex As UShort)
            Me.Name = name
            Me.NamespaceIndex = namespaceIndex
        End Sub
        Public Overrides Function ToString() As String
            Return If(NamespaceIndex > 0, NamespaceIndex & ":", "") & Name
        End Function
    End Class

    Public Class LocalizedText
        Public ReadOnly Property Text As String
        Public Sub New(text As String)
            Me.Text = text
        End Sub
        Public Shared Widening Operator CType(text As String) As LocalizedText
            Return If(text Is Nothing, Nothing, New LocalizedText(text))
        End Operator
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>What changed on a node since ClearChangeMasks last ran.</summary>
    <Flags>
    Public Enum NodeStateChangeMasks
        ''' <summary>
        ''' This stub has only these three bits. The SDK's enumeration also has NonValue and
        ''' Deleted, so attribute changes and deletions are never flagged here.
        ''' </summary>
        None = 0
        Children = 1
        References = 2
        Value = 4
    End Enum

    Public Delegate Sub NodeStateChangedHandler(context As ISystemContext, node As NodeState, changes As NodeStateChangeMasks)

    Public Delegate Function NodeValueEventHandler(context As ISystemContext, node As NodeState, indexRange As NumericRange, dataEncoding As QualifiedName,
                                                   ByRef value As Object, ByRef statusCode As StatusCode, ByRef timestamp As DateTime) As ServiceResult

    Public Interface IReference
        ReadOnly Property ReferenceTypeId As NodeId
        ReadOnly Property IsInverse As Boolean
        ReadOnly Property TargetId As NodeId
    End Interface

    Public Class NodeStateReference
        Implements IReference
        Public ReadOnly Property ReferenceTypeId As NodeId Implements IReference.ReferenceTypeId
        Public ReadOnly Property IsInverse As Boolean Implements IReference.IsInverse
        Public ReadOnly Property TargetId As NodeId Implements IReference.TargetId
        Public Sub New(referenceTypeId As NodeId, isInverse As Boolean, targetId As NodeId)
            Me.ReferenceTypeId = referenceTypeId
            Me.IsInverse = isInverse
            Me.TargetId = targetId
        End Sub
    End Class

    ''' <summary>A reference between nodes of different managers (kept only as a type here).</summary>
    Public Class LocalReference
    End Class

    Public Class NamespaceTable
        Private ReadOnly mUris As New List(Of String)
        Public Sub New(ParamArray uris As String())
            mUris.AddRange(uris)
        End Sub
        Public Function GetIndexOrAppend(uri As String) As UShort
            SyncLock mUris
                Dim i = mUris.IndexOf(uri)
                If i < 0 Then
                    mUris.Add(uri)
                    i = mUris.Count - 1
                End If
                Return CUShort(i)
            End SyncLock
        End Function
        Public Function GetString(index As Integer) As String
            Return If(index >= 0 AndAlso index < mUris.Count, mUris(index), Nothing)
        End Function
    End Class

    Public Interface ITypeTable
    End Interface

    Public Class TypeTable
        Implements ITypeTable
    End Class

    Public Interface INodeIdFactory
        Function [New](context As ISystemContext, node As NodeState) As NodeId
    End Interface

    Public Interface ISystemContext
        ReadOnly Property NamespaceUris As NamespaceTable
        ReadOnly Property TypeTable As ITypeTable
        ReadOnly Property NodeIdFactory As INodeIdFactory
    End Interface

    Public Class SessionSystemContext
        Implements ISystemContext
        Public Sub New(namespaceUris As NamespaceTable, typeTable As ITypeTable)
            Me.NamespaceUris = namespaceUris
            Me.TypeTable = typeTable
        End Sub
        Public ReadOnly Property NamespaceUris As NamespaceTable Implements ISystemContext.NamespaceUris
        Public ReadOnly Property TypeTable As ITypeTable Implements ISystemContext.TypeTable
        Public Property NodeIdFactory As INodeIdFactory Implements ISystemContext.NodeIdFactory
    End Class

    ''' <summary>Base of every node: identity, names, children and references.</summary>
    Public MustInherit Class NodeState
        Private ReadOnly mChildren As New List(Of BaseInstanceState)
        Private ReadOnly mReferences As New List(Of IReference)
        Public Property NodeId As NodeId
        Public Property SymbolicName As String
        Public Property BrowseName As QualifiedName
        Public Property DisplayName As LocalizedText
        Public Property Description As LocalizedText
        Public Property WriteMask As AttributeWriteMask
        Public Property UserWriteMask As AttributeWriteMask
        ''' <summary>
        ''' Only AddChild, RemoveChild, AddReference and the variable's Value, StatusCode and
        ''' Timestamp setters set bits. Setting a name, description or write mask marks nothing
        ''' here, whereas the SDK flags such attribute changes as NonValue.
        ''' </summary>
        Public Property ChangeMasks As NodeStateChangeMasks
        ''' <summary>Called by ClearChangeMasks with the pending changes (what monitored items would report).</summary>
        Public Property OnStateChanged As NodeStateChangedHandler

        Public Sub AddChild(child As BaseInstanceState)
            SyncLock mChildren
                If Not mChildren.Contains(child) Then mChildren.Add(child)
            End SyncLock
            child.SetParent(Me)
            ChangeMasks = ChangeMasks Or NodeStateChangeMasks.Children
        End Sub

        Public Sub RemoveChild(child As BaseInstanceState)
            SyncLock mChildren
                If Not mChildren.Remove(child) Then Return
            End SyncLock
            If child.Parent Is Me Then child.SetParent(Nothing)
            ChangeMasks = ChangeMasks Or NodeStateChangeMasks.Children
        End Sub

        Public Sub GetChildren(context As ISystemContext, children As IList(Of BaseInstanceState))
            SyncLock mChildren
                For Each c In mChildren
                    children.Add(c)
                Next
            End SyncLock
        End Sub

        Public Function FindChildBySymbolicName(context As ISystemContext, symbolicName As String) As BaseInstanceState
            SyncLock mChildren
                Return mChildren.FirstOrDefault(Function(c) String.Equals(c.SymbolicName, symbolicName, StringComparison.Ordinal))
            End SyncLock
        End Function

        Public Sub AddReference(referenceTypeId As NodeId, isInverse As Boolean, targetId As NodeId)
            SyncLock mReferences
                mReferences.Add(New NodeStateReference(referenceTypeId, isInverse, targetId))
            End SyncLock
            ChangeMasks = ChangeMasks Or NodeStateChangeMasks.References
        End Sub

        Public Function GetReferences() As IList(Of IReference)
            SyncLock mReferences
                Return mReferences.ToList()
            End SyncLock
        End Function

        ''' <summary>Reports the pending changes to OnStateChanged and clears them (also on the children when asked).</summary>
        Public Sub ClearChangeMasks(context As ISystemContext, includeChildren As Boolean)
            If includeChildren Then
                Dim children As New List(Of BaseInstanceState)
                GetChildren(context, children)
                For Each c In children
                    c.ClearChangeMasks(context, True)
                Next
            End If
            Dim changes = ChangeMasks
            ChangeMasks = NodeStateChangeMasks.None
            If changes <> NodeStateChangeMasks.None Then OnStateChanged?.Invoke(context, Me, changes)
        End Sub
    End Class

    Public MustInherit Class BaseInstanceState
        Inherits NodeState
        Protected Sub New(parent As NodeState)
            Me.Parent = parent
        End Sub
        Public ReadOnly Property Parent As NodeState
        Friend Sub SetParent(parent As NodeState)
            _Parent = parent
        End Sub
        Public Property ReferenceTypeId As NodeId
        Public Property TypeDefinitionId As NodeId

        ''' <summary>Sets the given id and names (displayName defaults to the browse name) and, if asked, gives the
        ''' children ids from context.NodeIdFactory.</summary>
        Public Sub Create(context As ISystemContext, nodeId As NodeId, browseName As QualifiedName, displayName As LocalizedText, assignNodeIds As Boolean)
            If nodeId IsNot Nothing Then Me.NodeId = nodeId
            If browseName IsNot Nothing Then Me.BrowseName = browseName
            If displayName IsNot Nothing Then
                Me.DisplayName = displayName
            ElseIf Me.DisplayName Is Nothing AndAlso Me.BrowseName IsNot Nothing Then
                Me.DisplayName = Me.BrowseName.Name
            End If
            If assignNodeIds AndAlso context?.NodeIdFactory IsNot Nothing Then
                Dim children As New List(Of BaseInstanceState)
                GetChildren(context, children)
                ' Only the direct children get new ids; grandchildren keep whatever ids they had.
                ' This node itself gets no id from the factory either when nodeId is Nothing. The
                ' SDK's Create assigns ids through the whole tree of children.
                For Each c In children
                    c.NodeId = context.NodeIdFactory.New(context, c)
                Next
            End If
        End Sub

        Protected Function AddProperty(Of T)(name As String) As PropertyState(Of T)
            Dim p As New PropertyState(Of T)(Me) With {.SymbolicName = name, .BrowseName = New QualifiedName(name, 0US), .DisplayName = name,
                .ReferenceTypeId = ReferenceTypeIds.HasProperty, .TypeDefinitionId = VariableTypeIds.PropertyType}
            Dim ti = TypeInfo.Construct(GetType(T))
            p.DataType = New NodeId(CUInt(ti.BuiltInType), 0US)
            p.ValueRank = ti.ValueRank
            AddChild(p)
            Return p
        End Function
    End Class

    Public Class BaseObjectState
        Inherits BaseInstanceState
        Public Sub New(parent As NodeState)
            MyBase.New(parent)
        End Sub
        Public Property EventNotifier As Byte
    End Class

    Public Class FolderState
        Inherits BaseObjectState
        Public Sub New(parent As NodeState)
            MyBase.New(parent)
        End Sub
    End Class

    Public Class MethodState
        Inherits BaseInstanceState
        Public Sub New(parent As NodeState)
            MyBase.New(parent)
        End Sub
        Public Property Executable As Boolean
        Public Property UserExecutable As Boolean
    End Class

    ''' <summary>A variable: value with status and timestamp, data type, rank, access levels and the write hook.</summary>
    Public MustInherit Class BaseVariableState
        Inherits BaseInstanceState
        Private mValue As Object
        Private mStatusCode As StatusCode
        Private mTimestamp As DateTime
        Protected Sub New(parent As NodeState)
            MyBase.New(parent)
            ValueRank = ValueRanks.Scalar
            AccessLevel = AccessLevels.CurrentRead
            UserAccessLevel = AccessLevels.CurrentRead
        End Sub
        Public Property DataType As NodeId
        Public Property ValueRank As Integer
        Public Property AccessLevel As Byte
        Public Property UserAccessLevel As Byte
        Public Property Historizing As Boolean
        ''' <summary>Called by a write before the value is stored; may change value, status and timestamp or refuse the write.</summary>
        Public Property OnWriteValue As NodeValueEventHandler
        Public Property Value As Object
            Get
                Return mValue
            End Get
            Set(value As Object)
                mValue = value
                ChangeMasks = ChangeMasks Or NodeStateChangeMasks.Value
            End Set
        End Property
        Public Property StatusCode As StatusCode
            Get
                Return mStatusCode
            End Get
            Set(value As StatusCode)
                mStatusCode = value
                ChangeMasks = ChangeMasks Or NodeStateChangeMasks.Value
            End Set
        End Property
        Public Property Timestamp As DateTime
            Get
                Return mTimestamp
            End Get
            Set(value As DateTime)
                mTimestamp = value
                ChangeMasks = ChangeMasks Or NodeStateChangeMasks.Value
            End Set
        End Property

        ''' <summary>A client write of the Value attribute: checks the access levels, runs OnWriteValue, applies an index
        ''' range when no handler did, then stores value, status and timestamp and reports the change.</summary>
        Public Function WriteValue(context As ISystemContext, indexRange As NumericRange, value As Object) As ServiceResult
            If (AccessLevel And UserAccessLevel And AccessLevels.CurrentWrite) = 0 Then Return StatusCodes.BadNotWritable
            Dim status As StatusCode = StatusCodes.Good
            Dim ts = DateTime.UtcNow
            Dim handler = OnWriteValue
            If handler IsNot Nothing Then
                Dim result = handler(context, Me, indexRange, Nothing, value, status, ts)
                If ServiceResult.IsBad(result) Then Return result
            ElseIf indexRange <> NumericRange.Empty Then
                Dim target = Me.Value
                Dim result = indexRange.UpdateRange(target, value)
                If ServiceResult.IsBad(result) Then Return result
                value = target
            End If
            Me.Value = value
            StatusCode = status
            Timestamp = ts
            ClearChangeMasks(context, False)
            Return ServiceResult.Good
        End Function
    End Class

    Public Class BaseDataVariableState
        Inherits BaseVariableState
        Public Sub New(parent As NodeState)
            MyBase.New(parent)
        End Sub
    End Class

    Public Class PropertyState
        Inherits BaseVariableState
        Public Sub New(parent As NodeState)
            MyBase.New(parent)
        End Sub
    End Class

    Public Class PropertyState(Of T)
        Inherits PropertyState
        Public Sub New(parent As NodeState)
            MyBase.New(parent)
        End Sub
        Public Shadows Property Value As T
            Get
                Return If(MyBase.Value Is Nothing, Nothing, CType(MyBase.Value, T))
            End Get
            Set(value As T)
                MyBase.Value = value
            End Set
        End Property
    End Class

    Public Class Range
        Public Property Low As Double
        Public Property High As Double
    End Class

    Public Class DataItemState
        Inherits BaseDataVariableState
        Public Sub New(parent As NodeState)
            MyBase.New(parent)
        End Sub
        Public Property ValuePrecision As PropertyState(Of Double)
    End Class

    Public Class AnalogItemState
        Inherits DataItemState
        Public Sub New(parent As NodeState)
            MyBase.New(parent)
        End Sub
        Public Property EURange As PropertyState(Of Range)
    End Class

    Public Class TwoStateDiscreteState
        Inherits DataItemState
        Public Sub New(parent As NodeState)
            MyBase.New(parent)
            TrueState = AddProperty(Of LocalizedText)("TrueState")
            FalseState = AddProperty(Of LocalizedText)("FalseState")
        End Sub
        Public ReadOnly Property TrueState As PropertyState(Of LocalizedText)
        Public ReadOnly Property FalseState As PropertyState(Of LocalizedText)
    End Class

    Public Class MultiStateDiscreteState
        Inherits DataItemState
        Public Sub New(parent As NodeState)
            MyBase.New(parent)
            EnumStrings = AddProperty(Of LocalizedText())("EnumStrings")
        End Sub
        Public ReadOnly Property EnumStrings As PropertyState(Of LocalizedText())
    End Class

    Public MustInherit Class BaseTypeState
        Inherits NodeState
        Public Property SuperTypeId As NodeId
        Public Property IsAbstract As Boolean
    End Class

    Public Class BaseObjectTypeState
        Inherits BaseTypeState
    End Class

    Public Class DataTypeState
        Inherits BaseTypeState
    End Class

    Public Class ReferenceTypeState
        Inherits BaseTypeState
        Public Property Symmetric As Boolean
        Public Property InverseName As LocalizedText
    End Class

    Public Class ViewState
        Inherits NodeState
        Public Property ContainsNoLoops As Boolean
    End Class

End Namespace
