' Working replacement for the maker's Landador.Common library (language of its own texts), written from its callers.
Imports System.Globalization

''' <summary>Language of the library's own resources.</summary>
Public NotInheritable Class Language

    Public Shared Sub SetUtilityLanguage(culture As CultureInfo)
        Risorse.TestiComuni.Culture = culture
    End Sub

End Class
