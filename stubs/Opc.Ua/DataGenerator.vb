' Plain stand-in for the OPC UA SDK test helpers: random values of a built-in data type.
Imports Opc.Ua

Namespace Opc.Ua.Test

    Public Class DataGenerator
        Private ReadOnly mRandom As Random

        Public Sub New(random As Random, telemetry As ITelemetryContext)
            mRandom = If(random, New Random())
        End Sub

        ''' <summary>Percentage (0-100) of values taken at the type's bounds instead of at random.</summary>
        Public Property BoundaryValueFrequency As Integer

        ''' <summary>A random value of the type, an array of arrayDimensions(0) (default 1) values when valueRank is not
        ''' scalar; Nothing for a type it cannot make.</summary>
        Public Function GetRandom(expectedType As NodeId, valueRank As Integer, arrayDimensions As UInteger(), typeTree As ITypeTable) As Object
            Dim bt = TypeInfo.GetBuiltInType(expectedType)
            If valueRank = ValueRanks.Scalar Then Return scalar(bt)
            Dim t = TypeInfo.GetSystemType(bt)
            If t Is Nothing Then Return Nothing
            Dim length = If(arrayDimensions IsNot Nothing AndAlso arrayDimensions.Length > 0, CInt(arrayDimensions(0)), 1)
            Dim a = Array.CreateInstance(t, length)
            For i = 0 To length - 1
                Dim v = scalar(bt)
                If v Is Nothing Then Return Nothing
                a.SetValue(v, i)
            Next
            Return a
        End Function

        Private Function scalar(bt As BuiltInType) As Object
            Dim bound = mRandom.Next(100) < BoundaryValueFrequency
            Dim bytes(7) As Byte
            mRandom.NextBytes(bytes)
            Dim n = BitConverter.ToInt64(bytes, 0)
            Select Case bt
                Case BuiltInType.Boolean : Return mRandom.Next(2) = 1
                Case BuiltInType.SByte : Return If(bound, SByte.MinValue, CSByte(n Mod 128))
                Case BuiltInType.Byte : Return If(bound, Byte.MaxValue, bytes(0))
                Case BuiltInType.Int16 : Return If(bound, Short.MinValue, BitConverter.ToInt16(bytes, 0))
                Case BuiltInType.UInt16 : Return If(bound, UShort.MaxValue, BitConverter.ToUInt16(bytes, 0))
                Case BuiltInType.Int32 : Return If(bound, Integer.MinValue, BitConverter.ToInt32(bytes, 0))
                Case BuiltInType.UInt32 : Return If(bound, UInteger.MaxValue, BitConverter.ToUInt32(bytes, 0))
                Case BuiltInType.Int64 : Return If(bound, Long.MinValue, n)
                Case BuiltInType.UInt64 : Return If(bound, ULong.MaxValue, BitConverter.ToUInt64(bytes, 0))
                Case BuiltInType.Float : Return If(bound, Single.MaxValue, CSng(mRandom.NextDouble() * 1000))
                Case BuiltInType.Double : Return If(bound, Double.MaxValue, mRandom.NextDouble() * 1000)
                Case BuiltInType.String : Return "Value" & mRandom.Next(10000)
                Case BuiltInType.DateTime : Return If(bound, DateTime.MinValue, DateTime.UtcNow.AddSeconds(-mRandom.Next(86400)))
                Case BuiltInType.Guid : Return Guid.NewGuid()
                Case BuiltInType.ByteString : Return bytes
                ' Any other built-in type, such as NodeId, LocalizedText or Variant, gives
                ' Nothing, and GetRandom then returns Nothing for a whole array as well. The SDK's
                ' generator makes values of every built-in type.
                Case Else : Return Nothing
            End Select
        End Function
    End Class

End Namespace
