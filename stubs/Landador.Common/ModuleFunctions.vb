' Working replacement for the maker's Landador.Common library (bit and word helpers), written from its callers.
' VersioneMaggiore/VersioneMinore, also used unqualified, are members of the module Configurazione.App.
Namespace Utils

    Public Module BitFunctions

        ''' <summary>True when bit n (0 = least significant) of value is set.</summary>
        Public Function GetBit(value As Integer, bit As Integer) As Boolean
            Return ((value >> bit) And 1) <> 0
        End Function

        ''' <summary>Low 16 bits.</summary>
        Public Function LoShort(value As Integer) As Short
            Return CShort(If((value And &HFFFF) > &H7FFF, (value And &HFFFF) - &H10000, value And &HFFFF))
        End Function

        ''' <summary>High 16 bits.</summary>
        Public Function HiShort(value As Integer) As Short
            Return LoShort(value >> 16)
        End Function

        Public Function LoByte(value As Short) As Byte
            Return CByte(value And &HFF)
        End Function

        Public Function HiByte(value As Short) As Byte
            Return CByte((value >> 8) And &HFF)
        End Function

    End Module

End Namespace
