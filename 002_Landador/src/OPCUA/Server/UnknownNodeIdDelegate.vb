Imports Opc.Ua

Namespace OPCUA.Server
    ''' <summary>
    ''' Callback used to intercept calls to nodes that are not defined in the Address Space.
    ''' </summary>
    Public Delegate Function UnknownNodeIdDelegate(nodeID As NodeId) As Boolean
End Namespace
