' Plain stand-in for the OPC UA SDK server: server object, node managers, session and subscription managers.
' There is no network protocol, so no client ever opens a session or a subscription.
Imports Opc.Ua

Namespace Opc.Ua

    Public Interface IUserIdentity
        ReadOnly Property DisplayName As String
    End Interface

    Public Class ApplicationDescription
        Public Property ApplicationName As LocalizedText
    End Class

    Public Class SessionDiagnosticsDataType
        Public Property SessionName As String
        Public Property ClientDescription As ApplicationDescription
        Public Property ClientLastContactTime As DateTime
    End Class

    Public Class SubscriptionDiagnosticsDataType
        Public Property NextSequenceNumber As UInteger
    End Class

End Namespace

Namespace Opc.Ua.Server

    Public Interface ISession
        ReadOnly Property Id As NodeId
    End Interface

    Public Class Session
        Implements ISession
        Friend Sub New(id As NodeId, identity As IUserIdentity, diagnostics As SessionDiagnosticsDataType)
            Me.Id = id
            Me.Identity = identity
            SessionDiagnostics = diagnostics
        End Sub
        Public ReadOnly Property Id As NodeId Implements ISession.Id
        Public ReadOnly Property Identity As IUserIdentity
        Public ReadOnly Property SessionDiagnostics As SessionDiagnosticsDataType
    End Class

    Public Enum SessionEventReason
        Created
        Activated
        Closing
    End Enum

    Public Delegate Sub SessionEventHandler(session As ISession, reason As SessionEventReason)

    Public Interface ISessionManager
        Event SessionActivated As SessionEventHandler
        Event SessionClosing As SessionEventHandler
        Function GetSessions() As IList(Of ISession)
    End Interface

    Public Class SessionManager
        Implements ISessionManager
        Private ReadOnly mSessions As New List(Of ISession)
        Public Event SessionActivated As SessionEventHandler Implements ISessionManager.SessionActivated
        Public Event SessionClosing As SessionEventHandler Implements ISessionManager.SessionClosing
        ''' <summary>A copy of the open sessions (always empty: no client can connect to this stand-in).</summary>
        Public Function GetSessions() As IList(Of ISession) Implements ISessionManager.GetSessions
            SyncLock mSessions
                Return mSessions.ToList()
            End SyncLock
        End Function
    End Class

    Public Interface ISubscription
        ReadOnly Property Id As UInteger
    End Interface

    Public Class Subscription
        Implements ISubscription
        Friend Sub New(id As UInteger, session As Session, publishingInterval As Double)
            Me.Id = id
            Me.Session = session
            Me.PublishingInterval = publishingInterval
        End Sub
        Public ReadOnly Property Id As UInteger Implements ISubscription.Id
        Public ReadOnly Property Session As Session
        Public ReadOnly Property PublishingInterval As Double
        ''' <summary>
        ''' Nothing sets this property, so it stays 0 in this stub; in the SDK it reports how many
        ''' monitored items the subscription holds.
        ''' </summary>
        Public ReadOnly Property MonitoredItemCount As Integer
        Public ReadOnly Property Diagnostics As New SubscriptionDiagnosticsDataType()
    End Class

    Public Delegate Sub SubscriptionEventHandler(subscription As ISubscription, deleted As Boolean)

    Public Interface ISubscriptionManager
        Event SubscriptionCreated As SubscriptionEventHandler
        Event SubscriptionDeleted As SubscriptionEventHandler
        Function GetSubscriptions() As IList(Of ISubscription)
    End Interface

    Public Class SubscriptionManager
        Implements ISubscriptionManager
        Private ReadOnly mSubscriptions As New List(Of ISubscription)
        Public Event SubscriptionCreated As SubscriptionEventHandler Implements ISubscriptionManager.SubscriptionCreated
        Public Event SubscriptionDeleted As SubscriptionEventHandler Implements ISubscriptionManager.SubscriptionDeleted
        ''' <summary>A copy of the live subscriptions (always empty: no client can connect to this stand-in).</summary>
        Public Function GetSubscriptions() As IList(Of ISubscription) Implements ISubscriptionManager.GetSubscriptions
            SyncLock mSubscriptions
                Return mSubscriptions.ToList()
            End SyncLock
        End Function
    End Class

    Public Interface ISampledDataChangeMonitoredItem
        ReadOnly Property NodeId As NodeId
    End Interface

    Public Interface IServerInternal
        ReadOnly Property NamespaceUris As NamespaceTable
        ReadOnly Property TypeTree As ITypeTable
        ReadOnly Property SessionManager As ISessionManager
        ReadOnly Property SubscriptionManager As ISubscriptionManager
        ReadOnly Property NodeManager As MasterNodeManager
    End Interface

    Friend Class ServerInternalData
        Implements IServerInternal
        Public Sub New(applicationUri As String)
            NamespaceUris = New NamespaceTable("http://opcfoundation.org/UA/", applicationUri)
        End Sub
        Public ReadOnly Property NamespaceUris As NamespaceTable Implements IServerInternal.NamespaceUris
        Public ReadOnly Property TypeTree As ITypeTable = New TypeTable() Implements IServerInternal.TypeTree
        Public ReadOnly Property SessionManager As ISessionManager = New SessionManager() Implements IServerInternal.SessionManager
        Public ReadOnly Property SubscriptionManager As ISubscriptionManager = New SubscriptionManager() Implements IServerInternal.SubscriptionManager
        Public Property NodeManager As MasterNodeManager Implements IServerInternal.NodeManager
    End Class

    Public Class ServerSystemContext
        Inherits SessionSystemContext
        Public Sub New(server As IServerInternal)
            MyBase.New(server.NamespaceUris, server.TypeTree)
        End Sub
    End Class

    Public Class NodeHandle
        Public Property NodeId As NodeId
        Public Property Node As NodeState
        Public Property Validated As Boolean
    End Class

    Public Interface INodeManager
        Sub CreateAddressSpace(externalReferences As IDictionary(Of NodeId, IList(Of IReference)))
        Sub DeleteAddressSpace()
    End Interface

    ''' <summary>Holds the node managers of a server and builds or removes their address spaces.</summary>
    Public Class MasterNodeManager
        Private ReadOnly mExternalReferences As New Dictionary(Of NodeId, IList(Of IReference))
        Public Sub New(server As IServerInternal, configuration As ApplicationConfiguration, dynamicNamespaceUri As String, ParamArray additionalManagers As INodeManager())
            ' Only the passed managers are kept, and server, configuration and dynamicNamespaceUri
            ' are ignored; the SDK's MasterNodeManager also creates its own core and diagnostics
            ' node managers for the standard address space, which this stub does not.
            NodeManagers = If(additionalManagers, New INodeManager() {}).ToList()
        End Sub
        Public ReadOnly Property NodeManagers As IList(Of INodeManager)
        Public Sub Startup()
            For Each m In NodeManagers
                ' References that the managers put into mExternalReferences are never handed on to
                ' any manager in this stub, whereas the SDK's Startup passes them to the node
                ' managers that own the source nodes.
                m.CreateAddressSpace(mExternalReferences)
            Next
        End Sub
        Public Sub Shutdown()
            For Each m In NodeManagers
                m.DeleteAddressSpace()
                TryCast(m, IDisposable)?.Dispose()
            Next
        End Sub
    End Class

    ''' <summary>Base of a node manager that owns one namespace: keeps its nodes in memory and serves writes to them.</summary>
    Public Class CustomNodeManager2
        Implements INodeManager, INodeIdFactory, IDisposable
        Private ReadOnly mPredefinedNodes As New Dictionary(Of NodeId, NodeState)
        Private ReadOnly mRootNotifiers As New List(Of NodeState)

        Public Sub New(server As IServerInternal, configuration As ApplicationConfiguration, ParamArray namespaceUris As String())
            Me.Server = server
            SystemContext = New ServerSystemContext(server) With {.NodeIdFactory = Me}
            NamespaceIndexes = namespaceUris.Select(Function(u) server.NamespaceUris.GetIndexOrAppend(u)).ToArray()
        End Sub

        Public ReadOnly Property Server As IServerInternal
        Public ReadOnly Property SystemContext As ServerSystemContext
        Public ReadOnly Property Lock As New Object()
        Public ReadOnly Property NamespaceIndexes As UShort()
        Public ReadOnly Property NamespaceIndex As UShort
            Get
                Return If(NamespaceIndexes.Length > 0, NamespaceIndexes(0), 0US)
            End Get
        End Property
        Protected ReadOnly Property PredefinedNodes As IDictionary(Of NodeId, NodeState)
            Get
                Return mPredefinedNodes
            End Get
        End Property

        Public Overridable Function [New](context As ISystemContext, node As NodeState) As NodeId Implements INodeIdFactory.New
            Return node.NodeId
        End Function

        Public Overridable Sub CreateAddressSpace(externalReferences As IDictionary(Of NodeId, IList(Of IReference))) Implements INodeManager.CreateAddressSpace
        End Sub

        Public Overridable Sub DeleteAddressSpace() Implements INodeManager.DeleteAddressSpace
            SyncLock Lock
                mPredefinedNodes.Clear()
            End SyncLock
        End Sub

        ''' <summary>Registers the node and all its descendants by NodeId.</summary>
        Protected Sub AddPredefinedNode(context As ISystemContext, node As NodeState)
            SyncLock Lock
                If node.NodeId IsNot Nothing Then mPredefinedNodes(node.NodeId) = node
                Dim children As New List(Of BaseInstanceState)
                node.GetChildren(context, children)
                For Each c In children
                    AddPredefinedNode(context, c)
                Next
            End SyncLock
        End Sub

        ''' <summary>Unregisters the node and all its descendants; False when the node was not registered.</summary>
        Protected Function RemovePredefinedNode(context As ISystemContext, node As NodeState, referencesToRemove As List(Of LocalReference)) As Boolean
            ' referencesToRemove is never filled in this stub, whereas the SDK collects in it the
            ' references that other node managers must drop for the removed nodes.
            If node Is Nothing Then Return False
            SyncLock Lock
                Dim children As New List(Of BaseInstanceState)
                node.GetChildren(context, children)
                For Each c In children
                    RemovePredefinedNode(context, c, referencesToRemove)
                Next
                Return node.NodeId IsNot Nothing AndAlso mPredefinedNodes.Remove(node.NodeId)
            End SyncLock
        End Function

        Protected Sub AddRootNotifier(notifier As NodeState)
            SyncLock Lock
                If Not mRootNotifiers.Contains(notifier) Then mRootNotifiers.Add(notifier)
            End SyncLock
        End Sub

        Protected Sub RemoveRootNotifier(notifier As NodeState)
            SyncLock Lock
                mRootNotifiers.Remove(notifier)
            End SyncLock
        End Sub

        Protected Function IsNodeIdInNamespace(nodeId As NodeId) As Boolean
            Return nodeId IsNot Nothing AndAlso NamespaceIndexes.Contains(nodeId.NamespaceIndex)
        End Function

        Protected Overridable Function GetManagerHandle(context As ServerSystemContext, nodeId As NodeId, cache As IDictionary(Of NodeId, NodeState)) As NodeHandle
            SyncLock Lock
                Dim node As NodeState = Nothing
                If Not IsNodeIdInNamespace(nodeId) OrElse Not mPredefinedNodes.TryGetValue(nodeId, node) Then Return Nothing
                Return New NodeHandle With {.NodeId = nodeId, .Node = node, .Validated = True}
            End SyncLock
        End Function

        Protected Overridable Function ValidateNode(context As ServerSystemContext, handle As NodeHandle, cache As IDictionary(Of NodeId, NodeState)) As NodeState
            Return If(handle IsNot Nothing AndAlso handle.Validated, handle.Node, Nothing)
        End Function

        Protected Overridable Sub OnMonitoredItemDeleted(context As ServerSystemContext, handle As NodeHandle, monitoredItem As ISampledDataChangeMonitoredItem)
        End Sub

        ''' <summary>What a client Write of the Value attribute does: finds the node through GetManagerHandle and
        ''' ValidateNode, then lets the variable run its OnWriteValue hook and store the value.</summary>
        Public Function Write(nodeId As NodeId, indexRange As NumericRange, value As Object) As ServiceResult
            Dim context = SystemContext
            Dim variable = TryCast(ValidateNode(context, GetManagerHandle(context, nodeId, Nothing), Nothing), BaseVariableState)
            If variable Is Nothing Then Return StatusCodes.BadNodeIdUnknown
            SyncLock Lock
                Return variable.WriteValue(context, indexRange, value)
            End SyncLock
        End Function

        Protected Overridable Sub Dispose(disposing As Boolean)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub
    End Class

    ''' <summary>The server: Start builds the node managers' address spaces and the endpoints from the configuration
    ''' (base addresses x security policies); Stop removes them. No port is opened.</summary>
    Public Class StandardServer
        Private mCurrentInstance As ServerInternalData
        Private mEndpoints As New EndpointDescriptionCollection()

        ''' <summary>The running server's data; Nothing until Start.</summary>
        Public ReadOnly Property CurrentInstance As IServerInternal
            Get
                Return mCurrentInstance
            End Get
        End Property

        Public Function GetEndpoints() As EndpointDescriptionCollection
            Dim copy As New EndpointDescriptionCollection()
            copy.AddRange(mEndpoints)
            Return copy
        End Function

        Public Sub Start(configuration As ApplicationConfiguration)
            If mCurrentInstance IsNot Nothing Then Throw New ServiceResultException(StatusCodes.BadInvalidState, "The server is already running.")
            If configuration Is Nothing Then Throw New ArgumentNullException(NameOf(configuration))
            Dim sc = configuration.ServerConfiguration
            If sc Is Nothing OrElse sc.BaseAddresses Is Nothing OrElse sc.BaseAddresses.Count = 0 Then
                Throw New ServiceResultException(StatusCodes.BadConfigurationError, "The server configuration has no base address.")
            End If
            If sc.SecurityPolicies.Count = 0 Then Throw New ServiceResultException(StatusCodes.BadConfigurationError, "The server configuration has no security policy.")
            If sc.UserTokenPolicies.Count = 0 Then Throw New ServiceResultException(StatusCodes.BadConfigurationError, "The server configuration has no user token policy.")
            Dim endpoints As New EndpointDescriptionCollection()
            For Each address In sc.BaseAddresses
                For Each policy In sc.SecurityPolicies
                    ' Only the URL, security mode and policy URI are set; the SDK's endpoint
                    ' descriptions also carry the server certificate, the application description
                    ' and the user token policies, which Start checks here but never copies.
                    endpoints.Add(New EndpointDescription With {.EndpointUrl = address, .SecurityMode = policy.SecurityMode, .SecurityPolicyUri = policy.SecurityPolicyUri})
                Next
            Next
            Dim server As New ServerInternalData(configuration.ApplicationUri)
            server.NodeManager = CreateMasterNodeManager(server, configuration)
            server.NodeManager.Startup()
            mEndpoints = endpoints
            mCurrentInstance = server
        End Sub

        Public Sub [Stop]()
            Dim server = mCurrentInstance
            If server Is Nothing Then Return
            mCurrentInstance = Nothing
            mEndpoints = New EndpointDescriptionCollection()
            server.NodeManager.Shutdown()
        End Sub

        Protected Overridable Function CreateMasterNodeManager(server As IServerInternal, configuration As ApplicationConfiguration) As MasterNodeManager
            Return New MasterNodeManager(server, configuration, Nothing)
        End Function
    End Class

End Namespace
