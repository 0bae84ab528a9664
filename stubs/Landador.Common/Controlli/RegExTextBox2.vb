' Working replacement for the maker's Controlli library, written from its callers.
Namespace Controlli

    ''' <summary>TextBox validated by a regular expression (Pattern, or the one of RegExType).</summary>
    Public Class RegExTextBox2
        Inherits TextBox

        Private mRegExType As RegularExpressions.RegExp.Patterns

        Public Property Pattern As String = String.Empty

        ''' <summary>Setting it sets Pattern to that pattern.</summary>
        Public Property RegExType As RegularExpressions.RegExp.Patterns
            Get
                Return mRegExType
            End Get
            Set(value As RegularExpressions.RegExp.Patterns)
                mRegExType = value
                Pattern = RegularExpressions.RegExp.GetPattern(value)
            End Set
        End Property

        ''' <summary>Which message GetErrorMessage returns.</summary>
        Public Property RegExMsgType As RegularExpressions.RegExp.Patterns

        ''' <summary>True: an empty text is valid too.</summary>
        Public Property ZeroOrOne As Boolean

        Public ReadOnly Property IsValid As Boolean
            Get
                If ZeroOrOne AndAlso TextLength = 0 Then Return True
                If String.IsNullOrEmpty(Pattern) Then Return True
                Return System.Text.RegularExpressions.Regex.IsMatch(Text, Pattern)
            End Get
        End Property

        Public Function GetErrorMessage() As String
            Return RegularExpressions.RegExp.GetMessage(RegExMsgType)
        End Function
    End Class

End Namespace
