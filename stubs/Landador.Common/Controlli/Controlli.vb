' Working replacement for the maker's Controlli library, written from its callers.
Namespace Controlli

    Public Class ButtonEx2
        Inherits Button
    End Class

    Public Class ComboBoxEx2
        Inherits ComboBox
    End Class

    Public Class TreeViewEx
        Inherits TreeView

        ''' <summary>As TreeView's, but Nothing once the selected node has left the tree (Mono keeps a removed child node selected).</summary>
        Public Shadows Property SelectedNode As TreeNode
            Get
                Dim n As TreeNode = MyBase.SelectedNode
                Return If(n IsNot Nothing AndAlso n.TreeView Is Me, n, Nothing)
            End Get
            Set(value As TreeNode)
                MyBase.SelectedNode = value
            End Set
        End Property
    End Class

    Public Class NumericUpDownEx
        Inherits NumericUpDown
    End Class

    Public Class LabelEx
        Inherits Label
    End Class

    ''' <summary>GroupBox whose frame is drawn in BorderColor.</summary>
    Public Class GroupBoxEx
        Inherits GroupBox

        Private mBorderColor As Color = SystemColors.ActiveBorder

        Public Property BorderColor As Color
            Get
                Return mBorderColor
            End Get
            Set(value As Color)
                mBorderColor = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim y As Integer = Font.Height \ 2
            Using p As New Pen(mBorderColor)
                g.DrawRectangle(p, 0, y, Width - 1, Height - y - 1)
            End Using
            If Not String.IsNullOrEmpty(Text) Then
                Dim sz As Size = TextRenderer.MeasureText(g, Text, Font)
                Using b As New SolidBrush(BackColor)
                    g.FillRectangle(b, 6, 0, sz.Width + 2, Font.Height)
                End Using
                TextRenderer.DrawText(g, Text, Font, New Point(7, 0), If(Enabled, ForeColor, SystemColors.GrayText))
            End If
        End Sub
    End Class

    ''' <summary>Panel with an optional line (Style.Line1) along its bottom edge.</summary>
    Public Class PanelEx
        Inherits Panel

        Public ReadOnly Property Style As New PanelStyle

        Public Class PanelStyle
            Public Property Line1 As Boolean
            Public Property LineColor1 As Color = SystemColors.Highlight
        End Class

        Public Sub New()
            ResizeRedraw = True
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Style.Line1 Then
                Using p As New Pen(Style.LineColor1)
                    e.Graphics.DrawLine(p, 0, Height - 1, Width, Height - 1)
                End Using
            End If
        End Sub
    End Class

    ''' <summary>ListView whose column headers are drawn in HeaderBackColor.</summary>
    Public Class ListViewEx
        Inherits ListView

        Public Shared Property DefaultHeaderBackColor As Color = Color.FromArgb(191, 219, 255)

        Private mHeaderBackColor As Color = DefaultHeaderBackColor

        Public Sub New()
            OwnerDraw = True
            DoubleBuffered = True
        End Sub

        Public Property HeaderBackColor As Color
            Get
                Return mHeaderBackColor
            End Get
            Set(value As Color)
                mHeaderBackColor = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnDrawColumnHeader(e As DrawListViewColumnHeaderEventArgs)
            Using b As New SolidBrush(mHeaderBackColor)
                e.Graphics.FillRectangle(b, e.Bounds)
            End Using
            ControlPaint.DrawBorder(e.Graphics, e.Bounds, Drawing.Colors.DarkColor(mHeaderBackColor, 30), ButtonBorderStyle.Solid)
            Dim r As Rectangle = e.Bounds
            r.Inflate(-3, 0)
            TextRenderer.DrawText(e.Graphics, e.Header.Text, Font, r, ForeColor,
                                  TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
        End Sub

        Protected Overrides Sub OnDrawItem(e As DrawListViewItemEventArgs)
            e.DrawDefault = True
        End Sub

        Protected Overrides Sub OnDrawSubItem(e As DrawListViewSubItemEventArgs)
            e.DrawDefault = True
        End Sub
    End Class

End Namespace
