' Working replacement for the maker's Landador.Common library (date/time display formats), written from its callers.
Namespace Utility

    ''' <summary>
    ''' Date/time patterns chosen by Index (the row index of the DateTimeFormats constants):
    ''' 0 = dd/MM/yyyy HH:mm:ss, 1 = MM/dd/yyyy hh:mm:ss tt, 2 = yyyy-MM-dd HH:mm:ss. Only Index is stored.
    ''' </summary>
    Public Class DateTimeFormats

        Private Shared ReadOnly mDates As String() = {"dd/MM/yyyy", "MM/dd/yyyy", "yyyy-MM-dd"}
        Private Shared ReadOnly mTimes As String() = {"HH:mm:ss", "hh:mm:ss tt", "HH:mm:ss"}
        Private Shared ReadOnly mMs As String() = {"HH:mm:ss.fff", "hh:mm:ss.fff tt", "HH:mm:ss.fff"}

        Public Property Index As Integer

        Private ReadOnly Property I As Integer
            Get
                Return If(Index >= 0 AndAlso Index < mDates.Length, Index, 0)
            End Get
        End Property

        Public ReadOnly Property [Date] As String
            Get
                Return mDates(I)
            End Get
        End Property

        Public ReadOnly Property Time As String
            Get
                Return mTimes(I)
            End Get
        End Property

        Public ReadOnly Property DateTimeMs As String
            Get
                Return mDates(I) & " " & mMs(I)
            End Get
        End Property

    End Class

End Namespace
