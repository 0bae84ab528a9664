' Plain stand-in for the OPC UA SDK: status codes, results, built-in types and well-known ids.
Namespace Opc.Ua

    ''' <summary>Numeric status codes of the OPC UA specification (top bit set = bad, bit 30 = uncertain).</summary>
    Public NotInheritable Class StatusCodes
        Public Const Good As UInteger = 0UI
        Public Const Uncertain As UInteger = &H40000000UI
        Public Const UncertainLastUsableValue As UInteger = &H40900000UI
        Public Const Bad As UInteger = &H80000000UI
        Public Const BadCommunicationError As UInteger = &H80050000UI
        Public Const BadCertificateUntrusted As UInteger = &H801A0000UI
        Public Const BadNodeIdUnknown As UInteger = &H80340000UI
        Public Const BadIndexRangeInvalid As UInteger = &H80360000UI
        Public Const BadNotWritable As UInteger = &H803B0000UI
        Public Const BadOutOfRange As UInteger = &H803C0000UI
        Public Const BadTypeMismatch As UInteger = &H80740000UI
        Public Const BadConfigurationError As UInteger = &H80890000UI
        Public Const BadNotConnected As UInteger = &H808A0000UI
        Public Const BadDeviceFailure As UInteger = &H808B0000UI
        Public Const BadSensorFailure As UInteger = &H808C0000UI
        Public Const BadOutOfService As UInteger = &H808D0000UI
        Public Const BadInvalidState As UInteger = &H80AF0000UI
    End Class

    Public Structure StatusCode
        Public ReadOnly Property Code As UInteger
        Public Sub New(code As UInteger)
            Me.Code = code
        End Sub
        Public Shared Widening Operator CType(code As UInteger) As StatusCode
            Return New StatusCode(code)
        End Operator
        Public Shared Function IsBad(code As StatusCode) As Boolean
            Return (code.Code And &H80000000UI) <> 0
        End Function
        Public Overrides Function ToString() As String
            Return "0x" & Code.ToString("X8")
        End Function
    End Structure

    Public Class ServiceResult
        Public Shared ReadOnly Good As New ServiceResult(StatusCodes.Good)
        Public ReadOnly Property Code As UInteger
        Public Sub New(code As UInteger)
            Me.Code = code
        End Sub
        Public ReadOnly Property StatusCode As StatusCode
            Get
                Return New StatusCode(Code)
            End Get
        End Property
        Public Shared Function IsBad(status As ServiceResult) As Boolean
            Return status IsNot Nothing AndAlso (status.Code And &H80000000UI) <> 0
        End Function
        Public Shared Widening Operator CType(code As UInteger) As ServiceResult
            Return New ServiceResult(code)
        End Operator
        Public Shared Widening Operator CType(code As StatusCode) As ServiceResult
            Return New ServiceResult(code.Code)
        End Operator
        Public Overrides Function ToString() As String
            Return StatusCode.ToString()
        End Function
    End Class

    Public Class ServiceResultException
        Inherits Exception
        Public ReadOnly Property StatusCode As UInteger
        Public Sub New(status As ServiceResult)
            Me.New(If(status Is Nothing, StatusCodes.Bad, status.Code), Nothing)
        End Sub
        Public Sub New(code As UInteger, message As String)
            MyBase.New(If(message, "Status " & New StatusCode(code).ToString()))
            StatusCode = code
        End Sub
    End Class

    ''' <summary>A range of array indexes [Begin, End]; Empty (Begin -1) means the whole value.</summary>
    Public Structure NumericRange
        Public Shared Empty As New NumericRange(-1, -1)
        Public ReadOnly Property Begin As Integer
        Public ReadOnly Property [End] As Integer
        Public Sub New(begin As Integer, [end] As Integer)
            Me.Begin = begin
            Me.End = [end]
        End Sub
        Public Shared Operator =(a As NumericRange, b As NumericRange) As Boolean
            Return a.Begin = b.Begin AndAlso a.End = b.End
        End Operator
        Public Shared Operator <>(a As NumericRange, b As NumericRange) As Boolean
            Return Not a = b
        End Operator
        ''' <summary>Writes the elements of src over positions Begin..End of a copy of dst, which then replaces dst.</summary>
        Public Function UpdateRange(ByRef dst As Object, src As Object) As ServiceResult
            Dim target = TryCast(dst, Array), source = TryCast(src, Array)
            If target Is Nothing OrElse source Is Nothing OrElse Begin < 0 Then Return StatusCodes.BadIndexRangeInvalid
            Dim last = If([End] < Begin, Begin, [End])
            If last >= target.Length OrElse last - Begin + 1 <> source.Length Then Return StatusCodes.BadIndexRangeInvalid
            Dim copy = CType(target.Clone(), Array)
            Try
                Array.Copy(source, 0, copy, Begin, source.Length)
            Catch ex As Exception
                Return StatusCodes.BadTypeMismatch
            End Try
            dst = copy
            Return ServiceResult.Good
        End Function
    End Structure

    Public Enum BuiltInType
        Null = 0
        [Boolean] = 1
        [SByte] = 2
        [Byte] = 3
        Int16 = 4
        UInt16 = 5
        Int32 = 6
        UInt32 = 7
        Int64 = 8
        UInt64 = 9
        Float = 10
        [Double] = 11
        [String] = 12
        DateTime = 13
        Guid = 14
        ByteString = 15
        XmlElement = 16
        NodeId = 17
        ExpandedNodeId = 18
        StatusCode = 19
        QualifiedName = 20
        LocalizedText = 21
        ExtensionObject = 22
        DataValue = 23
        [Variant] = 24
        DiagnosticInfo = 25
    End Enum

    ''' <summary>Built-in type and value rank of a value; maps .NET types to OPC UA data types (ns=0;i=BuiltInType).</summary>
    Public Class TypeInfo
        ''' <summary>
        ''' Index i holds the .NET type of BuiltInType i, but ExpandedNodeId is Nothing and the list
        ''' stops at LocalizedText, so ExtensionObject, DataValue, Variant and DiagnosticInfo values
        ''' give Unknown in this stub, unlike the SDK, which recognises them.
        ''' </summary>
        Private Shared ReadOnly sTypes As Type() = {Nothing, GetType(Boolean), GetType(SByte), GetType(Byte), GetType(Short), GetType(UShort),
            GetType(Integer), GetType(UInteger), GetType(Long), GetType(ULong), GetType(Single), GetType(Double), GetType(String),
            GetType(DateTime), GetType(Guid), GetType(Byte()), GetType(Xml.XmlElement), GetType(NodeId), Nothing, GetType(StatusCode),
            GetType(QualifiedName), GetType(LocalizedText)}
        Public Shared ReadOnly Unknown As New TypeInfo(BuiltInType.Null, ValueRanks.Scalar)
        Public ReadOnly Property BuiltInType As BuiltInType
        Public ReadOnly Property ValueRank As Integer
        Public Sub New(builtInType As BuiltInType, valueRank As Integer)
            Me.BuiltInType = builtInType
            Me.ValueRank = valueRank
        End Sub

        Private Shared Function fromType(t As Type) As BuiltInType
            If t Is Nothing Then Return BuiltInType.Null
            Dim i = Array.IndexOf(sTypes, t)
            If i > 0 Then Return CType(i, BuiltInType)
            If t.IsEnum Then Return BuiltInType.Int32
            Return BuiltInType.Null
        End Function

        ''' <summary>Type info of a value: arrays give their element type and rank (Byte() is a scalar ByteString).</summary>
        Public Shared Function Construct(value As Object) As TypeInfo
            If value Is Nothing Then Return Unknown
            Return Construct(value.GetType())
        End Function

        Friend Shared Function Construct(t As Type) As TypeInfo
            Dim rank = ValueRanks.Scalar
            If t.IsArray AndAlso t IsNot GetType(Byte()) Then
                rank = t.GetArrayRank()
                t = t.GetElementType()
            End If
            Dim bt = fromType(t)
            If bt = BuiltInType.Null Then Return Unknown
            Return New TypeInfo(bt, rank)
        End Function

        Public Shared Function GetDataTypeId(value As Object) As NodeId
            Dim ti = Construct(value)
            If ti Is Unknown Then Return Nothing
            Return New NodeId(CUInt(ti.BuiltInType), 0US)
        End Function

        Public Shared Function GetBuiltInType(dataTypeId As NodeId) As BuiltInType
            If dataTypeId Is Nothing OrElse dataTypeId.NamespaceIndex <> 0 OrElse Not TypeOf dataTypeId.Identifier Is UInteger Then Return BuiltInType.Null
            Dim id = CUInt(dataTypeId.Identifier)
            If id > BuiltInType.DiagnosticInfo Then Return BuiltInType.Null
            Return CType(id, BuiltInType)
        End Function

        Public Shared Function GetSystemType(builtInType As BuiltInType) As Type
            Dim i = CInt(builtInType)
            Return If(i < sTypes.Length, sTypes(i), Nothing)
        End Function

        ''' <summary>The initial value of a variable: zero/False/MinValue for scalar value types, Nothing otherwise.</summary>
        Public Shared Function GetDefaultValue(builtInType As BuiltInType, valueRank As Integer) As Object
            Dim t = GetSystemType(builtInType)
            If valueRank <> ValueRanks.Scalar OrElse t Is Nothing OrElse Not t.IsValueType Then Return Nothing
            Return Activator.CreateInstance(t)
        End Function

        ''' <summary>The type info of value when it matches the expected data type and value rank; Unknown otherwise.</summary>
        Public Shared Function IsInstanceOfDataType(value As Object, expectedDataTypeId As NodeId, expectedValueRank As Integer, namespaceUris As NamespaceTable, typeTree As ITypeTable) As TypeInfo
            ' namespaceUris and typeTree are ignored, so only an exact built-in type match or
            ' Variant is accepted and subtypes are not followed as the SDK does; for example, an
            ' expected DataType of ns=0;i=26 gives Null from GetBuiltInType because 26 is greater
            ' than DiagnosticInfo (25), so every value is rejected.
            Dim ti = Construct(value)
            If ti Is Unknown Then Return Unknown
            Dim expected = GetBuiltInType(expectedDataTypeId)
            If expected <> BuiltInType.Variant AndAlso expected <> ti.BuiltInType Then Return Unknown
            Select Case expectedValueRank
                Case ValueRanks.Any
                Case ValueRanks.ScalarOrOneDimension
                    If ti.ValueRank > 1 Then Return Unknown
                Case 0
                    If ti.ValueRank < 1 Then Return Unknown
                Case Else
                    If ti.ValueRank <> expectedValueRank Then Return Unknown
            End Select
            Return ti
        End Function

        Public Shared Function Cast(value As Object, type As BuiltInType) As Object
            Return Convert.ChangeType(value, GetSystemType(type), Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    Public NotInheritable Class ValueRanks
        Public Const ScalarOrOneDimension As Integer = -3
        Public Const Any As Integer = -2
        Public Const Scalar As Integer = -1
    End Class

    Public NotInheritable Class AccessLevels
        Public Const None As Byte = 0
        Public Const CurrentRead As Byte = 1
        Public Const CurrentWrite As Byte = 2
        Public Const CurrentReadOrWrite As Byte = 3
    End Class

    Public NotInheritable Class EventNotifiers
        Public Const None As Byte = 0
        Public Const SubscribeToEvents As Byte = 1
    End Class

    Public Enum AttributeWriteMask As UInteger
        None = 0
    End Enum

    Public NotInheritable Class ObjectIds
        Public Shared ReadOnly ObjectsFolder As New NodeId(85UI, 0US)
        Public Shared ReadOnly ViewsFolder As New NodeId(87UI, 0US)
    End Class

    Public NotInheritable Class ObjectTypeIds
        Public Shared ReadOnly BaseObjectType As New NodeId(58UI, 0US)
        Public Shared ReadOnly FolderType As New NodeId(61UI, 0US)
    End Class

    Public NotInheritable Class VariableTypeIds
        Public Shared ReadOnly BaseDataVariableType As New NodeId(63UI, 0US)
        Public Shared ReadOnly PropertyType As New NodeId(68UI, 0US)
    End Class

    Public NotInheritable Class ReferenceTypeIds
        Public Shared ReadOnly NonHierarchicalReferences As New NodeId(32UI, 0US)
        Public Shared ReadOnly Organizes As New NodeId(35UI, 0US)
        Public Shared ReadOnly HasSubtype As New NodeId(45UI, 0US)
        Public Shared ReadOnly HasProperty As New NodeId(46UI, 0US)
        Public Shared ReadOnly HasComponent As New NodeId(47UI, 0US)
        Public Shared ReadOnly HasCause As New NodeId(53UI, 0US)
        Public Shared ReadOnly HasEffect As New NodeId(54UI, 0US)
    End Class

    Public NotInheritable Class DataTypeIds
        Public Shared ReadOnly [Boolean] As New NodeId(1UI, 0US)
        Public Shared ReadOnly UInt32 As New NodeId(7UI, 0US)
        Public Shared ReadOnly [Structure] As New NodeId(22UI, 0US)
    End Class

End Namespace
