' Working replacement for the maker's Landador.Mapping library, written from its callers.
Namespace Mapping

    ''' <summary>A mapping between variables. 003 only keeps (empty) lists of it in the project.</summary>
    Public Class Mapping
    End Class

End Namespace
