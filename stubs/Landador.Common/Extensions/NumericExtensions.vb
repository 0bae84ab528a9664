' Working replacement for the maker's Landador.Common library (NumericUpDown extensions), written from its callers.
Imports System.Runtime.CompilerServices

Namespace Extensions

    Public Module NumericExtensions

        <Extension>
        Public Function IntegerValue(n As NumericUpDown) As Integer
            Return CInt(n.Value)
        End Function

        <Extension>
        Public Function DoubleValue(n As NumericUpDown) As Double
            Return CDbl(n.Value)
        End Function

        ''' <summary>Sets the value clamped to Minimum..Maximum.</summary>
        <Extension>
        Public Sub SetValue(n As NumericUpDown, v As Double)
            Dim d As Decimal
            If Double.IsNaN(v) Then
                d = n.Minimum
            ElseIf v >= CDbl(n.Maximum) Then
                d = n.Maximum
            ElseIf v <= CDbl(n.Minimum) Then
                d = n.Minimum
            Else
                d = CDec(v)
            End If
            n.Value = d
        End Sub

    End Module

End Namespace
