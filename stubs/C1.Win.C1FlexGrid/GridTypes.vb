' Working replacement for the ComponentOne FlexGrid library (C1.Win.C1FlexGrid), written from its callers.
' Collections, styles, enums and event arguments of the grid (the control itself is in C1FlexGrid.vb).
Imports System.Collections
Imports System.ComponentModel

Namespace C1.Win.C1FlexGrid

    Public Enum AllowDraggingEnum
        None            ' columns and rows cannot be dragged (the only mode the forms use)
    End Enum
    Public Enum DrawModeEnum
        Normal
        OwnerDraw       ' no caller handles OwnerDrawCell, so cells are drawn as in Normal
    End Enum
    Public Enum FocusRectEnum
        None
        Solid
    End Enum
    Public Enum KeyActionEnum
        None            ' the key does nothing (Tab: leaves the grid as usual)
        MoveAcrossOut   ' next column, then next row, after the last cell the focus leaves the grid
    End Enum
    Public Enum SelectionModeEnum
        Row             ' the cursor row
        RowRange        ' a contiguous block of rows (shift+click, shift+arrows, mouse drag)
    End Enum
    Public Enum VisualStyle
        Custom          ' system colours
        Office2010Blue
    End Enum
    Public Enum ImageAlignEnum
        LeftCenter
        CenterCenter
    End Enum
    Public Enum HitTestTypeEnum
        None
        Cell
        ColumnHeader
        RowHeader
        ColumnResize
    End Enum
    <Flags>
    Public Enum SortFlags
        None = 0
        Ascending = 1
        Descending = 2
    End Enum

    Namespace Util.BaseControls
        ''' <summary>Border drawn around the whole control.</summary>
        Public Enum BorderStyleEnum
            None
            FixedSingle
            Light3D
        End Enum
    End Namespace

    ''' <summary>A block of cells; the grid's Selection.</summary>
    Public Structure CellRange
        Friend r1, c1, r2, c2 As Integer
        Friend Valid As Boolean
        Public ReadOnly Property TopRow As Integer
            Get
                Return Math.Min(r1, r2)
            End Get
        End Property
        Public ReadOnly Property BottomRow As Integer
            Get
                Return Math.Max(r1, r2)
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Valid
            End Get
        End Property
        Public Function ContainsRow(row As Integer) As Boolean
            Return Valid AndAlso row >= TopRow AndAlso row <= BottomRow
        End Function
    End Structure

    ''' <summary>What lies under a point of the grid (C1FlexGrid.HitTest).</summary>
    Public Structure HitTestInfo
        Friend mRow, mCol As Integer
        Friend mType As HitTestTypeEnum
        Public ReadOnly Property Row As Integer
            Get
                Return mRow
            End Get
        End Property
        Public ReadOnly Property Column As Integer
            Get
                Return mCol
            End Get
        End Property
        Public ReadOnly Property Type As HitTestTypeEnum
            Get
                Return mType
            End Get
        End Property
    End Structure

    Public Class BeforeMouseDownEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property X As Integer
        Public ReadOnly Property Y As Integer
        Friend Sub New(x As Integer, y As Integer)
            Me.X = x : Me.Y = y
        End Sub
    End Class

    Public Class SortColEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property Col As Integer
        Public ReadOnly Property Order As SortFlags
        Friend Sub New(col As Integer, order As SortFlags)
            Me.Col = col : Me.Order = order
        End Sub
    End Class

    Public Class RowColEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Col As Integer
        Friend Sub New(row As Integer, col As Integer)
            Me.Row = row : Me.Col = col
        End Sub
    End Class

    ''' <summary>Value of a cell of an unbound column (one without DataField).</summary>
    Public Class UnboundValueEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Col As Integer
        Public Property Value As Object
        Friend Sub New(row As Integer, col As Integer, value As Object)
            Me.Row = row : Me.Col = col : Me.Value = value
        End Sub
    End Class

    Public Class CellBorder
        Private ReadOnly mOwner As CellStyle
        Private mColor As Color
        Friend Sub New(owner As CellStyle, c As Color)
            mOwner = owner : mColor = c
        End Sub
        Public Property Color As Color
            Get
                Return mColor
            End Get
            Set(value As Color)
                mColor = value : mOwner.Changed()
            End Set
        End Property
    End Class

    ''' <summary>Colours of a group of cells. Color.Empty means "as the Normal style".</summary>
    Public Class CellStyle
        Friend Grid As Control
        Private mBack As Color
        Friend ForeColor As Color
        Private ReadOnly mBorder As CellBorder
        Friend Sub New(back As Color, fore As Color, border As Color)
            mBack = back : ForeColor = fore : mBorder = New CellBorder(Me, border)
        End Sub
        Public Property BackColor As Color
            Get
                Return mBack
            End Get
            Set(value As Color)
                mBack = value : Changed()
            End Set
        End Property
        Public ReadOnly Property Border As CellBorder
            Get
                Return mBorder
            End Get
        End Property
        Friend Sub Changed()
            If Grid IsNot Nothing Then Grid.Invalidate()
        End Sub
    End Class

    Public Class CellStyleCollection
        Public ReadOnly Property Normal As New CellStyle(SystemColors.Window, SystemColors.WindowText, SystemColors.ControlDark)
        Public ReadOnly Property EmptyArea As New CellStyle(SystemColors.AppWorkspace, Color.Empty, Color.Empty)
        Friend ReadOnly Fixed As New CellStyle(SystemColors.Control, SystemColors.ControlText, SystemColors.ControlDark)
        Friend ReadOnly Highlight As New CellStyle(SystemColors.Highlight, SystemColors.HighlightText, Color.Empty)
        Friend Sub New(grid As Control)
            For Each s In All()
                s.Grid = grid
            Next
        End Sub
        Friend Function All() As CellStyle()
            Return {Normal, EmptyArea, Fixed, Highlight}
        End Function
        Friend Function Find(name As String) As CellStyle
            Select Case name.ToLowerInvariant
                Case "normal" : Return Normal
                Case "emptyarea" : Return EmptyArea
                Case "fixed" : Return Fixed
                Case "highlight" : Return Highlight
            End Select
            Return Nothing
        End Function
    End Class

    ''' <summary>One grid column. Fixed columns are row headers (no data); DataField "" = unbound.</summary>
    Public Class Column
        Friend Grid As C1FlexGrid
        Friend Name As String = ""
        Friend DataField As String = ""
        Friend Fixed As Boolean
        Friend AllowEditing As Boolean = True
        Private mCaption As String = ""
        Private mWidth As Integer = 80
        Private mVisible As Boolean = True
        Public ReadOnly Property Style As New CellStyle(Color.Empty, Color.Empty, Color.Empty)
        Public Property ImageMap As IDictionary
        Public Property ImageAndText As Boolean = True
        Public Property ImageAlign As ImageAlignEnum = ImageAlignEnum.LeftCenter

        Public Property Caption As String
            Get
                Return mCaption
            End Get
            Set(value As String)
                mCaption = If(value, "") : Grid?.Invalidate()
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return mWidth
            End Get
            Set(value As Integer)
                ' Negative widths are stored as 0, so a width of -1 makes the column zero pixels
                ' wide in this stub. In C1FlexGrid, a width of -1 means the column uses the
                ' collection's default width.
                mWidth = Math.Max(0, value) : Grid?.LayoutChanged()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(value As Boolean)
                mVisible = value : Grid?.LayoutChanged()
            End Set
        End Property
        Friend ReadOnly Property DisplayWidth As Integer
            Get
                Return If(mVisible, mWidth, 0)
            End Get
        End Property
    End Class

    Public Class ColumnCollection
        Friend ReadOnly Items As New List(Of Column)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return Items(index)
            End Get
        End Property
        Default Public ReadOnly Property Item(name As String) As Column
            Get
                Dim c = Items.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                If c Is Nothing Then Throw New ArgumentException("No column named '" & name & "'.", NameOf(name))
                Return c
            End Get
        End Property
        ''' <summary>Number of leading fixed (row header) columns.</summary>
        Friend ReadOnly Property Fixed As Integer
            Get
                Dim n = 0
                While n < Items.Count AndAlso Items(n).Fixed
                    n += 1
                End While
                Return n
            End Get
        End Property
    End Class

    ''' <summary>One grid row: row 0 is the caption row, data rows start at Rows.Fixed.</summary>
    Public Class Row
        Private ReadOnly mGrid As C1FlexGrid
        Private ReadOnly mIndex As Integer
        Friend Sub New(grid As C1FlexGrid, index As Integer)
            mGrid = grid : mIndex = index
        End Sub
        ''' <summary>The bound item shown in this row (Nothing for the fixed row).</summary>
        Public ReadOnly Property DataSource As Object
            Get
                Return mGrid.RowItem(mIndex)
            End Get
        End Property
        Public Property HeightDisplay As Integer
            Get
                Return mGrid.RowHeight(mIndex)
            End Get
            Set(value As Integer)
                mGrid.SetRowHeight(mIndex, value)
            End Set
        End Property
    End Class

    Public Class RowCollection
        Private ReadOnly mGrid As C1FlexGrid
        Private mDefaultSize As Integer = 18
        Friend ReadOnly Heights As New Dictionary(Of Integer, Integer)
        Friend Sub New(grid As C1FlexGrid)
            mGrid = grid
        End Sub
        ''' <summary>Number of fixed (caption) rows.</summary>
        Public ReadOnly Property Fixed As Integer
            Get
                ' This is fixed at 1 and has no setter, so every grid has exactly one caption row
                ' and data rows start at index 1. In C1FlexGrid, Rows.Fixed can be set to other
                ' counts.
                Return 1
            End Get
        End Property
        ''' <summary>Fixed rows plus one row per item of the data source. The designers set it to the
        ''' fixed row count; the data rows always follow the data source, so the setter changes nothing.</summary>
        Public Property Count As Integer
            Get
                Return Fixed + mGrid.ItemCount
            End Get
            Set(value As Integer)
            End Set
        End Property
        Public Property DefaultSize As Integer
            Get
                Return mDefaultSize
            End Get
            Set(value As Integer)
                mDefaultSize = Math.Max(1, value) : mGrid.LayoutChanged()
            End Set
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                If index < 0 OrElse index >= Count Then Throw New ArgumentOutOfRangeException(NameOf(index))
                ' Each read builds a new Row wrapper, so two reads of the same index give
                ' different objects that share only the grid and the index. C1FlexGrid keeps one
                ' Row object per row in the collection.
                Return New Row(mGrid, index)
            End Get
        End Property
    End Class

End Namespace
