' Working replacement for the maker's Landador.Common library (images), written from its callers.
Namespace Risorse

    Public NotInheritable Class LandadorRes

        ''' <summary>About-box logo: a blank placeholder image.</summary>
        Public Shared ReadOnly Property LogoAboutLandador As Image
            Get
                Return New Bitmap(120, 60)
            End Get
        End Property

    End Class

End Namespace
