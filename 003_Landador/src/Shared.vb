' Holds a helper that picks unused numeric variable names for Modbus memory areas. It also holds
' the user settings persisted through UserSettingsBase: log, window layout, recent files, start-up
' choices, language and date-time format. Settings loads through typed Restore overloads, and
' RestoreOrEmpty falls back to a new instance bound to the path. Window geometry and column widths
' live in ImpostazioniFinestra.
Imports System.IO
Imports Landador.McLog
Imports Landador.Configurazione
Imports Landador.Utils

Friend Class SharedFunctions

    ''' <summary>
    ''' Counter is Static, so it persists across calls and across memory areas and is never reset.
    ''' It only advances past names already taken. Example: at 0, with an area holding "0" and "1",
    ''' it returns "2". A later call on an empty area also returns "2", because the counter stays at
    ''' 2 until some area contains that name.
    ''' </summary>
    Public Shared Function GetVarName(ByVal ma As Modbus.MemoryArea) As String
        Static Counter As Integer

        Do While ma.Variables.Contains(Counter.ToString)
            Counter += 1
        Loop

        Return Counter.ToString
    End Function

End Class

Public Class Settings
    Inherits UserSettingsBase

    Private mAvviaRidotto As Boolean
    Private mSettingsLog As ImpostazioniLog
    Private mSettingsFinestra As ImpostazioniFinestra
    Private mFileRecenti As New List(Of String)
    Private mAvviato As Boolean
    Private mCaricaUltimaConf As Boolean
    Private mExitWithNoClient As Boolean
    ''' <summary>
    ''' Defaults for a new instance are the Italian language and a window that is not top-most.
    ''' </summary>
    Private mLanguage As Languages = Languages.Italiano
    Private mTopMost As Boolean = False
    Private mDateTimeFormat As New Utility.DateTimeFormats


    Public Property SettingsLog() As ImpostazioniLog
        Get
            Return mSettingsLog
        End Get
        Set(ByVal value As ImpostazioniLog)
            mSettingsLog = value
        End Set
    End Property

    Public Property SettingsFinestra() As ImpostazioniFinestra
        Get
            Return mSettingsFinestra
        End Get
        Set(ByVal value As ImpostazioniFinestra)
            mSettingsFinestra = value
        End Set
    End Property

    Public Property FileRecenti() As List(Of String)
        Get
            Return mFileRecenti
        End Get
        Set(ByVal value As List(Of String))
            mFileRecenti = value
        End Set
    End Property

    Public Property Avviato() As Boolean
        Get
            Return mAvviato
        End Get
        Set(ByVal value As Boolean)
            mAvviato = value
        End Set
    End Property

    Public Property CaricaUltimaConf() As Boolean
        Get
            Return mCaricaUltimaConf
        End Get
        Set(ByVal value As Boolean)
            mCaricaUltimaConf = value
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

    Public Property AvviaRidotto() As Boolean
        Get
            Return mAvviaRidotto
        End Get
        Set(ByVal value As Boolean)
            ' Stored as True only while CaricaUltimaConf is already True, so CaricaUltimaConf must
            ' be assigned first. With it False, assigning True stores False, and clearing
            ' CaricaUltimaConf later does not reset this value.
            mAvviaRidotto = (value AndAlso CaricaUltimaConf)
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

    Public Property TopMost() As Boolean
        Get
            Return mTopMost
        End Get
        Set(ByVal value As Boolean)
            mTopMost = value
        End Set
    End Property

    Public Property DateTimeFormat() As Utility.DateTimeFormats
        Get
            Return mDateTimeFormat
        End Get
        Set(ByVal value As Utility.DateTimeFormats)
            mDateTimeFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base overloads so callers get a Settings without naming the generic type
    ''' argument.
    ''' </summary>
    Public Shared Shadows Function Restore(ByVal file As String) As Settings
        Return Configurazione.UserSettingsBase.Restore(Of Settings)(file)
    End Function

    Public Shared Shadows Function Restore() As Settings
        Return Configurazione.UserSettingsBase.Restore(Of Settings)()
    End Function

    ''' <summary>
    ''' Returns an instance in every case. A missing file, or any exception while restoring, yields
    ''' a new Settings tied to the same path, so an unreadable file leaves the defaults in effect
    ''' instead of raising an error.
    ''' </summary>
    Public Shared Function RestoreOrEmpty(ByVal file As String) As Settings
        If System.IO.File.Exists(file) Then
            Try
                Return Settings.Restore(file)
            Catch ex As Exception
                Return New Settings(file)
            End Try
        Else
            Return New Settings(file)
        End If
    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal file As String)
        MyBase.New(file)
    End Sub


End Class

Public Class ImpostazioniFinestra
    Inherits Object
    Public Left As Integer
    Public Top As Integer
    Public Width As Integer
    Public Height As Integer
    Public WindowState As System.Windows.Forms.FormWindowState

    Public PosSplitter As Integer

    ''' <summary>
    ''' Created once in the constructor and exposed read-only, so callers fill or clear these lists
    ''' in place instead of replacing them.
    ''' </summary>
    Private ReadOnly mLogColumnsWidths As List(Of Integer)
    Private ReadOnly mVarColumnsWidths As List(Of Integer)

    Public Sub New()
        mLogColumnsWidths = New List(Of Integer)
        mVarColumnsWidths = New List(Of Integer)
    End Sub

    Public ReadOnly Property LogColumnsWidths() As List(Of Integer)
        Get
            Return mLogColumnsWidths
        End Get
    End Property

    Public ReadOnly Property VarColumnsWidths() As List(Of Integer)
        Get
            Return mVarColumnsWidths
        End Get
    End Property

End Class
