' Working replacement for the maker's Landador.Common library (value to text), written from its callers.
Namespace Utils

    Public NotInheritable Class Converter

        ''' <summary>Printable text of a value; arrays and other lists as "{a, b, c}".</summary>
        Public Shared Function AllToString(v As Object) As String
            If v Is Nothing Then Return String.Empty
            If TypeOf v Is String Then Return DirectCast(v, String)
            If TypeOf v Is Collections.IEnumerable Then
                Return "{" & String.Join(", ", DirectCast(v, Collections.IEnumerable).Cast(Of Object)().Select(Function(x) AllToString(x))) & "}"
            End If
            Return v.ToString()
        End Function

    End Class

End Namespace
