' Working replacement for the maker's Landador.Common library (validation patterns), written from its callers.
Imports System.Threading

Namespace RegularExpressions

    ''' <summary>Named validation patterns with their error messages (used by RegExTextBox2).</summary>
    Public Class RegExp

        Public Enum Patterns
            ''' <summary>Host name or IPv4 address, optional ":port", no spaces.</summary>
            addr_inet
            ''' <summary>Name of 1 to 32 word characters.</summary>
            Var
            Variabile
        End Enum

        Private Const Ip As String = "(25[0-5]|2[0-4]\d|1\d\d|[1-9]?\d)"
        Private Const Host As String = "[a-zA-Z]([a-zA-Z0-9\-_]*[a-zA-Z0-9])?(\.[a-zA-Z0-9]([a-zA-Z0-9\-_]*[a-zA-Z0-9])?)*"

        Public Shared Function GetPattern(p As Patterns) As String
            Select Case p
                Case Patterns.addr_inet
                    Return "^((" & Ip & "\.){3}" & Ip & "|" & Host & ")(:\d{1,5})?$"
                Case Else
                    Return "^((\w{1,32}))$"
            End Select
        End Function

        ''' <summary>Error message for a text that does not match, in the current UI language.</summary>
        Public Shared Function GetMessage(p As Patterns) As String
            Dim it As Boolean = Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "it"
            Select Case p
                Case Patterns.addr_inet
                    Return If(it, "Indirizzo non valido: usare nome host o indirizzo IPv4, con porta facoltativa (es. localhost:8358).",
                                  "Invalid address: use a host name or an IPv4 address, with optional port (e.g. localhost:8358).")
                Case Else
                    Return If(it, "Nome non valido: da 1 a 32 caratteri tra lettere, cifre e '_'.",
                                  "Invalid name: 1 to 32 characters among letters, digits and '_'.")
            End Select
        End Function

    End Class

End Namespace
