' Working replacement for the maker's Landador.Modbus library, written from its callers.
Namespace Modbus

    ''' <summary>Sort order of the variable grid: one shared comparer, key chosen by SortBy.</summary>
    Public Class VariableComparer
        Implements IComparer(Of Variable)

        Public Enum ComparerType
            Name
            Address
            Tipo
            Value
        End Enum

        Public Shared ReadOnly Property [Default] As New VariableComparer

        ' No key yet, so the first SortBy sorts ascending, as the grid does on its first click.
        Private mType As ComparerType = CType(-1, ComparerType)

        Public ReadOnly Property IsAscending As Boolean = True

        ''' <summary>Sorts by t; the same key again flips the direction, a new key sorts ascending.</summary>
        Public Sub SortBy(t As ComparerType)
            _IsAscending = t <> mType OrElse Not _IsAscending
            mType = t
        End Sub

        Public Function Compare(x As Variable, y As Variable) As Integer Implements IComparer(Of Variable).Compare
            Dim r As Integer
            Select Case mType
                Case ComparerType.Name : r = String.Compare(x.Name, y.Name, StringComparison.CurrentCultureIgnoreCase)
                Case ComparerType.Address : r = If(x.Address <> y.Address, x.Address.CompareTo(y.Address), x.Bit.CompareTo(y.Bit))
                Case ComparerType.Tipo : r = String.Compare(x.DataTypeToString, y.DataTypeToString, StringComparison.CurrentCultureIgnoreCase)
                Case Else
                    Dim a As String = x.ValueToString, b As String = y.ValueToString, da As Double, db As Double
                    r = If(Double.TryParse(a, da) AndAlso Double.TryParse(b, db), da.CompareTo(db), String.Compare(a, b, StringComparison.CurrentCulture))
            End Select
            Return If(IsAscending, r, -r)
        End Function

    End Class

End Namespace
