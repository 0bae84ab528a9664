' Working replacement for the maker's Landador.ModbusUI library, written from its callers.
Imports System.Windows.Forms

Namespace ModbusUI

    ''' <summary>The application as the Modbus dialogs and controls see it.</summary>
    Public Interface IModbusSlaveApplication
        ''' <summary>True while the project runs: the dialogs lock structural edits.</summary>
        ReadOnly Property DriverAvviato As Boolean
        ReadOnly Property HTMLHelp As Configurazione.HTMLHelp
        ReadOnly Property Logger As McLog.Log
        ''' <summary>The main window, called back to add slaves and memory areas.</summary>
        Property MainForm As IModbusSlaveForm
        ''' <summary>Set True by the dialogs after an edit of the project.</summary>
        Property Modificato As Boolean
        ''' <summary>The current project (replaced on New/Open).</summary>
        ReadOnly Property Project As IModbusSlaveProject
        ReadOnly Property Icon As System.Drawing.Icon
    End Interface

    ''' <summary>The main window as the Modbus dialogs and tree nodes see it.</summary>
    Public Interface IModbusSlaveForm
        ''' <summary>Adds the slave to the project and to the tree.</summary>
        Sub AddSlave(slave As Modbus.ModbusSlave)
        ''' <summary>Adds the memory area to the slave of nodoSlave and to the tree.</summary>
        Sub AddMemoryArea(nodoSlave As NodoSlave, ma As Modbus.MemoryArea)
        Sub StopRunning()
        ''' <summary>Rebinds the memory view and the variable grid to the selected node.</summary>
        Sub AggiornaGrids(Optional forceUpdate As Boolean = False)
        ''' <summary>Values of the slave of nodoDispositivo changed (called on the form's thread).</summary>
        Sub VariablesUpdate(nodoDispositivo As NodoSlave)
        Sub SetText()
        Function GetTreeView() As TreeView
        ReadOnly Property LogControl As McLog.ILogControl
    End Interface

    ''' <summary>The project as the Modbus dialogs see it.</summary>
    Public Interface IModbusSlaveProject
        Property AppName As String
        Property Version As String
        Property DateTime As String
        ReadOnly Property Slaves As Modbus.ModbusSlaves
        ''' <summary>name if no slave has it, else a free name derived from it.</summary>
        Function GetUniqueSlaveName(name As String) As String
        ''' <summary>True if a slave has this name.</summary>
        Function IsPresent(name As String) As Boolean
        Function IsMemoryAreaPresent(slave As Modbus.ModbusSlave, name As String) As Boolean
        Function GetUniqueMemoryAreaName(slave As Modbus.ModbusSlave, name As String) As String
    End Interface

End Namespace
