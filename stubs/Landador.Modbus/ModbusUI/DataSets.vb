' Working replacement for the maker's Landador.ModbusUI library (its typed data tables), written from its callers.
Imports System.Data

Namespace ModbusUI.Risorse

    ''' <summary>
    ''' Base of the typed tables: columns given as name/type pairs (a column "ID" becomes the key), rows
    ''' of type R, enumerable as R.
    ''' </summary>
    Public MustInherit Class TypedTable(Of R As DataRow)
        Inherits DataTable
        Implements IEnumerable(Of R)

        Protected Sub New(name As String, ParamArray columns() As Object)
            MyBase.New(name)
            For i As Integer = 0 To columns.Length - 1 Step 2
                Me.Columns.Add(CStr(columns(i)), DirectCast(columns(i + 1), Type))
            Next
            If Me.Columns.Contains("ID") Then PrimaryKey = {Me.Columns("ID")}
        End Sub

        Protected Overrides Function GetRowType() As Type
            Return GetType(R)
        End Function

        Protected Friend Function AddRow(ParamArray values() As Object) As R
            Return DirectCast(Rows.Add(values), R)
        End Function

        Protected Function FindRow(id As Integer) As R
            Return DirectCast(Rows.Find(id), R)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of R) Implements IEnumerable(Of R).GetEnumerator
            Return Rows.Cast(Of R)().GetEnumerator()
        End Function

        Private Function getEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>The data types (ElencoTipoDati) and the area/data type pairs each driver family allows (TipoDati).</summary>
    Public Class DefinitionDS
        Inherits DataSet

        Public Sub New()
            Tables.Add(ElencoTipoDati)
            Tables.Add(TipoDati)
            Relations.Add("ElencoTipoDati_TipoDati", ElencoTipoDati.Columns("ID"), TipoDati.Columns("IDTipoDati"))
        End Sub

        Public ReadOnly Property ElencoTipoDati As New ElencoTipoDatiDataTable
        Public ReadOnly Property TipoDati As New TipoDatiDataTable

        Public Class ElencoTipoDatiDataTable
            Inherits TypedTable(Of ElencoTipoDatiRow)

            Public Sub New()
                MyBase.New("ElencoTipoDati", "ID", GetType(Integer), "Nome", GetType(String), "NumElem", GetType(Integer))
            End Sub

            Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
                Return New ElencoTipoDatiRow(builder)
            End Function

            ''' <summary>The row of data type id (a ModbusSlaveDataType value), or Nothing.</summary>
            Public Function FindByID(id As Integer) As ElencoTipoDatiRow
                Return FindRow(id)
            End Function
        End Class

        ''' <summary>One data type: display name and Modbus elements (bits or registers) of one value.</summary>
        Public Class ElencoTipoDatiRow
            Inherits DataRow

            Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Public ReadOnly Property Nome As String
                Get
                    Return CStr(Me("Nome"))
                End Get
            End Property

            Public ReadOnly Property NumElem As Integer
                Get
                    Return CInt(Me("NumElem"))
                End Get
            End Property
        End Class

        Public Class TipoDatiDataTable
            Inherits TypedTable(Of TipoDatiRow)

            Public Sub New()
                MyBase.New("TipoDati", "IDTipoPLC", GetType(Integer), "IDArea", GetType(Integer), "IDTipoDati", GetType(Integer))
            End Sub

            Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
                Return New TipoDatiRow(builder)
            End Function
        End Class

        ''' <summary>Data type IDTipoDati is allowed in areas of type IDArea (a DataModel value) for driver IDTipoPLC.</summary>
        Public Class TipoDatiRow
            Inherits DataRow

            Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Friend ReadOnly Property IDTipoPLC As Integer
                Get
                    Return CInt(Me("IDTipoPLC"))
                End Get
            End Property

            Public ReadOnly Property IDArea As Integer
                Get
                    Return CInt(Me("IDArea"))
                End Get
            End Property

            Public ReadOnly Property IDTipoDati As Modbus.ModbusSlaveDataType
                Get
                    Return CType(Me("IDTipoDati"), Modbus.ModbusSlaveDataType)
                End Get
            End Property

            Public ReadOnly Property ElencoTipoDatiRow As ElencoTipoDatiRow
                Get
                    Return DirectCast(GetParentRow(Table.ParentRelations(0)), ElencoTipoDatiRow)
                End Get
            End Property
        End Class

    End Class

    ''' <summary>Localized constants: the memory views (row order = ViewsEnum) and the simulation types (row order = SimulationType).</summary>
    Public Class ConstLocDS
        Inherits DataSet

        Public Sub New()
            Tables.Add(Views)
            Tables.Add(SimulationType)
        End Sub

        Public ReadOnly Property Views As New ViewsDataTable
        Public ReadOnly Property SimulationType As New SimulationTypeDataTable

        Public Class ViewsDataTable
            Inherits TypedTable(Of ViewsRow)

            Public Sub New()
                MyBase.New("Views", "ID", GetType(Integer), "Nome", GetType(String))
            End Sub

            Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
                Return New ViewsRow(builder)
            End Function
        End Class

        Public Class ViewsRow
            Inherits DataRow

            Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Public ReadOnly Property Nome As String
                Get
                    Return CStr(Me("Nome"))
                End Get
            End Property
        End Class

        Public Class SimulationTypeDataTable
            Inherits TypedTable(Of DataRow)

            Public Sub New()
                MyBase.New("SimulationType", "ID", GetType(Integer), "Nome", GetType(String))
            End Sub
        End Class

    End Class

End Namespace

Namespace ModbusUI

    ''' <summary>
    ''' Typed tables of ID/name pairs (combo sources: value = ID, text = Nome). ID keeps the value as given,
    ''' e.g. an enum value, so that a bound combo's SelectedValue round-trips with it (Mono's ComboBox
    ''' matches SelectedValue by Equals, and a boxed Int32 never equals an enum value).
    ''' </summary>
    Public Class TabDS
        Inherits DataSet

        Public Class ID_NomeDataTable
            Inherits Risorse.TypedTable(Of ID_NomeRow)

            Public Sub New()
                MyBase.New("ID_Nome", "ID", GetType(Object), "Nome", GetType(String))
            End Sub

            Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
                Return New ID_NomeRow(builder)
            End Function

            ''' <summary>The row whose ID has the numeric value id, or Nothing.</summary>
            Public Function FindByID(id As Integer) As ID_NomeRow
                Return Me.FirstOrDefault(Function(r) Convert.ToInt32(r("ID")) = id)
            End Function

            Public Function AddID_NomeRow(id As Object, nome As String) As ID_NomeRow
                Return AddRow(id, nome)
            End Function
        End Class

        Public Class ID_NomeRow
            Inherits DataRow

            Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub
        End Class

    End Class

    ''' <summary>Driver families whose data types DefinitionDS lists.</summary>
    Public NotInheritable Class ModbusUILib
        Public Enum DriverPLC
            ''' <summary>Generic Modbus device.</summary>
            Custom = 0
        End Enum
    End Class

End Namespace
