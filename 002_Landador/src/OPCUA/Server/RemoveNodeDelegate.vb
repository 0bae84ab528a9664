' Declares a callback type that takes one Opc.Ua NodeState and returns nothing.
Imports Opc.Ua

Namespace OPCUA.Server
    Public Delegate Sub RemoveNodeDelegate(node As NodeState)
End Namespace
