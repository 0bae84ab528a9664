' Working replacement for the maker's Landador.Modbus library, written from its callers.
Imports System.Collections.ObjectModel

Namespace Modbus

    ''' <summary>The slaves of a project, in insertion order; Log gathers the log lines of all of them.</summary>
    Public Class ModbusSlaves
        Inherits Collection(Of ModbusSlave)

        Public Event Log(sender As Object, e As LogEventArgs)

        ''' <summary>Removes the slave with this name (case-sensitive).</summary>
        Public Overloads Sub Remove(name As String)
            For i As Integer = Count - 1 To 0 Step -1
                If Item(i).Name = name Then RemoveAt(i)
            Next
        End Sub

        Private Sub slaveLog(sender As Object, e As LogEventArgs)
            RaiseEvent Log(sender, e)
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As ModbusSlave)
            MyBase.InsertItem(index, item)
            AddHandler item.Log, AddressOf slaveLog
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As ModbusSlave)
            RemoveHandler MyBase.Item(index).Log, AddressOf slaveLog
            MyBase.SetItem(index, item)
            AddHandler item.Log, AddressOf slaveLog
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            RemoveHandler Item(index).Log, AddressOf slaveLog
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each s As ModbusSlave In Me
                RemoveHandler s.Log, AddressOf slaveLog
            Next
            MyBase.ClearItems()
        End Sub
    End Class

    ''' <summary>The memory areas of a slave; adding an area makes the slave its parent.</summary>
    Public Class MemoryAreas
        Inherits Collection(Of MemoryArea)

        Private ReadOnly mOwner As ModbusSlave

        Public Sub New()
        End Sub

        Friend Sub New(owner As ModbusSlave)
            mOwner = owner
        End Sub

        ''' <summary>True if an area has this name (case-sensitive).</summary>
        Public Overloads Function Contains(name As String) As Boolean
            Return Me.Any(Function(a) a.Name = name)
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As MemoryArea)
            MyBase.InsertItem(index, item)
            item.SetSlave(mOwner)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As MemoryArea)
            MyBase.SetItem(index, item)
            item.SetSlave(mOwner)
        End Sub
    End Class

    ''' <summary>The variables of a memory area; Add makes the area their parent.</summary>
    Public Class Variables
        Inherits List(Of Variable)

        Private ReadOnly mOwner As MemoryArea

        Public Sub New()
        End Sub

        Friend Sub New(owner As MemoryArea)
            mOwner = owner
        End Sub

        Public Shadows Sub Add(item As Variable)
            MyBase.Add(item)
            item.MemoryArea = mOwner
        End Sub

        ''' <summary>True if a variable has this name (case-sensitive).</summary>
        Public Overloads Function Contains(name As String) As Boolean
            Return Exists(Function(v) v.Name = name)
        End Function
    End Class

End Namespace
