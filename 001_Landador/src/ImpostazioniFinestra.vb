' Plain data holder for a window's position, size, state and the widths of its logger columns.
Imports System.Windows

Public Class ImpostazioniFinestra
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property WindowState As FormWindowState = FormWindowState.Normal
    Public ReadOnly Property LoggerColumnsWidths As New List(Of Integer)
End Class
