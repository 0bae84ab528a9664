Imports Opc.Ua

Namespace OPCUA.Server
    Partial Public Class LandadorNodeManager

        ''' <summary>
        ''' Creates a data variable under parent. Its NodeId is the full path in this namespace, its SymbolicName,
        ''' BrowseName and DisplayName the last segment (name). Client writes go to the OnWriteVariable handler in
        ''' force at the time of the write.
        ''' </summary>
        Private Function createVariable(parent As NodeState, path As String, name As String, dataType As BuiltInType, valueRank As Integer,
                                        statusCode As StatusCode, timestamp As DateTime, accessLevel As Byte, description As String) As BaseDataVariableState
            Dim variable As New BaseDataVariableState(parent)
            initVariable(variable, parent, path, name, dataType, valueRank, statusCode, timestamp, accessLevel, description)
            variable.ReferenceTypeId = ReferenceTypeIds.Organizes
            variable.TypeDefinitionId = VariableTypeIds.BaseDataVariableType
            Return variable
        End Function

        ''' <summary>
        ''' Creates a property under parent, with the same naming, value and write rules as createVariable.
        ''' </summary>
        Private Function createProperty(parent As NodeState, path As String, name As String, dataType As BuiltInType, valueRank As Integer,
                                        statusCode As StatusCode, timestamp As DateTime, accessLevel As Byte, description As String) As PropertyState
            Dim prop As New PropertyState(parent)
            initVariable(prop, parent, path, name, dataType, valueRank, statusCode, timestamp, accessLevel, description)
            prop.ReferenceTypeId = ReferenceTypeIds.HasProperty
            prop.TypeDefinitionId = VariableTypeIds.PropertyType
            Return prop
        End Function

        ''' <summary>
        ''' A writable data item whose written numbers are rounded to ValuePrecision (2) decimals.
        ''' </summary>
        Private Function createDataItemVariable(parent As NodeState, path As String, name As String, dataType As BuiltInType, valueRank As Integer) As DataItemState
            Dim variable As New DataItemState(parent)
            initVariable(variable, parent, path, name, dataType, valueRank, StatusCodes.Good, DateTime.UtcNow, AccessLevels.CurrentReadOrWrite, String.Empty)
            variable.ReferenceTypeId = ReferenceTypeIds.Organizes
            variable.TypeDefinitionId = VariableTypeIds.BaseDataVariableType
            variable.ValuePrecision = New PropertyState(Of Double)(variable) With {.SymbolicName = "ValuePrecision", .Value = 2}
            variable.AddChild(variable.ValuePrecision)
            variable.OnWriteValue = AddressOf OnWriteDataItem
            Return variable
        End Function

        ''' <summary>
        ''' A writable analog item: scalar writes must fall within range (0 to 100 when range is Nothing); the value
        ''' starts as initialValues when given.
        ''' </summary>
        Private Function createAnalogItemVariable(parent As NodeState, path As String, name As String, dataType As BuiltInType, valueRank As Integer,
                                                  initialValues As Object, range As Range) As DataItemState
            Dim variable As New AnalogItemState(parent)
            initVariable(variable, parent, path, name, dataType, valueRank, StatusCodes.Good, DateTime.UtcNow, AccessLevels.CurrentReadOrWrite, String.Empty)
            variable.ReferenceTypeId = ReferenceTypeIds.Organizes
            variable.TypeDefinitionId = VariableTypeIds.BaseDataVariableType
            variable.EURange = New PropertyState(Of Range)(variable) With {.SymbolicName = "EURange", .Value = If(range, New Range With {.Low = 0, .High = 100})}
            variable.AddChild(variable.EURange)
            If initialValues IsNot Nothing Then variable.Value = initialValues
            variable.OnWriteValue = AddressOf OnWriteAnalog
            Return variable
        End Function

        Private Sub initVariable(variable As BaseVariableState, parent As NodeState, path As String, name As String, dataType As BuiltInType, valueRank As Integer,
                                 statusCode As StatusCode, timestamp As DateTime, accessLevel As Byte, description As String)
            With variable
                .SymbolicName = name
                .NodeId = New NodeId(path, NamespaceIndex)
                .BrowseName = New QualifiedName(name, NamespaceIndex)
                .DisplayName = name
                .Description = description
                .WriteMask = AttributeWriteMask.None
                .UserWriteMask = AttributeWriteMask.None
                .DataType = New NodeId(CUInt(dataType), 0US)
                .ValueRank = valueRank
                .AccessLevel = accessLevel
                .UserAccessLevel = accessLevel
                .Historizing = False
                .Value = TypeInfo.GetDefaultValue(dataType, valueRank)
                .StatusCode = statusCode
                .Timestamp = timestamp
                .OnWriteValue = AddressOf dispatchWrite
            End With
            If parent IsNot Nothing Then parent.AddChild(variable)
        End Sub

        ''' <summary>Hands a client write to the current OnWriteVariable handler (refused when there is none).</summary>
        Private Function dispatchWrite(context As ISystemContext, node As NodeState, indexRange As NumericRange, dataEncoding As QualifiedName,
                                      ByRef value As Object, ByRef statusCode As StatusCode, ByRef timestamp As DateTime) As ServiceResult
            Dim handler = mOnWriteVariable
            If handler Is Nothing Then Return StatusCodes.BadNotWritable
            Return handler(context, node, indexRange, dataEncoding, value, statusCode, timestamp)
        End Function
    End Class
End Namespace
