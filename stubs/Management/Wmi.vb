' Plain stand-in for WMI (Windows Management Instrumentation): this host has no Windows accounts, so every
' query (Select * from Win32_Account ...) answers with no objects.
Namespace System.Management

    ''' <summary>One object of a query result: its properties by name.</summary>
    Public Class ManagementBaseObject
        Implements IDisposable
        Private ReadOnly mProperties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Function GetPropertyValue(propertyName As String) As Object
            Dim v As Object = Nothing
            If Not mProperties.TryGetValue(propertyName, v) Then Throw New ManagementException("Not found: " & propertyName)
            Return v
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable, IDisposable
        Private ReadOnly mItems As New List(Of ManagementBaseObject)
        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Implements IDisposable
        Public Sub New(queryString As String)
            Me.QueryString = queryString
        End Sub
        Public ReadOnly Property QueryString As String
        ''' <summary>Runs the query: no Windows account exists here, so the result is empty.</summary>
        Public Function [Get]() As ManagementObjectCollection
            Return New ManagementObjectCollection()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
