' Working replacement for the maker's Landador.Modbus library, written from its callers.
Namespace Modbus

    ''' <summary>Modbus table of a memory area (values follow the classic 0x/1x/3x/4x prefixes).</summary>
    Public Enum DataModel
        Coils = 0
        DiscreteInputs = 1
        InputRegisters = 3
        HoldingRegisters = 4
    End Enum

    ''' <summary>
    ''' Encoding of a variable in its area. Types whose Length is editable (strings, arrays) sort at or
    ''' above StringLeft2; the fixed-size types sort below it.
    ''' </summary>
    Public Enum ModbusSlaveDataType
        ''' <summary>One bit: a coil/discrete input, or bit Bit of a register.</summary>
        B_1 = 0
        ''' <summary>Bit Bit (0-15) of a register.</summary>
        B_2 = 1
        INT16 = 2
        UINT16 = 3
        INT32 = 4
        UINT32 = 5
        REAL = 6
        INT64 = 7
        UINT64 = 8
        LREAL = 9
        ''' <summary>Length characters, two to a register, first character in the high byte.</summary>
        StringLeft2 = 10
        ''' <summary>Length characters, two to a register, first character in the low byte.</summary>
        StringRight2 = 11
        ArrayBit = 12
        ArrayINT16 = 13
        ArrayUINT16 = 14
        ArrayINT32 = 15
        ArrayUINT32 = 16
        ArrayREAL = 17
        ArrayINT64 = 18
        ArrayUINT64 = 19
        ArrayLREAL = 20
    End Enum

    ''' <summary>Simulation of a variable while the project runs (combo index = value).</summary>
    Public Enum SimulationType
        None = 0
        ''' <summary>From SimulationMin by SimulationStep up to SimulationMax, then back to SimulationMin.</summary>
        Ramp = 1
        ''' <summary>Random value between SimulationMin and SimulationMax.</summary>
        Random = 2
    End Enum

    ''' <summary>Asked before a master's write is applied; False refuses the write.</summary>
    Public Delegate Function IsWritePermittedDelegate(memoryArea As MemoryArea, startingAddress As UInt16, elementsNumber As UInt16, bytes() As Byte) As Boolean

    ''' <summary>One log line of a slave.</summary>
    Public Class LogEventArgs
        Inherits EventArgs

        Public Sub New(message As String, type As McLog.TipoLog)
            Me.Message = message
            Me.Type = type
        End Sub

        Public ReadOnly Property Message As String
        Public ReadOnly Property Type As McLog.TipoLog
    End Class

End Namespace
