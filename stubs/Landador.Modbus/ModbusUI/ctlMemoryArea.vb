' Working replacement for the maker's Landador.ModbusUI library (memory view), written from its callers.
Imports System.Drawing
Imports System.Windows.Forms

Namespace ModbusUI

    ''' <summary>How ctlMemoryArea shows the memory (order = rows of ModbusUIConfig.Config.Views).</summary>
    Public Enum ViewsEnum
        ''' <summary>Raw image: registers as 4 hexadecimal digits.</summary>
        Immagine
        Decimale
        DecimaleConSegno
        Binario
        ''' <summary>32-bit float from each even/odd register pair (high word first, as the variables).</summary>
        Float
        ''' <summary>Two characters per register, high byte first.</summary>
        Ascii
    End Enum

    ''' <summary>
    ''' Shows the memory of the area of NodoMemoryArea as rows of COLONNE elements (first column: protocol
    ''' address of the row) in the chosen View; bit areas show 0/1. Refreshed twice a second while visible.
    ''' </summary>
    Public Class ctlMemoryArea
        Inherits UserControl

        Private Const COLONNE As Integer = 10

        Private ReadOnly grd As New DataGridView
        Private ReadOnly tmr As New Timer With {.Interval = 500}
        Private mNodo As NodoMemoryArea
        Private mView As ViewsEnum = ViewsEnum.Immagine
        Private mGridFormatColumns As Boolean
        Private mValori As UShort() = {}
        Private mInizio As Integer
        Private mRegistri As Boolean

        Public Sub New()
            With grd
                .Dock = DockStyle.Fill
                .VirtualMode = True
                .ReadOnly = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .RowHeadersVisible = False
                .SelectionMode = DataGridViewSelectionMode.CellSelect
                .DefaultCellStyle.Font = New Font(FontFamily.GenericMonospace, 9)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns.Add("Indirizzo", Txt("Indirizzo", "Address"))
                For i As Integer = 0 To COLONNE - 1
                    .Columns.Add("C" & i, "+" & i)
                Next
                For Each c As DataGridViewColumn In .Columns
                    c.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
                .Columns(0).Frozen = True
                .Columns(0).DefaultCellStyle.BackColor = SystemColors.Control
            End With
            AddHandler grd.CellValueNeeded, AddressOf grd_CellValueNeeded
            AddHandler tmr.Tick, AddressOf tmr_Tick
            Controls.Add(grd)
            tmr.Start()
        End Sub

        ''' <summary>True: the column widths follow the view.</summary>
        Public Property GridFormatColumns As Boolean
            Get
                Return mGridFormatColumns
            End Get
            Set(value As Boolean)
                mGridFormatColumns = value
                formatColumns()
            End Set
        End Property

        Public Property View As ViewsEnum
            Get
                Return mView
            End Get
            Set(value As ViewsEnum)
                mView = value
                formatColumns()
                grd.Invalidate()
            End Set
        End Property

        ''' <summary>The node whose area is shown; Nothing clears the view.</summary>
        Public Property NodoMemoryArea As NodoMemoryArea
            Get
                Return mNodo
            End Get
            Set(value As NodoMemoryArea)
                mNodo = value
                grd.Columns(0).HeaderText = Txt("Indirizzo", "Address")
                aggiorna(True)
                formatColumns()
            End Set
        End Property

        Public Property ModbusSlaveApplication As IModbusSlaveApplication

        Private Sub tmr_Tick(sender As Object, e As EventArgs)
            If mNodo IsNot Nothing AndAlso Visible Then aggiorna(False)
        End Sub

        ''' <summary>Takes a copy of the area's memory and repaints if it changed (or if forza).</summary>
        Private Sub aggiorna(forza As Boolean)
            Dim ma As Modbus.MemoryArea = mNodo?.MemoryArea
            Dim v As UShort() = If(ma Is Nothing, New UShort() {}, ma.ReadElements(0, ma.Length))
            Dim inizio As Integer = If(ma Is Nothing, 0, ma.StartAddress)
            Dim registri As Boolean = ma IsNot Nothing AndAlso ma.IsRegisterArea
            If Not forza AndAlso inizio = mInizio AndAlso registri = mRegistri AndAlso v.SequenceEqual(mValori) Then Return
            mValori = v
            mInizio = inizio
            mRegistri = registri
            Dim righe As Integer = (v.Length + COLONNE - 1) \ COLONNE
            If grd.RowCount <> righe Then grd.RowCount = righe
            grd.Invalidate()
        End Sub

        Private Sub formatColumns()
            If Not mGridFormatColumns Then Return
            Dim w As Integer = If(mRegistri, {48, 52, 60, 130, 100, 40}(mView), 30)
            grd.Columns(0).Width = 64
            For i As Integer = 1 To COLONNE
                grd.Columns(i).Width = w
            Next
        End Sub

        Private Sub grd_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs)
            If e.ColumnIndex = 0 Then
                e.Value = (mInizio + e.RowIndex * COLONNE).ToString
                Return
            End If
            Dim i As Integer = e.RowIndex * COLONNE + e.ColumnIndex - 1
            If i < mValori.Length Then e.Value = testo(i)
        End Sub

        Private Function testo(i As Integer) As String
            Dim w As UShort = mValori(i)
            If Not mRegistri Then Return If(w = 0, "0", "1")
            Select Case mView
                Case ViewsEnum.Decimale : Return w.ToString
                Case ViewsEnum.DecimaleConSegno : Return (CInt(w) - If(w > 32767, 65536, 0)).ToString
                Case ViewsEnum.Binario : Return Convert.ToString(CInt(w), 2).PadLeft(16, "0"c)
                Case ViewsEnum.Float
                    If i Mod 2 = 1 OrElse i + 1 >= mValori.Length Then Return String.Empty
                    Return BitConverter.ToSingle(BitConverter.GetBytes((CUInt(w) << 16) Or mValori(i + 1)), 0).ToString("G7")
                Case ViewsEnum.Ascii : Return carattere(w >> 8) & carattere(w And &HFF)
                Case Else : Return w.ToString("X4")
            End Select
        End Function

        Private Shared Function carattere(b As Integer) As String
            Return If(b >= 32 AndAlso b < 127 OrElse b >= 160, ChrW(b).ToString, ".")
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then tmr.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
