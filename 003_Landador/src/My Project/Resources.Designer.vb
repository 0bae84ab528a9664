
Namespace My.Resources

    ''' <summary>Project resources (My Project/Resources.resx, embedded as Landador.Resources).</summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Landador.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property AnnoGen() As String
            Get
                Return ResourceManager.GetString("AnnoGen")
            End Get
        End Property

    End Module

End Namespace
