' Working replacement for the ComponentOne FlexGrid library (C1.Win.C1FlexGrid), written from its callers.
'
' ColumnInfo format (the localizable string the .resx files carry for each grid):
'   one entry per column, entries separated by "|"; an entry is a list of Key:Value pairs separated by ";".
'   Keys (case-insensitive, all optional):
'     Name          key for Cols("...")
'     Caption       header text (default: Name)
'     DataField     property of the bound item shown in the column ("A.B" follows a path);
'                   none = unbound column, filled by GetUnboundValue and edited through SetUnboundValue
'     Width         pixels (default 80)
'     Visible       True/False (default True)
'     Fixed         True = leading row-header column (no data, does not scroll); only leading entries
'     AllowEditing  True/False (default True); read-only properties are never edited
'   Example: "Fixed:True;Width:16|Name:Id;DataField:Id;Width:60|Name:Session.Name;Width:150"
' StyleInfo format: Name{Key:Value;...} blocks, Name = Normal/Fixed/Highlight/EmptyArea, keys BackColor,
'   ForeColor, BorderColor (ColorConverter text, e.g. "Window" or "220, 230, 244"); anything else is ignored.
'
' Rows: row 0 is the caption row (Rows.Fixed = 1), grid row r shows item r - Rows.Fixed of the data source.
' Sorting: a header click raises BeforeSort/AfterSort; the grid itself reorders only sources that sort
' themselves (IBindingList.SupportsSorting, e.g. a DataView); plain lists are ordered by the BeforeSort handler.
Imports System.Collections
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports BorderEnum = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum

Namespace C1.Win.C1FlexGrid

    Public Class C1FlexGrid
        Inherits Control
        Implements ISupportInitialize

        Public Event BeforeDoubleClick(sender As Object, e As BeforeMouseDownEventArgs)
        Public Event BeforeSort(sender As Object, e As SortColEventArgs)
        Public Event AfterSort(sender As Object, e As SortColEventArgs)
        Public Event GetUnboundValue(sender As Object, e As UnboundValueEventArgs)
        Public Event SetUnboundValue(sender As Object, e As UnboundValueEventArgs)
        Public Event BeforeResizeColumn(sender As Object, e As RowColEventArgs)
        Public Event AfterResizeColumn(sender As Object, e As RowColEventArgs)

        Private ReadOnly mCols As New ColumnCollection
        Private ReadOnly mRows As RowCollection
        Private ReadOnly mStyles As CellStyleCollection
        Private mDataSource As Object
        Private mList As IList
        Private mBindingList As IBindingList
        Private mBorder As BorderEnum = BorderEnum.FixedSingle
        Private mVisualStyle As VisualStyle = Global.C1.Win.C1FlexGrid.VisualStyle.Custom
        Private mStyleInfo As String = ""
        Private mExtendLastCol As Boolean
        Private mSelMode As SelectionModeEnum = SelectionModeEnum.RowRange
        Private mRow As Integer = -1, mCol As Integer = -1, mAnchor As Integer = -1
        Private mTop As Integer             ' first data row on screen (0 = first item)
        Private mScrollX As Integer         ' horizontal scroll of the non-fixed columns, pixels
        Private mGlyphCol As Integer = -1, mGlyphOrder As SortFlags
        Private mSortCol As Integer = -1, mSortOrder As SortFlags
        Private mResizeCol As Integer = -1, mResizeX As Integer, mResizeW As Integer
        Private mHeaderDown As Integer = -1
        Private mSelecting, mInit, mUpdating, mShowV, mShowH, mEditing As Boolean
        Private mEditRow, mEditCol As Integer
        Private mEditItem As Object
        Private WithEvents mEditor As New CellEditor With {.Visible = False, .BorderStyle = System.Windows.Forms.BorderStyle.None}
        Private WithEvents mVsb As New VBar With {.Visible = False}
        Private WithEvents mHsb As New HBar With {.Visible = False}

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            mRows = New RowCollection(Me)
            mStyles = New CellStyleCollection(Me)
            Controls.AddRange({mVsb, mHsb, mEditor})
        End Sub

#Region "Properties"
        Public ReadOnly Property Cols As ColumnCollection
            Get
                Return mCols
            End Get
        End Property
        Public ReadOnly Property Rows As RowCollection
            Get
                Return mRows
            End Get
        End Property
        Public ReadOnly Property Styles As CellStyleCollection
            Get
                Return mStyles
            End Get
        End Property
        ''' <summary>True: binding a source with no columns creates one column per item property.</summary>
        Public Property AutoGenerateColumns As Boolean = True
        Public Property AllowEditing As Boolean = True
        ''' <summary>
        ''' AllowDragging and DrawMode are only stored in this stub and never read. Columns and rows
        ''' therefore cannot be dragged, and no owner-drawn cell callback runs. The real grid lets
        ''' the user drag columns when AllowDragging allows it, and raises OwnerDrawCell when
        ''' DrawMode is OwnerDraw.
        ''' </summary>
        Public Property AllowDragging As AllowDraggingEnum
        Public Property DrawMode As DrawModeEnum
        Public Property FocusRect As FocusRectEnum = FocusRectEnum.Solid
        ''' <summary>Enter outside the editor: None leaves it to the form.</summary>
        Public Property KeyActionEnter As KeyActionEnum
        ''' <summary>
        ''' Only IsInputKey reads KeyActionTab, and it claims Tab only for MoveAcrossOut. With
        ''' MoveAcross the key goes to the form and the focus leaves the grid. The real grid instead
        ''' wraps from the last cell of a row to the next row and keeps the focus.
        ''' </summary>
        Public Property KeyActionTab As KeyActionEnum

        Public Property BorderStyle As BorderEnum
            Get
                Return mBorder
            End Get
            Set(value As BorderEnum)
                mBorder = value : LayoutChanged()
            End Set
        End Property
        Public Property ExtendLastCol As Boolean
            Get
                Return mExtendLastCol
            End Get
            Set(value As Boolean)
                mExtendLastCol = value : Invalidate()
            End Set
        End Property
        Public Property SelectionMode As SelectionModeEnum
            Get
                Return mSelMode
            End Get
            Set(value As SelectionModeEnum)
                mSelMode = value : mAnchor = mRow : Invalidate()
            End Set
        End Property

        Public Property VisualStyle As VisualStyle
            Get
                Return mVisualStyle
            End Get
            Set(value As VisualStyle)
                mVisualStyle = value
                With mStyles
                    ' Here only Office2010Blue gets its own colours, and only for the fixed,
                    ' highlight and border colours. Every other value, including the other Office
                    ' styles, falls back to system colours. The real grid gives each visual style
                    ' its own full look.
                    If value = Global.C1.Win.C1FlexGrid.VisualStyle.Office2010Blue Then
                        .Fixed.BackColor = Color.FromArgb(223, 232, 245) : .Fixed.ForeColor = Color.FromArgb(21, 66, 139)
                        .Fixed.Border.Color = Color.FromArgb(158, 182, 206)
                        .Highlight.BackColor = Color.FromArgb(196, 219, 249) : .Highlight.ForeColor = Color.Black
                        .Normal.Border.Color = Color.FromArgb(208, 215, 229)
                    Else
                        .Fixed.BackColor = SystemColors.Control : .Fixed.ForeColor = SystemColors.ControlText
                        .Fixed.Border.Color = SystemColors.ControlDark
                        .Highlight.BackColor = SystemColors.Highlight : .Highlight.ForeColor = SystemColors.HighlightText
                        .Normal.Border.Color = SystemColors.ControlDark
                    End If
                End With
            End Set
        End Property

        Public Property StyleInfo As String
            Get
                Return mStyleInfo
            End Get
            Set(value As String)
                mStyleInfo = If(value, "")
                For Each m As Match In Regex.Matches(mStyleInfo, "(\w+)\s*\{([^}]*)\}")
                    Dim st = mStyles.Find(m.Groups(1).Value)
                    If st Is Nothing Then Continue For
                    For Each kv In m.Groups(2).Value.Split(";"c)
                        Dim i = kv.IndexOf(":"c)
                        If i < 0 Then Continue For
                        Dim c As Color
                        Try
                            c = CType(New ColorConverter().ConvertFromInvariantString(kv.Substring(i + 1).Trim), Color)
                        Catch ex As Exception
                            Continue For ' a value that is not a colour is ignored, like unknown keys
                        End Try
                        ' This stub applies only the three colour keys and silently drops font,
                        ' alignment, format and margin keys in a style block. The real grid
                        ' applies those keys to the named style.
                        Select Case kv.Substring(0, i).Trim.ToLowerInvariant
                            Case "backcolor" : st.BackColor = c
                            Case "forecolor" : st.ForeColor = c
                            Case "bordercolor" : st.Border.Color = c
                        End Select
                    Next
                Next
                Invalidate()
            End Set
        End Property

        ''' <summary>The columns, in the format described at the top of this file.</summary>
        Public Property ColumnInfo As String
            Get
                Return String.Join("|", mCols.Items.Select(Function(c) $"Name:{c.Name};Caption:{c.Caption};DataField:{c.DataField};Width:{c.Width};Visible:{c.Visible};Fixed:{c.Fixed};AllowEditing:{c.AllowEditing}"))
            End Get
            Set(value As String)
                mCols.Items.Clear()
                For Each entry In If(value, "").Split("|"c)
                    If entry.Trim = "" Then Continue For
                    Dim col As New Column, caption As String = Nothing
                    For Each kv In entry.Split(";"c)
                        Dim i = kv.IndexOf(":"c)
                        If i < 0 Then Continue For
                        Dim v = kv.Substring(i + 1).Trim
                        Select Case kv.Substring(0, i).Trim.ToLowerInvariant
                            Case "name" : col.Name = v
                            Case "caption" : caption = v
                            Case "datafield" : col.DataField = v
                            Case "width" : col.Width = CInt(v)
                            Case "visible" : col.Visible = CBool(v)
                            Case "fixed" : col.Fixed = CBool(v) AndAlso mCols.Items.All(Function(x) x.Fixed)
                            Case "allowediting" : col.AllowEditing = CBool(v)
                        End Select
                    Next
                    col.Caption = If(caption, If(col.Fixed, "", col.Name))
                    AddColumn(col)
                Next
                DataChanged(False)
            End Set
        End Property

        Public Property DataSource As Object
            Get
                Return mDataSource
            End Get
            Set(value As Object)
                If mBindingList IsNot Nothing Then RemoveHandler mBindingList.ListChanged, AddressOf List_Changed
                mDataSource = value
                mList = If(TypeOf value Is IListSource, DirectCast(value, IListSource).GetList(), TryCast(value, IList))
                mBindingList = TryCast(mList, IBindingList)
                If mBindingList IsNot Nothing Then AddHandler mBindingList.ListChanged, AddressOf List_Changed
                If AutoGenerateColumns AndAlso mCols.Count = 0 AndAlso mList IsNot Nothing Then
                    For Each pd As PropertyDescriptor In ListBindingHelper.GetListItemProperties(mList)
                        AddColumn(New Column With {.Name = pd.Name, .DataField = pd.Name, .Caption = pd.DisplayName})
                    Next
                End If
                DataChanged(True)
            End Set
        End Property

        ''' <summary>Selected rows: the cursor row, or anchor..cursor in RowRange mode; all data columns.</summary>
        Public ReadOnly Property Selection As CellRange
            Get
                If mRow < mRows.Fixed OrElse mRow >= mRows.Count Then Return New CellRange With {.r1 = -1, .r2 = -1, .c1 = -1, .c2 = -1}
                Dim a = If(mSelMode = SelectionModeEnum.RowRange AndAlso mAnchor >= mRows.Fixed AndAlso mAnchor < mRows.Count, mAnchor, mRow)
                Return New CellRange With {.r1 = a, .r2 = mRow, .c1 = mCols.Fixed, .c2 = mCols.Count - 1, .Valid = True}
            End Get
        End Property
        ''' <summary>Cursor row; setting it selects that row alone.</summary>
        Public Property Row As Integer
            Get
                Return mRow
            End Get
            Set(value As Integer)
                MoveTo(value, -1, False)
            End Set
        End Property
        ''' <summary>Cursor column.</summary>
        Public Property Col As Integer
            Get
                Return mCol
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < mCols.Count Then mCol = value : EnsureVisible(mRow, mCol)
            End Set
        End Property
#End Region

#Region "Public methods"
        Public Function HitTest(x As Integer, y As Integer) As HitTestInfo
            Dim h As New HitTestInfo With {.mRow = -1, .mCol = -1}
            Dim a = CellArea()
            If Not a.Contains(x, y) Then Return h
            For Each vr In VisibleRows()
                If y >= vr.Top AndAlso y < vr.Top + RowHeight(vr.Row) Then h.mRow = vr.Row
            Next
            Dim lefts As Integer() = Nothing, widths As Integer() = Nothing
            ColLayout(lefts, widths)
            For Each c In ColumnOrder()
                If widths(c) > 0 AndAlso x >= lefts(c) AndAlso x < lefts(c) + widths(c) Then h.mCol = c : Exit For
            Next
            If h.mRow < 0 Then Return h
            If h.mRow < mRows.Fixed Then
                h.mType = HitTestTypeEnum.ColumnHeader
                For Each c In ColumnOrder()     ' within 3 px of a column's right edge: resize it
                    If mCols(c).Visible AndAlso Math.Abs(x - (lefts(c) + mCols(c).Width)) <= 3 Then
                        h.mType = HitTestTypeEnum.ColumnResize : h.mCol = c : Exit For
                    End If
                Next
                If h.mCol < 0 Then h.mType = HitTestTypeEnum.None
            ElseIf h.mCol >= 0 Then
                h.mType = If(mCols(h.mCol).Fixed, HitTestTypeEnum.RowHeader, HitTestTypeEnum.Cell)
            End If
            Return h
        End Function

        ''' <summary>Draws the sort glyph in the header of column col (None removes it).</summary>
        Public Sub ShowSortAt(order As SortFlags, col As Integer)
            mGlyphCol = If(order = SortFlags.None, -1, col) : mGlyphOrder = order
            Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            mInit = True
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            mInit = False : LayoutChanged()
        End Sub
#End Region

#Region "Data"
        Friend ReadOnly Property ItemCount As Integer
            Get
                Return If(mList Is Nothing, 0, mList.Count)
            End Get
        End Property
        Friend Function RowItem(r As Integer) As Object
            If mList Is Nothing OrElse r < mRows.Fixed OrElse r - mRows.Fixed >= mList.Count Then Return Nothing
            Return mList(r - mRows.Fixed)
        End Function

        ' Value at the end of a property path; owner/pd are the object and property of the last step.
        Private Shared Function Resolve(item As Object, path As String, ByRef owner As Object, ByRef pd As PropertyDescriptor) As Object
            Dim v = item
            For Each part In path.Split("."c)
                If v Is Nothing Then pd = Nothing : Return Nothing
                owner = v
                pd = TypeDescriptor.GetProperties(v)(part)
                If pd Is Nothing Then Return Nothing
                v = pd.GetValue(v)
            Next
            Return v
        End Function

        Private Function CellValue(r As Integer, c As Integer) As Object
            Dim col = mCols(c), item = RowItem(r)
            If item Is Nothing OrElse col.Fixed Then Return Nothing
            If col.DataField = "" Then
                Dim e As New UnboundValueEventArgs(r, c, Nothing)
                RaiseEvent GetUnboundValue(Me, e)
                Return e.Value
            End If
            Return Resolve(item, col.DataField, Nothing, Nothing)
        End Function

        Private Sub AddColumn(col As Column)
            col.Grid = Me : col.Style.Grid = Me
            mCols.Items.Add(col)
        End Sub

        Private Sub List_Changed(sender As Object, e As ListChangedEventArgs)
            If e.ListChangedType = ListChangedType.ItemChanged Then Invalidate() Else DataChanged(e.ListChangedType = ListChangedType.Reset)
        End Sub

        ' Keeps cursor and anchor on existing rows after the data or the columns changed.
        Private Sub DataChanged(reset As Boolean)
            ' A refresh that keeps the edited item on its row (live values) leaves the editor open.
            If mEditing AndAlso RowItem(mEditRow) IsNot mEditItem Then EndEdit(False)
            If reset Then mGlyphCol = -1
            Dim f = mRows.Fixed, last = mRows.Count - 1
            If last < f Then
                mRow = -1 : mAnchor = -1
            Else
                mRow = Math.Min(Math.Max(mRow, f), last) : mAnchor = Math.Min(Math.Max(mAnchor, f), last)
            End If
            If mCol < mCols.Fixed OrElse mCol >= mCols.Count Then mCol = NextCol(-1)
            LayoutChanged()
        End Sub
#End Region

#Region "Layout"
        Friend Function RowHeight(r As Integer) As Integer
            Dim h As Integer
            Return If(mRows.Heights.TryGetValue(r, h), h, mRows.DefaultSize)
        End Function
        Friend Sub SetRowHeight(r As Integer, h As Integer)
            mRows.Heights(r) = Math.Max(1, h) : LayoutChanged()
        End Sub

        Private Function CellArea() As Rectangle
            Dim b = If(mBorder = BorderEnum.None, 0, 1)
            Return New Rectangle(b, b, Math.Max(0, ClientSize.Width - 2 * b - If(mShowV, SystemInformation.VerticalScrollBarWidth, 0)),
                                 Math.Max(0, ClientSize.Height - 2 * b - If(mShowH, SystemInformation.HorizontalScrollBarHeight, 0)))
        End Function

        ' Fixed columns first (they cover scrolled ones), then the others.
        Private Function ColumnOrder() As IEnumerable(Of Integer)
            Dim idx = Enumerable.Range(0, mCols.Count)
            Return idx.Where(Function(c) mCols(c).Fixed).Concat(idx.Where(Function(c) Not mCols(c).Fixed))
        End Function

        ' Left edge and displayed width of each column (ExtendLastCol widens the last visible one).
        Private Sub ColLayout(ByRef lefts As Integer(), ByRef widths As Integer())
            Dim a = CellArea(), n = mCols.Count, x = a.Left, lastVis = -1
            lefts = New Integer(n - 1) {} : widths = New Integer(n - 1) {}
            For c = 0 To n - 1
                widths(c) = mCols(c).DisplayWidth
                If mCols(c).Fixed Then lefts(c) = x : x += widths(c)
            Next
            x -= mScrollX
            For c = 0 To n - 1
                If Not mCols(c).Fixed Then
                    lefts(c) = x : x += widths(c)
                    If widths(c) > 0 Then lastVis = c
                End If
            Next
            If mExtendLastCol AndAlso lastVis >= 0 AndAlso x < a.Right Then widths(lastVis) += a.Right - x
        End Sub

        ' Rows on screen with their top: the fixed rows, then the data rows from mTop.
        Private Function VisibleRows() As List(Of (Row As Integer, Top As Integer))
            Dim a = CellArea(), y = a.Top, res As New List(Of (Row As Integer, Top As Integer))
            For r = 0 To mRows.Fixed - 1
                res.Add((r, y)) : y += RowHeight(r)
            Next
            Dim r2 = mRows.Fixed + mTop
            While r2 < mRows.Count AndAlso y < a.Bottom
                res.Add((r2, y)) : y += RowHeight(r2) : r2 += 1
            End While
            Return res
        End Function

        Private Function FixedWidth() As Integer
            Return mCols.Items.Where(Function(c) c.Fixed).Sum(Function(c) c.DisplayWidth)
        End Function
        Private Function HeaderHeight() As Integer
            Return Enumerable.Range(0, mRows.Fixed).Sum(Function(r) RowHeight(r))
        End Function

        ' Number of data rows that fit on one page starting at mTop.
        Private Function PageRows() As Integer
            Dim avail = CellArea().Height - HeaderHeight(), n = 0, r = mRows.Fixed + mTop
            While r < mRows.Count AndAlso avail >= RowHeight(r)
                avail -= RowHeight(r) : n += 1 : r += 1
            End While
            Return Math.Max(1, n)
        End Function

        ' Recomputes scroll bars after any change of size, columns, rows or data.
        Friend Sub LayoutChanged()
            If mInit OrElse mUpdating Then Return
            mUpdating = True
            Try
                Dim b = If(mBorder = BorderEnum.None, 0, 1)
                Dim fullW = ClientSize.Width - 2 * b, fullH = ClientSize.Height - 2 * b
                Dim fixedW = FixedWidth(), scrollW = mCols.Items.Where(Function(c) Not c.Fixed).Sum(Function(c) c.DisplayWidth)
                Dim dataH = Enumerable.Range(mRows.Fixed, ItemCount).Sum(Function(r) RowHeight(r)), headH = HeaderHeight()
                mShowV = False : mShowH = False
                Dim sw = SystemInformation.VerticalScrollBarWidth, sh = SystemInformation.HorizontalScrollBarHeight
                For pass = 1 To 2
                    mShowH = fixedW + scrollW > fullW - If(mShowV, sw, 0)
                    mShowV = dataH > fullH - headH - If(mShowH, sh, 0)
                Next
                Dim n = ItemCount, page = PageRows()
                mTop = Math.Max(0, Math.Min(mTop, n - page))
                page = PageRows()
                Dim viewW = Math.Max(1, CellArea().Width - fixedW)
                mScrollX = Math.Max(0, Math.Min(mScrollX, scrollW - viewW))
                SetBar(mVsb, mShowV, New Rectangle(ClientSize.Width - b - sw, b, sw, Math.Max(0, fullH - If(mShowH, sh, 0))), Math.Max(0, n - 1), page, mTop)
                SetBar(mHsb, mShowH, New Rectangle(b, ClientSize.Height - b - sh, Math.Max(0, fullW - If(mShowV, sw, 0)), sh), Math.Max(0, scrollW - 1), viewW, mScrollX)
            Finally
                mUpdating = False
            End Try
            Invalidate()
        End Sub
        Private Shared Sub SetBar(bar As ScrollBar, show As Boolean, bounds As Rectangle, max As Integer, large As Integer, value As Integer)
            bar.Value = 0
            bar.Maximum = max : bar.LargeChange = Math.Max(1, large) : bar.SmallChange = 1
            bar.Value = Math.Min(value, max)
            bar.Bounds = bounds : bar.Visible = show
        End Sub

        Private Sub Bar_Scroll(sender As Object, e As EventArgs) Handles mVsb.ValueChanged, mHsb.ValueChanged
            If mUpdating Then Return
            If mEditing Then EndEdit(True)
            mTop = mVsb.Value : mScrollX = mHsb.Value
            Invalidate()
        End Sub

        Private Sub EnsureVisible(r As Integer, c As Integer)
            If r >= mRows.Fixed Then
                Dim d = r - mRows.Fixed
                If d < mTop Then mTop = d
                Dim avail = CellArea().Height - HeaderHeight()
                Dim used = Enumerable.Range(mRows.Fixed + mTop, d - mTop + 1).Sum(Function(x) RowHeight(x))
                While used > avail AndAlso mTop < d
                    used -= RowHeight(mRows.Fixed + mTop) : mTop += 1
                End While
            End If
            If c >= 0 AndAlso c < mCols.Count AndAlso Not mCols(c).Fixed Then
                Dim left = Enumerable.Range(0, c).Where(Function(i) Not mCols(i).Fixed).Sum(Function(i) mCols(i).DisplayWidth)
                Dim viewW = CellArea().Width - FixedWidth()
                If left < mScrollX Then mScrollX = left
                If left + mCols(c).DisplayWidth > mScrollX + viewW Then mScrollX = Math.Min(left, left + mCols(c).DisplayWidth - viewW)
            End If
            LayoutChanged()
        End Sub

        Private Function CellRect(r As Integer, c As Integer) As Rectangle
            Dim lefts As Integer() = Nothing, widths As Integer() = Nothing
            ColLayout(lefts, widths)
            For Each vr In VisibleRows()
                If vr.Row = r Then Return New Rectangle(lefts(c), vr.Top, widths(c), RowHeight(r))
            Next
            Return Rectangle.Empty
        End Function

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            LayoutChanged()
        End Sub
#End Region

#Region "Painting"
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics, a = CellArea()
            g.Clear(mStyles.EmptyArea.BackColor)
            Dim lefts As Integer() = Nothing, widths As Integer() = Nothing
            ColLayout(lefts, widths)
            Dim fixedRight = a.Left + FixedWidth(), sel = Selection
            For Each vr In VisibleRows()
                Dim h = RowHeight(vr.Row)
                For Each c In ColumnOrder().Reverse()   ' scrolled columns first, clipped right of the fixed ones
                    If widths(c) = 0 Then Continue For
                    g.SetClip(If(mCols(c).Fixed, a, Rectangle.FromLTRB(fixedRight, a.Top, a.Right, a.Bottom)))
                    Dim rc As New Rectangle(lefts(c), vr.Top, widths(c), h)
                    If rc.Right > a.Left AndAlso rc.Left < a.Right Then PaintCell(g, vr.Row, c, rc, sel)
                Next
            Next
            g.ResetClip()
            If mBorder <> BorderEnum.None Then
                ControlPaint.DrawBorder(g, ClientRectangle, If(mBorder = BorderEnum.Light3D, SystemColors.ControlDark, SystemColors.WindowFrame), ButtonBorderStyle.Solid)
            End If
            If mShowV AndAlso mShowH Then
                Using br As New SolidBrush(SystemColors.Control)
                    g.FillRectangle(br, mVsb.Left, mHsb.Top, mVsb.Width, mHsb.Height)
                End Using
            End If
            MyBase.OnPaint(e)
        End Sub

        Private Sub PaintCell(g As Graphics, r As Integer, c As Integer, rc As Rectangle, sel As CellRange)
            Dim col = mCols(c), isFixed = r < mRows.Fixed OrElse col.Fixed, st = mStyles.Normal
            Dim back, fore As Color
            If isFixed Then
                back = mStyles.Fixed.BackColor : fore = mStyles.Fixed.ForeColor
            ElseIf sel.ContainsRow(r) Then
                back = mStyles.Highlight.BackColor : fore = mStyles.Highlight.ForeColor
            Else
                back = If(col.Style.BackColor.IsEmpty, st.BackColor, col.Style.BackColor)
                fore = If(col.Style.ForeColor.IsEmpty, st.ForeColor, col.Style.ForeColor)
            End If
            Using br As New SolidBrush(back)
                g.FillRectangle(br, rc)
            End Using
            Using p As New Pen(If(isFixed, mStyles.Fixed.Border.Color, st.Border.Color))
                g.DrawLine(p, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
                g.DrawLine(p, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
            End Using
            Dim inner As New Rectangle(rc.X + 2, rc.Y, rc.Width - 5, rc.Height - 1)
            Const flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix
            If r < mRows.Fixed Then
                If c = mGlyphCol AndAlso inner.Width > 12 Then  ' sort glyph: triangle at the right
                    Dim cx = inner.Right - 5, cy = rc.Top + rc.Height \ 2, d = If(mGlyphOrder = SortFlags.Ascending, -1, 1)
                    Using br As New SolidBrush(fore)
                        g.FillPolygon(br, {New Point(cx - 4, cy - 2 * d), New Point(cx + 4, cy - 2 * d), New Point(cx, cy + 2 * d)})
                    End Using
                    inner.Width -= 12
                End If
                TextRenderer.DrawText(g, col.Caption, Font, inner, fore, flags)
            ElseIf col.Fixed Then
                If r = mRow Then                                ' cursor row marker
                    Dim cx = rc.Left + rc.Width \ 2 - 2, cy = rc.Top + rc.Height \ 2
                    Using br As New SolidBrush(fore)
                        g.FillPolygon(br, {New Point(cx, cy - 4), New Point(cx, cy + 4), New Point(cx + 4, cy)})
                    End Using
                End If
            Else
                Dim v = CellValue(r, c)
                Dim img = If(col.ImageMap IsNot Nothing AndAlso v IsNot Nothing, TryCast(col.ImageMap(v), Image), Nothing)
                If img IsNot Nothing Then
                    Dim s = Math.Min(1.0, (rc.Height - 2) / img.Height), iw = CInt(img.Width * s), ih = CInt(img.Height * s)
                    Dim x = If(col.ImageAlign = ImageAlignEnum.CenterCenter AndAlso Not col.ImageAndText, rc.X + (rc.Width - iw) \ 2, inner.X)
                    g.DrawImage(img, x, rc.Y + (rc.Height - ih) \ 2, iw, ih)
                    If col.ImageAndText Then inner = Rectangle.FromLTRB(inner.Left + iw + 2, inner.Top, inner.Right, inner.Bottom) Else v = Nothing
                End If
                ' A Boolean value is only drawn as a check box, with no click or space-bar toggle.
                ' Changing it goes through the text editor, by typing True or False for the
                ' property's converter. The real grid toggles the box with a click or the space
                ' bar.
                If TypeOf v Is Boolean Then
                    ControlPaint.DrawCheckBox(g, New Rectangle(rc.X + (rc.Width - 13) \ 2, rc.Y + (rc.Height - 13) \ 2, 13, 13),
                                              If(CBool(v), ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
                ElseIf v IsNot Nothing Then
                    Dim numeric = Not TypeOf v Is [Enum] AndAlso Type.GetTypeCode(v.GetType) >= TypeCode.SByte AndAlso Type.GetTypeCode(v.GetType) <= TypeCode.Decimal
                    TextRenderer.DrawText(g, v.ToString, Font, inner, fore, flags Or If(numeric, TextFormatFlags.Right, TextFormatFlags.Left))
                End If
                If Focused AndAlso FocusRect = FocusRectEnum.Solid AndAlso r = mRow AndAlso c = mCol Then
                    Using p As New Pen(fore)
                        g.DrawRectangle(p, rc.X, rc.Y, rc.Width - 2, rc.Height - 2)
                    End Using
                End If
            End If
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e) : Invalidate()
        End Sub
        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e) : Invalidate()
        End Sub
#End Region

#Region "Cursor, keyboard, mouse"
        Private Function NextCol(c As Integer) As Integer
            For i = c + 1 To mCols.Count - 1
                If Not mCols(i).Fixed AndAlso mCols(i).DisplayWidth > 0 Then Return i
            Next
            Return -1
        End Function
        Private Function PrevCol(c As Integer) As Integer
            For i = Math.Min(c, mCols.Count) - 1 To 0 Step -1
                If Not mCols(i).Fixed AndAlso mCols(i).DisplayWidth > 0 Then Return i
            Next
            Return -1
        End Function

        ' Moves the cursor (c = -1 keeps the column); extend keeps the anchor (RowRange).
        Private Sub MoveTo(r As Integer, c As Integer, extend As Boolean)
            If ItemCount = 0 Then Return
            mRow = Math.Min(Math.Max(r, mRows.Fixed), mRows.Count - 1)
            If c >= 0 Then mCol = c
            If Not extend OrElse mSelMode <> SelectionModeEnum.RowRange Then mAnchor = mRow
            EnsureVisible(mRow, mCol)
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End
                    Return True
                Case Keys.Tab
                    Return KeyActionTab = KeyActionEnum.MoveAcrossOut AndAlso (keyData And (Keys.Control Or Keys.Alt)) = 0
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ' Typed characters start editing (OnKeyPress): they are never the form's menu mnemonics.
        Protected Overrides Function IsInputChar(charCode As Char) As Boolean
            Return True
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim page = PageRows()
            Select Case e.KeyCode
                Case Keys.Up : MoveTo(mRow - 1, -1, e.Shift)
                Case Keys.Down : MoveTo(mRow + 1, -1, e.Shift)
                Case Keys.PageUp : MoveTo(mRow - page, -1, e.Shift)
                Case Keys.PageDown : MoveTo(mRow + page, -1, e.Shift)
                Case Keys.Home : If e.Control Then MoveTo(mRows.Fixed, -1, e.Shift) Else MoveTo(mRow, NextCol(-1), False)
                Case Keys.End : If e.Control Then MoveTo(mRows.Count - 1, -1, e.Shift) Else MoveTo(mRow, PrevCol(mCols.Count), False)
                Case Keys.Left : If PrevCol(mCol) >= 0 Then MoveTo(mRow, PrevCol(mCol), False)
                Case Keys.Right : If NextCol(mCol) >= 0 Then MoveTo(mRow, NextCol(mCol), False)
                Case Keys.Tab : TabMove(Not e.Shift)
                Case Keys.F2 : StartEdit(Nothing)
                ' Enter also ends up here, unhandled, because nothing reads KeyActionEnter. Enter
                ' outside the editor therefore never moves the cursor. The real grid, with its
                ' default MoveDown setting, moves the cursor to the next row.
                Case Else : Return
            End Select
            e.Handled = True
        End Sub

        ' KeyActionTab = MoveAcrossOut: next cell of the row, then the next row; after the last cell
        ' (or before the first one with Shift) the focus moves on to the next control.
        Private Sub TabMove(forward As Boolean)
            Dim c = If(forward, NextCol(mCol), PrevCol(mCol))
            If c >= 0 AndAlso mRow >= 0 Then MoveTo(mRow, c, False) : Return
            Dim r = mRow + If(forward, 1, -1)
            If mRow >= 0 AndAlso r >= mRows.Fixed AndAlso r < mRows.Count Then
                MoveTo(r, If(forward, NextCol(-1), PrevCol(mCols.Count)), False)
            Else
                Parent?.SelectNextControl(Me, forward, True, True, True)
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If Not e.Handled AndAlso Not Char.IsControl(e.KeyChar) AndAlso CanEdit(mRow, mCol) Then
                StartEdit(e.KeyChar.ToString) : e.Handled = True
            End If
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            If mEditing Then EndEdit(True)
            Focus()
            Dim h = HitTest(e.X, e.Y)
            Select Case h.Type
                Case HitTestTypeEnum.ColumnResize
                    Dim a As New RowColEventArgs(-1, h.Column)
                    RaiseEvent BeforeResizeColumn(Me, a)
                    If Not a.Cancel Then mResizeCol = h.Column : mResizeX = e.X : mResizeW = mCols(h.Column).Width : Capture = True
                Case HitTestTypeEnum.ColumnHeader
                    mHeaderDown = h.Column
                Case HitTestTypeEnum.Cell, HitTestTypeEnum.RowHeader
                    MoveTo(h.Row, If(h.Type = HitTestTypeEnum.Cell, h.Column, -1), (ModifierKeys And Keys.Shift) <> 0)
                    mSelecting = True : Capture = True
            End Select
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If mResizeCol >= 0 Then
                mCols(mResizeCol).Width = Math.Max(1, mResizeW + e.X - mResizeX)
            ElseIf mSelecting Then
                Dim a = CellArea()
                Dim h = HitTest(Math.Min(Math.Max(e.X, a.Left), a.Right - 1), Math.Min(Math.Max(e.Y, a.Top), a.Bottom - 1))
                If h.Row >= mRows.Fixed AndAlso h.Row <> mRow Then MoveTo(h.Row, -1, True)
            Else
                Dim cur = If(HitTest(e.X, e.Y).Type = HitTestTypeEnum.ColumnResize, Cursors.VSplit, Cursors.Default)
                If Cursor IsNot cur Then Cursor = cur
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If mResizeCol >= 0 Then
                Dim c = mResizeCol
                mResizeCol = -1
                RaiseEvent AfterResizeColumn(Me, New RowColEventArgs(-1, c))
            ElseIf mHeaderDown >= 0 Then
                Dim h = HitTest(e.X, e.Y)
                If h.Type = HitTestTypeEnum.ColumnHeader AndAlso h.Column = mHeaderDown AndAlso Not mCols(h.Column).Fixed Then DoSort(h.Column)
            End If
            mHeaderDown = -1 : mSelecting = False : Capture = False
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then
                Dim a As New BeforeMouseDownEventArgs(e.X, e.Y)
                RaiseEvent BeforeDoubleClick(Me, a)
                Dim h = HitTest(e.X, e.Y)
                If Not a.Cancel AndAlso h.Type = HitTestTypeEnum.Cell Then StartEdit(Nothing)
            End If
            MyBase.OnMouseDoubleClick(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If mEditing Then EndEdit(True)
            mTop = Math.Max(0, mTop - Math.Sign(e.Delta) * 3)
            LayoutChanged()
        End Sub

        Private Sub DoSort(c As Integer)
            Dim order = If(c = mSortCol AndAlso mSortOrder = SortFlags.Ascending, SortFlags.Descending, SortFlags.Ascending)
            Dim e As New SortColEventArgs(c, order)
            RaiseEvent BeforeSort(Me, e)
            If e.Cancel Then Return
            mSortCol = c : mSortOrder = order
            If mBindingList IsNot Nothing AndAlso mBindingList.SupportsSorting AndAlso mCols(c).DataField <> "" Then
                Dim pd = ListBindingHelper.GetListItemProperties(mList).Find(mCols(c).DataField, True)
                If pd IsNot Nothing Then
                    mBindingList.ApplySort(pd, If(order = SortFlags.Ascending, ListSortDirection.Ascending, ListSortDirection.Descending))
                    ShowSortAt(order, c)
                End If
            End If
            RaiseEvent AfterSort(Me, New SortColEventArgs(c, order))
            Invalidate()
        End Sub
#End Region

#Region "Editing"
        Private Function CanEdit(r As Integer, c As Integer) As Boolean
            If Not AllowEditing OrElse RowItem(r) Is Nothing OrElse c < 0 OrElse c >= mCols.Count Then Return False
            Dim col = mCols(c)
            If col.Fixed OrElse Not col.AllowEditing OrElse col.DisplayWidth = 0 Then Return False
            If col.DataField = "" Then Return True
            Dim owner As Object = Nothing, pd As PropertyDescriptor = Nothing
            Resolve(RowItem(r), col.DataField, owner, pd)
            Return pd IsNot Nothing AndAlso Not pd.IsReadOnly
        End Function

        ' Opens the editor on the cursor cell with text (Nothing = the cell's current value).
        Private Sub StartEdit(text As String)
            If mEditing OrElse Not CanEdit(mRow, mCol) Then Return
            EnsureVisible(mRow, mCol)
            Dim rc = CellRect(mRow, mCol)
            If rc.IsEmpty Then Return
            mEditRow = mRow : mEditCol = mCol : mEditing = True : mEditItem = RowItem(mRow)
            mEditor.Font = Font
            mEditor.Bounds = New Rectangle(rc.X + 2, rc.Y + (rc.Height - mEditor.PreferredHeight) \ 2, rc.Width - 4, mEditor.PreferredHeight)
            mEditor.Text = If(text, If(CellValue(mRow, mCol), "").ToString)
            mEditor.Visible = True
            mEditor.Focus()
            If text Is Nothing Then mEditor.SelectAll() Else mEditor.SelectionStart = mEditor.TextLength
        End Sub

        ' Closes the editor; commit writes the text to the bound property or raises SetUnboundValue.
        Private Sub EndEdit(commit As Boolean)
            If Not mEditing Then Return
            mEditing = False
            Dim text = mEditor.Text
            If mEditor.Focused Then Focus()
            mEditor.Visible = False
            If commit AndAlso RowItem(mEditRow) IsNot Nothing Then
                Dim col = mCols(mEditCol)
                If col.DataField = "" Then
                    Try
                        RaiseEvent SetUnboundValue(Me, New UnboundValueEventArgs(mEditRow, mEditCol, text))
                    Catch ex As Exception
                        ' a text the handler refuses leaves the value unchanged, as for bound cells
                    End Try
                Else
                    Dim owner As Object = Nothing, pd As PropertyDescriptor = Nothing
                    Resolve(RowItem(mEditRow), col.DataField, owner, pd)
                    Try
                        pd.SetValue(owner, If(pd.PropertyType Is GetType(String), text, pd.Converter.ConvertFromString(text)))
                    Catch ex As Exception
                        ' a text that does not convert to the property's type leaves the value unchanged
                    End Try
                End If
            End If
            Invalidate()
        End Sub

        Private Sub mEditor_KeyDown(sender As Object, e As KeyEventArgs) Handles mEditor.KeyDown
            If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Escape Then
                EndEdit(e.KeyCode = Keys.Enter) : e.Handled = True : e.SuppressKeyPress = True
            End If
        End Sub
        Private Sub mEditor_LostFocus(sender As Object, e As EventArgs) Handles mEditor.LostFocus
            EndEdit(True)
        End Sub
#End Region

        Private Class CellEditor
            Inherits TextBox
            Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
                Return keyData = Keys.Enter OrElse keyData = Keys.Escape OrElse MyBase.IsInputKey(keyData)
            End Function
        End Class
        ' Scroll bars that never take the focus, so the form's ActiveControl stays the grid.
        Private Class VBar
            Inherits VScrollBar
            Public Sub New()
                SetStyle(ControlStyles.Selectable, False) : TabStop = False
            End Sub
        End Class
        Private Class HBar
            Inherits HScrollBar
            Public Sub New()
                SetStyle(ControlStyles.Selectable, False) : TabStop = False
            End Sub
        End Class
    End Class

End Namespace
