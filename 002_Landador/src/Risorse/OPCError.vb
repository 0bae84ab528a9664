Namespace Risorse
    ''' <summary>
    ''' OPC error texts: the culture in which they are looked up (set with the program's language).
    ''' </summary>
    Public Class OPCError
        Friend Sub New()
        End Sub

        Public Shared Property Culture As Global.System.Globalization.CultureInfo
    End Class
End Namespace
