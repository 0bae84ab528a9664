' Working replacement for the maker's Landador.Modbus library, written from its callers.
Imports System.Xml.Serialization

Namespace Modbus

    ''' <summary>
    ''' One Modbus table of a slave (coils, discrete inputs, input or holding registers): Length elements
    ''' from the protocol address StartAddress, its memory and the variables placed in it.
    ''' Bit areas hold one element per bit (0/1), register areas one 16-bit word per element.
    ''' </summary>
    Public Class MemoryArea

        Private mLength As Integer
        Private mMem As UShort() = {}
        Private ReadOnly mLock As New Object
        Private mSlave As ModbusSlave

        ''' <summary>Raised after any change of the memory (master write, simulation, Value set).</summary>
        Public Event ValuesChanged(sender As Object, e As EventArgs)

        Public Sub New()
            Variables = New Variables(Me)
            Length = 100
        End Sub

        Public Property Name As String = String.Empty

        Public Property Type As DataModel = DataModel.HoldingRegisters

        ''' <summary>Protocol address (0-based) of the first element.</summary>
        Public Property StartAddress As Integer

        ''' <summary>Number of elements (bits or registers) of the area.</summary>
        Public Property Length As Integer
            Get
                Return mLength
            End Get
            Set(value As Integer)
                value = Math.Max(0, Math.Min(65536, value))
                SyncLock mLock
                    ReDim Preserve mMem(value - 1)
                    mLength = value
                End SyncLock
            End Set
        End Property

        ''' <summary>The area's values are saved with the project.</summary>
        Public Property SaveValues As Boolean

        ''' <summary>The memory as text, written to the project only when SaveValues is set.</summary>
        Public Property Values As String
            Get
                If Not SaveValues Then Return Nothing
                Return String.Join(" ", ReadElements(0, mLength))
            End Get
            Set(value As String)
                If value Is Nothing Then Return
                Dim parts As String() = value.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                WriteElements(0, parts.Select(Function(p) UShort.Parse(p)).ToArray())
            End Set
        End Property

        Public ReadOnly Property Variables As Variables

        <XmlIgnore> Public ReadOnly Property ModbusSlave As ModbusSlave
            Get
                Return mSlave
            End Get
        End Property

        Friend Sub SetSlave(slave As ModbusSlave)
            mSlave = slave
        End Sub

        Public ReadOnly Property IsRegisterArea As Boolean
            Get
                Return Type = DataModel.HoldingRegisters OrElse Type = DataModel.InputRegisters
            End Get
        End Property

        ''' <summary>count elements from offset (0-based in the area); those outside the area read 0.</summary>
        Public Function ReadElements(offset As Integer, count As Integer) As UShort()
            Dim r(count - 1) As UShort
            SyncLock mLock
                For i As Integer = 0 To count - 1
                    If offset + i >= 0 AndAlso offset + i < mLength Then r(i) = mMem(offset + i)
                Next
            End SyncLock
            Return r
        End Function

        ''' <summary>
        ''' Writes elements from offset (0-based in the area; those outside the area are dropped) and raises
        ''' Updated on every variable whose value changed.
        ''' </summary>
        Public Sub WriteElements(offset As Integer, values As UShort())
            Dim old(values.Length - 1) As UShort
            Dim changed As Boolean
            Dim isReg As Boolean = IsRegisterArea
            SyncLock mLock
                For i As Integer = 0 To values.Length - 1
                    Dim a As Integer = offset + i
                    If a < 0 OrElse a >= mLength Then Continue For
                    Dim v As UShort = If(isReg OrElse values(i) = 0, values(i), 1US)
                    old(i) = mMem(a)
                    If mMem(a) <> v Then mMem(a) = v : changed = True
                Next
            End SyncLock
            If Not changed Then Return
            Dim cur As UShort() = ReadElements(offset, values.Length)
            For Each v As Variable In Variables.ToArray()
                If v.Differs(offset, old, cur) Then v.OnUpdated()
            Next
            RaiseEvent ValuesChanged(Me, EventArgs.Empty)
            mSlave?.OnValuesChanged(Me)
        End Sub

        ''' <summary>A free variable name in this area: name itself, or with its trailing number incremented / "_n" appended.</summary>
        Public Function GetUniqueVarName(name As String) As String
            Return UniqueName(name, Function(n) Variables.Contains(n))
        End Function

        Friend Shared Function UniqueName(name As String, used As Func(Of String, Boolean)) As String
            If Not used(name) Then Return name
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(name, "\d+$")
            Dim num As Integer = 1
            If m.Success AndAlso m.Length < 6 Then
                Dim stem As String = name.Substring(0, name.Length - m.Length)
                num = CInt(m.Value) + 1
                Do While used(stem & num.ToString(New String("0"c, m.Length)))
                    num += 1
                Loop
                Return stem & num.ToString(New String("0"c, m.Length))
            End If
            Do While used(name & "_" & num)
                num += 1
            Loop
            Return name & "_" & num
        End Function

        ''' <summary>Detached copy (no slave) with the same settings, memory and copies of the variables.</summary>
        Public Function DeepClone() As MemoryArea
            Dim c As New MemoryArea With {.Name = Name, .Type = Type, .StartAddress = StartAddress, .Length = Length, .SaveValues = SaveValues}
            c.WriteElements(0, ReadElements(0, mLength))
            For Each v As Variable In Variables
                c.Variables.Add(v.DeepClone())
            Next
            Return c
        End Function

    End Class

End Namespace
