' Persistent application settings built on UserSettingsBase: service log settings, window layout,
' server address, service executable path and language. RestoreOrEmpty loads them from a file.
' When the file is missing or Restore throws, it returns fresh defaults bound to the same path, so
' the caller gets a usable object either way.
Imports Landador.Configurazione
Imports Landador.McLog
Imports System.IO

Public Class Settings : Inherits UserSettingsBase
    Public Property SettingsServiceLog As ImpostazioniLog
    Public Property SettingsFinestra As ImpostazioniFinestra
    Public Property Server As String = ServerAddress
    Private mServiceFilePath As String = String.Empty
    Public Property ServiceFilePath As String
        Get
            ' Lazy default: a null or empty stored path is replaced by App.Directory &
            ' SERVICE_FILE & ".exe" and kept. Assigning an empty string therefore brings the
            ' default back on the next read.
            If String.IsNullOrEmpty(mServiceFilePath) Then mServiceFilePath = App.Directory & SERVICE_FILE & ".exe"
            Return mServiceFilePath
        End Get
        Set(value As String)
            mServiceFilePath = value
        End Set

    End Property
    Public Property Language As Lingue = Lingue.Italiano

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal file As String)
        MyBase.New(file)
    End Sub
    ''' <summary>
    ''' Ritorna l'istanza del Settings letta da file.
    ''' </summary>
    Public Shared Overloads Function Restore(ByVal file As String) As Settings
        Return Restore(Of Settings)(file)
    End Function

    ''' <summary>
    ''' Ritorna l'istanza del Settings letta da file.
    ''' </summary>
    Public Shared Overloads Function Restore() As Settings
        Return Restore(Of Settings)()
    End Function

    Public Overloads Shared Function RestoreOrEmpty(ByVal file As String) As Settings
        If System.IO.File.Exists(file) Then
            Try
                'Carico i parametri dell UI
                Return Restore(file)
            Catch ex As Exception
                ' Any read failure, such as a corrupt file, discards the file's contents and
                ' returns defaults tied to the same path.
                Return New Settings(file)
            End Try
        Else
            Return New Settings(file)
        End If
    End Function


End Class
