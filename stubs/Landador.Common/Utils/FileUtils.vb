' Working replacement for the maker's Landador.Common library (file helpers), written from its callers.
Namespace Utils

    Public NotInheritable Class FileUtils

        Public Shared Function ReadFromFile(path As String) As String
            Return IO.File.ReadAllText(path)
        End Function

        ''' <summary>overwrite False appends to an existing file.</summary>
        Public Shared Sub WriteToFile(text As String, path As String, overwrite As Boolean)
            If overwrite Then IO.File.WriteAllText(path, text) Else IO.File.AppendAllText(path, text)
        End Sub

    End Class

End Namespace
