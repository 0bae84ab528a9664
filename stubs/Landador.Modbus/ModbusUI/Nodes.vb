' Working replacement for the maker's Landador.ModbusUI library, written from its callers.
Imports System.Threading
Imports System.Windows.Forms

Namespace ModbusUI

    ''' <summary>
    ''' Tree node of a slave (text = its name). When the values of the slave's areas change (from any
    ''' thread) it calls form.VariablesUpdate(Me) on the tree's thread; changes arriving while a call is
    ''' pending are folded into it.
    ''' </summary>
    Public Class NodoSlave
        Inherits TreeNode

        Private ReadOnly mForm As IModbusSlaveForm
        Private mPending As Integer

        Public Sub New(form As IModbusSlaveForm, slave As Modbus.ModbusSlave)
            MyBase.New(slave.Name)
            mForm = form
            Me.Slave = slave
            AddHandler slave.ValuesChanged, AddressOf slaveValuesChanged
        End Sub

        Public ReadOnly Property Slave As Modbus.ModbusSlave

        Private Sub slaveValuesChanged(sender As Object, e As EventArgs)
            Dim tv As TreeView = TreeView
            ' a node not (or no longer) in a tree has nobody to notify
            If tv Is Nothing OrElse Not tv.IsHandleCreated Then Return
            If Interlocked.Exchange(mPending, 1) = 1 Then Return
            Try
                tv.BeginInvoke(New MethodInvoker(AddressOf notify))
            Catch ex As InvalidOperationException
                mPending = 0
            End Try
        End Sub

        Private Sub notify()
            mPending = 0
            mForm.VariablesUpdate(Me)
        End Sub

    End Class

    ''' <summary>Tree node of a memory area (text = its name).</summary>
    Public Class NodoMemoryArea
        Inherits TreeNode

        Public Sub New(ma As Modbus.MemoryArea)
            MyBase.New(ma.Name)
            MemoryArea = ma
        End Sub

        Public ReadOnly Property MemoryArea As Modbus.MemoryArea

    End Class

End Namespace
