Imports Landador.McLog
Imports System.IO
Imports Landador.Configurazione

''' <summary>
''' Persisted service settings. By default both start flags are True, ExitWithNoClient is False, the
''' project file is empty and the language is Italiano. SettingsServiceLog stays Nothing until it is
''' assigned.
''' </summary>
Public Class ServiceSettings
  Inherits UserSettingsBase

  Private mStartChannelOnStart As Boolean = True
  Private mStartAppOnStart As Boolean = True
  Private mSettingsServiceLog As ImpostazioniLog
  Private mProjectFile As String = String.Empty
  Private mExitWithNoClient As Boolean = False
  Private mLanguage As Languages = Languages.Italiano

  Public Property StartChannelOnStart() As Boolean
    Get
      Return mStartChannelOnStart
    End Get
    Set(ByVal value As Boolean)
      mStartChannelOnStart = value
    End Set
  End Property

  Public Property StartAppOnStart() As Boolean
    Get
      Return mStartAppOnStart
    End Get
    Set(value As Boolean)
      Me.mStartAppOnStart = value
    End Set
  End Property

  Public Property ExitWithNoClient() As Boolean
    Get
      Return mExitWithNoClient
    End Get
    Set(ByVal value As Boolean)
      mExitWithNoClient = value
    End Set
  End Property

  Public Property SettingsServiceLog() As ImpostazioniLog
    Get
      Return mSettingsServiceLog
    End Get
    Set(ByVal value As ImpostazioniLog)
      mSettingsServiceLog = value
    End Set
  End Property

  Public Property ProjectFile() As String
    Get
      Return mProjectFile
    End Get
    Set(ByVal value As String)
      mProjectFile = value
    End Set
  End Property

  Public Property Language() As Languages
    Get
      Return mLanguage
    End Get
    Set(ByVal value As Languages)
      mLanguage = value
    End Set
  End Property

  Public Sub New()
    MyBase.New
  End Sub

  Public Sub New(ByVal file As String)
    MyBase.New(file)
  End Sub

  ''' <summary>
  ''' Shadows the base Restore so that callers get a typed ServiceSettings back.
  ''' </summary>
  Public Shadows Shared Function Restore(ByVal file As String) As ServiceSettings
    Return UserSettingsBase.Restore(Of ServiceSettings)(file)
  End Function

  Public Shadows Shared Function Restore() As ServiceSettings
    Return UserSettingsBase.Restore(Of ServiceSettings)()
  End Function

  ''' <summary>
  ''' Any exception while restoring an existing file, or a missing file, yields a new instance built
  ''' with the same path. Unlike SettingsUA.RestoreOrEmpty, the fallback therefore keeps the file
  ''' location.
  ''' </summary>
  Public Overloads Shared Function RestoreOrEmpty(ByVal file As String) As ServiceSettings
    If System.IO.File.Exists(file) Then
      Try
        Return ServiceSettings.Restore(file)
      Catch ex As Exception
        Return New ServiceSettings(file)
      End Try
    Else
      Return New ServiceSettings(file)
    End If
  End Function

End Class
