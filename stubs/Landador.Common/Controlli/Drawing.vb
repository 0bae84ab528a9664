' Working replacement for the maker's Controlli library, written from its callers.
Namespace Controlli.Drawing

    Public Class Colors
        ''' <summary>The colour darkened by percent (0-100) per channel, alpha kept.</summary>
        Public Shared Function DarkColor(c As Color, percent As Integer) As Color
            Dim f As Integer = 100 - Math.Max(0, Math.Min(100, percent))
            Return Color.FromArgb(c.A, c.R * f \ 100, c.G * f \ 100, c.B * f \ 100)
        End Function
    End Class

End Namespace
