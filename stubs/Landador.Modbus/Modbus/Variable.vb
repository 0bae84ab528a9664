' Working replacement for the maker's Landador.Modbus library, written from its callers.
Imports System.Globalization
Imports System.Xml.Serialization

Namespace Modbus

    ''' <summary>
    ''' One tag of a memory area: its value lives in the area's memory at AddressBase1 (1-based in the area),
    ''' encoded per DataType (big-endian, high word first).
    ''' </summary>
    Public Class Variable

        Private Enum Kind
            Bit
            I16
            U16
            I32
            U32
            F32
            I64
            U64
            F64
            Str
        End Enum

        Private mSim As Double()
        Private mLast As Object()

        ''' <summary>Raised when the value changes (master write, simulation, Value set); may come from a network thread.</summary>
        Public Event Updated(sender As Object, e As EventArgs)

        Public Property Name As String = String.Empty
        Public Property Description As String = String.Empty
        Public Property DataType As ModbusSlaveDataType = ModbusSlaveDataType.B_1
        ''' <summary>1-based start element within the area.</summary>
        Public Property AddressBase1 As UShort = 1US
        Private mBit As Integer

        ''' <summary>Bit (0-15) within the register for bit types in register areas; a value outside is brought into that range (the dialog gives -1 while its bit list is hidden).</summary>
        Public Property Bit As Integer
            Get
                Return mBit
            End Get
            Set(value As Integer)
                mBit = Math.Max(0, Math.Min(15, value))
            End Set
        End Property
        ''' <summary>Characters of a string type, elements of an array type (1 for the others).</summary>
        Public Property Length As Integer = 1
        Public Property IsWritable As Boolean = True
        Public Property Simulation As SimulationType = SimulationType.None
        Public Property SimulationStep As Double = 1
        Public Property SimulationMin As Double = 0
        Public Property SimulationMax As Double = 100

        <XmlIgnore> Public Property MemoryArea As MemoryArea

        Public ReadOnly Property ModbusSlave As ModbusSlave
            Get
                Return MemoryArea?.ModbusSlave
            End Get
        End Property

        Public ReadOnly Property IsArrayType As Boolean
            Get
                Return DataType >= ModbusSlaveDataType.ArrayBit
            End Get
        End Property

        ''' <summary>A single bit of a register (Duplicate moves it to the next bit).</summary>
        Public ReadOnly Property IsBit As Boolean
            Get
                Return DataType = ModbusSlaveDataType.B_2
            End Get
        End Property

        ''' <summary>Modbus elements (bits of a bit area, registers of a register area) the variable spans.</summary>
        Public ReadOnly Property NumElements As Integer
            Get
                Select Case kindOf
                    Case Kind.Bit : Return If(inRegisters, (mBit + count + 15) \ 16, count)
                    Case Kind.Str : Return (count + 1) \ 2
                    Case Else : Return count * wordsPer(kindOf)
                End Select
            End Get
        End Property

        ''' <summary>Protocol address (0-based) of the first element.</summary>
        Public ReadOnly Property Address As Integer
            Get
                Return If(MemoryArea Is Nothing, 0, MemoryArea.StartAddress) + AddressBase1 - 1
            End Get
        End Property

        Public ReadOnly Property DataTypeToString As String
            Get
                Select Case DataType
                    Case ModbusSlaveDataType.B_1 : Return "BIT"
                    Case ModbusSlaveDataType.B_2 : Return "BIT(W)"
                    Case ModbusSlaveDataType.StringLeft2 : Return "STRING(" & count & ")"
                    Case ModbusSlaveDataType.StringRight2 : Return "STRING_R(" & count & ")"
                    Case Is >= ModbusSlaveDataType.ArrayBit : Return DataType.ToString.Substring(5).ToUpper & "[" & count & "]"
                    Case Else : Return DataType.ToString
                End Select
            End Get
        End Property

        ''' <summary>
        ''' The live value read from the area: Boolean, Int16, UInt16, Int32, UInt32, Single, Int64, UInt64, Double,
        ''' String, or a 1-D array of them for array types. Set accepts typed values, strings and arrays
        ''' (or a "a;b;c" string) of Length elements; invalid input throws.
        ''' </summary>
        <XmlIgnore> Public Property Value As Object
            Get
                Dim w As UShort() = raw()
                Dim k As Kind = kindOf
                If k = Kind.Str Then Return decodeString(w)
                If Not IsArrayType Then Return decode(k, w, 0)
                Dim a As Array = Array.CreateInstance(elementType(k), count)
                For i As Integer = 0 To count - 1
                    a.SetValue(decode(k, w, i), i)
                Next
                Return a
            End Get
            Set(value As Object)
                Dim w As UShort() = raw()
                Dim k As Kind = kindOf
                If k = Kind.Str Then
                    encodeString(w, If(value, String.Empty).ToString)
                ElseIf IsArrayType Then
                    Dim a As Array = TryCast(value, Array)
                    If a Is Nothing Then a = value.ToString.Split(";"c)
                    If a.Length <> count Then Throw New ArgumentException("The value needs " & count & " elements.")
                    For i As Integer = 0 To count - 1
                        encode(k, w, i, a.GetValue(i))
                    Next
                Else
                    encode(k, w, 0, value)
                End If
                MemoryArea?.WriteElements(AddressBase1 - 1, w)
            End Set
        End Property

        Public ReadOnly Property ValueToString As String
            Get
                Dim v As Object = Value
                If TypeOf v Is Array Then Return String.Join(";", DirectCast(v, Array).Cast(Of Object)())
                Return v.ToString
            End Get
        End Property

        ''' <summary>Detached copy (no area, no handlers).</summary>
        Public Function DeepClone() As Variable
            Dim c As Variable = DirectCast(MemberwiseClone(), Variable)
            c.UpdatedEvent = Nothing
            c.MemoryArea = Nothing
            c.mSim = Nothing
            c.mLast = Nothing
            Return c
        End Function

        Friend Sub OnUpdated()
            RaiseEvent Updated(Me, EventArgs.Empty)
        End Sub

        ''' <summary>True if the written elements [offset, offset + old.Length) changed this variable.</summary>
        Friend Function Differs(offset As Integer, old As UShort(), cur As UShort()) As Boolean
            Dim s As Integer = AddressBase1 - 1
            If kindOf = Kind.Bit AndAlso inRegisters Then
                For b As Integer = mBit To mBit + count - 1
                    Dim i As Integer = s + b \ 16 - offset
                    If i >= 0 AndAlso i < old.Length AndAlso (((old(i) Xor cur(i)) >> (b Mod 16)) And 1) <> 0 Then Return True
                Next
                Return False
            End If
            For a As Integer = Math.Max(s, offset) To Math.Min(s + NumElements, offset + old.Length) - 1
                If old(a - offset) <> cur(a - offset) Then Return True
            Next
            Return False
        End Function

        ''' <summary>One simulation step (Ramp or Random between SimulationMin and SimulationMax).</summary>
        Friend Sub Simulate(rnd As Random)
            If Simulation = SimulationType.None OrElse MemoryArea Is Nothing Then Return
            Dim k As Kind = kindOf
            Dim n As Integer = If(IsArrayType, count, 1)
            If mSim Is Nothing OrElse mSim.Length <> n Then mSim = New Double(n - 1) {} : mLast = New Object(n - 1) {}
            Dim cur As Object = Value
            Dim lo As Double = Math.Min(SimulationMin, SimulationMax), hi As Double = Math.Max(SimulationMin, SimulationMax)
            Dim vals(n - 1) As Object
            For i As Integer = 0 To n - 1
                Dim c As Object = If(IsArrayType, DirectCast(cur, Array).GetValue(i), cur)
                If k = Kind.Bit Then
                    vals(i) = If(Simulation = SimulationType.Ramp, Not CBool(c), rnd.Next(2) = 1)
                    Continue For
                End If
                Dim x As Double
                If Simulation = SimulationType.Random Then
                    x = lo + rnd.NextDouble() * (hi - lo)
                Else
                    Dim d As Double
                    If Not Object.Equals(c, mLast(i)) Then
                        If Not Double.TryParse(c.ToString, d) Then d = lo
                    Else
                        d = mSim(i)
                    End If
                    x = d + SimulationStep
                    If d < lo OrElse x > hi Then x = lo
                End If
                mSim(i) = x
                vals(i) = fit(k, x)
                mLast(i) = vals(i)
            Next
            Value = If(IsArrayType, vals, vals(0))
        End Sub

#Region "Encoding"

        Private ReadOnly Property kindOf As Kind
            Get
                Select Case DataType
                    Case ModbusSlaveDataType.B_1, ModbusSlaveDataType.B_2, ModbusSlaveDataType.ArrayBit : Return Kind.Bit
                    Case ModbusSlaveDataType.INT16, ModbusSlaveDataType.ArrayINT16 : Return Kind.I16
                    Case ModbusSlaveDataType.UINT16, ModbusSlaveDataType.ArrayUINT16 : Return Kind.U16
                    Case ModbusSlaveDataType.INT32, ModbusSlaveDataType.ArrayINT32 : Return Kind.I32
                    Case ModbusSlaveDataType.UINT32, ModbusSlaveDataType.ArrayUINT32 : Return Kind.U32
                    Case ModbusSlaveDataType.REAL, ModbusSlaveDataType.ArrayREAL : Return Kind.F32
                    Case ModbusSlaveDataType.INT64, ModbusSlaveDataType.ArrayINT64 : Return Kind.I64
                    Case ModbusSlaveDataType.UINT64, ModbusSlaveDataType.ArrayUINT64 : Return Kind.U64
                    Case ModbusSlaveDataType.LREAL, ModbusSlaveDataType.ArrayLREAL : Return Kind.F64
                    Case Else : Return Kind.Str
                End Select
            End Get
        End Property

        Private ReadOnly Property count As Integer
            Get
                Return If(IsArrayType OrElse kindOf = Kind.Str, Math.Max(1, Length), 1)
            End Get
        End Property

        Private ReadOnly Property inRegisters As Boolean
            Get
                Return MemoryArea Is Nothing OrElse MemoryArea.IsRegisterArea
            End Get
        End Property

        Private Shared Function wordsPer(k As Kind) As Integer
            Select Case k
                Case Kind.I16, Kind.U16 : Return 1
                Case Kind.I32, Kind.U32, Kind.F32 : Return 2
                Case Else : Return 4
            End Select
        End Function

        Private Shared Function elementType(k As Kind) As Type
            Return {GetType(Boolean), GetType(Short), GetType(UShort), GetType(Integer), GetType(UInteger), GetType(Single), GetType(Long), GetType(ULong), GetType(Double)}(k)
        End Function

        Private Function raw() As UShort()
            If MemoryArea Is Nothing Then Return New UShort(NumElements - 1) {}
            Return MemoryArea.ReadElements(AddressBase1 - 1, NumElements)
        End Function

        Private Function decode(k As Kind, w As UShort(), i As Integer) As Object
            If k = Kind.Bit Then
                If Not inRegisters Then Return w(i) <> 0
                Dim b As Integer = mBit + i
                Return ((w(b \ 16) >> (b Mod 16)) And 1) <> 0
            End If
            Dim n As Integer = wordsPer(k)
            Dim by(2 * n - 1) As Byte
            For j As Integer = 0 To n - 1
                Dim p As Integer = n - 1 - j
                by(2 * p) = CByte(w(i * n + j) And &HFF)
                by(2 * p + 1) = CByte(w(i * n + j) >> 8)
            Next
            Select Case k
                Case Kind.I16 : Return BitConverter.ToInt16(by, 0)
                Case Kind.U16 : Return BitConverter.ToUInt16(by, 0)
                Case Kind.I32 : Return BitConverter.ToInt32(by, 0)
                Case Kind.U32 : Return BitConverter.ToUInt32(by, 0)
                Case Kind.F32 : Return BitConverter.ToSingle(by, 0)
                Case Kind.I64 : Return BitConverter.ToInt64(by, 0)
                Case Kind.U64 : Return BitConverter.ToUInt64(by, 0)
                Case Else : Return BitConverter.ToDouble(by, 0)
            End Select
        End Function

        Private Sub encode(k As Kind, w As UShort(), i As Integer, o As Object)
            If k = Kind.Bit Then
                Dim bitOn As Boolean = toBoolean(o)
                If Not inRegisters Then w(i) = If(bitOn, 1US, 0US) : Return
                Dim b As Integer = mBit + i
                Dim mask As Integer = 1 << (b Mod 16)
                w(b \ 16) = CUShort(If(bitOn, w(b \ 16) Or mask, w(b \ 16) And Not mask))
                Return
            End If
            Dim c As CultureInfo = CultureInfo.CurrentCulture
            Dim by As Byte()
            Select Case k
                Case Kind.I16 : by = BitConverter.GetBytes(Convert.ToInt16(o, c))
                Case Kind.U16 : by = BitConverter.GetBytes(Convert.ToUInt16(o, c))
                Case Kind.I32 : by = BitConverter.GetBytes(Convert.ToInt32(o, c))
                Case Kind.U32 : by = BitConverter.GetBytes(Convert.ToUInt32(o, c))
                Case Kind.F32 : by = BitConverter.GetBytes(Convert.ToSingle(o, c))
                Case Kind.I64 : by = BitConverter.GetBytes(Convert.ToInt64(o, c))
                Case Kind.U64 : by = BitConverter.GetBytes(Convert.ToUInt64(o, c))
                Case Else : by = BitConverter.GetBytes(Convert.ToDouble(o, c))
            End Select
            Dim n As Integer = wordsPer(k)
            For j As Integer = 0 To n - 1
                Dim p As Integer = n - 1 - j
                w(i * n + j) = CUShort(by(2 * p + 1)) << 8 Or by(2 * p)
            Next
        End Sub

        Private Shared Function toBoolean(o As Object) As Boolean
            If TypeOf o Is String Then
                Dim s As String = o.ToString.Trim, b As Boolean, d As Double
                If Boolean.TryParse(s, b) Then Return b
                If Double.TryParse(s, d) Then Return d <> 0
                Throw New FormatException("'" & s & "' is not a Boolean value.")
            End If
            Return Convert.ToBoolean(o)
        End Function

        Private ReadOnly Property leftFirst As Boolean
            Get
                Return DataType <> ModbusSlaveDataType.StringRight2
            End Get
        End Property

        Private Function decodeString(w As UShort()) As String
            Dim sb As New Text.StringBuilder
            For i As Integer = 0 To count - 1
                Dim hi As Boolean = (i Mod 2 = 0) = leftFirst
                Dim ch As Integer = If(hi, w(i \ 2) >> 8, w(i \ 2) And &HFF)
                If ch = 0 Then Exit For
                sb.Append(ChrW(ch))
            Next
            Return sb.ToString
        End Function

        Private Sub encodeString(w As UShort(), s As String)
            Array.Clear(w, 0, w.Length)
            For i As Integer = 0 To Math.Min(count, s.Length) - 1
                Dim ch As Integer = AscW(s(i))
                If ch > 255 Then ch = AscW("?"c)
                Dim hi As Boolean = (i Mod 2 = 0) = leftFirst
                w(i \ 2) = CUShort(w(i \ 2) Or If(hi, ch << 8, ch))
            Next
        End Sub

        Private Shared Function fit(k As Kind, x As Double) As Object
            Dim r As Double = Math.Round(x)
            Select Case k
                Case Kind.I16 : Return CShort(Math.Max(Short.MinValue, Math.Min(Short.MaxValue, r)))
                Case Kind.U16 : Return CUShort(Math.Max(0, Math.Min(UShort.MaxValue, r)))
                Case Kind.I32 : Return CInt(Math.Max(Integer.MinValue, Math.Min(Integer.MaxValue, r)))
                Case Kind.U32 : Return CUInt(Math.Max(0, Math.Min(UInteger.MaxValue, r)))
                Case Kind.F32 : Return CSng(x)
                Case Kind.I64 : Return CLng(r)
                Case Kind.U64 : Return CULng(Math.Max(0, r))
                Case Kind.F64 : Return x
                Case Else : Return Math.Round(x, 4).ToString(CultureInfo.CurrentCulture)
            End Select
        End Function

#End Region

    End Class

End Namespace
