Imports Landador.OPCUA
Imports Landador.OPCUA.Server
Imports Opc.Ua

''' <summary>The address space that 003 fills through LandadorNodeManager, and client writes to it.</summary>
Public Class NodeManagerTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so this initializer runs once per
    ''' test and each test works on the node manager from its own TestServer.Start call. Paths added
    ''' in one test therefore never collide with paths added in another.
    ''' </summary>
    Private ReadOnly mNm As LandadorNodeManager = TestServer.Start(TestServer.Config(New ServerConfig())).LandadorNodeManager
    ''' <summary>
    ''' This is the fixed UTC timestamp that Add gives every new node, so the Timestamp assertions
    ''' compare exact values.
    ''' </summary>
    Private ReadOnly mTime As New DateTime(2024, 5, 1, 8, 0, 0, DateTimeKind.Utc)

    ''' <summary>
    ''' Creates a Double variable with Good status at mTime, readable and writable unless rights say
    ''' otherwise. A path that is already used makes AddVariable return Nothing, and CType passes
    ''' that through, which the OnUnknownNodeId handler in DuplicateAndUnknownPaths relies on.
    ''' </summary>
    Private Function Add(path As String, Optional rights As AccessRights = AccessRights.CurrentReadOrWrite) As BaseDataVariableState
        Return CType(mNm.AddVariable(path, BuiltInType.Double, StatusCodes.Good, mTime, rights, "d"), BaseDataVariableState)
    End Function

    ''' <summary>A client write of the Value attribute, as it reaches the node manager.</summary>
    Private Function Write(path As String, value As Object, Optional range As NumericRange? = Nothing) As UInteger
        ' The NodeId identifier is the dotted path itself, in the manager's namespace, as
        ' AddVariable assigns it. No range becomes NumericRange.Empty, which writes the whole
        ' value. Only the Code is returned, so it can be compared with StatusCodes constants.
        Return mNm.Write(New NodeId(path, mNm.NamespaceIndex), If(range, NumericRange.Empty), value).Code
    End Function

    <Fact>
    Public Sub AddVariableCreatesTheFoldersOfItsPath()
        Dim temp = Add("Area.Line.Temp")
        Dim press = Add("Area.Line.Press")
        Dim line = mNm.Find("Area.Line")
        Assert.IsType(Of FolderState)(line)
        Assert.Equal("Area.Line", line.NodeId.Identifier)
        ' The first segment of a path hangs straight under Root, and the folders below it are
        ' shared. "Area.Line.Temp" and "Area.Line.Press" get one "Area.Line" folder between them.
        Assert.Same(mNm.Root, mNm.Find("Area").Parent)
        Assert.Same(line, temp.Parent)
        Assert.Same(line, press.Parent)
        Assert.Same(temp, mNm.Find("Area.Line.Temp"))
        Assert.Equal(New NodeId("Area.Line.Temp", mNm.NamespaceIndex), temp.NodeId)
        Assert.Equal("Temp", temp.BrowseName.Name)

        ' 003 adds its ClientConnected counter as a property right under the root.
        Dim prop = CType(mNm.AddProperty("ClientConnected", BuiltInType.Int32, StatusCodes.Good, mTime, AccessRights.CurrentRead, ""), PropertyState)
        ' A path with no dot is placed directly under Root, and Find looks up properties the same
        ' way it looks up variables.
        Assert.Same(mNm.Root, prop.Parent)
        Assert.Same(prop, mNm.Find("ClientConnected"))
    End Sub

    <Fact>
    Public Sub UpdateTagSetsValueStatusAndTimestampAndReportsTheChange()
        Dim temp = Add("Area.Temp")
        Dim count = CType(mNm.AddProperty("Count", BuiltInType.Int32, StatusCodes.Good, mTime, AccessRights.CurrentRead, ""), PropertyState)
        Dim reported As New List(Of NodeState)
        ' Each callback records the node that reported a change. The assertion on reported then
        ' checks that every UpdateTag raised exactly one report, in call order.
        temp.OnStateChanged = Sub(c, n, changes) reported.Add(n)
        count.OnStateChanged = Sub(c, n, changes) reported.Add(n)
        ' The update time is one minute after creation, so a Timestamp left unchanged would fail
        ' the comparison with later.
        Dim later = mTime.AddMinutes(1)
        mNm.UpdateTag("Area.Temp", 21.5, StatusCodes.UncertainLastUsableValue, later)
        mNm.UpdateTag("Count", 3, StatusCodes.BadCommunicationError, later)
        Assert.Equal(21.5, temp.Value)
        Assert.Equal(StatusCodes.UncertainLastUsableValue, temp.StatusCode.Code)
        Assert.Equal(later, temp.Timestamp)
        Assert.Equal(3, count.Value)
        Assert.Equal(StatusCodes.BadCommunicationError, count.StatusCode.Code)
        Assert.Equal(later, count.Timestamp)
        Assert.Equal({CType(temp, NodeState), count}, reported)
    End Sub

    <Fact>
    Public Sub RemoveTagAlsoRemovesTheFoldersItEmpties()
        Add("A.B.X")
        Add("A.Y")
        ' Removing A.B.X empties A.B, so that folder goes too. A stays because it still holds A.Y,
        ' and the removed NodeId no longer resolves when written.
        mNm.RemoveTag("A.B.X")
        Assert.Null(mNm.Find("A.B"))
        Assert.NotNull(mNm.Find("A.Y"))
        Assert.Equal(StatusCodes.BadNodeIdUnknown, Write("A.B.X", 1.0))
        mNm.RemoveTag("A.Y")
        Assert.Null(mNm.Find("A"))
        Dim children As New List(Of BaseInstanceState)
        mNm.Root.GetChildren(Nothing, children)
        Assert.Empty(children)
    End Sub

    <Fact>
    Public Sub ClientWriteRunsOnWriteVariableWithThatNode()
        Dim temp = Add("Area.Temp")
        Dim seen As NodeState = Nothing
        ' This handler replaces the default one and never assigns value. The stored 21.5 shows
        ' that the manager keeps the written value once the handler returns Good.
        mNm.OnWriteVariable = Function(c As ISystemContext, node As NodeState, r As NumericRange, e As QualifiedName, ByRef value As Object, ByRef s As StatusCode, ByRef t As DateTime) As ServiceResult
                                  seen = node
                                  Return ServiceResult.Good
                              End Function
        Assert.Equal(StatusCodes.Good, Write("Area.Temp", 21.5))
        Assert.Same(temp, seen)
        Assert.Equal(21.5, temp.Value)
    End Sub

    <Fact>
    Public Sub DefaultWriteHandlerChecksTheTypeAndMergesArrayRanges()
        Dim temp = Add("Temp")
        ' A string written to a Double node is refused before any store, so the node keeps its
        ' initial 0.0.
        Assert.Equal(StatusCodes.BadTypeMismatch, Write("Temp", "hot"))
        Assert.Equal(0.0, temp.Value)
        Dim arr = CType(mNm.AddVariable("Arr", BuiltInType.Int32, 1, StatusCodes.Good, mTime, AccessRights.CurrentReadOrWrite, ""), BaseDataVariableState)
        mNm.UpdateTag("Arr", New Integer() {1, 2, 3}, StatusCodes.Good)
        ' NumericRange(1, 1) selects index 1 only. Writing {9} into {1, 2, 3} merges into the
        ' existing array and gives {1, 9, 3}, not a one-element array.
        Assert.Equal(StatusCodes.Good, Write("Arr", New Integer() {9}, New NumericRange(1, 1)))
        Assert.Equal({1, 9, 3}, CType(arr.Value, Integer()))
    End Sub

    <Fact>
    Public Sub RefusedWritesLeaveTheValue()
        Dim ro = Add("RO", AccessRights.CurrentRead)
        Dim rw = Add("RW")
        Dim calls = 0
        mNm.OnWriteVariable = Function(c As ISystemContext, node As NodeState, r As NumericRange, e As QualifiedName, ByRef value As Object, ByRef s As StatusCode, ByRef t As DateTime) As ServiceResult
                                  calls += 1
                                  Return StatusCodes.Bad
                              End Function
        ' The read-only check comes before the handler, which is why calls stays 0. For RW, the
        ' handler's Bad is returned unchanged.
        Assert.Equal(StatusCodes.BadNotWritable, Write("RO", 1.0))
        Assert.Equal(0, calls)
        Assert.Equal(StatusCodes.Bad, Write("RW", 1.0))
        Assert.Equal(1, calls)
        ' Nothing removes every handler, including the default one. With no handler at all, even a
        ' writable node answers BadNotWritable.
        mNm.OnWriteVariable = Nothing
        Assert.Equal(StatusCodes.BadNotWritable, Write("RW", 1.0))
        Assert.Equal(0.0, ro.Value)
        Assert.Equal(0.0, rw.Value)
    End Sub

    <Fact>
    Public Sub DuplicateAndUnknownPaths()
        Dim temp = Add("Area.Temp")
        ' Both AddVariable and AddProperty return Nothing for a taken path, and the existing node
        ' keeps its Double type.
        Assert.Null(mNm.AddVariable("Area.Temp", BuiltInType.String, StatusCodes.Bad, mTime, AccessRights.CurrentRead, "other"))
        Assert.Null(mNm.AddProperty("Area.Temp", BuiltInType.String, StatusCodes.Bad, mTime, AccessRights.CurrentRead, "other"))
        Assert.Same(temp, mNm.Find("Area.Temp"))
        Assert.Equal(BuiltInType.Double, TypeInfo.GetBuiltInType(temp.DataType))

        Assert.Null(mNm.Find("Area.Nope"))
        Assert.Null(mNm.Find("Nope.Temp"))
        ' UpdateTag and RemoveTag on an unknown path change nothing and raise nothing.
        mNm.UpdateTag("Area.Nope", 1.0, StatusCodes.Good)
        mNm.RemoveTag("Area.Nope")
        Assert.Same(temp, mNm.Find("Area.Temp"))
        Assert.Equal(StatusCodes.BadNodeIdUnknown, Write("Area.Nope", 1.0))

        ' A dynamic item: the host creates the node the first time a client names it.
        mNm.OnUnknownNodeId = Function(id) Add(CStr(id.Identifier)) IsNot Nothing
        Assert.Equal(StatusCodes.Good, Write("Area.Dyn", 4.0))
        Assert.Equal(4.0, CType(mNm.Find("Area.Dyn"), BaseDataVariableState).Value)
        ' A host that creates no node leaves the request refused.
        mNm.OnUnknownNodeId = Function(id) False
        ' GetManagerHandle is non-public, so it is called through reflection with no cache
        ' dictionary. Nothing means the manager does not own the id, so requests to it are
        ' refused.
        Dim handle = GetType(LandadorNodeManager).GetMethod("GetManagerHandle", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.Null(handle.Invoke(mNm, {mNm.SystemContext, New NodeId("Area.Ghost", mNm.NamespaceIndex), Nothing}))
    End Sub

End Class
