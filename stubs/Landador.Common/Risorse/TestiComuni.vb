' Working replacement for the maker's Landador.Common library (common words), written from its callers.
Imports System.Globalization
Imports System.Resources

Namespace Risorse

    ''' <summary>Common words of the library; Italian neutral resources, English satellite.</summary>
    Public Class TestiComuni

        Private Shared ReadOnly mResourceManager As New ResourceManager("Landador.TestiComuni", GetType(TestiComuni).Assembly)

        Public Shared Property Culture As CultureInfo

        Private Shared Function S(key As String) As String
            Return mResourceManager.GetString(key, Culture)
        End Function

        Public Shared ReadOnly Property Abilitato As String
            Get
                Return S("Abilitato")
            End Get
        End Property

        Public Shared ReadOnly Property Descrizione As String
            Get
                Return S("Descrizione")
            End Get
        End Property

        Public Shared ReadOnly Property Disabilitato As String
            Get
                Return S("Disabilitato")
            End Get
        End Property

        Public Shared ReadOnly Property Indirizzo As String
            Get
                Return S("Indirizzo")
            End Get
        End Property

        Public Shared ReadOnly Property Nome As String
            Get
                Return S("Nome")
            End Get
        End Property

        Public Shared ReadOnly Property Tipo As String
            Get
                Return S("Tipo")
            End Get
        End Property

        Public Shared ReadOnly Property TipoDato As String
            Get
                Return S("TipoDato")
            End Get
        End Property

        Public Shared ReadOnly Property Utente As String
            Get
                Return S("Utente")
            End Get
        End Property

        Public Shared ReadOnly Property Valore As String
            Get
                Return S("Valore")
            End Get
        End Property

    End Class

End Namespace
