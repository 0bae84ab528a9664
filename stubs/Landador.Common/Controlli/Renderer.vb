' Working replacement for the maker's Controlli library, written from its callers.
Namespace Controlli.Renderer

    Public Class Utils
        Public Enum RendererType
            Office2007
        End Enum

        ''' <summary>Sets the renderer of every ToolStrip that uses ToolStripManager's.</summary>
        Public Shared Sub SetManagerRenderer(t As RendererType)
            ToolStripManager.Renderer = New Office2007Renderer
        End Sub
    End Class

    ''' <summary>Professional renderer with Office 2007 blue colours.</summary>
    Public Class Office2007Renderer
        Inherits ToolStripProfessionalRenderer

        Public ReadOnly Property Toolstrip As New ToolstripColors

        Public Sub New()
            MyBase.New(New Office2007ColorTable)
        End Sub

        Public Class ToolstripColors
            Public Property BackgroundTop As Color = Color.FromArgb(227, 239, 255)
            Public Property BackgroundBottom As Color = Color.FromArgb(173, 209, 255)
        End Class

        Private Class Office2007ColorTable
            Inherits ProfessionalColorTable

            Private Shared ReadOnly Top As Color = Color.FromArgb(227, 239, 255)
            Private Shared ReadOnly Middle As Color = Color.FromArgb(199, 224, 255)
            Private Shared ReadOnly Bottom As Color = Color.FromArgb(173, 209, 255)
            Private Shared ReadOnly Border As Color = Color.FromArgb(101, 147, 207)
            Private Shared ReadOnly Hot As Color = Color.FromArgb(255, 231, 162)

            Public Overrides ReadOnly Property ToolStripGradientBegin As Color = Top
            Public Overrides ReadOnly Property ToolStripGradientMiddle As Color = Middle
            Public Overrides ReadOnly Property ToolStripGradientEnd As Color = Bottom
            Public Overrides ReadOnly Property ToolStripBorder As Color = Border
            Public Overrides ReadOnly Property MenuStripGradientBegin As Color = Top
            Public Overrides ReadOnly Property MenuStripGradientEnd As Color = Top
            Public Overrides ReadOnly Property StatusStripGradientBegin As Color = Top
            Public Overrides ReadOnly Property StatusStripGradientEnd As Color = Bottom
            Public Overrides ReadOnly Property ToolStripDropDownBackground As Color = Color.FromArgb(250, 250, 250)
            Public Overrides ReadOnly Property ImageMarginGradientBegin As Color = Top
            Public Overrides ReadOnly Property ImageMarginGradientMiddle As Color = Top
            Public Overrides ReadOnly Property ImageMarginGradientEnd As Color = Middle
            Public Overrides ReadOnly Property MenuBorder As Color = Border
            Public Overrides ReadOnly Property MenuItemBorder As Color = Color.FromArgb(255, 189, 105)
            Public Overrides ReadOnly Property MenuItemSelected As Color = Hot
            Public Overrides ReadOnly Property MenuItemSelectedGradientBegin As Color = Hot
            Public Overrides ReadOnly Property MenuItemSelectedGradientEnd As Color = Hot
            Public Overrides ReadOnly Property ButtonSelectedHighlight As Color = Hot
            Public Overrides ReadOnly Property ButtonSelectedGradientBegin As Color = Hot
            Public Overrides ReadOnly Property ButtonSelectedGradientEnd As Color = Hot
        End Class
    End Class

End Namespace
