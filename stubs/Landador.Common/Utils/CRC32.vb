' Working replacement for the maker's Landador.Common library (CRC-32), written from its callers.
Imports System.Security.Cryptography

Namespace Utils

    ''' <summary>CRC-32 (IEEE 802.3, reflected polynomial EDB88320). ComputeHash, then read CRC32.</summary>
    Public Class CRC32
        Inherits HashAlgorithm

        Private Shared ReadOnly mTable As UInteger() = MakeTable()
        Private mCrc As UInteger = &HFFFFFFFFUI

        Public Sub New()
            HashSizeValue = 32
        End Sub

        ''' <summary>The checksum of the last ComputeHash.</summary>
        Public ReadOnly Property CRC32 As UInteger

        Private Shared Function MakeTable() As UInteger()
            Dim t(255) As UInteger
            For i As UInteger = 0 To 255UI
                Dim c As UInteger = i
                For k As Integer = 0 To 7
                    c = If((c And 1UI) <> 0, &HEDB88320UI Xor (c >> 1), c >> 1)
                Next
                t(CInt(i)) = c
            Next
            Return t
        End Function

        Public Overrides Sub Initialize()
            mCrc = &HFFFFFFFFUI
        End Sub

        Protected Overrides Sub HashCore(array() As Byte, ibStart As Integer, cbSize As Integer)
            For i As Integer = ibStart To ibStart + cbSize - 1
                mCrc = mTable(CInt((mCrc Xor array(i)) And &HFFUI)) Xor (mCrc >> 8)
            Next
        End Sub

        Protected Overrides Function HashFinal() As Byte()
            _CRC32 = Not mCrc
            mCrc = &HFFFFFFFFUI
            Return BitConverter.GetBytes(_CRC32).Reverse().ToArray()
        End Function

    End Class

End Namespace
