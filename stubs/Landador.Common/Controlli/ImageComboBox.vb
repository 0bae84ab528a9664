' Working replacement for the maker's Controlli library, written from its callers.
Namespace Controlli

    ''' <summary>ComboBox drawing each ImageItem with its ImageList image, indented.</summary>
    Public Class ImageComboBox
        Inherits ComboBox

        Public Property ImageList As ImageList

        Public Sub New()
            DrawMode = DrawMode.OwnerDrawFixed
            DropDownStyle = ComboBoxStyle.DropDownList
            ItemHeight = 18
        End Sub

        Public Property Flat As Boolean
            Get
                Return FlatStyle = FlatStyle.Flat
            End Get
            Set(value As Boolean)
                FlatStyle = If(value, FlatStyle.Flat, FlatStyle.Standard)
            End Set
        End Property

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 AndAlso e.Index < Items.Count Then
                Dim o As Object = Items(e.Index)
                Dim ii As ImageItem = TryCast(o, ImageItem)
                Dim x As Integer = e.Bounds.X + 2
                If ii IsNot Nothing Then
                    x += ii.Indent * 10
                    If ImageList IsNot Nothing AndAlso ii.ImageIndex >= 0 AndAlso ii.ImageIndex < ImageList.Images.Count Then
                        ImageList.Draw(e.Graphics, x, e.Bounds.Y + (e.Bounds.Height - ImageList.ImageSize.Height) \ 2, ii.ImageIndex)
                        x += ImageList.ImageSize.Width + 3
                    End If
                End If
                TextRenderer.DrawText(e.Graphics, GetItemText(o), e.Font, New Rectangle(x, e.Bounds.Y, e.Bounds.Right - x, e.Bounds.Height),
                                      e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
            End If
            e.DrawFocusRectangle()
        End Sub
    End Class

    ''' <summary>Item of an ImageComboBox: text, image index, indent level and a user Tag.</summary>
    Public Class ImageItem
        Public ReadOnly Property Text As String
        Public ReadOnly Property ImageIndex As Integer
        Public ReadOnly Property Indent As Integer
        Public Property Tag As Object

        Public Sub New(text As String, imageIndex As Integer, indent As Integer)
            Me.Text = text
            Me.ImageIndex = imageIndex
            Me.Indent = indent
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

End Namespace
