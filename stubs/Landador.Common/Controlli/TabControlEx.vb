' Working replacement for the maker's Controlli library, written from its callers.
Namespace Controlli

    ''' <summary>
    ''' TabControl drawing its own tabs: the selected one in SelectedTabColor, the others in the page
    ''' colour (darker with TabColorDarker), with a raised edge when Bevel.
    ''' </summary>
    Public Class TabControlEx
        Inherits TabControl

        Private mSelectedTabColor As Color = SystemColors.ControlLightLight
        Private mBevel As Boolean
        Private mTabColorDarker As Boolean

        Public Sub New()
            DrawMode = TabDrawMode.OwnerDrawFixed
        End Sub

        Public Property Bevel As Boolean
            Get
                Return mBevel
            End Get
            Set(value As Boolean)
                mBevel = value
                Invalidate()
            End Set
        End Property

        Public Property TabColorDarker As Boolean
            Get
                Return mTabColorDarker
            End Get
            Set(value As Boolean)
                mTabColorDarker = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Kept for the designers; the strip behind the tabs is drawn by the platform.</summary>
        Public Property UseBackColorBehindTabs As Boolean

        Public Property SelectedTabColor As Color
            Get
                Return mSelectedTabColor
            End Get
            Set(value As Color)
                mSelectedTabColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Mono leaves hidden the page that moves up to the selected index when the selected page is removed: select it again.</summary>
        Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
            MyBase.OnControlRemoved(e)
            Dim i As Integer = SelectedIndex
            If IsHandleCreated AndAlso i >= 0 AndAlso i < TabCount Then
                SelectedIndex = -1
                SelectedIndex = i
            End If
        End Sub

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            If e.Index < 0 OrElse e.Index >= TabPages.Count Then Return
            Dim tp As TabPage = TabPages(e.Index)
            Dim r As Rectangle = e.Bounds
            Dim back As Color = If(e.Index = SelectedIndex, mSelectedTabColor,
                                   If(mTabColorDarker, Drawing.Colors.DarkColor(tp.BackColor, 8), tp.BackColor))
            Using b As New SolidBrush(back)
                e.Graphics.FillRectangle(b, r)
            End Using
            If mBevel Then ControlPaint.DrawBorder3D(e.Graphics, r, Border3DStyle.RaisedInner)
            Dim x As Integer = r.X + 4
            If ImageList IsNot Nothing Then
                Dim img As Integer = If(String.IsNullOrEmpty(tp.ImageKey), tp.ImageIndex, ImageList.Images.IndexOfKey(tp.ImageKey))
                If img >= 0 AndAlso img < ImageList.Images.Count Then
                    ImageList.Draw(e.Graphics, x, r.Y + (r.Height - ImageList.ImageSize.Height) \ 2, img)
                    x += ImageList.ImageSize.Width + 2
                End If
            End If
            TextRenderer.DrawText(e.Graphics, tp.Text, Font, New Rectangle(x, r.Y, r.Right - x, r.Height), tp.ForeColor,
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        End Sub
    End Class

End Namespace
