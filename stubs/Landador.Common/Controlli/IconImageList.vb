' Working replacement for the maker's Controlli library, written from its callers.
Imports System.ComponentModel

Namespace Controlli

    ''' <summary>
    ''' Shared 16x16 icon list. Any key asked for that the list does not hold gets a placeholder
    ''' icon (a grey square with the key's first letter) under that key, so every named image exists.
    ''' Extender: "ImageList" (assigns the list to buttons, tab controls, tree views, tool strips ...)
    ''' and "ImageKeyTSI" (image of a ToolStripItem by key).
    ''' </summary>
    Public Class IconImageList
        Inherits Component
        Implements IExtenderProvider

        Public ReadOnly Property ImageList As New ImageList With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(16, 16)}

        Private ReadOnly mKeys As New Dictionary(Of ToolStripItem, String)

        Public Function CanExtend(extendee As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf extendee Is Control OrElse TypeOf extendee Is ToolStripItem
        End Function

        ''' <summary>True gives the target this ImageList, False takes it away.</summary>
        Public Sub SetImageList(target As Object, value As Boolean)
            Dim il As ImageList = If(value, ImageList, Nothing)
            If TypeOf target Is ButtonBase Then
                DirectCast(target, ButtonBase).ImageList = il
            ElseIf TypeOf target Is TabControl Then
                DirectCast(target, TabControl).ImageList = il
            ElseIf TypeOf target Is TreeView Then
                DirectCast(target, TreeView).ImageList = il
            ElseIf TypeOf target Is ToolStrip Then
                DirectCast(target, ToolStrip).ImageList = il
            ElseIf TypeOf target Is Label Then
                DirectCast(target, Label).ImageList = il
            ElseIf TypeOf target Is ListView Then
                DirectCast(target, ListView).SmallImageList = il
            End If
            Dim c As Control = TryCast(target, Control)
            If value AndAlso c IsNot Nothing Then
                addKeys(c)
                ' The designers and forms give keys after this call: complete them when the control is shown or redrawn.
                AddHandler c.HandleCreated, Sub(s, e) addKeys(DirectCast(s, Control))
                AddHandler c.Invalidated, Sub(s, e) addKeys(DirectCast(s, Control))
            End If
        End Sub

        Public Sub SetImageKeyTSI(item As ToolStripItem, key As String)
            If item Is Nothing Then Return
            mKeys(item) = key
            If Not String.IsNullOrEmpty(key) Then item.Image = GetImage(key)
        End Sub

        Public Function GetImageKeyTSI(item As ToolStripItem) As String
            Dim k As String = Nothing
            If item IsNot Nothing AndAlso mKeys.TryGetValue(item, k) Then Return k
            Return String.Empty
        End Function

        Private Function GetImage(key As String) As Image
            ensureKey(key)
            Return ImageList.Images(key)
        End Function

        Private Sub ensureKey(key As String)
            If String.IsNullOrEmpty(key) OrElse ImageList.Images.ContainsKey(key) Then Return
            ImageList.Images.Add(key, placeholder(key))
        End Sub

        ''' <summary>Placeholder, not art: a light grey square with a darker border and the key's first letter.</summary>
        Private Shared Function placeholder(key As String) As Bitmap
            Dim b As New Bitmap(16, 16, Imaging.PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(b), f As New Font(FontFamily.GenericSansSerif, 8.0F, FontStyle.Bold, GraphicsUnit.Pixel)
                g.FillRectangle(Brushes.Gainsboro, 1, 1, 14, 14)
                g.DrawRectangle(Pens.DimGray, 1, 1, 13, 13)
                g.DrawString(key.Substring(0, 1).ToUpperInvariant(), f, Brushes.DimGray, New RectangleF(1, 1, 14, 14), New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
            End Using
            Return b
        End Function

        Private Sub addKeys(c As Control)
            If TypeOf c Is ButtonBase Then ensureKey(DirectCast(c, ButtonBase).ImageKey)
            If TypeOf c Is Label Then ensureKey(DirectCast(c, Label).ImageKey)
            If TypeOf c Is TreeView Then
                ensureKey(DirectCast(c, TreeView).ImageKey)
                ensureKey(DirectCast(c, TreeView).SelectedImageKey)
            End If
            If TypeOf c Is TabControl Then
                For Each tp As TabPage In DirectCast(c, TabControl).TabPages
                    ensureKey(tp.ImageKey)
                Next
            End If
            If TypeOf c Is ToolStrip Then
                For Each it As ToolStripItem In DirectCast(c, ToolStrip).Items
                    ensureKey(it.ImageKey)
                Next
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then ImageList.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
